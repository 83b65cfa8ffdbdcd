Namespace Formes.Assistants
    Partial Class AssistSHPTOMSH
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        'Form remplace la méthode Dispose pour nettoyer la liste des composants.
        Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If
            MyBase.Dispose(disposing)
        End Sub

        'Requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer

        'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        'Ne la modifiez pas à l'aide de l'éditeur de code.
        Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
        Friend WithEvents IsIndex As System.Windows.Forms.CheckBox
        Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
        Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
        Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
        Friend WithEvents Label6 As System.Windows.Forms.Label
        Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
        Friend WithEvents Label1 As System.Windows.Forms.Label
        Friend WithEvents Label5 As System.Windows.Forms.Label
        Friend WithEvents FD As System.Windows.Forms.FolderBrowserDialog
        Public WithEvents FSource As Selrazo.Windows.Forms.TextBox
        Public WithEvents FDest As Selrazo.Windows.Forms.TextBox
        Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
        Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
        Friend WithEvents Genere As System.Windows.Forms.CheckBox
        Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
        Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
        Friend WithEvents Label4 As System.Windows.Forms.Label
        Public WithEvents RDest As Selrazo.Windows.Forms.TextBox
        Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
        Friend WithEvents Label2 As System.Windows.Forms.Label
        Public WithEvents RSource As Selrazo.Windows.Forms.TextBox
        Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
        Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
        Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
        Friend WithEvents Label7 As System.Windows.Forms.Label
        Friend WithEvents Unite As System.Windows.Forms.Label
        Friend WithEvents CoordSource As System.Windows.Forms.Label
        Friend WithEvents Label9 As System.Windows.Forms.Label
        Friend WithEvents ProjectionSource As System.Windows.Forms.Label
        Friend WithEvents Label10 As System.Windows.Forms.Label
        Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
        Friend WithEvents Label11 As System.Windows.Forms.Label
        Friend WithEvents Label12 As System.Windows.Forms.Label
        Friend WithEvents Label13 As System.Windows.Forms.Label
        Friend WithEvents Label15 As System.Windows.Forms.Label
        Friend WithEvents NbObjets As System.Windows.Forms.Label
        Friend WithEvents Label8 As System.Windows.Forms.Label
        Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
        Public WithEvents Valeur As Selrazo.Windows.Forms.TextBox
        Friend WithEvents VSchema As System.Windows.Forms.ComboBox
        Friend WithEvents Label3 As System.Windows.Forms.Label
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AssistSHPTOMSH))
            Me.GroupBox1 = New System.Windows.Forms.GroupBox
            Me.Label5 = New System.Windows.Forms.Label
            Me.FDest = New Selrazo.Windows.Forms.TextBox
            Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label1 = New System.Windows.Forms.Label
            Me.FSource = New Selrazo.Windows.Forms.TextBox
            Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label6 = New System.Windows.Forms.Label
            Me.FD = New System.Windows.Forms.FolderBrowserDialog
            Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Genere = New System.Windows.Forms.CheckBox
            Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
            Me.GroupBox2 = New System.Windows.Forms.GroupBox
            Me.Label4 = New System.Windows.Forms.Label
            Me.RDest = New Selrazo.Windows.Forms.TextBox
            Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label2 = New System.Windows.Forms.Label
            Me.RSource = New Selrazo.Windows.Forms.TextBox
            Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label3 = New System.Windows.Forms.Label
            Me.GroupBox3 = New System.Windows.Forms.GroupBox
            Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Label7 = New System.Windows.Forms.Label
            Me.Unite = New System.Windows.Forms.Label
            Me.CoordSource = New System.Windows.Forms.Label
            Me.Label9 = New System.Windows.Forms.Label
            Me.ProjectionSource = New System.Windows.Forms.Label
            Me.Label10 = New System.Windows.Forms.Label
            Me.GroupBox4 = New System.Windows.Forms.GroupBox
            Me.NbObjets = New System.Windows.Forms.Label
            Me.Label8 = New System.Windows.Forms.Label
            Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Valeur = New Selrazo.Windows.Forms.TextBox
            Me.VSchema = New System.Windows.Forms.ComboBox
            Me.Label11 = New System.Windows.Forms.Label
            Me.Label12 = New System.Windows.Forms.Label
            Me.Label13 = New System.Windows.Forms.Label
            Me.Label15 = New System.Windows.Forms.Label
            Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.IsIndex = New System.Windows.Forms.CheckBox
            Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
            Me.PanelControls.SuspendLayout()
            Me.GroupBox1.SuspendLayout()
            Me.GroupBox2.SuspendLayout()
            Me.GroupBox3.SuspendLayout()
            Me.GroupBox4.SuspendLayout()
            Me.SuspendLayout()
            '
            'PanelControls
            '
            Me.PanelControls.Controls.Add(Me.GroupBox4)
            Me.PanelControls.Controls.Add(Me.GroupBox3)
            Me.PanelControls.Controls.Add(Me.Button5)
            Me.PanelControls.Controls.Add(Me.Button6)
            Me.PanelControls.Controls.Add(Me.Genere)
            Me.PanelControls.Controls.Add(Me.GroupBox1)
            Me.PanelControls.Controls.Add(Me.GroupBox2)
            Me.PanelControls.Size = New System.Drawing.Size(851, 298)
            '
            'GroupBox1
            '
            Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
            Me.GroupBox1.Controls.Add(Me.Label5)
            Me.GroupBox1.Controls.Add(Me.FDest)
            Me.GroupBox1.Controls.Add(Me.Button1)
            Me.GroupBox1.Controls.Add(Me.Label1)
            Me.GroupBox1.Controls.Add(Me.FSource)
            Me.GroupBox1.Controls.Add(Me.Button4)
            Me.GroupBox1.Controls.Add(Me.Label6)
            Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.GroupBox1.Location = New System.Drawing.Point(16, 16)
            Me.GroupBox1.Name = "GroupBox1"
            Me.GroupBox1.Size = New System.Drawing.Size(512, 152)
            Me.GroupBox1.TabIndex = 0
            Me.GroupBox1.TabStop = False
            Me.GroupBox1.Text = "Migrer un fichier Shapefiles"
            '
            'Label5
            '
            Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label5.Location = New System.Drawing.Point(16, 120)
            Me.Label5.Name = "Label5"
            Me.Label5.Size = New System.Drawing.Size(480, 29)
            Me.Label5.TabIndex = 132
            Me.Label5.Text = "Deux autres fichiers sont créés en association au fichier .msh, ils portent la mêm" & _
                "e racine avec les extensions .msx et .selrazo. Le fichier .selrazo contient les informat" & _
                "ions relatives à chaque forme."
            Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'FDest
            '
            Me.FDest.BackColor = System.Drawing.Color.White
            Me.FDest.ForeColor = System.Drawing.SystemColors.WindowText
            Me.FDest.Lines = New String(-1) {}
            Me.FDest.Location = New System.Drawing.Point(16, 88)
            Me.FDest.Name = "FDest"
            Me.FDest.Size = New System.Drawing.Size(384, 24)
            Me.FDest.TabIndex = 130
            '
            'Button1
            '
            Me.Button1.Back = Nothing
            Me.Button1.Bord = Nothing
            Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
            Me.Button1.IsBack = False
            Me.Button1.IsBord = False
            Me.Button1.IsTexte = False
            Me.Button1.Location = New System.Drawing.Point(408, 88)
            Me.Button1.Name = "Button1"
            Me.Button1.Size = New System.Drawing.Size(88, 24)
            Me.Button1.TabIndex = 129
            Me.Button1.Text = "Parcourir"
            Me.Button1.Texte = Nothing
            '
            'Label1
            '
            Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label1.Location = New System.Drawing.Point(16, 72)
            Me.Label1.Name = "Label1"
            Me.Label1.Size = New System.Drawing.Size(288, 16)
            Me.Label1.TabIndex = 128
            Me.Label1.Text = "Fichier Cynorel Shape .msh de destination "
            Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'FSource
            '
            Me.FSource.BackColor = System.Drawing.Color.White
            Me.FSource.ForeColor = System.Drawing.SystemColors.WindowText
            Me.FSource.Lines = New String(-1) {}
            Me.FSource.Location = New System.Drawing.Point(16, 40)
            Me.FSource.Name = "FSource"
            Me.FSource.Size = New System.Drawing.Size(384, 24)
            Me.FSource.TabIndex = 127
            '
            'Button4
            '
            Me.Button4.Back = Nothing
            Me.Button4.Bord = Nothing
            Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
            Me.Button4.IsBack = False
            Me.Button4.IsBord = False
            Me.Button4.IsTexte = False
            Me.Button4.Location = New System.Drawing.Point(408, 40)
            Me.Button4.Name = "Button4"
            Me.Button4.Size = New System.Drawing.Size(88, 24)
            Me.Button4.TabIndex = 126
            Me.Button4.Text = "Parcourir"
            Me.Button4.Texte = Nothing
            '
            'Label6
            '
            Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label6.Location = New System.Drawing.Point(16, 24)
            Me.Label6.Name = "Label6"
            Me.Label6.Size = New System.Drawing.Size(208, 16)
            Me.Label6.TabIndex = 125
            Me.Label6.Text = "Fichier ESRI Shapefile .shp à migrer"
            Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'Button5
            '
            Me.Button5.Back = Nothing
            Me.Button5.Bord = Nothing
            Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
            Me.Button5.ImageString = "Valider"
            Me.Button5.IsBack = False
            Me.Button5.IsBord = False
            Me.Button5.IsTexte = False
            Me.Button5.Location = New System.Drawing.Point(753, 320)
            Me.Button5.Name = "Button5"
            Me.Button5.Size = New System.Drawing.Size(96, 24)
            Me.Button5.TabIndex = 34
            Me.Button5.Text = "Fermer"
            Me.Button5.Texte = Nothing
            '
            'Button6
            '
            Me.Button6.Back = Nothing
            Me.Button6.Bord = Nothing
            Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
            Me.Button6.ImageString = "Lecture"
            Me.Button6.IsBack = False
            Me.Button6.IsBord = False
            Me.Button6.IsTexte = False
            Me.Button6.Location = New System.Drawing.Point(641, 320)
            Me.Button6.Name = "Button6"
            Me.Button6.Size = New System.Drawing.Size(104, 24)
            Me.Button6.TabIndex = 33
            Me.Button6.Text = "Lancer"
            Me.Button6.Texte = Nothing
            '
            'Genere
            '
            Me.Genere.BackColor = System.Drawing.Color.Transparent
            Me.Genere.Checked = True
            Me.Genere.CheckState = System.Windows.Forms.CheckState.Checked
            Me.Genere.Location = New System.Drawing.Point(641, 290)
            Me.Genere.Name = "Genere"
            Me.Genere.Size = New System.Drawing.Size(128, 24)
            Me.Genere.TabIndex = 32
            Me.Genere.Text = "Générer la syntaxe"
            Me.Genere.UseVisualStyleBackColor = False
            '
            'GroupBox2
            '
            Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
            Me.GroupBox2.Controls.Add(Me.Label4)
            Me.GroupBox2.Controls.Add(Me.RDest)
            Me.GroupBox2.Controls.Add(Me.Button2)
            Me.GroupBox2.Controls.Add(Me.Label2)
            Me.GroupBox2.Controls.Add(Me.RSource)
            Me.GroupBox2.Controls.Add(Me.Button3)
            Me.GroupBox2.Controls.Add(Me.Label3)
            Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.GroupBox2.Location = New System.Drawing.Point(17, 176)
            Me.GroupBox2.Name = "GroupBox2"
            Me.GroupBox2.Size = New System.Drawing.Size(512, 168)
            Me.GroupBox2.TabIndex = 40
            Me.GroupBox2.TabStop = False
            Me.GroupBox2.Text = "Migrer un répertoire entier"
            '
            'Label4
            '
            Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label4.Location = New System.Drawing.Point(16, 120)
            Me.Label4.Name = "Label4"
            Me.Label4.Size = New System.Drawing.Size(480, 40)
            Me.Label4.TabIndex = 131
            Me.Label4.Text = resources.GetString("Label4.Text")
            Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'RDest
            '
            Me.RDest.BackColor = System.Drawing.Color.White
            Me.RDest.ForeColor = System.Drawing.SystemColors.WindowText
            Me.RDest.Lines = New String(-1) {}
            Me.RDest.Location = New System.Drawing.Point(16, 88)
            Me.RDest.Name = "RDest"
            Me.RDest.Size = New System.Drawing.Size(384, 24)
            Me.RDest.TabIndex = 130
            '
            'Button2
            '
            Me.Button2.Back = Nothing
            Me.Button2.Bord = Nothing
            Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
            Me.Button2.IsBack = False
            Me.Button2.IsBord = False
            Me.Button2.IsTexte = False
            Me.Button2.Location = New System.Drawing.Point(408, 88)
            Me.Button2.Name = "Button2"
            Me.Button2.Size = New System.Drawing.Size(88, 24)
            Me.Button2.TabIndex = 129
            Me.Button2.Text = "Parcourir"
            Me.Button2.Texte = Nothing
            '
            'Label2
            '
            Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label2.Location = New System.Drawing.Point(16, 72)
            Me.Label2.Name = "Label2"
            Me.Label2.Size = New System.Drawing.Size(368, 16)
            Me.Label2.TabIndex = 128
            Me.Label2.Text = "Répertoire de destination des formes Cynorel (.msh, .selrazo, .msx)"
            Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'RSource
            '
            Me.RSource.BackColor = System.Drawing.Color.White
            Me.RSource.ForeColor = System.Drawing.SystemColors.WindowText
            Me.RSource.Lines = New String(-1) {}
            Me.RSource.Location = New System.Drawing.Point(16, 40)
            Me.RSource.Name = "RSource"
            Me.RSource.Size = New System.Drawing.Size(384, 24)
            Me.RSource.TabIndex = 127
            '
            'Button3
            '
            Me.Button3.Back = Nothing
            Me.Button3.Bord = Nothing
            Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
            Me.Button3.IsBack = False
            Me.Button3.IsBord = False
            Me.Button3.IsTexte = False
            Me.Button3.Location = New System.Drawing.Point(408, 40)
            Me.Button3.Name = "Button3"
            Me.Button3.Size = New System.Drawing.Size(88, 24)
            Me.Button3.TabIndex = 126
            Me.Button3.Text = "Parcourir"
            Me.Button3.Texte = Nothing
            '
            'Label3
            '
            Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label3.Location = New System.Drawing.Point(16, 24)
            Me.Label3.Name = "Label3"
            Me.Label3.Size = New System.Drawing.Size(352, 16)
            Me.Label3.TabIndex = 125
            Me.Label3.Text = "Répertoire source où se trouvent les fichiers ESRI Shapefiles (.shp)"
            Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
            '
            'GroupBox3
            '
            Me.GroupBox3.Controls.Add(Me.Button7)
            Me.GroupBox3.Controls.Add(Me.Label7)
            Me.GroupBox3.Controls.Add(Me.Unite)
            Me.GroupBox3.Controls.Add(Me.CoordSource)
            Me.GroupBox3.Controls.Add(Me.Label9)
            Me.GroupBox3.Controls.Add(Me.ProjectionSource)
            Me.GroupBox3.Controls.Add(Me.Label10)
            Me.GroupBox3.Location = New System.Drawing.Point(534, 16)
            Me.GroupBox3.Name = "GroupBox3"
            Me.GroupBox3.Size = New System.Drawing.Size(311, 100)
            Me.GroupBox3.TabIndex = 267
            Me.GroupBox3.TabStop = False
            Me.GroupBox3.Text = "Projection"
            '
            'Button7
            '
            Me.Button7.Back = Nothing
            Me.Button7.Bord = Nothing
            Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
            Me.Button7.ImageString = "Distance"
            Me.Button7.IsBack = False
            Me.Button7.IsBord = False
            Me.Button7.IsTexte = False
            Me.Button7.Location = New System.Drawing.Point(6, 69)
            Me.Button7.Name = "Button7"
            Me.Button7.Size = New System.Drawing.Size(168, 24)
            Me.Button7.TabIndex = 254
            Me.Button7.Text = "Modifier la projection"
            Me.Button7.Texte = Nothing
            '
            'Label7
            '
            Me.Label7.BackColor = System.Drawing.Color.Transparent
            Me.Label7.Location = New System.Drawing.Point(6, 50)
            Me.Label7.Name = "Label7"
            Me.Label7.Size = New System.Drawing.Size(72, 16)
            Me.Label7.TabIndex = 50
            Me.Label7.Text = "Unité :"
            '
            'Unite
            '
            Me.Unite.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Unite.Location = New System.Drawing.Point(84, 50)
            Me.Unite.Name = "Unite"
            Me.Unite.Size = New System.Drawing.Size(128, 16)
            Me.Unite.TabIndex = 49
            Me.Unite.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'CoordSource
            '
            Me.CoordSource.BackColor = System.Drawing.Color.Transparent
            Me.CoordSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.CoordSource.Location = New System.Drawing.Point(84, 34)
            Me.CoordSource.Name = "CoordSource"
            Me.CoordSource.Size = New System.Drawing.Size(230, 16)
            Me.CoordSource.TabIndex = 46
            Me.CoordSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label9
            '
            Me.Label9.BackColor = System.Drawing.Color.Transparent
            Me.Label9.Location = New System.Drawing.Point(6, 34)
            Me.Label9.Name = "Label9"
            Me.Label9.Size = New System.Drawing.Size(81, 16)
            Me.Label9.TabIndex = 45
            Me.Label9.Text = "Coordonnées :"
            '
            'ProjectionSource
            '
            Me.ProjectionSource.BackColor = System.Drawing.Color.Transparent
            Me.ProjectionSource.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.ProjectionSource.Location = New System.Drawing.Point(87, 16)
            Me.ProjectionSource.Name = "ProjectionSource"
            Me.ProjectionSource.Size = New System.Drawing.Size(224, 16)
            Me.ProjectionSource.TabIndex = 44
            Me.ProjectionSource.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label10
            '
            Me.Label10.BackColor = System.Drawing.Color.Transparent
            Me.Label10.Location = New System.Drawing.Point(8, 18)
            Me.Label10.Name = "Label10"
            Me.Label10.Size = New System.Drawing.Size(120, 16)
            Me.Label10.TabIndex = 43
            Me.Label10.Text = "Nom :"
            '
            'GroupBox4
            '
            Me.GroupBox4.Controls.Add(Me.Button11)
            Me.GroupBox4.Controls.Add(Me.IsIndex)
            Me.GroupBox4.Controls.Add(Me.Button10)
            Me.GroupBox4.Controls.Add(Me.Button9)
            Me.GroupBox4.Controls.Add(Me.NbObjets)
            Me.GroupBox4.Controls.Add(Me.Label8)
            Me.GroupBox4.Controls.Add(Me.Button8)
            Me.GroupBox4.Controls.Add(Me.Valeur)
            Me.GroupBox4.Controls.Add(Me.VSchema)
            Me.GroupBox4.Controls.Add(Me.Label11)
            Me.GroupBox4.Controls.Add(Me.Label12)
            Me.GroupBox4.Controls.Add(Me.Label13)
            Me.GroupBox4.Controls.Add(Me.Label15)
            Me.GroupBox4.Location = New System.Drawing.Point(535, 116)
            Me.GroupBox4.Name = "GroupBox4"
            Me.GroupBox4.Size = New System.Drawing.Size(311, 168)
            Me.GroupBox4.TabIndex = 268
            Me.GroupBox4.TabStop = False
            Me.GroupBox4.Text = "Filtre"
            '
            'NbObjets
            '
            Me.NbObjets.BackColor = System.Drawing.Color.Transparent
            Me.NbObjets.Location = New System.Drawing.Point(121, 84)
            Me.NbObjets.Name = "NbObjets"
            Me.NbObjets.Size = New System.Drawing.Size(81, 16)
            Me.NbObjets.TabIndex = 294
            Me.NbObjets.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label8
            '
            Me.Label8.BackColor = System.Drawing.Color.Transparent
            Me.Label8.Location = New System.Drawing.Point(8, 84)
            Me.Label8.Name = "Label8"
            Me.Label8.Size = New System.Drawing.Size(107, 16)
            Me.Label8.TabIndex = 293
            Me.Label8.Text = "Nombre d'objets :"
            Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Button8
            '
            Me.Button8.Back = Nothing
            Me.Button8.Bord = Nothing
            Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
            Me.Button8.ImageString = "Filtre"
            Me.Button8.IsBack = False
            Me.Button8.IsBord = False
            Me.Button8.IsTexte = False
            Me.Button8.Location = New System.Drawing.Point(229, 138)
            Me.Button8.Name = "Button8"
            Me.Button8.Size = New System.Drawing.Size(75, 24)
            Me.Button8.TabIndex = 292
            Me.Button8.Text = "Filtrer"
            Me.Button8.Texte = Nothing
            '
            'Valeur
            '
            Me.Valeur.BackColor = System.Drawing.Color.White
            Me.Valeur.ForeColor = System.Drawing.SystemColors.WindowText
            Me.Valeur.Lines = New String(-1) {}
            Me.Valeur.Location = New System.Drawing.Point(89, 34)
            Me.Valeur.Name = "Valeur"
            Me.Valeur.Size = New System.Drawing.Size(215, 24)
            Me.Valeur.TabIndex = 291
            '
            'VSchema
            '
            Me.VSchema.FormattingEnabled = True
            Me.VSchema.Location = New System.Drawing.Point(89, 9)
            Me.VSchema.Name = "VSchema"
            Me.VSchema.Size = New System.Drawing.Size(215, 22)
            Me.VSchema.TabIndex = 290
            '
            'Label11
            '
            Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label11.Location = New System.Drawing.Point(84, 50)
            Me.Label11.Name = "Label11"
            Me.Label11.Size = New System.Drawing.Size(128, 16)
            Me.Label11.TabIndex = 49
            Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label12
            '
            Me.Label12.BackColor = System.Drawing.Color.Transparent
            Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
            Me.Label12.Location = New System.Drawing.Point(84, 34)
            Me.Label12.Name = "Label12"
            Me.Label12.Size = New System.Drawing.Size(230, 16)
            Me.Label12.TabIndex = 46
            Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            '
            'Label13
            '
            Me.Label13.BackColor = System.Drawing.Color.Transparent
            Me.Label13.Location = New System.Drawing.Point(5, 42)
            Me.Label13.Name = "Label13"
            Me.Label13.Size = New System.Drawing.Size(81, 16)
            Me.Label13.TabIndex = 45
            Me.Label13.Text = "Valeur :"
            Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Label15
            '
            Me.Label15.BackColor = System.Drawing.Color.Transparent
            Me.Label15.Location = New System.Drawing.Point(8, 15)
            Me.Label15.Name = "Label15"
            Me.Label15.Size = New System.Drawing.Size(79, 16)
            Me.Label15.TabIndex = 43
            Me.Label15.Text = "Variable :"
            Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'Button9
            '
            Me.Button9.Back = Nothing
            Me.Button9.Bord = Nothing
            Me.Button9.ImageString = "TableAttributs"
            Me.Button9.IsBack = False
            Me.Button9.IsBord = False
            Me.Button9.IsTexte = False
            Me.Button9.Location = New System.Drawing.Point(11, 138)
            Me.Button9.Name = "Button9"
            Me.Button9.Size = New System.Drawing.Size(104, 24)
            Me.Button9.TabIndex = 295
            Me.Button9.Text = "Voir les données"
            Me.Button9.Texte = Nothing
            '
            'Button10
            '
            Me.Button10.Back = Nothing
            Me.Button10.Bord = Nothing
            Me.Button10.ImageString = "PrimaryKey"
            Me.Button10.IsBack = False
            Me.Button10.IsBord = False
            Me.Button10.IsTexte = False
            Me.Button10.Location = New System.Drawing.Point(121, 138)
            Me.Button10.Name = "Button10"
            Me.Button10.Size = New System.Drawing.Size(104, 24)
            Me.Button10.TabIndex = 296
            Me.Button10.Text = "Valeurs distinctes"
            Me.Button10.Texte = Nothing
            '
            'IsIndex
            '
            Me.IsIndex.BackColor = System.Drawing.Color.Transparent
            Me.IsIndex.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.IsIndex.Location = New System.Drawing.Point(191, 60)
            Me.IsIndex.Name = "IsIndex"
            Me.IsIndex.Size = New System.Drawing.Size(113, 21)
            Me.IsIndex.TabIndex = 297
            Me.IsIndex.Text = "Créer un index"
            Me.IsIndex.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.IsIndex.UseVisualStyleBackColor = False
            '
            'Button11
            '
            Me.Button11.Back = Nothing
            Me.Button11.Bord = Nothing
            Me.Button11.ImageString = "Rafraichir"
            Me.Button11.IsBack = False
            Me.Button11.IsBord = False
            Me.Button11.IsTexte = False
            Me.Button11.Location = New System.Drawing.Point(11, 108)
            Me.Button11.Name = "Button11"
            Me.Button11.Size = New System.Drawing.Size(293, 24)
            Me.Button11.TabIndex = 298
            Me.Button11.Text = "Charger les données"
            Me.Button11.Texte = Nothing
            '
            'AssistSHPTOMSH
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(851, 348)
            Me.ControlBox = False
            Me.Font = New System.Drawing.Font("Arial", 8.0!)
            Me.ForeColor = System.Drawing.Color.Black
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.IsHeader = True
            Me.Name = "AssistSHPTOMSH"
            Me.Text = "Assistant d'importation vers des formes Cynorel"
            Me.PanelControls.ResumeLayout(False)
            Me.GroupBox1.ResumeLayout(False)
            Me.GroupBox2.ResumeLayout(False)
            Me.GroupBox3.ResumeLayout(False)
            Me.GroupBox4.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
