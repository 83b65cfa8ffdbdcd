' Passes the text chosen in the language list to Main.FromLangue, then closes the dialog with OK.
Partial Public Class MyLangue

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Main.FromLangue(selLangue.Text)
        Me.DialogResult = DialogResult.OK
    End Sub
End Class
