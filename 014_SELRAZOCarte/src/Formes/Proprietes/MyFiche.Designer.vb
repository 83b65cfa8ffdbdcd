Namespace Formes.Proprietes
Partial Class MyFiche
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents MargeY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents MargeX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents HPhoto As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LPhoto As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Hauteur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Largeur As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ALink As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TLink As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TPhoto As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PApercu As System.Windows.Forms.PictureBox
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsActive As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Y As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents X As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Titre As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MyFiche))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Hauteur = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Largeur = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Y = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.X = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Titre = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.HPhoto = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LPhoto = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.MargeY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.MargeX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.TLink = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.ALink = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TPhoto = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.PApercu = New System.Windows.Forms.PictureBox()
        Me.NomFic = New Selrazo.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsActive = New System.Windows.Forms.CheckBox()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.HPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LPhoto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.IsActive)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.PApercu)
        Me.PanelControls.Controls.Add(Me.TPhoto)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.ALink)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.TLink)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Titre)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(625, 357)
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = ""
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Valider"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(515, 330)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(104, 24)
        Me.Button2.TabIndex = 56
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Hauteur)
        Me.GroupBox1.Controls.Add(Me.Largeur)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Y)
        Me.GroupBox1.Controls.Add(Me.X)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(104, 118)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Position"
        '
        'Hauteur
        '
        Me.Hauteur.Location = New System.Drawing.Point(40, 92)
        Me.Hauteur.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Hauteur.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Hauteur.Name = "Hauteur"
        Me.Hauteur.Size = New System.Drawing.Size(56, 20)
        Me.Hauteur.TabIndex = 68
        Me.Hauteur.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Largeur
        '
        Me.Largeur.Location = New System.Drawing.Point(40, 68)
        Me.Largeur.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Largeur.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Largeur.Name = "Largeur"
        Me.Largeur.Size = New System.Drawing.Size(56, 20)
        Me.Largeur.TabIndex = 67
        Me.Largeur.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 94)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(16, 16)
        Me.Label3.TabIndex = 66
        Me.Label3.Text = "H"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(8, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(16, 16)
        Me.Label6.TabIndex = 65
        Me.Label6.Text = "L"
        '
        'Y
        '
        Me.Y.Location = New System.Drawing.Point(40, 38)
        Me.Y.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Y.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.Y.Name = "Y"
        Me.Y.Size = New System.Drawing.Size(56, 20)
        Me.Y.TabIndex = 64
        Me.Y.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'X
        '
        Me.X.Location = New System.Drawing.Point(40, 14)
        Me.X.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.X.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.X.Name = "X"
        Me.X.Size = New System.Drawing.Size(56, 20)
        Me.X.TabIndex = 63
        Me.X.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(8, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(16, 16)
        Me.Label2.TabIndex = 62
        Me.Label2.Text = "Y"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(8, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 16)
        Me.Label1.TabIndex = 61
        Me.Label1.Text = "X"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(2, 192)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(152, 16)
        Me.Label5.TabIndex = 61
        Me.Label5.Text = "Titre de la fiche"
        '
        'Titre
        '
        Me.Titre.Location = New System.Drawing.Point(5, 208)
        Me.Titre.Multiline = True
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(116, 23)
        Me.Titre.TabIndex = 62
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.HPhoto)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.LPhoto)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.MargeY)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.MargeX)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(118, 28)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(128, 118)
        Me.GroupBox2.TabIndex = 70
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Photo"
        '
        'HPhoto
        '
        Me.HPhoto.Location = New System.Drawing.Point(65, 92)
        Me.HPhoto.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.HPhoto.Name = "HPhoto"
        Me.HPhoto.Size = New System.Drawing.Size(56, 20)
        Me.HPhoto.TabIndex = 79
        Me.HPhoto.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(9, 94)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 21)
        Me.Label8.TabIndex = 78
        Me.Label8.Text = "Hauteur"
        '
        'LPhoto
        '
        Me.LPhoto.Location = New System.Drawing.Point(65, 66)
        Me.LPhoto.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.LPhoto.Name = "LPhoto"
        Me.LPhoto.Size = New System.Drawing.Size(56, 20)
        Me.LPhoto.TabIndex = 77
        Me.LPhoto.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(9, 68)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 21)
        Me.Label9.TabIndex = 76
        Me.Label9.Text = "Largeur"
        '
        'MargeY
        '
        Me.MargeY.Location = New System.Drawing.Point(66, 40)
        Me.MargeY.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.MargeY.Name = "MargeY"
        Me.MargeY.Size = New System.Drawing.Size(56, 20)
        Me.MargeY.TabIndex = 75
        Me.MargeY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(10, 42)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 21)
        Me.Label7.TabIndex = 74
        Me.Label7.Text = "Marge Y"
        '
        'MargeX
        '
        Me.MargeX.Location = New System.Drawing.Point(66, 14)
        Me.MargeX.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.MargeX.Name = "MargeX"
        Me.MargeX.Size = New System.Drawing.Size(56, 20)
        Me.MargeX.TabIndex = 73
        Me.MargeX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(10, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 21)
        Me.Label4.TabIndex = 71
        Me.Label4.Text = "Marge X"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = "Fill2"
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "Polygone"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(5, 237)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(116, 32)
        Me.Button3.TabIndex = 74
        Me.Button3.Text = "Arrière plan"
        Me.Button3.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.IconFile = "Text2"
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Texte"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(127, 199)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(119, 32)
        Me.Button4.TabIndex = 75
        Me.Button4.Text = "Texte"
        Me.Button4.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "ValiderVert"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(405, 330)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(104, 24)
        Me.Button1.TabIndex = 76
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'TLink
        '
        Me.TLink.Location = New System.Drawing.Point(3, 288)
        Me.TLink.Multiline = True
        Me.TLink.Name = "TLink"
        Me.TLink.Size = New System.Drawing.Size(241, 23)
        Me.TLink.TabIndex = 78
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(0, 272)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(152, 16)
        Me.Label10.TabIndex = 77
        Me.Label10.Text = "Texte du lien"
        '
        'ALink
        '
        Me.ALink.Location = New System.Drawing.Point(3, 330)
        Me.ALink.Multiline = True
        Me.ALink.Name = "ALink"
        Me.ALink.Size = New System.Drawing.Size(241, 23)
        Me.ALink.TabIndex = 80
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(0, 314)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(152, 16)
        Me.Label11.TabIndex = 79
        Me.Label11.Text = "Adresse du lien"
        '
        'TPhoto
        '
        Me.TPhoto.Location = New System.Drawing.Point(5, 166)
        Me.TPhoto.Multiline = True
        Me.TPhoto.Name = "TPhoto"
        Me.TPhoto.Size = New System.Drawing.Size(241, 23)
        Me.TPhoto.TabIndex = 82
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(2, 150)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(152, 16)
        Me.Label12.TabIndex = 81
        Me.Label12.Text = "Adresse Photo"
        '
        'PApercu
        '
        Me.PApercu.BackColor = System.Drawing.Color.White
        Me.PApercu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PApercu.Location = New System.Drawing.Point(258, 52)
        Me.PApercu.Name = "PApercu"
        Me.PApercu.Size = New System.Drawing.Size(361, 272)
        Me.PApercu.TabIndex = 193
        Me.PApercu.TabStop = False
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(421, 22)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(131, 24)
        Me.NomFic.TabIndex = 318
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(421, 3)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 317
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = CType(resources.GetObject("SchCoul.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(255, 24)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(164, 22)
        Me.SchCoul.TabIndex = 316
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(252, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(150, 16)
        Me.Label20.TabIndex = 315
        Me.Label20.Text = "Fiches prédéfinies"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.IconFile = ""
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Creer"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(558, 22)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(61, 24)
        Me.Button5.TabIndex = 314
        Me.Button5.Text = "Créer"
        Me.Button5.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = ""
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = "Flux"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(125, 237)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(119, 32)
        Me.Button6.TabIndex = 319
        Me.Button6.Text = "Flèche"
        Me.Button6.Texte = Nothing
        '
        'IsActive
        '
        Me.IsActive.BackColor = System.Drawing.Color.Transparent
        Me.IsActive.Location = New System.Drawing.Point(5, 6)
        Me.IsActive.Name = "IsActive"
        Me.IsActive.Size = New System.Drawing.Size(168, 16)
        Me.IsActive.TabIndex = 320
        Me.IsActive.Text = "Activer les fiches au survol"
        Me.IsActive.UseVisualStyleBackColor = False
        '
        'MyFiche
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(625, 357)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "MyFiche"
        Me.Text = "Propriétés de la fiche"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Hauteur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Largeur, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Y, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.X, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.HPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LPhoto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PApercu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
