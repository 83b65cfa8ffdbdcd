' Dialog form that sets TOut to the "mmg" extension and title on load, and closes through OK or
' Cancel buttons.
Namespace Formes
Public Class GraphExterne

    Private Sub Descriptives_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TOut.ExtensionFichier = "mmg"
        TOut.Titre.Text = "Graphique .mmg"
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Setting DialogResult closes the modally shown form and returns this value to the caller.
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
