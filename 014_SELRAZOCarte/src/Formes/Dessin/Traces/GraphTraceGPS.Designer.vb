Imports Selrazo.Carte.Couches.Traces

Namespace Formes.Dessin.Traces
Partial Class GraphTraceGPS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BH As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BY As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents BW As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents BX As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents MaxY As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents MinY As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents MaxX As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents MinX As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PasX As Selrazo.Windows.Forms.TextBox
    Friend WithEvents LPasX As System.Windows.Forms.Label
    Friend WithEvents PasY As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents LPasY As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents BSpline As Selrazo.Windows.Forms.Button
    Friend WithEvents BAxe As Selrazo.Windows.Forms.Button
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents VLiss As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents TLiss As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents LVLiss As System.Windows.Forms.Label
    Friend WithEvents LTLiss As System.Windows.Forms.Label
    Friend WithEvents FX As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FY As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents IsAutoAxe As System.Windows.Forms.CheckBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents VInterTemps As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents VInterDistance As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents IsInter As System.Windows.Forms.CheckBox
    Friend WithEvents mVarX As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents mVarY As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsAffiche As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Ancrage As System.Windows.Forms.ComboBox
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents ALiss As Selrazo.Windows.Forms.TextBoxNumber
    Friend WithEvents Label11 As System.Windows.Forms.Label

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphTraceGPS))
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ALiss = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Ancrage = New System.Windows.Forms.ComboBox()
        Me.IsAffiche = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.mVarY = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.mVarX = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.VInterTemps = New Selrazo.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.VInterDistance = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.IsInter = New System.Windows.Forms.CheckBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New System.Windows.Forms.PictureBox()
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.BAxe = New Selrazo.Windows.Forms.Button(Me.components)
        Me.BSpline = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.BH = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BY = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BW = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.BX = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TLiss = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.LTLiss = New System.Windows.Forms.Label()
        Me.VLiss = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.LVLiss = New System.Windows.Forms.Label()
        Me.FX = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FY = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.IsAutoAxe = New System.Windows.Forms.CheckBox()
        Me.MaxY = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.MinY = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.MaxX = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.MinX = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PasX = New Selrazo.Windows.Forms.TextBox()
        Me.LPasX = New System.Windows.Forms.Label()
        Me.PasY = New Selrazo.Windows.Forms.TextBoxNumber()
        Me.LPasY = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Panel1)
        Me.PanelControls.Size = New System.Drawing.Size(764, 412)
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label11)
        Me.Panel1.Controls.Add(Me.ALiss)
        Me.Panel1.Controls.Add(Me.GroupBox5)
        Me.Panel1.Controls.Add(Me.IsAffiche)
        Me.Panel1.Controls.Add(Me.GroupBox3)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.P)
        Me.Panel1.Controls.Add(Me.Button2)
        Me.Panel1.Controls.Add(Me.Fermer)
        Me.Panel1.Controls.Add(Me.GroupBox4)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(764, 412)
        Me.Panel1.TabIndex = 243
        '
        'ALiss
        '
        Me.ALiss.BackColor = System.Drawing.Color.White
        Me.ALiss.Location = New System.Drawing.Point(492, 328)
        Me.ALiss.Name = "ALiss"
        Me.ALiss.Size = New System.Drawing.Size(71, 18)
        Me.ALiss.TabIndex = 295
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Button10)
        Me.GroupBox5.Controls.Add(Me.Button9)
        Me.GroupBox5.Controls.Add(Me.Ancrage)
        Me.GroupBox5.Location = New System.Drawing.Point(470, 351)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(288, 39)
        Me.GroupBox5.TabIndex = 284
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Ancrage"
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageString = "Grouper"
        Me.Button10.IsBack = False
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(212, 11)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(66, 21)
        Me.Button10.TabIndex = 314
        Me.Button10.Text = "Arrière plan"
        Me.Button10.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Grouper"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(133, 11)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(73, 21)
        Me.Button9.TabIndex = 313
        Me.Button9.Text = "Premier plan"
        Me.Button9.Texte = Nothing
        '
        'Ancrage
        '
        Me.Ancrage.FormattingEnabled = True
        Me.Ancrage.Location = New System.Drawing.Point(6, 11)
        Me.Ancrage.Name = "Ancrage"
        Me.Ancrage.Size = New System.Drawing.Size(121, 22)
        Me.Ancrage.TabIndex = 312
        '
        'IsAffiche
        '
        Me.IsAffiche.AutoSize = True
        Me.IsAffiche.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsAffiche.Location = New System.Drawing.Point(630, 394)
        Me.IsAffiche.Name = "IsAffiche"
        Me.IsAffiche.Size = New System.Drawing.Size(128, 18)
        Me.IsAffiche.TabIndex = 283
        Me.IsAffiche.Text = "Afficher le graphique"
        Me.IsAffiche.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button11)
        Me.GroupBox3.Controls.Add(Me.Button8)
        Me.GroupBox3.Controls.Add(Me.mVarY)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.mVarX)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.VInterTemps)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.VInterDistance)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.IsInter)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 357)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(461, 70)
        Me.GroupBox3.TabIndex = 282
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Attributs et Intervalles"
        '
        'Button11
        '
        Me.Button11.Back = Nothing
        Me.Button11.Bord = Nothing
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageString = "TableAttributs"
        Me.Button11.IsBack = False
        Me.Button11.IsBord = False
        Me.Button11.IsTexte = False
        Me.Button11.Location = New System.Drawing.Point(376, 38)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(79, 23)
        Me.Button11.TabIndex = 315
        Me.Button11.Text = "Voir les intervalles"
        Me.Button11.Texte = Nothing
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "DatabaseConnect"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(142, 15)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(90, 50)
        Me.Button8.TabIndex = 314
        Me.Button8.Text = "Voir les attributs de la trace"
        Me.Button8.Texte = Nothing
        '
        'mVarY
        '
        Me.mVarY.FormattingEnabled = True
        Me.mVarY.Location = New System.Drawing.Point(30, 41)
        Me.mVarY.Name = "mVarY"
        Me.mVarY.Size = New System.Drawing.Size(107, 22)
        Me.mVarY.TabIndex = 313
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(5, 41)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(26, 22)
        Me.Label10.TabIndex = 312
        Me.Label10.Text = "Y :"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'mVarX
        '
        Me.mVarX.FormattingEnabled = True
        Me.mVarX.Location = New System.Drawing.Point(30, 15)
        Me.mVarX.Name = "mVarX"
        Me.mVarX.Size = New System.Drawing.Size(106, 22)
        Me.mVarX.TabIndex = 311
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(9, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(22, 22)
        Me.Label9.TabIndex = 310
        Me.Label9.Text = "X :"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VInterTemps
        '
        Me.VInterTemps.BackColor = System.Drawing.Color.White
        Me.VInterTemps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VInterTemps.Lines = New String(-1) {}
        Me.VInterTemps.Location = New System.Drawing.Point(286, 38)
        Me.VInterTemps.Name = "VInterTemps"
        Me.VInterTemps.Size = New System.Drawing.Size(71, 18)
        Me.VInterTemps.TabIndex = 309
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(230, 15)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(54, 21)
        Me.Label7.TabIndex = 308
        Me.Label7.Text = "Distance"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'VInterDistance
        '
        Me.VInterDistance.BackColor = System.Drawing.Color.White
        Me.VInterDistance.Location = New System.Drawing.Point(286, 15)
        Me.VInterDistance.Name = "VInterDistance"
        Me.VInterDistance.Size = New System.Drawing.Size(71, 18)
        Me.VInterDistance.TabIndex = 307
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(238, 37)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(46, 21)
        Me.Label8.TabIndex = 306
        Me.Label8.Text = "Temps"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsInter
        '
        Me.IsInter.AutoSize = True
        Me.IsInter.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsInter.Location = New System.Drawing.Point(380, 14)
        Me.IsInter.Name = "IsInter"
        Me.IsInter.Size = New System.Drawing.Size(75, 18)
        Me.IsInter.TabIndex = 305
        Me.IsInter.Text = "Intervalles"
        Me.IsInter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsInter.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Barres3DRafraichir"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(470, 396)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(111, 31)
        Me.Button1.TabIndex = 281
        Me.Button1.Text = "Rafraichir"
        Me.Button1.Texte = Nothing
        '
        'P
        '
        Me.P.AllowDrop = True
        Me.P.Dock = System.Windows.Forms.DockStyle.Top
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(764, 229)
        Me.P.TabIndex = 280
        Me.P.TabStop = False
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
        Me.Button2.Location = New System.Drawing.Point(576, 432)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 24)
        Me.Button2.TabIndex = 279
        Me.Button2.Text = "Appliquer"
        Me.Button2.Texte = Nothing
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
        Me.Fermer.Location = New System.Drawing.Point(670, 432)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(88, 24)
        Me.Fermer.TabIndex = 278
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Button7)
        Me.GroupBox4.Controls.Add(Me.Button6)
        Me.GroupBox4.Controls.Add(Me.Button5)
        Me.GroupBox4.Controls.Add(Me.Button4)
        Me.GroupBox4.Controls.Add(Me.Button3)
        Me.GroupBox4.Controls.Add(Me.BAxe)
        Me.GroupBox4.Controls.Add(Me.BSpline)
        Me.GroupBox4.Location = New System.Drawing.Point(569, 232)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(189, 119)
        Me.GroupBox4.TabIndex = 277
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Couleurs"
        '
        'Button7
        '
        Me.Button7.Back = Nothing
        Me.Button7.Bord = Nothing
        Me.Button7.ImageString = "Texte"
        Me.Button7.IsBack = False
        Me.Button7.IsBord = False
        Me.Button7.IsTexte = False
        Me.Button7.Location = New System.Drawing.Point(82, 50)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(100, 30)
        Me.Button7.TabIndex = 286
        Me.Button7.Text = "Titre"
        Me.Button7.Texte = Nothing
        '
        'Button6
        '
        Me.Button6.Back = Nothing
        Me.Button6.Bord = Nothing
        Me.Button6.ImageString = "Barres3D"
        Me.Button6.IsBack = False
        Me.Button6.IsBord = False
        Me.Button6.IsTexte = False
        Me.Button6.Location = New System.Drawing.Point(6, 50)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(67, 30)
        Me.Button6.TabIndex = 285
        Me.Button6.Text = "Barres"
        Me.Button6.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.ImageString = "XY"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(136, 84)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(46, 30)
        Me.Button5.TabIndex = 284
        Me.Button5.Text = "Y"
        Me.Button5.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.ImageString = "XY"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(79, 84)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(51, 30)
        Me.Button4.TabIndex = 283
        Me.Button4.Text = "X"
        Me.Button4.Texte = Nothing
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "Rayon"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(79, 15)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(103, 30)
        Me.Button3.TabIndex = 282
        Me.Button3.Text = "Cadre"
        Me.Button3.Texte = Nothing
        '
        'BAxe
        '
        Me.BAxe.Back = Nothing
        Me.BAxe.Bord = Nothing
        Me.BAxe.ImageString = "Axe"
        Me.BAxe.IsBack = False
        Me.BAxe.IsBord = False
        Me.BAxe.IsTexte = False
        Me.BAxe.Location = New System.Drawing.Point(6, 84)
        Me.BAxe.Name = "BAxe"
        Me.BAxe.Size = New System.Drawing.Size(67, 30)
        Me.BAxe.TabIndex = 281
        Me.BAxe.Text = "Axes"
        Me.BAxe.Texte = Nothing
        '
        'BSpline
        '
        Me.BSpline.Back = Nothing
        Me.BSpline.Bord = Nothing
        Me.BSpline.ImageString = "DensiteAxe"
        Me.BSpline.IsBack = False
        Me.BSpline.IsBord = False
        Me.BSpline.IsTexte = False
        Me.BSpline.Location = New System.Drawing.Point(6, 15)
        Me.BSpline.Name = "BSpline"
        Me.BSpline.Size = New System.Drawing.Size(67, 30)
        Me.BSpline.TabIndex = 280
        Me.BSpline.Text = "Courbe"
        Me.BSpline.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.BH)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.BY)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.BW)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.BX)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(408, 232)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(157, 85)
        Me.GroupBox2.TabIndex = 276
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Dimensions écran"
        '
        'BH
        '
        Me.BH.BackColor = System.Drawing.Color.White
        Me.BH.Location = New System.Drawing.Point(88, 62)
        Me.BH.Name = "BH"
        Me.BH.Size = New System.Drawing.Size(61, 18)
        Me.BH.TabIndex = 286
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(85, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(52, 12)
        Me.Label1.TabIndex = 285
        Me.Label1.Text = "Hauteur"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BY
        '
        Me.BY.BackColor = System.Drawing.Color.White
        Me.BY.Location = New System.Drawing.Point(13, 62)
        Me.BY.Name = "BY"
        Me.BY.Size = New System.Drawing.Size(48, 18)
        Me.BY.TabIndex = 284
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 12)
        Me.Label2.TabIndex = 283
        Me.Label2.Text = "Y"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BW
        '
        Me.BW.BackColor = System.Drawing.Color.White
        Me.BW.Location = New System.Drawing.Point(90, 28)
        Me.BW.Name = "BW"
        Me.BW.Size = New System.Drawing.Size(61, 18)
        Me.BW.TabIndex = 282
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(84, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 18)
        Me.Label3.TabIndex = 281
        Me.Label3.Text = "Largeur"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BX
        '
        Me.BX.BackColor = System.Drawing.Color.White
        Me.BX.Location = New System.Drawing.Point(13, 28)
        Me.BX.Name = "BX"
        Me.BX.Size = New System.Drawing.Size(49, 18)
        Me.BX.TabIndex = 280
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(10, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 12)
        Me.Label4.TabIndex = 279
        Me.Label4.Text = "X"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TLiss)
        Me.GroupBox1.Controls.Add(Me.LTLiss)
        Me.GroupBox1.Controls.Add(Me.VLiss)
        Me.GroupBox1.Controls.Add(Me.LVLiss)
        Me.GroupBox1.Controls.Add(Me.FX)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.FY)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.IsAutoAxe)
        Me.GroupBox1.Controls.Add(Me.MaxY)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.MinY)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.MaxX)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.MinX)
        Me.GroupBox1.Controls.Add(Me.Label18)
        Me.GroupBox1.Controls.Add(Me.PasX)
        Me.GroupBox1.Controls.Add(Me.LPasX)
        Me.GroupBox1.Controls.Add(Me.PasY)
        Me.GroupBox1.Controls.Add(Me.LPasY)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 232)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(401, 119)
        Me.GroupBox1.TabIndex = 275
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Dimensions réelles"
        '
        'TLiss
        '
        Me.TLiss.BackColor = System.Drawing.Color.White
        Me.TLiss.Location = New System.Drawing.Point(286, 67)
        Me.TLiss.Name = "TLiss"
        Me.TLiss.Size = New System.Drawing.Size(71, 18)
        Me.TLiss.TabIndex = 294
        '
        'LTLiss
        '
        Me.LTLiss.Location = New System.Drawing.Point(283, 52)
        Me.LTLiss.Name = "LTLiss"
        Me.LTLiss.Size = New System.Drawing.Size(109, 12)
        Me.LTLiss.TabIndex = 295
        Me.LTLiss.Text = "lissage pente (en m)"
        Me.LTLiss.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'VLiss
        '
        Me.VLiss.BackColor = System.Drawing.Color.White
        Me.VLiss.Location = New System.Drawing.Point(286, 31)
        Me.VLiss.Name = "VLiss"
        Me.VLiss.Size = New System.Drawing.Size(71, 18)
        Me.VLiss.TabIndex = 293
        '
        'LVLiss
        '
        Me.LVLiss.Location = New System.Drawing.Point(283, 16)
        Me.LVLiss.Name = "LVLiss"
        Me.LVLiss.Size = New System.Drawing.Size(112, 12)
        Me.LVLiss.TabIndex = 292
        Me.LVLiss.Text = "lissage vitesse (en s)"
        Me.LVLiss.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FX
        '
        Me.FX.BackColor = System.Drawing.Color.White
        Me.FX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FX.Location = New System.Drawing.Point(65, 90)
        Me.FX.Name = "FX"
        Me.FX.Size = New System.Drawing.Size(71, 18)
        Me.FX.TabIndex = 291
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(5, 90)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(54, 12)
        Me.Label5.TabIndex = 290
        Me.Label5.Text = "Format"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FY
        '
        Me.FY.BackColor = System.Drawing.Color.White
        Me.FY.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FY.Location = New System.Drawing.Point(196, 90)
        Me.FY.Name = "FY"
        Me.FY.Size = New System.Drawing.Size(71, 18)
        Me.FY.TabIndex = 289
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(142, 90)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 12)
        Me.Label6.TabIndex = 288
        Me.Label6.Text = "Format"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'IsAutoAxe
        '
        Me.IsAutoAxe.AutoSize = True
        Me.IsAutoAxe.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsAutoAxe.Location = New System.Drawing.Point(273, 91)
        Me.IsAutoAxe.Name = "IsAutoAxe"
        Me.IsAutoAxe.Size = New System.Drawing.Size(119, 18)
        Me.IsAutoAxe.TabIndex = 287
        Me.IsAutoAxe.Text = "Axes automatiques"
        Me.IsAutoAxe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsAutoAxe.UseVisualStyleBackColor = True
        '
        'MaxY
        '
        Me.MaxY.BackColor = System.Drawing.Color.White
        Me.MaxY.Location = New System.Drawing.Point(196, 42)
        Me.MaxY.Name = "MaxY"
        Me.MaxY.Size = New System.Drawing.Size(71, 18)
        Me.MaxY.TabIndex = 286
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(147, 43)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(43, 12)
        Me.Label20.TabIndex = 285
        Me.Label20.Text = "Y max"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MinY
        '
        Me.MinY.BackColor = System.Drawing.Color.White
        Me.MinY.Location = New System.Drawing.Point(196, 19)
        Me.MinY.Name = "MinY"
        Me.MinY.Size = New System.Drawing.Size(71, 18)
        Me.MinY.TabIndex = 284
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(145, 19)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(45, 12)
        Me.Label21.TabIndex = 283
        Me.Label21.Text = "Y min"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MaxX
        '
        Me.MaxX.BackColor = System.Drawing.Color.White
        Me.MaxX.Location = New System.Drawing.Point(65, 42)
        Me.MaxX.Name = "MaxX"
        Me.MaxX.Size = New System.Drawing.Size(71, 18)
        Me.MaxX.TabIndex = 282
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(7, 43)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(52, 12)
        Me.Label15.TabIndex = 281
        Me.Label15.Text = "X max"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MinX
        '
        Me.MinX.BackColor = System.Drawing.Color.White
        Me.MinX.Location = New System.Drawing.Point(65, 19)
        Me.MinX.Name = "MinX"
        Me.MinX.Size = New System.Drawing.Size(71, 18)
        Me.MinX.TabIndex = 280
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(5, 19)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(54, 12)
        Me.Label18.TabIndex = 279
        Me.Label18.Text = "X min"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PasX
        '
        Me.PasX.BackColor = System.Drawing.Color.White
        Me.PasX.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PasX.Lines = New String(-1) {}
        Me.PasX.Location = New System.Drawing.Point(65, 66)
        Me.PasX.Name = "PasX"
        Me.PasX.Size = New System.Drawing.Size(71, 18)
        Me.PasX.TabIndex = 278
        '
        'LPasX
        '
        Me.LPasX.Location = New System.Drawing.Point(5, 66)
        Me.LPasX.Name = "LPasX"
        Me.LPasX.Size = New System.Drawing.Size(54, 12)
        Me.LPasX.TabIndex = 277
        Me.LPasX.Text = "N inter."
        Me.LPasX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PasY
        '
        Me.PasY.BackColor = System.Drawing.Color.White
        Me.PasY.Location = New System.Drawing.Point(196, 66)
        Me.PasY.Name = "PasY"
        Me.PasY.Size = New System.Drawing.Size(71, 18)
        Me.PasY.TabIndex = 276
        '
        'LPasY
        '
        Me.LPasY.Location = New System.Drawing.Point(136, 66)
        Me.LPasY.Name = "LPasY"
        Me.LPasY.Size = New System.Drawing.Size(61, 12)
        Me.LPasY.TabIndex = 275
        Me.LPasY.Text = "N inter."
        Me.LPasY.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(410, 320)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(76, 31)
        Me.Label11.TabIndex = 296
        Me.Label11.Text = "lissage altitude (en m)"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GraphTraceGPS
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(764, 462)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "GraphTraceGPS"
        Me.Text = "Propiétés du graphique"
        Me.PanelControls.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
