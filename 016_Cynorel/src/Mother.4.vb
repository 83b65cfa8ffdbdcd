Imports SELRAZO.Utilities
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Langage
Imports SELRAZO.Carte
Imports SELRAZO.Formes
Imports SELRAZO.Parseur
Imports SELRAZO.Editeur
Imports SELRAZO.Projet
Imports SELRAZO.Projet.Formes
Imports SELRAZO.Projet.Formes.Controls
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Calques
Imports SELRAZO.Carte.Formes.Zoom
Imports SELRAZO.Carte.Projection
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Carte.Formes.Transformations.Geo
Imports SELRAZO.Graph
Imports SELRAZO.Graph.Formes
Imports SELRAZO.Data
Imports SELRAZO.Data.Formes
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Stat
Imports Cynorel.Formes

Partial Public Class Mother
    Inherits System.Windows.Forms.Form

#Region " Code généré par le Concepteur Windows Form "

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Mother))
        Me.RT = New SELRAZO.Editeur.LogControl
        Me.PG = New System.Windows.Forms.PropertyGrid
        Me.HBBand1 = New SELRAZO.Windows.Forms.HoverButtonBand
        Me.HGButton12 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton11 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton13 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton14 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton15 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton16 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton121 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton2 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton1 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton128 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton19 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton112 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton110 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton123 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton124 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton125 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton126 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton127 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton129 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton113 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton114 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton115 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton116 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton117 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton118 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton119 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton120 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.HBBand2 = New SELRAZO.Windows.Forms.HoverButtonBand
        Me.HGButton21 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton22 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton23 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton24 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton25 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton26 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton27 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton28 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton29 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton210 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton211 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton212 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton213 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton214 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HBBand6 = New SELRAZO.Windows.Forms.HoverButtonBand
        Me.HGButton61 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton62 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton613 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton63 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton64 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton65 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton66 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton67 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton68 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton69 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton610 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton611 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton612 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.ToolBarXP1 = New SELRAZO.Windows.Forms.GradientPanelXP
        Me.ToolBarXP2 = New SELRAZO.Windows.Forms.GradientPanelXP
        Me.MainMenu1 = New System.Windows.Forms.MainMenu(Me.components)
        Me.SplitterCalque = New SELRAZO.Windows.Forms.MySplitterHorizontal
        Me.TabControl3 = New System.Windows.Forms.TabControl
        Me.TabPage20 = New System.Windows.Forms.TabPage
        Me.Explo = New Cynorel.Formes.Explo
        Me.CalquesControl = New SELRAZO.Carte.Formes.Calques.CalqueControl
        Me.TabPage21 = New System.Windows.Forms.TabPage
        Me.OutilsProjetControl = New SELRAZO.Projet.Formes.Controls.MyOutilsControl
        Me.TabPage22 = New System.Windows.Forms.TabPage
        Me.TabPage26 = New System.Windows.Forms.TabPage
        Me.TabPage27 = New System.Windows.Forms.TabPage
        Me.ZoomControl = New SELRAZO.Carte.Formes.Zoom.ZoomControl
        Me.ProjectionsControl = New SELRAZO.Carte.Formes.Transformations.Geo.ProjectionsControl
        Me.TraceInfoControl = New SELRAZO.Carte.Formes.Transformations.Geo.TraceInfoControl
        Me.TabPage23 = New System.Windows.Forms.TabPage
        Me.ClipBoardControl = New SELRAZO.Carte.Formes.Calques.ClipBoardControl
        Me.TabPage24 = New System.Windows.Forms.TabPage
        Me.GraphToolControl = New SELRAZO.Graph.Formes.GraphToolControl
        Me.TabPage25 = New System.Windows.Forms.TabPage
        Me.GraphCalqueControl = New SELRAZO.Graph.Formes.GraphCalqueControl
        Me.TreeBDD = New SELRAZO.Data.Formes.Database.DatabaseExplo
        Me.PanelExplo = New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Me.PanelBDD = New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Me.PanelJournal = New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Me.PanelProperties = New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Me.PanelEditeurLigne = New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Me.PanelCalque = New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Me.St = New SELRAZO.Windows.Forms.MyProgressStatus
        Me.P1 = New System.Windows.Forms.StatusBarPanel
        Me.P2 = New System.Windows.Forms.StatusBarPanel
        Me.P3 = New System.Windows.Forms.StatusBarPanel
        Me.P4 = New System.Windows.Forms.StatusBarPanel
        Me.FD = New System.Windows.Forms.FontDialog
        Me.CDCol = New System.Windows.Forms.ColorDialog
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.IL162 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolBarXP5 = New SELRAZO.Windows.Forms.GradientPanelXP
        Me.ToolBarXP6 = New SELRAZO.Windows.Forms.GradientPanelXP
        Me.HBBand5 = New SELRAZO.Windows.Forms.HoverButtonBand
        Me.HGButton51 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton52 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton53 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton54 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton55 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HBBandBas = New SELRAZO.Windows.Forms.HoverButtonBandDeroulant
        Me.PanelDonnees = New SELRAZO.Windows.Forms.MyDockFormPanelCarteNew
        Me.DC = New SELRAZO.Data.DonneeControl
        Me.ED = New SELRAZO.Data.Formes.MyLigneEditeurCtrl
        Me.ToolbarXP7 = New SELRAZO.Windows.Forms.GradientPanelXP
        Me.HBBand7 = New SELRAZO.Windows.Forms.HoverButtonBand
        Me.HGButton70 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton71 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton72 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton73 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton74 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton75 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton76 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton77 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton78 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton79 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton710 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton711 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.ToolbarXP8 = New SELRAZO.Windows.Forms.GradientPanelXP
        Me.HBBand8 = New SELRAZO.Windows.Forms.HoverButtonBand
        Me.HGButton81 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton82 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton83 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton84 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton85 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton86 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton87 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton88 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton89 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton810 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton811 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.ToolbarXP9 = New SELRAZO.Windows.Forms.GradientPanelXP
        Me.HBBand9 = New SELRAZO.Windows.Forms.HoverButtonBand
        Me.HGButton91 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton92 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton93 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton94 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton96 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton97 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton98 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton99 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton95 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HoverGradientButton14 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton910 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton911 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton912 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton913 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton914 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HGButton915 = New SELRAZO.Windows.Forms.HoverGradientButton
        Me.HBBand1.SuspendLayout()
        Me.HBBand2.SuspendLayout()
        Me.ToolBarXP6.SuspendLayout()
        Me.HBBand6.SuspendLayout()
        Me.ToolBarXP1.SuspendLayout()
        Me.ToolBarXP2.SuspendLayout()
        Me.TabControl3.SuspendLayout()
        Me.TabPage20.SuspendLayout()
        Me.TabPage22.SuspendLayout()
        Me.TabPage23.SuspendLayout()
        Me.TabPage24.SuspendLayout()
        Me.TabPage25.SuspendLayout()
        Me.TabPage26.SuspendLayout()
        Me.TabPage27.SuspendLayout()
        CType(Me.P1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ToolBarXP5.SuspendLayout()
        Me.HBBand5.SuspendLayout()
        Me.ToolbarXP7.SuspendLayout()
        Me.HBBand7.SuspendLayout()
        Me.ToolbarXP8.SuspendLayout()
        Me.HBBand8.SuspendLayout()
        Me.ToolbarXP9.SuspendLayout()
        Me.HBBand9.SuspendLayout()
        Me.SuspendLayout()
        '
        'RT
        '
        Me.RT.Location = New System.Drawing.Point(0, 20)
        Me.RT.Name = "RT"
        Me.RT.Size = New System.Drawing.Size(196, 78)
        Me.RT.TabIndex = 0
        '
        'PG
        '
        Me.PG.BackColor = System.Drawing.SystemColors.Control
        Me.PG.CommandsBackColor = System.Drawing.Color.White
        Me.PG.Cursor = System.Windows.Forms.Cursors.HSplit
        Me.PG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PG.LineColor = System.Drawing.SystemColors.ScrollBar
        Me.PG.Location = New System.Drawing.Point(0, 0)
        Me.PG.Name = "PG"
        Me.PG.Size = New System.Drawing.Size(330, 416)
        Me.PG.TabIndex = 38
        '
        'HBBand1
        '
        Me.HBBand1.AutoArrange = True
        Me.HBBand1.AutoArrangMargin = 20
        Me.HBBand1.BackColor = System.Drawing.Color.Transparent
        Me.HBBand1.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand1.BackColor2 = System.Drawing.Color.White
        Me.HBBand1.Controls.Add(Me.HGButton12)
        Me.HBBand1.Controls.Add(Me.HGButton11)
        Me.HBBand1.Controls.Add(Me.HGButton13)
        Me.HBBand1.Controls.Add(Me.HGButton14)
        Me.HBBand1.Controls.Add(Me.HGButton15)
        Me.HBBand1.Controls.Add(Me.HGButton16)
        Me.HBBand1.Controls.Add(Me.HGButton121)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton2)
        Me.HBBand1.Controls.Add(Me.HoverGradientButton1)
        Me.HBBand1.Controls.Add(Me.HGButton128)
        Me.HBBand1.Controls.Add(Me.HGButton19)
        Me.HBBand1.Controls.Add(Me.HGButton112)
        Me.HBBand1.Controls.Add(Me.HGButton110)
        Me.HBBand1.Controls.Add(Me.HGButton123)
        Me.HBBand1.Controls.Add(Me.HGButton124)
        Me.HBBand1.Controls.Add(Me.HGButton125)
        Me.HBBand1.Controls.Add(Me.HGButton126)
        Me.HBBand1.Controls.Add(Me.HGButton127)
        Me.HBBand1.Controls.Add(Me.HGButton129)
        Me.HBBand1.Controls.Add(Me.HGButton113)
        Me.HBBand1.Controls.Add(Me.HGButton114)
        Me.HBBand1.Controls.Add(Me.HGButton115)
        Me.HBBand1.Controls.Add(Me.HGButton116)
        Me.HBBand1.Controls.Add(Me.HGButton117)
        Me.HBBand1.Controls.Add(Me.HGButton118)
        Me.HBBand1.Controls.Add(Me.HGButton119)
        Me.HBBand1.Controls.Add(Me.HGButton120)
        Me.HBBand1.ImageList = Me.IL16
        Me.HBBand1.Location = New System.Drawing.Point(0, 0)
        Me.HBBand1.Name = "HBBand1"
        Me.HBBand1.Size = New System.Drawing.Size(1008, 32)
        Me.HBBand1.TabIndex = 0
        '
        'HGButton12
        '
        Me.HGButton12.BackColor1 = System.Drawing.Color.White
        Me.HGButton12.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton12.BorderHover = True
        Me.HGButton12.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton12.BorderNormal = True
        Me.HGButton12.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton12.Image = CType(resources.GetObject("HGButton12.Image"), System.Drawing.Image)
        Me.HGButton12.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton12.ImageIndex = 41
        Me.HGButton12.ImageString = "CarteVierge"
        Me.HGButton12.Location = New System.Drawing.Point(20, 4)
        Me.HGButton12.Name = "HGButton12"
        Me.HGButton12.Size = New System.Drawing.Size(24, 24)
        Me.HGButton12.TabIndex = 0
        Me.HGButton12.Tag = "C_NOUVEAU"
        Me.HGButton12.ToolTipActive = True
        Me.HGButton12.ToolTipText = "Ouvrir une nouvelle fenêtre CARTE"
        '
        'HGButton11
        '
        Me.HGButton11.BackColor1 = System.Drawing.Color.White
        Me.HGButton11.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton11.BorderHover = True
        Me.HGButton11.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton11.BorderNormal = True
        Me.HGButton11.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton11.Image = CType(resources.GetObject("HGButton11.Image"), System.Drawing.Image)
        Me.HGButton11.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton11.ImageIndex = 42
        Me.HGButton11.ImageString = "Mic"
        Me.HGButton11.Location = New System.Drawing.Point(49, 4)
        Me.HGButton11.Name = "HGButton11"
        Me.HGButton11.Size = New System.Drawing.Size(24, 24)
        Me.HGButton11.TabIndex = 0
        Me.HGButton11.Tag = "C_OUVRIR"
        Me.HGButton11.ToolTipActive = True
        Me.HGButton11.ToolTipText = "Ouvrir une carte .mic"
        '
        'HGButton13
        '
        Me.HGButton13.BackColor1 = System.Drawing.Color.White
        Me.HGButton13.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton13.BorderHover = True
        Me.HGButton13.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton13.BorderNormal = True
        Me.HGButton13.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton13.Image = CType(resources.GetObject("HGButton13.Image"), System.Drawing.Image)
        Me.HGButton13.ImageIndex = 43
        Me.HGButton13.ImageString = "FondCarte"
        Me.HGButton13.Location = New System.Drawing.Point(78, 4)
        Me.HGButton13.Name = "HGButton13"
        Me.HGButton13.Size = New System.Drawing.Size(24, 24)
        Me.HGButton13.TabIndex = 0
        Me.HGButton13.Tag = "C_IMPORTER"
        Me.HGButton13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton13.ToolTipActive = True
        Me.HGButton13.ToolTipText = "Ouvrir un fond de carte"
        '
        'HGButton14
        '
        Me.HGButton14.BackColor1 = System.Drawing.Color.White
        Me.HGButton14.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton14.BorderHover = True
        Me.HGButton14.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton14.BorderNormal = True
        Me.HGButton14.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton14.Image = CType(resources.GetObject("HGButton14.Image"), System.Drawing.Image)
        Me.HGButton14.ImageIndex = 65
        Me.HGButton14.Location = New System.Drawing.Point(107, 4)
        Me.HGButton14.Name = "HGButton14"
        Me.HGButton14.Size = New System.Drawing.Size(24, 24)
        Me.HGButton14.TabIndex = 0
        Me.HGButton14.Tag = "C_VALEUR"
        Me.HGButton14.ToolTipActive = True
        Me.HGButton14.ToolTipText = "Ouvrir un fichier de valeurs"
        '
        'HGButton15
        '
        Me.HGButton15.BackColor1 = System.Drawing.Color.White
        Me.HGButton15.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton15.BorderHover = True
        Me.HGButton15.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton15.BorderNormal = True
        Me.HGButton15.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton15.Image = CType(resources.GetObject("HGButton15.Image"), System.Drawing.Image)
        Me.HGButton15.ImageIndex = 2
        Me.HGButton15.ImageString = "Imprimer"
        Me.HGButton15.Location = New System.Drawing.Point(136, 4)
        Me.HGButton15.Name = "HGButton15"
        Me.HGButton15.Size = New System.Drawing.Size(24, 24)
        Me.HGButton15.TabIndex = 0
        Me.HGButton15.Tag = "C_IMPRIMER"
        Me.HGButton15.ToolTipActive = True
        Me.HGButton15.ToolTipText = "Imprimer carte .mic"
        '
        'HGButton16
        '
        Me.HGButton16.BackColor1 = System.Drawing.Color.White
        Me.HGButton16.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton16.BorderHover = True
        Me.HGButton16.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton16.BorderNormal = True
        Me.HGButton16.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton16.Image = CType(resources.GetObject("HGButton16.Image"), System.Drawing.Image)
        Me.HGButton16.ImageIndex = 20
        Me.HGButton16.ImageString = "Bitmap"
        Me.HGButton16.Location = New System.Drawing.Point(165, 4)
        Me.HGButton16.Name = "HGButton16"
        Me.HGButton16.Size = New System.Drawing.Size(24, 24)
        Me.HGButton16.TabIndex = 0
        Me.HGButton16.Tag = "C_EXPORT"
        Me.HGButton16.ToolTipActive = True
        Me.HGButton16.ToolTipText = "Exporter la carte (Cynorel, Image, raster) ..."
        '
        'HGButton121
        '
        Me.HGButton121.BackColor1 = System.Drawing.Color.White
        Me.HGButton121.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton121.BorderHover = True
        Me.HGButton121.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton121.BorderNormal = True
        Me.HGButton121.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton121.Image = CType(resources.GetObject("HGButton121.Image"), System.Drawing.Image)
        Me.HGButton121.ImageIndex = 61
        Me.HGButton121.ImageString = "Lunettes"
        Me.HGButton121.Location = New System.Drawing.Point(194, 4)
        Me.HGButton121.Name = "HGButton121"
        Me.HGButton121.Size = New System.Drawing.Size(24, 24)
        Me.HGButton121.TabIndex = 14
        Me.HGButton121.Tag = "C_RECHERCHE"
        Me.HGButton121.ToolTipActive = True
        Me.HGButton121.ToolTipText = "Recherche dans les données"
        '
        'HoverGradientButton2
        '
        Me.HoverGradientButton2.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton2.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton2.BorderHover = True
        Me.HoverGradientButton2.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton2.BorderNormal = True
        Me.HoverGradientButton2.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton2.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HoverGradientButton2.ImageIndex = 0
        Me.HoverGradientButton2.ImageString = "Undo"
        Me.HoverGradientButton2.Location = New System.Drawing.Point(223, 4)
        Me.HoverGradientButton2.Name = "HoverGradientButton2"
        Me.HoverGradientButton2.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton2.TabIndex = 16
        Me.HoverGradientButton2.Tag = "C_UNDO"
        Me.HoverGradientButton2.ToolTipActive = True
        Me.HoverGradientButton2.ToolTipText = "Refaire"
        '
        'HoverGradientButton1
        '
        Me.HoverGradientButton1.BackColor1 = System.Drawing.Color.White
        Me.HoverGradientButton1.BackColor2 = System.Drawing.SystemColors.Control
        Me.HoverGradientButton1.BorderHover = True
        Me.HoverGradientButton1.BorderHoverColor = System.Drawing.Color.Red
        Me.HoverGradientButton1.BorderNormal = True
        Me.HoverGradientButton1.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HoverGradientButton1.ImageIndex = 0
        Me.HoverGradientButton1.ImageString = "Redo"
        Me.HoverGradientButton1.Location = New System.Drawing.Point(252, 4)
        Me.HoverGradientButton1.Name = "HoverGradientButton1"
        Me.HoverGradientButton1.Size = New System.Drawing.Size(24, 24)
        Me.HoverGradientButton1.TabIndex = 17
        Me.HoverGradientButton1.Tag = "C_REDO"
        Me.HoverGradientButton1.ToolTipActive = True
        Me.HoverGradientButton1.ToolTipText = "Annuler"
        '
        'HGButton128
        '
        Me.HGButton128.BackColor1 = System.Drawing.SystemColors.ControlDark
        Me.HGButton128.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.HGButton128.BorderHover = True
        Me.HGButton128.BorderHoverColor = System.Drawing.Color.Black
        Me.HGButton128.BorderNormal = True
        Me.HGButton128.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeSeparateur
        Me.HGButton128.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton128.Location = New System.Drawing.Point(281, 4)
        Me.HGButton128.Name = "HGButton128"
        Me.HGButton128.Size = New System.Drawing.Size(8, 24)
        Me.HGButton128.TabIndex = 15
        '
        'HGButton19
        '
        Me.HGButton19.BackColor1 = System.Drawing.Color.White
        Me.HGButton19.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton19.BorderHover = True
        Me.HGButton19.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton19.BorderNormal = True
        Me.HGButton19.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton19.Image = CType(resources.GetObject("HGButton19.Image"), System.Drawing.Image)
        Me.HGButton19.ImageIndex = 39
        Me.HGButton19.Location = New System.Drawing.Point(294, 4)
        Me.HGButton19.Name = "HGButton19"
        Me.HGButton19.Size = New System.Drawing.Size(24, 24)
        Me.HGButton19.TabIndex = 2
        Me.HGButton19.Tag = "C_MEP"
        Me.HGButton19.ToolTipActive = True
        Me.HGButton19.ToolTipText = "Mise en page"
        '
        'HGButton112
        '
        Me.HGButton112.BackColor1 = System.Drawing.Color.White
        Me.HGButton112.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton112.BorderHover = True
        Me.HGButton112.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton112.BorderNormal = True
        Me.HGButton112.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton112.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton112.Image = CType(resources.GetObject("HGButton112.Image"), System.Drawing.Image)
        Me.HGButton112.ImageIndex = 61
        Me.HGButton112.Location = New System.Drawing.Point(323, 4)
        Me.HGButton112.Name = "HGButton112"
        Me.HGButton112.Size = New System.Drawing.Size(24, 24)
        Me.HGButton112.TabIndex = 5
        Me.HGButton112.Tag = "C_CALQUES"
        Me.HGButton112.ToolTipActive = True
        Me.HGButton112.ToolTipText = "Afficher - Masquer les calques"
        '
        'HGButton110
        '
        Me.HGButton110.BackColor1 = System.Drawing.Color.White
        Me.HGButton110.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton110.BorderHover = True
        Me.HGButton110.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton110.BorderNormal = True
        Me.HGButton110.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton110.Image = CType(resources.GetObject("HGButton110.Image"), System.Drawing.Image)
        Me.HGButton110.ImageIndex = 36
        Me.HGButton110.Location = New System.Drawing.Point(352, 4)
        Me.HGButton110.Name = "HGButton110"
        Me.HGButton110.Size = New System.Drawing.Size(24, 24)
        Me.HGButton110.TabIndex = 3
        Me.HGButton110.Tag = "C_BULLES"
        Me.HGButton110.ToolTipActive = True
        Me.HGButton110.ToolTipText = "Infos-bulles"
        '
        'HGButton123
        '
        Me.HGButton123.BackColor1 = System.Drawing.Color.White
        Me.HGButton123.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton123.BorderHover = True
        Me.HGButton123.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton123.BorderNormal = True
        Me.HGButton123.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton123.Image = CType(resources.GetObject("HGButton123.Image"), System.Drawing.Image)
        Me.HGButton123.ImageIndex = 36
        Me.HGButton123.ImageString = "Texte"
        Me.HGButton123.Location = New System.Drawing.Point(381, 4)
        Me.HGButton123.Name = "HGButton123"
        Me.HGButton123.Size = New System.Drawing.Size(24, 24)
        Me.HGButton123.TabIndex = 3
        Me.HGButton123.Tag = "C_TEXTE"
        Me.HGButton123.ToolTipActive = True
        Me.HGButton123.ToolTipText = "Titres"
        '
        'HGButton124
        '
        Me.HGButton124.BackColor1 = System.Drawing.Color.White
        Me.HGButton124.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton124.BorderHover = True
        Me.HGButton124.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton124.BorderNormal = True
        Me.HGButton124.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton124.Image = CType(resources.GetObject("HGButton124.Image"), System.Drawing.Image)
        Me.HGButton124.ImageIndex = 36
        Me.HGButton124.ImageString = "Etiquettes"
        Me.HGButton124.Location = New System.Drawing.Point(410, 4)
        Me.HGButton124.Name = "HGButton124"
        Me.HGButton124.Size = New System.Drawing.Size(24, 24)
        Me.HGButton124.TabIndex = 3
        Me.HGButton124.Tag = "C_ETIQUETTES"
        Me.HGButton124.ToolTipActive = True
        Me.HGButton124.ToolTipText = "Etiquettes"
        '
        'HGButton125
        '
        Me.HGButton125.BackColor1 = System.Drawing.Color.White
        Me.HGButton125.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton125.BorderHover = True
        Me.HGButton125.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton125.BorderNormal = True
        Me.HGButton125.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton125.Image = CType(resources.GetObject("HGButton125.Image"), System.Drawing.Image)
        Me.HGButton125.ImageIndex = 36
        Me.HGButton125.ImageString = "Bordures"
        Me.HGButton125.Location = New System.Drawing.Point(439, 4)
        Me.HGButton125.Name = "HGButton125"
        Me.HGButton125.Size = New System.Drawing.Size(24, 24)
        Me.HGButton125.TabIndex = 3
        Me.HGButton125.Tag = "C_BORDURES"
        Me.HGButton125.ToolTipActive = True
        Me.HGButton125.ToolTipText = "Bordures"
        '
        'HGButton126
        '
        Me.HGButton126.BackColor1 = System.Drawing.Color.White
        Me.HGButton126.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton126.BorderHover = True
        Me.HGButton126.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton126.BorderNormal = True
        Me.HGButton126.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton126.Image = CType(resources.GetObject("HGButton126.Image"), System.Drawing.Image)
        Me.HGButton126.ImageIndex = 36
        Me.HGButton126.ImageString = "FondZones"
        Me.HGButton126.Location = New System.Drawing.Point(468, 4)
        Me.HGButton126.Name = "HGButton126"
        Me.HGButton126.Size = New System.Drawing.Size(24, 24)
        Me.HGButton126.TabIndex = 3
        Me.HGButton126.Tag = "C_FONDZONES"
        Me.HGButton126.ToolTipActive = True
        Me.HGButton126.ToolTipText = "Fonds des objets"
        '
        'HGButton127
        '
        Me.HGButton127.BackColor1 = System.Drawing.Color.White
        Me.HGButton127.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton127.BorderHover = True
        Me.HGButton127.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton127.BorderNormal = True
        Me.HGButton127.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton127.Image = CType(resources.GetObject("HGButton127.Image"), System.Drawing.Image)
        Me.HGButton127.ImageIndex = 36
        Me.HGButton127.ImageString = "Legende"
        Me.HGButton127.Location = New System.Drawing.Point(497, 4)
        Me.HGButton127.Name = "HGButton127"
        Me.HGButton127.Size = New System.Drawing.Size(24, 24)
        Me.HGButton127.TabIndex = 3
        Me.HGButton127.Tag = "C_LEGENDE"
        Me.HGButton127.ToolTipActive = True
        Me.HGButton127.ToolTipText = "Légende"
        '
        'HGButton129
        '
        Me.HGButton129.BackColor1 = System.Drawing.SystemColors.ControlDark
        Me.HGButton129.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.HGButton129.BorderHover = True
        Me.HGButton129.BorderHoverColor = System.Drawing.Color.Black
        Me.HGButton129.BorderNormal = True
        Me.HGButton129.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeSeparateur
        Me.HGButton129.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton129.Location = New System.Drawing.Point(526, 4)
        Me.HGButton129.Name = "HGButton129"
        Me.HGButton129.Size = New System.Drawing.Size(8, 24)
        Me.HGButton129.TabIndex = 15
        '
        'HGButton113
        '
        Me.HGButton113.BackColor1 = System.Drawing.Color.White
        Me.HGButton113.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton113.BorderHover = True
        Me.HGButton113.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton113.BorderNormal = True
        Me.HGButton113.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton113.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton113.Image = CType(resources.GetObject("HGButton113.Image"), System.Drawing.Image)
        Me.HGButton113.ImageIndex = 61
        Me.HGButton113.Location = New System.Drawing.Point(539, 4)
        Me.HGButton113.Name = "HGButton113"
        Me.HGButton113.Size = New System.Drawing.Size(24, 24)
        Me.HGButton113.TabIndex = 6
        Me.HGButton113.Tag = "C_ZOOM"
        Me.HGButton113.ToolTipActive = True
        Me.HGButton113.ToolTipText = "Afficher / Masquer le zoom"
        '
        'HGButton114
        '
        Me.HGButton114.BackColor1 = System.Drawing.Color.White
        Me.HGButton114.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton114.BorderHover = True
        Me.HGButton114.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton114.BorderNormal = True
        Me.HGButton114.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton114.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton114.Image = CType(resources.GetObject("HGButton114.Image"), System.Drawing.Image)
        Me.HGButton114.ImageIndex = 61
        Me.HGButton114.Location = New System.Drawing.Point(568, 4)
        Me.HGButton114.Name = "HGButton114"
        Me.HGButton114.Size = New System.Drawing.Size(24, 24)
        Me.HGButton114.TabIndex = 9
        Me.HGButton114.Tag = "C_ZOOMPLUS"
        Me.HGButton114.ToolTipActive = True
        Me.HGButton114.ToolTipText = "Agrandir"
        '
        'HGButton115
        '
        Me.HGButton115.BackColor1 = System.Drawing.Color.White
        Me.HGButton115.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton115.BorderHover = True
        Me.HGButton115.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton115.BorderNormal = True
        Me.HGButton115.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton115.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton115.Image = CType(resources.GetObject("HGButton115.Image"), System.Drawing.Image)
        Me.HGButton115.ImageIndex = 61
        Me.HGButton115.Location = New System.Drawing.Point(597, 4)
        Me.HGButton115.Name = "HGButton115"
        Me.HGButton115.Size = New System.Drawing.Size(24, 24)
        Me.HGButton115.TabIndex = 8
        Me.HGButton115.Tag = "C_ZOOMMOINS"
        Me.HGButton115.ToolTipActive = True
        Me.HGButton115.ToolTipText = "Réduire"
        '
        'HGButton116
        '
        Me.HGButton116.BackColor1 = System.Drawing.Color.White
        Me.HGButton116.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton116.BorderHover = True
        Me.HGButton116.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton116.BorderNormal = True
        Me.HGButton116.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton116.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton116.Image = CType(resources.GetObject("HGButton116.Image"), System.Drawing.Image)
        Me.HGButton116.ImageIndex = 61
        Me.HGButton116.Location = New System.Drawing.Point(626, 4)
        Me.HGButton116.Name = "HGButton116"
        Me.HGButton116.Size = New System.Drawing.Size(24, 24)
        Me.HGButton116.TabIndex = 7
        Me.HGButton116.Tag = "C_MAIN"
        Me.HGButton116.ToolTipActive = True
        Me.HGButton116.ToolTipText = "Mode Déplacer"
        '
        'HGButton117
        '
        Me.HGButton117.BackColor1 = System.Drawing.Color.White
        Me.HGButton117.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton117.BorderHover = True
        Me.HGButton117.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton117.BorderNormal = True
        Me.HGButton117.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton117.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton117.Image = CType(resources.GetObject("HGButton117.Image"), System.Drawing.Image)
        Me.HGButton117.ImageIndex = 61
        Me.HGButton117.Location = New System.Drawing.Point(655, 4)
        Me.HGButton117.Name = "HGButton117"
        Me.HGButton117.Size = New System.Drawing.Size(24, 24)
        Me.HGButton117.TabIndex = 10
        Me.HGButton117.Tag = "C_NORMAL"
        Me.HGButton117.ToolTipActive = True
        Me.HGButton117.ToolTipText = "Mode normal"
        '
        'HGButton118
        '
        Me.HGButton118.BackColor1 = System.Drawing.Color.White
        Me.HGButton118.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton118.BorderHover = True
        Me.HGButton118.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton118.BorderNormal = True
        Me.HGButton118.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton118.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton118.Image = CType(resources.GetObject("HGButton118.Image"), System.Drawing.Image)
        Me.HGButton118.ImageIndex = 61
        Me.HGButton118.ImageString = "Distance"
        Me.HGButton118.Location = New System.Drawing.Point(684, 4)
        Me.HGButton118.Name = "HGButton118"
        Me.HGButton118.Size = New System.Drawing.Size(24, 24)
        Me.HGButton118.TabIndex = 13
        Me.HGButton118.Tag = "C_DISTANCE"
        Me.HGButton118.ToolTipActive = True
        Me.HGButton118.ToolTipText = "Calcul de distances"
        '
        'HGButton119
        '
        Me.HGButton119.BackColor1 = System.Drawing.Color.White
        Me.HGButton119.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton119.BorderHover = True
        Me.HGButton119.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton119.BorderNormal = True
        Me.HGButton119.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton119.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton119.Image = CType(resources.GetObject("HGButton119.Image"), System.Drawing.Image)
        Me.HGButton119.ImageIndex = 61
        Me.HGButton119.Location = New System.Drawing.Point(713, 4)
        Me.HGButton119.Name = "HGButton119"
        Me.HGButton119.Size = New System.Drawing.Size(24, 24)
        Me.HGButton119.TabIndex = 12
        Me.HGButton119.Tag = "C_RECTSEL"
        Me.HGButton119.ToolTipActive = True
        Me.HGButton119.ToolTipText = "Rectangle de sélection"
        '
        'HGButton120
        '
        Me.HGButton120.BackColor1 = System.Drawing.Color.White
        Me.HGButton120.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton120.BorderHover = True
        Me.HGButton120.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton120.BorderNormal = True
        Me.HGButton120.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton120.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton120.Image = CType(resources.GetObject("HGButton120.Image"), System.Drawing.Image)
        Me.HGButton120.ImageIndex = 61
        Me.HGButton120.Location = New System.Drawing.Point(742, 4)
        Me.HGButton120.Name = "HGButton120"
        Me.HGButton120.Size = New System.Drawing.Size(24, 24)
        Me.HGButton120.TabIndex = 11
        Me.HGButton120.Tag = "C_CERCLESEL"
        Me.HGButton120.ToolTipActive = True
        Me.HGButton120.ToolTipText = "Cercle de sélection"
        '
        'IL16
        '
        Me.IL16.ImageStream = CType(resources.GetObject("IL16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL16.TransparentColor = System.Drawing.Color.Transparent
        Me.IL16.Images.SetKeyName(0, "")
        Me.IL16.Images.SetKeyName(1, "")
        Me.IL16.Images.SetKeyName(2, "")
        Me.IL16.Images.SetKeyName(3, "")
        Me.IL16.Images.SetKeyName(4, "")
        Me.IL16.Images.SetKeyName(5, "")
        Me.IL16.Images.SetKeyName(6, "")
        Me.IL16.Images.SetKeyName(7, "")
        Me.IL16.Images.SetKeyName(8, "")
        Me.IL16.Images.SetKeyName(9, "")
        Me.IL16.Images.SetKeyName(10, "")
        Me.IL16.Images.SetKeyName(11, "")
        Me.IL16.Images.SetKeyName(12, "")
        Me.IL16.Images.SetKeyName(13, "")
        Me.IL16.Images.SetKeyName(14, "")
        Me.IL16.Images.SetKeyName(15, "")
        Me.IL16.Images.SetKeyName(16, "")
        Me.IL16.Images.SetKeyName(17, "")
        Me.IL16.Images.SetKeyName(18, "")
        Me.IL16.Images.SetKeyName(19, "")
        Me.IL16.Images.SetKeyName(20, "")
        Me.IL16.Images.SetKeyName(21, "")
        Me.IL16.Images.SetKeyName(22, "")
        Me.IL16.Images.SetKeyName(23, "")
        Me.IL16.Images.SetKeyName(24, "")
        Me.IL16.Images.SetKeyName(25, "")
        Me.IL16.Images.SetKeyName(26, "")
        Me.IL16.Images.SetKeyName(27, "")
        Me.IL16.Images.SetKeyName(28, "")
        Me.IL16.Images.SetKeyName(29, "")
        Me.IL16.Images.SetKeyName(30, "")
        Me.IL16.Images.SetKeyName(31, "")
        Me.IL16.Images.SetKeyName(32, "")
        Me.IL16.Images.SetKeyName(33, "")
        Me.IL16.Images.SetKeyName(34, "")
        Me.IL16.Images.SetKeyName(35, "")
        Me.IL16.Images.SetKeyName(36, "")
        Me.IL16.Images.SetKeyName(37, "")
        Me.IL16.Images.SetKeyName(38, "")
        Me.IL16.Images.SetKeyName(39, "")
        Me.IL16.Images.SetKeyName(40, "")
        Me.IL16.Images.SetKeyName(41, "")
        Me.IL16.Images.SetKeyName(42, "")
        Me.IL16.Images.SetKeyName(43, "")
        Me.IL16.Images.SetKeyName(44, "")
        Me.IL16.Images.SetKeyName(45, "")
        Me.IL16.Images.SetKeyName(46, "")
        Me.IL16.Images.SetKeyName(47, "")
        Me.IL16.Images.SetKeyName(48, "")
        Me.IL16.Images.SetKeyName(49, "")
        Me.IL16.Images.SetKeyName(50, "")
        Me.IL16.Images.SetKeyName(51, "")
        Me.IL16.Images.SetKeyName(52, "")
        Me.IL16.Images.SetKeyName(53, "")
        Me.IL16.Images.SetKeyName(54, "")
        Me.IL16.Images.SetKeyName(55, "")
        Me.IL16.Images.SetKeyName(56, "")
        Me.IL16.Images.SetKeyName(57, "")
        Me.IL16.Images.SetKeyName(58, "")
        Me.IL16.Images.SetKeyName(59, "")
        Me.IL16.Images.SetKeyName(60, "")
        Me.IL16.Images.SetKeyName(61, "")
        Me.IL16.Images.SetKeyName(62, "")
        Me.IL16.Images.SetKeyName(63, "")
        Me.IL16.Images.SetKeyName(64, "")
        Me.IL16.Images.SetKeyName(65, "")
        Me.IL16.Images.SetKeyName(66, "")
        Me.IL16.Images.SetKeyName(67, "")
        Me.IL16.Images.SetKeyName(68, "")
        Me.IL16.Images.SetKeyName(69, "")
        Me.IL16.Images.SetKeyName(70, "")
        Me.IL16.Images.SetKeyName(71, "")
        Me.IL16.Images.SetKeyName(72, "")
        Me.IL16.Images.SetKeyName(73, "")
        Me.IL16.Images.SetKeyName(74, "")
        Me.IL16.Images.SetKeyName(75, "")
        Me.IL16.Images.SetKeyName(76, "")
        Me.IL16.Images.SetKeyName(77, "")
        Me.IL16.Images.SetKeyName(78, "")
        Me.IL16.Images.SetKeyName(79, "")
        Me.IL16.Images.SetKeyName(80, "")
        Me.IL16.Images.SetKeyName(81, "")
        Me.IL16.Images.SetKeyName(82, "")
        Me.IL16.Images.SetKeyName(83, "")
        Me.IL16.Images.SetKeyName(84, "")
        Me.IL16.Images.SetKeyName(85, "")
        Me.IL16.Images.SetKeyName(86, "")
        Me.IL16.Images.SetKeyName(87, "")
        Me.IL16.Images.SetKeyName(88, "")
        Me.IL16.Images.SetKeyName(89, "")
        Me.IL16.Images.SetKeyName(90, "")
        Me.IL16.Images.SetKeyName(91, "")
        Me.IL16.Images.SetKeyName(92, "")
        Me.IL16.Images.SetKeyName(93, "")
        Me.IL16.Images.SetKeyName(94, "")
        Me.IL16.Images.SetKeyName(95, "")
        Me.IL16.Images.SetKeyName(96, "")
        Me.IL16.Images.SetKeyName(97, "")
        Me.IL16.Images.SetKeyName(98, "")
        Me.IL16.Images.SetKeyName(99, "")
        Me.IL16.Images.SetKeyName(100, "")
        Me.IL16.Images.SetKeyName(101, "")
        Me.IL16.Images.SetKeyName(102, "")
        Me.IL16.Images.SetKeyName(103, "")
        Me.IL16.Images.SetKeyName(104, "")
        Me.IL16.Images.SetKeyName(105, "")
        Me.IL16.Images.SetKeyName(106, "")
        Me.IL16.Images.SetKeyName(107, "")
        Me.IL16.Images.SetKeyName(108, "")
        Me.IL16.Images.SetKeyName(109, "")
        Me.IL16.Images.SetKeyName(110, "")
        Me.IL16.Images.SetKeyName(111, "")
        Me.IL16.Images.SetKeyName(112, "")
        '
        'HBBand2
        '
        Me.HBBand2.AutoArrange = True
        Me.HBBand2.AutoArrangMargin = 20
        Me.HBBand2.BackColor = System.Drawing.Color.Transparent
        Me.HBBand2.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand2.BackColor2 = System.Drawing.Color.White
        Me.HBBand2.Controls.Add(Me.HGButton21)
        Me.HBBand2.Controls.Add(Me.HGButton22)
        Me.HBBand2.Controls.Add(Me.HGButton23)
        Me.HBBand2.Controls.Add(Me.HGButton24)
        Me.HBBand2.Controls.Add(Me.HGButton25)
        Me.HBBand2.Controls.Add(Me.HGButton26)
        Me.HBBand2.Controls.Add(Me.HGButton27)
        Me.HBBand2.Controls.Add(Me.HGButton28)
        Me.HBBand2.Controls.Add(Me.HGButton29)
        Me.HBBand2.Controls.Add(Me.HGButton210)
        Me.HBBand2.Controls.Add(Me.HGButton211)
        Me.HBBand2.Controls.Add(Me.HGButton212)
        Me.HBBand2.Controls.Add(Me.HGButton213)
        Me.HBBand2.Controls.Add(Me.HGButton214)
        Me.HBBand2.ImageList = Me.IL16
        Me.HBBand2.Location = New System.Drawing.Point(0, 0)
        Me.HBBand2.Name = "HBBand2"
        Me.HBBand2.Size = New System.Drawing.Size(840, 32)
        Me.HBBand2.TabIndex = 0
        '
        'HGButton21
        '
        Me.HGButton21.BackColor1 = System.Drawing.Color.White
        Me.HGButton21.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton21.BorderHover = True
        Me.HGButton21.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton21.BorderNormal = True
        Me.HGButton21.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton21.Image = CType(resources.GetObject("HGButton21.Image"), System.Drawing.Image)
        Me.HGButton21.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton21.ImageIndex = 0
        Me.HGButton21.ImageString = "Mat"
        Me.HGButton21.Location = New System.Drawing.Point(20, 4)
        Me.HGButton21.Name = "HGButton21"
        Me.HGButton21.Size = New System.Drawing.Size(24, 24)
        Me.HGButton21.TabIndex = 0
        Me.HGButton21.Tag = "PGM_OUVRIR"
        Me.HGButton21.ToolTipActive = True
        Me.HGButton21.ToolTipText = "Ouvrir un programme"
        '
        'HGButton22
        '
        Me.HGButton22.BackColor1 = System.Drawing.Color.White
        Me.HGButton22.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton22.BorderHover = True
        Me.HGButton22.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton22.BorderNormal = True
        Me.HGButton22.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton22.Image = CType(resources.GetObject("HGButton22.Image"), System.Drawing.Image)
        Me.HGButton22.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton22.ImageIndex = 41
        Me.HGButton22.Location = New System.Drawing.Point(49, 4)
        Me.HGButton22.Name = "HGButton22"
        Me.HGButton22.Size = New System.Drawing.Size(24, 24)
        Me.HGButton22.TabIndex = 0
        Me.HGButton22.Tag = "PGM_NOUVEAU"
        Me.HGButton22.ToolTipActive = True
        Me.HGButton22.ToolTipText = "Ouvrir une nouvelle fenêtre PGM"
        '
        'HGButton23
        '
        Me.HGButton23.BackColor1 = System.Drawing.Color.White
        Me.HGButton23.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton23.BorderHover = True
        Me.HGButton23.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton23.BorderNormal = True
        Me.HGButton23.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton23.Image = CType(resources.GetObject("HGButton23.Image"), System.Drawing.Image)
        Me.HGButton23.ImageIndex = 2
        Me.HGButton23.ImageString = "Disquette"
        Me.HGButton23.Location = New System.Drawing.Point(78, 4)
        Me.HGButton23.Name = "HGButton23"
        Me.HGButton23.Size = New System.Drawing.Size(24, 24)
        Me.HGButton23.TabIndex = 0
        Me.HGButton23.Tag = "PGM_SAUVER"
        Me.HGButton23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton23.ToolTipActive = True
        Me.HGButton23.ToolTipText = "Sauver le programme"
        '
        'HGButton24
        '
        Me.HGButton24.BackColor1 = System.Drawing.Color.White
        Me.HGButton24.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton24.BorderHover = True
        Me.HGButton24.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton24.BorderNormal = True
        Me.HGButton24.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton24.Image = CType(resources.GetObject("HGButton24.Image"), System.Drawing.Image)
        Me.HGButton24.ImageIndex = 4
        Me.HGButton24.ImageString = "Lecture"
        Me.HGButton24.Location = New System.Drawing.Point(107, 4)
        Me.HGButton24.Name = "HGButton24"
        Me.HGButton24.Size = New System.Drawing.Size(24, 24)
        Me.HGButton24.TabIndex = 0
        Me.HGButton24.Tag = "PGM_EXECUTER"
        Me.HGButton24.ToolTipActive = True
        Me.HGButton24.ToolTipText = "Exécuter"
        '
        'HGButton25
        '
        Me.HGButton25.BackColor1 = System.Drawing.Color.White
        Me.HGButton25.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton25.BorderHover = True
        Me.HGButton25.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton25.BorderNormal = True
        Me.HGButton25.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton25.Image = CType(resources.GetObject("HGButton25.Image"), System.Drawing.Image)
        Me.HGButton25.ImageIndex = 3
        Me.HGButton25.Location = New System.Drawing.Point(136, 4)
        Me.HGButton25.Name = "HGButton25"
        Me.HGButton25.Size = New System.Drawing.Size(24, 24)
        Me.HGButton25.TabIndex = 0
        Me.HGButton25.Tag = "PGM_IMPRIMER"
        Me.HGButton25.ToolTipActive = True
        Me.HGButton25.ToolTipText = "Imprimer"
        '
        'HGButton26
        '
        Me.HGButton26.BackColor1 = System.Drawing.Color.White
        Me.HGButton26.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton26.BorderHover = True
        Me.HGButton26.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton26.BorderNormal = True
        Me.HGButton26.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton26.Image = CType(resources.GetObject("HGButton26.Image"), System.Drawing.Image)
        Me.HGButton26.ImageIndex = 40
        Me.HGButton26.ImageString = "TableAttributs"
        Me.HGButton26.Location = New System.Drawing.Point(165, 4)
        Me.HGButton26.Name = "HGButton26"
        Me.HGButton26.Size = New System.Drawing.Size(24, 24)
        Me.HGButton26.TabIndex = 0
        Me.HGButton26.Tag = "PGM_OUVRIRTABLE"
        Me.HGButton26.ToolTipActive = True
        Me.HGButton26.ToolTipText = "Ouvrir une table .selrazo"
        '
        'HGButton27
        '
        Me.HGButton27.BackColor1 = System.Drawing.Color.White
        Me.HGButton27.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton27.BorderHover = True
        Me.HGButton27.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton27.BorderNormal = True
        Me.HGButton27.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton27.Image = CType(resources.GetObject("HGButton27.Image"), System.Drawing.Image)
        Me.HGButton27.ImageIndex = 34
        Me.HGButton27.ImageString = "Undo"
        Me.HGButton27.Location = New System.Drawing.Point(194, 4)
        Me.HGButton27.Name = "HGButton27"
        Me.HGButton27.Size = New System.Drawing.Size(24, 24)
        Me.HGButton27.TabIndex = 0
        Me.HGButton27.Tag = "PGM_ANNULER"
        Me.HGButton27.ToolTipActive = True
        Me.HGButton27.ToolTipText = "Annuler"
        '
        'HGButton28
        '
        Me.HGButton28.BackColor1 = System.Drawing.Color.White
        Me.HGButton28.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton28.BorderHover = True
        Me.HGButton28.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton28.BorderNormal = True
        Me.HGButton28.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton28.Image = CType(resources.GetObject("HGButton28.Image"), System.Drawing.Image)
        Me.HGButton28.ImageIndex = 35
        Me.HGButton28.ImageString = "Redo"
        Me.HGButton28.Location = New System.Drawing.Point(223, 4)
        Me.HGButton28.Name = "HGButton28"
        Me.HGButton28.Size = New System.Drawing.Size(24, 24)
        Me.HGButton28.TabIndex = 1
        Me.HGButton28.Tag = "PGM_REFAIRE"
        Me.HGButton28.ToolTipActive = True
        Me.HGButton28.ToolTipText = "refaire"
        '
        'HGButton29
        '
        Me.HGButton29.BackColor1 = System.Drawing.Color.White
        Me.HGButton29.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton29.BorderHover = True
        Me.HGButton29.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton29.BorderNormal = True
        Me.HGButton29.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton29.Image = CType(resources.GetObject("HGButton29.Image"), System.Drawing.Image)
        Me.HGButton29.ImageIndex = 14
        Me.HGButton29.Location = New System.Drawing.Point(252, 4)
        Me.HGButton29.Name = "HGButton29"
        Me.HGButton29.Size = New System.Drawing.Size(24, 24)
        Me.HGButton29.TabIndex = 2
        Me.HGButton29.Tag = "PGM_COUPER"
        Me.HGButton29.ToolTipActive = True
        Me.HGButton29.ToolTipText = "Couper"
        '
        'HGButton210
        '
        Me.HGButton210.BackColor1 = System.Drawing.Color.White
        Me.HGButton210.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton210.BorderHover = True
        Me.HGButton210.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton210.BorderNormal = True
        Me.HGButton210.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton210.Image = CType(resources.GetObject("HGButton210.Image"), System.Drawing.Image)
        Me.HGButton210.ImageIndex = 8
        Me.HGButton210.ImageString = "Copier"
        Me.HGButton210.Location = New System.Drawing.Point(281, 4)
        Me.HGButton210.Name = "HGButton210"
        Me.HGButton210.Size = New System.Drawing.Size(24, 24)
        Me.HGButton210.TabIndex = 3
        Me.HGButton210.Tag = "PGM_COPIER"
        Me.HGButton210.ToolTipActive = True
        Me.HGButton210.ToolTipText = "Copier"
        '
        'HGButton211
        '
        Me.HGButton211.BackColor1 = System.Drawing.Color.White
        Me.HGButton211.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton211.BorderHover = True
        Me.HGButton211.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton211.BorderNormal = True
        Me.HGButton211.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton211.Image = CType(resources.GetObject("HGButton211.Image"), System.Drawing.Image)
        Me.HGButton211.ImageIndex = 9
        Me.HGButton211.Location = New System.Drawing.Point(310, 4)
        Me.HGButton211.Name = "HGButton211"
        Me.HGButton211.Size = New System.Drawing.Size(24, 24)
        Me.HGButton211.TabIndex = 4
        Me.HGButton211.Tag = "PGM_COLLER"
        Me.HGButton211.ToolTipActive = True
        Me.HGButton211.ToolTipText = "Coller"
        '
        'HGButton212
        '
        Me.HGButton212.BackColor1 = System.Drawing.Color.White
        Me.HGButton212.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton212.BorderHover = True
        Me.HGButton212.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton212.BorderNormal = True
        Me.HGButton212.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton212.Image = CType(resources.GetObject("HGButton212.Image"), System.Drawing.Image)
        Me.HGButton212.ImageIndex = 10
        Me.HGButton212.ImageString = "SchemaCouleurs"
        Me.HGButton212.Location = New System.Drawing.Point(339, 4)
        Me.HGButton212.Name = "HGButton212"
        Me.HGButton212.Size = New System.Drawing.Size(24, 24)
        Me.HGButton212.TabIndex = 6
        Me.HGButton212.Tag = "PGM_COLORIER"
        Me.HGButton212.ToolTipActive = True
        Me.HGButton212.ToolTipText = "Colorier"
        '
        'HGButton213
        '
        Me.HGButton213.BackColor1 = System.Drawing.Color.White
        Me.HGButton213.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton213.BorderHover = True
        Me.HGButton213.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton213.BorderNormal = True
        Me.HGButton213.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton213.Image = CType(resources.GetObject("HGButton213.Image"), System.Drawing.Image)
        Me.HGButton213.ImageIndex = 13
        Me.HGButton213.ImageString = "Automatisation"
        Me.HGButton213.Location = New System.Drawing.Point(368, 4)
        Me.HGButton213.Name = "HGButton213"
        Me.HGButton213.Size = New System.Drawing.Size(24, 24)
        Me.HGButton213.TabIndex = 5
        Me.HGButton213.Tag = "PGM_OPTIONS"
        Me.HGButton213.ToolTipActive = True
        Me.HGButton213.ToolTipText = "Options"
        '
        'HGButton214
        '
        Me.HGButton214.BackColor1 = System.Drawing.Color.White
        Me.HGButton214.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton214.BorderHover = True
        Me.HGButton214.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton214.BorderNormal = True
        Me.HGButton214.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton214.Image = Nothing
        Me.HGButton214.ImageIndex = 13
        Me.HGButton214.ImageString = "ValiderVert"
        Me.HGButton214.Location = New System.Drawing.Point(368, 4)
        Me.HGButton214.Name = "HGButton214"
        Me.HGButton214.Size = New System.Drawing.Size(24, 24)
        Me.HGButton214.TabIndex = 5
        Me.HGButton214.Tag = "PGM_ACTIVER"
        Me.HGButton214.ToolTipActive = True
        Me.HGButton214.ToolTipText = "Activer l'aide et la colorisation"
        '
        'ToolBarXP6
        '
        Me.ToolBarXP6.BackColor1 = System.Drawing.SystemColors.Control
        Me.ToolBarXP6.BackColor2 = System.Drawing.Color.White
        Me.ToolBarXP6.Controls.Add(Me.HBBand6)
        Me.ToolBarXP6.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBarXP6.Gradient = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolBarXP6.Location = New System.Drawing.Point(0, 160)
        Me.ToolBarXP6.Name = "ToolBarXP6"
        Me.ToolBarXP6.Size = New System.Drawing.Size(1008, 32)
        Me.ToolBarXP6.TabIndex = 19
        Me.ToolBarXP6.Text = "GradientPanelXP6"
        Me.ToolBarXP6.Visible = False
        '
        'HBBand6
        '
        Me.HBBand6.AutoArrange = True
        Me.HBBand6.AutoArrangMargin = 20
        Me.HBBand6.BackColor = System.Drawing.Color.Transparent
        Me.HBBand6.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand6.BackColor2 = System.Drawing.Color.White
        Me.HBBand6.Controls.Add(Me.HGButton61)
        Me.HBBand6.Controls.Add(Me.HGButton62)
        Me.HBBand6.Controls.Add(Me.HGButton613)
        Me.HBBand6.Controls.Add(Me.HGButton63)
        Me.HBBand6.Controls.Add(Me.HGButton64)
        Me.HBBand6.Controls.Add(Me.HGButton65)
        Me.HBBand6.Controls.Add(Me.HGButton66)
        Me.HBBand6.Controls.Add(Me.HGButton67)
        Me.HBBand6.Controls.Add(Me.HGButton68)
        Me.HBBand6.Controls.Add(Me.HGButton69)
        Me.HBBand6.Controls.Add(Me.HGButton610)
        Me.HBBand6.Controls.Add(Me.HGButton611)
        Me.HBBand6.Controls.Add(Me.HGButton612)
        Me.HBBand6.ImageList = Me.IL16
        Me.HBBand6.Location = New System.Drawing.Point(0, 0)
        Me.HBBand6.Name = "HBBand6"
        Me.HBBand6.Size = New System.Drawing.Size(840, 32)
        Me.HBBand6.TabIndex = 0
        '
        'HGButton61
        '
        Me.HGButton61.BackColor1 = System.Drawing.Color.White
        Me.HGButton61.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton61.BorderHover = True
        Me.HGButton61.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton61.BorderNormal = True
        Me.HGButton61.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton61.Image = CType(resources.GetObject("HGButton61.Image"), System.Drawing.Image)
        Me.HGButton61.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton61.ImageIndex = 89
        Me.HGButton61.Location = New System.Drawing.Point(20, 4)
        Me.HGButton61.Name = "HGButton61"
        Me.HGButton61.Size = New System.Drawing.Size(24, 24)
        Me.HGButton61.TabIndex = 0
        Me.HGButton61.Tag = "PROJ_OPEN"
        Me.HGButton61.ToolTipActive = True
        Me.HGButton61.ToolTipText = "Ouvrir un projet"
        '
        'HGButton62
        '
        Me.HGButton62.BackColor1 = System.Drawing.Color.White
        Me.HGButton62.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton62.BorderHover = True
        Me.HGButton62.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton62.BorderNormal = True
        Me.HGButton62.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton62.Image = CType(resources.GetObject("HGButton62.Image"), System.Drawing.Image)
        Me.HGButton62.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton62.ImageIndex = 1
        Me.HGButton62.Location = New System.Drawing.Point(49, 4)
        Me.HGButton62.Name = "HGButton62"
        Me.HGButton62.Size = New System.Drawing.Size(24, 24)
        Me.HGButton62.TabIndex = 0
        Me.HGButton62.Tag = "PROJ_NEW"
        Me.HGButton62.ToolTipActive = True
        Me.HGButton62.ToolTipText = "Nouveau projet"
        '
        'HGButton613
        '
        Me.HGButton613.BackColor1 = System.Drawing.Color.White
        Me.HGButton613.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton613.BorderHover = True
        Me.HGButton613.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton613.BorderNormal = True
        Me.HGButton613.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton613.Image = CType(resources.GetObject("HGButton613.Image"), System.Drawing.Image)
        Me.HGButton613.ImageIndex = 2
        Me.HGButton613.ImageString = "Disquette"
        Me.HGButton613.Location = New System.Drawing.Point(78, 4)
        Me.HGButton613.Name = "HGButton613"
        Me.HGButton613.Size = New System.Drawing.Size(24, 24)
        Me.HGButton613.TabIndex = 0
        Me.HGButton613.Tag = "PROJ_SAVE"
        Me.HGButton613.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton613.ToolTipActive = True
        Me.HGButton613.ToolTipText = "Enregistrer"
        '
        'HGButton63
        '
        Me.HGButton63.BackColor1 = System.Drawing.Color.White
        Me.HGButton63.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton63.BorderHover = True
        Me.HGButton63.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton63.BorderNormal = True
        Me.HGButton63.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton63.Image = CType(resources.GetObject("HGButton63.Image"), System.Drawing.Image)
        Me.HGButton63.ImageIndex = 3
        Me.HGButton63.Location = New System.Drawing.Point(107, 4)
        Me.HGButton63.Name = "HGButton63"
        Me.HGButton63.Size = New System.Drawing.Size(24, 24)
        Me.HGButton63.TabIndex = 0
        Me.HGButton63.Tag = "PROJ_PRINT"
        Me.HGButton63.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton63.ToolTipActive = True
        Me.HGButton63.ToolTipText = "Imprimer"
        '
        'HGButton64
        '
        Me.HGButton64.BackColor1 = System.Drawing.Color.White
        Me.HGButton64.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton64.BorderHover = True
        Me.HGButton64.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton64.BorderNormal = True
        Me.HGButton64.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton64.Image = CType(resources.GetObject("HGButton64.Image"), System.Drawing.Image)
        Me.HGButton64.ImageIndex = 0
        Me.HGButton64.ImageString = "Mat"
        Me.HGButton64.Location = New System.Drawing.Point(136, 4)
        Me.HGButton64.Name = "HGButton64"
        Me.HGButton64.Size = New System.Drawing.Size(24, 24)
        Me.HGButton64.TabIndex = 0
        Me.HGButton64.Tag = "PROJ_CODE"
        Me.HGButton64.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton64.ToolTipActive = True
        Me.HGButton64.ToolTipText = "Générer la syntaxe"
        '
        'HGButton65
        '
        Me.HGButton65.BackColor1 = System.Drawing.Color.White
        Me.HGButton65.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton65.BorderHover = True
        Me.HGButton65.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton65.BorderNormal = True
        Me.HGButton65.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton65.Image = CType(resources.GetObject("HGButton65.Image"), System.Drawing.Image)
        Me.HGButton65.ImageIndex = 16
        Me.HGButton65.ImageString = "ValiderVert"
        Me.HGButton65.Location = New System.Drawing.Point(165, 4)
        Me.HGButton65.Name = "HGButton65"
        Me.HGButton65.Size = New System.Drawing.Size(24, 24)
        Me.HGButton65.TabIndex = 0
        Me.HGButton65.Tag = "PROJ_VALIDE"
        Me.HGButton65.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton65.ToolTipActive = True
        Me.HGButton65.ToolTipText = "Valider"
        '
        'HGButton66
        '
        Me.HGButton66.BackColor1 = System.Drawing.Color.White
        Me.HGButton66.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton66.BorderHover = True
        Me.HGButton66.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton66.BorderNormal = True
        Me.HGButton66.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton66.Image = CType(resources.GetObject("HGButton66.Image"), System.Drawing.Image)
        Me.HGButton66.ImageIndex = 4
        Me.HGButton66.ImageString = "Lecture"
        Me.HGButton66.Location = New System.Drawing.Point(194, 4)
        Me.HGButton66.Name = "HGButton66"
        Me.HGButton66.Size = New System.Drawing.Size(24, 24)
        Me.HGButton66.TabIndex = 0
        Me.HGButton66.Tag = "PROJ_SUBMIT"
        Me.HGButton66.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton66.ToolTipActive = True
        Me.HGButton66.ToolTipText = "Exécuter"
        '
        'HGButton67
        '
        Me.HGButton67.BackColor1 = System.Drawing.Color.White
        Me.HGButton67.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton67.BorderHover = True
        Me.HGButton67.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton67.BorderNormal = True
        Me.HGButton67.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton67.Image = CType(resources.GetObject("HGButton67.Image"), System.Drawing.Image)
        Me.HGButton67.ImageIndex = 55
        Me.HGButton67.ImageString = "Bitmap"
        Me.HGButton67.Location = New System.Drawing.Point(223, 4)
        Me.HGButton67.Name = "HGButton67"
        Me.HGButton67.Size = New System.Drawing.Size(24, 24)
        Me.HGButton67.TabIndex = 0
        Me.HGButton67.Tag = "PROJ_ICONES"
        Me.HGButton67.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton67.ToolTipActive = True
        Me.HGButton67.ToolTipText = "Taille des icônes"
        '
        'HGButton68
        '
        Me.HGButton68.BackColor1 = System.Drawing.Color.White
        Me.HGButton68.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton68.BorderHover = True
        Me.HGButton68.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton68.BorderNormal = True
        Me.HGButton68.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton68.Image = CType(resources.GetObject("HGButton68.Image"), System.Drawing.Image)
        Me.HGButton68.ImageIndex = 55
        Me.HGButton68.ImageString = "Texte"
        Me.HGButton68.Location = New System.Drawing.Point(252, 4)
        Me.HGButton68.Name = "HGButton68"
        Me.HGButton68.Size = New System.Drawing.Size(24, 24)
        Me.HGButton68.TabIndex = 0
        Me.HGButton68.Tag = "PROJ_POLICE"
        Me.HGButton68.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton68.ToolTipActive = True
        Me.HGButton68.ToolTipText = "Police"
        '
        'HGButton69
        '
        Me.HGButton69.BackColor1 = System.Drawing.Color.White
        Me.HGButton69.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton69.BorderHover = True
        Me.HGButton69.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton69.BorderNormal = True
        Me.HGButton69.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton69.Image = CType(resources.GetObject("HGButton69.Image"), System.Drawing.Image)
        Me.HGButton69.ImageIndex = 55
        Me.HGButton69.ImageString = "Grille"
        Me.HGButton69.Location = New System.Drawing.Point(281, 4)
        Me.HGButton69.Name = "HGButton69"
        Me.HGButton69.Size = New System.Drawing.Size(24, 24)
        Me.HGButton69.TabIndex = 0
        Me.HGButton69.Tag = "PROJ_GRILLE"
        Me.HGButton69.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton69.ToolTipActive = True
        Me.HGButton69.ToolTipText = "Grille"
        '
        'HGButton610
        '
        Me.HGButton610.BackColor1 = System.Drawing.Color.White
        Me.HGButton610.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton610.BorderHover = True
        Me.HGButton610.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton610.BorderNormal = True
        Me.HGButton610.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton610.Image = CType(resources.GetObject("HGButton610.Image"), System.Drawing.Image)
        Me.HGButton610.ImageIndex = 55
        Me.HGButton610.ImageString = "Automatisation"
        Me.HGButton610.Location = New System.Drawing.Point(310, 4)
        Me.HGButton610.Name = "HGButton610"
        Me.HGButton610.Size = New System.Drawing.Size(24, 24)
        Me.HGButton610.TabIndex = 0
        Me.HGButton610.Tag = "PROJ_PARAMS"
        Me.HGButton610.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton610.ToolTipActive = True
        Me.HGButton610.ToolTipText = "Paramètres"
        '
        'HGButton611
        '
        Me.HGButton611.BackColor1 = System.Drawing.Color.White
        Me.HGButton611.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton611.BorderHover = True
        Me.HGButton611.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton611.BorderNormal = True
        Me.HGButton611.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton611.Image = CType(resources.GetObject("HGButton611.Image"), System.Drawing.Image)
        Me.HGButton611.ImageIndex = 76
        Me.HGButton611.ImageString = "LoupePlus"
        Me.HGButton611.Location = New System.Drawing.Point(339, 4)
        Me.HGButton611.Name = "HGButton611"
        Me.HGButton611.Size = New System.Drawing.Size(24, 24)
        Me.HGButton611.TabIndex = 0
        Me.HGButton611.Tag = "PROJ_ZOOMPLUS"
        Me.HGButton611.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton611.ToolTipActive = True
        Me.HGButton611.ToolTipText = "Zoom +"
        '
        'HGButton612
        '
        Me.HGButton612.BackColor1 = System.Drawing.Color.White
        Me.HGButton612.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton612.BorderHover = True
        Me.HGButton612.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton612.BorderNormal = True
        Me.HGButton612.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton612.Image = CType(resources.GetObject("HGButton612.Image"), System.Drawing.Image)
        Me.HGButton612.ImageIndex = 77
        Me.HGButton612.ImageString = "LoupeMoins"
        Me.HGButton612.Location = New System.Drawing.Point(368, 4)
        Me.HGButton612.Name = "HGButton612"
        Me.HGButton612.Size = New System.Drawing.Size(24, 24)
        Me.HGButton612.TabIndex = 0
        Me.HGButton612.Tag = "PROJ_ZOOMMOINS"
        Me.HGButton612.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton612.ToolTipActive = True
        Me.HGButton612.ToolTipText = "Zoom -"
        '
        'ToolBarXP1
        '
        Me.ToolBarXP1.BackColor1 = System.Drawing.SystemColors.Control
        Me.ToolBarXP1.BackColor2 = System.Drawing.Color.White
        Me.ToolBarXP1.Controls.Add(Me.HBBand1)
        Me.ToolBarXP1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBarXP1.Gradient = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolBarXP1.Location = New System.Drawing.Point(0, 96)
        Me.ToolBarXP1.Name = "ToolBarXP1"
        Me.ToolBarXP1.Size = New System.Drawing.Size(1008, 32)
        Me.ToolBarXP1.TabIndex = 0
        Me.ToolBarXP1.Text = "ToolBarXP1"
        '
        'ToolBarXP2
        '
        Me.ToolBarXP2.BackColor1 = System.Drawing.SystemColors.Control
        Me.ToolBarXP2.BackColor2 = System.Drawing.Color.White
        Me.ToolBarXP2.Controls.Add(Me.HBBand2)
        Me.ToolBarXP2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBarXP2.Gradient = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolBarXP2.Location = New System.Drawing.Point(0, 128)
        Me.ToolBarXP2.Name = "ToolBarXP2"
        Me.ToolBarXP2.Size = New System.Drawing.Size(1008, 32)
        Me.ToolBarXP2.TabIndex = 0
        Me.ToolBarXP2.Text = "ToolBarXP2"
        Me.ToolBarXP2.Visible = False
        '
        'SplitterCalque
        '
        Me.SplitterCalque.ColorItem = System.Drawing.Color.Black
        Me.SplitterCalque.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitterCalque.Location = New System.Drawing.Point(0, 400)
        Me.SplitterCalque.Name = "SplitterCalque"
        Me.SplitterCalque.Orientation = SELRAZO.Windows.Forms.MySplitterHorizontal.Oriente.Haut
        Me.SplitterCalque.Size = New System.Drawing.Size(171, 8)
        Me.SplitterCalque.TabIndex = 9
        Me.SplitterCalque.TabStop = False
        '
        'TabControl3
        '
        Me.TabControl3.Controls.Add(Me.TabPage20)
        Me.TabControl3.Location = New System.Drawing.Point(0, 20)
        Me.TabControl3.Multiline = True
        Me.TabControl3.Name = "TabControl3"
        Me.TabControl3.SelectedIndex = 0
        Me.TabControl3.Size = New System.Drawing.Size(196, 616)
        Me.TabControl3.TabIndex = 13
        '
        'TabPage20
        '
        Me.TabPage20.AutoScroll = True
        Me.TabPage20.Controls.Add(Me.Explo)
        Me.TabPage20.Location = New System.Drawing.Point(4, 22)
        Me.TabPage20.Name = "TabPage20"
        Me.TabPage20.Size = New System.Drawing.Size(188, 590)
        Me.TabPage20.TabIndex = 0
        Me.TabPage20.Text = "Explorateur"
        '
        'Explo
        '
        Me.Explo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Explo.Location = New System.Drawing.Point(0, 0)
        Me.Explo.Name = "Explo"
        Me.Explo.Size = New System.Drawing.Size(188, 590)
        Me.Explo.TabIndex = 12
        Me.Explo.TypeExplo = Cynorel.Formes.Explo.ExploType.Complet
        '
        'PanelCalque
        '
        Me.PanelCalque.DimensionMax = 200
        Me.PanelCalque.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelCalque.Epingle = False
        Me.PanelCalque.Flottant = True
        Me.PanelCalque.SplitterDock = System.Windows.Forms.DockStyle.Left
        Me.PanelCalque.ImageString = "Calques"
        Me.PanelCalque.Location = New System.Drawing.Point(0, 600)
        Me.PanelCalque.Name = "PanelCalque"
        Me.PanelCalque.Size = New System.Drawing.Size(208, 600)
        Me.PanelCalque.TabIndex = 24
        Me.PanelCalque.Text = "Calques"
        Me.PanelCalque.Visible = False
        '
        'CalquesControl
        '
        Me.CalquesControl.AutoScroll = True
        Me.CalquesControl.BackColor = System.Drawing.Color.White
        Me.CalquesControl.CC = Nothing
        Me.CalquesControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CalquesControl.Location = New System.Drawing.Point(0, 20)
        Me.CalquesControl.Name = "CalquesControl"
        Me.CalquesControl.Size = New System.Drawing.Size(196, 300)
        Me.CalquesControl.TabIndex = 8
        '
        'TabPage22
        '
        Me.TabPage22.AutoScroll = True
        Me.TabPage22.Controls.Add(Me.ZoomControl)
        Me.TabPage22.Controls.Add(Me.SplitterCalque)
        Me.TabPage22.Controls.Add(Me.ProjectionsControl)
        Me.TabPage22.Location = New System.Drawing.Point(4, 40)
        Me.TabPage22.Name = "TabPage22"
        Me.TabPage22.Size = New System.Drawing.Size(188, 34)
        Me.TabPage22.TabIndex = 0
        Me.TabPage22.Text = "Zoom et projections"
        '
        'ZoomControl
        '
        Me.ZoomControl.AutoScroll = True
        Me.ZoomControl.BackColor = System.Drawing.Color.White
        Me.ZoomControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ZoomControl.Location = New System.Drawing.Point(0, 408)
        Me.ZoomControl.Name = "ZoomControl"
        Me.ZoomControl.Size = New System.Drawing.Size(171, 0)
        Me.ZoomControl.TabIndex = 10
        '
        'ProjectionsControl
        '
        Me.ProjectionsControl.AutoScroll = True
        Me.ProjectionsControl.BackColor = System.Drawing.Color.White
        Me.ProjectionsControl.Dock = System.Windows.Forms.DockStyle.Top
        Me.ProjectionsControl.Location = New System.Drawing.Point(0, 0)
        Me.ProjectionsControl.Name = "ProjectionsControl"
        Me.ProjectionsControl.Size = New System.Drawing.Size(171, 400)
        Me.ProjectionsControl.TabIndex = 8
        '
        'TabPage27
        '
        Me.TabPage27.AutoScroll = True
        Me.TabPage27.Controls.Add(Me.OutilsProjetControl)
        Me.TabPage27.Location = New System.Drawing.Point(4, 40)
        Me.TabPage27.Name = "TabPage27"
        Me.TabPage27.Size = New System.Drawing.Size(188, 34)
        Me.TabPage27.TabIndex = 0
        Me.TabPage27.Text = "Projet"
        '
        'OutilsProjetControl
        '
        Me.OutilsProjetControl.AutoScroll = True
        Me.OutilsProjetControl.BackColor = System.Drawing.SystemColors.Control
        Me.OutilsProjetControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OutilsProjetControl.Location = New System.Drawing.Point(0, 0)
        Me.OutilsProjetControl.Name = "OutilsProjetControl"
        Me.OutilsProjetControl.Size = New System.Drawing.Size(171, 400)
        Me.OutilsProjetControl.TabIndex = 8
        '
        'TabPage26
        '
        Me.TabPage26.AutoScroll = True
        Me.TabPage26.Controls.Add(Me.TraceInfoControl)
        Me.TabPage26.Location = New System.Drawing.Point(4, 40)
        Me.TabPage26.Name = "TabPage26"
        Me.TabPage26.Size = New System.Drawing.Size(188, 34)
        Me.TabPage26.TabIndex = 0
        Me.TabPage26.Text = "Infos trace"
        '
        'TraceInfoControl
        '
        Me.TraceInfoControl.AutoScroll = True
        Me.TraceInfoControl.BackColor = System.Drawing.SystemColors.Control
        Me.TraceInfoControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TraceInfoControl.Location = New System.Drawing.Point(0, 0)
        Me.TraceInfoControl.Name = "TraceInfoControl"
        Me.TraceInfoControl.Size = New System.Drawing.Size(171, 400)
        Me.TraceInfoControl.TabIndex = 8
        '
        'TabPage23
        '
        Me.TabPage23.AutoScroll = True
        Me.TabPage23.Controls.Add(Me.ClipBoardControl)
        Me.TabPage23.Location = New System.Drawing.Point(4, 40)
        Me.TabPage23.Name = "TabPage23"
        Me.TabPage23.Size = New System.Drawing.Size(188, 34)
        Me.TabPage23.TabIndex = 0
        Me.TabPage23.Text = "Presse-Papier"
        '
        'ClipBoardControl
        '
        Me.ClipBoardControl.AutoScroll = True
        Me.ClipBoardControl.BackColor = System.Drawing.Color.White
        Me.ClipBoardControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ClipBoardControl.Location = New System.Drawing.Point(0, 20)
        Me.ClipBoardControl.Name = "ClipBoardControl"
        Me.ClipBoardControl.Size = New System.Drawing.Size(196, 300)
        Me.ClipBoardControl.TabIndex = 8
        '
        'TabPage24
        '
        Me.TabPage24.AutoScroll = True
        Me.TabPage24.Controls.Add(Me.GraphToolControl)
        Me.TabPage24.Location = New System.Drawing.Point(4, 22)
        Me.TabPage24.Name = "TabPage24"
        Me.TabPage24.Size = New System.Drawing.Size(188, 590)
        Me.TabPage24.TabIndex = 0
        Me.TabPage24.Text = "Graphique"
        '
        'GraphToolControl
        '
        Me.GraphToolControl.AutoScroll = True
        Me.GraphToolControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphToolControl.IsCollection = True
        Me.GraphToolControl.IsXPCree = True
        Me.GraphToolControl.IsXPFile = True
        Me.GraphToolControl.IsXPGraph = True
        Me.GraphToolControl.IsXPObj = False
        Me.GraphToolControl.Location = New System.Drawing.Point(0, 0)
        Me.GraphToolControl.Name = "GraphToolControl"
        Me.GraphToolControl.Size = New System.Drawing.Size(188, 590)
        Me.GraphToolControl.TabIndex = 8
        '
        'TabPage25
        '
        Me.TabPage25.AutoScroll = True
        Me.TabPage25.Controls.Add(Me.GraphCalqueControl)
        Me.TabPage25.Location = New System.Drawing.Point(4, 22)
        Me.TabPage25.Name = "TabPage25"
        Me.TabPage25.Size = New System.Drawing.Size(188, 590)
        Me.TabPage25.TabIndex = 0
        Me.TabPage25.Text = "Calques"
        '
        'GraphCalqueControl
        '
        Me.GraphCalqueControl.AutoScroll = True
        Me.GraphCalqueControl.BackColor = System.Drawing.Color.White
        Me.GraphCalqueControl.CC = Nothing
        Me.GraphCalqueControl.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphCalqueControl.Location = New System.Drawing.Point(0, 0)
        Me.GraphCalqueControl.Name = "GraphCalqueControl"
        Me.GraphCalqueControl.Size = New System.Drawing.Size(188, 590)
        Me.GraphCalqueControl.TabIndex = 8
        '
        'TreeBDD
        '
        Me.TreeBDD.Location = New System.Drawing.Point(0, 0)
        Me.TreeBDD.Name = "TreeBDD"
        Me.TreeBDD.Size = New System.Drawing.Size(280, 568)
        Me.TreeBDD.TabIndex = 0
        '
        'PanelExplo
        '
        Me.PanelExplo.DimensionMax = 200
        Me.PanelExplo.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelExplo.Epingle = True
        Me.PanelExplo.Flottant = True
        Me.PanelExplo.ImageString = "Librairies"
        Me.PanelExplo.Location = New System.Drawing.Point(600, 192)
        Me.PanelExplo.Name = "PanelExplo"
        Me.PanelExplo.Size = New System.Drawing.Size(200, 574)
        Me.PanelExplo.TabIndex = 10
        Me.PanelExplo.Text = "Outils"
        '
        'PanelBDD
        '
        Me.PanelBDD.DimensionMax = 200
        Me.PanelBDD.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelBDD.Epingle = True
        Me.PanelBDD.Flottant = True
        Me.PanelBDD.ImageString = "Databases"
        Me.PanelBDD.Location = New System.Drawing.Point(400, 192)
        Me.PanelBDD.Name = "PanelBDD"
        Me.PanelBDD.Size = New System.Drawing.Size(200, 574)
        Me.PanelBDD.TabIndex = 10
        Me.PanelBDD.Text = "Bases de données"
        Me.PanelBDD.Visible = False
        '
        'PanelJournal
        '
        Me.PanelJournal.DimensionMax = 200
        Me.PanelJournal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelJournal.Epingle = True
        Me.PanelJournal.Flottant = True
        Me.PanelJournal.ImageString = "Journal"
        Me.PanelJournal.Location = New System.Drawing.Point(800, 534)
        Me.PanelJournal.Name = "PanelJournal"
        Me.PanelJournal.Orientation = SELRAZO.Windows.Forms.MyDockFormPanelNew.OrientationPanel.Horizontale
        Me.PanelJournal.Size = New System.Drawing.Size(208, 200)
        Me.PanelJournal.TabIndex = 10
        Me.PanelJournal.Text = "Journal d'exécution"
        '
        'PanelProperties
        '
        Me.PanelProperties.DimensionMax = 200
        Me.PanelProperties.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelProperties.Epingle = True
        Me.PanelProperties.Flottant = True
        Me.PanelProperties.ImageString = "Histogramme"
        Me.PanelProperties.Location = New System.Drawing.Point(0, 192)
        Me.PanelProperties.Name = "PanelProperties"
        Me.PanelProperties.Size = New System.Drawing.Size(200, 574)
        Me.PanelProperties.TabIndex = 10
        Me.PanelProperties.Text = "Propriétés graphiques"
        '
        'PanelEditeurLigne
        '
        Me.PanelEditeurLigne.DimensionMax = 200
        Me.PanelEditeurLigne.Dock = System.Windows.Forms.DockStyle.Left
        Me.PanelEditeurLigne.Epingle = True
        Me.PanelEditeurLigne.Flottant = True
        Me.PanelEditeurLigne.ImageString = "TableAttributsLigne"
        Me.PanelEditeurLigne.Location = New System.Drawing.Point(200, 192)
        Me.PanelEditeurLigne.Name = "PanelEditeurLigne"
        Me.PanelEditeurLigne.Size = New System.Drawing.Size(200, 574)
        Me.PanelEditeurLigne.TabIndex = 10
        Me.PanelEditeurLigne.Text = "Editeur de lignes"
        '
        'St
        '
        Me.St.Enabled = False
        Me.St.Location = New System.Drawing.Point(0, 766)
        Me.St.Name = "St"
        Me.St.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.P1, Me.P2, Me.P3, Me.P4})
        Me.St.setProgressBarPanel = -1
        Me.St.ShowPanels = True
        Me.St.Size = New System.Drawing.Size(1008, 24)
        Me.St.TabIndex = 6
        '
        'P1
        '
        Me.P1.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.P1.Name = "P1"
        Me.P1.Style = System.Windows.Forms.StatusBarPanelStyle.OwnerDraw
        Me.P1.Width = 247
        '
        'P2
        '
        Me.P2.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.P2.Name = "P2"
        Me.P2.Width = 247
        '
        'P3
        '
        Me.P3.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.P3.Name = "P3"
        Me.P3.Width = 247
        '
        'P4
        '
        Me.P4.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Spring
        Me.P4.Name = "P4"
        Me.P4.Width = 247
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'IL162
        '
        Me.IL162.ImageStream = CType(resources.GetObject("IL162.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL162.TransparentColor = System.Drawing.Color.Silver
        Me.IL162.Images.SetKeyName(0, "")
        Me.IL162.Images.SetKeyName(1, "")
        Me.IL162.Images.SetKeyName(2, "")
        Me.IL162.Images.SetKeyName(3, "")
        Me.IL162.Images.SetKeyName(4, "")
        Me.IL162.Images.SetKeyName(5, "")
        Me.IL162.Images.SetKeyName(6, "")
        Me.IL162.Images.SetKeyName(7, "")
        Me.IL162.Images.SetKeyName(8, "")
        Me.IL162.Images.SetKeyName(9, "")
        '
        'ToolBarXP5
        '
        Me.ToolBarXP5.BackColor1 = System.Drawing.SystemColors.Control
        Me.ToolBarXP5.BackColor2 = System.Drawing.Color.White
        Me.ToolBarXP5.Controls.Add(Me.HBBand5)
        Me.ToolBarXP5.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolBarXP5.Gradient = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolBarXP5.Location = New System.Drawing.Point(0, 160)
        Me.ToolBarXP5.Name = "ToolBarXP5"
        Me.ToolBarXP5.Size = New System.Drawing.Size(1008, 32)
        Me.ToolBarXP5.TabIndex = 19
        Me.ToolBarXP5.Text = "GradientPanelXP1"
        Me.ToolBarXP5.Visible = False
        '
        'HBBand5
        '
        Me.HBBand5.AutoArrange = True
        Me.HBBand5.AutoArrangMargin = 20
        Me.HBBand5.BackColor = System.Drawing.Color.Transparent
        Me.HBBand5.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand5.BackColor2 = System.Drawing.Color.White
        Me.HBBand5.Controls.Add(Me.HGButton51)
        Me.HBBand5.Controls.Add(Me.HGButton52)
        Me.HBBand5.Controls.Add(Me.HGButton53)
        Me.HBBand5.Controls.Add(Me.HGButton54)
        Me.HBBand5.Controls.Add(Me.HGButton55)
        Me.HBBand5.ImageList = Me.IL16
        Me.HBBand5.Location = New System.Drawing.Point(0, 0)
        Me.HBBand5.Name = "HBBand5"
        Me.HBBand5.Size = New System.Drawing.Size(840, 32)
        Me.HBBand5.TabIndex = 0
        '
        'HGButton51
        '
        Me.HGButton51.BackColor1 = System.Drawing.Color.White
        Me.HGButton51.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton51.BorderHover = True
        Me.HGButton51.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton51.BorderNormal = True
        Me.HGButton51.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton51.Image = CType(resources.GetObject("HGButton51.Image"), System.Drawing.Image)
        Me.HGButton51.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton51.ImageIndex = 40
        Me.HGButton51.ImageString = "TableAttributs"
        Me.HGButton51.Location = New System.Drawing.Point(20, 4)
        Me.HGButton51.Name = "HGButton51"
        Me.HGButton51.Size = New System.Drawing.Size(24, 24)
        Me.HGButton51.TabIndex = 0
        Me.HGButton51.Tag = "DON_OUVRIR"
        Me.HGButton51.ToolTipActive = True
        Me.HGButton51.ToolTipText = "Ouvrir une table .selrazo"
        '
        'HGButton52
        '
        Me.HGButton52.BackColor1 = System.Drawing.Color.White
        Me.HGButton52.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton52.BorderHover = True
        Me.HGButton52.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton52.BorderNormal = True
        Me.HGButton52.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton52.Image = CType(resources.GetObject("HGButton52.Image"), System.Drawing.Image)
        Me.HGButton52.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton52.ImageIndex = 41
        Me.HGButton52.Location = New System.Drawing.Point(49, 4)
        Me.HGButton52.Name = "HGButton52"
        Me.HGButton52.Size = New System.Drawing.Size(24, 24)
        Me.HGButton52.TabIndex = 0
        Me.HGButton52.Tag = "DON_NOUVEAU"
        Me.HGButton52.ToolTipActive = True
        Me.HGButton52.ToolTipText = "Ouvrir une nouvelle fenêtre de données"
        '
        'HGButton53
        '
        Me.HGButton53.BackColor1 = System.Drawing.Color.White
        Me.HGButton53.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton53.BorderHover = True
        Me.HGButton53.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton53.BorderNormal = True
        Me.HGButton53.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton53.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton53.Image = CType(resources.GetObject("HGButton53.Image"), System.Drawing.Image)
        Me.HGButton53.ImageIndex = 55
        Me.HGButton53.ImageString = "Grille"
        Me.HGButton53.Location = New System.Drawing.Point(78, 4)
        Me.HGButton53.Name = "HGButton53"
        Me.HGButton53.Size = New System.Drawing.Size(24, 24)
        Me.HGButton53.TabIndex = 1
        Me.HGButton53.Tag = "DON_PROP"
        Me.HGButton53.ToolTipActive = True
        Me.HGButton53.ToolTipText = "Propriétés de la grille"
        '
        'HGButton54
        '
        Me.HGButton54.BackColor1 = System.Drawing.Color.White
        Me.HGButton54.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton54.BorderHover = True
        Me.HGButton54.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton54.BorderNormal = True
        Me.HGButton54.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck1
        Me.HGButton54.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton54.Image = CType(resources.GetObject("HGButton54.Image"), System.Drawing.Image)
        Me.HGButton54.ImageIndex = 55
        Me.HGButton54.ImageString = "Texte"
        Me.HGButton54.Location = New System.Drawing.Point(107, 4)
        Me.HGButton54.Name = "HGButton54"
        Me.HGButton54.Size = New System.Drawing.Size(24, 24)
        Me.HGButton54.TabIndex = 2
        Me.HGButton54.Tag = "DON_LAB"
        Me.HGButton54.ToolTipActive = True
        Me.HGButton54.ToolTipText = "Afficher / masquer les labels"
        '
        'HGButton55
        '
        Me.HGButton55.BackColor1 = System.Drawing.Color.White
        Me.HGButton55.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton55.BorderHover = True
        Me.HGButton55.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton55.BorderNormal = True
        Me.HGButton55.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton55.Image = CType(resources.GetObject("HGButton55.Image"), System.Drawing.Image)
        Me.HGButton55.ImageIndex = 61
        Me.HGButton55.ImageString = "Lunettes"
        Me.HGButton55.Location = New System.Drawing.Point(136, 4)
        Me.HGButton55.Name = "HGButton55"
        Me.HGButton55.Size = New System.Drawing.Size(24, 24)
        Me.HGButton55.TabIndex = 14
        Me.HGButton55.Tag = "DON_RECHERCHE"
        Me.HGButton55.ToolTipActive = True
        Me.HGButton55.ToolTipText = "Rechercher"
        '
        'HBBandBas
        '
        Me.HBBandBas.AutoArrange = True
        Me.HBBandBas.AutoArrangMargin = 20
        Me.HBBandBas.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBandBas.BackColor2 = System.Drawing.Color.White
        Me.HBBandBas.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HBBandBas.ImageList = Me.IL16
        Me.HBBandBas.Location = New System.Drawing.Point(800, 734)
        Me.HBBandBas.Name = "HBBandBas"
        Me.HBBandBas.Size = New System.Drawing.Size(208, 32)
        Me.HBBandBas.TabIndex = 21
        '
        'PanelDonnees
        '
        Me.PanelDonnees.DimensionMax = 200
        Me.PanelDonnees.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelDonnees.Epingle = True
        Me.PanelDonnees.Flottant = True
        Me.PanelDonnees.ImageString = "TableAttributs"
        Me.PanelDonnees.Location = New System.Drawing.Point(800, 334)
        Me.PanelDonnees.Name = "PanelDonnees"
        Me.PanelDonnees.Size = New System.Drawing.Size(208, 200)
        Me.PanelDonnees.TabIndex = 24
        Me.PanelDonnees.Text = "Données associées au fond de carte"
        Me.PanelDonnees.Visible = False
        '
        'DC
        '
        Me.DC.AllowDrop = True
        Me.DC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DC.Location = New System.Drawing.Point(0, 0)
        Me.DC.Name = "DC"
        Me.DC.Size = New System.Drawing.Size(808, 178)
        Me.DC.TabIndex = 0
        '
        'ED
        '
        Me.ED.Font = New System.Drawing.Font("Arial", 8.0!)
        Me.ED.ForeColor = System.Drawing.Color.Black
        Me.ED.Location = New System.Drawing.Point(0, 0)
        Me.ED.Name = "ED"
        Me.ED.Size = New System.Drawing.Size(208, 544)
        Me.ED.TabIndex = 0
        '
        'ToolbarXP7
        '
        Me.ToolbarXP7.BackColor1 = System.Drawing.SystemColors.Control
        Me.ToolbarXP7.BackColor2 = System.Drawing.Color.White
        Me.ToolbarXP7.Controls.Add(Me.HBBand7)
        Me.ToolbarXP7.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarXP7.Gradient = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolbarXP7.Location = New System.Drawing.Point(0, 64)
        Me.ToolbarXP7.Name = "ToolbarXP7"
        Me.ToolbarXP7.Size = New System.Drawing.Size(1008, 32)
        Me.ToolbarXP7.TabIndex = 26
        Me.ToolbarXP7.Text = "GradientPanelXP1"
        Me.ToolbarXP7.Visible = False
        '
        'HBBand7
        '
        Me.HBBand7.AutoArrange = True
        Me.HBBand7.AutoArrangMargin = 20
        Me.HBBand7.BackColor = System.Drawing.Color.Transparent
        Me.HBBand7.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand7.BackColor2 = System.Drawing.Color.White
        Me.HBBand7.Controls.Add(Me.HGButton70)
        Me.HBBand7.Controls.Add(Me.HGButton71)
        Me.HBBand7.Controls.Add(Me.HGButton72)
        Me.HBBand7.Controls.Add(Me.HGButton73)
        Me.HBBand7.Controls.Add(Me.HGButton74)
        Me.HBBand7.Controls.Add(Me.HGButton75)
        Me.HBBand7.Controls.Add(Me.HGButton76)
        Me.HBBand7.Controls.Add(Me.HGButton77)
        Me.HBBand7.Controls.Add(Me.HGButton78)
        Me.HBBand7.Controls.Add(Me.HGButton79)
        Me.HBBand7.Controls.Add(Me.HGButton710)
        Me.HBBand7.Controls.Add(Me.HGButton711)
        Me.HBBand7.ImageList = Me.IL16
        Me.HBBand7.Location = New System.Drawing.Point(0, 0)
        Me.HBBand7.Name = "HBBand7"
        Me.HBBand7.Size = New System.Drawing.Size(840, 32)
        Me.HBBand7.TabIndex = 0
        '
        'HGButton70
        '
        Me.HGButton70.BackColor1 = System.Drawing.Color.White
        Me.HGButton70.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton70.BorderHover = True
        Me.HGButton70.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton70.BorderNormal = True
        Me.HGButton70.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeComboBoxFormat
        Me.HGButton70.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton70.ListeFormat = ""
        Me.HGButton70.Location = New System.Drawing.Point(20, 4)
        Me.HGButton70.Name = "HGButton70"
        Me.HGButton70.Size = New System.Drawing.Size(156, 24)
        Me.HGButton70.TabIndex = 7
        Me.HGButton70.Tag = "LISTE_DATABASES"
        Me.HGButton70.ToolTipActive = True
        Me.HGButton70.ToolTipText = "Zoom"
        '
        'HGButton71
        '
        Me.HGButton71.BackColor1 = System.Drawing.Color.White
        Me.HGButton71.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton71.BorderHover = True
        Me.HGButton71.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton71.BorderNormal = True
        Me.HGButton71.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton71.Image = CType(resources.GetObject("HGButton71.Image"), System.Drawing.Image)
        Me.HGButton71.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton71.ImageIndex = 0
        Me.HGButton71.ImageString = "SQL"
        Me.HGButton71.Location = New System.Drawing.Point(181, 4)
        Me.HGButton71.Name = "HGButton71"
        Me.HGButton71.Size = New System.Drawing.Size(24, 24)
        Me.HGButton71.TabIndex = 0
        Me.HGButton71.Tag = "BDD_OUVRIR"
        Me.HGButton71.ToolTipActive = True
        Me.HGButton71.ToolTipText = "Ouvrir un programme"
        '
        'HGButton72
        '
        Me.HGButton72.BackColor1 = System.Drawing.Color.White
        Me.HGButton72.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton72.BorderHover = True
        Me.HGButton72.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton72.BorderNormal = True
        Me.HGButton72.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton72.Image = CType(resources.GetObject("HGButton72.Image"), System.Drawing.Image)
        Me.HGButton72.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton72.ImageIndex = 41
        Me.HGButton72.Location = New System.Drawing.Point(210, 4)
        Me.HGButton72.Name = "HGButton72"
        Me.HGButton72.Size = New System.Drawing.Size(24, 24)
        Me.HGButton72.TabIndex = 0
        Me.HGButton72.Tag = "BDD_NOUVEAU"
        Me.HGButton72.ToolTipActive = True
        Me.HGButton72.ToolTipText = "Ouvrir une nouvelle fenêtre PGM"
        '
        'HGButton73
        '
        Me.HGButton73.BackColor1 = System.Drawing.Color.White
        Me.HGButton73.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton73.BorderHover = True
        Me.HGButton73.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton73.BorderNormal = True
        Me.HGButton73.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton73.Image = CType(resources.GetObject("HGButton73.Image"), System.Drawing.Image)
        Me.HGButton73.ImageIndex = 2
        Me.HGButton73.ImageString = "SQLSave"
        Me.HGButton73.Location = New System.Drawing.Point(239, 4)
        Me.HGButton73.Name = "HGButton73"
        Me.HGButton73.Size = New System.Drawing.Size(24, 24)
        Me.HGButton73.TabIndex = 0
        Me.HGButton73.Tag = "BDD_SAUVER"
        Me.HGButton73.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.HGButton73.ToolTipActive = True
        Me.HGButton73.ToolTipText = "Sauver le programme"
        '
        'HGButton74
        '
        Me.HGButton74.BackColor1 = System.Drawing.Color.White
        Me.HGButton74.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton74.BorderHover = True
        Me.HGButton74.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton74.BorderNormal = True
        Me.HGButton74.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton74.Image = CType(resources.GetObject("HGButton74.Image"), System.Drawing.Image)
        Me.HGButton74.ImageIndex = 4
        Me.HGButton74.ImageString = "Lecture"
        Me.HGButton74.Location = New System.Drawing.Point(268, 4)
        Me.HGButton74.Name = "HGButton74"
        Me.HGButton74.Size = New System.Drawing.Size(24, 24)
        Me.HGButton74.TabIndex = 0
        Me.HGButton74.Tag = "BDD_EXECUTER"
        Me.HGButton74.ToolTipActive = True
        Me.HGButton74.ToolTipText = "Exécuter"
        '
        'HGButton75
        '
        Me.HGButton75.BackColor1 = System.Drawing.Color.White
        Me.HGButton75.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton75.BorderHover = True
        Me.HGButton75.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton75.BorderNormal = True
        Me.HGButton75.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton75.Image = CType(resources.GetObject("HGButton75.Image"), System.Drawing.Image)
        Me.HGButton75.ImageIndex = 3
        Me.HGButton75.Location = New System.Drawing.Point(297, 4)
        Me.HGButton75.Name = "HGButton75"
        Me.HGButton75.Size = New System.Drawing.Size(24, 24)
        Me.HGButton75.TabIndex = 0
        Me.HGButton75.Tag = "BDD_IMPRIMER"
        Me.HGButton75.ToolTipActive = True
        Me.HGButton75.ToolTipText = "Imprimer"
        '
        'HGButton76
        '
        Me.HGButton76.BackColor1 = System.Drawing.Color.White
        Me.HGButton76.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton76.BorderHover = True
        Me.HGButton76.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton76.BorderNormal = True
        Me.HGButton76.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton76.Image = CType(resources.GetObject("HGButton76.Image"), System.Drawing.Image)
        Me.HGButton76.ImageIndex = 40
        Me.HGButton76.ImageString = "DatabaseTable"
        Me.HGButton76.Location = New System.Drawing.Point(326, 4)
        Me.HGButton76.Name = "HGButton76"
        Me.HGButton76.Size = New System.Drawing.Size(24, 24)
        Me.HGButton76.TabIndex = 0
        Me.HGButton76.Tag = "BDD_OUVRIRTABLE"
        Me.HGButton76.ToolTipActive = True
        Me.HGButton76.ToolTipText = "Ouvrir une table .selrazo"
        '
        'HGButton77
        '
        Me.HGButton77.BackColor1 = System.Drawing.Color.White
        Me.HGButton77.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton77.BorderHover = True
        Me.HGButton77.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton77.BorderNormal = True
        Me.HGButton77.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton77.Image = CType(resources.GetObject("HGButton77.Image"), System.Drawing.Image)
        Me.HGButton77.ImageIndex = 34
        Me.HGButton77.ImageString = "Undo"
        Me.HGButton77.Location = New System.Drawing.Point(355, 4)
        Me.HGButton77.Name = "HGButton77"
        Me.HGButton77.Size = New System.Drawing.Size(24, 24)
        Me.HGButton77.TabIndex = 0
        Me.HGButton77.Tag = "BDD_ANNULER"
        Me.HGButton77.ToolTipActive = True
        Me.HGButton77.ToolTipText = "Annuler"
        '
        'HGButton78
        '
        Me.HGButton78.BackColor1 = System.Drawing.Color.White
        Me.HGButton78.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton78.BorderHover = True
        Me.HGButton78.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton78.BorderNormal = True
        Me.HGButton78.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton78.Image = CType(resources.GetObject("HGButton78.Image"), System.Drawing.Image)
        Me.HGButton78.ImageIndex = 35
        Me.HGButton78.ImageString = "Redo"
        Me.HGButton78.Location = New System.Drawing.Point(384, 4)
        Me.HGButton78.Name = "HGButton78"
        Me.HGButton78.Size = New System.Drawing.Size(24, 24)
        Me.HGButton78.TabIndex = 1
        Me.HGButton78.Tag = "BDD_REFAIRE"
        Me.HGButton78.ToolTipActive = True
        Me.HGButton78.ToolTipText = "refaire"
        '
        'HGButton79
        '
        Me.HGButton79.BackColor1 = System.Drawing.Color.White
        Me.HGButton79.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton79.BorderHover = True
        Me.HGButton79.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton79.BorderNormal = True
        Me.HGButton79.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton79.Image = CType(resources.GetObject("HGButton79.Image"), System.Drawing.Image)
        Me.HGButton79.ImageIndex = 14
        Me.HGButton79.Location = New System.Drawing.Point(413, 4)
        Me.HGButton79.Name = "HGButton79"
        Me.HGButton79.Size = New System.Drawing.Size(24, 24)
        Me.HGButton79.TabIndex = 2
        Me.HGButton79.Tag = "BDD_COUPER"
        Me.HGButton79.ToolTipActive = True
        Me.HGButton79.ToolTipText = "Couper"
        '
        'HGButton710
        '
        Me.HGButton710.BackColor1 = System.Drawing.Color.White
        Me.HGButton710.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton710.BorderHover = True
        Me.HGButton710.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton710.BorderNormal = True
        Me.HGButton710.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton710.Image = CType(resources.GetObject("HGButton710.Image"), System.Drawing.Image)
        Me.HGButton710.ImageIndex = 8
        Me.HGButton710.ImageString = "Copier"
        Me.HGButton710.Location = New System.Drawing.Point(442, 4)
        Me.HGButton710.Name = "HGButton710"
        Me.HGButton710.Size = New System.Drawing.Size(24, 24)
        Me.HGButton710.TabIndex = 3
        Me.HGButton710.Tag = "BDD_COPIER"
        Me.HGButton710.ToolTipActive = True
        Me.HGButton710.ToolTipText = "Copier"
        '
        'HGButton711
        '
        Me.HGButton711.BackColor1 = System.Drawing.Color.White
        Me.HGButton711.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton711.BorderHover = True
        Me.HGButton711.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton711.BorderNormal = True
        Me.HGButton711.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton711.Image = CType(resources.GetObject("HGButton711.Image"), System.Drawing.Image)
        Me.HGButton711.ImageIndex = 9
        Me.HGButton711.Location = New System.Drawing.Point(471, 4)
        Me.HGButton711.Name = "HGButton711"
        Me.HGButton711.Size = New System.Drawing.Size(24, 24)
        Me.HGButton711.TabIndex = 4
        Me.HGButton711.Tag = "BDD_COLLER"
        Me.HGButton711.ToolTipActive = True
        Me.HGButton711.ToolTipText = "Coller"
        '
        'ToolbarXP8
        '
        Me.ToolbarXP8.BackColor1 = System.Drawing.SystemColors.Control
        Me.ToolbarXP8.BackColor2 = System.Drawing.Color.White
        Me.ToolbarXP8.Controls.Add(Me.HBBand8)
        Me.ToolbarXP8.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarXP8.Gradient = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolbarXP8.Location = New System.Drawing.Point(0, 32)
        Me.ToolbarXP8.Name = "ToolbarXP8"
        Me.ToolbarXP8.Size = New System.Drawing.Size(1008, 32)
        Me.ToolbarXP8.TabIndex = 26
        Me.ToolbarXP8.Text = "GradientPanelXP1"
        Me.ToolbarXP8.Visible = False
        '
        'HBBand8
        '
        Me.HBBand8.AutoArrange = True
        Me.HBBand8.AutoArrangMargin = 20
        Me.HBBand8.BackColor = System.Drawing.Color.Transparent
        Me.HBBand8.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand8.BackColor2 = System.Drawing.Color.White
        Me.HBBand8.Controls.Add(Me.HGButton81)
        Me.HBBand8.Controls.Add(Me.HGButton82)
        Me.HBBand8.Controls.Add(Me.HGButton83)
        Me.HBBand8.Controls.Add(Me.HGButton84)
        Me.HBBand8.Controls.Add(Me.HGButton85)
        Me.HBBand8.Controls.Add(Me.HGButton86)
        Me.HBBand8.Controls.Add(Me.HGButton87)
        Me.HBBand8.Controls.Add(Me.HGButton88)
        Me.HBBand8.Controls.Add(Me.HGButton89)
        Me.HBBand8.Controls.Add(Me.HGButton810)
        Me.HBBand8.Controls.Add(Me.HGButton811)
        Me.HBBand8.ImageList = Me.IL16
        Me.HBBand8.Location = New System.Drawing.Point(0, 0)
        Me.HBBand8.Name = "HBBand8"
        Me.HBBand8.Size = New System.Drawing.Size(840, 32)
        Me.HBBand8.TabIndex = 0
        '
        'HGButton81
        '
        Me.HGButton81.BackColor1 = System.Drawing.Color.White
        Me.HGButton81.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton81.BorderHover = True
        Me.HGButton81.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton81.BorderNormal = True
        Me.HGButton81.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton81.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton81.ImageString = "Barres3D"
        Me.HGButton81.Location = New System.Drawing.Point(20, 4)
        Me.HGButton81.Name = "HGButton81"
        Me.HGButton81.Size = New System.Drawing.Size(24, 24)
        Me.HGButton81.TabIndex = 7
        Me.HGButton81.Tag = "GRAPH_OUVRIR"
        Me.HGButton81.ToolTipActive = True
        Me.HGButton81.ToolTipText = "Ouvrir un graphique"
        '
        'HGButton82
        '
        Me.HGButton82.BackColor1 = System.Drawing.Color.White
        Me.HGButton82.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton82.BorderHover = True
        Me.HGButton82.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton82.BorderNormal = True
        Me.HGButton82.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton82.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton82.ImageIndex = 0
        Me.HGButton82.ImageString = "Disquette"
        Me.HGButton82.Location = New System.Drawing.Point(49, 4)
        Me.HGButton82.Name = "HGButton82"
        Me.HGButton82.Size = New System.Drawing.Size(24, 24)
        Me.HGButton82.TabIndex = 0
        Me.HGButton82.Tag = "GRAPH_SAVE"
        Me.HGButton82.ToolTipActive = True
        Me.HGButton82.ToolTipText = "Sauver le graphique"
        '
        'HGButton83
        '
        Me.HGButton83.BackColor1 = System.Drawing.Color.White
        Me.HGButton83.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton83.BorderHover = True
        Me.HGButton83.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton83.BorderNormal = True
        Me.HGButton83.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton83.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton83.ImageIndex = 0
        Me.HGButton83.ImageString = "Barres3DAdd"
        Me.HGButton83.Location = New System.Drawing.Point(78, 4)
        Me.HGButton83.Name = "HGButton83"
        Me.HGButton83.Size = New System.Drawing.Size(24, 24)
        Me.HGButton83.TabIndex = 0
        Me.HGButton83.Tag = "GRAPH_SUPERPOSE"
        Me.HGButton83.ToolTipActive = True
        Me.HGButton83.ToolTipText = "Superposer un graphique"
        '
        'HGButton84
        '
        Me.HGButton84.BackColor1 = System.Drawing.Color.White
        Me.HGButton84.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton84.BorderHover = True
        Me.HGButton84.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton84.BorderNormal = True
        Me.HGButton84.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton84.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton84.ImageIndex = 0
        Me.HGButton84.ImageString = "Bitmap"
        Me.HGButton84.Location = New System.Drawing.Point(107, 4)
        Me.HGButton84.Name = "HGButton84"
        Me.HGButton84.Size = New System.Drawing.Size(24, 24)
        Me.HGButton84.TabIndex = 0
        Me.HGButton84.Tag = "GRAPH_EXPORTER"
        Me.HGButton84.ToolTipActive = True
        Me.HGButton84.ToolTipText = "Exporter le graphique"
        '
        'HGButton85
        '
        Me.HGButton85.BackColor1 = System.Drawing.Color.White
        Me.HGButton85.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton85.BorderHover = True
        Me.HGButton85.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton85.BorderNormal = True
        Me.HGButton85.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton85.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton85.ImageIndex = 0
        Me.HGButton85.ImageString = "Undo"
        Me.HGButton85.Location = New System.Drawing.Point(136, 4)
        Me.HGButton85.Name = "HGButton85"
        Me.HGButton85.Size = New System.Drawing.Size(24, 24)
        Me.HGButton85.TabIndex = 0
        Me.HGButton85.Tag = "GRAPH_UNDO"
        Me.HGButton85.ToolTipActive = True
        Me.HGButton85.ToolTipText = "Annuler"
        '
        'HGButton86
        '
        Me.HGButton86.BackColor1 = System.Drawing.Color.White
        Me.HGButton86.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton86.BorderHover = True
        Me.HGButton86.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton86.BorderNormal = True
        Me.HGButton86.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton86.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton86.ImageIndex = 0
        Me.HGButton86.ImageString = "Redo"
        Me.HGButton86.Location = New System.Drawing.Point(165, 4)
        Me.HGButton86.Name = "HGButton86"
        Me.HGButton86.Size = New System.Drawing.Size(24, 24)
        Me.HGButton86.TabIndex = 0
        Me.HGButton86.Tag = "GRAPH_REDO"
        Me.HGButton86.ToolTipActive = True
        Me.HGButton86.ToolTipText = "Refaire"
        '
        'HGButton87
        '
        Me.HGButton87.BackColor1 = System.Drawing.Color.White
        Me.HGButton87.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton87.BorderHover = True
        Me.HGButton87.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton87.BorderNormal = True
        Me.HGButton87.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton87.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton87.ImageIndex = 0
        Me.HGButton87.ImageString = "Imprimer"
        Me.HGButton87.Location = New System.Drawing.Point(194, 4)
        Me.HGButton87.Name = "HGButton87"
        Me.HGButton87.Size = New System.Drawing.Size(24, 24)
        Me.HGButton87.TabIndex = 0
        Me.HGButton87.Tag = "GRAPH_IMPRIMER"
        Me.HGButton87.ToolTipActive = True
        Me.HGButton87.ToolTipText = "Imprimer"
        '
        'HGButton88
        '
        Me.HGButton88.BackColor1 = System.Drawing.Color.White
        Me.HGButton88.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton88.BorderHover = True
        Me.HGButton88.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton88.BorderNormal = True
        Me.HGButton88.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton88.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton88.ImageIndex = 0
        Me.HGButton88.ImageString = "Barres3DProprietes"
        Me.HGButton88.Location = New System.Drawing.Point(223, 4)
        Me.HGButton88.Name = "HGButton88"
        Me.HGButton88.Size = New System.Drawing.Size(24, 24)
        Me.HGButton88.TabIndex = 0
        Me.HGButton88.Tag = "GRAPH_PROPRIETES"
        Me.HGButton88.ToolTipActive = True
        Me.HGButton88.ToolTipText = "Propriétés de l'objet sélectionné"
        '
        'HGButton89
        '
        Me.HGButton89.BackColor1 = System.Drawing.Color.White
        Me.HGButton89.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton89.BorderHover = True
        Me.HGButton89.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton89.BorderNormal = True
        Me.HGButton89.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton89.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton89.ImageIndex = 0
        Me.HGButton89.ImageString = "DatabaseConnect"
        Me.HGButton89.Location = New System.Drawing.Point(252, 4)
        Me.HGButton89.Name = "HGButton89"
        Me.HGButton89.Size = New System.Drawing.Size(24, 24)
        Me.HGButton89.TabIndex = 0
        Me.HGButton89.Tag = "GRAPH_SOURCE"
        Me.HGButton89.ToolTipActive = True
        Me.HGButton89.ToolTipText = "Source de données de l'objet sélectionné"
        '
        'HGButton810
        '
        Me.HGButton810.BackColor1 = System.Drawing.Color.White
        Me.HGButton810.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton810.BorderHover = True
        Me.HGButton810.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton810.BorderNormal = True
        Me.HGButton810.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton810.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton810.ImageIndex = 0
        Me.HGButton810.ImageString = "SupprimerDatabaseConnect"
        Me.HGButton810.Location = New System.Drawing.Point(281, 4)
        Me.HGButton810.Name = "HGButton810"
        Me.HGButton810.Size = New System.Drawing.Size(24, 24)
        Me.HGButton810.TabIndex = 0
        Me.HGButton810.Tag = "GRAPH_DECONNECTER"
        Me.HGButton810.ToolTipActive = True
        Me.HGButton810.ToolTipText = "Déconnecter la source de données de l'objet sélectionné"
        '
        'HGButton811
        '
        Me.HGButton811.BackColor1 = System.Drawing.Color.White
        Me.HGButton811.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton811.BorderHover = True
        Me.HGButton811.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton811.BorderNormal = True
        Me.HGButton811.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton811.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton811.ImageIndex = 0
        Me.HGButton811.ImageString = "Barres3DRafraichir"
        Me.HGButton811.Location = New System.Drawing.Point(310, 4)
        Me.HGButton811.Name = "HGButton811"
        Me.HGButton811.Size = New System.Drawing.Size(24, 24)
        Me.HGButton811.TabIndex = 0
        Me.HGButton811.Tag = "GRAPH_AJUSTER"
        Me.HGButton811.ToolTipActive = True
        Me.HGButton811.ToolTipText = "Ajuster le graphique à l'objet sélectionné"
        '
        'ToolbarXP9
        '
        Me.ToolbarXP9.BackColor1 = System.Drawing.SystemColors.Control
        Me.ToolbarXP9.BackColor2 = System.Drawing.Color.White
        Me.ToolbarXP9.Controls.Add(Me.HBBand9)
        Me.ToolbarXP9.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarXP9.Gradient = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.ToolbarXP9.Location = New System.Drawing.Point(0, 0)
        Me.ToolbarXP9.Name = "ToolbarXP9"
        Me.ToolbarXP9.Size = New System.Drawing.Size(1008, 32)
        Me.ToolbarXP9.TabIndex = 28
        Me.ToolbarXP9.Text = "GradientPanelXP9"
        Me.ToolbarXP9.Visible = False
        '
        'HBBand9
        '
        Me.HBBand9.AutoArrange = True
        Me.HBBand9.AutoArrangMargin = 20
        Me.HBBand9.BackColor = System.Drawing.Color.Transparent
        Me.HBBand9.BackColor1 = System.Drawing.SystemColors.Control
        Me.HBBand9.BackColor2 = System.Drawing.Color.White
        Me.HBBand9.Controls.Add(Me.HGButton91)
        Me.HBBand9.Controls.Add(Me.HGButton92)
        Me.HBBand9.Controls.Add(Me.HGButton93)
        Me.HBBand9.Controls.Add(Me.HGButton94)
        Me.HBBand9.Controls.Add(Me.HGButton95)
        Me.HBBand9.Controls.Add(Me.HGButton96)
        Me.HBBand9.Controls.Add(Me.HGButton97)
        Me.HBBand9.Controls.Add(Me.HGButton98)
        Me.HBBand9.Controls.Add(Me.HGButton99)
        Me.HBBand9.Controls.Add(Me.HoverGradientButton14)
        Me.HBBand9.Controls.Add(Me.HGButton910)
        Me.HBBand9.Controls.Add(Me.HGButton911)
        Me.HBBand9.Controls.Add(Me.HGButton912)
        Me.HBBand9.Controls.Add(Me.HGButton913)
        Me.HBBand9.Controls.Add(Me.HGButton914)
        Me.HBBand9.Controls.Add(Me.HGButton915)
        Me.HBBand9.ImageList = Me.IL16
        Me.HBBand9.Location = New System.Drawing.Point(0, 3)
        Me.HBBand9.Name = "HBBand9"
        Me.HBBand9.Size = New System.Drawing.Size(840, 27)
        Me.HBBand9.TabIndex = 0
        '
        'HGButton91
        '
        Me.HGButton91.BackColor1 = System.Drawing.Color.White
        Me.HGButton91.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton91.BorderHover = True
        Me.HGButton91.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton91.BorderNormal = True
        Me.HGButton91.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton91.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton91.ImageString = "Reseau"
        Me.HGButton91.Location = New System.Drawing.Point(20, 2)
        Me.HGButton91.Name = "HGButton91"
        Me.HGButton91.Size = New System.Drawing.Size(24, 24)
        Me.HGButton91.TabIndex = 7
        Me.HGButton91.Tag = "TRACE_OUVRIR"
        Me.HGButton91.ToolTipActive = True
        Me.HGButton91.ToolTipText = "Ouvrir une trace"
        '
        'HGButton92
        '
        Me.HGButton92.BackColor1 = System.Drawing.Color.White
        Me.HGButton92.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton92.BorderHover = True
        Me.HGButton92.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton92.BorderNormal = True
        Me.HGButton92.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton92.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton92.ImageIndex = 0
        Me.HGButton92.ImageString = "Disquette"
        Me.HGButton92.Location = New System.Drawing.Point(49, 2)
        Me.HGButton92.Name = "HGButton92"
        Me.HGButton92.Size = New System.Drawing.Size(24, 24)
        Me.HGButton92.TabIndex = 0
        Me.HGButton92.Tag = "TRACE_SAUVER"
        Me.HGButton92.ToolTipActive = True
        Me.HGButton92.ToolTipText = "Sauver la trace"
        '
        'HGButton93
        '
        Me.HGButton93.BackColor1 = System.Drawing.Color.White
        Me.HGButton93.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton93.BorderHover = True
        Me.HGButton93.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton93.BorderNormal = True
        Me.HGButton93.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton93.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton93.ImageIndex = 0
        Me.HGButton93.ImageString = "ValiderVert"
        Me.HGButton93.Location = New System.Drawing.Point(78, 2)
        Me.HGButton93.Name = "HGButton93"
        Me.HGButton93.Size = New System.Drawing.Size(24, 24)
        Me.HGButton93.TabIndex = 0
        Me.HGButton93.Tag = "TRACE_PROPRIETES"
        Me.HGButton93.ToolTipActive = True
        Me.HGButton93.ToolTipText = "Propriétés de la trace"
        '
        'HGButton94
        '
        Me.HGButton94.BackColor1 = System.Drawing.Color.White
        Me.HGButton94.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton94.BorderHover = True
        Me.HGButton94.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton94.BorderNormal = True
        Me.HGButton94.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton94.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton94.ImageIndex = 0
        Me.HGButton94.ImageString = "Courbe"
        Me.HGButton94.Location = New System.Drawing.Point(107, 2)
        Me.HGButton94.Name = "HGButton94"
        Me.HGButton94.Size = New System.Drawing.Size(24, 24)
        Me.HGButton94.TabIndex = 0
        Me.HGButton94.Tag = "TRACE_PROFIL"
        Me.HGButton94.ToolTipActive = True
        Me.HGButton94.ToolTipText = "Profil de la trace"
        '
        'HGButton96
        '
        Me.HGButton96.BackColor1 = System.Drawing.Color.White
        Me.HGButton96.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton96.BorderHover = True
        Me.HGButton96.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton96.BorderNormal = True
        Me.HGButton96.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton96.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton96.ImageIndex = 0
        Me.HGButton96.ImageString = "Undo"
        Me.HGButton96.Location = New System.Drawing.Point(136, 2)
        Me.HGButton96.Name = "HGButton96"
        Me.HGButton96.Size = New System.Drawing.Size(24, 24)
        Me.HGButton96.TabIndex = 0
        Me.HGButton96.Tag = "TRACE_UNDO"
        Me.HGButton96.ToolTipActive = True
        Me.HGButton96.ToolTipText = "Annuler"
        '
        'HGButton97
        '
        Me.HGButton97.BackColor1 = System.Drawing.Color.White
        Me.HGButton97.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton97.BorderHover = True
        Me.HGButton97.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton97.BorderNormal = True
        Me.HGButton97.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton97.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton97.ImageIndex = 0
        Me.HGButton97.ImageString = "Redo"
        Me.HGButton97.Location = New System.Drawing.Point(165, 2)
        Me.HGButton97.Name = "HGButton97"
        Me.HGButton97.Size = New System.Drawing.Size(24, 24)
        Me.HGButton97.TabIndex = 0
        Me.HGButton97.Tag = "TRACE_REDO"
        Me.HGButton97.ToolTipActive = True
        Me.HGButton97.ToolTipText = "Refaire"
        '
        'HGButton98
        '
        Me.HGButton98.BackColor1 = System.Drawing.Color.White
        Me.HGButton98.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton98.BorderHover = True
        Me.HGButton98.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton98.BorderNormal = True
        Me.HGButton98.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton98.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton98.ImageIndex = 0
        Me.HGButton98.ImageString = "Imprimer"
        Me.HGButton98.Location = New System.Drawing.Point(194, 2)
        Me.HGButton98.Name = "HGButton98"
        Me.HGButton98.Size = New System.Drawing.Size(24, 24)
        Me.HGButton98.TabIndex = 0
        Me.HGButton98.Tag = "TRACE_IMPRIMER"
        Me.HGButton98.ToolTipActive = True
        Me.HGButton98.ToolTipText = "Imprimer"
        '
        'HGButton99
        '
        Me.HGButton99.BackColor1 = System.Drawing.Color.White
        Me.HGButton99.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton99.BorderHover = True
        Me.HGButton99.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton99.BorderNormal = True
        Me.HGButton99.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton99.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton99.ImageIndex = 0
        Me.HGButton99.ImageString = "MiseEnPage"
        Me.HGButton99.Location = New System.Drawing.Point(223, 2)
        Me.HGButton99.Name = "HGButton99"
        Me.HGButton99.Size = New System.Drawing.Size(24, 24)
        Me.HGButton99.TabIndex = 0
        Me.HGButton99.Tag = "TRACE_MEP"
        Me.HGButton99.ToolTipActive = True
        Me.HGButton99.ToolTipText = "Mise en page"
        '
        'HGButton95
        '
        Me.HGButton95.BackColor1 = System.Drawing.Color.White
        Me.HGButton95.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton95.BorderHover = True
        Me.HGButton95.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton95.BorderNormal = True
        Me.HGButton95.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton95.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.HGButton95.ImageIndex = 0
        Me.HGButton95.ImageString = "DatabaseConnect"
        Me.HGButton95.Location = New System.Drawing.Point(252, 2)
        Me.HGButton95.Name = "HGButton95"
        Me.HGButton95.Size = New System.Drawing.Size(24, 24)
        Me.HGButton95.TabIndex = 0
        Me.HGButton95.Tag = "TRACE_ATTRIBUTS"
        Me.HGButton95.ToolTipActive = True
        Me.HGButton95.ToolTipText = "Attributs de la trace"
        '
        'HoverGradientButton14
        '
        Me.HoverGradientButton14.BackColor1 = System.Drawing.SystemColors.ControlDark
        Me.HoverGradientButton14.BackColor2 = System.Drawing.SystemColors.ControlDark
        Me.HoverGradientButton14.BorderHover = True
        Me.HoverGradientButton14.BorderHoverColor = System.Drawing.Color.Black
        Me.HoverGradientButton14.BorderNormal = True
        Me.HoverGradientButton14.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeSeparateur
        Me.HoverGradientButton14.HoverForeColor = System.Drawing.Color.Empty
        Me.HoverGradientButton14.Location = New System.Drawing.Point(281, 2)
        Me.HoverGradientButton14.Name = "HoverGradientButton14"
        Me.HoverGradientButton14.Size = New System.Drawing.Size(8, 24)
        Me.HoverGradientButton14.TabIndex = 22
        '
        'HGButton910
        '
        Me.HGButton910.BackColor1 = System.Drawing.Color.White
        Me.HGButton910.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton910.BorderHover = True
        Me.HGButton910.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton910.BorderNormal = True
        Me.HGButton910.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton910.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton910.ImageString = "Loupe"
        Me.HGButton910.Location = New System.Drawing.Point(294, 2)
        Me.HGButton910.Name = "HGButton910"
        Me.HGButton910.Size = New System.Drawing.Size(24, 24)
        Me.HGButton910.TabIndex = 16
        Me.HGButton910.Tag = "TRACE_ZOOM"
        Me.HGButton910.ToolTipActive = True
        Me.HGButton910.ToolTipText = "Afficher / Masquer le zoom"
        '
        'HGButton911
        '
        Me.HGButton911.BackColor1 = System.Drawing.Color.White
        Me.HGButton911.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton911.BorderHover = True
        Me.HGButton911.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton911.BorderNormal = True
        Me.HGButton911.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton911.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton911.ImageString = "LoupePlus"
        Me.HGButton911.Location = New System.Drawing.Point(323, 2)
        Me.HGButton911.Name = "HGButton911"
        Me.HGButton911.Size = New System.Drawing.Size(24, 24)
        Me.HGButton911.TabIndex = 19
        Me.HGButton911.Tag = "TRACE_ZOOMPLUS"
        Me.HGButton911.ToolTipActive = True
        Me.HGButton911.ToolTipText = "Agrandir"
        '
        'HGButton912
        '
        Me.HGButton912.BackColor1 = System.Drawing.Color.White
        Me.HGButton912.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton912.BorderHover = True
        Me.HGButton912.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton912.BorderNormal = True
        Me.HGButton912.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton912.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton912.ImageString = "LoupeMoins"
        Me.HGButton912.Location = New System.Drawing.Point(352, 2)
        Me.HGButton912.Name = "HGButton912"
        Me.HGButton912.Size = New System.Drawing.Size(24, 24)
        Me.HGButton912.TabIndex = 18
        Me.HGButton912.Tag = "TRACE_ZOOMMOINS"
        Me.HGButton912.ToolTipActive = True
        Me.HGButton912.ToolTipText = "Réduire"
        '
        'HGButton913
        '
        Me.HGButton913.BackColor1 = System.Drawing.Color.White
        Me.HGButton913.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton913.BorderHover = True
        Me.HGButton913.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton913.BorderNormal = True
        Me.HGButton913.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton913.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton913.ImageString = "Main"
        Me.HGButton913.Location = New System.Drawing.Point(381, 2)
        Me.HGButton913.Name = "HGButton913"
        Me.HGButton913.Size = New System.Drawing.Size(24, 24)
        Me.HGButton913.TabIndex = 17
        Me.HGButton913.Tag = "TRACE_MAIN"
        Me.HGButton913.ToolTipActive = True
        Me.HGButton913.ToolTipText = "Mode Déplacer"
        '
        'HGButton914
        '
        Me.HGButton914.BackColor1 = System.Drawing.Color.White
        Me.HGButton914.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton914.BorderHover = True
        Me.HGButton914.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton914.BorderNormal = True
        Me.HGButton914.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton914.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton914.ImageString = "FlecheNormale"
        Me.HGButton914.Location = New System.Drawing.Point(410, 2)
        Me.HGButton914.Name = "HGButton914"
        Me.HGButton914.Size = New System.Drawing.Size(24, 24)
        Me.HGButton914.TabIndex = 20
        Me.HGButton914.Tag = "TRACE_NORMAL"
        Me.HGButton914.ToolTipActive = True
        Me.HGButton914.ToolTipText = "Mode normal"
        '
        'HGButton915
        '
        Me.HGButton915.BackColor1 = System.Drawing.Color.White
        Me.HGButton915.BackColor2 = System.Drawing.SystemColors.Control
        Me.HGButton915.BorderHover = True
        Me.HGButton915.BorderHoverColor = System.Drawing.Color.Red
        Me.HGButton915.BorderNormal = True
        Me.HGButton915.ButtonType = SELRAZO.Windows.Forms.HoverGradientButton.HoverButtonType.TypeCheck
        Me.HGButton915.HoverForeColor = System.Drawing.Color.Empty
        Me.HGButton915.ImageString = "Distance"
        Me.HGButton915.Location = New System.Drawing.Point(439, 2)
        Me.HGButton915.Name = "HGButton915"
        Me.HGButton915.Size = New System.Drawing.Size(24, 24)
        Me.HGButton915.TabIndex = 21
        Me.HGButton915.Tag = "TRACE_DISTANCE"
        Me.HGButton915.ToolTipActive = True
        Me.HGButton915.ToolTipText = "Calcul de distances"
        '
        'Mother
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1008, 790)
        Me.Controls.Add(Me.PanelDonnees)
        Me.Controls.Add(Me.PanelJournal)
        Me.Controls.Add(Me.HBBandBas)
        Me.Controls.Add(Me.PanelExplo)
        Me.Controls.Add(Me.PanelBDD)
        Me.Controls.Add(Me.PanelEditeurLigne)
        Me.Controls.Add(Me.PanelProperties)
        Me.Controls.Add(Me.PanelCalque)
        Me.Controls.Add(Me.ToolBarXP5)
        Me.Controls.Add(Me.ToolBarXP2)
        Me.Controls.Add(Me.ToolBarXP1)
        Me.Controls.Add(Me.ToolBarXP6)
        Me.Controls.Add(Me.St)
        Me.Controls.Add(Me.ToolbarXP7)
        Me.Controls.Add(Me.ToolbarXP8)
        Me.Controls.Add(Me.ToolbarXP9)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.Menu = Me.MainMenu1
        Me.Name = "Mother"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cynorel 10.0"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.HBBand1.ResumeLayout(False)
        Me.HBBand2.ResumeLayout(False)
        Me.HBBand6.ResumeLayout(False)
        Me.ToolBarXP1.ResumeLayout(False)
        Me.ToolBarXP2.ResumeLayout(False)
        Me.TabControl3.ResumeLayout(False)
        Me.TabPage20.ResumeLayout(False)
        Me.TabPage22.ResumeLayout(False)
        Me.TabPage23.ResumeLayout(False)
        Me.TabPage24.ResumeLayout(False)
        Me.TabPage25.ResumeLayout(False)
        Me.TabPage26.ResumeLayout(False)
        Me.TabPage27.ResumeLayout(False)
        CType(Me.P1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.P4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ToolBarXP5.ResumeLayout(False)
        Me.ToolBarXP6.ResumeLayout(False)
        Me.HBBand5.ResumeLayout(False)
        Me.ToolbarXP7.ResumeLayout(False)
        Me.HBBand7.ResumeLayout(False)
        Me.ToolbarXP8.ResumeLayout(False)
        Me.HBBand8.ResumeLayout(False)
        Me.ToolbarXP9.ResumeLayout(False)
        Me.HBBand9.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
