' Edits the grid settings of a map carroyage: smoothing type, radius, cell size and whether it is
' displayed. The constructor keeps the object returned by CARR.Clone in mCarr. Load fills the
' controls from mCarr and then clears IsLock. After that, each control's change handler writes its
' value straight back into mCarr. The OK and Cancel buttons only set DialogResult, and the caller
' reads mCarr afterwards.
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Base

Namespace Formes.Proprietes
Public Class ProprieteCarroyage
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public mCarr As Discretisation.MyCarroyage
    ''' <summary>
    ''' Starts True so that the change events raised while Load fills the controls return early
    ''' instead of writing half-loaded values into mCarr.
    ''' </summary>
    Public IsLock As Boolean = True

#Region "Initialisations"
    Public Sub New(ByVal CARR As Carte.Base.Discretisation.MyCarroyage)
        InitializeComponent()
        Me.mCarr = CARR.Clone

    End Sub

    Private Sub ProprieteCarroyage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.TypeLISS.Items.Clear()
        ' The combo lists every name of the TypeDeLissage enum, so its text can be turned back
        ' into a value with Enum.Parse.
        For Each Nam As String In [Enum].GetNames(GetType(Discretisation.MyCarroyage.TypeDeLissage))
            Me.TypeLISS.Items.Add(Nam)
        Next
        Me.TypeLISS.Text = Me.mCarr.mType.ToString
        Me.Rayon.Value = Me.mCarr.Rayon
        Me.TailleCellules.Value = Me.mCarr.TailleCellules
        Me.IsAffiche.Checked = Me.mCarr.IsAffiche
        ' Cleared only after every control has been set, which is the point from which user edits
        ' reach mCarr.
        Me.IsLock = False
    End Sub
#End Region

    Private Sub IsAffiche_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsAffiche.CheckedChanged
        If IsLock Then Exit Sub
        Me.mCarr.IsAffiche = Me.IsAffiche.Checked
    End Sub

    Private Sub TypeLISS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TypeLISS.SelectedIndexChanged
        If IsLock Then Exit Sub
        ' If Enum.Parse fails on the combo text, for example when the text is empty, mType falls
        ' back to Discret instead of raising an error.
        Try
            Me.mCarr.mType = [Enum].Parse(GetType(Discretisation.MyCarroyage.TypeDeLissage), Me.TypeLISS.Text)
        Catch ex As Exception
            Me.mCarr.mType = Discretisation.MyCarroyage.TypeDeLissage.Discret
        End Try
    End Sub

    Private Sub Rayon_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rayon.ValueChanged
        If IsLock Then Exit Sub
        Me.mCarr.Rayon = Me.Rayon.Value
    End Sub

    Private Sub TailleCellules_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TailleCellules.ValueChanged
        If IsLock Then Exit Sub
        Me.mCarr.TailleCellules = Me.TailleCellules.Value
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult closes the modal dialog, and the caller can then keep mCarr or drop
        ' it according to the result.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
