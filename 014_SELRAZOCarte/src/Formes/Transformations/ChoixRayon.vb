' Dialog for picking smoothing settings: on load it lists the RayonLissage and TypeDeLissage enum
' names and preselects the values last kept on the first map of the given CartesControl. Moving
' Rayon writes straight into that control's mRayonLissage, so the change stays even when the
' dialog returns Cancel.
Imports Selrazo.Carte.Base.Discretisation.MyLissageCouleurs

Namespace Formes.Transformations
Public Class ChoixRayon
    Public CC As CartesControl
    Sub New(ByVal Cs As CartesControl)
        InitializeComponent()
        ' Init and Rayon_ValueChanged both read CC, so it must be set before Load fires.
        CC = Cs
    End Sub


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Public Sub Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        'Init des combos
        RayonLISS.Items.Clear()
        TypeLISS.Items.Clear()

        For Each s As String In [Enum].GetNames(GetType(RayonLissage))
            RayonLISS.Items.Add(s)
        Next s
        For Each s As String In [Enum].GetNames(GetType(TypeDeLissage))
            TypeLISS.Items.Add(s)
        Next s

        ' Setting Text to an enum name selects the matching item, and this assumes mCarte holds at
        ' least one map.
        RayonLISS.Text = CC.mCarte(0).ToCarte.DernierRayonLissage.ToString
        TypeLISS.Text = CC.mCarte(0).ToCarte.DernierTypeLissage.ToString
        Rayon.Value = CC.mCarte(0).ToCarte.DernierRayon
    End Sub

    Private Sub Rayon_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Rayon.ValueChanged
        ' The check skips any ValueChanged raised before the constructor assigns CC.
        ' Convert.ToInt32 rounds half to even, so 2.5 becomes 2.
        If Not CC Is Nothing Then CC.mRayonLissage = Convert.ToInt32(Rayon.Value)
    End Sub


End Class
End Namespace
