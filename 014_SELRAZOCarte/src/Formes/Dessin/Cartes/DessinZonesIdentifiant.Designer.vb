Namespace Formes.Dessin.Cartes
Partial Class DessinZonesIdentifiant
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinZonesIdentifiant))
        Me.HBBand1 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverGradientButton6 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton5 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton4 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton3 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton2 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton1 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton7 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HGButton117 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HGButton118 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HGButton119 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton8 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ListeID = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.IsExclude = New System.Windows.Forms.CheckBox()
        Me.HBBand2 = New Selrazo.Windows.Forms.HoverButtonBand()
        Me.HoverGradientButton12 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.HoverGradientButton17 = New Selrazo.Windows.Forms.HoverGradientButton()
        Me.AddID = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.NumZone = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.PanelControls.SuspendLayout()
        Me.HBBand1.SuspendLayout()
        Me.HBBand2.SuspendLayout()
        CType(Me.NumZone, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.ListeID)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.HBBand2)
        Me.PanelControls.Controls.Add(Me.IsExclude)
        Me.PanelControls.Controls.Add(Me.AddID)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.NumZone)
        Me.PanelControls.Controls.Add(Me.HBBand1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Size = New System.Drawing.Size(223, 306)
        '
        'HBBand1
        '
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangeButtonSpace = 2
        Me.HBBand1.AutoArrangeDirection = CType(2, Selrazo.Windows.Forms.HoverButtonBand.HowReorder)
        Me.HBBand1.AutoArrangMargin = 10
        Me.HBBand1.BackColor = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HoverGradientButton6)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton5)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton4)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton3)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton1)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton7)
        Me.HBBand1.Controls.Add(Me.HGButton117)
        Me.HBBand1.Controls.Add(Me.HGButton118)
        Me.HBBand1.Controls.Add(Me.HGButton119)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton8)
        Me.HBBand1.ImageList = Me.IL16
        Me.HBBand1.Location = New System.Drawing.Point(0, 0)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(40, 296)
        Me.HBBand1.TabIndex = 228
        '
        'HoverGradientButton6
        '
        Me.HoverGradientButton6.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton6.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton6.BorderHover = True
        Me.HoverGradientButton6.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton6.BorderNormal = True
        Me.HoverGradientButton6.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton6.Image = CType(resources.GetObject("HoverGradientButton6.Image"), System.Drawing.Image)
        Me.HoverGradientButton6.ImageIndex = 50
        Me.HoverGradientButton6.ImageString = "NuagePoints"
        Me.HoverGradientButton6.Location = New System.Drawing.Point(8, 10)
        Me.HoverGradientButton6.Name = "HoverGradientButton6"
        Me.HoverGradientButton6.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton6.TabIndex = 19
        Me.HoverGradientButton6.Tag = "C_CHARGER"
        Me.HoverGradientButton6.ToolTipActive = True
        Me.HoverGradientButton6.ToolTipText = "Charger tous les points"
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
        Me.HoverGradientButton5.ImageIndex = 15
        Me.HoverGradientButton5.ImageString = "Supprimer"
        Me.HoverGradientButton5.Location = New System.Drawing.Point(8, 36)
        Me.HoverGradientButton5.Name = "HoverGradientButton5"
        Me.HoverGradientButton5.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton5.TabIndex = 18
        Me.HoverGradientButton5.Tag = "C_DECHARGER"
        Me.HoverGradientButton5.ToolTipActive = True
        Me.HoverGradientButton5.ToolTipText = "Décharger les points"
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
        Me.HoverGradientButton4.Location = New System.Drawing.Point(8, 62)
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
        Me.HoverGradientButton3.ImageString = "Crayon"
        Me.HoverGradientButton3.Location = New System.Drawing.Point(8, 88)
        Me.HoverGradientButton3.Name = "HoverGradientButton3"
        Me.HoverGradientButton3.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton3.TabIndex = 16
        Me.HoverGradientButton3.Tag = "C_DESSIN"
        Me.HoverGradientButton3.ToolTipActive = True
        Me.HoverGradientButton3.ToolTipText = "Dessiner des points"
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
        Me.HoverGradientButton2.ImageIndex = 80
        Me.HoverGradientButton2.ImageString = "InsererPoint"
        Me.HoverGradientButton2.Location = New System.Drawing.Point(8, 114)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton2.TabIndex = 15
        Me.HoverGradientButton2.Tag = "C_INSERTAV"
        Me.HoverGradientButton2.ToolTipActive = True
        Me.HoverGradientButton2.ToolTipText = "Insérez avant"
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
        Me.HoverGradientButton1.ImageIndex = 80
        Me.HoverGradientButton1.ImageString = "InsererPoint"
        Me.HoverGradientButton1.Location = New System.Drawing.Point(8, 140)
        Me.HoverGradientButton1.Name = "HoverGradientButton1"
        Me.HoverGradientButton1.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton1.TabIndex = 14
        Me.HoverGradientButton1.Tag = "C_INSERTAP"
        Me.HoverGradientButton1.ToolTipActive = True
        Me.HoverGradientButton1.ToolTipText = "Insérez après"
        '
        'HoverGradientButton7
        '
        Me.HoverGradientButton7.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton7.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton7.BorderHover = True
        Me.HoverGradientButton7.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton7.BorderNormal = True
        Me.HoverGradientButton7.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton7.Image = CType(resources.GetObject("HoverGradientButton7.Image"), System.Drawing.Image)
        Me.HoverGradientButton7.ImageIndex = 74
        Me.HoverGradientButton7.ImageString = "DeplacementPoint"
        Me.HoverGradientButton7.Location = New System.Drawing.Point(8, 166)
        Me.HoverGradientButton7.Name = "HoverGradientButton7"
        Me.HoverGradientButton7.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton7.TabIndex = 20
        Me.HoverGradientButton7.Tag = "C_DEPLACER"
        Me.HoverGradientButton7.ToolTipActive = True
        Me.HoverGradientButton7.ToolTipText = "Déplacer un point"
        '
        'HGButton117
        '
        Me.HGButton117.BackColor1 = System.Drawing.Color.White
        Me.HGButton117.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton117.BorderHover = True
        Me.HGButton117.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton117.BorderNormal = True
        Me.HGButton117.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton117.Image = CType(resources.GetObject("HGButton117.Image"), System.Drawing.Image)
        Me.HGButton117.ImageIndex = 15
        Me.HGButton117.ImageString = "SupprimerPoint"
        Me.HGButton117.Location = New System.Drawing.Point(8, 192)
        Me.HGButton117.Name = "HGButton117"
        Me.HGButton117.Size = New System.Drawing.Size(24, 24)
        Me.HGButton117.TabIndex = 10
        Me.HGButton117.Tag = "C_SUPPRPT"
        Me.HGButton117.ToolTipActive = True
        Me.HGButton117.ToolTipText = "Supprimer un point"
        '
        'HGButton118
        '
        Me.HGButton118.BackColor1 = System.Drawing.Color.White
        Me.HGButton118.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton118.BorderHover = True
        Me.HGButton118.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton118.BorderNormal = True
        Me.HGButton118.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton118.Image = CType(resources.GetObject("HGButton118.Image"), System.Drawing.Image)
        Me.HGButton118.ImageIndex = 14
        Me.HGButton118.Location = New System.Drawing.Point(8, 218)
        Me.HGButton118.Name = "HGButton118"
        Me.HGButton118.Size = New System.Drawing.Size(24, 24)
        Me.HGButton118.TabIndex = 13
        Me.HGButton118.Tag = "C_SUPPRZONE"
        Me.HGButton118.ToolTipActive = True
        Me.HGButton118.ToolTipText = "Supprimer la zone"
        '
        'HGButton119
        '
        Me.HGButton119.BackColor1 = System.Drawing.Color.White
        Me.HGButton119.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton119.BorderHover = True
        Me.HGButton119.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton119.BorderNormal = True
        Me.HGButton119.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton119.Image = CType(resources.GetObject("HGButton119.Image"), System.Drawing.Image)
        Me.HGButton119.ImageIndex = 82
        Me.HGButton119.ImageString = "Add"
        Me.HGButton119.Location = New System.Drawing.Point(8, 244)
        Me.HGButton119.Name = "HGButton119"
        Me.HGButton119.Size = New System.Drawing.Size(24, 24)
        Me.HGButton119.TabIndex = 12
        Me.HGButton119.Tag = "C_FINALISER"
        Me.HGButton119.ToolTipActive = True
        Me.HGButton119.ToolTipText = "Finaliser la zone"
        '
        'HoverGradientButton8
        '
        Me.HoverGradientButton8.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton8.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton8.BorderHover = True
        Me.HoverGradientButton8.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton8.BorderNormal = True
        Me.HoverGradientButton8.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton8.Image = CType(resources.GetObject("HoverGradientButton8.Image"), System.Drawing.Image)
        Me.HoverGradientButton8.ImageIndex = 85
        Me.HoverGradientButton8.Location = New System.Drawing.Point(8, 270)
        Me.HoverGradientButton8.Name = "HoverGradientButton8"
        Me.HoverGradientButton8.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton8.TabIndex = 22
        Me.HoverGradientButton8.Tag = "C_LONGLAT"
        Me.HoverGradientButton8.ToolTipActive = True
        Me.HoverGradientButton8.ToolTipText = "Importer des points Long / Lat"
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
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(48, 270)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 24)
        Me.Button2.TabIndex = 227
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
        Me.Button1.Location = New System.Drawing.Point(136, 270)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(80, 24)
        Me.Button1.TabIndex = 226
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(48, 144)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 64)
        Me.Label1.TabIndex = 225
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HBBand2
        '
        Me.HBBand2.AutoArrange = True
        Me.HBBand2.AutoArrangeButtonSpace = 2
        Me.HBBand2.AutoArrangeDirection = CType(2, Selrazo.Windows.Forms.HoverButtonBand.HowReorder)
        Me.HBBand2.AutoArrangMargin = 10
        Me.HBBand2.BackColor = System.Drawing.Color.Transparent
        Me.HBBand2.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand2.BackColor2 = System.Drawing.Color.White
        Me.HBBand2.Controls.Add(Me.HoverGradientButton12)
        Me.HBBand2.Controls.Add(Me.HoverGradientButton17)
        Me.HBBand2.ImageList = Me.IL16
        Me.HBBand2.Location = New System.Drawing.Point(182, 126)
        Me.HBBand2.Name = "HBBand2"
        Me.HBBand2.Size = New System.Drawing.Size(32, 88)
        Me.HBBand2.TabIndex = 231
        '
        'HoverGradientButton12
        '
        Me.HoverGradientButton12.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton12.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton12.BorderHover = True
        Me.HoverGradientButton12.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton12.BorderNormal = True
        Me.HoverGradientButton12.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton12.Image = CType(resources.GetObject("HoverGradientButton12.Image"), System.Drawing.Image)
        Me.HoverGradientButton12.ImageIndex = 15
        Me.HoverGradientButton12.ImageString = "Supprimer les points sélectionnés"
        Me.HoverGradientButton12.Location = New System.Drawing.Point(4, 10)
        Me.HoverGradientButton12.Name = "HoverGradientButton12"
        Me.HoverGradientButton12.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton12.TabIndex = 18
        Me.HoverGradientButton12.Tag = "C_SUPPRSEL"
        Me.HoverGradientButton12.ToolTipActive = True
        Me.HoverGradientButton12.ToolTipText = "Décharger les points"
        '
        'HoverGradientButton17
        '
        Me.HoverGradientButton17.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton17.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton17.BorderHover = True
        Me.HoverGradientButton17.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton17.BorderNormal = True
        Me.HoverGradientButton17.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton17.Image = CType(resources.GetObject("HoverGradientButton17.Image"), System.Drawing.Image)
        Me.HoverGradientButton17.ImageIndex = 83
        Me.HoverGradientButton17.ImageString = "DeplacementPoint"
        Me.HoverGradientButton17.Location = New System.Drawing.Point(4, 36)
        Me.HoverGradientButton17.Name = "HoverGradientButton17"
        Me.HoverGradientButton17.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton17.TabIndex = 20
        Me.HoverGradientButton17.Tag = "C_DEPLACERSEL"
        Me.HoverGradientButton17.ToolTipActive = True
        Me.HoverGradientButton17.ToolTipText = "Déplacer les points sélectionnés"
        '
        'ListeID
        '
        Me.ListeID.Location = New System.Drawing.Point(48, 26)
        Me.ListeID.Name = "ListeID"
        Me.ListeID.Size = New System.Drawing.Size(168, 22)
        Me.ListeID.TabIndex = 240
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(48, 10)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(168, 16)
        Me.Label2.TabIndex = 239
        Me.Label2.Text = "Liste des identifiants du groupe"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsExclude
        '
        Me.IsExclude.BackColor = System.Drawing.Color.Transparent
        Me.IsExclude.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsExclude.Location = New System.Drawing.Point(134, 117)
        Me.IsExclude.Name = "IsExclude"
        Me.IsExclude.Size = New System.Drawing.Size(82, 16)
        Me.IsExclude.TabIndex = 238
        Me.IsExclude.Text = "Excluse"
        Me.IsExclude.UseVisualStyleBackColor = False
        '
        'AddID
        '
        Me.AddID.BackColor = System.Drawing.Color.White
        Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddID.Lines = New String(-1) {}
        Me.AddID.Location = New System.Drawing.Point(48, 65)
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(168, 20)
        Me.AddID.TabIndex = 237
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(47, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(145, 18)
        Me.Label3.TabIndex = 236
        Me.Label3.Text = "Identifiant à ajouter"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(47, 88)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(103, 20)
        Me.Label6.TabIndex = 235
        Me.Label6.Text = "Numéro de zone"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NumZone
        '
        Me.NumZone.Location = New System.Drawing.Point(168, 91)
        Me.NumZone.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.NumZone.Name = "NumZone"
        Me.NumZone.Size = New System.Drawing.Size(48, 20)
        Me.NumZone.TabIndex = 234
        Me.NumZone.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'DessinZonesIdentifiant
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(223, 356)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinZonesIdentifiant"
        Me.Text = "Dessin de zone"
        Me.PanelControls.ResumeLayout(False)
        Me.HBBand1.ResumeLayout(False)
        Me.HBBand2.ResumeLayout(False)
        CType(Me.NumZone, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents HBBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton6 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton5 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton4 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton3 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton2 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton1 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton7 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton117 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton118 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HGButton119 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton8 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents IL16 As System.Windows.Forms.ImageList
    Friend WithEvents HBBand2 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton12 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton17 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents ListeID As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents IsExclude As System.Windows.Forms.CheckBox
    Friend WithEvents AddID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents NumZone As Selrazo.Windows.Forms.MyNumericUpDown
End Class
End Namespace
