''' <summary>
''' Folder input of the DIALOG procedure's window: a text box and a button that browses for the
''' folder.
''' </summary>
Public Class MyDirectoryControl
    Inherits MyTextControl

    Protected WithEvents Parcourir As New System.Windows.Forms.Button With {.Text = "...", .Width = 24, .Dock = DockStyle.Right}

    Public Sub New()
        ' Docking runs from the last child to the first: the label on top, then the button on the
        ' right, then the text box in what is left.
        Controls.Add(Parcourir)
        Controls.SetChildIndex(Parcourir, 1)
    End Sub

    Protected Overridable Sub Choisir()
        Using D As New FolderBrowserDialog With {.SelectedPath = ControlText}
            If D.ShowDialog = DialogResult.OK Then ControlText = D.SelectedPath
        End Using
    End Sub
    Private Sub Parcourir_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Parcourir.Click
        Choisir()
    End Sub
End Class
