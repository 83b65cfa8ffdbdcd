' Dialog whose two buttons only set DialogResult, which closes the modal form: Button3 returns OK
' and Button4 returns Cancel to ShowDialog.
Namespace Formes.Transformations
Public Class ChoixOuvertureMSH

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class

End Namespace
