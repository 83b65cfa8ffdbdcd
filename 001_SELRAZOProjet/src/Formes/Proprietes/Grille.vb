' Lets the user edit a grid's horizontal and vertical colours, steps, line widths, visibility and
' opacity, working on the object returned by G.Clone rather than on G itself. Load fills the
' controls from mGrille and only then unlocks. After that, each control change writes every
' control value back into mGrille. OK and Cancel only set DialogResult.
Namespace Formes.Proprietes
Public Class Grille
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend mGrille As Selrazo.Projet.Divers.MyGrille
    ''' <summary>
    ''' Stays True until Load finishes, so the ValueChanged events raised while the controls are
    ''' being filled do not write half-loaded values into mGrille. If G was Nothing, it is never
    ''' cleared.
    ''' </summary>
    Dim IsLock As Boolean = True

    Public Sub New(ByVal G As Selrazo.Projet.Divers.MyGrille)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If G IsNot Nothing Then
            mGrille = G.Clone
        End If

    End Sub

    Private Sub Grille_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If mGrille Is Nothing Then Exit Sub
        ColorH.BackColor = mGrille.CH
        ColorV.BackColor = mGrille.CV

        PasH.Value = mGrille.PasH
        PasV.Value = mGrille.PasV

        WidthH.Value = mGrille.WH
        WidthV.Value = mGrille.WV

        IsAfficheH.Checked = mGrille.IsAfficheH
        IsAfficheV.Checked = mGrille.IsAfficheV

        Opacite.Value = mGrille.Opacite
        IsLock = False
    End Sub

    Private Sub Reinitproperties()
        If mGrille Is Nothing Then Exit Sub
        If IsLock Then Exit Sub

        ' Copies every control rather than just the one that changed, so a single routine serves
        ' all the handlers.
        mGrille.CH = ColorH.BackColor
        mGrille.CV = ColorV.BackColor

        mGrille.PasH = CInt(PasH.Value)
        mGrille.PasV = CInt(PasV.Value)

        mGrille.WH = CInt(WidthH.Value)
        mGrille.WV = CInt(WidthV.Value)

        mGrille.IsAfficheH = IsAfficheH.Checked
        mGrille.IsAfficheV = IsAfficheV.Checked

        mGrille.Opacite = CInt(Opacite.Value)
    End Sub

    Private Sub P_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ColorH.Click, ColorV.Click
        Dim P As PictureBox = sender
        CDCol.Color = P.BackColor
        CDCol.ShowDialog()
        Invalidate(True)
        ' The dialog's colour is read back even after Cancel; because it was preset from P,
        ' cancelling leaves P unchanged.
        P.BackColor = CDCol.Color
        Reinitproperties()
    End Sub

    Private Sub IsAfficheV_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsAfficheV.CheckedChanged, IsAfficheH.CheckedChanged
        Reinitproperties()
    End Sub

    Private Sub Opacite_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opacite.ValueChanged, PasV.ValueChanged, WidthV.ValueChanged, PasH.ValueChanged, WidthH.ValueChanged
        Reinitproperties()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
