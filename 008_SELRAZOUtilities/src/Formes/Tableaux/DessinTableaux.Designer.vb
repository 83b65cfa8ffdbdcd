Namespace Formes.Tableaux
Partial Class DessinTableaux
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DessinTableaux))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.ListeID = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.AddID = New Selrazo.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.SelID = New System.Windows.Forms.Label()
        Me.Button8 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button7 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsEntete = New System.Windows.Forms.CheckBox()
        Me.IsTitre = New System.Windows.Forms.CheckBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.FD = New System.Windows.Forms.FontDialog()
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Lignes = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Colonnes = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button9 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Table = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button10 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsLabel = New System.Windows.Forms.CheckBox()
        Me.Button11 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button12 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button13 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button14 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button15 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button16 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button17 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button18 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.MTY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.MTX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.MCY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.MCX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.MCCY = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.MCCX = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PanelControls.SuspendLayout()
        CType(Me.Lignes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Colonnes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MTY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MTX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCCY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MCCX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.Label12)
        Me.PanelControls.Controls.Add(Me.Label13)
        Me.PanelControls.Controls.Add(Me.Label10)
        Me.PanelControls.Controls.Add(Me.Label11)
        Me.PanelControls.Controls.Add(Me.Label9)
        Me.PanelControls.Controls.Add(Me.Label8)
        Me.PanelControls.Controls.Add(Me.Label5)
        Me.PanelControls.Controls.Add(Me.MCCY)
        Me.PanelControls.Controls.Add(Me.MCCX)
        Me.PanelControls.Controls.Add(Me.MCY)
        Me.PanelControls.Controls.Add(Me.MCX)
        Me.PanelControls.Controls.Add(Me.MTY)
        Me.PanelControls.Controls.Add(Me.MTX)
        Me.PanelControls.Controls.Add(Me.Button17)
        Me.PanelControls.Controls.Add(Me.Button18)
        Me.PanelControls.Controls.Add(Me.Button15)
        Me.PanelControls.Controls.Add(Me.Button16)
        Me.PanelControls.Controls.Add(Me.Button14)
        Me.PanelControls.Controls.Add(Me.Button13)
        Me.PanelControls.Controls.Add(Me.Button12)
        Me.PanelControls.Controls.Add(Me.Button11)
        Me.PanelControls.Controls.Add(Me.IsLabel)
        Me.PanelControls.Controls.Add(Me.Button10)
        Me.PanelControls.Controls.Add(Me.Button9)
        Me.PanelControls.Controls.Add(Me.Table)
        Me.PanelControls.Controls.Add(Me.Label2)
        Me.PanelControls.Controls.Add(Me.Button5)
        Me.PanelControls.Controls.Add(Me.Button4)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.Label6)
        Me.PanelControls.Controls.Add(Me.Colonnes)
        Me.PanelControls.Controls.Add(Me.Label7)
        Me.PanelControls.Controls.Add(Me.Lignes)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Button6)
        Me.PanelControls.Controls.Add(Me.IsTitre)
        Me.PanelControls.Controls.Add(Me.IsEntete)
        Me.PanelControls.Controls.Add(Me.Button7)
        Me.PanelControls.Controls.Add(Me.Button8)
        Me.PanelControls.Controls.Add(Me.SelID)
        Me.PanelControls.Controls.Add(Me.Label4)
        Me.PanelControls.Controls.Add(Me.AddID)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.ListeID)
        Me.PanelControls.Controls.Add(Me.Label1)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(700, 223)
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
        Me.Fermer.Location = New System.Drawing.Point(576, 245)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(121, 25)
        Me.Fermer.TabIndex = 172
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.ImageString = "Add"
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(16, 96)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(144, 24)
        Me.Button2.TabIndex = 174
        Me.Button2.Text = "Ajouter un tableau"
        Me.Button2.Texte = Nothing
        '
        'ListeID
        '
        Me.ListeID.Location = New System.Drawing.Point(16, 24)
        Me.ListeID.Name = "ListeID"
        Me.ListeID.Size = New System.Drawing.Size(168, 22)
        Me.ListeID.TabIndex = 178
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(16, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 16)
        Me.Label1.TabIndex = 177
        Me.Label1.Text = "Liste des tableaux"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'AddID
        '
        Me.AddID.BackColor = System.Drawing.Color.White
        Me.AddID.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AddID.Lines = New String(-1) {}
        Me.AddID.Location = New System.Drawing.Point(16, 64)
        Me.AddID.Name = "AddID"
        Me.AddID.Size = New System.Drawing.Size(144, 25)
        Me.AddID.TabIndex = 182
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(16, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(136, 16)
        Me.Label3.TabIndex = 181
        Me.Label3.Text = "Tableau à ajouter"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Location = New System.Drawing.Point(16, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(136, 16)
        Me.Label4.TabIndex = 184
        Me.Label4.Text = "Tableau sélectionné"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'SelID
        '
        Me.SelID.BackColor = System.Drawing.Color.Transparent
        Me.SelID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.SelID.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelID.Location = New System.Drawing.Point(16, 139)
        Me.SelID.Name = "SelID"
        Me.SelID.Size = New System.Drawing.Size(304, 24)
        Me.SelID.TabIndex = 186
        Me.SelID.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Button8
        '
        Me.Button8.Back = Nothing
        Me.Button8.Bord = Nothing
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageString = "TableAttributsColonne"
        Me.Button8.IsBack = False
        Me.Button8.IsBord = False
        Me.Button8.IsTexte = False
        Me.Button8.Location = New System.Drawing.Point(328, 193)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(183, 40)
        Me.Button8.TabIndex = 195
        Me.Button8.Text = "Propriétés des colonnes"
        Me.Button8.Texte = Nothing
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
        Me.Button7.Location = New System.Drawing.Point(192, 24)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(128, 24)
        Me.Button7.TabIndex = 196
        Me.Button7.Text = "Supprimer un tableau"
        Me.Button7.Texte = Nothing
        '
        'IsEntete
        '
        Me.IsEntete.BackColor = System.Drawing.Color.Transparent
        Me.IsEntete.Location = New System.Drawing.Point(326, 22)
        Me.IsEntete.Name = "IsEntete"
        Me.IsEntete.Size = New System.Drawing.Size(136, 19)
        Me.IsEntete.TabIndex = 197
        Me.IsEntete.Text = "Afficher les entêtes"
        Me.IsEntete.UseVisualStyleBackColor = False
        '
        'IsTitre
        '
        Me.IsTitre.BackColor = System.Drawing.Color.Transparent
        Me.IsTitre.Location = New System.Drawing.Point(326, 5)
        Me.IsTitre.Name = "IsTitre"
        Me.IsTitre.Size = New System.Drawing.Size(120, 16)
        Me.IsTitre.TabIndex = 200
        Me.IsTitre.Text = "Afficher le titre"
        Me.IsTitre.UseVisualStyleBackColor = False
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
        Me.Button6.Location = New System.Drawing.Point(326, 64)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(92, 40)
        Me.Button6.TabIndex = 222
        Me.Button6.Text = "Police et texte du Titre"
        Me.Button6.Texte = Nothing
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = "Texte"
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(327, 107)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(91, 40)
        Me.Button1.TabIndex = 226
        Me.Button1.Text = "Propriétés des entêtes"
        Me.Button1.Texte = Nothing
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Location = New System.Drawing.Point(563, 189)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(40, 24)
        Me.Label7.TabIndex = 232
        Me.Label7.Text = "Lignes"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Lignes
        '
        Me.Lignes.Location = New System.Drawing.Point(517, 193)
        Me.Lignes.Name = "Lignes"
        Me.Lignes.Size = New System.Drawing.Size(40, 20)
        Me.Lignes.TabIndex = 231
        Me.Lignes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Location = New System.Drawing.Point(563, 209)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(56, 24)
        Me.Label6.TabIndex = 234
        Me.Label6.Text = "Colonnes"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Colonnes
        '
        Me.Colonnes.Location = New System.Drawing.Point(517, 213)
        Me.Colonnes.Name = "Colonnes"
        Me.Colonnes.Size = New System.Drawing.Size(40, 20)
        Me.Colonnes.TabIndex = 233
        Me.Colonnes.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.ImageString = "Rafraichir"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(192, 54)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(128, 40)
        Me.Button3.TabIndex = 235
        Me.Button3.Text = "Rafraîchir"
        Me.Button3.Texte = Nothing
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = "Texte"
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(328, 149)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(90, 39)
        Me.Button4.TabIndex = 236
        Me.Button4.Text = "Propriétés des cellules"
        Me.Button4.Texte = Nothing
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = "DatabaseConnect"
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(16, 190)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(100, 40)
        Me.Button5.TabIndex = 344
        Me.Button5.Text = "Source de données"
        Me.Button5.Texte = Nothing
        '
        'Button9
        '
        Me.Button9.Back = Nothing
        Me.Button9.Bord = Nothing
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageString = "Lunettes"
        Me.Button9.IsBack = False
        Me.Button9.IsBord = False
        Me.Button9.IsTexte = False
        Me.Button9.Location = New System.Drawing.Point(16, 231)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(57, 39)
        Me.Button9.TabIndex = 360
        Me.Button9.Text = "Voir"
        Me.Button9.Texte = Nothing
        '
        'Table
        '
        Me.Table.AutoSize = True
        Me.Table.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Table.Location = New System.Drawing.Point(79, 247)
        Me.Table.Name = "Table"
        Me.Table.Size = New System.Drawing.Size(39, 14)
        Me.Table.TabIndex = 359
        Me.Table.Text = "Label6"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(79, 233)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(37, 14)
        Me.Label2.TabIndex = 358
        Me.Label2.Text = "Table"
        '
        'Button10
        '
        Me.Button10.Back = Nothing
        Me.Button10.Bord = Nothing
        Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
        Me.Button10.ImageString = "SupprimerDatabaseConnect"
        Me.Button10.IsBack = False
        Me.Button10.IsBord = False
        Me.Button10.IsTexte = False
        Me.Button10.Location = New System.Drawing.Point(122, 190)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(106, 40)
        Me.Button10.TabIndex = 361
        Me.Button10.Text = "Déconnecter la source de données"
        Me.Button10.Texte = Nothing
        '
        'IsLabel
        '
        Me.IsLabel.BackColor = System.Drawing.Color.Transparent
        Me.IsLabel.Location = New System.Drawing.Point(326, 42)
        Me.IsLabel.Name = "IsLabel"
        Me.IsLabel.Size = New System.Drawing.Size(185, 19)
        Me.IsLabel.TabIndex = 362
        Me.IsLabel.Text = "Utiliser les labels comme entête"
        Me.IsLabel.UseVisualStyleBackColor = False
        '
        'Button11
        '
        Me.Button11.Back = Nothing
        Me.Button11.Bord = Nothing
        Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
        Me.Button11.ImageString = "TableAttributsColonne"
        Me.Button11.IsBack = False
        Me.Button11.IsBord = False
        Me.Button11.IsTexte = False
        Me.Button11.Location = New System.Drawing.Point(185, 231)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(135, 39)
        Me.Button11.TabIndex = 364
        Me.Button11.Text = "Choix des variables"
        Me.Button11.Texte = Nothing
        '
        'Button12
        '
        Me.Button12.Back = Nothing
        Me.Button12.Bord = Nothing
        Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
        Me.Button12.ImageString = "Sigma"
        Me.Button12.IsBack = False
        Me.Button12.IsBord = False
        Me.Button12.IsTexte = False
        Me.Button12.Location = New System.Drawing.Point(234, 190)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(86, 40)
        Me.Button12.TabIndex = 365
        Me.Button12.Text = "Statistiques"
        Me.Button12.Texte = Nothing
        '
        'Button13
        '
        Me.Button13.Back = Nothing
        Me.Button13.Bord = Nothing
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.ImageString = "Polygone"
        Me.Button13.IsBack = False
        Me.Button13.IsBord = False
        Me.Button13.IsTexte = False
        Me.Button13.Location = New System.Drawing.Point(424, 64)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(92, 40)
        Me.Button13.TabIndex = 366
        Me.Button13.Text = "Arrière plan du titre"
        Me.Button13.Texte = Nothing
        '
        'Button14
        '
        Me.Button14.Back = Nothing
        Me.Button14.Bord = Nothing
        Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
        Me.Button14.ImageString = "Bordures"
        Me.Button14.IsBack = False
        Me.Button14.IsBord = False
        Me.Button14.IsTexte = False
        Me.Button14.Location = New System.Drawing.Point(527, 64)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(92, 40)
        Me.Button14.TabIndex = 367
        Me.Button14.Text = "Bordure du titre"
        Me.Button14.Texte = Nothing
        '
        'Button15
        '
        Me.Button15.Back = Nothing
        Me.Button15.Bord = Nothing
        Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
        Me.Button15.ImageString = "Bordures"
        Me.Button15.IsBack = False
        Me.Button15.IsBord = False
        Me.Button15.IsTexte = False
        Me.Button15.Location = New System.Drawing.Point(527, 107)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(92, 40)
        Me.Button15.TabIndex = 369
        Me.Button15.Text = "Bordure des entêtes"
        Me.Button15.Texte = Nothing
        '
        'Button16
        '
        Me.Button16.Back = Nothing
        Me.Button16.Bord = Nothing
        Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
        Me.Button16.ImageString = "Polygone"
        Me.Button16.IsBack = False
        Me.Button16.IsBord = False
        Me.Button16.IsTexte = False
        Me.Button16.Location = New System.Drawing.Point(424, 107)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(92, 40)
        Me.Button16.TabIndex = 368
        Me.Button16.Text = "Arrière plan des entêtes"
        Me.Button16.Texte = Nothing
        '
        'Button17
        '
        Me.Button17.Back = Nothing
        Me.Button17.Bord = Nothing
        Me.Button17.Image = CType(resources.GetObject("Button17.Image"), System.Drawing.Image)
        Me.Button17.ImageString = "Bordures"
        Me.Button17.IsBack = False
        Me.Button17.IsBord = False
        Me.Button17.IsTexte = False
        Me.Button17.Location = New System.Drawing.Point(527, 148)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(92, 40)
        Me.Button17.TabIndex = 371
        Me.Button17.Text = "Bordure des cellules"
        Me.Button17.Texte = Nothing
        '
        'Button18
        '
        Me.Button18.Back = Nothing
        Me.Button18.Bord = Nothing
        Me.Button18.Image = CType(resources.GetObject("Button18.Image"), System.Drawing.Image)
        Me.Button18.ImageString = "Polygone"
        Me.Button18.IsBack = False
        Me.Button18.IsBord = False
        Me.Button18.IsTexte = False
        Me.Button18.Location = New System.Drawing.Point(424, 148)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(92, 40)
        Me.Button18.TabIndex = 370
        Me.Button18.Text = "Arrière plan des cellules"
        Me.Button18.Texte = Nothing
        '
        'MTY
        '
        Me.MTY.Location = New System.Drawing.Point(657, 84)
        Me.MTY.Name = "MTY"
        Me.MTY.Size = New System.Drawing.Size(40, 20)
        Me.MTY.TabIndex = 373
        Me.MTY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MTX
        '
        Me.MTX.Location = New System.Drawing.Point(657, 64)
        Me.MTX.Name = "MTX"
        Me.MTX.Size = New System.Drawing.Size(40, 20)
        Me.MTX.TabIndex = 372
        Me.MTX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MCY
        '
        Me.MCY.Location = New System.Drawing.Point(657, 127)
        Me.MCY.Name = "MCY"
        Me.MCY.Size = New System.Drawing.Size(40, 20)
        Me.MCY.TabIndex = 375
        Me.MCY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MCX
        '
        Me.MCX.Location = New System.Drawing.Point(657, 107)
        Me.MCX.Name = "MCX"
        Me.MCX.Size = New System.Drawing.Size(40, 20)
        Me.MCX.TabIndex = 374
        Me.MCX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MCCY
        '
        Me.MCCY.Location = New System.Drawing.Point(657, 169)
        Me.MCCY.Name = "MCCY"
        Me.MCCY.Size = New System.Drawing.Size(40, 20)
        Me.MCCY.TabIndex = 377
        Me.MCCY.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'MCCX
        '
        Me.MCCX.Location = New System.Drawing.Point(657, 149)
        Me.MCCX.Name = "MCCX"
        Me.MCCX.Size = New System.Drawing.Size(40, 20)
        Me.MCCX.TabIndex = 376
        Me.MCCX.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(623, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 24)
        Me.Label5.TabIndex = 378
        Me.Label5.Text = "Marges"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.Location = New System.Drawing.Point(633, 80)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(18, 24)
        Me.Label8.TabIndex = 379
        Me.Label8.Text = "Y"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Location = New System.Drawing.Point(633, 62)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(18, 24)
        Me.Label9.TabIndex = 380
        Me.Label9.Text = "X"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Location = New System.Drawing.Point(633, 107)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(18, 24)
        Me.Label10.TabIndex = 382
        Me.Label10.Text = "X"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Location = New System.Drawing.Point(633, 125)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(18, 24)
        Me.Label11.TabIndex = 381
        Me.Label11.Text = "Y"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Location = New System.Drawing.Point(633, 149)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(18, 24)
        Me.Label12.TabIndex = 384
        Me.Label12.Text = "X"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Location = New System.Drawing.Point(633, 167)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(18, 24)
        Me.Label13.TabIndex = 383
        Me.Label13.Text = "Y"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DessinTableaux
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(700, 273)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "DessinTableaux"
        Me.Text = "Dessin et gestion des tableaux"
        Me.PanelControls.ResumeLayout(False)
        Me.PanelControls.PerformLayout()
        CType(Me.Lignes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Colonnes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MTY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MTX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCCY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MCCX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button9 As Selrazo.Windows.Forms.Button
    Friend WithEvents Table As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button10 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsLabel As System.Windows.Forms.CheckBox
    Friend WithEvents Button11 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button12 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button14 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button13 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button17 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button18 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button15 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button16 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents MCCY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MCCX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MCY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MCX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MTY As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents MTX As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ListeID As System.Windows.Forms.ComboBox
    Friend WithEvents AddID As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents SelID As System.Windows.Forms.Label
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsEntete As System.Windows.Forms.CheckBox
    Friend WithEvents IsTitre As System.Windows.Forms.CheckBox
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents FD As System.Windows.Forms.FontDialog
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Lignes As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Colonnes As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
End Class
End Namespace
