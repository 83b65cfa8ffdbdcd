' A RichTextBox that, on construction, measures its own text in its font and sets its client size
' to that size plus 3 pixels of padding on each side.
Imports System.Windows.Forms

Public Class MyRichT
    Inherits RichTextBox

    Dim P As New PictureBox
    Public Sub New()
        AutoSizeControl(Me, 3)
    End Sub
    Private Sub AutoSizeControl(ByVal control As Control, ByVal textPadding As Integer)

        Dim g As Graphics = control.CreateGraphics()

        Dim txtSize As Size = g.MeasureString(control.Text, control.Font).ToSize()
        control.ClientSize = New Size(txtSize.Width + textPadding * 2, txtSize.Height + textPadding * 2)
        g.Dispose()
    End Sub

End Class
