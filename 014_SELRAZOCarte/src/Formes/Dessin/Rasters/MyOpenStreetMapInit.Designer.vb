Namespace Formes.Dessin.Rasters
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyOpenStreetMapInit
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Pwd As System.Windows.Forms.TextBox
    Friend WithEvents User As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TileType As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Lat1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Lon1 As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ZoomLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents ApiCode As System.Windows.Forms.TextBox
    Friend WithEvents LabelCode As System.Windows.Forms.Label
    Friend WithEvents ApiKey As System.Windows.Forms.TextBox
    Friend WithEvents LabelKey As System.Windows.Forms.Label
    Friend WithEvents Adresse As System.Windows.Forms.TextBox
    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyOpenStreetMapInit))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Pwd = New System.Windows.Forms.TextBox()
        Me.User = New System.Windows.Forms.TextBox()
        Me.Adresse = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ApiCode = New System.Windows.Forms.TextBox()
        Me.ZoomLevel = New System.Windows.Forms.ComboBox()
        Me.LabelCode = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.ApiKey = New System.Windows.Forms.TextBox()
        Me.LabelKey = New System.Windows.Forms.Label()
        Me.TileType = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Lat1 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Lon1 = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.Lat1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Lon1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(477, 178)
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(363, 194)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(104, 24)
        Me.Fermer.TabIndex = 226
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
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
        Me.Button1.Location = New System.Drawing.Point(261, 194)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(96, 24)
        Me.Button1.TabIndex = 260
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button2)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Pwd)
        Me.GroupBox1.Controls.Add(Me.User)
        Me.GroupBox1.Controls.Add(Me.Adresse)
        Me.GroupBox1.Location = New System.Drawing.Point(201, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(265, 185)
        Me.GroupBox1.TabIndex = 269
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Proxy pour la connexion internet (facultatif)"
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "DatabaseConnect"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(11, 140)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(250, 36)
        Me.Button2.TabIndex = 261
        Me.Button2.Text = "Tester la connexion internet"
        Me.Button2.Texte = Nothing
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(8, 99)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 14)
        Me.Label6.TabIndex = 14
        Me.Label6.Text = "Mot de passe"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 55)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 14)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Utilisateur"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(49, 14)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Adresse"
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
        Me.Adresse.Size = New System.Drawing.Size(252, 20)
        Me.Adresse.TabIndex = 7
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ApiCode)
        Me.GroupBox2.Controls.Add(Me.ZoomLevel)
        Me.GroupBox2.Controls.Add(Me.LabelCode)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.ApiKey)
        Me.GroupBox2.Controls.Add(Me.LabelKey)
        Me.GroupBox2.Controls.Add(Me.TileType)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Lat1)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Lon1)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(183, 194)
        Me.GroupBox2.TabIndex = 270
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Coordonnées et fonds"
        '
        'ApiCode
        '
        Me.ApiCode.Location = New System.Drawing.Point(54, 162)
        Me.ApiCode.Name = "ApiCode"
        Me.ApiCode.Size = New System.Drawing.Size(120, 20)
        Me.ApiCode.TabIndex = 18
        '
        'ZoomLevel
        '
        Me.ZoomLevel.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19"})
        Me.ZoomLevel.Location = New System.Drawing.Point(96, 56)
        Me.ZoomLevel.Name = "ZoomLevel"
        Me.ZoomLevel.Size = New System.Drawing.Size(44, 22)
        Me.ZoomLevel.TabIndex = 280
        Me.ZoomLevel.Text = "7"
        '
        'LabelCode
        '
        Me.LabelCode.Location = New System.Drawing.Point(10, 162)
        Me.LabelCode.Name = "LabelCode"
        Me.LabelCode.Size = New System.Drawing.Size(38, 16)
        Me.LabelCode.TabIndex = 17
        Me.LabelCode.Text = "Code"
        Me.LabelCode.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(6, 58)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(84, 20)
        Me.Label9.TabIndex = 279
        Me.Label9.Text = "Niveau de zoom"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ApiKey
        '
        Me.ApiKey.Location = New System.Drawing.Point(54, 136)
        Me.ApiKey.Name = "ApiKey"
        Me.ApiKey.Size = New System.Drawing.Size(120, 20)
        Me.ApiKey.TabIndex = 16
        '
        'LabelKey
        '
        Me.LabelKey.Location = New System.Drawing.Point(20, 136)
        Me.LabelKey.Name = "LabelKey"
        Me.LabelKey.Size = New System.Drawing.Size(28, 16)
        Me.LabelKey.TabIndex = 15
        Me.LabelKey.Text = "Clé"
        Me.LabelKey.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TileType
        '
        Me.TileType.Location = New System.Drawing.Point(6, 33)
        Me.TileType.Name = "TileType"
        Me.TileType.Size = New System.Drawing.Size(168, 22)
        Me.TileType.TabIndex = 278
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(6, 17)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(168, 16)
        Me.Label5.TabIndex = 277
        Me.Label5.Text = "Type de fond de carte"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Lat1
        '
        Me.Lat1.DecimalPlaces = 5
        Me.Lat1.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.Lat1.Location = New System.Drawing.Point(96, 110)
        Me.Lat1.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.Lat1.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.Lat1.Name = "Lat1"
        Me.Lat1.Size = New System.Drawing.Size(78, 20)
        Me.Lat1.TabIndex = 274
        Me.Lat1.Value = New Decimal(New Integer() {489, 0, 0, 65536})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(6, 109)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 20)
        Me.Label3.TabIndex = 273
        Me.Label3.Text = "Latitude"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Lon1
        '
        Me.Lon1.DecimalPlaces = 5
        Me.Lon1.Increment = New Decimal(New Integer() {5, 0, 0, 65536})
        Me.Lon1.Location = New System.Drawing.Point(96, 84)
        Me.Lon1.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.Lon1.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.Lon1.Name = "Lon1"
        Me.Lon1.Size = New System.Drawing.Size(78, 20)
        Me.Lon1.TabIndex = 270
        Me.Lon1.Value = New Decimal(New Integer() {23, 0, 0, 65536})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(6, 83)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 20)
        Me.Label1.TabIndex = 269
        Me.Label1.Text = "Longitude"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MyOpenStreetMapInit
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(477, 228)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "MyOpenStreetMapInit"
        Me.Text = "Open rasters"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.Lat1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Lon1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
