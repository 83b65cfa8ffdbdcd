Namespace Formes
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
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents T1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents T2 As System.Windows.Forms.TextBox
    Friend WithEvents T3 As System.Windows.Forms.TextBox
    Friend WithEvents T4 As System.Windows.Forms.TextBox
    Friend WithEvents T5 As System.Windows.Forms.TextBox
    Friend WithEvents T6 As System.Windows.Forms.TextBox
    Friend WithEvents User As System.Windows.Forms.TextBox
    Friend WithEvents G6 As System.Windows.Forms.TextBox
    Friend WithEvents G5 As System.Windows.Forms.TextBox
    Friend WithEvents G4 As System.Windows.Forms.TextBox
    Friend WithEvents G3 As System.Windows.Forms.TextBox
    Friend WithEvents G2 As System.Windows.Forms.TextBox
    Friend WithEvents G1 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Machine As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SaisieLicence))
        Me.User = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.T1 = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.T2 = New System.Windows.Forms.TextBox
        Me.T3 = New System.Windows.Forms.TextBox
        Me.T4 = New System.Windows.Forms.TextBox
        Me.T5 = New System.Windows.Forms.TextBox
        Me.T6 = New System.Windows.Forms.TextBox
        Me.G6 = New System.Windows.Forms.TextBox
        Me.G5 = New System.Windows.Forms.TextBox
        Me.G4 = New System.Windows.Forms.TextBox
        Me.G3 = New System.Windows.Forms.TextBox
        Me.G2 = New System.Windows.Forms.TextBox
        Me.G1 = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Machine = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Machine)
        Me.PanelControls.Controls.Add(Me.G6)
        Me.PanelControls.Controls.Add(Me.G5)
        Me.PanelControls.Controls.Add(Me.G4)
        Me.PanelControls.Controls.Add(Me.G3)
        Me.PanelControls.Controls.Add(Me.G2)
        Me.PanelControls.Controls.Add(Me.G1)
        Me.PanelControls.Controls.Add(Me.T6)
        Me.PanelControls.Controls.Add(Me.T5)
        Me.PanelControls.Controls.Add(Me.T4)
        Me.PanelControls.Controls.Add(Me.T3)
        Me.PanelControls.Controls.Add(Me.T2)
        Me.PanelControls.Controls.Add(Me.T1)
        Me.PanelControls.Controls.Add(Me.User)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PanelControls.Size = New System.Drawing.Size(384, 161)
        '
        'User
        '
        Me.User.BackColor = System.Drawing.Color.White
        Me.User.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.User.ForeColor = System.Drawing.Color.SteelBlue
        Me.User.Location = New System.Drawing.Point(4, 25)
        Me.User.Multiline = True
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(176, 24)
        Me.User.TabIndex = 63
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(12, 9)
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
        Me.T1.Location = New System.Drawing.Point(4, 65)
        Me.T1.Multiline = True
        Me.T1.Name = "T1"
        Me.T1.Size = New System.Drawing.Size(56, 24)
        Me.T1.TabIndex = 65
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(12, 49)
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
        Me.T2.Location = New System.Drawing.Point(68, 65)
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
        Me.T3.Location = New System.Drawing.Point(132, 65)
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
        Me.T4.Location = New System.Drawing.Point(196, 65)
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
        Me.T5.Location = New System.Drawing.Point(260, 65)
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
        Me.T6.Location = New System.Drawing.Point(324, 65)
        Me.T6.Multiline = True
        Me.T6.Name = "T6"
        Me.T6.Size = New System.Drawing.Size(56, 24)
        Me.T6.TabIndex = 70
        '
        'G6
        '
        Me.G6.BackColor = System.Drawing.Color.White
        Me.G6.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.G6.ForeColor = System.Drawing.Color.SteelBlue
        Me.G6.Location = New System.Drawing.Point(324, 105)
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
        Me.G5.Location = New System.Drawing.Point(260, 105)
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
        Me.G4.Location = New System.Drawing.Point(196, 105)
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
        Me.G3.Location = New System.Drawing.Point(132, 105)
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
        Me.G2.Location = New System.Drawing.Point(68, 105)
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
        Me.G1.Location = New System.Drawing.Point(4, 105)
        Me.G1.Multiline = True
        Me.G1.Name = "G1"
        Me.G1.Size = New System.Drawing.Size(56, 24)
        Me.G1.TabIndex = 79
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(12, 89)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 78
        Me.Label3.Text = "Clé du module de GEOCODAGE"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Machine
        '
        Me.Machine.BackColor = System.Drawing.Color.White
        Me.Machine.Enabled = False
        Me.Machine.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Machine.ForeColor = System.Drawing.Color.Crimson
        Me.Machine.Location = New System.Drawing.Point(188, 25)
        Me.Machine.Multiline = True
        Me.Machine.Name = "Machine"
        Me.Machine.Size = New System.Drawing.Size(120, 24)
        Me.Machine.TabIndex = 93
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(188, 1)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 24)
        Me.Label6.TabIndex = 92
        Me.Label6.Text = "Nom de machine"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = Nothing
        Me.Button1.ImageString = "Licence"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(4, 135)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(135, 32)
        Me.Button1.TabIndex = 289
        Me.Button1.Text = "Infos en ligne"
        Me.Button1.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = Nothing
        Me.Button4.ImageString = "Licence"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(145, 135)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(235, 32)
        Me.Button4.TabIndex = 288
        Me.Button4.Text = "Demande de licence"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = Nothing
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(290, 173)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(90, 32)
        Me.Button3.TabIndex = 287
        Me.Button3.Text = "Fermer"
        Me.Button3.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = Nothing
        Me.Button5.ImageString = "ValiderVert"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(188, 173)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(96, 32)
        Me.Button5.TabIndex = 286
        Me.Button5.Text = "Appliquer"
        Me.Button5.Texte = Nothing
        '
        'SaisieLicence
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 211)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Icon = Nothing
        Me.IsHeader = True
        Me.Name = "SaisieLicence"
        Me.Text = "Licence Cynorel"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
