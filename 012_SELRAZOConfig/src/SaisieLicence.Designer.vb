<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaisieLicence
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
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
        Me.IsAfficheLicence = New System.Windows.Forms.CheckBox
        Me.RT = New System.Windows.Forms.RichTextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label4 = New System.Windows.Forms.Label
        Me.DateExp = New System.Windows.Forms.TextBox
        Me.G6 = New System.Windows.Forms.TextBox
        Me.G5 = New System.Windows.Forms.TextBox
        Me.G4 = New System.Windows.Forms.TextBox
        Me.G3 = New System.Windows.Forms.TextBox
        Me.G2 = New System.Windows.Forms.TextBox
        Me.G1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.P6 = New System.Windows.Forms.TextBox
        Me.P5 = New System.Windows.Forms.TextBox
        Me.P4 = New System.Windows.Forms.TextBox
        Me.P3 = New System.Windows.Forms.TextBox
        Me.P2 = New System.Windows.Forms.TextBox
        Me.P1 = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Machine = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.PGM = New System.Windows.Forms.RichTextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.Location = New System.Drawing.Point(400, 424)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(328, 32)
        Me.Button4.TabIndex = 37
        Me.Button4.Text = "Continuer"
        '
        'Button3
        '
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.Location = New System.Drawing.Point(12, 384)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(180, 32)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Appliquer"
        '
        'User
        '
        Me.User.BackColor = System.Drawing.Color.White
        Me.User.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.User.ForeColor = System.Drawing.SystemColors.ControlText
        Me.User.Location = New System.Drawing.Point(8, 309)
        Me.User.Multiline = True
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(120, 24)
        Me.User.TabIndex = 63
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(5, 292)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 16)
        Me.Label1.TabIndex = 62
        Me.Label1.Text = "Nom d'utilisateur"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'T1
        '
        Me.T1.BackColor = System.Drawing.Color.White
        Me.T1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.T1.Location = New System.Drawing.Point(8, 349)
        Me.T1.Multiline = True
        Me.T1.Name = "T1"
        Me.T1.Size = New System.Drawing.Size(56, 24)
        Me.T1.TabIndex = 65
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 333)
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
        Me.T2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.T2.Location = New System.Drawing.Point(72, 349)
        Me.T2.Multiline = True
        Me.T2.Name = "T2"
        Me.T2.Size = New System.Drawing.Size(56, 24)
        Me.T2.TabIndex = 66
        '
        'T3
        '
        Me.T3.BackColor = System.Drawing.Color.White
        Me.T3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.T3.Location = New System.Drawing.Point(136, 349)
        Me.T3.Multiline = True
        Me.T3.Name = "T3"
        Me.T3.Size = New System.Drawing.Size(56, 24)
        Me.T3.TabIndex = 67
        '
        'T4
        '
        Me.T4.BackColor = System.Drawing.Color.White
        Me.T4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.T4.Location = New System.Drawing.Point(200, 349)
        Me.T4.Multiline = True
        Me.T4.Name = "T4"
        Me.T4.Size = New System.Drawing.Size(56, 24)
        Me.T4.TabIndex = 68
        '
        'T5
        '
        Me.T5.BackColor = System.Drawing.Color.White
        Me.T5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.T5.Location = New System.Drawing.Point(264, 349)
        Me.T5.Multiline = True
        Me.T5.Name = "T5"
        Me.T5.Size = New System.Drawing.Size(56, 24)
        Me.T5.TabIndex = 69
        '
        'T6
        '
        Me.T6.BackColor = System.Drawing.Color.White
        Me.T6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.T6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.T6.Location = New System.Drawing.Point(328, 349)
        Me.T6.Multiline = True
        Me.T6.Name = "T6"
        Me.T6.Size = New System.Drawing.Size(56, 24)
        Me.T6.TabIndex = 70
        '
        'Button1
        '
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(8, 424)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 71
        Me.Button1.Text = "Infos en ligne"
        '
        'IsAfficheLicence
        '
        Me.IsAfficheLicence.BackColor = System.Drawing.Color.Transparent
        Me.IsAfficheLicence.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsAfficheLicence.ForeColor = System.Drawing.SystemColors.ControlText
        Me.IsAfficheLicence.Location = New System.Drawing.Point(496, 266)
        Me.IsAfficheLicence.Name = "IsAfficheLicence"
        Me.IsAfficheLicence.Size = New System.Drawing.Size(224, 23)
        Me.IsAfficheLicence.TabIndex = 72
        Me.IsAfficheLicence.Text = "Ne plus afficher cette fenêtre"
        Me.IsAfficheLicence.UseVisualStyleBackColor = False
        '
        'RT
        '
        Me.RT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RT.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RT.Location = New System.Drawing.Point(8, 8)
        Me.RT.Name = "RT"
        Me.RT.ReadOnly = True
        Me.RT.Size = New System.Drawing.Size(720, 232)
        Me.RT.TabIndex = 73
        Me.RT.Text = ""
        '
        'Button2
        '
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Location = New System.Drawing.Point(160, 424)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.TabIndex = 74
        Me.Button2.Text = "Demande de licence"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(264, 271)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 38)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "Date d'expiration jj/mm/aaaa (facultatif)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label4.Visible = False
        '
        'DateExp
        '
        Me.DateExp.BackColor = System.Drawing.Color.White
        Me.DateExp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateExp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DateExp.Location = New System.Drawing.Point(264, 309)
        Me.DateExp.Multiline = True
        Me.DateExp.Name = "DateExp"
        Me.DateExp.Size = New System.Drawing.Size(120, 24)
        Me.DateExp.TabIndex = 77
        Me.DateExp.Visible = False
        '
        'G6
        '
        Me.G6.BackColor = System.Drawing.Color.White
        Me.G6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.G6.Location = New System.Drawing.Point(594, 119)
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
        Me.G5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.G5.Location = New System.Drawing.Point(530, 119)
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
        Me.G4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.G4.Location = New System.Drawing.Point(466, 119)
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
        Me.G3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.G3.Location = New System.Drawing.Point(402, 119)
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
        Me.G2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.G2.Location = New System.Drawing.Point(338, 119)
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
        Me.G1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.G1.Location = New System.Drawing.Point(274, 119)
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
        Me.Label3.Location = New System.Drawing.Point(282, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "Clé du module de GEOCODAGE"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label3.Visible = False
        '
        'P6
        '
        Me.P6.BackColor = System.Drawing.Color.White
        Me.P6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.P6.Location = New System.Drawing.Point(594, 159)
        Me.P6.Multiline = True
        Me.P6.Name = "P6"
        Me.P6.Size = New System.Drawing.Size(56, 24)
        Me.P6.TabIndex = 91
        Me.P6.Visible = False
        '
        'P5
        '
        Me.P5.BackColor = System.Drawing.Color.White
        Me.P5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.P5.Location = New System.Drawing.Point(530, 159)
        Me.P5.Multiline = True
        Me.P5.Name = "P5"
        Me.P5.Size = New System.Drawing.Size(56, 24)
        Me.P5.TabIndex = 90
        Me.P5.Visible = False
        '
        'P4
        '
        Me.P4.BackColor = System.Drawing.Color.White
        Me.P4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.P4.Location = New System.Drawing.Point(466, 159)
        Me.P4.Multiline = True
        Me.P4.Name = "P4"
        Me.P4.Size = New System.Drawing.Size(56, 24)
        Me.P4.TabIndex = 89
        Me.P4.Visible = False
        '
        'P3
        '
        Me.P3.BackColor = System.Drawing.Color.White
        Me.P3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.P3.Location = New System.Drawing.Point(402, 159)
        Me.P3.Multiline = True
        Me.P3.Name = "P3"
        Me.P3.Size = New System.Drawing.Size(56, 24)
        Me.P3.TabIndex = 88
        Me.P3.Visible = False
        '
        'P2
        '
        Me.P2.BackColor = System.Drawing.Color.White
        Me.P2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.P2.Location = New System.Drawing.Point(338, 159)
        Me.P2.Multiline = True
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(56, 24)
        Me.P2.TabIndex = 87
        Me.P2.Visible = False
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.White
        Me.P1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.P1.Location = New System.Drawing.Point(274, 159)
        Me.P1.Multiline = True
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(56, 24)
        Me.P1.TabIndex = 86
        Me.P1.Visible = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(282, 143)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 16)
        Me.Label5.TabIndex = 85
        Me.Label5.Text = "Clé du module GPS"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.Label5.Visible = False
        '
        'Machine
        '
        Me.Machine.BackColor = System.Drawing.Color.White
        Me.Machine.Enabled = False
        Me.Machine.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Machine.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Machine.Location = New System.Drawing.Point(136, 309)
        Me.Machine.Multiline = True
        Me.Machine.Name = "Machine"
        Me.Machine.Size = New System.Drawing.Size(120, 24)
        Me.Machine.TabIndex = 93
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(136, 285)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 24)
        Me.Label6.TabIndex = 92
        Me.Label6.Text = "Nom de machine"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PGM
        '
        Me.PGM.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PGM.Location = New System.Drawing.Point(400, 309)
        Me.PGM.Name = "PGM"
        Me.PGM.Size = New System.Drawing.Size(328, 107)
        Me.PGM.TabIndex = 94
        Me.PGM.Text = ""
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(400, 292)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(320, 16)
        Me.Label7.TabIndex = 95
        Me.Label7.Text = "Programme (les autres champs doivent rester vide)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SaisieLicence
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(738, 464)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.PGM)
        Me.Controls.Add(Me.Machine)
        Me.Controls.Add(Me.P6)
        Me.Controls.Add(Me.P5)
        Me.Controls.Add(Me.P4)
        Me.Controls.Add(Me.P3)
        Me.Controls.Add(Me.P2)
        Me.Controls.Add(Me.P1)
        Me.Controls.Add(Me.G6)
        Me.Controls.Add(Me.G5)
        Me.Controls.Add(Me.G4)
        Me.Controls.Add(Me.G3)
        Me.Controls.Add(Me.G2)
        Me.Controls.Add(Me.G1)
        Me.Controls.Add(Me.DateExp)
        Me.Controls.Add(Me.T6)
        Me.Controls.Add(Me.T5)
        Me.Controls.Add(Me.T4)
        Me.Controls.Add(Me.T3)
        Me.Controls.Add(Me.T2)
        Me.Controls.Add(Me.T1)
        Me.Controls.Add(Me.User)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.RT)
        Me.Controls.Add(Me.IsAfficheLicence)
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
    Friend WithEvents IsAfficheLicence As System.Windows.Forms.CheckBox
    Friend WithEvents RT As System.Windows.Forms.RichTextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DateExp As System.Windows.Forms.TextBox
    Friend WithEvents G6 As System.Windows.Forms.TextBox
    Friend WithEvents G5 As System.Windows.Forms.TextBox
    Friend WithEvents G4 As System.Windows.Forms.TextBox
    Friend WithEvents G3 As System.Windows.Forms.TextBox
    Friend WithEvents G2 As System.Windows.Forms.TextBox
    Friend WithEvents G1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents P6 As System.Windows.Forms.TextBox
    Friend WithEvents P5 As System.Windows.Forms.TextBox
    Friend WithEvents P4 As System.Windows.Forms.TextBox
    Friend WithEvents P3 As System.Windows.Forms.TextBox
    Friend WithEvents P2 As System.Windows.Forms.TextBox
    Friend WithEvents P1 As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Machine As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PGM As System.Windows.Forms.RichTextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
