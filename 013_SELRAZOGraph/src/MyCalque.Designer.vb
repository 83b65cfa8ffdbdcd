Option Strict Off
Option Explicit On

Partial Public Class MyCalque
    Inherits System.Windows.Forms.UserControl
    '
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If (disposing) Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    '
#Region " Windows Form Designer generated code "
    Friend WithEvents VisibleCheck2 As System.Windows.Forms.CheckBox
    Private components As System.ComponentModel.IContainer
    '
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.VisibleCheck2 = New System.Windows.Forms.CheckBox()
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
        '
        'MyCalque
        '
        Me.Controls.Add(Me.VisibleCheck2)
        Me.Name = "MyCalque"
        Me.Size = New System.Drawing.Size(208, 32)
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent

#End Region 'Windows Form Designer generated code
End Class
