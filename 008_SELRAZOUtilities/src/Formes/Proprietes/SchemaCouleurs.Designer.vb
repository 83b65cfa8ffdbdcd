Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SchemaCouleurs
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Nb As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Dizaine As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents DC2 As System.Windows.Forms.PictureBox
    Friend WithEvents DC1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents ID2 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents ID1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents DV1 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents DV2 As Selrazo.Windows.Forms.TextBox
    Friend WithEvents EX9 As System.Windows.Forms.PictureBox
    Friend WithEvents EX8 As System.Windows.Forms.PictureBox
    Friend WithEvents EX7 As System.Windows.Forms.PictureBox
    Friend WithEvents EX6 As System.Windows.Forms.PictureBox
    Friend WithEvents EX5 As System.Windows.Forms.PictureBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents EX4 As System.Windows.Forms.PictureBox
    Friend WithEvents EX3 As System.Windows.Forms.PictureBox
    Friend WithEvents EX2 As System.Windows.Forms.PictureBox
    Friend WithEvents EX1 As System.Windows.Forms.PictureBox
    Friend WithEvents EX0 As System.Windows.Forms.PictureBox
    Friend WithEvents O1 As System.Windows.Forms.RadioButton
    Friend WithEvents O2 As System.Windows.Forms.RadioButton
    Friend WithEvents Hach As System.Windows.Forms.CheckBox
    Friend WithEvents P0 As Selrazo.Windows.Forms.Button
    Friend WithEvents P1 As Selrazo.Windows.Forms.Button
    Friend WithEvents P2 As Selrazo.Windows.Forms.Button
    Friend WithEvents P3 As Selrazo.Windows.Forms.Button
    Friend WithEvents P4 As Selrazo.Windows.Forms.Button
    Friend WithEvents P5 As Selrazo.Windows.Forms.Button
    Friend WithEvents P6 As Selrazo.Windows.Forms.Button
    Friend WithEvents P7 As Selrazo.Windows.Forms.Button
    Friend WithEvents P8 As Selrazo.Windows.Forms.Button
    Friend WithEvents P9 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsBordures As System.Windows.Forms.CheckBox
    Friend WithEvents ColorGrid1 As Selrazo.Utilities.Dessin.Colors.ColorGrid

    'REMARQUE : la procédure suivante est requise par le Concepteur de formulaires Windows
    'Elle peut être modifiée à l'aide du Concepteur de formulaires Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SchemaCouleurs))
        Dim MyBackground1 As Selrazo.Utilities.Dessin.MyBackground = New Selrazo.Utilities.Dessin.MyBackground
        Dim MyInterieur1 As Selrazo.Utilities.Dessin.MyInterieur = New Selrazo.Utilities.Dessin.MyInterieur
        Dim MyBord1 As Selrazo.Utilities.Dessin.MyBord = New Selrazo.Utilities.Dessin.MyBord
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Nb = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Label12 = New System.Windows.Forms.Label
        Me.NomFic = New Selrazo.Windows.Forms.TextBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.IsBordures = New System.Windows.Forms.CheckBox
        Me.P4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P0 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label35 = New System.Windows.Forms.Label
        Me.EX4 = New System.Windows.Forms.PictureBox
        Me.EX3 = New System.Windows.Forms.PictureBox
        Me.EX2 = New System.Windows.Forms.PictureBox
        Me.EX1 = New System.Windows.Forms.PictureBox
        Me.EX0 = New System.Windows.Forms.PictureBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.P9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label34 = New System.Windows.Forms.Label
        Me.EX9 = New System.Windows.Forms.PictureBox
        Me.EX8 = New System.Windows.Forms.PictureBox
        Me.EX7 = New System.Windows.Forms.PictureBox
        Me.EX6 = New System.Windows.Forms.PictureBox
        Me.EX5 = New System.Windows.Forms.PictureBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Dizaine = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label29 = New System.Windows.Forms.Label
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.Hach = New System.Windows.Forms.CheckBox
        Me.O2 = New System.Windows.Forms.RadioButton
        Me.O1 = New System.Windows.Forms.RadioButton
        Me.DV2 = New Selrazo.Windows.Forms.TextBox
        Me.DV1 = New Selrazo.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.DC2 = New System.Windows.Forms.PictureBox
        Me.DC1 = New System.Windows.Forms.PictureBox
        Me.ID2 = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label31 = New System.Windows.Forms.Label
        Me.ID1 = New Selrazo.Windows.Forms.MyNumericUpDown
        Me.Label30 = New System.Windows.Forms.Label
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ColorGrid1 = New Selrazo.Utilities.Dessin.Colors.ColorGrid
        Me.PanelControls.SuspendLayout()
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.EX4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.EX9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EX5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dizaine, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DC2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DC1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ID2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ID1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.ColorGrid1)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Dizaine)
        Me.PanelControls.Controls.Add(Me.Label29)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Nb)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Size = New System.Drawing.Size(976, 488)
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = CType(resources.GetObject("SchCoul.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchCoul.ItemHeight = 24
        Me.SchCoul.Location = New System.Drawing.Point(8, 24)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(168, 30)
        Me.SchCoul.TabIndex = 75
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(8, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(184, 16)
        Me.Label20.TabIndex = 74
        Me.Label20.Text = "Schémas de couleurs prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(512, 480)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(96, 48)
        Me.Button2.TabIndex = 73
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(344, 24)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 72
        Me.Button1.Text = "Créer"
        Me.Button1.Texte = Nothing
        '
        'Nb
        '
        Me.Nb.Location = New System.Drawing.Point(432, 32)
        Me.Nb.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.Nb.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Nb.Name = "Nb"
        Me.Nb.Size = New System.Drawing.Size(64, 20)
        Me.Nb.TabIndex = 71
        Me.Nb.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(432, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 32)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "Nombre de couleurs du schema"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(184, 8)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(112, 16)
        Me.Label12.TabIndex = 96
        Me.Label12.Text = "Nom"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(184, 24)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(152, 24)
        Me.NomFic.TabIndex = 97
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.IsBordures)
        Me.GroupBox1.Controls.Add(Me.P4)
        Me.GroupBox1.Controls.Add(Me.P3)
        Me.GroupBox1.Controls.Add(Me.P2)
        Me.GroupBox1.Controls.Add(Me.P1)
        Me.GroupBox1.Controls.Add(Me.P0)
        Me.GroupBox1.Controls.Add(Me.Label35)
        Me.GroupBox1.Controls.Add(Me.EX4)
        Me.GroupBox1.Controls.Add(Me.EX3)
        Me.GroupBox1.Controls.Add(Me.EX2)
        Me.GroupBox1.Controls.Add(Me.EX1)
        Me.GroupBox1.Controls.Add(Me.EX0)
        Me.GroupBox1.Controls.Add(Me.Label23)
        Me.GroupBox1.Controls.Add(Me.Label24)
        Me.GroupBox1.Controls.Add(Me.Label25)
        Me.GroupBox1.Controls.Add(Me.Label26)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 56)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(304, 368)
        Me.GroupBox1.TabIndex = 125
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Couleurs 1 à 5"
        '
        'IsBordures
        '
        Me.IsBordures.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsBordures.Location = New System.Drawing.Point(16, 24)
        Me.IsBordures.Name = "IsBordures"
        Me.IsBordures.Size = New System.Drawing.Size(144, 16)
        Me.IsBordures.TabIndex = 171
        Me.IsBordures.Text = "Masquer les bordures"
        '
        'P4
        '
        Me.P4.Back = Nothing
        Me.P4.Bord = Nothing
        Me.P4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P4.IsBack = False
        Me.P4.IsBord = False
        Me.P4.IsTexte = False
        Me.P4.Location = New System.Drawing.Point(48, 312)
        Me.P4.Name = "P4"
        Me.P4.Size = New System.Drawing.Size(88, 32)
        Me.P4.TabIndex = 170
        Me.P4.Text = "Paramètrer"
        Me.P4.Texte = Nothing
        '
        'P3
        '
        Me.P3.Back = Nothing
        Me.P3.Bord = Nothing
        Me.P3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P3.IsBack = False
        Me.P3.IsBord = False
        Me.P3.IsTexte = False
        Me.P3.Location = New System.Drawing.Point(48, 256)
        Me.P3.Name = "P3"
        Me.P3.Size = New System.Drawing.Size(80, 32)
        Me.P3.TabIndex = 169
        Me.P3.Text = "Paramètrer"
        Me.P3.Texte = Nothing
        '
        'P2
        '
        Me.P2.Back = Nothing
        Me.P2.Bord = Nothing
        Me.P2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P2.IsBack = False
        Me.P2.IsBord = False
        Me.P2.IsTexte = False
        Me.P2.Location = New System.Drawing.Point(48, 192)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(80, 32)
        Me.P2.TabIndex = 168
        Me.P2.Text = "Paramètrer"
        Me.P2.Texte = Nothing
        '
        'P1
        '
        Me.P1.Back = Nothing
        Me.P1.Bord = Nothing
        Me.P1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P1.IsBack = False
        Me.P1.IsBord = False
        Me.P1.IsTexte = False
        Me.P1.Location = New System.Drawing.Point(48, 128)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(80, 32)
        Me.P1.TabIndex = 167
        Me.P1.Text = "Paramètrer"
        Me.P1.Texte = Nothing
        '
        'P0
        '
        Me.P0.Back = Nothing
        Me.P0.Bord = Nothing
        Me.P0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P0.IsBack = False
        Me.P0.IsBord = False
        Me.P0.IsTexte = False
        Me.P0.Location = New System.Drawing.Point(48, 64)
        Me.P0.Name = "P0"
        Me.P0.Size = New System.Drawing.Size(80, 32)
        Me.P0.TabIndex = 166
        Me.P0.Text = "Paramètrer"
        Me.P0.Texte = Nothing
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.Location = New System.Drawing.Point(200, 16)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(48, 24)
        Me.Label35.TabIndex = 165
        Me.Label35.Text = "Rendu"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EX4
        '
        Me.EX4.BackColor = System.Drawing.Color.Transparent
        Me.EX4.Location = New System.Drawing.Point(152, 304)
        Me.EX4.Name = "EX4"
        Me.EX4.Size = New System.Drawing.Size(136, 56)
        Me.EX4.TabIndex = 164
        Me.EX4.TabStop = False
        '
        'EX3
        '
        Me.EX3.BackColor = System.Drawing.Color.Transparent
        Me.EX3.Location = New System.Drawing.Point(152, 240)
        Me.EX3.Name = "EX3"
        Me.EX3.Size = New System.Drawing.Size(136, 56)
        Me.EX3.TabIndex = 163
        Me.EX3.TabStop = False
        '
        'EX2
        '
        Me.EX2.BackColor = System.Drawing.Color.Transparent
        Me.EX2.Location = New System.Drawing.Point(152, 176)
        Me.EX2.Name = "EX2"
        Me.EX2.Size = New System.Drawing.Size(136, 56)
        Me.EX2.TabIndex = 162
        Me.EX2.TabStop = False
        '
        'EX1
        '
        Me.EX1.BackColor = System.Drawing.Color.Transparent
        Me.EX1.Location = New System.Drawing.Point(152, 112)
        Me.EX1.Name = "EX1"
        Me.EX1.Size = New System.Drawing.Size(136, 56)
        Me.EX1.TabIndex = 161
        Me.EX1.TabStop = False
        '
        'EX0
        '
        Me.EX0.BackColor = System.Drawing.Color.Transparent
        Me.EX0.Location = New System.Drawing.Point(152, 48)
        Me.EX0.Name = "EX0"
        Me.EX0.Size = New System.Drawing.Size(136, 56)
        Me.EX0.TabIndex = 160
        Me.EX0.TabStop = False
        '
        'Label23
        '
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(8, 320)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(40, 24)
        Me.Label23.TabIndex = 141
        Me.Label23.Text = "5"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(8, 256)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(32, 24)
        Me.Label24.TabIndex = 140
        Me.Label24.Text = "4"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(8, 192)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(32, 24)
        Me.Label25.TabIndex = 139
        Me.Label25.Text = "3"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.Location = New System.Drawing.Point(8, 136)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(32, 24)
        Me.Label26.TabIndex = 138
        Me.Label26.Text = "2"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(8, 64)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(32, 24)
        Me.Label27.TabIndex = 137
        Me.Label27.Text = "1"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(80, -24)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(64, 24)
        Me.Label14.TabIndex = 127
        Me.Label14.Text = "Couleur 2"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(0, -24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(64, 24)
        Me.Label13.TabIndex = 126
        Me.Label13.Text = "Couleur 1"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(-32, 192)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(32, 24)
        Me.Label6.TabIndex = 120
        Me.Label6.Text = "5"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(-32, 152)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(32, 24)
        Me.Label5.TabIndex = 119
        Me.Label5.Text = "4"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(-32, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 24)
        Me.Label4.TabIndex = 118
        Me.Label4.Text = "3"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(-32, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(32, 24)
        Me.Label3.TabIndex = 117
        Me.Label3.Text = "2"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(-32, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(32, 24)
        Me.Label2.TabIndex = 116
        Me.Label2.Text = "1"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.P9)
        Me.GroupBox2.Controls.Add(Me.P8)
        Me.GroupBox2.Controls.Add(Me.P7)
        Me.GroupBox2.Controls.Add(Me.P6)
        Me.GroupBox2.Controls.Add(Me.P5)
        Me.GroupBox2.Controls.Add(Me.Label34)
        Me.GroupBox2.Controls.Add(Me.EX9)
        Me.GroupBox2.Controls.Add(Me.EX8)
        Me.GroupBox2.Controls.Add(Me.EX7)
        Me.GroupBox2.Controls.Add(Me.EX6)
        Me.GroupBox2.Controls.Add(Me.EX5)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(320, 56)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(296, 368)
        Me.GroupBox2.TabIndex = 126
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Couleurs 6 à 10"
        '
        'P9
        '
        Me.P9.Back = Nothing
        Me.P9.Bord = Nothing
        Me.P9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P9.IsBack = False
        Me.P9.IsBord = False
        Me.P9.IsTexte = False
        Me.P9.Location = New System.Drawing.Point(56, 312)
        Me.P9.Name = "P9"
        Me.P9.Size = New System.Drawing.Size(80, 32)
        Me.P9.TabIndex = 171
        Me.P9.Text = "Paramètrer"
        Me.P9.Texte = Nothing
        '
        'P8
        '
        Me.P8.Back = Nothing
        Me.P8.Bord = Nothing
        Me.P8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P8.IsBack = False
        Me.P8.IsBord = False
        Me.P8.IsTexte = False
        Me.P8.Location = New System.Drawing.Point(56, 256)
        Me.P8.Name = "P8"
        Me.P8.Size = New System.Drawing.Size(80, 32)
        Me.P8.TabIndex = 170
        Me.P8.Text = "Paramètrer"
        Me.P8.Texte = Nothing
        '
        'P7
        '
        Me.P7.Back = Nothing
        Me.P7.Bord = Nothing
        Me.P7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P7.IsBack = False
        Me.P7.IsBord = False
        Me.P7.IsTexte = False
        Me.P7.Location = New System.Drawing.Point(56, 192)
        Me.P7.Name = "P7"
        Me.P7.Size = New System.Drawing.Size(80, 32)
        Me.P7.TabIndex = 169
        Me.P7.Text = "Paramètrer"
        Me.P7.Texte = Nothing
        '
        'P6
        '
        Me.P6.Back = Nothing
        Me.P6.Bord = Nothing
        Me.P6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P6.IsBack = False
        Me.P6.IsBord = False
        Me.P6.IsTexte = False
        Me.P6.Location = New System.Drawing.Point(56, 128)
        Me.P6.Name = "P6"
        Me.P6.Size = New System.Drawing.Size(80, 32)
        Me.P6.TabIndex = 168
        Me.P6.Text = "Paramètrer"
        Me.P6.Texte = Nothing
        '
        'P5
        '
        Me.P5.Back = Nothing
        Me.P5.Bord = Nothing
        Me.P5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.P5.IsBack = False
        Me.P5.IsBord = False
        Me.P5.IsTexte = False
        Me.P5.Location = New System.Drawing.Point(56, 64)
        Me.P5.Name = "P5"
        Me.P5.Size = New System.Drawing.Size(80, 32)
        Me.P5.TabIndex = 167
        Me.P5.Text = "Paramètrer"
        Me.P5.Texte = Nothing
        '
        'Label34
        '
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(200, 16)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(48, 24)
        Me.Label34.TabIndex = 159
        Me.Label34.Text = "Rendu"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'EX9
        '
        Me.EX9.BackColor = System.Drawing.Color.Transparent
        Me.EX9.Location = New System.Drawing.Point(152, 304)
        Me.EX9.Name = "EX9"
        Me.EX9.Size = New System.Drawing.Size(136, 56)
        Me.EX9.TabIndex = 158
        Me.EX9.TabStop = False
        '
        'EX8
        '
        Me.EX8.BackColor = System.Drawing.Color.Transparent
        Me.EX8.Location = New System.Drawing.Point(152, 240)
        Me.EX8.Name = "EX8"
        Me.EX8.Size = New System.Drawing.Size(136, 56)
        Me.EX8.TabIndex = 157
        Me.EX8.TabStop = False
        '
        'EX7
        '
        Me.EX7.BackColor = System.Drawing.Color.Transparent
        Me.EX7.Location = New System.Drawing.Point(152, 176)
        Me.EX7.Name = "EX7"
        Me.EX7.Size = New System.Drawing.Size(136, 56)
        Me.EX7.TabIndex = 156
        Me.EX7.TabStop = False
        '
        'EX6
        '
        Me.EX6.BackColor = System.Drawing.Color.Transparent
        Me.EX6.Location = New System.Drawing.Point(152, 112)
        Me.EX6.Name = "EX6"
        Me.EX6.Size = New System.Drawing.Size(136, 56)
        Me.EX6.TabIndex = 155
        Me.EX6.TabStop = False
        '
        'EX5
        '
        Me.EX5.BackColor = System.Drawing.Color.Transparent
        Me.EX5.Location = New System.Drawing.Point(152, 48)
        Me.EX5.Name = "EX5"
        Me.EX5.Size = New System.Drawing.Size(136, 56)
        Me.EX5.TabIndex = 154
        Me.EX5.TabStop = False
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(16, 320)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(32, 24)
        Me.Label11.TabIndex = 134
        Me.Label11.Text = "10"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(16, 264)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 24)
        Me.Label10.TabIndex = 133
        Me.Label10.Text = "9"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(16, 200)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(32, 24)
        Me.Label9.TabIndex = 132
        Me.Label9.Text = "8"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(16, 136)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(32, 24)
        Me.Label8.TabIndex = 131
        Me.Label8.Text = "7"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(16, 72)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(32, 24)
        Me.Label7.TabIndex = 130
        Me.Label7.Text = "6"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "ValiderVert"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(512, 432)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 40)
        Me.Button4.TabIndex = 128
        Me.Button4.Text = "Appliquer à la carte"
        Me.Button4.Texte = Nothing
        '
        'Dizaine
        '
        Me.Dizaine.Location = New System.Drawing.Point(552, 32)
        Me.Dizaine.Maximum = New Decimal(New Integer() {99, 0, 0, 0})
        Me.Dizaine.Name = "Dizaine"
        Me.Dizaine.Size = New System.Drawing.Size(48, 20)
        Me.Dizaine.TabIndex = 130
        Me.Dizaine.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.Color.Transparent
        Me.Label29.Location = New System.Drawing.Point(552, 8)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(80, 24)
        Me.Label29.TabIndex = 129
        Me.Label29.Text = "Changer de page"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Hach)
        Me.GroupBox3.Controls.Add(Me.O2)
        Me.GroupBox3.Controls.Add(Me.O1)
        Me.GroupBox3.Controls.Add(Me.DV2)
        Me.GroupBox3.Controls.Add(Me.DV1)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.Label33)
        Me.GroupBox3.Controls.Add(Me.DC2)
        Me.GroupBox3.Controls.Add(Me.DC1)
        Me.GroupBox3.Controls.Add(Me.ID2)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Controls.Add(Me.ID1)
        Me.GroupBox3.Controls.Add(Me.Label30)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Location = New System.Drawing.Point(8, 424)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(496, 112)
        Me.GroupBox3.TabIndex = 131
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dégradés"
        '
        'Hach
        '
        Me.Hach.Location = New System.Drawing.Point(304, 72)
        Me.Hach.Name = "Hach"
        Me.Hach.Size = New System.Drawing.Size(88, 16)
        Me.Hach.TabIndex = 141
        Me.Hach.Text = "Hachures"
        '
        'O2
        '
        Me.O2.Location = New System.Drawing.Point(304, 40)
        Me.O2.Name = "O2"
        Me.O2.Size = New System.Drawing.Size(96, 16)
        Me.O2.TabIndex = 140
        Me.O2.Text = "Couleur2"
        '
        'O1
        '
        Me.O1.Checked = True
        Me.O1.Location = New System.Drawing.Point(304, 24)
        Me.O1.Name = "O1"
        Me.O1.Size = New System.Drawing.Size(96, 16)
        Me.O1.TabIndex = 139
        Me.O1.TabStop = True
        Me.O1.Text = "Couleur1"
        '
        'DV2
        '
        Me.DV2.BackColor = System.Drawing.Color.White
        Me.DV2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DV2.Lines = New String(-1) {}
        Me.DV2.Location = New System.Drawing.Point(128, 72)
        Me.DV2.Name = "DV2"
        Me.DV2.Size = New System.Drawing.Size(80, 24)
        Me.DV2.TabIndex = 138
        '
        'DV1
        '
        Me.DV1.BackColor = System.Drawing.Color.White
        Me.DV1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DV1.Lines = New String(-1) {}
        Me.DV1.Location = New System.Drawing.Point(128, 32)
        Me.DV1.Name = "DV1"
        Me.DV1.Size = New System.Drawing.Size(80, 24)
        Me.DV1.TabIndex = 137
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(16, 72)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(56, 24)
        Me.Label32.TabIndex = 136
        Me.Label32.Text = "Couleur de fin"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(8, 32)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(64, 24)
        Me.Label33.TabIndex = 135
        Me.Label33.Text = "Couleur de début"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DC2
        '
        Me.DC2.BackColor = System.Drawing.Color.White
        Me.DC2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DC2.Location = New System.Drawing.Point(80, 64)
        Me.DC2.Name = "DC2"
        Me.DC2.Size = New System.Drawing.Size(32, 32)
        Me.DC2.TabIndex = 134
        Me.DC2.TabStop = False
        '
        'DC1
        '
        Me.DC1.BackColor = System.Drawing.Color.White
        Me.DC1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.DC1.Location = New System.Drawing.Point(80, 24)
        Me.DC1.Name = "DC1"
        Me.DC1.Size = New System.Drawing.Size(32, 32)
        Me.DC1.TabIndex = 133
        Me.DC1.TabStop = False
        '
        'ID2
        '
        Me.ID2.Location = New System.Drawing.Point(224, 72)
        Me.ID2.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.ID2.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ID2.Name = "ID2"
        Me.ID2.Size = New System.Drawing.Size(64, 20)
        Me.ID2.TabIndex = 132
        Me.ID2.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(224, 56)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(80, 16)
        Me.Label31.TabIndex = 131
        Me.Label31.Text = "indice de fin"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ID1
        '
        Me.ID1.Location = New System.Drawing.Point(224, 32)
        Me.ID1.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.ID1.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.ID1.Name = "ID1"
        Me.ID1.Size = New System.Drawing.Size(64, 20)
        Me.ID1.TabIndex = 130
        Me.ID1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(224, 16)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(96, 16)
        Me.Label30.TabIndex = 129
        Me.Label30.Text = "indice de début"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "LissageCouleurs"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(400, 24)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(88, 72)
        Me.Button5.TabIndex = 128
        Me.Button5.Text = "Créer un dégradé de couleurs"
        Me.Button5.Texte = Nothing
        '
        'ColorGrid1
        '
        Me.ColorGrid1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.ColorGrid1.CausesValidation = False
        Me.ColorGrid1.CellSize = New System.Drawing.Size(16, 16)
        MyInterieur1.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Horizontal
        MyInterieur1.BackDegradeSigma = 0.5!
        MyInterieur1.BackDegradeVitesse = 0.5!
        MyInterieur1.Centre = New System.Drawing.Point(50, 50)
        MyInterieur1.Col1 = System.Drawing.Color.Black
        MyInterieur1.Col2 = System.Drawing.Color.Transparent
        MyInterieur1.IsBack = False
        MyInterieur1.IsDegrade = False
        MyInterieur1.IsHachure = False
        MyInterieur1.Nom = ""
        MyInterieur1.Opacite = 100
        MyInterieur1.TypeHachure = System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal
        MyBackground1.Background = MyInterieur1
        MyBord1.Color1 = System.Drawing.Color.Black
        MyBord1.Color2 = System.Drawing.Color.Black
        MyBord1.DWidth1 = 1.0!
        MyBord1.DWidth2 = 1.0!
        MyBord1.Espace1 = 1.0!
        MyBord1.Espace2 = 1.0!
        MyBord1.EspaceDot = 10.0!
        MyBord1.IsBord = False
        MyBord1.LongueurDot = 1.0!
        MyBord1.Nom = ""
        MyBord1.Opacite = 100
        MyBord1.Pointille = System.Drawing.Drawing2D.DashCap.Flat
        MyBord1.Tension = 0
        MyBord1.Type = Selrazo.Config.IBord.TypeBordure.RouteSimple
        MyBackground1.Bord = MyBord1
        MyBackground1.Bordure = MyBord1
        MyBackground1.Interieur = MyInterieur1
        MyBackground1.Nom = ""
        Me.ColorGrid1.Color = MyBackground1
        Me.ColorGrid1.Location = New System.Drawing.Point(622, 107)
        Me.ColorGrid1.Name = "ColorGrid1"
        Me.ColorGrid1.Palette = Nothing
        Me.ColorGrid1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ColorGrid1.Size = New System.Drawing.Size(341, 86)
        Me.ColorGrid1.Spacing = New System.Drawing.Size(5, 10)
        Me.ColorGrid1.TabIndex = 132
        '
        'SchemaCouleurs
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(976, 538)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "SchemaCouleurs"
        Me.Text = "Schema de Couleurs"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.Nb, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.EX4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.EX9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EX5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dizaine, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.DC2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DC1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ID2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ID1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
