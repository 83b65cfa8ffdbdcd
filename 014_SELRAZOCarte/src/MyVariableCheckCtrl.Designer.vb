Partial Class MyVariableCheckCtrl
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

    Friend WithEvents PanelCheck As Selrazo.Windows.Forms.MyPanel
    Friend WithEvents Nom As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelIcone As Selrazo.Windows.Forms.MyPanel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PanelCheck = New Selrazo.Windows.Forms.MyPanel
        Me.Nom = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.PanelIcone = New Selrazo.Windows.Forms.MyPanel
        Me.SuspendLayout()
        '
        'PanelCheck
        '
        Me.PanelCheck.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelCheck.Location = New System.Drawing.Point(0, 0)
        Me.PanelCheck.Name = "PanelCheck"
        Me.PanelCheck.Size = New System.Drawing.Size(16, 16)
        Me.PanelCheck.TabIndex = 0
        '
        'Nom
        '
        Me.Nom.Dock = System.Windows.Forms.DockStyle.Left
        Me.Nom.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Nom.Location = New System.Drawing.Point(32, 0)
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(152, 16)
        Me.Nom.TabIndex = 1
        Me.Nom.Text = "Label1"
        Me.Nom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(184, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(448, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Label1"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PanelIcone
        '
        Me.PanelIcone.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelIcone.Location = New System.Drawing.Point(16, 0)
        Me.PanelIcone.Name = "PanelIcone"
        Me.PanelIcone.Size = New System.Drawing.Size(16, 16)
        Me.PanelIcone.TabIndex = 3
        '
        'MyVariableCheckCtrl
        '
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Nom)
        Me.Controls.Add(Me.PanelIcone)
        Me.Controls.Add(Me.PanelCheck)
        Me.Name = "MyVariableCheckCtrl"
        Me.Size = New System.Drawing.Size(632, 16)
        Me.ResumeLayout(False)

    End Sub

End Class
