<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaisieLicence
    Inherits System.Windows.Forms.Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SaisieLicence))
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.User = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.T1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.T2 = New System.Windows.Forms.TextBox
        Me.T3 = New System.Windows.Forms.TextBox
        Me.T4 = New System.Windows.Forms.TextBox
        Me.T5 = New System.Windows.Forms.TextBox
        Me.T6 = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.G6 = New System.Windows.Forms.TextBox
        Me.G5 = New System.Windows.Forms.TextBox
        Me.G4 = New System.Windows.Forms.TextBox
        Me.G3 = New System.Windows.Forms.TextBox
        Me.G2 = New System.Windows.Forms.TextBox
        Me.G1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Machine = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.BarreTitre = New System.Windows.Forms.PictureBox
        CType(Me.BarreTitre, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Location = New System.Drawing.Point(316, 242)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 32)
        Me.Button4.TabIndex = 37
        Me.Button4.Text = "Quitter"
        '
        'Button3
        '
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Location = New System.Drawing.Point(222, 242)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Appliquer"
        '
        'User
        '
        Me.User.BackColor = System.Drawing.Color.White
        Me.User.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.User.ForeColor = System.Drawing.Color.SteelBlue
        Me.User.Location = New System.Drawing.Point(4, 93)
        Me.User.Multiline = True
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(176, 24)
        Me.User.TabIndex = 63
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(12, 77)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "Nom d'utilisateur"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'T1
        '
        Me.T1.BackColor = System.Drawing.Color.White
        Me.T1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T1.ForeColor = System.Drawing.Color.SteelBlue
        Me.T1.Location = New System.Drawing.Point(4, 133)
        Me.T1.Multiline = True
        Me.T1.Name = "T1"
        Me.T1.Size = New System.Drawing.Size(56, 24)
        Me.T1.TabIndex = 65
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 117)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 64
        Me.Label2.Text = "Numéro de licence"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'T2
        '
        Me.T2.BackColor = System.Drawing.Color.White
        Me.T2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T2.ForeColor = System.Drawing.Color.SteelBlue
        Me.T2.Location = New System.Drawing.Point(68, 133)
        Me.T2.Multiline = True
        Me.T2.Name = "T2"
        Me.T2.Size = New System.Drawing.Size(56, 24)
        Me.T2.TabIndex = 66
        '
        'T3
        '
        Me.T3.BackColor = System.Drawing.Color.White
        Me.T3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T3.ForeColor = System.Drawing.Color.SteelBlue
        Me.T3.Location = New System.Drawing.Point(132, 133)
        Me.T3.Multiline = True
        Me.T3.Name = "T3"
        Me.T3.Size = New System.Drawing.Size(56, 24)
        Me.T3.TabIndex = 67
        '
        'T4
        '
        Me.T4.BackColor = System.Drawing.Color.White
        Me.T4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T4.ForeColor = System.Drawing.Color.SteelBlue
        Me.T4.Location = New System.Drawing.Point(196, 133)
        Me.T4.Multiline = True
        Me.T4.Name = "T4"
        Me.T4.Size = New System.Drawing.Size(56, 24)
        Me.T4.TabIndex = 68
        '
        'T5
        '
        Me.T5.BackColor = System.Drawing.Color.White
        Me.T5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T5.ForeColor = System.Drawing.Color.SteelBlue
        Me.T5.Location = New System.Drawing.Point(260, 133)
        Me.T5.Multiline = True
        Me.T5.Name = "T5"
        Me.T5.Size = New System.Drawing.Size(56, 24)
        Me.T5.TabIndex = 69
        '
        'T6
        '
        Me.T6.BackColor = System.Drawing.Color.White
        Me.T6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T6.ForeColor = System.Drawing.Color.SteelBlue
        Me.T6.Location = New System.Drawing.Point(324, 133)
        Me.T6.Multiline = True
        Me.T6.Name = "T6"
        Me.T6.Size = New System.Drawing.Size(56, 24)
        Me.T6.TabIndex = 70
        '
        'Button1
        '
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(3, 203)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 71
        Me.Button1.Text = "Infos en ligne"
        '
        'Button2
        '
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Location = New System.Drawing.Point(155, 203)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.TabIndex = 74
        Me.Button2.Text = "Demande de licence"
        '
        'G6
        '
        Me.G6.BackColor = System.Drawing.Color.White
        Me.G6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G6.ForeColor = System.Drawing.Color.SteelBlue
        Me.G6.Location = New System.Drawing.Point(324, 173)
        Me.G6.Multiline = True
        Me.G6.Name = "G6"
        Me.G6.Size = New System.Drawing.Size(56, 24)
        Me.G6.TabIndex = 84
        Me.G6.Visible = False
        '
        'G5
        '
        Me.G5.BackColor = System.Drawing.Color.White
        Me.G5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G5.ForeColor = System.Drawing.Color.SteelBlue
        Me.G5.Location = New System.Drawing.Point(260, 173)
        Me.G5.Multiline = True
        Me.G5.Name = "G5"
        Me.G5.Size = New System.Drawing.Size(56, 24)
        Me.G5.TabIndex = 83
        Me.G5.Visible = False
        '
        'G4
        '
        Me.G4.BackColor = System.Drawing.Color.White
        Me.G4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G4.ForeColor = System.Drawing.Color.SteelBlue
        Me.G4.Location = New System.Drawing.Point(196, 173)
        Me.G4.Multiline = True
        Me.G4.Name = "G4"
        Me.G4.Size = New System.Drawing.Size(56, 24)
        Me.G4.TabIndex = 82
        Me.G4.Visible = False
        '
        'G3
        '
        Me.G3.BackColor = System.Drawing.Color.White
        Me.G3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G3.ForeColor = System.Drawing.Color.SteelBlue
        Me.G3.Location = New System.Drawing.Point(132, 173)
        Me.G3.Multiline = True
        Me.G3.Name = "G3"
        Me.G3.Size = New System.Drawing.Size(56, 24)
        Me.G3.TabIndex = 81
        Me.G3.Visible = False
        '
        'G2
        '
        Me.G2.BackColor = System.Drawing.Color.White
        Me.G2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G2.ForeColor = System.Drawing.Color.SteelBlue
        Me.G2.Location = New System.Drawing.Point(68, 173)
        Me.G2.Multiline = True
        Me.G2.Name = "G2"
        Me.G2.Size = New System.Drawing.Size(56, 24)
        Me.G2.TabIndex = 80
        Me.G2.Visible = False
        '
        'G1
        '
        Me.G1.BackColor = System.Drawing.Color.White
        Me.G1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G1.ForeColor = System.Drawing.Color.SteelBlue
        Me.G1.Location = New System.Drawing.Point(4, 173)
        Me.G1.Multiline = True
        Me.G1.Name = "G1"
        Me.G1.Size = New System.Drawing.Size(56, 24)
        Me.G1.TabIndex = 79
        Me.G1.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(12, 157)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "Clé du module de GEOCODAGE"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label3.Visible = False
        '
        'Machine
        '
        Me.Machine.BackColor = System.Drawing.Color.White
        Me.Machine.Enabled = False
        Me.Machine.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Machine.ForeColor = System.Drawing.Color.Crimson
        Me.Machine.Location = New System.Drawing.Point(188, 93)
        Me.Machine.Multiline = True
        Me.Machine.Name = "Machine"
        Me.Machine.Size = New System.Drawing.Size(120, 24)
        Me.Machine.TabIndex = 93
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(188, 69)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 24)
        Me.Label6.TabIndex = 92
        Me.Label6.Text = "Nom de machine"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'BarreTitre
        '
        Me.BarreTitre.Dock = System.Windows.Forms.DockStyle.Top
        Me.BarreTitre.Location = New System.Drawing.Point(0, 0)
        Me.BarreTitre.Name = "BarreTitre"
        Me.BarreTitre.Size = New System.Drawing.Size(397, 66)
        Me.BarreTitre.TabIndex = 94
        Me.BarreTitre.TabStop = False
        '
        'SaisieLicence
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(397, 285)
        Me.Controls.Add(Me.BarreTitre)
        Me.Controls.Add(Me.Machine)
        Me.Controls.Add(Me.G6)
        Me.Controls.Add(Me.G5)
        Me.Controls.Add(Me.G4)
        Me.Controls.Add(Me.G3)
        Me.Controls.Add(Me.G2)
        Me.Controls.Add(Me.G1)
        Me.Controls.Add(Me.T6)
        Me.Controls.Add(Me.T5)
        Me.Controls.Add(Me.T4)
        Me.Controls.Add(Me.T3)
        Me.Controls.Add(Me.T2)
        Me.Controls.Add(Me.T1)
        Me.Controls.Add(Me.User)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.SteelBlue
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "SaisieLicence"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Licence"
        CType(Me.BarreTitre, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents T1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents T2 As System.Windows.Forms.TextBox
    Friend WithEvents T3 As System.Windows.Forms.TextBox
    Friend WithEvents T4 As System.Windows.Forms.TextBox
    Friend WithEvents T5 As System.Windows.Forms.TextBox
    Friend WithEvents T6 As System.Windows.Forms.TextBox
    Friend WithEvents User As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents G6 As System.Windows.Forms.TextBox
    Friend WithEvents G5 As System.Windows.Forms.TextBox
    Friend WithEvents G4 As System.Windows.Forms.TextBox
    Friend WithEvents G3 As System.Windows.Forms.TextBox
    Friend WithEvents G2 As System.Windows.Forms.TextBox
    Friend WithEvents G1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Machine As System.Windows.Forms.TextBox
    Friend WithEvents BarreTitre As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
