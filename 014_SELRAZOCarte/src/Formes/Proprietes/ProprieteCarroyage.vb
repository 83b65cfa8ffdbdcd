' A dialog edits a gridding object: the constructor keeps what CARR.Clone returns in mCarr, and
' Load fills the smoothing-type list from the enum's names and sets each control from mCarr. Load
' then clears IsLock, and from then on each control's change handler writes its new value straight
' into mCarr. Button1 and Button2 only set DialogResult.
Namespace Formes.Proprietes
Public Class ProprieteCarroyage
    Public mCarr As Selrazo.Carte.Base.Discretisation.MyCarroyage
    ''' <summary>
    ''' Starts True so that the change events raised while Load fills the controls do not write
    ''' partly loaded values back into mCarr.
    ''' </summary>
    Public   IsLock As Boolean = True
    Sub New(ByVal CARR As Selrazo.Carte.Base.Discretisation.MyCarroyage)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If CARR IsNot Nothing Then

            ' The handlers below edit this returned object, not CARR itself.
            mCarr = CARR.Clone
        End If
    End Sub

    Private Sub ProprieteCarroyage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        TypeLISS.Items.Clear()
        ' The list holds the enum member names, so the chosen text can be turned back into a value
        ' by Enum.Parse in TypeLISS_SelectedIndexChanged.
        For Each s As String In [Enum].GetNames(GetType(Selrazo.Carte.Base.Discretisation.MyCarroyage.TypeDeLissage))
            TypeLISS.Items.Add(s)
        Next
        TypeLISS.Text = mCarr.mType.ToString
        Me.Rayon.Value = mCarr.Rayon
        Me.TailleCellules.Value = mCarr.TailleCellules
        Me.IsAffiche.Checked = mCarr.IsAffiche
        ' Unlocked only after every control holds mCarr's values.
        IsLock = False

    End Sub

    Private Sub IsAffiche_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsAffiche.CheckedChanged
        If IsLock Then Exit Sub
        Me.mCarr.IsAffiche = Me.IsAffiche.Checked


    End Sub

    Private Sub TypeLISS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeLISS.SelectedIndexChanged
        If IsLock Then Exit Sub
        Try
            ' Enum.Parse throws on text that is not a member name, for example text typed by hand,
            ' and the catch then falls back to Discret.
            Me.mCarr.mType = [Enum].Parse(GetType(Selrazo.Carte.Base.Discretisation.MyCarroyage.TypeDeLissage), TypeLISS.Text)
        Catch ex As Exception

            Me.mCarr.mType = Selrazo.Carte.Base.Discretisation.MyCarroyage.TypeDeLissage.Discret
        End Try

    End Sub

    Private Sub Rayon_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rayon.ValueChanged
        If IsLock Then Exit Sub
        Me.mCarr.Rayon = Rayon.Value

    End Sub

    Private Sub TailleCellules_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TailleCellules.ValueChanged
        If IsLock Then Exit Sub
        Me.mCarr.TailleCellules = Me.TailleCellules.Value

    End Sub

    ''' <summary>
    ''' In a modal dialog, setting DialogResult closes the form and returns OK here or Cancel below.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
