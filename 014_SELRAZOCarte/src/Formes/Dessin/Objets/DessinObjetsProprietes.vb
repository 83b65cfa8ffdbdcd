' Builds a fresh MyObjets and, in the constructor, copies into it the properties of the group
' passed in. Every control writes straight into that copy, and the preview is repainted after each
' change. Lock is held until Load has filled the type list and the tension box, so that filling
' them writes nothing back. Button1 and Fermer only set DialogResult, which closes a modal dialog
' with OK or Cancel.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches.Objets

Namespace Formes.Dessin.Objets
''' <summary>
''' Edits a copy of a group of drawn objects: its fill and border, its kind of shape and the
''' tension of its curves. The caller takes the copy back from mObjets on OK.
''' </summary>
Public Class DessinObjetsProprietes
    Public mCarte As MyCartes
    Public mObjets As MyObjets
    Private Lock As Boolean = True

    Public Sub New(ByVal Carte As MyCartes)
        Me.New(Carte, Nothing)
    End Sub

    Public Sub New(ByVal Carte As MyCartes, ByVal Os As MyObjets)
        InitializeComponent()
        mCarte = Carte
        mObjets = New MyObjets
        ' With no group given, the copy keeps the values of a new MyObjets.
        If Os IsNot Nothing Then mObjets.GetProprietesFromObjets(Os)
    End Sub

    Private Sub DessinObjetsProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TypeObjet.Items.Clear()
        ' The list holds the names of the TypeObjet values, so TypeObjet_SelectedIndexChanged can
        ' parse the chosen text back into the enum.
        TypeObjet.Items.AddRange([Enum].GetNames(GetType(MyObjet.TypeObjet)))
        TypeObjet.Text = mObjets.mType.ToString
        ' The tension is clamped into the box's range, because setting Value outside it throws.
        Tension.Value = Math.Max(Tension.Minimum, Math.Min(Tension.Maximum, CDec(mObjets.Tension)))
        Lock = False
    End Sub

    Private Sub TypeObjet_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeObjet.SelectedIndexChanged
        If Lock Then Exit Sub
        mObjets.mType = CType([Enum].Parse(GetType(MyObjet.TypeObjet), TypeObjet.Text), MyObjet.TypeObjet)
        PApercu.Invalidate()
    End Sub

    Private Sub Tension_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Tension.ValueChanged
        If Lock Then Exit Sub
        mObjets.Tension = CSng(Tension.Value)
        PApercu.Invalidate()
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The preview is repainted only when the fill dialog reports a change.
        If mObjets.mBack.SetBackgroundSimple() Then PApercu.Invalidate()
    End Sub

    ''' <summary>
    ''' The preview draws one shape of the chosen kind in the group's fill and border.
    ''' </summary>
    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        ' The shape fills the preview with a 20-pixel margin, and the four points zig-zag across
        ' it at thirds of the width. For a 200 by 140 panel, R is 160 by 100 from (20, 20), and
        ' the points are (20, 120), (73, 20), (126, 120) and (180, 20).
        Dim R As New Rectangle(20, 20, PApercu.Width - 40, PApercu.Height - 40)
        Dim Pts() As PointF = {New PointF(R.Left, R.Bottom), New PointF(R.Left + R.Width \ 3, R.Top), New PointF(R.Left + 2 * R.Width \ 3, R.Bottom), New PointF(R.Right, R.Top)}
        Dim Path As New Drawing2D.GraphicsPath
        Select Case mObjets.mType
            Case MyObjet.TypeObjet.Rectangle
                Path.AddRectangle(R)
            Case MyObjet.TypeObjet.Ellipse
                Path.AddEllipse(R)
            Case MyObjet.TypeObjet.Polygone
                Path.AddPolygon(Pts)
            Case MyObjet.TypeObjet.Ligne
                Path.AddLines(Pts)
            Case MyObjet.TypeObjet.Courbe
                Path.AddCurve(Pts, mObjets.Tension)
        End Select
        ' Lines and curves are open shapes: they get no fill, and their border is drawn unclosed.
        Dim Closed As Boolean = mObjets.mType <> MyObjet.TypeObjet.Ligne And mObjets.mType <> MyObjet.TypeObjet.Courbe
        If Closed Then mObjets.mBack.Interieur.Draw(g, Path)
        mObjets.mBack.Bord.Draw(g, Path, Closed)
        Path.Dispose()
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
