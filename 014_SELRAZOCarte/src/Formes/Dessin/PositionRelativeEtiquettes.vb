' Lets the user set an etiquette's PositionRelative, which is an offset from an anchor drawn at
' the centre of the PApercu panel. The user can type into X and Y or drag the etiquette in the
' preview. Load fills X and Y from the etiquette, and edits to them flow back through
' ReInitProprietes, which repaints. Dragging writes PositionRelative directly, then refreshes X
' and Y under Lock so the values are not written back a second time.
Imports Selrazo.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.EnumeurGlobal
Imports Selrazo.Editeur

Namespace Formes.Dessin
Public Class PositionRelativeEtiquettes
    Inherits MyToolBoxStyle

#Region " Windows Form Designer generated code "
    Public Sub New(ByVal Et As Couches.MyEtiquette)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If Not Et Is Nothing Then
            mEtiquette = Et
            mEtiquette.PositionTemporaire = New Point(0, 0)
        End If
    End Sub
#End Region


    Private Enum ModeSouris
        Rien
        Deplacement
    End Enum
    Private Mode As ModeSouris = ModeSouris.Rien

    Private IsOn As Boolean = False
    ''' <summary>
    ''' Set while InitProprietes writes X and Y, because each assignment raises ValueChanged.
    ''' Without the flag, the first write would store a point built from the new X and the old Y.
    ''' </summary>
    Public Lock As Boolean = False

    Public mEtiquette As Couches.MyEtiquette

    Public Position As Point

    Public Sub Init()
    End Sub

    Private Sub DessinReseauxProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitProprietes(mEtiquette)
    End Sub

#Region " Propriétés des éléments autres "
    Public Sub InitProprietes(ByVal R As Carte.Couches.MyEtiquette)
        Lock = True
        ' Any exception here is swallowed, which leaves X and Y unchanged, and Lock is still
        ' cleared afterwards.
        Try
            X.Value = R.PositionRelative.X
            Y.Value = R.PositionRelative.Y
        Catch ex As System.Exception

        End Try
        Lock = False
    End Sub

    Private Sub XY_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles X.ValueChanged, Y.ValueChanged
        ReInitProprietes()
    End Sub

    Public Sub ReInitProprietes()
        If Lock Then Return
        If mEtiquette Is Nothing Then Return
        mEtiquette.PositionRelative = New Point(CInt(X.Value), CInt(Y.Value))
        PApercu.Invalidate()
    End Sub

    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles PApercu.Paint
        If mEtiquette Is Nothing Then Exit Sub
        ' The panel centre is the anchor: a 200 by 150 panel gives origin (100, 75).
        Dim origine_x As Integer = CInt(PApercu.Width / 2)
        Dim origine_y As Integer = CInt(PApercu.Height / 2)
        mEtiquette.Texte = mEtiquette.MacroTexte
        mEtiquette.Draw(e.Graphics, origine_x, origine_y)
        If IsOn Then
            ' REtiquette is measured from the etiquette's own position, so the frame is drawn
            ' after moving the origin to anchor plus offset.
            e.Graphics.TranslateTransform(origine_x + mEtiquette.PositionRelative.X, origine_y + mEtiquette.PositionRelative.Y)
            Dim Pn As New Pen(Color.Red, 2)
            e.Graphics.DrawRectangle(Pn, Rectangle.Round(mEtiquette.REtiquette))
            Pn.Dispose()
        End If
    End Sub

    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseDown
        If e.Button = MouseButtons.Left AndAlso IsOnEtiquette(e.X, e.Y) Then
            Mode = ModeSouris.Deplacement
        End If
    End Sub

    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseUp
        If Mode = ModeSouris.Deplacement Then
            If e.Button = MouseButtons.Left Then
                ' Only a left release ends the drag, but any release during a drag repaints.
                Mode = ModeSouris.Rien
            End If
            PApercu.Invalidate()
        End If
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PApercu.MouseMove
        If Mode = ModeSouris.Deplacement AndAlso e.Button = MouseButtons.Left Then
            ' The pointer itself becomes the new offset: at (130, 60) in a 200 by 150 panel the
            ' offset is (30, -15).
            mEtiquette.PositionRelative = New Point(CInt(e.X - PApercu.Width / 2), CInt(e.Y - PApercu.Height / 2))
            InitProprietes(mEtiquette)
        End If
        If IsOnEtiquette(e.X, e.Y) Then
            IsOn = True
        Else
            IsOn = False
        End If
        PApercu.Invalidate()
    End Sub

    Private Function IsOnEtiquette(ByVal px As Integer, ByVal py As Integer) As Boolean
        If mEtiquette Is Nothing Then Return False
        Dim rel_x As Integer = CInt(px - PApercu.Width / 2)
        Dim rel_y As Integer = CInt(py - PApercu.Height / 2)
        Dim R As RectangleF = mEtiquette.REtiquette
        ' The hit test works in REtiquette's frame. With offset (30, -15), pointer (140, 70) is
        ' (40, -5) from the centre, and (10, 10) is tested against REtiquette.
        If R.Contains(rel_x - mEtiquette.PositionRelative.X, rel_y - mEtiquette.PositionRelative.Y) Then
            Return True
        End If
        Return False
    End Function

#End Region

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
