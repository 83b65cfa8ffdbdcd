''' <summary>
''' File input of the DIALOG procedure's window: the button browses for a file matching Pattern
''' (such as "*.csv").
''' </summary>
Public Class MyFileControl
    Inherits MyDirectoryControl

    Public Property Pattern As String = "*.*"

    Protected Overrides Sub Choisir()
        Using D As New OpenFileDialog With {.Filter = Pattern & "|" & Pattern, .FileName = ControlText}
            If D.ShowDialog = DialogResult.OK Then ControlText = D.FileName
        End Using
    End Sub
End Class
