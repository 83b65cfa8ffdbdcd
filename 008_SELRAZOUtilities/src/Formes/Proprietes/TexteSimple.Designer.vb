Namespace Formes.Proprietes
Partial Public Class TexteSimple
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "
    <DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TexteSimple))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ArcHaut = New System.Windows.Forms.CheckBox()
        Me.ArcTension = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.IsArc = New System.Windows.Forms.CheckBox()
        Me.ArcEspace = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Angle = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Alignement = New System.Windows.Forms.ComboBox()
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Libelle = New Selrazo.Windows.Forms.TextBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Macros = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MargeX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.MargeY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TPos = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.OffsetY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.OffsetX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.TFormat = New Selrazo.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.NomFic = New Selrazo.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label17 = New System.Windows.Forms.Label()
        Me.LForme = New System.Windows.Forms.ComboBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GRSaut = New System.Windows.Forms.GroupBox()
        Me.WrapCount = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.IsWrap = New System.Windows.Forms.CheckBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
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
        Me.GRSaut.SuspendLayout()
        CType(Me.WrapCount, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Controls.Add(Me.Panel2)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(691, 339)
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
        Me.GroupBox2.Location = New System.Drawing.Point(14, 222)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(291, 112)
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
        Me.Label5.Size = New System.Drawing.Size(155, 24)
        Me.Label5.TabIndex = 67
        Me.Label5.Text = "Espace entre les caractères"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.IconFile = "Smooth"
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = ""
        Me.Button8.IsBack = True
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(276, 138)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(94, 38)
        Me.Button8.TabIndex = 292
        Me.Button8.Text = "Fond ..."
        Me.Button8.Texte = Nothing
        '
        'Angle
        '
        Me.Angle.Location = New System.Drawing.Point(159, 9)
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
        Me.Label7.Location = New System.Drawing.Point(204, 9)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(64, 16)
        Me.Label7.TabIndex = 290
        Me.Label7.Text = "Angle"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(14, 50)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(128, 16)
        Me.Label6.TabIndex = 287
        Me.Label6.Text = "Alignement"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Alignement
        '
        Me.Alignement.Location = New System.Drawing.Point(14, 69)
        Me.Alignement.Name = "Alignement"
        Me.Alignement.Size = New System.Drawing.Size(136, 22)
        Me.Alignement.TabIndex = 286
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.P.Location = New System.Drawing.Point(5, 180)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(264, 155)
        Me.P.TabIndex = 285
        Me.P.TabStop = False
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.IconFile = "Text2"
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageString = ""
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(188, 138)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(82, 38)
        Me.Button6.TabIndex = 282
        Me.Button6.Text = "Police ..."
        Me.Button6.Texte = Nothing
        '
        'Libelle
        '
        Me.Libelle.BackColor = System.Drawing.Color.White
        Me.Libelle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Libelle.Lines = New String(-1) {}
        Me.Libelle.Location = New System.Drawing.Point(6, 71)
        Me.Libelle.Multiline = True
        Me.Libelle.Name = "Libelle"
        Me.Libelle.Size = New System.Drawing.Size(362, 61)
        Me.Libelle.TabIndex = 281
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
        Me.Button4.Location = New System.Drawing.Point(274, 302)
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
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(272, 263)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(98, 32)
        Me.Button3.TabIndex = 279
        Me.Button3.Text = "Appliquer"
        Me.Button3.Texte = Nothing
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(11, 103)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(139, 16)
        Me.Label10.TabIndex = 296
        Me.Label10.Text = "Macros-variables"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Macros
        '
        Me.Macros.Location = New System.Drawing.Point(14, 119)
        Me.Macros.Name = "Macros"
        Me.Macros.Size = New System.Drawing.Size(138, 22)
        Me.Macros.TabIndex = 295
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(204, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 16)
        Me.Label1.TabIndex = 298
        Me.Label1.Text = "Marge X"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeX
        '
        Me.MargeX.Location = New System.Drawing.Point(159, 37)
        Me.MargeX.Name = "MargeX"
        Me.MargeX.Size = New System.Drawing.Size(48, 20)
        Me.MargeX.TabIndex = 297
        Me.MargeX.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(204, 56)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 16)
        Me.Label11.TabIndex = 300
        Me.Label11.Text = "Marge Y"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MargeY
        '
        Me.MargeY.Location = New System.Drawing.Point(159, 56)
        Me.MargeY.Name = "MargeY"
        Me.MargeY.Size = New System.Drawing.Size(48, 20)
        Me.MargeY.TabIndex = 299
        Me.MargeY.Value = New Decimal(New Integer() {0, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(14, 9)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(128, 16)
        Me.Label12.TabIndex = 302
        Me.Label12.Text = "Position du texte"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TPos
        '
        Me.TPos.Location = New System.Drawing.Point(14, 25)
        Me.TPos.Name = "TPos"
        Me.TPos.Size = New System.Drawing.Size(136, 22)
        Me.TPos.TabIndex = 301
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(204, 94)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(76, 16)
        Me.Label13.TabIndex = 306
        Me.Label13.Text = "Offset Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OffsetY
        '
        Me.OffsetY.Location = New System.Drawing.Point(159, 94)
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
        Me.Label14.Location = New System.Drawing.Point(204, 75)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(76, 16)
        Me.Label14.TabIndex = 304
        Me.Label14.Text = "Offset X"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'OffsetX
        '
        Me.OffsetX.Location = New System.Drawing.Point(159, 75)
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
        Me.TFormat.Location = New System.Drawing.Point(14, 200)
        Me.TFormat.Multiline = True
        Me.TFormat.Name = "TFormat"
        Me.TFormat.Size = New System.Drawing.Size(93, 20)
        Me.TFormat.TabIndex = 307
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Location = New System.Drawing.Point(11, 180)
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
        Me.NomFic.Location = New System.Drawing.Point(172, 25)
        Me.NomFic.Name = "NomFic"
        Me.NomFic.Size = New System.Drawing.Size(98, 24)
        Me.NomFic.TabIndex = 313
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(172, 6)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(98, 16)
        Me.Label16.TabIndex = 312
        Me.Label16.Text = "Nom"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Images = CType(resources.GetObject("SchCoul.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchCoul.ItemHeight = 16
        Me.SchCoul.Location = New System.Drawing.Point(6, 27)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(164, 22)
        Me.SchCoul.TabIndex = 311
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Location = New System.Drawing.Point(3, 8)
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
        Me.Button5.IconFile = ""
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Add"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(276, 7)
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
        Me.Button1.IconFile = ""
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Flux"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(183, 199)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(122, 24)
        Me.Button1.TabIndex = 314
        Me.Button1.Text = "Flèche ..."
        Me.Button1.Texte = Nothing
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Location = New System.Drawing.Point(11, 143)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(143, 16)
        Me.Label17.TabIndex = 316
        Me.Label17.Text = "Forme"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LForme
        '
        Me.LForme.Location = New System.Drawing.Point(14, 159)
        Me.LForme.Name = "LForme"
        Me.LForme.Size = New System.Drawing.Size(138, 22)
        Me.LForme.TabIndex = 315
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Fill2"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = ""
        Me.Button2.IsBack = True
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(6, 138)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(85, 38)
        Me.Button2.TabIndex = 317
        Me.Button2.Text = "Couleur"
        Me.Button2.Texte = Nothing
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.IconFile = ""
        Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
        Me.Button7.ImageString = "Supprimer"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(276, 40)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(92, 24)
        Me.Button7.TabIndex = 321
        Me.Button7.Text = "Supprimer"
        Me.Button7.Texte = Nothing
        '
        'GRSaut
        '
        Me.GRSaut.Controls.Add(Me.WrapCount)
        Me.GRSaut.Controls.Add(Me.Label2)
        Me.GRSaut.Controls.Add(Me.IsWrap)
        Me.GRSaut.Location = New System.Drawing.Point(158, 120)
        Me.GRSaut.Name = "GRSaut"
        Me.GRSaut.Size = New System.Drawing.Size(147, 68)
        Me.GRSaut.TabIndex = 322
        Me.GRSaut.TabStop = False
        Me.GRSaut.Text = "Sauts de ligne"
        '
        'WrapCount
        '
        Me.WrapCount.Location = New System.Drawing.Point(6, 42)
        Me.WrapCount.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.WrapCount.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.WrapCount.Name = "WrapCount"
        Me.WrapCount.Size = New System.Drawing.Size(40, 20)
        Me.WrapCount.TabIndex = 293
        Me.WrapCount.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(51, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 16)
        Me.Label2.TabIndex = 292
        Me.Label2.Text = "Nb caractères"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'IsWrap
        '
        Me.IsWrap.Location = New System.Drawing.Point(6, 19)
        Me.IsWrap.Name = "IsWrap"
        Me.IsWrap.Size = New System.Drawing.Size(131, 24)
        Me.IsWrap.TabIndex = 70
        Me.IsWrap.Text = "Retour automatique"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.GRSaut)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.Label17)
        Me.Panel1.Controls.Add(Me.Alignement)
        Me.Panel1.Controls.Add(Me.LForme)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Angle)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.MargeX)
        Me.Panel1.Controls.Add(Me.TFormat)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.MargeY)
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.TPos)
        Me.Panel1.Controls.Add(Me.OffsetX)
        Me.Panel1.Controls.Add(Me.Label10)
        Me.Panel1.Controls.Add(Me.Label14)
        Me.Panel1.Controls.Add(Me.Macros)
        Me.Panel1.Controls.Add(Me.OffsetY)
        Me.Panel1.Controls.Add(Me.Label13)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(377, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(314, 339)
        Me.Panel1.TabIndex = 323
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Button10)
        Me.Panel2.Controls.Add(Me.Button9)
        Me.Panel2.Controls.Add(Me.Label4)
        Me.Panel2.Controls.Add(Me.Label3)
        Me.Panel2.Controls.Add(Me.Button4)
        Me.Panel2.Controls.Add(Me.Label20)
        Me.Panel2.Controls.Add(Me.Button3)
        Me.Panel2.Controls.Add(Me.Button2)
        Me.Panel2.Controls.Add(Me.P)
        Me.Panel2.Controls.Add(Me.Button8)
        Me.Panel2.Controls.Add(Me.Button6)
        Me.Panel2.Controls.Add(Me.Button5)
        Me.Panel2.Controls.Add(Me.Button7)
        Me.Panel2.Controls.Add(Me.SchCoul)
        Me.Panel2.Controls.Add(Me.Label16)
        Me.Panel2.Controls.Add(Me.NomFic)
        Me.Panel2.Controls.Add(Me.Libelle)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(377, 339)
        Me.Panel2.TabIndex = 324
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.IconFile = "Brush"
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageString = ""
        Me.Button10.IsBack = True
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(97, 138)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(85, 38)
        Me.Button10.TabIndex = 325
        Me.Button10.Text = "Relief"
        Me.Button10.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.IconFile = ""
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Add"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(274, 219)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(96, 38)
        Me.Button9.TabIndex = 324
        Me.Button9.Text = "Plus >>"
        Me.Button9.Texte = Nothing
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(276, 181)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(92, 16)
        Me.Label4.TabIndex = 323
        Me.Label4.Text = "Rendu"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(172, 52)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(97, 16)
        Me.Label3.TabIndex = 322
        Me.Label3.Text = "Libellé"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TexteSimple
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(691, 339)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = False
        Me.Name = "TexteSimple"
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
        Me.GRSaut.ResumeLayout(False)
        CType(Me.WrapCount, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region


    Friend WithEvents Label11 As Label
    Friend WithEvents MargeY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents MargeX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label12 As Label
    Friend WithEvents TPos As System.Windows.Forms.ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents TFormat As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents OffsetY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label14 As Label
    Friend WithEvents OffsetX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents NomFic As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label17 As Label
    Friend WithEvents LForme As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents GRSaut As GroupBox
    Private WithEvents WrapCount As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents IsWrap As System.Windows.Forms.CheckBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ArcHaut As System.Windows.Forms.CheckBox
    Friend WithEvents ArcTension As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label9 As Label
    Friend WithEvents IsArc As System.Windows.Forms.CheckBox
    Friend WithEvents ArcEspace As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As Label
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Angle As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Alignement As System.Windows.Forms.ComboBox
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Libelle As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As FontDialog
    Friend WithEvents Label10 As Label
    Friend WithEvents Macros As System.Windows.Forms.ComboBox
End Class
End Namespace
