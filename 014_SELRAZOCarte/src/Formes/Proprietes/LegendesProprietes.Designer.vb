Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LegendesProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents XLeg As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents YLeg As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TypeGraph As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents SchText As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Aide As System.Windows.Forms.Label
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Oriente As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents IsManquant As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GraphBox As System.Windows.Forms.GroupBox
    Friend WithEvents IsGR As System.Windows.Forms.CheckBox
    Friend WithEvents HD As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GH As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GL As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents GX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MacroTexte As Selrazo.Windows.Forms.TextBox
    Friend WithEvents FirstMacroTexte As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LastMacroTexte As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Button14 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button13 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TriAsc As System.Windows.Forms.RadioButton
    Friend WithEvents TriDesc As System.Windows.Forms.RadioButton
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Tri As System.Windows.Forms.ComboBox
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsMasquer As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsTextePerso As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LegendesProprietes))
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Aide = New System.Windows.Forms.Label()
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.GraphBox = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TypeGraph = New System.Windows.Forms.ComboBox()
        Me.GX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.GY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.GL = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.GH = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.IsGR = New System.Windows.Forms.CheckBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SchText = New Selrazo.Windows.Forms.MyComboBox()
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.HD = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Oriente = New System.Windows.Forms.ComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.XLeg = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.YLeg = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LastMacroTexte = New Selrazo.Windows.Forms.TextBox()
        Me.FirstMacroTexte = New Selrazo.Windows.Forms.TextBox()
        Me.MacroTexte = New Selrazo.Windows.Forms.TextBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.IsMasquer = New System.Windows.Forms.CheckBox()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsManquant = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.IsTextePerso = New System.Windows.Forms.CheckBox()
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button14 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button13 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Tri = New System.Windows.Forms.ComboBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.TriDesc = New System.Windows.Forms.RadioButton()
        Me.TriAsc = New System.Windows.Forms.RadioButton()
        Me.PanelControls.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GraphBox.SuspendLayout()
        CType(Me.GX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.HD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox3.SuspendLayout()
        CType(Me.XLeg, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.YLeg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button14)
        Me.PanelControls.Controls.Add(Me.Button13)
        Me.PanelControls.Controls.Add(Me.GroupBox5)
        Me.PanelControls.Controls.Add(Me.IsManquant)
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GraphBox)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Aide)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(770, 515)
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = ""
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(688, 480)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(64, 31)
        Me.Button4.TabIndex = 27
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(592, 480)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 31)
        Me.Button3.TabIndex = 26
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Aide
        '
        Me.Aide.BackColor = System.Drawing.Color.Transparent
        Me.Aide.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Aide.Location = New System.Drawing.Point(280, 352)
        Me.Aide.Name = "Aide"
        Me.Aide.Size = New System.Drawing.Size(296, 160)
        Me.Aide.TabIndex = 33
        Me.Aide.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Aide.UseMnemonic = False
        '
        'FD
        '
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.Transparent
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(584, 232)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(176, 240)
        Me.P.TabIndex = 35
        Me.P.TabStop = False
        '
        'CDCol
        '
        '
        'GraphBox
        '
        Me.GraphBox.BackColor = System.Drawing.Color.Transparent
        Me.GraphBox.Controls.Add(Me.Label6)
        Me.GraphBox.Controls.Add(Me.TypeGraph)
        Me.GraphBox.Controls.Add(Me.GX)
        Me.GraphBox.Controls.Add(Me.GY)
        Me.GraphBox.Controls.Add(Me.GL)
        Me.GraphBox.Controls.Add(Me.GH)
        Me.GraphBox.Controls.Add(Me.Button1)
        Me.GraphBox.Controls.Add(Me.Label11)
        Me.GraphBox.Controls.Add(Me.Label12)
        Me.GraphBox.Controls.Add(Me.Label13)
        Me.GraphBox.Controls.Add(Me.Label14)
        Me.GraphBox.Controls.Add(Me.IsGR)
        Me.GraphBox.Location = New System.Drawing.Point(16, 344)
        Me.GraphBox.Name = "GraphBox"
        Me.GraphBox.Size = New System.Drawing.Size(256, 168)
        Me.GraphBox.TabIndex = 74
        Me.GraphBox.TabStop = False
        Me.GraphBox.Text = "Graphique"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(34, 24)
        Me.Label6.TabIndex = 88
        Me.Label6.Text = "Type"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TypeGraph
        '
        Me.TypeGraph.Location = New System.Drawing.Point(56, 42)
        Me.TypeGraph.Name = "TypeGraph"
        Me.TypeGraph.Size = New System.Drawing.Size(88, 22)
        Me.TypeGraph.TabIndex = 87
        '
        'GX
        '
        Me.GX.Location = New System.Drawing.Point(160, 67)
        Me.GX.Maximum = New Decimal(New Integer() {40000, 0, 0, 0})
        Me.GX.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.GX.Name = "GX"
        Me.GX.Size = New System.Drawing.Size(48, 20)
        Me.GX.TabIndex = 86
        Me.GX.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'GY
        '
        Me.GY.Location = New System.Drawing.Point(160, 91)
        Me.GY.Maximum = New Decimal(New Integer() {40000, 0, 0, 0})
        Me.GY.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.GY.Name = "GY"
        Me.GY.Size = New System.Drawing.Size(48, 20)
        Me.GY.TabIndex = 85
        Me.GY.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'GL
        '
        Me.GL.Location = New System.Drawing.Point(160, 115)
        Me.GL.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.GL.Name = "GL"
        Me.GL.Size = New System.Drawing.Size(48, 20)
        Me.GL.TabIndex = 84
        Me.GL.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'GH
        '
        Me.GH.Location = New System.Drawing.Point(160, 139)
        Me.GH.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.GH.Name = "GH"
        Me.GH.Size = New System.Drawing.Size(48, 20)
        Me.GH.TabIndex = 83
        Me.GH.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderRouge"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(160, 16)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(88, 45)
        Me.Button1.TabIndex = 82
        Me.Button1.Text = "Propriétés"
        Me.Button1.Texte = Nothing
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 115)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(128, 24)
        Me.Label11.TabIndex = 80
        Me.Label11.Text = "Largeur du graphique"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 67)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(128, 24)
        Me.Label12.TabIndex = 78
        Me.Label12.Text = "Position X du graphique"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(16, 91)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(128, 24)
        Me.Label13.TabIndex = 76
        Me.Label13.Text = "Position Y du graphique"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 139)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(128, 24)
        Me.Label14.TabIndex = 74
        Me.Label14.Text = "Hauteur du graphique"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsGR
        '
        Me.IsGR.BackColor = System.Drawing.Color.Transparent
        Me.IsGR.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsGR.Location = New System.Drawing.Point(16, 24)
        Me.IsGR.Name = "IsGR"
        Me.IsGR.Size = New System.Drawing.Size(128, 16)
        Me.IsGR.TabIndex = 73
        Me.IsGR.Text = "Afficher le graphique"
        Me.IsGR.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Button2)
        Me.GroupBox2.Controls.Add(Me.SchText)
        Me.GroupBox2.Controls.Add(Me.Button11)
        Me.GroupBox2.Controls.Add(Me.SchCoul)
        Me.GroupBox2.Controls.Add(Me.Button6)
        Me.GroupBox2.Controls.Add(Me.HD)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Oriente)
        Me.GroupBox2.Location = New System.Drawing.Point(16, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(256, 216)
        Me.GroupBox2.TabIndex = 75
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Puces et police"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Text2"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Texte"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(125, 16)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(123, 28)
        Me.Button2.TabIndex = 327
        Me.Button2.Text = "Police"
        Me.Button2.Texte = Nothing
        '
        'SchText
        '
        Me.SchText.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchText.Images = Nothing
        Me.SchText.ItemHeight = 16
        Me.SchText.Location = New System.Drawing.Point(125, 47)
        Me.SchText.Name = "SchText"
        Me.SchText.ShowText = True
        Me.SchText.Size = New System.Drawing.Size(123, 22)
        Me.SchText.TabIndex = 325
        '
        'Button11
        '
        Me.Button11.Back = Nothing
        Me.Button11.Bord = Nothing
        Me.Button11.IconFile = "Fill2"
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageString = "FondZones"
        Me.Button11.IsBack = False
        Me.Button11.IsBord = False
        Me.Button11.IsTexte = False
        Me.Button11.Location = New System.Drawing.Point(6, 16)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(113, 28)
        Me.Button11.TabIndex = 324
        Me.Button11.Text = "Apparence"
        Me.Button11.Texte = Nothing
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = Nothing
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(5, 47)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(114, 22)
        Me.SchCoul.TabIndex = 323
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = "Palette"
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Texte"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(8, 96)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(240, 32)
        Me.Button6.TabIndex = 79
        Me.Button6.Text = "Schéma prédéfinis ..."
        Me.Button6.Texte = Nothing
        '
        'HD
        '
        Me.HD.Location = New System.Drawing.Point(200, 135)
        Me.HD.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.HD.Name = "HD"
        Me.HD.Size = New System.Drawing.Size(48, 20)
        Me.HD.TabIndex = 78
        Me.HD.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 135)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 24)
        Me.Label3.TabIndex = 77
        Me.Label3.Text = "Largeur du dégradé"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 168)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.TabIndex = 72
        Me.Label5.Text = "Alignement de la légende"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Oriente
        '
        Me.Oriente.Items.AddRange(New Object() {"Verticale", "Horizontale"})
        Me.Oriente.Location = New System.Drawing.Point(16, 184)
        Me.Oriente.Name = "Oriente"
        Me.Oriente.Size = New System.Drawing.Size(160, 22)
        Me.Oriente.TabIndex = 71
        Me.Oriente.Text = "Verticale"
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.XLeg)
        Me.GroupBox3.Controls.Add(Me.YLeg)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.LastMacroTexte)
        Me.GroupBox3.Controls.Add(Me.FirstMacroTexte)
        Me.GroupBox3.Controls.Add(Me.MacroTexte)
        Me.GroupBox3.Location = New System.Drawing.Point(280, 8)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(248, 216)
        Me.GroupBox3.TabIndex = 76
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Texte de la légende"
        '
        'XLeg
        '
        Me.XLeg.Location = New System.Drawing.Point(184, 164)
        Me.XLeg.Maximum = New Decimal(New Integer() {40000, 0, 0, 0})
        Me.XLeg.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.XLeg.Name = "XLeg"
        Me.XLeg.Size = New System.Drawing.Size(48, 20)
        Me.XLeg.TabIndex = 94
        Me.XLeg.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'YLeg
        '
        Me.YLeg.Location = New System.Drawing.Point(184, 188)
        Me.YLeg.Maximum = New Decimal(New Integer() {40000, 0, 0, 0})
        Me.YLeg.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.YLeg.Name = "YLeg"
        Me.YLeg.Size = New System.Drawing.Size(48, 20)
        Me.YLeg.TabIndex = 93
        Me.YLeg.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(40, 164)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(128, 24)
        Me.Label1.TabIndex = 92
        Me.Label1.Text = "Position X de la légende"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(40, 188)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(128, 24)
        Me.Label2.TabIndex = 91
        Me.Label2.Text = "Position Y de la légende"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 112)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(216, 16)
        Me.Label8.TabIndex = 76
        Me.Label8.Text = "Texte du dernier item (facultatif)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 64)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(216, 16)
        Me.Label7.TabIndex = 75
        Me.Label7.Text = "Texte général des items"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(16, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(208, 16)
        Me.Label4.TabIndex = 74
        Me.Label4.Text = "Texte du premier item  (facultatif)"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LastMacroTexte
        '
        Me.LastMacroTexte.BackColor = System.Drawing.Color.White
        Me.LastMacroTexte.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LastMacroTexte.Lines = New String(-1) {}
        Me.LastMacroTexte.Location = New System.Drawing.Point(8, 128)
        Me.LastMacroTexte.Multiline = True
        Me.LastMacroTexte.Name = "LastMacroTexte"
        Me.LastMacroTexte.Size = New System.Drawing.Size(224, 32)
        Me.LastMacroTexte.TabIndex = 73
        '
        'FirstMacroTexte
        '
        Me.FirstMacroTexte.BackColor = System.Drawing.Color.White
        Me.FirstMacroTexte.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FirstMacroTexte.Lines = New String(-1) {}
        Me.FirstMacroTexte.Location = New System.Drawing.Point(8, 32)
        Me.FirstMacroTexte.Multiline = True
        Me.FirstMacroTexte.Name = "FirstMacroTexte"
        Me.FirstMacroTexte.Size = New System.Drawing.Size(224, 32)
        Me.FirstMacroTexte.TabIndex = 72
        '
        'MacroTexte
        '
        Me.MacroTexte.BackColor = System.Drawing.Color.White
        Me.MacroTexte.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MacroTexte.Lines = New String(-1) {}
        Me.MacroTexte.Location = New System.Drawing.Point(8, 80)
        Me.MacroTexte.Multiline = True
        Me.MacroTexte.Name = "MacroTexte"
        Me.MacroTexte.Size = New System.Drawing.Size(224, 32)
        Me.MacroTexte.TabIndex = 68
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.IsMasquer)
        Me.GroupBox4.Controls.Add(Me.Button5)
        Me.GroupBox4.Location = New System.Drawing.Point(16, 224)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(256, 88)
        Me.GroupBox4.TabIndex = 77
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Propriétés"
        '
        'IsMasquer
        '
        Me.IsMasquer.BackColor = System.Drawing.Color.Transparent
        Me.IsMasquer.Location = New System.Drawing.Point(19, 16)
        Me.IsMasquer.Name = "IsMasquer"
        Me.IsMasquer.Size = New System.Drawing.Size(133, 24)
        Me.IsMasquer.TabIndex = 81
        Me.IsMasquer.Text = "Masquer la légende"
        Me.IsMasquer.UseVisualStyleBackColor = False
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IconFile = ""
        Me.Button5.ImageString = ""
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(11, 48)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(237, 24)
        Me.Button5.TabIndex = 71
        Me.Button5.Text = "Données manquantes"
        Me.Button5.Texte = Nothing
        '
        'IsManquant
        '
        Me.IsManquant.BackColor = System.Drawing.Color.Transparent
        Me.IsManquant.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsManquant.Location = New System.Drawing.Point(16, 320)
        Me.IsManquant.Name = "IsManquant"
        Me.IsManquant.Size = New System.Drawing.Size(248, 16)
        Me.IsManquant.TabIndex = 78
        Me.IsManquant.Text = "Afficher les données manquantes"
        Me.IsManquant.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.IsTextePerso)
        Me.GroupBox5.Controls.Add(Me.Button10)
        Me.GroupBox5.Controls.Add(Me.Button8)
        Me.GroupBox5.Location = New System.Drawing.Point(536, 8)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(224, 176)
        Me.GroupBox5.TabIndex = 80
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Texte du titre de la légende"
        '
        'IsTextePerso
        '
        Me.IsTextePerso.BackColor = System.Drawing.Color.Transparent
        Me.IsTextePerso.Location = New System.Drawing.Point(8, 96)
        Me.IsTextePerso.Name = "IsTextePerso"
        Me.IsTextePerso.Size = New System.Drawing.Size(200, 16)
        Me.IsTextePerso.TabIndex = 270
        Me.IsTextePerso.Text = "Texte personnalisé des items"
        Me.IsTextePerso.UseVisualStyleBackColor = False
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.IconFile = "text"
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button10.ImageString = "Texte"
        Me.Button10.IsBack = False
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(8, 120)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(208, 48)
        Me.Button10.TabIndex = 269
        Me.Button10.Text = "Texte des items personnalisé"
        Me.Button10.Texte = Nothing
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.IconFile = "Text2"
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Texte"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(8, 24)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(208, 56)
        Me.Button8.TabIndex = 81
        Me.Button8.Text = "Paramètrer le titre de la légende ..."
        Me.Button8.Texte = Nothing
        '
        'Button14
        '
        Me.Button14.Back = Nothing
        Me.Button14.Bord = Nothing
        Me.Button14.IconFile = "FolderOpen"
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.ImageString = "Add"
        Me.Button14.IsBack = False
        Me.Button14.IsBord = False
        Me.Button14.IsTexte = False
        Me.Button14.Location = New System.Drawing.Point(536, 192)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(112, 32)
        Me.Button14.TabIndex = 269
        Me.Button14.Text = "Ouvrir un modèle"
        Me.Button14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button14.Texte = Nothing
        '
        'Button13
        '
        Me.Button13.Back = Nothing
        Me.Button13.Bord = Nothing
        Me.Button13.IconFile = "SaveAs"
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button13.ImageString = "Disquette"
        Me.Button13.IsBack = False
        Me.Button13.IsBord = False
        Me.Button13.IsTexte = False
        Me.Button13.Location = New System.Drawing.Point(656, 192)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(104, 32)
        Me.Button13.TabIndex = 268
        Me.Button13.Text = "Enregistrer un modèle ..."
        Me.Button13.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Button9)
        Me.GroupBox1.Controls.Add(Me.Button7)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Tri)
        Me.GroupBox1.Controls.Add(Me.GroupBox6)
        Me.GroupBox1.Location = New System.Drawing.Point(280, 224)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 120)
        Me.GroupBox1.TabIndex = 270
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tri de l'affichage"
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.IconFile = ""
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Tri"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(16, 64)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(152, 48)
        Me.Button9.TabIndex = 70
        Me.Button9.Text = "Tri des items de la légende"
        Me.Button9.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.IconFile = ""
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Distance"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(176, 80)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(104, 32)
        Me.Button7.TabIndex = 69
        Me.Button7.Text = "Position libre des items"
        Me.Button7.Texte = Nothing
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(8, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(120, 16)
        Me.Label15.TabIndex = 68
        Me.Label15.Text = "Type de tri"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tri
        '
        Me.Tri.Location = New System.Drawing.Point(8, 32)
        Me.Tri.Name = "Tri"
        Me.Tri.Size = New System.Drawing.Size(160, 22)
        Me.Tri.TabIndex = 67
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.TriDesc)
        Me.GroupBox6.Controls.Add(Me.TriAsc)
        Me.GroupBox6.Location = New System.Drawing.Point(176, 8)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(104, 64)
        Me.GroupBox6.TabIndex = 0
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Sens du tri"
        '
        'TriDesc
        '
        Me.TriDesc.Location = New System.Drawing.Point(8, 40)
        Me.TriDesc.Name = "TriDesc"
        Me.TriDesc.Size = New System.Drawing.Size(88, 16)
        Me.TriDesc.TabIndex = 1
        Me.TriDesc.Text = "Descendant"
        '
        'TriAsc
        '
        Me.TriAsc.Checked = True
        Me.TriAsc.Location = New System.Drawing.Point(8, 16)
        Me.TriAsc.Name = "TriAsc"
        Me.TriAsc.Size = New System.Drawing.Size(88, 16)
        Me.TriAsc.TabIndex = 0
        Me.TriAsc.TabStop = True
        Me.TriAsc.Text = "Ascendant"
        '
        'LegendesProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(770, 515)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "LegendesProprietes"
        Me.Text = "Définition de la légende"
        Me.PanelControls.ResumeLayout(False)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GraphBox.ResumeLayout(False)
        CType(Me.GX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.HD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.XLeg, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.YLeg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
