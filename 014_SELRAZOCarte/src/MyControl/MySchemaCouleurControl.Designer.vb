Namespace MyControl
Partial Class MySchemaCouleurControl
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents SchCoul As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents P As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.SchCoul = New System.Windows.Forms.ComboBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.P = New System.Windows.Forms.PictureBox
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SchCoul
        '
        Me.SchCoul.Dock = System.Windows.Forms.DockStyle.Top
        Me.SchCoul.Location = New System.Drawing.Point(0, 0)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.Size = New System.Drawing.Size(168, 21)
        Me.SchCoul.TabIndex = 75
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.P)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 21)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(168, 147)
        Me.Panel1.TabIndex = 76
        '
        'P
        '
        Me.P.Dock = System.Windows.Forms.DockStyle.Top
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(168, 96)
        Me.P.TabIndex = 1
        Me.P.TabStop = False
        '
        'MySchemaCouleurControl
        '
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.SchCoul)
        Me.Name = "MySchemaCouleurControl"
        Me.Size = New System.Drawing.Size(168, 168)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
