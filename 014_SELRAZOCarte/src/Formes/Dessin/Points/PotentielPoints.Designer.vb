Namespace Formes.Dessin.Points
Partial Class PotentielPoints
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows Form Designer generated code
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PotentielPoints))
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Appliquer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Unite = New System.Windows.Forms.ComboBox()
        Me.GRPonderation = New System.Windows.Forms.GroupBox()
        Me.Moyenne = New System.Windows.Forms.RadioButton()
        Me.Somme = New System.Windows.Forms.RadioButton()
        Me.GrNumerateur = New System.Windows.Forms.GroupBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Synt = New Selrazo.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LVPoids = New System.Windows.Forms.Label()
        Me.VPoids = New Selrazo.Utilities.MyDropDownVariables()
        Me.GRSyntPonderation = New System.Windows.Forms.GroupBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LPonderation = New System.Windows.Forms.Label()
        Me.SyntButton1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.SyntPoids = New Selrazo.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.NomVar = New Selrazo.Windows.Forms.TextBox()
        Me.IsRayon = New System.Windows.Forms.CheckBox()
        Me.Rayon = New System.Windows.Forms.NumericUpDown()
        Me.BY_Var = New System.Windows.Forms.RadioButton()
        Me.BY_N = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.LORI = New System.Windows.Forms.Label()
        Me.GRORI = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.ParentORI = New System.Windows.Forms.ComboBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TInter = New System.Windows.Forms.ComboBox()
        Me.LSource = New System.Windows.Forms.Label()
        Me.GRSource = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.ParentSource = New System.Windows.Forms.ComboBox()
        Me.Numerateur = New System.Windows.Forms.Label()
        Me.Denominateur = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GRPonderation.SuspendLayout()
        Me.GrNumerateur.SuspendLayout()
        Me.GRSyntPonderation.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.Rayon, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Appliquer)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Size = New System.Drawing.Size(687, 378)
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
        Me.Button2.Location = New System.Drawing.Point(601, 351)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(80, 27)
        Me.Button2.TabIndex = 180
        Me.Button2.Text = "Fermer"
        Me.Button2.Texte = Nothing
        '
        'Appliquer
        '
        Me.Appliquer.Back = Nothing
        Me.Appliquer.Bord = Nothing
        Me.Appliquer.Image = CType(resources.GetObject("Appliquer.Image"), System.Drawing.Image)
        Me.Appliquer.ImageString = "ValiderVert"
        Me.Appliquer.IsBack = False
        Me.Appliquer.IsBord = False
        Me.Appliquer.IsTexte = False
        Me.Appliquer.Location = New System.Drawing.Point(505, 351)
        Me.Appliquer.Name = "Appliquer"
        Me.Appliquer.Size = New System.Drawing.Size(88, 27)
        Me.Appliquer.TabIndex = 183
        Me.Appliquer.Text = "Appliquer"
        Me.Appliquer.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Denominateur)
        Me.GroupBox1.Controls.Add(Me.Numerateur)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Unite)
        Me.GroupBox1.Controls.Add(Me.GRPonderation)
        Me.GroupBox1.Controls.Add(Me.GrNumerateur)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.LVPoids)
        Me.GroupBox1.Controls.Add(Me.VPoids)
        Me.GroupBox1.Controls.Add(Me.GRSyntPonderation)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.IsRayon)
        Me.GroupBox1.Controls.Add(Me.Rayon)
        Me.GroupBox1.Controls.Add(Me.BY_Var)
        Me.GroupBox1.Controls.Add(Me.BY_N)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 75)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(672, 270)
        Me.GroupBox1.TabIndex = 186
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calcul de la variable potentiel de la couche source"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(237, 24)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(136, 16)
        Me.Label2.TabIndex = 276
        Me.Label2.Text = "Unité de longueur"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Unite
        '
        Me.Unite.Location = New System.Drawing.Point(237, 40)
        Me.Unite.Name = "Unite"
        Me.Unite.Size = New System.Drawing.Size(116, 22)
        Me.Unite.TabIndex = 275
        '
        'GRPonderation
        '
        Me.GRPonderation.BackColor = System.Drawing.Color.Transparent
        Me.GRPonderation.Controls.Add(Me.Moyenne)
        Me.GRPonderation.Controls.Add(Me.Somme)
        Me.GRPonderation.Location = New System.Drawing.Point(496, 127)
        Me.GRPonderation.Name = "GRPonderation"
        Me.GRPonderation.Size = New System.Drawing.Size(169, 45)
        Me.GRPonderation.TabIndex = 274
        Me.GRPonderation.TabStop = False
        Me.GRPonderation.Text = "Pondération"
        '
        'Moyenne
        '
        Me.Moyenne.Location = New System.Drawing.Point(94, 24)
        Me.Moyenne.Name = "Moyenne"
        Me.Moyenne.Size = New System.Drawing.Size(72, 16)
        Me.Moyenne.TabIndex = 1
        Me.Moyenne.Text = "Moyenne"
        '
        'Somme
        '
        Me.Somme.Checked = True
        Me.Somme.Location = New System.Drawing.Point(16, 24)
        Me.Somme.Name = "Somme"
        Me.Somme.Size = New System.Drawing.Size(72, 16)
        Me.Somme.TabIndex = 0
        Me.Somme.TabStop = True
        Me.Somme.Text = "Somme"
        '
        'GrNumerateur
        '
        Me.GrNumerateur.BackColor = System.Drawing.Color.Transparent
        Me.GrNumerateur.Controls.Add(Me.Button3)
        Me.GrNumerateur.Controls.Add(Me.Button5)
        Me.GrNumerateur.Controls.Add(Me.Synt)
        Me.GrNumerateur.Location = New System.Drawing.Point(3, 178)
        Me.GrNumerateur.Name = "GrNumerateur"
        Me.GrNumerateur.Size = New System.Drawing.Size(271, 63)
        Me.GrNumerateur.TabIndex = 273
        Me.GrNumerateur.TabStop = False
        Me.GrNumerateur.Text = "Syntaxe du numérateur"
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "ValiderVert"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(126, 38)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(135, 22)
        Me.Button3.TabIndex = 265
        Me.Button3.Text = "Valider la syntaxe"
        Me.Button3.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "Mat"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(6, 39)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(66, 21)
        Me.Button5.TabIndex = 75
        Me.Button5.Text = "..."
        Me.Button5.Texte = Nothing
        '
        'Synt
        '
        Me.Synt.BackColor = System.Drawing.Color.White
        Me.Synt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Synt.Lines = New String(-1) {}
        Me.Synt.Location = New System.Drawing.Point(4, 14)
        Me.Synt.Multiline = True
        Me.Synt.Name = "Synt"
        Me.Synt.Size = New System.Drawing.Size(257, 24)
        Me.Synt.TabIndex = 74
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(5, 63)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(486, 89)
        Me.Label1.TabIndex = 272
        Me.Label1.Text = resources.GetString("Label1.Text")
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'LVPoids
        '
        Me.LVPoids.BackColor = System.Drawing.Color.Transparent
        Me.LVPoids.Location = New System.Drawing.Point(496, 63)
        Me.LVPoids.Name = "LVPoids"
        Me.LVPoids.Size = New System.Drawing.Size(170, 33)
        Me.LVPoids.TabIndex = 271
        Me.LVPoids.Text = "Liste des variables de la couche d'interaction"
        Me.LVPoids.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'VPoids
        '
        Me.VPoids.Location = New System.Drawing.Point(497, 99)
        Me.VPoids.Name = "VPoids"
        Me.VPoids.Size = New System.Drawing.Size(169, 22)
        Me.VPoids.TabIndex = 270
        Me.VPoids.Variables = Nothing
        '
        'GRSyntPonderation
        '
        Me.GRSyntPonderation.BackColor = System.Drawing.Color.Transparent
        Me.GRSyntPonderation.Controls.Add(Me.Button4)
        Me.GRSyntPonderation.Controls.Add(Me.LPonderation)
        Me.GRSyntPonderation.Controls.Add(Me.SyntButton1)
        Me.GRSyntPonderation.Controls.Add(Me.SyntPoids)
        Me.GRSyntPonderation.Location = New System.Drawing.Point(280, 178)
        Me.GRSyntPonderation.Name = "GRSyntPonderation"
        Me.GRSyntPonderation.Size = New System.Drawing.Size(387, 69)
        Me.GRSyntPonderation.TabIndex = 265
        Me.GRSyntPonderation.TabStop = False
        Me.GRSyntPonderation.Text = "Syntaxe de la pondération"
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "ValiderVert"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(312, 19)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 44)
        Me.Button4.TabIndex = 272
        Me.Button4.Text = "Valider la syntaxe"
        Me.Button4.Texte = Nothing
        '
        'LPonderation
        '
        Me.LPonderation.BackColor = System.Drawing.Color.Transparent
        Me.LPonderation.Location = New System.Drawing.Point(6, 17)
        Me.LPonderation.Name = "LPonderation"
        Me.LPonderation.Size = New System.Drawing.Size(301, 19)
        Me.LPonderation.TabIndex = 271
        Me.LPonderation.Text = "si la cellule est laissée vide, la valeur 1 est utilisée par défaut"
        Me.LPonderation.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SyntButton1
        '
        Me.SyntButton1.Back = Nothing
        Me.SyntButton1.Bord = Nothing
        Me.SyntButton1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SyntButton1.Image = CType(resources.GetObject("SyntButton1.Image"), System.Drawing.Image)
        Me.SyntButton1.ImageString = "Mat"
        Me.SyntButton1.IsBack = False
        Me.SyntButton1.IsBord = False
        Me.SyntButton1.IsTexte = False
        Me.SyntButton1.Location = New System.Drawing.Point(245, 35)
        Me.SyntButton1.Name = "SyntButton1"
        Me.SyntButton1.Size = New System.Drawing.Size(66, 28)
        Me.SyntButton1.TabIndex = 270
        Me.SyntButton1.Text = "..."
        Me.SyntButton1.Texte = Nothing
        '
        'SyntPoids
        '
        Me.SyntPoids.BackColor = System.Drawing.Color.White
        Me.SyntPoids.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SyntPoids.Lines = New String(-1) {}
        Me.SyntPoids.Location = New System.Drawing.Point(3, 39)
        Me.SyntPoids.Multiline = True
        Me.SyntPoids.Name = "SyntPoids"
        Me.SyntPoids.Size = New System.Drawing.Size(238, 24)
        Me.SyntPoids.TabIndex = 269
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.NomVar)
        Me.GroupBox3.Location = New System.Drawing.Point(383, 9)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(283, 51)
        Me.GroupBox3.TabIndex = 270
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Nom de la variable à créer dans la table"
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "TableAttributsColonne"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(155, 13)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(117, 32)
        Me.Button1.TabIndex = 182
        Me.Button1.Text = "Propriétés de la variable"
        Me.Button1.Texte = Nothing
        '
        'NomVar
        '
        Me.NomVar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.NomVar.Enabled = False
        Me.NomVar.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomVar.Lines = New String(-1) {}
        Me.NomVar.Location = New System.Drawing.Point(4, 13)
        Me.NomVar.Multiline = True
        Me.NomVar.Name = "NomVar"
        Me.NomVar.Size = New System.Drawing.Size(145, 32)
        Me.NomVar.TabIndex = 181
        '
        'IsRayon
        '
        Me.IsRayon.BackColor = System.Drawing.Color.Transparent
        Me.IsRayon.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.IsRayon.Location = New System.Drawing.Point(8, 40)
        Me.IsRayon.Name = "IsRayon"
        Me.IsRayon.Size = New System.Drawing.Size(129, 24)
        Me.IsRayon.TabIndex = 263
        Me.IsRayon.Text = "Rayon d'action (km)"
        Me.IsRayon.UseVisualStyleBackColor = False
        '
        'Rayon
        '
        Me.Rayon.Location = New System.Drawing.Point(143, 40)
        Me.Rayon.Maximum = New Decimal(New Integer() {10000, 0, 0, 0})
        Me.Rayon.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Rayon.Name = "Rayon"
        Me.Rayon.Size = New System.Drawing.Size(84, 20)
        Me.Rayon.TabIndex = 259
        Me.Rayon.Value = New Decimal(New Integer() {50, 0, 0, 0})
        Me.Rayon.Visible = False
        '
        'BY_Var
        '
        Me.BY_Var.BackColor = System.Drawing.Color.Transparent
        Me.BY_Var.Location = New System.Drawing.Point(130, 16)
        Me.BY_Var.Name = "BY_Var"
        Me.BY_Var.Size = New System.Drawing.Size(144, 24)
        Me.BY_Var.TabIndex = 187
        Me.BY_Var.Text = "Pondération"
        Me.BY_Var.UseVisualStyleBackColor = False
        '
        'BY_N
        '
        Me.BY_N.BackColor = System.Drawing.Color.Transparent
        Me.BY_N.Checked = True
        Me.BY_N.Location = New System.Drawing.Point(8, 16)
        Me.BY_N.Name = "BY_N"
        Me.BY_N.Size = New System.Drawing.Size(144, 24)
        Me.BY_N.TabIndex = 186
        Me.BY_N.TabStop = True
        Me.BY_N.Text = "Nombre d'éléments"
        Me.BY_N.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.LORI)
        Me.GroupBox4.Controls.Add(Me.GRORI)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.ParentORI)
        Me.GroupBox4.Location = New System.Drawing.Point(423, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(258, 66)
        Me.GroupBox4.TabIndex = 262
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Couche d'interaction"
        '
        'LORI
        '
        Me.LORI.BackColor = System.Drawing.Color.Transparent
        Me.LORI.Location = New System.Drawing.Point(130, 16)
        Me.LORI.Name = "LORI"
        Me.LORI.Size = New System.Drawing.Size(112, 16)
        Me.LORI.TabIndex = 194
        Me.LORI.Text = "Nom du groupe"
        Me.LORI.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRORI
        '
        Me.GRORI.Location = New System.Drawing.Point(130, 32)
        Me.GRORI.Name = "GRORI"
        Me.GRORI.Size = New System.Drawing.Size(122, 22)
        Me.GRORI.TabIndex = 193
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.Color.Transparent
        Me.Label16.Location = New System.Drawing.Point(8, 16)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(136, 16)
        Me.Label16.TabIndex = 192
        Me.Label16.Text = "Type de couche"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentORI
        '
        Me.ParentORI.Location = New System.Drawing.Point(8, 32)
        Me.ParentORI.Name = "ParentORI"
        Me.ParentORI.Size = New System.Drawing.Size(116, 22)
        Me.ParentORI.TabIndex = 191
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.TInter)
        Me.GroupBox2.Controls.Add(Me.LSource)
        Me.GroupBox2.Controls.Add(Me.GRSource)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.ParentSource)
        Me.GroupBox2.Location = New System.Drawing.Point(9, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(408, 66)
        Me.GroupBox2.TabIndex = 263
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Couche source"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(258, 16)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(135, 16)
        Me.Label3.TabIndex = 196
        Me.Label3.Text = "Type d'intersection"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'TInter
        '
        Me.TInter.Location = New System.Drawing.Point(258, 32)
        Me.TInter.Name = "TInter"
        Me.TInter.Size = New System.Drawing.Size(145, 22)
        Me.TInter.TabIndex = 195
        '
        'LSource
        '
        Me.LSource.BackColor = System.Drawing.Color.Transparent
        Me.LSource.Location = New System.Drawing.Point(130, 16)
        Me.LSource.Name = "LSource"
        Me.LSource.Size = New System.Drawing.Size(112, 16)
        Me.LSource.TabIndex = 194
        Me.LSource.Text = "Nom du groupe"
        Me.LSource.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'GRSource
        '
        Me.GRSource.Location = New System.Drawing.Point(130, 32)
        Me.GRSource.Name = "GRSource"
        Me.GRSource.Size = New System.Drawing.Size(122, 22)
        Me.GRSource.TabIndex = 193
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(136, 16)
        Me.Label5.TabIndex = 192
        Me.Label5.Text = "Type de couche"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'ParentSource
        '
        Me.ParentSource.Location = New System.Drawing.Point(8, 32)
        Me.ParentSource.Name = "ParentSource"
        Me.ParentSource.Size = New System.Drawing.Size(116, 22)
        Me.ParentSource.TabIndex = 191
        '
        'Numerateur
        '
        Me.Numerateur.BackColor = System.Drawing.Color.Transparent
        Me.Numerateur.Location = New System.Drawing.Point(8, 241)
        Me.Numerateur.Name = "Numerateur"
        Me.Numerateur.Size = New System.Drawing.Size(170, 19)
        Me.Numerateur.TabIndex = 272
        Me.Numerateur.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Denominateur
        '
        Me.Denominateur.BackColor = System.Drawing.Color.Transparent
        Me.Denominateur.Location = New System.Drawing.Point(286, 241)
        Me.Denominateur.Name = "Denominateur"
        Me.Denominateur.Size = New System.Drawing.Size(170, 19)
        Me.Denominateur.TabIndex = 277
        Me.Denominateur.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PotentielPoints
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(687, 428)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "PotentielPoints"
        Me.Text = "Potentiel des points"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GRPonderation.ResumeLayout(False)
        Me.GrNumerateur.ResumeLayout(False)
        Me.GRSyntPonderation.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.Rayon, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents BY_Var As System.Windows.Forms.RadioButton
    Friend WithEvents BY_N As System.Windows.Forms.RadioButton
    Friend WithEvents Rayon As System.Windows.Forms.NumericUpDown
    Friend WithEvents Appliquer As Selrazo.Windows.Forms.Button
    Friend WithEvents IsRayon As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents LORI As System.Windows.Forms.Label
    Friend WithEvents GRORI As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents ParentORI As System.Windows.Forms.ComboBox
    Friend WithEvents GRSyntPonderation As System.Windows.Forms.GroupBox
    Friend WithEvents LPonderation As System.Windows.Forms.Label
    Friend WithEvents SyntButton1 As Selrazo.Windows.Forms.Button
    Friend WithEvents SyntPoids As Selrazo.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TInter As System.Windows.Forms.ComboBox
    Friend WithEvents LSource As System.Windows.Forms.Label
    Friend WithEvents GRSource As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents ParentSource As System.Windows.Forms.ComboBox
    Friend WithEvents GRPonderation As System.Windows.Forms.GroupBox
    Friend WithEvents Moyenne As System.Windows.Forms.RadioButton
    Friend WithEvents Somme As System.Windows.Forms.RadioButton
    Friend WithEvents GrNumerateur As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Synt As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LVPoids As System.Windows.Forms.Label
    Friend WithEvents VPoids As Selrazo.Utilities.MyDropDownVariables
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents NomVar As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Unite As System.Windows.Forms.ComboBox
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Denominateur As System.Windows.Forms.Label
    Friend WithEvents Numerateur As System.Windows.Forms.Label
End Class
End Namespace
