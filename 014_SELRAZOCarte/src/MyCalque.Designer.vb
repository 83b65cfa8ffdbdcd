Partial Class MyCalque
    Inherits System.Windows.Forms.UserControl

#Region "Disposer"
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
        If Not BMPCalque Is Nothing Then
            If mSubscribed Then
                RemoveHandler BMPCalque.PropertyChanged, AddressOf PropertyChanged
                BMPCalque.Handled = False
                mSubscribed = False
            End If
        End If
    End Sub
#End Region

#Region "Windows Form Designer generated code "
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents VisibleCheck2 As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.VisibleCheck2 = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'VisibleCheck2
        '
        Me.VisibleCheck2.Checked = True
        Me.VisibleCheck2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.VisibleCheck2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.VisibleCheck2.Location = New System.Drawing.Point(64, 8)
        Me.VisibleCheck2.Name = "VisibleCheck2"
        Me.VisibleCheck2.Size = New System.Drawing.Size(16, 16)
        Me.VisibleCheck2.TabIndex = 0
        Me.Controls.Add(Me.VisibleCheck2)
        '
        'MyCalque
        '
        Me.Name = "MyCalque"
        Me.Size = New System.Drawing.Size(208, 32)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
