' A dialog that shows the current map's projection unit and original bounds size, and takes a
' distance typed into Dist, closing with OK only when that entry is numeric.
Namespace Formes.Distances
Public Class SaisieDistance
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Dim CC As Selrazo.Carte.CartesControl

    Public Sub New(ByVal mCC As CartesControl)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        CC = mCC
    End Sub

    Private Sub SaisieDistance_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' With no projection on the map, the unit label is left blank instead of reading a unit
        ' from a null projection.
        If CC.mCarte.Projection IsNot Nothing Then
            Unite.Text = CC.mCarte.Projection.Unite.ToString
        Else
            Unite.Text = ""
        End If
        X.Text = CC.mCarte.OrigineBounds.Width.ToString
        Y.Text = CC.mCarte.OrigineBounds.Height.ToString
    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If IsValide() Then
            ' An invalid entry leaves DialogResult unset, so the dialog stays open for correction.
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Function IsValide() As Boolean
        If Dist.Text = "" Then
            MsgBox("Vous devez saisir une valeur numérique", MsgBoxStyle.Exclamation, "Attention")
            Return False
        End If
        ' A period becomes a comma before the numeric check, and the rewritten text stays in Dist,
        ' so "2.5" ends up as "2,5".
        Dist.Text = Dist.Text.Replace(".", ",")
        If Not IsNumeric(Dist.Text) Then
            MsgBox("Vous devez saisir une valeur numérique", MsgBoxStyle.Exclamation, "Attention")
            Return False
        Else
            Return True
        End If
    End Function

End Class
End Namespace
