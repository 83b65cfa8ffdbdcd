Namespace Formes.Proprietes
Partial Class DessinTexteProprietes
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    'Supprime les ressources utilisées
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents MargeY As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MargeX As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TPos As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents TFormat As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents OffsetY As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents OffsetX As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents NomFic As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents SchCoul As SELRAZO.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Button5 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button1 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents LForme As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button7 As SELRAZO.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ArcHaut As System.Windows.Forms.CheckBox
    Friend WithEvents ArcTension As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents IsArc As System.Windows.Forms.CheckBox
    Friend WithEvents ArcEspace As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button8 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Angle As SELRAZO.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Alignement As System.Windows.Forms.ComboBox
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Libelle As SELRAZO.Windows.Forms.TextBox
    Friend WithEvents Button4 As SELRAZO.Windows.Forms.Button
    Friend WithEvents Button3 As SELRAZO.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Macros As System.Windows.Forms.ComboBox

    ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    ' Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinTexteProprietes))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.ArcHaut = New System.Windows.Forms.CheckBox
        Me.ArcTension = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label9 = New System.Windows.Forms.Label
        Me.IsArc = New System.Windows.Forms.CheckBox
        Me.ArcEspace = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label5 = New System.Windows.Forms.Label
        Me.Button8 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Angle = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Alignement = New System.Windows.Forms.ComboBox
        Me.P = New System.Windows.Forms.PictureBox
        Me.Button6 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Libelle = New SELRAZO.Windows.Forms.TextBox
        Me.Button4 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button3 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Label10 = New System.Windows.Forms.Label
        Me.Macros = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.MargeX = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label11 = New System.Windows.Forms.Label
        Me.MargeY = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.TPos = New System.Windows.Forms.ComboBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.OffsetY = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.Label14 = New System.Windows.Forms.Label
        Me.OffsetX = New SELRAZO.Windows.Forms.MyNumericUpDown
        Me.TFormat = New SELRAZO.Windows.Forms.TextBox
        Me.Label15 = New System.Windows.Forms.Label
        Me.NomFic = New SELRAZO.Windows.Forms.TextBox
        Me.Label16 = New System.Windows.Forms.Label
        Me.SchCoul = New SELRAZO.Windows.Forms.MyComboBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.Button5 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button1 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Label17 = New System.Windows.Forms.Label
        Me.LForme = New System.Windows.Forms.ComboBox
        Me.Button2 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.Button7 = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.ArcTension, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ArcEspace, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Angle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MargeY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Label17)
        Me.PanelControls.Controls.Add(Me.LForme)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.NomFic)
        Me.PanelControls.Controls.Add(Me.Label16)
        Me.PanelControls.Controls.Add(Me.SchCoul)
        Me.PanelControls.Controls.Add(Me.Label20)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Label15)
        Me.PanelControls.Controls.Add(Me.TFormat)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.OffsetY)
        Me.PanelControls.Controls.Add(Me.Label14)
        Me.PanelControls.Controls.Add(Me.OffsetX)
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.TPos)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.MargeY)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.MargeX)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Macros)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.Angle)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Alignement)
        Me.PanelControls.Controls.Add(Me.P)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.Libelle)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Size = New System.Drawing.Size(728, 335)
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.ArcHaut)
        Me.GroupBox2.Controls.Add(Me.ArcTension)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.IsArc)
        Me.GroupBox2.Controls.Add(Me.ArcEspace)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 269)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(176, 112)
        Me.GroupBox2.TabIndex = 278
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Courbure du texte"
        '
        'ArcHaut
        '
        Me.ArcHaut.Location = New System.Drawing.Point(16, 88)
        Me.ArcHaut.Name = "ArcHaut"
        Me.ArcHaut.Size = New System.Drawing.Size(152, 16)
        Me.ArcHaut.TabIndex = 72
        Me.ArcHaut.Text = "Courbe vers le haut"
        '
        'ArcTension
        '
        Me.ArcTension.Location = New System.Drawing.Point(16, 64)
        Me.ArcTension.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.ArcTension.Name = "ArcTension"
        Me.ArcTension.Size = New System.Drawing.Size(40, 20)
        Me.ArcTension.TabIndex = 71
        Me.ArcTension.Value = New Decimal(New Integer() {50, 0, 0, 0})
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(64, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 16)
        Me.Label9.TabIndex = 70
        Me.Label9.Text = "Tension (%)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IsArc
        '
        Me.IsArc.Location = New System.Drawing.Point(16, 16)
        Me.IsArc.Name = "IsArc"
        Me.IsArc.Size = New System.Drawing.Size(144, 24)
        Me.IsArc.TabIndex = 69
        Me.IsArc.Text = "Texte courbe"
        '
        'ArcEspace
        '
        Me.ArcEspace.Location = New System.Drawing.Point(16, 40)
        Me.ArcEspace.Maximum = New Decimal(New Integer() {50, 0, 0, 0})
        Me.ArcEspace.Name = "ArcEspace"
        Me.ArcEspace.Size = New System.Drawing.Size(40, 20)
        Me.ArcEspace.TabIndex = 68
        Me.ArcEspace.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(64, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(96, 24)
        Me.Label5.TabIndex = 67
        Me.Label5.Text = "Espace entre les caractères"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "Polygone"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(151, 143)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(190, 54)
        Me.Button8.TabIndex = 292
        Me.Button8.Text = "Bordure et arrière plan ..."
        Me.Button8.Texte = Nothing
        '
        'Angle
        '
        Me.Angle.Location = New System.Drawing.Point(12, 153)
        Me.Angle.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.Angle.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.Angle.Name = "Angle"
        Me.Angle.Size = New System.Drawing.Size(40, 20)
        Me.Angle.TabIndex = 291
        Me.Angle.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(57, 153)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 290
        Me.Label7.Text = "Angle"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(9, 112)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 16)
        Me.Label6.TabIndex = 287
        Me.Label6.Text = "Alignement"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Alignement
        '
        Me.Alignement.Location = New System.Drawing.Point(9, 131)
        Me.Alignement.Name = "Alignement"
        Me.Alignement.Size = New System.Drawing.Size(136, 22)
        Me.Alignement.TabIndex = 286
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(352, 117)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(368, 226)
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
        Me.Button6.Location = New System.Drawing.Point(151, 203)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(190, 51)
        Me.Button6.TabIndex = 282
        Me.Button6.Text = "Police ..."
        Me.Button6.Texte = Nothing
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(8, 7)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(712, 61)
        Me.Libelle.TabIndex = 281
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
        Me.Button4.Location = New System.Drawing.Point(624, 349)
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
        Me.Button3.Location = New System.Drawing.Point(512, 349)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(88, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(187, 293)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(159, 16)
        Me.Label10.TabIndex = 296
        Me.Label10.Text = "Macros-variables"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Macros
        '
        Me.Macros.Location = New System.Drawing.Point(190, 309)
        Me.Macros.Name = "Macros"
        Me.Macros.Size = New System.Drawing.Size(156, 22)
        Me.Macros.TabIndex = 295
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(57, 181)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 298
        Me.Label1.Text = "Marge X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeX
        '
        Me.MargeX.Location = New System.Drawing.Point(12, 181)
        Me.MargeX.Name = "MargeX"
        Me.MargeX.Size = New System.Drawing.Size(48, 20)
        Me.MargeX.TabIndex = 297
        Me.MargeX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(57, 200)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 300
        Me.Label11.Text = "Marge Y"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeY
        '
        Me.MargeY.Location = New System.Drawing.Point(12, 200)
        Me.MargeY.Name = "MargeY"
        Me.MargeY.Size = New System.Drawing.Size(48, 20)
        Me.MargeY.TabIndex = 299
        Me.MargeY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(9, 71)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(128, 16)
        Me.Label12.TabIndex = 302
        Me.Label12.Text = "Position du texte"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TPos
        '
        Me.TPos.Location = New System.Drawing.Point(9, 87)
        Me.TPos.Name = "TPos"
        Me.TPos.Size = New System.Drawing.Size(136, 22)
        Me.TPos.TabIndex = 301
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(57, 238)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 16)
        Me.Label13.TabIndex = 306
        Me.Label13.Text = "Offset Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OffsetY
        '
        Me.OffsetY.Location = New System.Drawing.Point(12, 238)
        Me.OffsetY.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.OffsetY.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.OffsetY.Name = "OffsetY"
        Me.OffsetY.Size = New System.Drawing.Size(48, 20)
        Me.OffsetY.TabIndex = 305
        Me.OffsetY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.Transparent
        Me.Label14.Location = New System.Drawing.Point(57, 219)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 16)
        Me.Label14.TabIndex = 304
        Me.Label14.Text = "Offset X"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OffsetX
        '
        Me.OffsetX.Location = New System.Drawing.Point(12, 219)
        Me.OffsetX.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.OffsetX.Minimum = New Decimal(New Integer() {1000, 0, 0, -2147483648})
        Me.OffsetX.Name = "OffsetX"
        Me.OffsetX.Size = New System.Drawing.Size(48, 20)
        Me.OffsetX.TabIndex = 303
        Me.OffsetX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'TFormat
        '
        Me.TFormat.BackColor = System.Drawing.Color.White
        Me.TFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TFormat.Lines = New String(-1) {}
        Me.TFormat.Location = New System.Drawing.Point(413, 349)
        Me.TFormat.Multiline = True
        Me.TFormat.Name = "TFormat"
        Me.TFormat.Size = New System.Drawing.Size(93, 20)
        Me.TFormat.TabIndex = 307
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(354, 349)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 20)
        Me.Label15.TabIndex = 308
        Me.Label15.Text = "Format"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'NomFic
        '
        Me.NomFic.BackColor = System.Drawing.Color.White
        Me.NomFic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomFic.Lines = New String(-1) {}
        Me.NomFic.Location = New System.Drawing.Point(518, 90)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(98, 24)
        Me.NomFic.TabIndex = 313
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(518, 71)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 312
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(352, 92)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(164, 22)
        Me.SchCoul.TabIndex = 311
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(349, 76)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(150, 16)
        Me.Label20.TabIndex = 310
        Me.Label20.Text = "Textes prédéfinis"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Add"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(622, 72)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(92, 24)
        Me.Button5.TabIndex = 309
        Me.Button5.Text = "Créer"
        Me.Button5.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Flux"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(190, 260)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(151, 35)
        Me.Button1.TabIndex = 314
        Me.Button1.Text = "Flèche ..."
        Me.Button1.Texte = Nothing
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(187, 333)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(143, 16)
        Me.Label17.TabIndex = 316
        Me.Label17.Text = "Forme"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LForme
        '
        Me.LForme.Location = New System.Drawing.Point(190, 349)
        Me.LForme.Name = "LForme"
        Me.LForme.Size = New System.Drawing.Size(159, 22)
        Me.LForme.TabIndex = 315
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = "Polygone"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(151, 71)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(190, 66)
        Me.Button2.TabIndex = 317
        Me.Button2.Text = "Couleur du texte ..."
        Me.Button2.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Supprimer"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(622, 92)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(92, 24)
        Me.Button7.TabIndex = 321
        Me.Button7.Text = "Supprimer"
        Me.Button7.Texte = Nothing
        '
        'DessinTexteProprietes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(728, 385)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinTexteProprietes"
        Me.Text = "Proprietes du texte"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.ArcTension, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ArcEspace, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Angle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MargeY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.OffsetX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
