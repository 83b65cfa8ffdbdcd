Namespace Formes.Controls
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyOutilsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl remplace la méthode Dispose pour nettoyer la liste des composants.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents OutilCarte As OutilGroup
    Friend WithEvents OutilTool As OutilGroup
    Friend WithEvents OutilDonnees As OutilGroup
    Friend WithEvents OutilStat As OutilGroup
    Friend WithEvents OutilDivers As Selrazo.Projet.OutilGroup
    Friend WithEvents OutilAnalyse As OutilGroup
    Friend WithEvents OutilBar1 As Selrazo.Projet.OutilBar

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Elle peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.OutilCarte = New Selrazo.Projet.OutilGroup()
        Me.OutilTool = New Selrazo.Projet.OutilGroup()
        Me.OutilDonnees = New Selrazo.Projet.OutilGroup()
        Me.OutilStat = New Selrazo.Projet.OutilGroup()
        Me.OutilDivers = New Selrazo.Projet.OutilGroup()
        Me.OutilAnalyse = New Selrazo.Projet.OutilGroup()
        Me.OutilBar1 = New Selrazo.Projet.OutilBar()
        Me.OutilBar1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OutilBar1
        '
        Me.OutilBar1.Controls.Add(Me.OutilCarte)
        Me.OutilBar1.Controls.Add(Me.OutilAnalyse)
        Me.OutilBar1.Controls.Add(Me.OutilTool)
        Me.OutilBar1.Controls.Add(Me.OutilDonnees)
        Me.OutilBar1.Controls.Add(Me.OutilStat)
        Me.OutilBar1.Controls.Add(Me.OutilDivers)
        Me.OutilBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutilBar1.Location = New System.Drawing.Point(0, 0)
        Me.OutilBar1.Name = "OutilBar1"
        Me.OutilBar1.Size = New System.Drawing.Size(184, 344)
        Me.OutilBar1.TabIndex = 10
        Me.OutilBar1.Text = "Composants"
        Me.OutilBar1.AllowDrop = True
        '
        'OutilCarte
        '
        Me.OutilCarte.BackColor = System.Drawing.SystemColors.Control
        Me.OutilCarte.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.FondDeCarte))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.SetID))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Copie))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.CoucheMSH))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Fusion))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.ImportPoints))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Selection))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.AttributsCarte))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.AffecteValeur))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.LegendeCouche))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.LabelCouche))
        Me.OutilCarte.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.PlageZoomCouche))
        Me.OutilCarte.Location = New System.Drawing.Point(12, 12)
        Me.OutilCarte.Name = "OutilCarte"
        Me.OutilCarte.Ouvert = False
        Me.OutilCarte.Size = New System.Drawing.Size(160, 26)
        Me.OutilCarte.TabIndex = 2
        Me.OutilCarte.Text = "Cartes"
        Me.OutilCarte.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.OutilCarte.TitleLeftColor = System.Drawing.Color.White
        Me.OutilCarte.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.OutilCarte.AllowDrop = True
        '
        'OutilAnalyse
        '
        Me.OutilAnalyse.BackColor = System.Drawing.SystemColors.Control
        Me.OutilAnalyse.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Discretisation))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Legende))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Etiquettes))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Disques))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Batons))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Secteurs))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.SecteursAffrontes))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Symboles))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.LegendeDiagramme))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Oursins))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.RemplissageCouleurs))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.RapportStatistique))
        Me.OutilAnalyse.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.GraphExterne))
        Me.OutilAnalyse.Location = New System.Drawing.Point(12, 12)
        Me.OutilAnalyse.Name = "OutilAnalyse"
        Me.OutilAnalyse.Ouvert = False
        Me.OutilAnalyse.Size = New System.Drawing.Size(160, 26)
        Me.OutilAnalyse.TabIndex = 2
        Me.OutilAnalyse.Text = "Analyses et diagrammes"
        Me.OutilAnalyse.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.OutilAnalyse.TitleLeftColor = System.Drawing.Color.White
        Me.OutilAnalyse.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.OutilAnalyse.AllowDrop = True
        '
        'OutilTool
        '
        Me.OutilTool.BackColor = System.Drawing.SystemColors.Control
        Me.OutilTool.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Export))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Texte))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.MiseEnPage))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.ArrierePlan))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Positions))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Image))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Points))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Zoom))
        Me.OutilTool.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.RayonCercles))
        Me.OutilTool.Location = New System.Drawing.Point(12, 12)
        Me.OutilTool.Name = "OutilTool"
        Me.OutilTool.Ouvert = False
        Me.OutilTool.Size = New System.Drawing.Size(160, 26)
        Me.OutilTool.TabIndex = 2
        Me.OutilTool.Text = "Outils"
        Me.OutilTool.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.OutilTool.TitleLeftColor = System.Drawing.Color.White
        Me.OutilTool.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.OutilTool.AllowDrop = True
        '
        'OutilDonnees
        '
        Me.OutilDonnees.BackColor = System.Drawing.SystemColors.Control
        Me.OutilDonnees.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OutilDonnees.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.ImportXLS))
        Me.OutilDonnees.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.FichierDonnees))
        Me.OutilDonnees.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Jointure))
        Me.OutilDonnees.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Attributs))
        Me.OutilDonnees.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Geocodage))
        Me.OutilDonnees.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.AjouteVariable))
        Me.OutilDonnees.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Filtre))
        Me.OutilDonnees.Location = New System.Drawing.Point(12, 12)
        Me.OutilDonnees.Name = "OutilDonnees"
        Me.OutilDonnees.Ouvert = False
        Me.OutilDonnees.Size = New System.Drawing.Size(160, 26)
        Me.OutilDonnees.TabIndex = 3
        Me.OutilDonnees.Text = "Données"
        Me.OutilDonnees.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.OutilDonnees.TitleLeftColor = System.Drawing.Color.White
        Me.OutilDonnees.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.OutilDonnees.AllowDrop = True
        '
        'OutilStat
        '
        Me.OutilStat.BackColor = System.Drawing.SystemColors.Control
        Me.OutilStat.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OutilStat.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Aggregation))
        Me.OutilStat.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.ACP))
        Me.OutilStat.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Regression))
        Me.OutilStat.Location = New System.Drawing.Point(12, 12)
        Me.OutilStat.Name = "OutilStat"
        Me.OutilStat.Ouvert = False
        Me.OutilStat.Size = New System.Drawing.Size(160, 26)
        Me.OutilStat.TabIndex = 3
        Me.OutilStat.Text = "Statistiques"
        Me.OutilStat.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.OutilStat.TitleLeftColor = System.Drawing.Color.White
        Me.OutilStat.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.OutilStat.AllowDrop = True
        '
        'OutilDivers
        '
        Me.OutilDivers.BackColor = System.Drawing.SystemColors.Control
        Me.OutilDivers.BackItemsColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.OutilDivers.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Annotations))
        Me.OutilDivers.Items.Add(New Selrazo.Projet.OutilItem(Selrazo.Projet.TypeOutil.Boucle))
        Me.OutilDivers.Location = New System.Drawing.Point(12, 12)
        Me.OutilDivers.Name = "OutilDivers"
        Me.OutilDivers.Ouvert = False
        Me.OutilDivers.Size = New System.Drawing.Size(160, 26)
        Me.OutilDivers.TabIndex = 2
        Me.OutilDivers.Text = "Divers"
        Me.OutilDivers.TitleHoverColor = System.Drawing.SystemColors.InactiveCaption
        Me.OutilDivers.TitleLeftColor = System.Drawing.Color.White
        Me.OutilDivers.TitleRightColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.OutilDivers.AllowDrop = True
        '
        'MyOutilsControl
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.OutilBar1)
        Me.AllowDrop = True
        Me.Name = "MyOutilsControl"
        Me.Size = New System.Drawing.Size(216, 432)
        Me.ResumeLayout(False)
        Me.OutilBar1.ResumeLayout(False)

    End Sub
End Class
End Namespace
