Namespace Formes.Proprietes
Partial Class DessinLegendeProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MargeDroite As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MargeGauche As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents PosY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents PosX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HPuce As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LPuce As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MargeBas As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MargeHaut As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents IsLegende As System.Windows.Forms.CheckBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Puce As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents SchText As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents SchBack As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinLegendeProprietes))
        Me.Espace = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MargeGauche = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.MargeDroite = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PosY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.PosX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.NomFic = New Selrazo.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MargeBas = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MargeHaut = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.HPuce = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.LPuce = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.IsLegende = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Puce = New System.Windows.Forms.ComboBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SchText = New Selrazo.Windows.Forms.MyComboBox()
        Me.SchBack = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        CType(Me.Espace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeGauche, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeDroite, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PosY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PosX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeBas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeHaut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.HPuce, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LPuce, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.SchText)
        Me.PanelControls.Controls.Add(Me.SchBack)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Puce)
        Me.PanelControls.Controls.Add(Me.IsLegende)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.HPuce)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.LPuce)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.MargeBas)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.MargeHaut)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.PosY)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.PosX)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.MargeDroite)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.MargeGauche)
        Me.PanelControls.Controls.Add(Me.Espace)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Size = New System.Drawing.Size(543, 343)
        '
        'Espace
        '
        Me.Espace.Location = New System.Drawing.Point(5, 23)
        Me.Espace.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.Espace.Name = "Espace"
        Me.Espace.Size = New System.Drawing.Size(48, 20)
        Me.Espace.TabIndex = 291
        Me.Espace.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(59, 23)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 16)
        Me.Label7.TabIndex = 290
        Me.Label7.Text = "Espace puces"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(172, 48)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(366, 301)
        Me.P.TabIndex = 285
        Me.P.TabStop = False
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
        Me.Button6.Location = New System.Drawing.Point(76, 335)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(89, 19)
        Me.Button6.TabIndex = 282
        Me.Button6.Text = "Police"
        Me.Button6.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Valider"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(442, 355)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(96, 32)
        Me.Button4.TabIndex = 280
        Me.Button4.Text = "Fermer"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(343, 355)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(59, 183)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 16)
        Me.Label1.TabIndex = 298
        Me.Label1.Text = "Marge gauche"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeGauche
        '
        Me.MargeGauche.Location = New System.Drawing.Point(5, 183)
        Me.MargeGauche.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MargeGauche.Name = "MargeGauche"
        Me.MargeGauche.Size = New System.Drawing.Size(48, 20)
        Me.MargeGauche.TabIndex = 297
        Me.MargeGauche.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(59, 202)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 16)
        Me.Label11.TabIndex = 300
        Me.Label11.Text = "Marge droite"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeDroite
        '
        Me.MargeDroite.Location = New System.Drawing.Point(5, 202)
        Me.MargeDroite.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MargeDroite.Name = "MargeDroite"
        Me.MargeDroite.Size = New System.Drawing.Size(48, 20)
        Me.MargeDroite.TabIndex = 299
        Me.MargeDroite.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(59, 156)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 16)
        Me.Label13.TabIndex = 306
        Me.Label13.Text = "Position Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PosY
        '
        Me.PosY.Location = New System.Drawing.Point(5, 156)
        Me.PosY.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.PosY.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.PosY.Name = "PosY"
        Me.PosY.Size = New System.Drawing.Size(48, 20)
        Me.PosY.TabIndex = 305
        Me.PosY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(59, 137)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 16)
        Me.Label14.TabIndex = 304
        Me.Label14.Text = "Position X"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PosX
        '
        Me.PosX.Location = New System.Drawing.Point(5, 137)
        Me.PosX.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.PosX.Minimum = New Decimal(New Integer() {10000, 0, 0, -2147483648})
        Me.PosX.Name = "PosX"
        Me.PosX.Size = New System.Drawing.Size(48, 20)
        Me.PosX.TabIndex = 303
        Me.PosX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(343, 19)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(131, 24)
        Me.NomFic.TabIndex = 313
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(340, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 312
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = Nothing
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(170, 20)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(168, 22)
        Me.SchCoul.Sorted = True
        Me.SchCoul.TabIndex = 311
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(167, 3)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(150, 16)
        Me.Label20.TabIndex = 310
        Me.Label20.Text = "Légendes prédéfinies"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Creer"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(477, 19)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(61, 25)
        Me.Button5.TabIndex = 309
        Me.Button5.Text = "Créer"
        Me.Button5.Texte = Nothing
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(59, 247)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.TabIndex = 317
        Me.Label2.Text = "Marge bas"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeBas
        '
        Me.MargeBas.Location = New System.Drawing.Point(5, 247)
        Me.MargeBas.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MargeBas.Name = "MargeBas"
        Me.MargeBas.Size = New System.Drawing.Size(48, 20)
        Me.MargeBas.TabIndex = 316
        Me.MargeBas.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(59, 228)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 16)
        Me.Label3.TabIndex = 315
        Me.Label3.Text = "Marge haut"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeHaut
        '
        Me.MargeHaut.Location = New System.Drawing.Point(5, 228)
        Me.MargeHaut.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.MargeHaut.Name = "MargeHaut"
        Me.MargeHaut.Size = New System.Drawing.Size(48, 20)
        Me.MargeHaut.TabIndex = 314
        Me.MargeHaut.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(59, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 16)
        Me.Label4.TabIndex = 321
        Me.Label4.Text = "Hauteur des puces"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HPuce
        '
        Me.HPuce.Location = New System.Drawing.Point(5, 68)
        Me.HPuce.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.HPuce.Name = "HPuce"
        Me.HPuce.Size = New System.Drawing.Size(48, 20)
        Me.HPuce.TabIndex = 320
        Me.HPuce.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(59, 49)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(106, 16)
        Me.Label5.TabIndex = 319
        Me.Label5.Text = "Largeur des puces"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LPuce
        '
        Me.LPuce.Location = New System.Drawing.Point(5, 49)
        Me.LPuce.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.LPuce.Name = "LPuce"
        Me.LPuce.Size = New System.Drawing.Size(48, 20)
        Me.LPuce.TabIndex = 318
        Me.LPuce.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'IsLegende
        '
        Me.IsLegende.AutoSize = True
        Me.IsLegende.Location = New System.Drawing.Point(5, 2)
        Me.IsLegende.Name = "IsLegende"
        Me.IsLegende.Size = New System.Drawing.Size(118, 18)
        Me.IsLegende.TabIndex = 322
        Me.IsLegende.Text = "Afficher la légende"
        Me.IsLegende.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(3, 91)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(120, 16)
        Me.Label10.TabIndex = 324
        Me.Label10.Text = "Type de puce"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Puce
        '
        Me.Puce.Location = New System.Drawing.Point(3, 107)
        Me.Puce.Name = "Puce"
        Me.Puce.Size = New System.Drawing.Size(160, 22)
        Me.Puce.TabIndex = 323
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Polygone"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(77, 270)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(89, 22)
        Me.Button1.TabIndex = 325
        Me.Button1.Text = "Arrière plan"
        Me.Button1.Texte = Nothing
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(3, 335)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 18)
        Me.Label6.TabIndex = 330
        Me.Label6.Text = "Texte"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchText
        '
        Me.SchText.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchText.Images = Nothing
        Me.SchText.ItemHeight = 16
        Me.SchText.Location = New System.Drawing.Point(5, 356)
        Me.SchText.Name = "SchText"
        Me.SchText.ShowText = True
        Me.SchText.Size = New System.Drawing.Size(161, 22)
        Me.SchText.TabIndex = 329
        '
        'SchBack
        '
        Me.SchBack.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchBack.Images = Nothing
        Me.SchBack.ItemHeight = 16
        Me.SchBack.Location = New System.Drawing.Point(5, 294)
        Me.SchBack.Name = "SchBack"
        Me.SchBack.ShowText = True
        Me.SchBack.Size = New System.Drawing.Size(161, 22)
        Me.SchBack.TabIndex = 328
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(3, 270)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(68, 18)
        Me.Label8.TabIndex = 327
        Me.Label8.Text = "Arrière plan"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'DessinLegendeProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(543, 393)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinLegendeProprietes"
        Me.Text = "Proprietes des légendes"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.Espace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeGauche, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeDroite, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PosY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PosX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeBas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeHaut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.HPuce, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LPuce, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Espace As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
End Class
End Namespace
