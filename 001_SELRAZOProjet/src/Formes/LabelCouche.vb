' Dialog showing the caller's text in Libelle; its two buttons close it with OK or Cancel.
Namespace Formes
Public Class LabelCouche

    Public Sub New(ByVal Label As String)
        InitializeComponent()
        Libelle.Text = Label
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Assigning DialogResult closes a form shown by ShowDialog.
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
