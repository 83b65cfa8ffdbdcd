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
        Me.Button4.Location = New System.Drawing.Point(664, 424)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 32)
        Me.Button4.TabIndex = 37
        Me.Button4.Text = "Continuer"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(568, 424)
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
        Me.User.Location = New System.Drawing.Point(8, 272)
        Me.User.Multiline = True
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(176, 24)
        Me.User.TabIndex = 63
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 256)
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
        Me.T1.Location = New System.Drawing.Point(8, 312)
        Me.T1.Multiline = True
        Me.T1.Name = "T1"
        Me.T1.Size = New System.Drawing.Size(56, 24)
        Me.T1.TabIndex = 65
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(16, 296)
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
        Me.T2.Location = New System.Drawing.Point(72, 312)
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
        Me.T3.Location = New System.Drawing.Point(136, 312)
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
        Me.T4.Location = New System.Drawing.Point(200, 312)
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
        Me.T5.Location = New System.Drawing.Point(264, 312)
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
        Me.T6.Location = New System.Drawing.Point(328, 312)
        Me.T6.Multiline = True
        Me.T6.Name = "T6"
        Me.T6.Size = New System.Drawing.Size(56, 24)
        Me.T6.TabIndex = 70
        '
        'Button1
        '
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
        Me.IsAfficheLicence.Location = New System.Drawing.Point(496, 248)
        Me.IsAfficheLicence.Name = "IsAfficheLicence"
        Me.IsAfficheLicence.Size = New System.Drawing.Size(224, 32)
        Me.IsAfficheLicence.TabIndex = 72
        Me.IsAfficheLicence.Text = "Ne plus afficher cette fenêtre"
        Me.IsAfficheLicence.UseVisualStyleBackColor = False
        '
        'RT
        '
        Me.RT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RT.Location = New System.Drawing.Point(8, 8)
        Me.RT.Name = "RT"
        Me.RT.ReadOnly = True
        Me.RT.Size = New System.Drawing.Size(720, 232)
        Me.RT.TabIndex = 73
        Me.RT.Text = ""
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(160, 424)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(136, 32)
        Me.Button2.TabIndex = 74
        Me.Button2.Text = "Demande de licence"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(320, 248)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 24)
        Me.Label4.TabIndex = 76
        Me.Label4.Text = "Date d'expiration jj/mm/aaaa (facultatif)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DateExp
        '
        Me.DateExp.BackColor = System.Drawing.Color.White
        Me.DateExp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateExp.ForeColor = System.Drawing.Color.SteelBlue
        Me.DateExp.Location = New System.Drawing.Point(320, 272)
        Me.DateExp.Multiline = True
        Me.DateExp.Name = "DateExp"
        Me.DateExp.Size = New System.Drawing.Size(120, 24)
        Me.DateExp.TabIndex = 77
        '
        'G6
        '
        Me.G6.BackColor = System.Drawing.Color.White
        Me.G6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G6.ForeColor = System.Drawing.Color.SteelBlue
        Me.G6.Location = New System.Drawing.Point(328, 352)
        Me.G6.Multiline = True
        Me.G6.Name = "G6"
        Me.G6.Size = New System.Drawing.Size(56, 24)
        Me.G6.TabIndex = 84
        '
        'G5
        '
        Me.G5.BackColor = System.Drawing.Color.White
        Me.G5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G5.ForeColor = System.Drawing.Color.SteelBlue
        Me.G5.Location = New System.Drawing.Point(264, 352)
        Me.G5.Multiline = True
        Me.G5.Name = "G5"
        Me.G5.Size = New System.Drawing.Size(56, 24)
        Me.G5.TabIndex = 83
        '
        'G4
        '
        Me.G4.BackColor = System.Drawing.Color.White
        Me.G4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G4.ForeColor = System.Drawing.Color.SteelBlue
        Me.G4.Location = New System.Drawing.Point(200, 352)
        Me.G4.Multiline = True
        Me.G4.Name = "G4"
        Me.G4.Size = New System.Drawing.Size(56, 24)
        Me.G4.TabIndex = 82
        '
        'G3
        '
        Me.G3.BackColor = System.Drawing.Color.White
        Me.G3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G3.ForeColor = System.Drawing.Color.SteelBlue
        Me.G3.Location = New System.Drawing.Point(136, 352)
        Me.G3.Multiline = True
        Me.G3.Name = "G3"
        Me.G3.Size = New System.Drawing.Size(56, 24)
        Me.G3.TabIndex = 81
        '
        'G2
        '
        Me.G2.BackColor = System.Drawing.Color.White
        Me.G2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G2.ForeColor = System.Drawing.Color.SteelBlue
        Me.G2.Location = New System.Drawing.Point(72, 352)
        Me.G2.Multiline = True
        Me.G2.Name = "G2"
        Me.G2.Size = New System.Drawing.Size(56, 24)
        Me.G2.TabIndex = 80
        '
        'G1
        '
        Me.G1.BackColor = System.Drawing.Color.White
        Me.G1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G1.ForeColor = System.Drawing.Color.SteelBlue
        Me.G1.Location = New System.Drawing.Point(8, 352)
        Me.G1.Multiline = True
        Me.G1.Name = "G1"
        Me.G1.Size = New System.Drawing.Size(56, 24)
        Me.G1.TabIndex = 79
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 336)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "Clé du module de GEOCODAGE"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'P6
        '
        Me.P6.BackColor = System.Drawing.Color.White
        Me.P6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P6.ForeColor = System.Drawing.Color.SteelBlue
        Me.P6.Location = New System.Drawing.Point(328, 392)
        Me.P6.Multiline = True
        Me.P6.Name = "P6"
        Me.P6.Size = New System.Drawing.Size(56, 24)
        Me.P6.TabIndex = 91
        '
        'P5
        '
        Me.P5.BackColor = System.Drawing.Color.White
        Me.P5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P5.ForeColor = System.Drawing.Color.SteelBlue
        Me.P5.Location = New System.Drawing.Point(264, 392)
        Me.P5.Multiline = True
        Me.P5.Name = "P5"
        Me.P5.Size = New System.Drawing.Size(56, 24)
        Me.P5.TabIndex = 90
        '
        'P4
        '
        Me.P4.BackColor = System.Drawing.Color.White
        Me.P4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P4.ForeColor = System.Drawing.Color.SteelBlue
        Me.P4.Location = New System.Drawing.Point(200, 392)
        Me.P4.Multiline = True
        Me.P4.Name = "P4"
        Me.P4.Size = New System.Drawing.Size(56, 24)
        Me.P4.TabIndex = 89
        '
        'P3
        '
        Me.P3.BackColor = System.Drawing.Color.White
        Me.P3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P3.ForeColor = System.Drawing.Color.SteelBlue
        Me.P3.Location = New System.Drawing.Point(136, 392)
        Me.P3.Multiline = True
        Me.P3.Name = "P3"
        Me.P3.Size = New System.Drawing.Size(56, 24)
        Me.P3.TabIndex = 88
        '
        'P2
        '
        Me.P2.BackColor = System.Drawing.Color.White
        Me.P2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P2.ForeColor = System.Drawing.Color.SteelBlue
        Me.P2.Location = New System.Drawing.Point(72, 392)
        Me.P2.Multiline = True
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(56, 24)
        Me.P2.TabIndex = 87
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.White
        Me.P1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P1.ForeColor = System.Drawing.Color.SteelBlue
        Me.P1.Location = New System.Drawing.Point(8, 392)
        Me.P1.Multiline = True
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(56, 24)
        Me.P1.TabIndex = 86
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(16, 376)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 16)
        Me.Label5.TabIndex = 85
        Me.Label5.Text = "Clé du module GPS"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Machine
        '
        Me.Machine.BackColor = System.Drawing.Color.White
        Me.Machine.Enabled = False
        Me.Machine.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Machine.ForeColor = System.Drawing.Color.Crimson
        Me.Machine.Location = New System.Drawing.Point(192, 272)
        Me.Machine.Multiline = True
        Me.Machine.Name = "Machine"
        Me.Machine.Size = New System.Drawing.Size(120, 24)
        Me.Machine.TabIndex = 93
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(192, 248)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 24)
        Me.Label6.TabIndex = 92
        Me.Label6.Text = "Nom de machine"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PGM
        '
        Me.PGM.Location = New System.Drawing.Point(400, 320)
        Me.PGM.Name = "PGM"
        Me.PGM.Size = New System.Drawing.Size(328, 96)
        Me.PGM.TabIndex = 94
        Me.PGM.Text = ""
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(400, 304)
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
End Class
