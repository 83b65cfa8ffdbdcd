Namespace Formes.Divers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigCarteBack
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents CDCol As System.Windows.Forms.ColorDialog

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigCarteBack))
        Me.Button1 = New Selrazo.Windows.Forms.Button(Me.components)
        Me.Fermer = New Selrazo.Windows.Forms.Button(Me.components)
        Me.CDCol = New System.Windows.Forms.ColorDialog()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.SurvolBord = New Selrazo.Graph.MyComboListe()
        Me.SurvolPuce = New Selrazo.Graph.MyComboListe()
        Me.SurvolBack = New Selrazo.Graph.MyComboListe()
        Me.SelectionBord = New Selrazo.Graph.MyComboListe()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.SelectionPuce = New Selrazo.Graph.MyComboListe()
        Me.SelectionBack = New Selrazo.Graph.MyComboListe()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Legende = New Selrazo.Graph.MyComboListe()
        Me.SchemaCouleurDefaut = New Selrazo.Graph.MyComboListe()
        Me.BackMissing = New Selrazo.Graph.MyComboListe()
        Me.BackArrierePlan = New Selrazo.Graph.MyComboListe()
        Me.BackCadre = New Selrazo.Graph.MyComboListe()
        Me.DefautPolygone = New Selrazo.Graph.MyComboListe()
        Me.DefautBord = New Selrazo.Graph.MyComboListe()
        Me.DefautPuce = New Selrazo.Graph.MyComboListe()
        Me.DefautZone = New Selrazo.Graph.MyComboListe()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Titre = New Selrazo.Graph.MyComboListe()
        Me.Etiquette = New Selrazo.Graph.MyComboListe()
        Me.SchemaPucesDefaut = New Selrazo.Graph.MyComboListe()
        Me.SchemaBordureDefaut = New Selrazo.Graph.MyComboListe()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox4)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Size = New System.Drawing.Size(486, 273)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(289, 295)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 24)
        Me.Button1.TabIndex = 185
        Me.Button1.Text = "Appliquer"
        Me.Button1.Texte = Nothing
        '
        'Fermer
        '
        Me.Fermer.Back = Nothing
        Me.Fermer.Bord = Nothing
        Me.Fermer.Image = CType(resources.GetObject("Fermer.Image"), System.Drawing.Image)
        Me.Fermer.IsBack = False
        Me.Fermer.IsBord = False
        Me.Fermer.IsTexte = False
        Me.Fermer.Location = New System.Drawing.Point(384, 295)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.SurvolBord)
        Me.GroupBox2.Controls.Add(Me.SurvolPuce)
        Me.GroupBox2.Controls.Add(Me.SurvolBack)
        Me.GroupBox2.Location = New System.Drawing.Point(249, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(231, 99)
        Me.GroupBox2.TabIndex = 282
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Survol"
        '
        'SurvolBord
        '
        Me.SurvolBord.Config = "CARTE"
        Me.SurvolBord.ConfigProperty = "SurvolBord"
        Me.SurvolBord.LabelTexte = "Survol des bords"
        Me.SurvolBord.ListeType = "BORD"
        Me.SurvolBord.Location = New System.Drawing.Point(6, 73)
        Me.SurvolBord.Name = "SurvolBord"
        Me.SurvolBord.Size = New System.Drawing.Size(218, 21)
        Me.SurvolBord.TabIndex = 197
        '
        'SurvolPuce
        '
        Me.SurvolPuce.Config = "CARTE"
        Me.SurvolPuce.ConfigProperty = "SurvolPuce"
        Me.SurvolPuce.LabelTexte = "Survol des points"
        Me.SurvolPuce.ListeType = "PUCE"
        Me.SurvolPuce.Location = New System.Drawing.Point(6, 46)
        Me.SurvolPuce.Name = "SurvolPuce"
        Me.SurvolPuce.Size = New System.Drawing.Size(218, 21)
        Me.SurvolPuce.TabIndex = 196
        '
        'SurvolBack
        '
        Me.SurvolBack.Config = "CARTE"
        Me.SurvolBack.ConfigProperty = "SurvolBack"
        Me.SurvolBack.LabelTexte = "Survol des zones"
        Me.SurvolBack.ListeType = "BACKGROUND"
        Me.SurvolBack.Location = New System.Drawing.Point(6, 19)
        Me.SurvolBack.Name = "SurvolBack"
        Me.SurvolBack.Size = New System.Drawing.Size(218, 21)
        Me.SurvolBack.TabIndex = 195
        '
        'SelectionBord
        '
        Me.SelectionBord.Config = "CARTE"
        Me.SelectionBord.ConfigProperty = "SelectionBord"
        Me.SelectionBord.LabelTexte = "Sélection des bords"
        Me.SelectionBord.ListeType = "BORD"
        Me.SelectionBord.Location = New System.Drawing.Point(6, 73)
        Me.SelectionBord.Name = "SelectionBord"
        Me.SelectionBord.Size = New System.Drawing.Size(218, 21)
        Me.SelectionBord.TabIndex = 194
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.SelectionBord)
        Me.GroupBox3.Controls.Add(Me.SelectionPuce)
        Me.GroupBox3.Controls.Add(Me.SelectionBack)
        Me.GroupBox3.Location = New System.Drawing.Point(249, 111)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(231, 99)
        Me.GroupBox3.TabIndex = 283
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Sélections"
        '
        'SelectionPuce
        '
        Me.SelectionPuce.Config = "CARTE"
        Me.SelectionPuce.ConfigProperty = "SelectionPuce"
        Me.SelectionPuce.LabelTexte = "Sélection des points"
        Me.SelectionPuce.ListeType = "PUCE"
        Me.SelectionPuce.Location = New System.Drawing.Point(6, 46)
        Me.SelectionPuce.Name = "SelectionPuce"
        Me.SelectionPuce.Size = New System.Drawing.Size(218, 21)
        Me.SelectionPuce.TabIndex = 193
        '
        'SelectionBack
        '
        Me.SelectionBack.Config = "CARTE"
        Me.SelectionBack.ConfigProperty = "SelectionBack"
        Me.SelectionBack.LabelTexte = "Sélection des zones"
        Me.SelectionBack.ListeType = "BACKGROUND"
        Me.SelectionBack.Location = New System.Drawing.Point(6, 19)
        Me.SelectionBack.Name = "SelectionBack"
        Me.SelectionBack.Size = New System.Drawing.Size(218, 21)
        Me.SelectionBack.TabIndex = 192
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SchemaBordureDefaut)
        Me.GroupBox1.Controls.Add(Me.SchemaPucesDefaut)
        Me.GroupBox1.Controls.Add(Me.Legende)
        Me.GroupBox1.Controls.Add(Me.SchemaCouleurDefaut)
        Me.GroupBox1.Controls.Add(Me.BackMissing)
        Me.GroupBox1.Controls.Add(Me.BackArrierePlan)
        Me.GroupBox1.Controls.Add(Me.BackCadre)
        Me.GroupBox1.Controls.Add(Me.DefautPolygone)
        Me.GroupBox1.Controls.Add(Me.DefautBord)
        Me.GroupBox1.Controls.Add(Me.DefautPuce)
        Me.GroupBox1.Controls.Add(Me.DefautZone)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(231, 314)
        Me.GroupBox1.TabIndex = 284
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Valeurs par défaut"
        '
        'Legende
        '
        Me.Legende.Config = "CARTE"
        Me.Legende.ConfigProperty = "Legende"
        Me.Legende.LabelTexte = "Légendes"
        Me.Legende.ListeType = "LEGENDE"
        Me.Legende.Location = New System.Drawing.Point(6, 287)
        Me.Legende.Name = "Legende"
        Me.Legende.Size = New System.Drawing.Size(218, 21)
        Me.Legende.TabIndex = 203
        '
        'SchemaCouleurDefaut
        '
        Me.SchemaCouleurDefaut.Config = "CARTE"
        Me.SchemaCouleurDefaut.ConfigProperty = "SchemaCouleurDefaut"
        Me.SchemaCouleurDefaut.LabelTexte = "Schéma de couleurs"
        Me.SchemaCouleurDefaut.ListeType = "SCHEMA"
        Me.SchemaCouleurDefaut.Location = New System.Drawing.Point(6, 127)
        Me.SchemaCouleurDefaut.Name = "SchemaCouleurDefaut"
        Me.SchemaCouleurDefaut.Size = New System.Drawing.Size(218, 21)
        Me.SchemaCouleurDefaut.TabIndex = 202
        '
        'BackMissing
        '
        Me.BackMissing.Config = "CARTE"
        Me.BackMissing.ConfigProperty = "BackMissing"
        Me.BackMissing.LabelTexte = "Données manquantes"
        Me.BackMissing.ListeType = "BACKGROUND"
        Me.BackMissing.Location = New System.Drawing.Point(6, 260)
        Me.BackMissing.Name = "BackMissing"
        Me.BackMissing.Size = New System.Drawing.Size(218, 21)
        Me.BackMissing.TabIndex = 201
        '
        'BackArrierePlan
        '
        Me.BackArrierePlan.Config = "CARTE"
        Me.BackArrierePlan.ConfigProperty = "BackArrierePlan"
        Me.BackArrierePlan.LabelTexte = "Arrière plan"
        Me.BackArrierePlan.ListeType = "BACKGROUND"
        Me.BackArrierePlan.Location = New System.Drawing.Point(6, 233)
        Me.BackArrierePlan.Name = "BackArrierePlan"
        Me.BackArrierePlan.Size = New System.Drawing.Size(218, 21)
        Me.BackArrierePlan.TabIndex = 200
        '
        'BackCadre
        '
        Me.BackCadre.Config = "CARTE"
        Me.BackCadre.ConfigProperty = "BackCadre"
        Me.BackCadre.LabelTexte = "Cadre"
        Me.BackCadre.ListeType = "BACKGROUND"
        Me.BackCadre.Location = New System.Drawing.Point(6, 206)
        Me.BackCadre.Name = "BackCadre"
        Me.BackCadre.Size = New System.Drawing.Size(218, 21)
        Me.BackCadre.TabIndex = 199
        '
        'DefautPolygone
        '
        Me.DefautPolygone.Config = "CARTE"
        Me.DefautPolygone.ConfigProperty = "DefautPolygone"
        Me.DefautPolygone.LabelTexte = "Polygones"
        Me.DefautPolygone.ListeType = "BACKGROUND"
        Me.DefautPolygone.Location = New System.Drawing.Point(6, 46)
        Me.DefautPolygone.Name = "DefautPolygone"
        Me.DefautPolygone.Size = New System.Drawing.Size(218, 21)
        Me.DefautPolygone.TabIndex = 198
        '
        'DefautBord
        '
        Me.DefautBord.Config = "CARTE"
        Me.DefautBord.ConfigProperty = "DefautBord"
        Me.DefautBord.LabelTexte = "Reseaux"
        Me.DefautBord.ListeType = "BORD"
        Me.DefautBord.Location = New System.Drawing.Point(6, 100)
        Me.DefautBord.Name = "DefautBord"
        Me.DefautBord.Size = New System.Drawing.Size(218, 21)
        Me.DefautBord.TabIndex = 197
        '
        'DefautPuce
        '
        Me.DefautPuce.Config = "CARTE"
        Me.DefautPuce.ConfigProperty = "DefautPuce"
        Me.DefautPuce.LabelTexte = "Points"
        Me.DefautPuce.ListeType = "PUCE"
        Me.DefautPuce.Location = New System.Drawing.Point(6, 73)
        Me.DefautPuce.Name = "DefautPuce"
        Me.DefautPuce.Size = New System.Drawing.Size(218, 21)
        Me.DefautPuce.TabIndex = 196
        '
        'DefautZone
        '
        Me.DefautZone.Config = "CARTE"
        Me.DefautZone.ConfigProperty = "DefautZone"
        Me.DefautZone.LabelTexte = "Zones"
        Me.DefautZone.ListeType = "BACKGROUND"
        Me.DefautZone.Location = New System.Drawing.Point(6, 19)
        Me.DefautZone.Name = "DefautZone"
        Me.DefautZone.Size = New System.Drawing.Size(218, 21)
        Me.DefautZone.TabIndex = 195
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Titre)
        Me.GroupBox4.Controls.Add(Me.Etiquette)
        Me.GroupBox4.Location = New System.Drawing.Point(249, 215)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(231, 74)
        Me.GroupBox4.TabIndex = 285
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Textes"
        '
        'Titre
        '
        Me.Titre.Config = "CARTE"
        Me.Titre.ConfigProperty = "Titre"
        Me.Titre.LabelTexte = "Titres"
        Me.Titre.ListeType = "TEXTE"
        Me.Titre.Location = New System.Drawing.Point(6, 46)
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(218, 21)
        Me.Titre.TabIndex = 193
        '
        'Etiquette
        '
        Me.Etiquette.Config = "CARTE"
        Me.Etiquette.ConfigProperty = "Etiquette"
        Me.Etiquette.LabelTexte = "Etiquettes"
        Me.Etiquette.ListeType = "TEXTE"
        Me.Etiquette.Location = New System.Drawing.Point(6, 19)
        Me.Etiquette.Name = "Etiquette"
        Me.Etiquette.Size = New System.Drawing.Size(218, 21)
        Me.Etiquette.TabIndex = 192
        '
        'SchemaPucesDefaut
        '
        Me.SchemaPucesDefaut.Config = "CARTE"
        Me.SchemaPucesDefaut.ConfigProperty = "SchemaPuceDefaut"
        Me.SchemaPucesDefaut.LabelTexte = "Schéma de puces"
        Me.SchemaPucesDefaut.ListeType = "SCHEMAPUCES"
        Me.SchemaPucesDefaut.Location = New System.Drawing.Point(6, 154)
        Me.SchemaPucesDefaut.Name = "SchemaPucesDefaut"
        Me.SchemaPucesDefaut.Size = New System.Drawing.Size(218, 21)
        Me.SchemaPucesDefaut.TabIndex = 204
        '
        'SchemaBordureDefaut
        '
        Me.SchemaBordureDefaut.Config = "CARTE"
        Me.SchemaBordureDefaut.ConfigProperty = "SchemaBordureDefaut"
        Me.SchemaBordureDefaut.LabelTexte = "Schéma de bordures"
        Me.SchemaBordureDefaut.ListeType = "SCHEMABORD"
        Me.SchemaBordureDefaut.Location = New System.Drawing.Point(6, 179)
        Me.SchemaBordureDefaut.Name = "SchemaBordureDefaut"
        Me.SchemaBordureDefaut.Size = New System.Drawing.Size(218, 21)
        Me.SchemaBordureDefaut.TabIndex = 205
        '
        'ConfigCarteBack
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(486, 323)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.IsHeader = True
        Me.Name = "ConfigCarteBack"
        Me.Text = "Configuration"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents SelectionBord As Selrazo.Graph.MyComboListe
    Friend WithEvents SelectionPuce As Selrazo.Graph.MyComboListe
    Friend WithEvents SelectionBack As Selrazo.Graph.MyComboListe
    Friend WithEvents SurvolBord As Selrazo.Graph.MyComboListe
    Friend WithEvents SurvolPuce As Selrazo.Graph.MyComboListe
    Friend WithEvents SurvolBack As Selrazo.Graph.MyComboListe
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents DefautBord As Selrazo.Graph.MyComboListe
    Friend WithEvents DefautPuce As Selrazo.Graph.MyComboListe
    Friend WithEvents DefautZone As Selrazo.Graph.MyComboListe
    Friend WithEvents DefautPolygone As Selrazo.Graph.MyComboListe
    Friend WithEvents BackCadre As Selrazo.Graph.MyComboListe
    Friend WithEvents BackArrierePlan As Selrazo.Graph.MyComboListe
    Friend WithEvents BackMissing As Selrazo.Graph.MyComboListe
    Friend WithEvents SchemaCouleurDefaut As Selrazo.Graph.MyComboListe
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Titre As Selrazo.Graph.MyComboListe
    Friend WithEvents Etiquette As Selrazo.Graph.MyComboListe
    Friend WithEvents Legende As Selrazo.Graph.MyComboListe
    Friend WithEvents SchemaPucesDefaut As Selrazo.Graph.MyComboListe
    Friend WithEvents SchemaBordureDefaut As Selrazo.Graph.MyComboListe

End Class
End Namespace
