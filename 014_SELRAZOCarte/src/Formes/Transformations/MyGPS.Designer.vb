Namespace Formes.Transformations
Partial Class MyGPS

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Y As Windows.Forms.TextBoxNumber
    Friend WithEvents X As Windows.Forms.TextBoxNumber
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents PosY As System.Windows.Forms.Label
    Friend WithEvents PosX As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LY As System.Windows.Forms.Label
    Friend WithEvents LX As System.Windows.Forms.Label
    Friend WithEvents CY As Windows.Forms.TextBoxNumber
    Friend WithEvents CX As Windows.Forms.TextBoxNumber
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LN As Windows.Forms.MyNumericUpDown
    Friend WithEvents LS As Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents IsParalleles As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents IsMeridiens As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents MEst As Windows.Forms.MyNumericUpDown
    Friend WithEvents MO As Windows.Forms.MyNumericUpDown
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents Button3 As Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MP As Windows.Forms.MyNumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents LP As Windows.Forms.MyNumericUpDown
    Friend WithEvents Button4 As Windows.Forms.Button
    Friend WithEvents Button5 As Windows.Forms.Button
    Friend WithEvents Button6 As Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Angle As System.Windows.Forms.ComboBox
    Friend WithEvents Datum_WGS84 As System.Windows.Forms.RadioButton
    Friend WithEvents Datum_Autre As System.Windows.Forms.RadioButton

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form. 
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(MyGPS))
        Me.Y = New Windows.Forms.TextBoxNumber
        Me.X = New Windows.Forms.TextBoxNumber
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.PosY = New System.Windows.Forms.Label
        Me.PosX = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button2 = New Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.LY = New System.Windows.Forms.Label
        Me.LX = New System.Windows.Forms.Label
        Me.CY = New Windows.Forms.TextBoxNumber
        Me.CX = New Windows.Forms.TextBoxNumber
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.LP = New Windows.Forms.MyNumericUpDown
        Me.Button1 = New Windows.Forms.Button(Me.components)
        Me.IsParalleles = New System.Windows.Forms.CheckBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.LS = New Windows.Forms.MyNumericUpDown
        Me.LN = New Windows.Forms.MyNumericUpDown
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.MP = New Windows.Forms.MyNumericUpDown
        Me.Button3 = New Windows.Forms.Button(Me.components)
        Me.IsMeridiens = New System.Windows.Forms.CheckBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.MEst = New Windows.Forms.MyNumericUpDown
        Me.MO = New Windows.Forms.MyNumericUpDown
        Me.Button4 = New Windows.Forms.Button(Me.components)
        Me.Button5 = New Windows.Forms.Button(Me.components)
        Me.Button6 = New Windows.Forms.Button(Me.components)
        Me.Label13 = New System.Windows.Forms.Label
        Me.Angle = New System.Windows.Forms.ComboBox
        Me.Datum_WGS84 = New System.Windows.Forms.RadioButton
        Me.Datum_Autre = New System.Windows.Forms.RadioButton
        Me.GroupBox1.SuspendLayout()
        CType(Me.LP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LN, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.MP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MEst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MO, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Y
        '
        Me.Y.BackColor = System.Drawing.Color.White
        Me.Y.Location = New System.Drawing.Point(80, 88)
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(128, 24)
        Me.Y.TabIndex = 119
        '
        'X
        '
        Me.X.BackColor = System.Drawing.Color.White
        Me.X.Location = New System.Drawing.Point(80, 64)
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(128, 24)
        Me.X.TabIndex = 118
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(16, 88)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(56, 24)
        Me.Label14.TabIndex = 117
        Me.Label14.Text = "Latitude"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(16, 64)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(56, 24)
        Me.Label16.TabIndex = 116
        Me.Label16.Text = "Longitude"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PosY
        '
        Me.PosY.BackColor = System.Drawing.Color.Transparent
        Me.PosY.Location = New System.Drawing.Point(80, 144)
        Me.PosY.Name = "PosY"
        Me.PosY.Size = New System.Drawing.Size(120, 16)
        Me.PosY.TabIndex = 122
        Me.PosY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PosX
        '
        Me.PosX.BackColor = System.Drawing.Color.Transparent
        Me.PosX.Location = New System.Drawing.Point(80, 120)
        Me.PosX.Name = "PosX"
        Me.PosX.Size = New System.Drawing.Size(120, 16)
        Me.PosX.TabIndex = 121
        Me.PosX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 136)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 24)
        Me.Label1.TabIndex = 124
        Me.Label1.Text = "Y"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(16, 112)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 24)
        Me.Label2.TabIndex = 123
        Me.Label2.Text = "X"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Button2
        '
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.Location = New System.Drawing.Point(312, 336)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 32)
        Me.Button2.TabIndex = 125
        Me.Button2.Text = "Fermer"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(224, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 24)
        Me.Label3.TabIndex = 133
        Me.Label3.Text = "Latitude"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(224, 112)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 24)
        Me.Label4.TabIndex = 132
        Me.Label4.Text = "Longitude"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LY
        '
        Me.LY.BackColor = System.Drawing.Color.Transparent
        Me.LY.Location = New System.Drawing.Point(288, 144)
        Me.LY.Name = "LY"
        Me.LY.Size = New System.Drawing.Size(120, 16)
        Me.LY.TabIndex = 131
        Me.LY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LX
        '
        Me.LX.BackColor = System.Drawing.Color.Transparent
        Me.LX.Location = New System.Drawing.Point(288, 120)
        Me.LX.Name = "LX"
        Me.LX.Size = New System.Drawing.Size(120, 16)
        Me.LX.TabIndex = 130
        Me.LX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CY
        '
        Me.CY.BackColor = System.Drawing.Color.White
        Me.CY.Location = New System.Drawing.Point(288, 88)
        Me.CY.Name = "CY"
        Me.CY.Size = New System.Drawing.Size(128, 24)
        Me.CY.TabIndex = 129
        '
        'CX
        '
        Me.CX.BackColor = System.Drawing.Color.White
        Me.CX.Location = New System.Drawing.Point(288, 64)
        Me.CX.Name = "CX"
        Me.CX.Size = New System.Drawing.Size(128, 24)
        Me.CX.TabIndex = 128
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(224, 88)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 24)
        Me.Label7.TabIndex = 127
        Me.Label7.Text = "Y"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(224, 64)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(56, 24)
        Me.Label8.TabIndex = 126
        Me.Label8.Text = "X"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.LP)
        Me.GroupBox1.Controls.Add(Me.Button1)
        Me.GroupBox1.Controls.Add(Me.IsParalleles)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.LS)
        Me.GroupBox1.Controls.Add(Me.LN)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 168)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 160)
        Me.GroupBox1.TabIndex = 134
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Parallèles"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(72, 72)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 24)
        Me.Label12.TabIndex = 142
        Me.Label12.Text = "Pas"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LP
        '
        Me.LP.Location = New System.Drawing.Point(16, 72)
        Me.LP.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.LP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.LP.Name = "LP"
        Me.LP.Size = New System.Drawing.Size(48, 20)
        Me.LP.TabIndex = 141
        Me.LP.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Button1
        '
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Reseau"
        Me.Button1.Location = New System.Drawing.Point(8, 128)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(176, 24)
        Me.Button1.TabIndex = 137
        Me.Button1.Text = "Exporter en tant que réseau"
        '
        'IsParalleles
        '
        Me.IsParalleles.Location = New System.Drawing.Point(16, 104)
        Me.IsParalleles.Name = "IsParalleles"
        Me.IsParalleles.Size = New System.Drawing.Size(160, 16)
        Me.IsParalleles.TabIndex = 136
        Me.IsParalleles.Text = "Afficher les parallèles"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(72, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 24)
        Me.Label5.TabIndex = 135
        Me.Label5.Text = "Latitude sud"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(72, 24)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 24)
        Me.Label6.TabIndex = 134
        Me.Label6.Text = "Latitude nord"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LS
        '
        Me.LS.Location = New System.Drawing.Point(16, 48)
        Me.LS.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.LS.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.LS.Name = "LS"
        Me.LS.Size = New System.Drawing.Size(48, 20)
        Me.LS.TabIndex = 1
        Me.LS.Value = New Decimal(New Integer() {90, 0, 0, -2147483648})
        '
        'LN
        '
        Me.LN.Location = New System.Drawing.Point(16, 24)
        Me.LN.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.LN.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.LN.Name = "LN"
        Me.LN.Size = New System.Drawing.Size(48, 20)
        Me.LN.TabIndex = 0
        Me.LN.Value = New Decimal(New Integer() {90, 0, 0, 0})
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.MP)
        Me.GroupBox2.Controls.Add(Me.Button3)
        Me.GroupBox2.Controls.Add(Me.IsMeridiens)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.MEst)
        Me.GroupBox2.Controls.Add(Me.MO)
        Me.GroupBox2.Location = New System.Drawing.Point(216, 168)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(200, 160)
        Me.GroupBox2.TabIndex = 135
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Méridiens"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(72, 72)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 24)
        Me.Label11.TabIndex = 140
        Me.Label11.Text = "Pas"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MP
        '
        Me.MP.Location = New System.Drawing.Point(16, 72)
        Me.MP.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.MP.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.MP.Name = "MP"
        Me.MP.Size = New System.Drawing.Size(48, 20)
        Me.MP.TabIndex = 139
        Me.MP.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Button3
        '
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Reseau"
        Me.Button3.Location = New System.Drawing.Point(16, 128)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(176, 24)
        Me.Button3.TabIndex = 138
        Me.Button3.Text = "Exporter en tant que réseau"
        '
        'IsMeridiens
        '
        Me.IsMeridiens.Location = New System.Drawing.Point(16, 104)
        Me.IsMeridiens.Name = "IsMeridiens"
        Me.IsMeridiens.Size = New System.Drawing.Size(160, 16)
        Me.IsMeridiens.TabIndex = 136
        Me.IsMeridiens.Text = "Afficher les méridiens"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(72, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(72, 24)
        Me.Label9.TabIndex = 135
        Me.Label9.Text = "Longitude est"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(72, 24)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(96, 24)
        Me.Label10.TabIndex = 134
        Me.Label10.Text = "Longitude ouest"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MEst
        '
        Me.MEst.Location = New System.Drawing.Point(16, 48)
        Me.MEst.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.MEst.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.MEst.Name = "MEst"
        Me.MEst.Size = New System.Drawing.Size(48, 20)
        Me.MEst.TabIndex = 1
        Me.MEst.Value = New Decimal(New Integer() {180, 0, 0, 0})
        '
        'MO
        '
        Me.MO.Location = New System.Drawing.Point(16, 24)
        Me.MO.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.MO.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.MO.Name = "MO"
        Me.MO.Size = New System.Drawing.Size(48, 20)
        Me.MO.TabIndex = 0
        Me.MO.Value = New Decimal(New Integer() {180, 0, 0, -2147483648})
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(336, 8)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(72, 40)
        Me.Button4.TabIndex = 136
        Me.Button4.Text = "Sauvegarder le point"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(136, 336)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(168, 32)
        Me.Button5.TabIndex = 137
        Me.Button5.Text = "Exporter les points sauvegardés vers un groupe de points"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(8, 336)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(120, 32)
        Me.Button6.TabIndex = 138
        Me.Button6.Text = "Importer un fichier Longitude / Latitude"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(8, 8)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(120, 16)
        Me.Label13.TabIndex = 141
        Me.Label13.Text = "Unité angulaire"
        '
        'Angle
        '
        Me.Angle.Location = New System.Drawing.Point(8, 24)
        Me.Angle.Name = "Angle"
        Me.Angle.Size = New System.Drawing.Size(160, 22)
        Me.Angle.TabIndex = 140
        '
        'Datum_WGS84
        '
        Me.Datum_WGS84.BackColor = System.Drawing.Color.Transparent
        Me.Datum_WGS84.Checked = True
        Me.Datum_WGS84.Location = New System.Drawing.Point(184, 8)
        Me.Datum_WGS84.Name = "Datum_WGS84"
        Me.Datum_WGS84.Size = New System.Drawing.Size(144, 16)
        Me.Datum_WGS84.TabIndex = 142
        Me.Datum_WGS84.TabStop = True
        Me.Datum_WGS84.Text = "Datum WGS84"
        '
        'Datum_Autre
        '
        Me.Datum_Autre.BackColor = System.Drawing.Color.Transparent
        Me.Datum_Autre.Location = New System.Drawing.Point(184, 32)
        Me.Datum_Autre.Name = "Datum_Autre"
        Me.Datum_Autre.Size = New System.Drawing.Size(144, 16)
        Me.Datum_Autre.TabIndex = 143
        Me.Datum_Autre.Text = "WGS84"
        '
        'MyGPS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(426, 378)
        Me.ControlBox = False
        Me.PanelControls.Controls.Add(Me.Datum_Autre)
        Me.PanelControls.Controls.Add(Me.Datum_WGS84)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Angle)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.LY)
        Me.PanelControls.Controls.Add(Me.LX)
        Me.PanelControls.Controls.Add(Me.CY)
        Me.PanelControls.Controls.Add(Me.CX)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.PosY)
        Me.PanelControls.Controls.Add(Me.PosX)
        Me.PanelControls.Controls.Add(Me.Y)
        Me.PanelControls.Controls.Add(Me.X)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Name = "MyGPS"
        Me.Text = "Coordonnées GPS"
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.LP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LN, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.MP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MEst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MO, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
