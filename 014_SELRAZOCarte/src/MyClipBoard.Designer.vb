Partial Class MyClipBoard
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Clean up any resources being used.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'MyClipBoard
        '
        Me.Name = "MyClipBoard"
        Me.Size = New System.Drawing.Size(208, 32)
        Me.ResumeLayout(False)

    End Sub

End Class
