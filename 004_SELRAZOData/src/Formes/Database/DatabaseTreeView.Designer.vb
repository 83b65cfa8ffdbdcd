Namespace Formes.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseTreeView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents T As Selrazo.Windows.Forms.MyTreeViewDoubleBuffer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.T = New Selrazo.Windows.Forms.MyTreeViewDoubleBuffer
        Me.SuspendLayout()
        '
        'T
        '
        Me.T.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.T.ImageIndex = -1
        Me.T.Dock = System.Windows.Forms.DockStyle.Fill
        Me.T.Location = New System.Drawing.Point(0, 0)
        Me.T.Name = "T"
        Me.T.SelectedImageIndex = -1
        Me.T.Size = New System.Drawing.Size(216, 216)
        Me.T.TabIndex = 0
        '
        'TreeView
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.T)
        Me.Name = "TreeView"
        Me.Size = New System.Drawing.Size(216, 216)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
