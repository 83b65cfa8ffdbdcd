Namespace Formes.Proprietes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ConfigGraphBack
    Inherits Windows.Forms.MyToolBoxStyle

    'Conteneur des composants
    Private components As System.ComponentModel.IContainer

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Barres As MyComboListe
    Friend WithEvents Cadre As MyComboListe
    Friend WithEvents Cercle As MyComboListe
    Friend WithEvents Ligne As MyComboListe
    Friend WithEvents Spline As MyComboListe
    Friend WithEvents Slice As MyComboListe
    Friend WithEvents Pie As MyComboListe
    Friend WithEvents Radar As MyComboListe
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Titre As MyComboListe
    Friend WithEvents LabelAxe As MyComboListe
    Friend WithEvents Labels As MyComboListe
    Friend WithEvents Point As MyComboListe
    Friend WithEvents Axe As MyComboListe
    Friend WithEvents HRef As MyComboListe
    Friend WithEvents Puce As MyComboListe
    Friend WithEvents Courbe As MyComboListe
    Friend WithEvents Noyau As MyComboListe
    Friend WithEvents Densite As MyComboListe
    Friend WithEvents Repartition As MyComboListe

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Button1 As Windows.Forms.Button
    Friend WithEvents Fermer As Windows.Forms.Button

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ConfigGraphBack))
        Me.Button1 = New Windows.Forms.Button(Me.components)
        Me.Fermer = New Windows.Forms.Button(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Axe = New Selrazo.Graph.MyComboListe()
        Me.Point = New Selrazo.Graph.MyComboListe()
        Me.Slice = New Selrazo.Graph.MyComboListe()
        Me.Pie = New Selrazo.Graph.MyComboListe()
        Me.Radar = New Selrazo.Graph.MyComboListe()
        Me.Ligne = New Selrazo.Graph.MyComboListe()
        Me.Spline = New Selrazo.Graph.MyComboListe()
        Me.Cercle = New Selrazo.Graph.MyComboListe()
        Me.Barres = New Selrazo.Graph.MyComboListe()
        Me.Cadre = New Selrazo.Graph.MyComboListe()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Titre = New Selrazo.Graph.MyComboListe()
        Me.LabelAxe = New Selrazo.Graph.MyComboListe()
        Me.Labels = New Selrazo.Graph.MyComboListe()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Noyau = New Selrazo.Graph.MyComboListe()
        Me.Densite = New Selrazo.Graph.MyComboListe()
        Me.Repartition = New Selrazo.Graph.MyComboListe()
        Me.HRef = New Selrazo.Graph.MyComboListe()
        Me.Puce = New Selrazo.Graph.MyComboListe()
        Me.Courbe = New Selrazo.Graph.MyComboListe()
        Me.PanelControls.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanelControls
        '
        Me.PanelControls.Controls.Add(Me.GroupBox3)
        Me.PanelControls.Controls.Add(Me.GroupBox2)
        Me.PanelControls.Controls.Add(Me.GroupBox1)
        Me.PanelControls.Controls.Add(Me.Button1)
        Me.PanelControls.Controls.Add(Me.Fermer)
        Me.PanelControls.Size = New System.Drawing.Size(424, 282)
        '
        'Button1
        '
        Me.Button1.Back = Nothing
        Me.Button1.Bord = Nothing
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.IsBack = False
        Me.Button1.IsBord = False
        Me.Button1.IsTexte = False
        Me.Button1.Location = New System.Drawing.Point(226, 308)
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
        Me.Fermer.Location = New System.Drawing.Point(321, 308)
        Me.Fermer.Name = "Fermer"
        Me.Fermer.Size = New System.Drawing.Size(96, 24)
        Me.Fermer.TabIndex = 186
        Me.Fermer.Text = "Fermer"
        Me.Fermer.Texte = Nothing
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Axe)
        Me.GroupBox1.Controls.Add(Me.Point)
        Me.GroupBox1.Controls.Add(Me.Slice)
        Me.GroupBox1.Controls.Add(Me.Pie)
        Me.GroupBox1.Controls.Add(Me.Radar)
        Me.GroupBox1.Controls.Add(Me.Ligne)
        Me.GroupBox1.Controls.Add(Me.Spline)
        Me.GroupBox1.Controls.Add(Me.Cercle)
        Me.GroupBox1.Controls.Add(Me.Barres)
        Me.GroupBox1.Controls.Add(Me.Cadre)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(186, 296)
        Me.GroupBox1.TabIndex = 188
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Objets graphiques"
        '
        'Axe
        '
        Me.Axe.Config = "GRAPH"
        Me.Axe.ConfigProperty = "Axe"
        Me.Axe.LabelTexte = "Axes"
        Me.Axe.ListeType = "AXE"
        Me.Axe.Location = New System.Drawing.Point(4, 262)
        Me.Axe.Name = "Axe"
        Me.Axe.Size = New System.Drawing.Size(174, 21)
        Me.Axe.TabIndex = 197
        '
        'Point
        '
        Me.Point.Config = "GRAPH"
        Me.Point.ConfigProperty = "Point"
        Me.Point.LabelTexte = "Points"
        Me.Point.ListeType = "POINT"
        Me.Point.Location = New System.Drawing.Point(4, 235)
        Me.Point.Name = "Point"
        Me.Point.Size = New System.Drawing.Size(174, 21)
        Me.Point.TabIndex = 196
        '
        'Slice
        '
        Me.Slice.Config = "GRAPH"
        Me.Slice.ConfigProperty = "Slice"
        Me.Slice.LabelTexte = "Slices"
        Me.Slice.ListeType = "SLICE"
        Me.Slice.Location = New System.Drawing.Point(4, 208)
        Me.Slice.Name = "Slice"
        Me.Slice.Size = New System.Drawing.Size(174, 21)
        Me.Slice.TabIndex = 195
        '
        'Pie
        '
        Me.Pie.Config = "GRAPH"
        Me.Pie.ConfigProperty = "Pie"
        Me.Pie.LabelTexte = "Camemberts"
        Me.Pie.ListeType = "PIE"
        Me.Pie.Location = New System.Drawing.Point(4, 181)
        Me.Pie.Name = "Pie"
        Me.Pie.Size = New System.Drawing.Size(174, 21)
        Me.Pie.TabIndex = 194
        '
        'Radar
        '
        Me.Radar.Config = "GRAPH"
        Me.Radar.ConfigProperty = "Radar"
        Me.Radar.LabelTexte = "Radars"
        Me.Radar.ListeType = "RADAR"
        Me.Radar.Location = New System.Drawing.Point(4, 154)
        Me.Radar.Name = "Radar"
        Me.Radar.Size = New System.Drawing.Size(174, 21)
        Me.Radar.TabIndex = 193
        '
        'Ligne
        '
        Me.Ligne.Config = "GRAPH"
        Me.Ligne.ConfigProperty = "Ligne"
        Me.Ligne.LabelTexte = "Lignes"
        Me.Ligne.ListeType = "LIGNE"
        Me.Ligne.Location = New System.Drawing.Point(4, 127)
        Me.Ligne.Name = "Ligne"
        Me.Ligne.Size = New System.Drawing.Size(174, 21)
        Me.Ligne.TabIndex = 192
        '
        'Spline
        '
        Me.Spline.Config = "GRAPH"
        Me.Spline.ConfigProperty = "Spline"
        Me.Spline.LabelTexte = "Splines"
        Me.Spline.ListeType = "SPLINE"
        Me.Spline.Location = New System.Drawing.Point(4, 100)
        Me.Spline.Name = "Spline"
        Me.Spline.Size = New System.Drawing.Size(174, 21)
        Me.Spline.TabIndex = 191
        '
        'Cercle
        '
        Me.Cercle.Config = "GRAPH"
        Me.Cercle.ConfigProperty = "Cercle"
        Me.Cercle.LabelTexte = "Cercles"
        Me.Cercle.ListeType = "CERCLE"
        Me.Cercle.Location = New System.Drawing.Point(4, 73)
        Me.Cercle.Name = "Cercle"
        Me.Cercle.Size = New System.Drawing.Size(174, 21)
        Me.Cercle.TabIndex = 190
        '
        'Barres
        '
        Me.Barres.Config = "GRAPH"
        Me.Barres.ConfigProperty = "Barres"
        Me.Barres.LabelTexte = "Barres"
        Me.Barres.ListeType = "BARRE"
        Me.Barres.Location = New System.Drawing.Point(4, 46)
        Me.Barres.Name = "Barres"
        Me.Barres.Size = New System.Drawing.Size(174, 21)
        Me.Barres.TabIndex = 189
        '
        'Cadre
        '
        Me.Cadre.Config = "GRAPH"
        Me.Cadre.ConfigProperty = "Cadre"
        Me.Cadre.LabelTexte = "Cadre"
        Me.Cadre.ListeType = "CADRE"
        Me.Cadre.Location = New System.Drawing.Point(4, 19)
        Me.Cadre.Name = "Cadre"
        Me.Cadre.Size = New System.Drawing.Size(174, 21)
        Me.Cadre.TabIndex = 188
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Titre)
        Me.GroupBox2.Controls.Add(Me.LabelAxe)
        Me.GroupBox2.Controls.Add(Me.Labels)
        Me.GroupBox2.Location = New System.Drawing.Point(204, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(213, 106)
        Me.GroupBox2.TabIndex = 189
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Textes"
        '
        'Titre
        '
        Me.Titre.Config = "GRAPH"
        Me.Titre.ConfigProperty = "Titre"
        Me.Titre.LabelTexte = "Titres"
        Me.Titre.ListeType = "TITRE"
        Me.Titre.Location = New System.Drawing.Point(6, 73)
        Me.Titre.Name = "Titre"
        Me.Titre.Size = New System.Drawing.Size(196, 21)
        Me.Titre.TabIndex = 193
        '
        'LabelAxe
        '
        Me.LabelAxe.Config = "GRAPH"
        Me.LabelAxe.ConfigProperty = "LabelAxe"
        Me.LabelAxe.LabelTexte = "Labels des Axes"
        Me.LabelAxe.ListeType = "LabelAxe"
        Me.LabelAxe.Location = New System.Drawing.Point(6, 46)
        Me.LabelAxe.Name = "LabelAxe"
        Me.LabelAxe.Size = New System.Drawing.Size(196, 21)
        Me.LabelAxe.TabIndex = 192
        '
        'Labels
        '
        Me.Labels.Config = "GRAPH"
        Me.Labels.ConfigProperty = "Label"
        Me.Labels.LabelTexte = "Label"
        Me.Labels.ListeType = "LABEL"
        Me.Labels.Location = New System.Drawing.Point(6, 19)
        Me.Labels.Name = "Labels"
        Me.Labels.Size = New System.Drawing.Size(196, 21)
        Me.Labels.TabIndex = 191
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Noyau)
        Me.GroupBox3.Controls.Add(Me.Densite)
        Me.GroupBox3.Controls.Add(Me.Repartition)
        Me.GroupBox3.Controls.Add(Me.HRef)
        Me.GroupBox3.Controls.Add(Me.Puce)
        Me.GroupBox3.Controls.Add(Me.Courbe)
        Me.GroupBox3.Location = New System.Drawing.Point(204, 118)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(213, 184)
        Me.GroupBox3.TabIndex = 190
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Divers"
        '
        'Noyau
        '
        Me.Noyau.Config = "GRAPH"
        Me.Noyau.ConfigProperty = "Noyau"
        Me.Noyau.LabelTexte = "Noyau"
        Me.Noyau.ListeType = "SPLINE"
        Me.Noyau.Location = New System.Drawing.Point(6, 150)
        Me.Noyau.Name = "Noyau"
        Me.Noyau.Size = New System.Drawing.Size(196, 21)
        Me.Noyau.TabIndex = 197
        '
        'Densite
        '
        Me.Densite.Config = "GRAPH"
        Me.Densite.ConfigProperty = "Densite"
        Me.Densite.LabelTexte = "Densité"
        Me.Densite.ListeType = "SPLINE"
        Me.Densite.Location = New System.Drawing.Point(6, 123)
        Me.Densite.Name = "Densite"
        Me.Densite.Size = New System.Drawing.Size(196, 21)
        Me.Densite.TabIndex = 196
        '
        'Repartition
        '
        Me.Repartition.Config = "GRAPH"
        Me.Repartition.ConfigProperty = "Repartition"
        Me.Repartition.LabelTexte = "Repartition"
        Me.Repartition.ListeType = "SPLINE"
        Me.Repartition.Location = New System.Drawing.Point(6, 96)
        Me.Repartition.Name = "Repartition"
        Me.Repartition.Size = New System.Drawing.Size(196, 21)
        Me.Repartition.TabIndex = 195
        '
        'HRef
        '
        Me.HRef.Config = "GRAPH"
        Me.HRef.ConfigProperty = "HRef"
        Me.HRef.LabelTexte = "Références"
        Me.HRef.ListeType = "AXE"
        Me.HRef.Location = New System.Drawing.Point(6, 69)
        Me.HRef.Name = "HRef"
        Me.HRef.Size = New System.Drawing.Size(196, 21)
        Me.HRef.TabIndex = 194
        '
        'Puce
        '
        Me.Puce.Config = "GRAPH"
        Me.Puce.ConfigProperty = "Puce"
        Me.Puce.LabelTexte = "Puces"
        Me.Puce.ListeType = "PUCE"
        Me.Puce.Location = New System.Drawing.Point(6, 42)
        Me.Puce.Name = "Puce"
        Me.Puce.Size = New System.Drawing.Size(196, 21)
        Me.Puce.TabIndex = 193
        '
        'Courbe
        '
        Me.Courbe.Config = "GRAPH"
        Me.Courbe.ConfigProperty = "Courbe"
        Me.Courbe.LabelTexte = "Courbes"
        Me.Courbe.ListeType = "SPLINE"
        Me.Courbe.Location = New System.Drawing.Point(7, 15)
        Me.Courbe.Name = "Courbe"
        Me.Courbe.Size = New System.Drawing.Size(196, 21)
        Me.Courbe.TabIndex = 192
        '
        'ConfigGraphBack
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(424, 332)
        Me.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ForeColor = System.Drawing.Color.Black
        Me.ImageString = "Barres3D"
        Me.IsHeader = True
        Me.Name = "ConfigGraphBack"
        Me.Text = "Configuration des graphiques"
        Me.PanelControls.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
