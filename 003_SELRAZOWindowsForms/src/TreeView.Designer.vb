Partial Class TreeView

    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents T As Selrazo.Windows.Forms.MyTreeViewDoubleBuffer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.T = New Selrazo.Windows.Forms.MyTreeViewDoubleBuffer()
        Me.SuspendLayout()
        '
        'T
        '
        Me.T.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.T.ImageIndex = -1
        Me.T.Location = New System.Drawing.Point(16, 16)
        Me.T.Name = "T"
        Me.T.Nodes.AddRange(New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Bureau", New System.Windows.Forms.TreeNode() {New System.Windows.Forms.TreeNode("Librairies"), New System.Windows.Forms.TreeNode("Poste de travail")})})
        Me.T.SelectedImageIndex = -1
        Me.T.Size = New System.Drawing.Size(168, 184)
        Me.T.TabIndex = 0
        Me.T.Dock = System.Windows.Forms.DockStyle.Fill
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
