Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Couches
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Carte.Base
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Legendes
Imports Selrazo.Parseur
Imports Selrazo.Carte.Formes.Image
Imports Selrazo.Utilities.Schemas

Namespace Formes.Discretisation
Partial Public Class MMTChangeValeurFlux
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsInvCol As System.Windows.Forms.CheckBox
    Friend WithEvents SchCoul As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents IsTexteEtiquette As System.Windows.Forms.RadioButton
    Friend WithEvents IsFondEtiquette As System.Windows.Forms.RadioButton
    Friend WithEvents LabelEtiquettes As System.Windows.Forms.Label
    Friend WithEvents ListeEtiquettes As System.Windows.Forms.ComboBox
    Friend WithEvents IsFleche As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SchFleches As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Ana As System.Windows.Forms.GroupBox
    Friend WithEvents Discret_Proportion As System.Windows.Forms.RadioButton
    Friend WithEvents TailleProportionnelle As System.Windows.Forms.RadioButton
    Friend WithEvents Discretisation As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents EpMin As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents EpMax As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents SchBornes As Selrazo.Windows.Forms.MyComboBox
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents IsDiscrete As System.Windows.Forms.CheckBox

    Private components As System.ComponentModel.IContainer

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.

    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents MyListe As Selrazo.Parseur.Formes.MyListeVariableCheckCtrl
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Tri As System.Windows.Forms.ComboBox
    Friend WithEvents LabelTri As System.Windows.Forms.Label
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MMTChangeValeurFlux))
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.MyListe = New Selrazo.Parseur.Formes.MyListeVariableCheckCtrl()
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Button2 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.LabelTri = New System.Windows.Forms.Label()
        Me.Tri = New System.Windows.Forms.ComboBox()
        Me.Button3 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.IsFleche = New System.Windows.Forms.RadioButton()
        Me.LabelEtiquettes = New System.Windows.Forms.Label()
        Me.ListeEtiquettes = New System.Windows.Forms.ComboBox()
        Me.IsTexteEtiquette = New System.Windows.Forms.RadioButton()
        Me.IsFondEtiquette = New System.Windows.Forms.RadioButton()
        Me.SchFleches = New Selrazo.Windows.Forms.MyComboBox()
        Me.Button5 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsInvCol = New System.Windows.Forms.CheckBox()
        Me.SchCoul = New Selrazo.Windows.Forms.MyComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Ana = New System.Windows.Forms.GroupBox()
        Me.Discret_Proportion = New System.Windows.Forms.RadioButton()
        Me.TailleProportionnelle = New System.Windows.Forms.RadioButton()
        Me.Discretisation = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Button6 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.EpMin = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.EpMax = New Selrazo.Windows.Forms.MyNumericUpDown()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SchBornes = New Selrazo.Windows.Forms.MyComboBox()
        Me.Button4 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.IsDiscrete = New System.Windows.Forms.CheckBox()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.Ana.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.EpMin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EpMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Ana)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.Button3)
        Me.PanelControls.Controls.Add(Me.LabelTri)
        Me.PanelControls.Controls.Add(Me.Tri)
        Me.PanelControls.Controls.Add(Me.Button2)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.MyListe)
        Me.PanelControls.Controls.Add(Me.Label3)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Location = New System.Drawing.Point(0, 0)
        Me.PanelControls.Size = New System.Drawing.Size(706, 394)
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.IconFile = ""
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.ImageString = "Valider"
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(601, 360)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 30)
        Me.Fermer.TabIndex = 171
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Location = New System.Drawing.Point(8, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(168, 16)
        Me.Label3.TabIndex = 172
        Me.Label3.Text = "Liste des variables disponibles"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'MyListe
        '
        Me.MyListe.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.MyListe.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.MyListe.ForeColor = System.Drawing.Color.Black
        Me.MyListe.IsSingleChecked = True
        Me.MyListe.Location = New System.Drawing.Point(8, 16)
        Me.MyListe.Name = "MyListe"
        Me.MyListe.Padding = New System.Windows.Forms.Padding(1)
        Me.MyListe.Size = New System.Drawing.Size(282, 375)
        Me.MyListe.TabIndex = 173
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.IconFile = "sort12"
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageString = ""
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(537, 330)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(160, 24)
        Me.Button1.TabIndex = 174
        Me.Button1.Text = "Tri des items de la légende"
        Me.Button1.Texte = Nothing
        '
        'Button2
        '
        Me.Button2.Back = Nothing
        Me.Button2.Bord = Nothing
        Me.Button2.IconFile = "Text2"
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageString = ""
        Me.Button2.IsBack = False
        Me.Button2.IsBord = False
        Me.Button2.IsTexte = False
        Me.Button2.Location = New System.Drawing.Point(295, 292)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(202, 26)
        Me.Button2.TabIndex = 175
        Me.Button2.Text = "Texte des items de la légende"
        Me.Button2.Texte = Nothing
        '
        'LabelTri
        '
        Me.LabelTri.Location = New System.Drawing.Point(537, 290)
        Me.LabelTri.Name = "LabelTri"
        Me.LabelTri.Size = New System.Drawing.Size(120, 16)
        Me.LabelTri.TabIndex = 177
        Me.LabelTri.Text = "Type de tri"
        Me.LabelTri.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Tri
        '
        Me.Tri.Location = New System.Drawing.Point(537, 306)
        Me.Tri.Name = "Tri"
        Me.Tri.Size = New System.Drawing.Size(160, 22)
        Me.Tri.TabIndex = 176
        '
        'Button3
        '
        Me.Button3.Back = Nothing
        Me.Button3.Bord = Nothing
        Me.Button3.IconFile = ""
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageString = "TableAttributs"
        Me.Button3.IsBack = False
        Me.Button3.IsBord = False
        Me.Button3.IsTexte = False
        Me.Button3.Location = New System.Drawing.Point(295, 324)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(202, 32)
        Me.Button3.TabIndex = 179
        Me.Button3.Text = "Valeurs distinctes de la variable"
        Me.Button3.Texte = Nothing
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.IsFleche)
        Me.GroupBox3.Controls.Add(Me.LabelEtiquettes)
        Me.GroupBox3.Controls.Add(Me.ListeEtiquettes)
        Me.GroupBox3.Controls.Add(Me.IsTexteEtiquette)
        Me.GroupBox3.Controls.Add(Me.IsFondEtiquette)
        Me.GroupBox3.Controls.Add(Me.SchFleches)
        Me.GroupBox3.Controls.Add(Me.Button5)
        Me.GroupBox3.Controls.Add(Me.IsInvCol)
        Me.GroupBox3.Controls.Add(Me.SchCoul)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(296, 16)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(403, 123)
        Me.GroupBox3.TabIndex = 195
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Couleurs"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(282, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 16)
        Me.Label5.TabIndex = 222
        Me.Label5.Text = "Flèche par défaut"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'IsFleche
        '
        Me.IsFleche.AutoSize = True
        Me.IsFleche.Location = New System.Drawing.Point(180, 16)
        Me.IsFleche.Name = "IsFleche"
        Me.IsFleche.Size = New System.Drawing.Size(62, 17)
        Me.IsFleche.TabIndex = 201
        Me.IsFleche.Text = "Flèches"
        Me.IsFleche.UseVisualStyleBackColor = True
        '
        'LabelEtiquettes
        '
        Me.LabelEtiquettes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelEtiquettes.Location = New System.Drawing.Point(276, 78)
        Me.LabelEtiquettes.Name = "LabelEtiquettes"
        Me.LabelEtiquettes.Size = New System.Drawing.Size(120, 16)
        Me.LabelEtiquettes.TabIndex = 200
        Me.LabelEtiquettes.Text = "Couche d'étiquettes"
        Me.LabelEtiquettes.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ListeEtiquettes
        '
        Me.ListeEtiquettes.Location = New System.Drawing.Point(237, 96)
        Me.ListeEtiquettes.Name = "ListeEtiquettes"
        Me.ListeEtiquettes.Size = New System.Drawing.Size(160, 21)
        Me.ListeEtiquettes.TabIndex = 199
        '
        'IsTexteEtiquette
        '
        Me.IsTexteEtiquette.AutoSize = True
        Me.IsTexteEtiquette.Location = New System.Drawing.Point(180, 56)
        Me.IsTexteEtiquette.Name = "IsTexteEtiquette"
        Me.IsTexteEtiquette.Size = New System.Drawing.Size(102, 17)
        Me.IsTexteEtiquette.TabIndex = 198
        Me.IsTexteEtiquette.Text = "Texte Etiquettes"
        Me.IsTexteEtiquette.UseVisualStyleBackColor = True
        '
        'IsFondEtiquette
        '
        Me.IsFondEtiquette.AutoSize = True
        Me.IsFondEtiquette.Location = New System.Drawing.Point(180, 36)
        Me.IsFondEtiquette.Name = "IsFondEtiquette"
        Me.IsFondEtiquette.Size = New System.Drawing.Size(99, 17)
        Me.IsFondEtiquette.TabIndex = 197
        Me.IsFondEtiquette.Text = "Fond Etiquettes"
        Me.IsFondEtiquette.UseVisualStyleBackColor = True
        '
        'SchFleches
        '
        Me.SchFleches.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchFleches.Images = CType(resources.GetObject("SchFleches.Images"), System.Collections.Generic.List(Of System.Drawing.Bitmap))
        Me.SchFleches.Location = New System.Drawing.Point(285, 29)
        Me.SchFleches.Name = "SchFleches"
        Me.SchFleches.ShowText = True
        Me.SchFleches.Size = New System.Drawing.Size(111, 21)
        Me.SchFleches.TabIndex = 221
        '
        'Button5
        '
        Me.Button5.Back = Nothing
        Me.Button5.Bord = Nothing
        Me.Button5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button5.IconFile = "Palette"
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageString = ""
        Me.Button5.IsBack = False
        Me.Button5.IsBord = False
        Me.Button5.IsTexte = False
        Me.Button5.Location = New System.Drawing.Point(6, 80)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(168, 34)
        Me.Button5.TabIndex = 190
        Me.Button5.Text = "Créer un shéma"
        Me.Button5.Texte = Nothing
        '
        'IsInvCol
        '
        Me.IsInvCol.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.IsInvCol.Location = New System.Drawing.Point(6, 61)
        Me.IsInvCol.Name = "IsInvCol"
        Me.IsInvCol.Size = New System.Drawing.Size(168, 21)
        Me.IsInvCol.TabIndex = 189
        Me.IsInvCol.Text = "Inverser les couleurs"
        '
        'SchCoul
        '
        Me.SchCoul.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchCoul.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchCoul.Images = Nothing
        Me.SchCoul.Location = New System.Drawing.Point(6, 32)
        Me.SchCoul.Name = "SchCoul"
        Me.SchCoul.ShowText = True
        Me.SchCoul.Size = New System.Drawing.Size(168, 21)
        Me.SchCoul.TabIndex = 188
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(6, 16)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(160, 16)
        Me.Label4.TabIndex = 187
        Me.Label4.Text = "Choisir un schéma"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Ana
        '
        Me.Ana.BackColor = System.Drawing.Color.Transparent
        Me.Ana.Controls.Add(Me.Discret_Proportion)
        Me.Ana.Controls.Add(Me.TailleProportionnelle)
        Me.Ana.Controls.Add(Me.Discretisation)
        Me.Ana.Location = New System.Drawing.Point(296, 202)
        Me.Ana.Name = "Ana"
        Me.Ana.Size = New System.Drawing.Size(201, 85)
        Me.Ana.TabIndex = 222
        Me.Ana.TabStop = False
        Me.Ana.Text = "Type d'analyse"
        '
        'Discret_Proportion
        '
        Me.Discret_Proportion.Location = New System.Drawing.Point(8, 58)
        Me.Discret_Proportion.Name = "Discret_Proportion"
        Me.Discret_Proportion.Size = New System.Drawing.Size(166, 23)
        Me.Discret_Proportion.TabIndex = 198
        Me.Discret_Proportion.Text = "Discret et proportionnel"
        '
        'TailleProportionnelle
        '
        Me.TailleProportionnelle.Location = New System.Drawing.Point(8, 36)
        Me.TailleProportionnelle.Name = "TailleProportionnelle"
        Me.TailleProportionnelle.Size = New System.Drawing.Size(166, 24)
        Me.TailleProportionnelle.TabIndex = 197
        Me.TailleProportionnelle.Text = "Taille proportionnelle"
        '
        'Discretisation
        '
        Me.Discretisation.Checked = True
        Me.Discretisation.Location = New System.Drawing.Point(8, 16)
        Me.Discretisation.Name = "Discretisation"
        Me.Discretisation.Size = New System.Drawing.Size(166, 24)
        Me.Discretisation.TabIndex = 196
        Me.Discretisation.TabStop = True
        Me.Discretisation.Text = "Discrétisation"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Button6)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.EpMin)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.EpMax)
        Me.GroupBox1.Location = New System.Drawing.Point(503, 202)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(196, 85)
        Me.GroupBox1.TabIndex = 225
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Flèche"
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
        Me.Button6.Location = New System.Drawing.Point(8, 19)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(89, 47)
        Me.Button6.TabIndex = 229
        Me.Button6.Text = "Importer une flèche"
        Me.Button6.Texte = Nothing
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Location = New System.Drawing.Point(101, 45)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 22)
        Me.Label2.TabIndex = 228
        Me.Label2.Text = "Min"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EpMin
        '
        Me.EpMin.Location = New System.Drawing.Point(141, 46)
        Me.EpMin.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.EpMin.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.EpMin.Name = "EpMin"
        Me.EpMin.Size = New System.Drawing.Size(48, 20)
        Me.EpMin.TabIndex = 227
        Me.EpMin.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Location = New System.Drawing.Point(103, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 22)
        Me.Label1.TabIndex = 226
        Me.Label1.Text = "Max"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'EpMax
        '
        Me.EpMax.Location = New System.Drawing.Point(143, 16)
        Me.EpMax.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.EpMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.EpMax.Name = "EpMax"
        Me.EpMax.Size = New System.Drawing.Size(48, 20)
        Me.EpMax.TabIndex = 225
        Me.EpMax.Value = New Decimal(New Integer() {15, 0, 0, 0})
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SchBornes)
        Me.GroupBox2.Controls.Add(Me.Button4)
        Me.GroupBox2.Controls.Add(Me.IsDiscrete)
        Me.GroupBox2.Location = New System.Drawing.Point(296, 145)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(403, 51)
        Me.GroupBox2.TabIndex = 227
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Classes"
        '
        'SchBornes
        '
        Me.SchBornes.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.SchBornes.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SchBornes.Images = Nothing
        Me.SchBornes.Location = New System.Drawing.Point(6, 16)
        Me.SchBornes.Name = "SchBornes"
        Me.SchBornes.ShowText = True
        Me.SchBornes.Size = New System.Drawing.Size(143, 21)
        Me.SchBornes.TabIndex = 193
        '
        'Button4
        '
        Me.Button4.Back = Nothing
        Me.Button4.Bord = Nothing
        Me.Button4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button4.IconFile = "Discretisation1"
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageString = ""
        Me.Button4.IsBack = False
        Me.Button4.IsBord = False
        Me.Button4.IsTexte = False
        Me.Button4.Location = New System.Drawing.Point(155, 11)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(110, 34)
        Me.Button4.TabIndex = 191
        Me.Button4.Text = "Discrétisation"
        Me.Button4.Texte = Nothing
        '
        'IsDiscrete
        '
        Me.IsDiscrete.Location = New System.Drawing.Point(271, 9)
        Me.IsDiscrete.Name = "IsDiscrete"
        Me.IsDiscrete.Size = New System.Drawing.Size(122, 36)
        Me.IsDiscrete.TabIndex = 178
        Me.IsDiscrete.Text = "Analyse sur variable discrète"
        '
        'MMTChangeValeurFlux
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(706, 394)
        Me.ControlBox = False
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "VariableAnalyse"
        Me.IsHeader = False
        Me.Name = "MMTChangeValeurFlux"
        Me.Text = "Variable d'analyse"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.Ana.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.EpMin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EpMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
