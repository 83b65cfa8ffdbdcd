Namespace Formes
Public Class FormatsExport

    ''' <summary>
    ''' The grid is built at load rather than in the designer, so each load creates a new table.
    ''' </summary>
    Private Sub Descriptives_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.InitTOUT()

    End Sub
    Private Sub InitTOUT()
        Me.SuspendLayout()
        Me.TOut = New Selrazo.Data.EXCELTableMMT
        With Me.TOut
            .ExtensionFichier = ""
            .Location = New System.Drawing.Point(0, 130)
            .Visible = True
        End With
        ' Placed 130 pixels down inside PanelControls.
        Me.PanelControls.Controls.Add(TOut)
        ' Passing False defers the layout pass until the next one occurs.
        Me.ResumeLayout(False)

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Setting DialogResult closes a form shown with ShowDialog and returns OK to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
