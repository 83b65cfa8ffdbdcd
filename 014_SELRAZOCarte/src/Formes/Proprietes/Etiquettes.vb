' A dialog that edits a MyEtiquette label and previews it on the PApercu panel. On load, the
' position list is filled with the TypePositionTexte names, and InitProprietes copies the label's
' values into the controls. Each change handler, and the font button, then calls ReInitProprietes.
' ReInitProprietes writes every control value back into mEtiquette and invalidates the preview.
' The preview's Paint draws the background, then the label at the panel centre, then the border.
' The OK and Cancel buttons only set DialogResult.
Imports SELRAZO.Utilities.Math
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Dessin.MyTexte
Imports SELRAZO.Utilities.Dessin.MyTexte.TypePositionTexte
Imports System.Drawing.Imaging
Imports SELRAZO.Config
Imports SELRAZO.Carte.Couches

Namespace Formes.Proprietes
Public Class Etiquettes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Set while InitProprietes fills the controls, because each assignment raises a change event
    ''' that would otherwise write half-updated control values back into the label.
    ''' </summary>
    Public Lock As Boolean = False
    Public mEtiquette As MyEtiquette
    Sub New(ByVal Et As MyEtiquette)

        ' Cet appel est requis par Windows Form Designer.
        InitializeComponent()
        mEtiquette = Et
        mEtiquette.PositionTemporaire = New Point(0, 0)
        mEtiquette.PositionRelative = New Point(0, 0)
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()

    End Sub
    Public Sub Init()
        LPosText.Items.Clear()
        For Each Str As String In System.Enum.GetNames(GetType(TypePositionTexte))
            LPosText.Items.Add(Str)
        Next
        LPosText.Text = LPosText.Items.Item(0)
    End Sub
    Private Sub DessinReseauxProprietes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.LPosText.Items.Clear()
        For Each Str As String In System.Enum.GetNames(GetType(TypePositionTexte))
            Me.LPosText.Items.Add(Str)
        Next
        Me.InitProprietes(mEtiquette)
    End Sub

    Public Sub InitProprietes(ByVal R As MyEtiquette)
        Lock = True
        ' The enum name matches one of the entries added from GetNames, so the list shows the
        ' stored position.
        Me.LPosText.Text = CType(R.PosText, TypePositionTexte).ToString
        Me.Angle.Value = R.Angle
        Me.IsAffiche.Checked = R.IsAffiche
        Me.FD.Font = R.F
        Me.Libelle.Text = R.MacroTexte
        Lock = False
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button6.Click
        ' The dialog result is ignored, and FD.Font is copied to the label whichever way the
        ' dialog closes.
        FD.ShowDialog()
        ReInitProprietes()
    End Sub
    Private Sub IsAffiche_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsAffiche.CheckedChanged
        ReInitProprietes()
    End Sub
    Private Sub LPosText_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles LPosText.SelectedIndexChanged
        ReInitProprietes()
    End Sub
    ''' <summary>
    ''' Filtre shares this handler, so it is written back along with the other fields.
    ''' </summary>
    Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Libelle.TextChanged, Filtre.TextChanged
        ReInitProprietes()
    End Sub
    Private Sub Opac_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Opac.ValueChanged, Angle.ValueChanged
        ReInitProprietes()
    End Sub
    Public Sub ReInitProprietes()
        If Lock Then Return
        If mEtiquette Is Nothing Then Return
        mEtiquette.F = FD.Font
        mEtiquette.IsAffiche = IsAffiche.Checked
        mEtiquette.MacroTexte = Libelle.Text
        mEtiquette.Filtre = Filtre.Text
        mEtiquette.Angle = Angle.Value
        Try
            ' Enum.Parse throws when the text is not a member name, for example an empty or partly
            ' typed entry. The exception is swallowed, so PosText keeps its previous value.
            mEtiquette.PosText = [Enum].Parse(GetType(TypePositionTexte), LPosText.Text)
        Catch ex As Exception

        End Try
        PApercu.Invalidate()

    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button4.Click
        mEtiquette.Back.SetBackground()
    End Sub
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button7.Click
        mEtiquette.BackTexte.SetBackground()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles Button5.Click
        mEtiquette.Fleche.SetFlecheSimple()
    End Sub

    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If mEtiquette Is Nothing Then Return
        ' The division yields a Double that VB rounds to even on conversion, so a width of 201
        ' gives 100.5 and then 100.
        Dim Cx As Integer = PApercu.Width / 2
        Dim Cy As Integer = PApercu.Height / 2
        ' With a 10-pixel margin, a 200 by 150 panel gives the rectangle (10, 10, 180, 130). The
        ' interior is drawn before the label and the border after it, so the border stays on top.
        mEtiquette.Back.Interieur.DrawRectangle(e.Graphics, New Rectangle(10, 10, PApercu.Width - 20, PApercu.Height - 20))
        ' Texte is reset from MacroTexte on every paint, so the preview shows the current macro
        ' text.
        mEtiquette.Texte = mEtiquette.MacroTexte
        mEtiquette.Draw(e.Graphics, Cx, Cy)
        mEtiquette.Back.Bord.DrawRectangle(e.Graphics, New Rectangle(10, 10, PApercu.Width - 20, PApercu.Height - 20))
    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Setting DialogResult closes a form shown modally and returns this value to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
