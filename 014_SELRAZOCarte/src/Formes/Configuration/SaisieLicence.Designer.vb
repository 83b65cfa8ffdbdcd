Namespace Formes.Configuration
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SaisieLicence
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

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

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents T1 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents T2 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents T3 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents T4 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents T5 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents T6 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents User As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsAfficheLicence As System.Windows.Forms.CheckBox
    Friend WithEvents RT As System.Windows.Forms.RichTextBox
    Friend WithEvents DateExp As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents G6 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents G5 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents G4 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents G3 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents G2 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents G1 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.User = New Selrazo.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.T1 = New Selrazo.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.T2 = New Selrazo.Windows.Forms.TextBox
        Me.T3 = New Selrazo.Windows.Forms.TextBox
        Me.T4 = New Selrazo.Windows.Forms.TextBox
        Me.T5 = New Selrazo.Windows.Forms.TextBox
        Me.T6 = New Selrazo.Windows.Forms.TextBox
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsAfficheLicence = New System.Windows.Forms.CheckBox
        Me.RT = New System.Windows.Forms.RichTextBox
        Me.DateExp = New Selrazo.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.G6 = New Selrazo.Windows.Forms.TextBox
        Me.G5 = New Selrazo.Windows.Forms.TextBox
        Me.G4 = New Selrazo.Windows.Forms.TextBox
        Me.G3 = New Selrazo.Windows.Forms.TextBox
        Me.G2 = New Selrazo.Windows.Forms.TextBox
        Me.G1 = New Selrazo.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(560, 480)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 32)
        Me.Button4.TabIndex = 37
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(472, 480)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(72, 32)
        Me.Button3.TabIndex = 36
        Me.Button3.Text = "Appliquer"
        '
        'User
        '
        Me.User.BackColor = System.Drawing.Color.White
        Me.User.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.User.ForeColor = System.Drawing.Color.SteelBlue
        Me.User.Lines = New String(-1) {}
        Me.User.Location = New System.Drawing.Point(8, 360)
        Me.User.Multiline = True
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(176, 24)
        Me.User.TabIndex = 63
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 344)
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
        Me.T1.Lines = New String(-1) {}
        Me.T1.Location = New System.Drawing.Point(8, 400)
        Me.T1.Multiline = True
        Me.T1.Name = "T1"
        Me.T1.Size = New System.Drawing.Size(56, 24)
        Me.T1.TabIndex = 65
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(16, 384)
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
        Me.T2.Lines = New String(-1) {}
        Me.T2.Location = New System.Drawing.Point(72, 400)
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
        Me.T3.Lines = New String(-1) {}
        Me.T3.Location = New System.Drawing.Point(136, 400)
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
        Me.T4.Lines = New String(-1) {}
        Me.T4.Location = New System.Drawing.Point(200, 400)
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
        Me.T5.Lines = New String(-1) {}
        Me.T5.Location = New System.Drawing.Point(264, 400)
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
        Me.T6.Lines = New String(-1) {}
        Me.T6.Location = New System.Drawing.Point(328, 400)
        Me.T6.Multiline = True
        Me.T6.Name = "T6"
        Me.T6.Size = New System.Drawing.Size(56, 24)
        Me.T6.TabIndex = 70
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(8, 480)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 32)
        Me.Button1.TabIndex = 71
        Me.Button1.Text = "Inscription en ligne"
        '
        'IsAfficheLicence
        '
        Me.IsAfficheLicence.BackColor = System.Drawing.Color.Transparent
        Me.IsAfficheLicence.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsAfficheLicence.Location = New System.Drawing.Point(448, 336)
        Me.IsAfficheLicence.Name = "IsAfficheLicence"
        Me.IsAfficheLicence.Size = New System.Drawing.Size(176, 16)
        Me.IsAfficheLicence.TabIndex = 72
        Me.IsAfficheLicence.Text = "Ne plus afficher cette fenêtre"
        '
        'RT
        '
        Me.RT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RT.Location = New System.Drawing.Point(8, 8)
        Me.RT.Name = "RT"
        Me.RT.ReadOnly = True
        Me.RT.Size = New System.Drawing.Size(616, 320)
        Me.RT.TabIndex = 73
        Me.RT.Text = "RichTextBox1"
        '
        'DateExp
        '
        Me.DateExp.BackColor = System.Drawing.Color.White
        Me.DateExp.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DateExp.ForeColor = System.Drawing.Color.SteelBlue
        Me.DateExp.Lines = New String(-1) {}
        Me.DateExp.Location = New System.Drawing.Point(192, 360)
        Me.DateExp.Multiline = True
        Me.DateExp.Name = "DateExp"
        Me.DateExp.Size = New System.Drawing.Size(120, 24)
        Me.DateExp.TabIndex = 79
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(192, 336)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(120, 24)
        Me.Label4.TabIndex = 78
        Me.Label4.Text = "Date d'expiration jj/mm/aaaa (facultatif)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'G6
        '
        Me.G6.BackColor = System.Drawing.Color.White
        Me.G6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G6.ForeColor = System.Drawing.Color.SteelBlue
        Me.G6.Lines = New String(-1) {}
        Me.G6.Location = New System.Drawing.Point(328, 440)
        Me.G6.Multiline = True
        Me.G6.Name = "G6"
        Me.G6.Size = New System.Drawing.Size(56, 24)
        Me.G6.TabIndex = 91
        '
        'G5
        '
        Me.G5.BackColor = System.Drawing.Color.White
        Me.G5.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G5.ForeColor = System.Drawing.Color.SteelBlue
        Me.G5.Lines = New String(-1) {}
        Me.G5.Location = New System.Drawing.Point(264, 440)
        Me.G5.Multiline = True
        Me.G5.Name = "G5"
        Me.G5.Size = New System.Drawing.Size(56, 24)
        Me.G5.TabIndex = 90
        '
        'G4
        '
        Me.G4.BackColor = System.Drawing.Color.White
        Me.G4.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G4.ForeColor = System.Drawing.Color.SteelBlue
        Me.G4.Lines = New String(-1) {}
        Me.G4.Location = New System.Drawing.Point(200, 440)
        Me.G4.Multiline = True
        Me.G4.Name = "G4"
        Me.G4.Size = New System.Drawing.Size(56, 24)
        Me.G4.TabIndex = 89
        '
        'G3
        '
        Me.G3.BackColor = System.Drawing.Color.White
        Me.G3.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G3.ForeColor = System.Drawing.Color.SteelBlue
        Me.G3.Lines = New String(-1) {}
        Me.G3.Location = New System.Drawing.Point(136, 440)
        Me.G3.Multiline = True
        Me.G3.Name = "G3"
        Me.G3.Size = New System.Drawing.Size(56, 24)
        Me.G3.TabIndex = 88
        '
        'G2
        '
        Me.G2.BackColor = System.Drawing.Color.White
        Me.G2.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G2.ForeColor = System.Drawing.Color.SteelBlue
        Me.G2.Lines = New String(-1) {}
        Me.G2.Location = New System.Drawing.Point(72, 440)
        Me.G2.Multiline = True
        Me.G2.Name = "G2"
        Me.G2.Size = New System.Drawing.Size(56, 24)
        Me.G2.TabIndex = 87
        '
        'G1
        '
        Me.G1.BackColor = System.Drawing.Color.White
        Me.G1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G1.ForeColor = System.Drawing.Color.SteelBlue
        Me.G1.Lines = New String(-1) {}
        Me.G1.Location = New System.Drawing.Point(8, 440)
        Me.G1.Multiline = True
        Me.G1.Name = "G1"
        Me.G1.Size = New System.Drawing.Size(56, 24)
        Me.G1.TabIndex = 86
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 424)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 85
        Me.Label3.Text = "Clé du module de GEOCODAGE"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SaisieLicence
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(634, 520)
        Me.ControlBox = False
        Me.Controls.Add(Me.G6)
        Me.Controls.Add(Me.G5)
        Me.Controls.Add(Me.G4)
        Me.Controls.Add(Me.G3)
        Me.Controls.Add(Me.G2)
        Me.Controls.Add(Me.G1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DateExp)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.RT)
        Me.Controls.Add(Me.IsAfficheLicence)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.T6)
        Me.Controls.Add(Me.T5)
        Me.Controls.Add(Me.T4)
        Me.Controls.Add(Me.T3)
        Me.Controls.Add(Me.T2)
        Me.Controls.Add(Me.T1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.User)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.SteelBlue
        Me.Name = "SaisieLicence"
        Me.Text = "Licence"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
