Namespace Formes.Divers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigOPTIONS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Fond As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GR1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Y As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents X As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Reso As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents dimX As System.Windows.Forms.Label
    Friend WithEvents dimY As System.Windows.Forms.Label
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents P1 As System.Windows.Forms.PictureBox
    Friend WithEvents P2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Police As System.Windows.Forms.FontDialog
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents PPolice As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Encodage As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents InfoEncode As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents CodePage As System.Windows.Forms.Label
    Friend WithEvents CH As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents CW As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents CX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsRaster As System.Windows.Forms.CheckBox
    Friend WithEvents IsFond As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Pwd As System.Windows.Forms.TextBox
    Friend WithEvents User As System.Windows.Forms.TextBox
    Friend WithEvents Adresse As System.Windows.Forms.TextBox
    Friend WithEvents TileType As System.Windows.Forms.ComboBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Lat1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Lon1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents ZoomLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents IsSyntaxe As System.Windows.Forms.CheckBox
    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigOPTIONS))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fond = New Selrazo.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GR1 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CH = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.CW = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.CX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.dimY = New System.Windows.Forms.Label()
        Me.dimX = New System.Windows.Forms.Label()
        Me.Reso = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Y = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.X = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.P1 = New System.Windows.Forms.PictureBox()
        Me.P2 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.PPolice = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Police = New System.Windows.Forms.FontDialog()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CodePage = New System.Windows.Forms.Label()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.InfoEncode = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Encodage = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.IsSyntaxe = New System.Windows.Forms.CheckBox()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsFond = New System.Windows.Forms.CheckBox()
        Me.IsRaster = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ZoomLevel = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TileType = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Lat1 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Lon1 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Pwd = New System.Windows.Forms.TextBox()
        Me.User = New System.Windows.Forms.TextBox()
        Me.Adresse = New System.Windows.Forms.TextBox()
        Me.PanelControls.SuspendLayout()
        Me.GR1.SuspendLayout()
        CType(Me.CH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CW, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.CX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Reso, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PPolice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Lat1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.IsRaster)
        Me.PanelControls.Controls.Add(Me.IsFond)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.IsSyntaxe)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.PPolice)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.P2)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.P1)
        Me.PanelControls.Controls.Add(Me.GR1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fond)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Size = New System.Drawing.Size(779, 291)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(223, 30)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(88, 24)
        Me.Button4.TabIndex = 35
        Me.Button4.Text = "Parcourir"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Valider"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(675, 309)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(96, 24)
        Me.Button3.TabIndex = 34
        Me.Button3.Text = "Fermer"
        Me.Button3.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(563, 309)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 33
        Me.Button1.Text = "Sauver"
        Me.Button1.Texte = Nothing
        '
        'Fond
        '
        Me.Fond.BackColor = System.Drawing.Color.White
        Me.Fond.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fond.Lines = New String(-1) {}
        Me.Fond.Location = New System.Drawing.Point(11, 57)
        Me.Fond.Name = "Fond"
        Me.Fond.Size = New System.Drawing.Size(300, 20)
        Me.Fond.TabIndex = 32
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(11, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(206, 19)
        Me.Label2.TabIndex = 31
        Me.Label2.Text = "Fond de carte importé à l'ouverture"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GR1
        '
        Me.GR1.BackColor = System.Drawing.Color.Transparent
        Me.GR1.Controls.Add(Me.Label13)
        Me.GR1.Controls.Add(Me.Label12)
        Me.GR1.Controls.Add(Me.CH)
        Me.GR1.Controls.Add(Me.CW)
        Me.GR1.Controls.Add(Me.Label8)
        Me.GR1.Controls.Add(Me.Label9)
        Me.GR1.Controls.Add(Me.CY)
        Me.GR1.Controls.Add(Me.CX)
        Me.GR1.Controls.Add(Me.dimY)
        Me.GR1.Controls.Add(Me.dimX)
        Me.GR1.Controls.Add(Me.Reso)
        Me.GR1.Controls.Add(Me.Label3)
        Me.GR1.Controls.Add(Me.Y)
        Me.GR1.Controls.Add(Me.X)
        Me.GR1.Controls.Add(Me.Label10)
        Me.GR1.Controls.Add(Me.Label11)
        Me.GR1.Location = New System.Drawing.Point(8, 121)
        Me.GR1.Name = "GR1"
        Me.GR1.Size = New System.Drawing.Size(480, 80)
        Me.GR1.TabIndex = 140
        Me.GR1.TabStop = False
        Me.GR1.Text = "Taille du cadre et de la carte"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(212, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(12, 18)
        Me.Label13.TabIndex = 153
        Me.Label13.Text = "Y"
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(212, 24)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(12, 18)
        Me.Label12.TabIndex = 152
        Me.Label12.Text = "X"
        '
        'CH
        '
        Me.CH.Location = New System.Drawing.Point(320, 46)
        Me.CH.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.CH.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.CH.Name = "CH"
        Me.CH.Size = New System.Drawing.Size(48, 20)
        Me.CH.TabIndex = 151
        Me.CH.Value = New Decimal(New Integer() {860, 0, 0, 0})
        '
        'CW
        '
        Me.CW.Location = New System.Drawing.Point(320, 22)
        Me.CW.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.CW.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.CW.Name = "CW"
        Me.CW.Size = New System.Drawing.Size(48, 20)
        Me.CW.TabIndex = 150
        Me.CW.Value = New Decimal(New Integer() {1140, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(278, 50)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(40, 20)
        Me.Label8.TabIndex = 149
        Me.Label8.Text = "Height"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(278, 26)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(40, 16)
        Me.Label9.TabIndex = 148
        Me.Label9.Text = "Width"
        '
        'CY
        '
        Me.CY.Location = New System.Drawing.Point(224, 46)
        Me.CY.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.CY.Name = "CY"
        Me.CY.Size = New System.Drawing.Size(48, 20)
        Me.CY.TabIndex = 147
        Me.CY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'CX
        '
        Me.CX.Location = New System.Drawing.Point(224, 22)
        Me.CX.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.CX.Name = "CX"
        Me.CX.Size = New System.Drawing.Size(48, 20)
        Me.CX.TabIndex = 146
        Me.CX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'dimY
        '
        Me.dimY.Location = New System.Drawing.Point(126, 50)
        Me.dimY.Name = "dimY"
        Me.dimY.Size = New System.Drawing.Size(80, 18)
        Me.dimY.TabIndex = 145
        '
        'dimX
        '
        Me.dimX.Location = New System.Drawing.Point(126, 26)
        Me.dimX.Name = "dimX"
        Me.dimX.Size = New System.Drawing.Size(80, 16)
        Me.dimX.TabIndex = 144
        '
        'Reso
        '
        Me.Reso.Location = New System.Drawing.Point(381, 48)
        Me.Reso.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.Reso.Minimum = New Decimal(New Integer() {30, 0, 0, 0})
        Me.Reso.Name = "Reso"
        Me.Reso.Size = New System.Drawing.Size(48, 20)
        Me.Reso.TabIndex = 143
        Me.Reso.Value = New Decimal(New Integer() {96, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(381, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 32)
        Me.Label3.TabIndex = 142
        Me.Label3.Text = "Résolution en pixels / pouces"
        '
        'Y
        '
        Me.Y.Location = New System.Drawing.Point(72, 48)
        Me.Y.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.Y.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(48, 20)
        Me.Y.TabIndex = 140
        Me.Y.Value = New Decimal(New Integer() {860, 0, 0, 0})
        '
        'X
        '
        Me.X.Location = New System.Drawing.Point(72, 24)
        Me.X.Maximum = New Decimal(New Integer() {4000, 0, 0, 0})
        Me.X.Minimum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(48, 20)
        Me.X.TabIndex = 139
        Me.X.Value = New Decimal(New Integer() {1140, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(48, 24)
        Me.Label10.TabIndex = 138
        Me.Label10.Text = "Hauteur"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 24)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(48, 24)
        Me.Label11.TabIndex = 137
        Me.Label11.Text = "Largeur"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 204)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 24)
        Me.Label1.TabIndex = 144
        Me.Label1.Text = "Couleur 1 des fenêtres"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'P1
        '
        Me.P1.BackColor = System.Drawing.Color.White
        Me.P1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P1.Location = New System.Drawing.Point(152, 204)
        Me.P1.Name = "P1"
        Me.P1.Size = New System.Drawing.Size(32, 24)
        Me.P1.TabIndex = 145
        Me.P1.TabStop = False
        '
        'P2
        '
        Me.P2.BackColor = System.Drawing.Color.White
        Me.P2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P2.Location = New System.Drawing.Point(152, 234)
        Me.P2.Name = "P2"
        Me.P2.Size = New System.Drawing.Size(32, 24)
        Me.P2.TabIndex = 147
        Me.P2.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(8, 234)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(128, 24)
        Me.Label4.TabIndex = 146
        Me.Label4.Text = "Couleur 2 des fenêtres"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PPolice
        '
        Me.PPolice.BackColor = System.Drawing.Color.White
        Me.PPolice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PPolice.Location = New System.Drawing.Point(152, 266)
        Me.PPolice.Name = "PPolice"
        Me.PPolice.Size = New System.Drawing.Size(32, 24)
        Me.PPolice.TabIndex = 149
        Me.PPolice.TabStop = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 266)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(128, 24)
        Me.Label5.TabIndex = 148
        Me.Label5.Text = "Couleur de la police des fenêtres"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(16, 298)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(88, 24)
        Me.Button6.TabIndex = 150
        Me.Button6.Text = "Police ..."
        Me.Button6.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.CodePage)
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.InfoEncode)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Encodage)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(190, 207)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(298, 104)
        Me.GroupBox1.TabIndex = 154
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Encodage des fichiers .selrazo"
        '
        'CodePage
        '
        Me.CodePage.BackColor = System.Drawing.Color.Transparent
        Me.CodePage.Location = New System.Drawing.Point(96, 48)
        Me.CodePage.Name = "CodePage"
        Me.CodePage.Size = New System.Drawing.Size(80, 16)
        Me.CodePage.TabIndex = 160
        Me.CodePage.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(184, 48)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(64, 24)
        Me.Button2.TabIndex = 159
        Me.Button2.Text = "Changer ..."
        Me.Button2.Texte = Nothing
        '
        'InfoEncode
        '
        Me.InfoEncode.BackColor = System.Drawing.Color.Transparent
        Me.InfoEncode.Location = New System.Drawing.Point(16, 72)
        Me.InfoEncode.Name = "InfoEncode"
        Me.InfoEncode.Size = New System.Drawing.Size(224, 24)
        Me.InfoEncode.TabIndex = 158
        Me.InfoEncode.Text = "Code Page"
        Me.InfoEncode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(16, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 16)
        Me.Label7.TabIndex = 157
        Me.Label7.Text = "Code Page"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Encodage
        '
        Me.Encodage.Location = New System.Drawing.Point(96, 24)
        Me.Encodage.Name = "Encodage"
        Me.Encodage.Size = New System.Drawing.Size(152, 22)
        Me.Encodage.TabIndex = 155
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(24, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(64, 16)
        Me.Label6.TabIndex = 154
        Me.Label6.Text = "Nom"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsSyntaxe
        '
        Me.IsSyntaxe.BackColor = System.Drawing.Color.Transparent
        Me.IsSyntaxe.Location = New System.Drawing.Point(318, 317)
        Me.IsSyntaxe.Name = "IsSyntaxe"
        Me.IsSyntaxe.Size = New System.Drawing.Size(208, 16)
        Me.IsSyntaxe.TabIndex = 155
        Me.IsSyntaxe.Text = "Génération automatique de syntaxe"
        Me.IsSyntaxe.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Polygone"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(14, 83)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(297, 34)
        Me.Button5.TabIndex = 156
        Me.Button5.Text = "Bordures et arrières plan par défaut"
        Me.Button5.Texte = Nothing
        '
        'IsFond
        '
        Me.IsFond.BackColor = System.Drawing.Color.Transparent
        Me.IsFond.Location = New System.Drawing.Point(14, 8)
        Me.IsFond.Name = "IsFond"
        Me.IsFond.Size = New System.Drawing.Size(252, 16)
        Me.IsFond.TabIndex = 157
        Me.IsFond.Text = "Ouverture d'un fond de carte Cynorel"
        Me.IsFond.UseVisualStyleBackColor = False
        '
        'IsRaster
        '
        Me.IsRaster.BackColor = System.Drawing.Color.Transparent
        Me.IsRaster.Location = New System.Drawing.Point(318, 8)
        Me.IsRaster.Name = "IsRaster"
        Me.IsRaster.Size = New System.Drawing.Size(252, 16)
        Me.IsRaster.TabIndex = 158
        Me.IsRaster.Text = "Ouverture de rasters"
        Me.IsRaster.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.ZoomLevel)
        Me.GroupBox2.Controls.Add(Me.Label19)
        Me.GroupBox2.Controls.Add(Me.TileType)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.Lat1)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.Lon1)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Location = New System.Drawing.Point(318, 30)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(453, 69)
        Me.GroupBox2.TabIndex = 159
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Paramétrage des rasters"
        '
        'ZoomLevel
        '
        Me.ZoomLevel.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19"})
        Me.ZoomLevel.Location = New System.Drawing.Point(189, 32)
        Me.ZoomLevel.Name = "ZoomLevel"
        Me.ZoomLevel.Size = New System.Drawing.Size(90, 22)
        Me.ZoomLevel.TabIndex = 282
        Me.ZoomLevel.Text = "7"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Location = New System.Drawing.Point(186, 9)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(93, 20)
        Me.Label19.TabIndex = 281
        Me.Label19.Text = "Niveau de zoom"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TileType
        '
        Me.TileType.Location = New System.Drawing.Point(7, 32)
        Me.TileType.Name = "TileType"
        Me.TileType.Size = New System.Drawing.Size(163, 22)
        Me.TileType.TabIndex = 278
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(7, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(126, 16)
        Me.Label14.TabIndex = 277
        Me.Label14.Text = "Type de fond de carte"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Lat1
        '
        Me.Lat1.DecimalPlaces = 5
        Me.Lat1.Location = New System.Drawing.Point(355, 43)
        Me.Lat1.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.Lat1.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.Lat1.Name = "Lat1"
        Me.Lat1.Size = New System.Drawing.Size(92, 20)
        Me.Lat1.TabIndex = 274
        Me.Lat1.Value = New Decimal(New Integer() {489, 0, 0, 65536})
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(287, 42)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(62, 20)
        Me.Label16.TabIndex = 273
        Me.Label16.Text = "Latitude"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lon1
        '
        Me.Lon1.DecimalPlaces = 5
        Me.Lon1.Location = New System.Drawing.Point(355, 16)
        Me.Lon1.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.Lon1.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.Lon1.Name = "Lon1"
        Me.Lon1.Size = New System.Drawing.Size(92, 20)
        Me.Lon1.TabIndex = 270
        Me.Lon1.Value = New Decimal(New Integer() {23, 0, 0, 65536})
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Location = New System.Drawing.Point(285, 15)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(64, 20)
        Me.Label18.TabIndex = 269
        Me.Label18.Text = "Longitude"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button7)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label23)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.Pwd)
        Me.GroupBox3.Controls.Add(Me.User)
        Me.GroupBox3.Controls.Add(Me.Adresse)
        Me.GroupBox3.Location = New System.Drawing.Point(494, 105)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(277, 182)
        Me.GroupBox3.TabIndex = 270
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Proxy pour la connexion internet (facultatif)"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(9, 137)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(263, 39)
        Me.Button7.TabIndex = 13
        Me.Button7.Text = "Tester la connexion"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(6, 98)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 14)
        Me.Label20.TabIndex = 12
        Me.Label20.Text = "Mot de passe"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(6, 55)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(54, 14)
        Me.Label23.TabIndex = 11
        Me.Label23.Text = "Utilisateur"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(6, 16)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(49, 14)
        Me.Label24.TabIndex = 10
        Me.Label24.Text = "Adresse"
        '
        'Pwd
        '
        Me.Pwd.Location = New System.Drawing.Point(9, 114)
        Me.Pwd.Name = "Pwd"
        Me.Pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Pwd.Size = New System.Drawing.Size(132, 20)
        Me.Pwd.TabIndex = 9
        Me.Pwd.UseSystemPasswordChar = True
        '
        'User
        '
        Me.User.Location = New System.Drawing.Point(9, 71)
        Me.User.Name = "User"
        Me.User.Size = New System.Drawing.Size(132, 20)
        Me.User.TabIndex = 8
        '
        'Adresse
        '
        Me.Adresse.Location = New System.Drawing.Point(9, 32)
        Me.Adresse.Name = "Adresse"
        Me.Adresse.Size = New System.Drawing.Size(262, 20)
        Me.Adresse.TabIndex = 7
        '
        'ConfigOPTIONS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(779, 341)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "ConfigOPTIONS"
        Me.Text = "Options de configuration"
        Me.PanelControls.ResumeLayout(False)
        Me.GR1.ResumeLayout(False)
        CType(Me.CH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CW, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.CX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Reso, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PPolice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.Lat1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
