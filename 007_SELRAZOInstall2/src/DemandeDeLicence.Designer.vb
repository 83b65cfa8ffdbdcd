<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DemandeDeLicence
    Inherits SELRAZO.Install2.MyToolBoxStyle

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

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents NOM As System.Windows.Forms.TextBox
    Friend WithEvents PRENOM As System.Windows.Forms.TextBox
    Friend WithEvents ADRESSE As System.Windows.Forms.TextBox
    Friend WithEvents CP As System.Windows.Forms.TextBox
    Friend WithEvents VILLE As System.Windows.Forms.TextBox
    Friend WithEvents TFIXE As System.Windows.Forms.TextBox
    Friend WithEvents TPORT As System.Windows.Forms.TextBox
    Friend WithEvents PROF As System.Windows.Forms.TextBox
    Friend WithEvents EMAIL As System.Windows.Forms.TextBox
    Friend WithEvents IsEvaluation As System.Windows.Forms.RadioButton
    Friend WithEvents IsComplet As System.Windows.Forms.RadioButton
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Machine As System.Windows.Forms.TextBox
    Friend WithEvents Aide As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.NOM = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.PRENOM = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.ADRESSE = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.CP = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.VILLE = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.TFIXE = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.TPORT = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.PROF = New System.Windows.Forms.TextBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.EMAIL = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.IsEvaluation = New System.Windows.Forms.RadioButton
        Me.IsComplet = New System.Windows.Forms.RadioButton
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.Machine = New System.Windows.Forms.TextBox
        Me.Aide = New System.Windows.Forms.Label
        Me.Button2 = New System.Windows.Forms.Button
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Aide)
        Me.PanelControls.Controls.Add(Me.Machine)
        Me.PanelControls.Controls.Add(Me.EMAIL)
        Me.PanelControls.Controls.Add(Me.PROF)
        Me.PanelControls.Controls.Add(Me.TPORT)
        Me.PanelControls.Controls.Add(Me.TFIXE)
        Me.PanelControls.Controls.Add(Me.VILLE)
        Me.PanelControls.Controls.Add(Me.CP)
        Me.PanelControls.Controls.Add(Me.ADRESSE)
        Me.PanelControls.Controls.Add(Me.PRENOM)
        Me.PanelControls.Controls.Add(Me.NOM)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Label15)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(607, 537)
        '
        'NOM
        '
        Me.NOM.BackColor = System.Drawing.Color.White
        Me.NOM.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NOM.ForeColor = System.Drawing.Color.SteelBlue
        Me.NOM.Location = New System.Drawing.Point(140, 75)
        Me.NOM.Multiline = True
        Me.NOM.Name = "NOM"
        Me.NOM.Size = New System.Drawing.Size(176, 24)
        Me.NOM.TabIndex = 65
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 75)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 24)
        Me.Label1.TabIndex = 64
        Me.Label1.Text = "Nom"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PRENOM
        '
        Me.PRENOM.BackColor = System.Drawing.Color.White
        Me.PRENOM.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PRENOM.ForeColor = System.Drawing.Color.SteelBlue
        Me.PRENOM.Location = New System.Drawing.Point(140, 107)
        Me.PRENOM.Multiline = True
        Me.PRENOM.Name = "PRENOM"
        Me.PRENOM.Size = New System.Drawing.Size(176, 24)
        Me.PRENOM.TabIndex = 67
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 107)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 16)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "Prénom"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ADRESSE
        '
        Me.ADRESSE.BackColor = System.Drawing.Color.White
        Me.ADRESSE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ADRESSE.ForeColor = System.Drawing.Color.SteelBlue
        Me.ADRESSE.Location = New System.Drawing.Point(140, 179)
        Me.ADRESSE.Multiline = True
        Me.ADRESSE.Name = "ADRESSE"
        Me.ADRESSE.Size = New System.Drawing.Size(440, 24)
        Me.ADRESSE.TabIndex = 69
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 179)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(104, 16)
        Me.Label3.TabIndex = 68
        Me.Label3.Text = "Adresse"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CP
        '
        Me.CP.BackColor = System.Drawing.Color.White
        Me.CP.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CP.ForeColor = System.Drawing.Color.SteelBlue
        Me.CP.Location = New System.Drawing.Point(140, 211)
        Me.CP.Multiline = True
        Me.CP.Name = "CP"
        Me.CP.Size = New System.Drawing.Size(104, 24)
        Me.CP.TabIndex = 71
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 211)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 16)
        Me.Label4.TabIndex = 70
        Me.Label4.Text = "Code postal"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VILLE
        '
        Me.VILLE.BackColor = System.Drawing.Color.White
        Me.VILLE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.VILLE.ForeColor = System.Drawing.Color.SteelBlue
        Me.VILLE.Location = New System.Drawing.Point(140, 243)
        Me.VILLE.Multiline = True
        Me.VILLE.Name = "VILLE"
        Me.VILLE.Size = New System.Drawing.Size(264, 24)
        Me.VILLE.TabIndex = 73
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 243)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 16)
        Me.Label5.TabIndex = 72
        Me.Label5.Text = "Ville"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TFIXE
        '
        Me.TFIXE.BackColor = System.Drawing.Color.White
        Me.TFIXE.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TFIXE.ForeColor = System.Drawing.Color.SteelBlue
        Me.TFIXE.Location = New System.Drawing.Point(140, 275)
        Me.TFIXE.Multiline = True
        Me.TFIXE.Name = "TFIXE"
        Me.TFIXE.Size = New System.Drawing.Size(176, 24)
        Me.TFIXE.TabIndex = 75
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 275)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 16)
        Me.Label6.TabIndex = 74
        Me.Label6.Text = "Telephone fixe"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TPORT
        '
        Me.TPORT.BackColor = System.Drawing.Color.White
        Me.TPORT.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TPORT.ForeColor = System.Drawing.Color.SteelBlue
        Me.TPORT.Location = New System.Drawing.Point(140, 307)
        Me.TPORT.Multiline = True
        Me.TPORT.Name = "TPORT"
        Me.TPORT.Size = New System.Drawing.Size(176, 24)
        Me.TPORT.TabIndex = 77
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 307)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 16)
        Me.Label7.TabIndex = 76
        Me.Label7.Text = "Telephone portable"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PROF
        '
        Me.PROF.BackColor = System.Drawing.Color.White
        Me.PROF.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PROF.ForeColor = System.Drawing.Color.SteelBlue
        Me.PROF.Location = New System.Drawing.Point(140, 339)
        Me.PROF.Multiline = True
        Me.PROF.Name = "PROF"
        Me.PROF.Size = New System.Drawing.Size(264, 24)
        Me.PROF.TabIndex = 79
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(12, 339)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(104, 16)
        Me.Label8.TabIndex = 78
        Me.Label8.Text = "Profession"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Red
        Me.Label10.Location = New System.Drawing.Point(116, 75)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 16)
        Me.Label10.TabIndex = 83
        Me.Label10.Text = "*"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.Red
        Me.Label11.Location = New System.Drawing.Point(116, 107)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 16)
        Me.Label11.TabIndex = 84
        Me.Label11.Text = "*"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.Red
        Me.Label12.Location = New System.Drawing.Point(116, 139)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(24, 16)
        Me.Label12.TabIndex = 87
        Me.Label12.Text = "*"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EMAIL
        '
        Me.EMAIL.BackColor = System.Drawing.Color.White
        Me.EMAIL.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EMAIL.ForeColor = System.Drawing.Color.SteelBlue
        Me.EMAIL.Location = New System.Drawing.Point(140, 139)
        Me.EMAIL.Multiline = True
        Me.EMAIL.Name = "EMAIL"
        Me.EMAIL.Size = New System.Drawing.Size(344, 24)
        Me.EMAIL.TabIndex = 86
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(12, 139)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(104, 16)
        Me.Label13.TabIndex = 85
        Me.Label13.Text = "e-mail"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Red
        Me.Label14.Location = New System.Drawing.Point(116, 475)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(24, 16)
        Me.Label14.TabIndex = 88
        Me.Label14.Text = "(*)"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(148, 475)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(280, 16)
        Me.Label15.TabIndex = 89
        Me.Label15.Text = "champs requis pour l'obtention d'un numéro de licence"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.IsEvaluation)
        Me.GroupBox1.Controls.Add(Me.IsComplet)
        Me.GroupBox1.Location = New System.Drawing.Point(140, 371)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(320, 88)
        Me.GroupBox1.TabIndex = 90
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Type de licence"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(184, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 64)
        Me.Button1.TabIndex = 92
        Me.Button1.Text = "Consulter les licences en ligne"
        '
        'IsEvaluation
        '
        Me.IsEvaluation.Checked = True
        Me.IsEvaluation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsEvaluation.Location = New System.Drawing.Point(36, 48)
        Me.IsEvaluation.Name = "IsEvaluation"
        Me.IsEvaluation.Size = New System.Drawing.Size(120, 16)
        Me.IsEvaluation.TabIndex = 84
        Me.IsEvaluation.TabStop = True
        Me.IsEvaluation.Text = "Evaluation"
        '
        'IsComplet
        '
        Me.IsComplet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.IsComplet.Location = New System.Drawing.Point(36, 24)
        Me.IsComplet.Name = "IsComplet"
        Me.IsComplet.Size = New System.Drawing.Size(120, 16)
        Me.IsComplet.TabIndex = 83
        Me.IsComplet.Text = "Complète"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(516, 507)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 24)
        Me.Button4.TabIndex = 92
        Me.Button4.Text = "Fermer"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(356, 507)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(152, 24)
        Me.Button3.TabIndex = 91
        Me.Button3.Text = "Soumettre la demande"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(332, 75)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(104, 24)
        Me.Label9.TabIndex = 93
        Me.Label9.Text = "Nom de machine"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Machine
        '
        Me.Machine.BackColor = System.Drawing.Color.White
        Me.Machine.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Machine.ForeColor = System.Drawing.Color.SteelBlue
        Me.Machine.Location = New System.Drawing.Point(444, 75)
        Me.Machine.Multiline = True
        Me.Machine.Name = "Machine"
        Me.Machine.ReadOnly = True
        Me.Machine.Size = New System.Drawing.Size(136, 24)
        Me.Machine.TabIndex = 94
        '
        'Aide
        '
        Me.Aide.Location = New System.Drawing.Point(12, 3)
        Me.Aide.Name = "Aide"
        Me.Aide.Size = New System.Drawing.Size(584, 48)
        Me.Aide.TabIndex = 95
        Me.Aide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 507)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(296, 24)
        Me.Button2.TabIndex = 96
        Me.Button2.Text = "Générer le texte pour l'envoyer par mail"
        '
        'DemandeDeLicence
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(607, 537)
        Me.Name = "DemandeDeLicence"
        Me.Text = "Demande de licence"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
