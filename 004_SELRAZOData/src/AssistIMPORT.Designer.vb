<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AssistIMPORT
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistIMPORT))
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FicSource = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Sp = New System.Windows.Forms.RadioButton()
        Me.Ta = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AuT = New Selrazo.Windows.Forms.TextBox()
        Me.PTV = New System.Windows.Forms.RadioButton()
        Me.V = New System.Windows.Forms.RadioButton()
        Me.Au = New System.Windows.Forms.RadioButton()
        Me.PT = New System.Windows.Forms.RadioButton()
        Me.ID = New Selrazo.Windows.Forms.ImportDonnees(Me.components)
        Me.Nom = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.NinFirstL = New System.Windows.Forms.CheckBox()
        Me.LNoms = New Selrazo.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LTypes = New Selrazo.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Libr = New System.Windows.Forms.ComboBox()
        Me.ScanL = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.ID, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ScanL, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.ScanL)
        Me.PanelControls.Controls.Add(Me.Libr)
        Me.PanelControls.Controls.Add(Me.LTypes)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.LNoms)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.NinFirstL)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.Nom)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.ID)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.FicSource)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(546, 560)
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(456, 528)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(80, 24)
        Me.Button3.TabIndex = 39
        Me.Button3.Text = "Fermer"
        Me.Button3.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Play"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = ""
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(360, 528)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 38
        Me.Button2.Text = "Lancer"
        Me.Button2.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = "FolderOpen"
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = ""
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(448, 24)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 43
        Me.Button4.Text = "Parcourir"
        Me.Button4.Texte = Nothing
        '
        'FicSource
        '
        Me.FicSource.BackColor = System.Drawing.Color.White
        Me.FicSource.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FicSource.Lines = New String(-1) {}
        Me.FicSource.Location = New System.Drawing.Point(16, 24)
        Me.FicSource.Name = "FicSource"
        Me.FicSource.Size = New System.Drawing.Size(424, 20)
        Me.FicSource.TabIndex = 42
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(16, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(200, 16)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Fichier source de données"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Sp)
        Me.GroupBox1.Controls.Add(Me.Ta)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.AuT)
        Me.GroupBox1.Controls.Add(Me.PTV)
        Me.GroupBox1.Controls.Add(Me.V)
        Me.GroupBox1.Controls.Add(Me.Au)
        Me.GroupBox1.Controls.Add(Me.PT)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 104)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(520, 72)
        Me.GroupBox1.TabIndex = 44
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Délimiteur"
        '
        'Sp
        '
        Me.Sp.Location = New System.Drawing.Point(336, 24)
        Me.Sp.Name = "Sp"
        Me.Sp.Size = New System.Drawing.Size(64, 16)
        Me.Sp.TabIndex = 46
        Me.Sp.Text = "Espace"
        '
        'Ta
        '
        Me.Ta.Location = New System.Drawing.Point(264, 24)
        Me.Ta.Name = "Ta"
        Me.Ta.Size = New System.Drawing.Size(64, 16)
        Me.Ta.TabIndex = 45
        Me.Ta.Text = "Tab"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(96, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Précisez"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AuT
        '
        Me.AuT.BackColor = System.Drawing.Color.White
        Me.AuT.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AuT.Lines = New String(-1) {}
        Me.AuT.Location = New System.Drawing.Point(152, 40)
        Me.AuT.Name = "AuT"
        Me.AuT.Size = New System.Drawing.Size(48, 24)
        Me.AuT.TabIndex = 43
        '
        'PTV
        '
        Me.PTV.Checked = True
        Me.PTV.Location = New System.Drawing.Point(16, 24)
        Me.PTV.Name = "PTV"
        Me.PTV.Size = New System.Drawing.Size(80, 16)
        Me.PTV.TabIndex = 0
        Me.PTV.TabStop = True
        Me.PTV.Text = "Point virgule"
        '
        'V
        '
        Me.V.Location = New System.Drawing.Point(104, 24)
        Me.V.Name = "V"
        Me.V.Size = New System.Drawing.Size(80, 16)
        Me.V.TabIndex = 1
        Me.V.Text = "virgule"
        '
        'Au
        '
        Me.Au.Location = New System.Drawing.Point(16, 48)
        Me.Au.Name = "Au"
        Me.Au.Size = New System.Drawing.Size(80, 16)
        Me.Au.TabIndex = 3
        Me.Au.Text = "Autre"
        '
        'PT
        '
        Me.PT.Location = New System.Drawing.Point(184, 24)
        Me.PT.Name = "PT"
        Me.PT.Size = New System.Drawing.Size(80, 16)
        Me.PT.TabIndex = 2
        Me.PT.Text = "Point"
        '
        'ID
        '
        Me.ID.BackColor = System.Drawing.Color.White
        Me.ID.Location = New System.Drawing.Point(16, 272)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(520, 248)
        Me.ID.TabIndex = 45
        Me.ID.TabStop = False
        '
        'Nom
        '
        Me.Nom.BackColor = System.Drawing.Color.White
        Me.Nom.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nom.Lines = New String(-1) {}
        Me.Nom.Location = New System.Drawing.Point(16, 72)
        Me.Nom.Name = "Nom"
        Me.Nom.Size = New System.Drawing.Size(136, 20)
        Me.Nom.TabIndex = 47
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 56)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 16)
        Me.Label3.TabIndex = 46
        Me.Label3.Text = "Nom de la table SELRAZO"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(168, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 48
        Me.Label4.Text = "Librairie de la table SELRAZO"
        '
        'NinFirstL
        '
        Me.NinFirstL.BackColor = System.Drawing.Color.Transparent
        Me.NinFirstL.Location = New System.Drawing.Point(328, 72)
        Me.NinFirstL.Name = "NinFirstL"
        Me.NinFirstL.Size = New System.Drawing.Size(208, 16)
        Me.NinFirstL.TabIndex = 50
        Me.NinFirstL.Text = "noms de variables = 1ere ligne"
        Me.NinFirstL.UseVisualStyleBackColor = False
        '
        'LNoms
        '
        Me.LNoms.BackColor = System.Drawing.Color.White
        Me.LNoms.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LNoms.Lines = New String(-1) {}
        Me.LNoms.Location = New System.Drawing.Point(16, 200)
        Me.LNoms.Name = "LNoms"
        Me.LNoms.Size = New System.Drawing.Size(424, 20)
        Me.LNoms.TabIndex = 52
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(16, 184)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(496, 16)
        Me.Label5.TabIndex = 51
        Me.Label5.Text = "Liste des noms de variable (si la case est laissée vide, alors les noms par défau" & _
            "t sont utilisés)"
        '
        'LTypes
        '
        Me.LTypes.BackColor = System.Drawing.Color.White
        Me.LTypes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LTypes.Lines = New String(-1) {}
        Me.LTypes.Location = New System.Drawing.Point(16, 240)
        Me.LTypes.Name = "LTypes"
        Me.LTypes.Size = New System.Drawing.Size(424, 20)
        Me.LTypes.TabIndex = 54
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(16, 224)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(528, 16)
        Me.Label6.TabIndex = 53
        Me.Label6.Text = "Liste des types des variables (N ou C) (si la case est laissée vide, alors les ty" & _
            "pes par défaut sont utilisés)"
        '
        'Libr
        '
        Me.Libr.Location = New System.Drawing.Point(168, 72)
        Me.Libr.Name = "Libr"
        Me.Libr.Size = New System.Drawing.Size(136, 22)
        Me.Libr.TabIndex = 55
        Me.Libr.Text = "WORK"
        '
        'ScanL
        '
        Me.ScanL.Location = New System.Drawing.Point(256, 528)
        Me.ScanL.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.ScanL.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ScanL.Name = "ScanL"
        Me.ScanL.Size = New System.Drawing.Size(88, 20)
        Me.ScanL.TabIndex = 56
        Me.ScanL.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(16, 528)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(224, 24)
        Me.Label7.TabIndex = 57
        Me.Label7.Text = "Nombre d'observations à scanner pour obtenir la longueur des variables caractères"
        '
        'AssistIMPORT
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(546, 560)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsHeader = False
        Me.Name = "AssistIMPORT"
        Me.Text = "Assistant d'importation de données"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.ID, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ScanL, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PTV As System.Windows.Forms.RadioButton
    Friend WithEvents AuT As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents V As System.Windows.Forms.RadioButton
    Friend WithEvents Au As System.Windows.Forms.RadioButton
    Friend WithEvents PT As System.Windows.Forms.RadioButton
    Friend WithEvents Ta As System.Windows.Forms.RadioButton
    Friend WithEvents FicSource As Selrazo.Windows.Forms.TextBox
    Friend WithEvents ID As Selrazo.Windows.Forms.ImportDonnees
    Public WithEvents Nom As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NinFirstL As System.Windows.Forms.CheckBox
    Friend WithEvents Sp As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LNoms As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LTypes As Selrazo.Windows.Forms.TextBox
    Public WithEvents Libr As System.Windows.Forms.ComboBox
    Friend WithEvents ScanL As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
