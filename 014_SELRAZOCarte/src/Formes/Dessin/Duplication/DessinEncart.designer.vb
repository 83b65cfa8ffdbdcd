Namespace Formes.Dessin.Duplication
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DessinEncart
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Y As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents X As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents H As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents L As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents RGR As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents IsBordDestination As System.Windows.Forms.CheckBox
    Friend WithEvents IsBordOrigine As System.Windows.Forms.CheckBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LForme As System.Windows.Forms.ComboBox
    Friend WithEvents HoverGradientButton5 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsTexte As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Position As System.Windows.Forms.ComboBox

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinEncart))
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverGradientButton4 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton3 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton5 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton2 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton1 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Y = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.X = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.H = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.L = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.RGR = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsBordOrigine = New System.Windows.Forms.CheckBox()
        Me.IsBordDestination = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.LForme = New System.Windows.Forms.ComboBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsTexte = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.MY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.MX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Position = New System.Windows.Forms.ComboBox()
        Me.PanelControls.SuspendLayout()
        CType(Me.HBBand1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.HBBand1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.L, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.MY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Label17)
        Me.PanelControls.Controls.Add(Me.LForme)
        Me.PanelControls.Controls.Add(Me.IsBordDestination)
        Me.PanelControls.Controls.Add(Me.IsBordOrigine)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.RGR)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.HBBand1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(338, 198)
        '
        'HBBand1
        '
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangeButtonSpace = 2
        Me.HBBand1.AutoArrangeDirection = Selrazo.Windows.Forms.HoverButtonBand.HowReorder.Vertical
        Me.HBBand1.AutoArrangMargin = 10
        Me.HBBand1.BackColor = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton5)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton1)
        Me.HBBand1.ImageList = Me.IL16
        Me.HBBand1.Location = New System.Drawing.Point(0, 0)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(40, 141)
        Me.HBBand1.TabIndex = 228
        '
        'HoverGradientButton4
        '
        Me.HoverGradientButton4.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton4.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton4.BorderHover = True
        Me.HoverGradientButton4.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton4.BorderNormal = True
        Me.HoverGradientButton4.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton4.Image = CType(resources.GetObject("HoverGradientButton4.Image"), System.Drawing.Image)
        Me.HoverGradientButton4.ImageIndex = 79
        Me.HoverGradientButton4.ImageString = "FlecheNormale"
        Me.HoverGradientButton4.Location = New System.Drawing.Point(8, 10)
        Me.HoverGradientButton4.Name = "HoverGradientButton4"
        Me.HoverGradientButton4.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton4.TabIndex = 17
        Me.HoverGradientButton4.Tag = "C_NORMAL"
        Me.HoverGradientButton4.ToolTipActive = True
        Me.HoverGradientButton4.ToolTipText = "Mode normal"
        '
        'HoverGradientButton3
        '
        Me.HoverGradientButton3.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton3.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton3.BorderHover = True
        Me.HoverGradientButton3.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton3.BorderNormal = True
        Me.HoverGradientButton3.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton3.Image = CType(resources.GetObject("HoverGradientButton3.Image"), System.Drawing.Image)
        Me.HoverGradientButton3.ImageIndex = 73
        Me.HoverGradientButton3.ImageString = "Centre"
        Me.HoverGradientButton3.Location = New System.Drawing.Point(8, 36)
        Me.HoverGradientButton3.Name = "HoverGradientButton3"
        Me.HoverGradientButton3.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton3.TabIndex = 16
        Me.HoverGradientButton3.Tag = "C_POSITION"
        Me.HoverGradientButton3.ToolTipActive = True
        Me.HoverGradientButton3.ToolTipText = "Centre de l'origine"
        '
        'HoverGradientButton5
        '
        Me.HoverGradientButton5.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton5.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton5.BorderHover = True
        Me.HoverGradientButton5.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton5.BorderNormal = True
        Me.HoverGradientButton5.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton5.Image = CType(resources.GetObject("HoverGradientButton5.Image"), System.Drawing.Image)
        Me.HoverGradientButton5.ImageIndex = 73
        Me.HoverGradientButton5.ImageString = "Centre"
        Me.HoverGradientButton5.Location = New System.Drawing.Point(8, 62)
        Me.HoverGradientButton5.Name = "HoverGradientButton5"
        Me.HoverGradientButton5.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton5.TabIndex = 18
        Me.HoverGradientButton5.Tag = "C_POSITIONDEST"
        Me.HoverGradientButton5.ToolTipActive = True
        Me.HoverGradientButton5.ToolTipText = "Centre du rectangle de destination"
        '
        'HoverGradientButton2
        '
        Me.HoverGradientButton2.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton2.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton2.BorderHover = True
        Me.HoverGradientButton2.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton2.BorderNormal = True
        Me.HoverGradientButton2.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton2.Image = CType(resources.GetObject("HoverGradientButton2.Image"), System.Drawing.Image)
        Me.HoverGradientButton2.ImageIndex = 84
        Me.HoverGradientButton2.ImageString = "CarteSelectionRectangle"
        Me.HoverGradientButton2.Location = New System.Drawing.Point(8, 88)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton2.TabIndex = 15
        Me.HoverGradientButton2.Tag = "C_BOUNDSORIGINE"
        Me.HoverGradientButton2.ToolTipActive = True
        Me.HoverGradientButton2.ToolTipText = "Rectangle d'origine"
        '
        'HoverGradientButton1
        '
        Me.HoverGradientButton1.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton1.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton1.BorderHover = True
        Me.HoverGradientButton1.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton1.BorderNormal = True
        Me.HoverGradientButton1.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton1.Image = CType(resources.GetObject("HoverGradientButton1.Image"), System.Drawing.Image)
        Me.HoverGradientButton1.ImageIndex = 84
        Me.HoverGradientButton1.ImageString = "CarteSelectionRectangle"
        Me.HoverGradientButton1.Location = New System.Drawing.Point(8, 114)
        Me.HoverGradientButton1.Name = "HoverGradientButton1"
        Me.HoverGradientButton1.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton1.TabIndex = 14
        Me.HoverGradientButton1.Tag = "C_BOUNDSDESTINATION"
        Me.HoverGradientButton1.ToolTipActive = True
        Me.HoverGradientButton1.ToolTipText = "Rectangle de destination"
        '
        'IL16
        '
        Me.IL16.ImageStream = CType(resources.GetObject("IL16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL16.TransparentColor = System.Drawing.Color.Transparent
        Me.IL16.Images.SetKeyName(0, "")
        Me.IL16.Images.SetKeyName(1, "")
        Me.IL16.Images.SetKeyName(2, "")
        Me.IL16.Images.SetKeyName(3, "")
        Me.IL16.Images.SetKeyName(4, "")
        Me.IL16.Images.SetKeyName(5, "")
        Me.IL16.Images.SetKeyName(6, "")
        Me.IL16.Images.SetKeyName(7, "")
        Me.IL16.Images.SetKeyName(8, "")
        Me.IL16.Images.SetKeyName(9, "")
        Me.IL16.Images.SetKeyName(10, "")
        Me.IL16.Images.SetKeyName(11, "")
        Me.IL16.Images.SetKeyName(12, "")
        Me.IL16.Images.SetKeyName(13, "")
        Me.IL16.Images.SetKeyName(14, "")
        Me.IL16.Images.SetKeyName(15, "")
        Me.IL16.Images.SetKeyName(16, "")
        Me.IL16.Images.SetKeyName(17, "")
        Me.IL16.Images.SetKeyName(18, "")
        Me.IL16.Images.SetKeyName(19, "")
        Me.IL16.Images.SetKeyName(20, "")
        Me.IL16.Images.SetKeyName(21, "")
        Me.IL16.Images.SetKeyName(22, "")
        Me.IL16.Images.SetKeyName(23, "")
        Me.IL16.Images.SetKeyName(24, "")
        Me.IL16.Images.SetKeyName(25, "")
        Me.IL16.Images.SetKeyName(26, "")
        Me.IL16.Images.SetKeyName(27, "")
        Me.IL16.Images.SetKeyName(28, "")
        Me.IL16.Images.SetKeyName(29, "")
        Me.IL16.Images.SetKeyName(30, "")
        Me.IL16.Images.SetKeyName(31, "")
        Me.IL16.Images.SetKeyName(32, "")
        Me.IL16.Images.SetKeyName(33, "")
        Me.IL16.Images.SetKeyName(34, "")
        Me.IL16.Images.SetKeyName(35, "")
        Me.IL16.Images.SetKeyName(36, "")
        Me.IL16.Images.SetKeyName(37, "")
        Me.IL16.Images.SetKeyName(38, "")
        Me.IL16.Images.SetKeyName(39, "")
        Me.IL16.Images.SetKeyName(40, "")
        Me.IL16.Images.SetKeyName(41, "")
        Me.IL16.Images.SetKeyName(42, "")
        Me.IL16.Images.SetKeyName(43, "")
        Me.IL16.Images.SetKeyName(44, "")
        Me.IL16.Images.SetKeyName(45, "")
        Me.IL16.Images.SetKeyName(46, "")
        Me.IL16.Images.SetKeyName(47, "")
        Me.IL16.Images.SetKeyName(48, "")
        Me.IL16.Images.SetKeyName(49, "")
        Me.IL16.Images.SetKeyName(50, "")
        Me.IL16.Images.SetKeyName(51, "")
        Me.IL16.Images.SetKeyName(52, "")
        Me.IL16.Images.SetKeyName(53, "")
        Me.IL16.Images.SetKeyName(54, "")
        Me.IL16.Images.SetKeyName(55, "")
        Me.IL16.Images.SetKeyName(56, "")
        Me.IL16.Images.SetKeyName(57, "")
        Me.IL16.Images.SetKeyName(58, "")
        Me.IL16.Images.SetKeyName(59, "")
        Me.IL16.Images.SetKeyName(60, "")
        Me.IL16.Images.SetKeyName(61, "")
        Me.IL16.Images.SetKeyName(62, "")
        Me.IL16.Images.SetKeyName(63, "")
        Me.IL16.Images.SetKeyName(64, "")
        Me.IL16.Images.SetKeyName(65, "")
        Me.IL16.Images.SetKeyName(66, "")
        Me.IL16.Images.SetKeyName(67, "")
        Me.IL16.Images.SetKeyName(68, "")
        Me.IL16.Images.SetKeyName(69, "")
        Me.IL16.Images.SetKeyName(70, "")
        Me.IL16.Images.SetKeyName(71, "")
        Me.IL16.Images.SetKeyName(72, "")
        Me.IL16.Images.SetKeyName(73, "")
        Me.IL16.Images.SetKeyName(74, "")
        Me.IL16.Images.SetKeyName(75, "")
        Me.IL16.Images.SetKeyName(76, "")
        Me.IL16.Images.SetKeyName(77, "")
        Me.IL16.Images.SetKeyName(78, "")
        Me.IL16.Images.SetKeyName(79, "")
        Me.IL16.Images.SetKeyName(80, "")
        Me.IL16.Images.SetKeyName(81, "")
        Me.IL16.Images.SetKeyName(82, "")
        Me.IL16.Images.SetKeyName(83, "")
        Me.IL16.Images.SetKeyName(84, "")
        Me.IL16.Images.SetKeyName(85, "")
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "ValiderVert"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(191, 217)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(140, 24)
        Me.Button2.TabIndex = 227
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = True
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(188, 25)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(143, 25)
        Me.Button1.TabIndex = 226
        Me.Button1.Text = "Origine"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Y)
        Me.GroupBox1.Controls.Add(Me.X)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.H)
        Me.GroupBox1.Controls.Add(Me.L)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Location = New System.Drawing.Point(38, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(144, 116)
        Me.GroupBox1.TabIndex = 256
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Rectangle de destination"
        '
        'Y
        '
        Me.Y.Location = New System.Drawing.Point(82, 43)
        Me.Y.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(56, 20)
        Me.Y.TabIndex = 219
        Me.Y.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'X
        '
        Me.X.Location = New System.Drawing.Point(82, 19)
        Me.X.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(56, 20)
        Me.X.TabIndex = 218
        Me.X.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 16)
        Me.Label2.TabIndex = 217
        Me.Label2.Text = "Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(36, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 14)
        Me.Label3.TabIndex = 216
        Me.Label3.Text = "X"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'H
        '
        Me.H.Location = New System.Drawing.Point(82, 91)
        Me.H.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.H.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.H.Name = "H"
        Me.H.Size = New System.Drawing.Size(56, 20)
        Me.H.TabIndex = 215
        Me.H.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'L
        '
        Me.L.Location = New System.Drawing.Point(82, 67)
        Me.L.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.L.Minimum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.L.Name = "L"
        Me.L.Size = New System.Drawing.Size(56, 20)
        Me.L.TabIndex = 214
        Me.L.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(10, 91)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(56, 16)
        Me.Label10.TabIndex = 213
        Me.Label10.Text = "Hauteur"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(10, 67)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(56, 16)
        Me.Label11.TabIndex = 212
        Me.Label11.Text = "Largeur"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RGR
        '
        Me.RGR.BackColor = System.Drawing.Color.White
        Me.RGR.Location = New System.Drawing.Point(269, 187)
        Me.RGR.Name = "RGR"
        Me.RGR.Size = New System.Drawing.Size(62, 20)
        Me.RGR.TabIndex = 258
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(206, 187)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 20)
        Me.Label8.TabIndex = 257
        Me.Label8.Text = "Rapport"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = True
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(188, 89)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(143, 30)
        Me.Button3.TabIndex = 259
        Me.Button3.Text = "Encart"
        Me.Button3.Texte = Nothing
        '
        'IsBordOrigine
        '
        Me.IsBordOrigine.AutoSize = True
        Me.IsBordOrigine.Location = New System.Drawing.Point(188, 7)
        Me.IsBordOrigine.Name = "IsBordOrigine"
        Me.IsBordOrigine.Size = New System.Drawing.Size(110, 18)
        Me.IsBordOrigine.TabIndex = 260
        Me.IsBordOrigine.Text = "Masque d'origine "
        Me.IsBordOrigine.UseVisualStyleBackColor = True
        '
        'IsBordDestination
        '
        Me.IsBordDestination.AutoSize = True
        Me.IsBordDestination.Location = New System.Drawing.Point(188, 71)
        Me.IsBordDestination.Name = "IsBordDestination"
        Me.IsBordDestination.Size = New System.Drawing.Size(136, 18)
        Me.IsBordDestination.TabIndex = 261
        Me.IsBordDestination.Text = "Arrière plan de l'encart"
        Me.IsBordDestination.UseVisualStyleBackColor = True
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(188, 143)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(112, 16)
        Me.Label17.TabIndex = 318
        Me.Label17.Text = "Forme"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LForme
        '
        Me.LForme.Location = New System.Drawing.Point(188, 159)
        Me.LForme.Name = "LForme"
        Me.LForme.Size = New System.Drawing.Size(143, 22)
        Me.LForme.TabIndex = 317
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "ValiderVert"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = True
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(6, 11)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(124, 25)
        Me.Button4.TabIndex = 319
        Me.Button4.Text = "Apparence"
        Me.Button4.Texte = Nothing
        '
        'IsTexte
        '
        Me.IsTexte.AutoSize = True
        Me.IsTexte.Location = New System.Drawing.Point(70, 38)
        Me.IsTexte.Name = "IsTexte"
        Me.IsTexte.Size = New System.Drawing.Size(66, 18)
        Me.IsTexte.TabIndex = 320
        Me.IsTexte.Text = "Afficher"
        Me.IsTexte.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.MY)
        Me.GroupBox2.Controls.Add(Me.MX)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Position)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.IsTexte)
        Me.GroupBox2.Location = New System.Drawing.Point(39, 123)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(143, 118)
        Me.GroupBox2.TabIndex = 321
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Texte"
        '
        'MY
        '
        Me.MY.Location = New System.Drawing.Point(31, 86)
        Me.MY.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.MY.Name = "MY"
        Me.MY.Size = New System.Drawing.Size(37, 20)
        Me.MY.TabIndex = 326
        Me.MY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'MX
        '
        Me.MX.Location = New System.Drawing.Point(99, 86)
        Me.MX.Maximum = New Decimal(New Integer() {3000, 0, 0, 0})
        Me.MX.Name = "MX"
        Me.MX.Size = New System.Drawing.Size(37, 20)
        Me.MX.TabIndex = 325
        Me.MX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(2, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(23, 16)
        Me.Label4.TabIndex = 324
        Me.Label4.Text = "Y"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(74, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 14)
        Me.Label5.TabIndex = 323
        Me.Label5.Text = "X"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(6, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(62, 16)
        Me.Label1.TabIndex = 322
        Me.Label1.Text = "Position"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Position
        '
        Me.Position.Location = New System.Drawing.Point(6, 58)
        Me.Position.Name = "Position"
        Me.Position.Size = New System.Drawing.Size(130, 22)
        Me.Position.TabIndex = 321
        '
        'DessinEncart
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(338, 248)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Loupe"
        Me.IsHeader = True
        Me.Name = "DessinEncart"
        Me.Text = "Dessin d'encart"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.HBBand1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.HBBand1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.H, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.L, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.MY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HBBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton4 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton3 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton2 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton1 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents IL16 As System.Windows.Forms.ImageList
End Class
End Namespace
