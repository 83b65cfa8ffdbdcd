' Main MDI window of the program: it builds the docked panels, tool tabs and status bar, opens and
' reuses child windows of several kinds (maps, GPS, data tables, program editor, projects,
' databases, a single chart), and forwards events from the explorer, the database tree and the
' data grid to the active map. The constructor and LateBindingInitialiation build the controls,
' Maman_Load restores saved panel settings, opens what the command line names and clears IsLoad,
' and only then do the activation handlers run. On every child activation Mother_MdiChildActivate
' swaps toolbars, menus, tab pages and panels to suit the child's type. Files named on a later
' launch arrive through a registered window message in WndProc, carried as global atoms and queued
' in ArrayCommandLineExterne until a terminating message processes them.
Option Strict Off
Option Explicit On

Imports Selrazo.Config
Imports System.IO
Imports System.IO.Path
Imports System.Environment
Imports System.Text
Imports Selrazo.Data
Imports Selrazo.Data.Formes
Imports Selrazo.Editeur
Imports Selrazo.Graph
Imports Selrazo.Graph.Formes
Imports Selrazo.Projet
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Utilities
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Formes
Imports Selrazo.Parseur

Public Class MyParent

#Region "Declaration"
    ''' <summary>
    ''' Windows sends this message when the application gains or loses activation; WndProc reads its
    ''' WParam, non-zero on activation and zero on deactivation, to show or hide the child windows'
    ''' floating tool windows.
    ''' </summary>
    Public Const WM_ACTIVATEAPP As Integer = &H1C
    ''' <summary>
    ''' Base of the range of private window messages; the two edit-control message ids below are
    ''' offsets from it, 0x400 + 0x3B = 0x43B and 0x400 + 0x45 = 0x445.
    ''' </summary>
    Const WM_USER As Integer = &H400
    Const EM_GETEVENTMASK As Integer = WM_USER + &H3B
    Const EM_SETEVENTMASK As Integer = WM_USER + &H45

    ''' <summary>
    ''' Id returned by RegisterWindowMessage in Maman_Load for the shared message name; WndProc
    ''' compares each incoming message against it.
    ''' </summary>
    Private _wmUserId As Int32
    ''' <summary>
    ''' True from construction until the end of Maman_Load. While it is set,
    ''' Mother_MdiChildActivate, ActiverFenetre and CacheFenetres return at once, so windows opened
    ''' during start-up do not rebuild the layout; TraiteLigneDeCommande also reads it to maximize a
    ''' chart opened at start-up.
    ''' </summary>
    Private IsLoad As Boolean = True

    Private LockDonneesVisible As Boolean = False
    ''' <summary>
    ''' When True, Mother_MdiChildActivate, ActiverFenetre and CacheFenetres all return without
    ''' touching toolbars, tabs or tool windows.
    ''' </summary>
    Private LockActivateChild As Boolean = False
    ''' <summary>
    ''' Queue of arguments to process. LigneDeCommande fills it from the process command line and
    ''' WndProc fills it atom by atom from a later launch; TraiteLigneDeCommande reads only item 0
    ''' (the file) and item 1 (a "1" asks to run it).
    ''' </summary>
    Private ArrayCommandLineExterne As New ArrayList

#End Region

#Region "Constructeurs"
    ''' <summary>
    ''' Font size of the label last selected in the property grid, or of the label whose style
    ''' ChangeGroupe last copied to the other labels of its group.
    ''' </summary>
    Private mTailleLabelOrigine As Single
    Private ignoreNcActivate As Boolean = False

    ''' <summary>
    ''' The steps run in a fixed order: designer controls first, then the panels created in
    ''' LateBindingInitialiation, then z-order, then the child-window classes, and the panels
    ''' receive their content controls only once all of these exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        LateBindingInitialiation()

        ' Windows Forms docks controls from the back of the z-order to the front, so each
        ' SendToBack here pushes a bar behind the previous one. The status bar St, sent last, is
        ' docked first and takes the bottom edge; the menu strip takes the top edge before the
        ' toolbars, and all of them are placed before the side panels added in
        ' LateBindingInitialiation.
        Me.ToolBarCarte.SendToBack()
        Me.ToolbarPGM.SendToBack()
        Me.ToolbarDONNEES.SendToBack()
        Me.ToolbarGRAPH.SendToBack()
        Me.ToolbarGPS.SendToBack()
        Me.ToolbarPROJET.SendToBack()
        Me.ToolbarDB.SendToBack()
        Me.BarreFenetre.SendToBack()
        Me.MenuStrip1.SendToBack()
        St.SendToBack()

        ' Each child-window class receives this form before any window of that kind is created.
        Cartes.LoadFlow(Me)
        PgmEdit.LoadFlow(Me)
        Donnees.LoadFlow(Me)
        GPS.LoadFlow(Me)
        Formes.MyProjet.LoadFlow(Me)
        Graphique.LoadFlow(Me)
        BaseDeDonnees.LoadFlow(Me)

        ' Double buffering together with painting only in WM_PAINT avoids the separate background
        ' erase, which reduces flicker when panels are swapped.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' The layers control goes straight into the first pane of PanelCalque, while the other
        ' panels take their content through AddControl.
        Me.PanelCalque.Panel1.Controls.Add(Me.CalquesControl)

        Me.PanelDonnees.AddControl(DC)
        Me.PanelJournal.AddControl(RT)
        Me.PanelProperties.AddControl(PG)
        ' ChangeDock is called right after AddControl, for the properties panel and for the line
        ' editor panel alike.
        Me.PanelProperties.ChangeDock()
        Me.PanelExplo.AddControl(Me.TabControl3)
        Me.PanelExplo.Flottant = False
        Me.PanelEditeurLigne.AddControl(ED)
        Me.PanelEditeurLigne.ChangeDock()
        Me.PanelBDD.AddControl(Me.TreeBDD)
        ' The tree shows the same database collection that Maman_Load lists in the database
        ' toolbar.
        Me.TreeBDD.Databases = Selrazo.Data.Declarations.DataBases

        Dim strVers As String

        strVers = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        Dim strVers0() As String = strVers.Split("."c)
        strVers = strVers0(0) & "." & strVers0(1) & "." & strVers0(2)
        Dim Version As Integer
        Integer.TryParse(strVers0(0) & strVers0(1), Version)
        Selrazo.Config.Déclarations.CONFIG.GENERAL.Version = Version
        Me.Text = System.Reflection.Assembly.GetExecutingAssembly.GetName.Name & " " & strVers
        Me.Text &= " (x86)"
    End Sub
#End Region

#Region "Construction des Objets"
    ''' <summary>
    ''' Creates and lays out, in the style of designer code, the tool controls, the docking panels,
    ''' the tab pages of TabControl3 and the status bar. It must run before the constructor's
    ''' docking calls, which use these fields. Only the explorer page is put in TabControl3 here;
    ''' the other pages are added and removed by Mother_MdiChildActivate.
    ''' </summary>
    Private Sub LateBindingInitialiation()
        RT = New LogControl()
        PG = New PropertyGrid()
        SplitterCalque = New Selrazo.Windows.Forms.MySplitterHorizontal()
        TabControl3 = New System.Windows.Forms.TabControl()
        TabPage20 = New System.Windows.Forms.TabPage()
        Explo = New Cynorel.Formes.Explo()
        CalquesControl = New Selrazo.Carte.Formes.Calques.CalqueControl()
        TabPage21 = New System.Windows.Forms.TabPage()
        OutilsProjetControl = New Selrazo.Projet.Formes.Controls.MyOutilsControl()
        TabPage22 = New System.Windows.Forms.TabPage()
        TabPage26 = New System.Windows.Forms.TabPage()
        TabPage27 = New System.Windows.Forms.TabPage()
        ZoomControl = New Selrazo.Carte.Formes.Zoom.ZoomControl()
        ProjectionsControl = New Selrazo.Carte.Formes.Transformations.Geo.ProjectionsControl()
        TraceInfoControl = New Selrazo.Carte.Formes.Transformations.Geo.TraceInfoControl()
        TabPage23 = New System.Windows.Forms.TabPage()
        ClipBoardControl = New Selrazo.Carte.Formes.Calques.ClipBoardControl()
        TabPage24 = New System.Windows.Forms.TabPage()
        GraphToolControl = New Selrazo.Graph.Formes.GraphToolControl()
        TabPage25 = New System.Windows.Forms.TabPage()
        GraphCalqueControl = New Selrazo.Graph.Formes.GraphCalqueControl()
        TreeBDD = New Selrazo.Data.Formes.Database.DatabaseExplo()
        PanelExplo = New Selrazo.Windows.Forms.MyDockFormPanelNew()
        PanelBDD = New Selrazo.Windows.Forms.MyDockFormPanelNew()
        PanelJournal = New Selrazo.Windows.Forms.MyDockFormPanelNew()
        PanelProperties = New Selrazo.Windows.Forms.MyDockFormPanelNew()
        PanelEditeurLigne = New Selrazo.Windows.Forms.MyDockFormPanelNew()
        PanelCalque = New Selrazo.Windows.Forms.MyDockFormPanelNew()
        St = New Selrazo.Windows.Forms.MyProgressStatus()
        P1 = New System.Windows.Forms.StatusBarPanel()
        P2 = New System.Windows.Forms.StatusBarPanel()
        P3 = New System.Windows.Forms.StatusBarPanel()
        P4 = New System.Windows.Forms.StatusBarPanel()
        FD = New FontDialog()
        CDCol = New ColorDialog()
        PanelDonnees = New Selrazo.Windows.Forms.MyDockFormPanelCarteNew()
        DC = New Selrazo.Data.DonneeControl()
        ED = New Selrazo.Data.Formes.MyLigneEditeurCtrl()
        ' Layout is suspended on every container touched here and resumed at the end with
        ' ResumeLayout(False), so all the property settings below are applied without intermediate
        ' layout passes.
        Me.TabControl3.SuspendLayout()
        Me.TabPage20.SuspendLayout()
        Me.TabPage22.SuspendLayout()
        Me.TabPage23.SuspendLayout()
        Me.TabPage24.SuspendLayout()
        Me.TabPage25.SuspendLayout()
        Me.TabPage26.SuspendLayout()
        Me.TabPage27.SuspendLayout()
        ' BeginInit/EndInit bracket the status bar panels' property changes so they are applied as
        ' one batch.
        CType(Me.P1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.P4, System.ComponentModel.ISupportInitialize).BeginInit()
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
        'SplitterCalque
        '
        Me.SplitterCalque.ColorItem = System.Drawing.Color.Black
        Me.SplitterCalque.Dock = System.Windows.Forms.DockStyle.Top
        Me.SplitterCalque.Location = New System.Drawing.Point(0, 400)
        Me.SplitterCalque.Name = "SplitterCalque"
        ' The splitter sits between ProjectionsControl, docked at the top, and ZoomControl, which
        ' fills the rest of the page.
        Me.SplitterCalque.Orientation = Selrazo.Windows.Forms.MySplitterHorizontal.Oriente.Haut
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
        ' No map is bound yet; SetCarteControl binds one when a map or GPS window becomes active.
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
        ' Controls added later lie further back in the z-order and are docked first, so
        ' ProjectionsControl (added last, Dock Top) takes the top 400 pixels, the splitter goes
        ' just below it, and ZoomControl, with Fill, takes whatever height is left.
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
        ' Like the layers control of the map, the chart layers control starts unbound;
        ' SetGraphControl binds it to the chart.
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
        ' The database tree panel stays hidden until a database window becomes active, and in that
        ' case it takes the explorer's place.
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
        Me.PanelJournal.Orientation = Selrazo.Windows.Forms.MyDockFormPanelNew.OrientationPanel.vertical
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
        ' Four status panels, each with AutoSize Spring, share the bar's width; the first is
        ' owner-drawn.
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
        ' The map data panel starts hidden; Mother_MdiChildActivate hides it again on every
        ' activation.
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
        'MyParent
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(1008, 790)
        ' The first control added is the frontmost and is docked last. The panels are added in
        ' front of the toolbars, menu and status bar that the constructor later sends back, so
        ' those bars take the window edges first and the panels dock inside the space that is
        ' left.
        Me.Controls.Add(Me.PanelDonnees)
        Me.Controls.Add(Me.PanelJournal)
        Me.Controls.Add(Me.PanelExplo)
        Me.Controls.Add(Me.PanelBDD)
        Me.Controls.Add(Me.PanelEditeurLigne)
        Me.Controls.Add(Me.PanelProperties)
        Me.Controls.Add(Me.PanelCalque)
        Me.Controls.Add(Me.St)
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
        ' ResumeLayout(False) restores layout without forcing a pass now; the form is laid out
        ' when it is first shown.
        Me.ResumeLayout(False)

    End Sub

#End Region

#Region "Initialisation"

    ''' <summary>
    ''' Start-up sequence. Messages and event hooks are set up, saved panel settings are restored, a
    ''' default map may open, the command line is processed, the tool controls are bound, and IsLoad
    ''' is cleared. Because activations were ignored while IsLoad was set, the handler is then
    ''' called by hand to build the toolbars and panels for the child that is active at that point.
    ''' </summary>
    Private Sub Maman_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A second launch must register the same name to obtain the same message id, since
        ' RegisterWindowMessage gives equal ids for equal names.
        Dim sy As New System.Text.StringBuilder("WM_CYNOREL")
        ' Only Windows hands a second launch's arguments over; elsewhere no message carries this id.
        _wmUserId = If(Environment.OSVersion.Platform = PlatformID.Win32NT, ONE_INSTANCE_APP.MyStart.RegisterWindowMessage(sy), -1)
        ' Mono raises no MdiChildActivate when the last child window closes: raised when it leaves.
        AddHandler Me.Controls.OfType(Of MdiClient)().First().ControlRemoved, Sub() If Me.MdiChildren.Length = 0 Then Mother_MdiChildActivate(Me, EventArgs.Empty)

        ' Each database name in the shared collection goes into the database toolbar's list, in
        ' the order in which the collection enumerates them.
        Dim __B As Selrazo.Data.Database.MyDatabase
        Dim de As DictionaryEntry
        For Each de In Selrazo.Data.Declarations.DataBases
            __B = CType(de.Value, Selrazo.Data.Database.MyDatabase)
            BaseDeDonnees.GetButtonListeDB.Items.Add(__B.DatabaseName)
        Next
        RT.ReInitOptions()
        Me.PanelDonnees.Epingle = True
        DC.IsFond = True

        ' These values are the ones that SauveParametresFenetres records, so the journal and
        ' explorer panels come back with their saved size and pinned state.
        Me.PanelJournal.DimensionMax = CONFIG.GENERAL.JournalHeight
        Me.PanelJournal.Epingle = CONFIG.GENERAL.IsJournalEpingle
        Me.PanelExplo.DimensionMax = CONFIG.GENERAL.ExplorateurWidth
        Me.PanelExplo.Epingle = CONFIG.GENERAL.IsExplorateurEpingle
        Me.PanelDonnees.Visible = False
        Me.PanelJournal.Visible = Selrazo.Config.Déclarations.CONFIG.GENERAL.IsJournalVisible
        Me.PanelExplo.Visible = Selrazo.Config.Déclarations.CONFIG.GENERAL.IsExplorateurVisible
        ' The default map window is opened without its tools; its tools are loaded at the end of
        ' this method.
        If Selrazo.Config.Déclarations.CONFIG.GENERAL.IsCarteVisible Then
            NouvelleFENETRECarte(False)
        End If
        ' The command line is processed while IsLoad is still True, so any window it opens does
        ' not trigger the activation handler.
        LigneDeCommande()


        ' The map tools are bound here by hand, because the activation handler returned early for
        ' windows opened during start-up; with no map or chart open, this binding is skipped.
        If Champs.CC.Count > 0 Then
            Me.CalquesControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AddCalqueControl(CalquesControl)
            Me.ZoomControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
            Me.ProjectionsControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
            Me.ClipBoardControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
        End If

        If Not (Champs.Graph Is Nothing) Then
            Me.GraphToolControl.SetGraphControl(Champs.Graph.GR)
            Me.GraphCalqueControl.SetGraphControl(Champs.Graph.GR)
        End If
        ' The journal receives the start date and time, the licence information and an empty line.
        Fonctions.InfoLog(Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Mother.17", "DATE", Now.ToLongDateString & " " & Now.ToLongTimeString))
        Fonctions.InfoLog("NOTE:" & vbTab & Selrazo.Config.MyLicenceProvider.MyLicence.GetInfoLicence())
        Fonctions.InfoLog("")

        ' From here on, child activations rebuild the toolbars, tabs and panels.
        IsLoad = False

        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
        Me.Visible = True
        Me.Activate()
        If CONFIG.GENERAL.IsMessageMAJ Then
            ONE_INSTANCE_APP.MyStart.CheckForMiseAjour(False)
            ' An update accepted here has ended the program, whose files the updater replaces.
            If Me.IsDisposed Then Exit Sub
        End If
        ' Called with Nothing arguments; the handler uses neither of them and works only from
        ' ActiveMdiChild.
        Mother_MdiChildActivate(Nothing, Nothing)
        If Me.ActiveMdiChild IsNot Nothing Then Me.ActiveMdiChild.WindowState = FormWindowState.Maximized
        ' Loads the tools of the active map, which covers the default map opened above without
        ' them.
        If Champs.CC.Count > 0 Then Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
    End Sub

#End Region

#Region "Gestion de la ligne de commande"
    ''' <summary>
    ''' GetCommandLineArgs puts the executable's path first; AddCommandLineExterne drops that entry,
    ''' so only file arguments reach the queue. The queue is cleared first, so arguments from an
    ''' earlier pass cannot mix in.
    ''' </summary>
    Private Sub LigneDeCommande()
        Dim sCmdLine As String = System.Environment.CommandLine.ToString
        ArrayCommandLineExterne.Clear()
        Dim i As Integer
        For i = 0 To System.Environment.GetCommandLineArgs.Length - 1
            AddCommandLineExterne(System.Environment.GetCommandLineArgs(i))
        Next
        TraiteLigneDeCommande()
    End Sub
#End Region

#Region "Gestion des fenetres MDI"

    ''' <summary>
    ''' Rebuilds the main window around the active child. The steps are: lock the chart's redraw,
    ''' reset toolbars and menu, tell each window collection which child is now active, remove every
    ''' tool tab, reset the panels to defaults, then let the branch for the child's type add its
    ''' tabs, show its panels and bind its tools. The method is also called directly from Maman_Load
    ''' and, when the last child window closes, from the MdiClient hook.
    ''' </summary>
    Private Sub Mother_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate

        If IsLoad Then Exit Sub
        If LockActivateChild Then Exit Sub
        ' The chart's redraw stays locked after this point until the chart window itself is
        ' activated; its branch below clears the lock and redraws it.
        If Champs.Graph IsNot Nothing Then Champs.Graph.GR.IsLockRedraw = True

        ' Layout is suspended while toolbars, tab pages and panels are swapped, and resumed at the
        ' end of this handler. Any early exit added between these two points would leave it
        ' suspended.
        If Not IsLoad Then Me.SuspendLayout()
        ReInitBoutonsDeLaToolBar()

        ' Each collection of map, GPS and program windows is told which child is now active.
        Champs.CC.CacheFenetres(Me.ActiveMdiChild)
        Champs.GPSC.CacheFenetres(Me.ActiveMdiChild)
        Champs.PGM.CacheFenetres(Me.ActiveMdiChild)
        ' Zoom control redraws are locked while tab pages move, and unlocked right after each
        ' batch of removals or additions.
        Me.ZoomControl.LockRedraw = True
        Me.TabControl3.SuspendLayout()
        ' All tab pages are removed first, then each branch adds back only its own pages. The
        ' order of the Add calls is the order of the tabs. A focus left in a page goes to the tab
        ' control first: Mono hands it on from a removed page before lowering the selected index.
        If Me.TabControl3.Contains(Me.PanelExplo.ActiveControl) Then Me.TabControl3.Select()
        Me.TabControl3.Controls.Remove(Me.TabPage20)
        Me.TabControl3.Controls.Remove(Me.TabPage22)
        Me.TabControl3.Controls.Remove(Me.TabPage23)
        Me.TabControl3.Controls.Remove(Me.TabPage24)
        Me.TabControl3.Controls.Remove(Me.TabPage25)
        Me.TabControl3.Controls.Remove(Me.TabPage26)
        Me.TabControl3.Controls.Remove(Me.TabPage27)
        Me.TabControl3.ResumeLayout(False)
        Me.ZoomControl.LockRedraw = False
        ' Default panel state for every child type: journal as configured, explorer shown, all the
        ' others hidden. The branches below change only the panels they need.
        PanelDonnees.Visible = False
        PanelEditeurLigne.Visible = False
        PanelProperties.Visible = False
        PanelBDD.Visible = False
        PanelJournal.Visible = Selrazo.Config.Déclarations.CONFIG.GENERAL.IsJournalVisible
        PanelExplo.Visible = True
        PanelCalque.Visible = False

        ' Map tabs, in this order: explorer, zoom and projections, clipboard. The journal and the
        ' line editor are hidden.
        If TypeOf Me.ActiveMdiChild Is Cartes Then
            PanelJournal.Visible = False
            PanelEditeurLigne.Visible = False
            'Afficher les fenetres dans le parent
            Champs.CC.AfficheFenetres()
            ' The tools are bound to the collection's active item rather than to ActiveMdiChild,
            ' so that item must be the map that has just been activated.
            Me.CalquesControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AddCalqueControl(CalquesControl)

            Me.ZoomControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
            Me.ProjectionsControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
            Me.ClipBoardControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)

            Me.CalquesControl.Visible = True
            Me.ProjectionsControl.Visible = True
            Me.ZoomControl.Visible = True
            Me.ClipBoardControl.Visible = True
            Me.CalquesControl.Invalidate()

            Me.ZoomControl.LockRedraw = True
            Me.TabControl3.SuspendLayout()
            Me.TabControl3.Controls.Add(Me.TabPage20)
            Me.TabControl3.Controls.Add(Me.TabPage22)
            Me.TabControl3.Controls.Add(Me.TabPage23)
            Me.TabControl3.ResumeLayout(True)
            Me.ZoomControl.LockRedraw = False


            Me.PanelCalque.Visible = False
            PanelDonnees.Visible = False

            For Each ToutCtrl As Control In Me.Controls
                Console.WriteLine(ToutCtrl.Name)
            Next
        ElseIf TypeOf Me.ActiveMdiChild Is GPS Then
            Me.PanelJournal.Visible = False
            Me.PanelCalque.Visible = True
            Champs.GPSC.AfficheFenetres()
            CalquesControl.SetCarteControl(Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1)

            Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1.AddCalqueControl(CalquesControl)

            Me.ZoomControl.SetCarteControl(Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1)
            Me.ProjectionsControl.SetCarteControl(Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1)

            Me.TraceInfoControl.SetCarteControl(Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1)

            Me.CalquesControl.Visible = True
            Me.PanelCalque.Visible = True
            Me.ProjectionsControl.Visible = True
            Me.ZoomControl.Visible = True
            Me.TraceInfoControl.Visible = True
            Me.CalquesControl.Invalidate()

            Me.ZoomControl.LockRedraw = True
            Me.TabControl3.SuspendLayout()
            Me.TabControl3.Controls.Add(Me.TabPage20)
            Me.TabControl3.Controls.Add(Me.TabPage22)
            Me.TabControl3.Controls.Add(Me.TabPage26)
            Me.TabControl3.ResumeLayout(True)
            Me.ZoomControl.LockRedraw = False

        ElseIf TypeOf Me.ActiveMdiChild Is Donnees Then
            Me.ZoomControl.LockRedraw = True
            Me.TabControl3.SuspendLayout()
            Me.TabControl3.Controls.Add(Me.TabPage20)
            Me.TabControl3.ResumeLayout(True)
            Me.ZoomControl.LockRedraw = False

        ElseIf TypeOf Me.ActiveMdiChild Is Graphique Then
            Me.PanelJournal.Visible = False
            Me.PanelProperties.Visible = True
            Me.ZoomControl.LockRedraw = True
            Me.TabControl3.SuspendLayout()
            Me.GraphToolControl.SetGraphControl(Champs.Graph.GR)
            Me.GraphCalqueControl.SetGraphControl(Champs.Graph.GR)

            Me.TabControl3.Controls.Add(Me.TabPage24)
            Me.TabControl3.Controls.Add(Me.TabPage25)
            Me.TabControl3.Controls.Add(Me.TabPage20)
            Me.TabControl3.ResumeLayout(True)
            Champs.Graph.GR.IsLockRedraw = False
            Me.ZoomControl.LockRedraw = False
            Champs.Graph.GR.RefreshGraph()

        ElseIf TypeOf Me.ActiveMdiChild Is PgmEdit Then
            Champs.PGM.AfficheFenetres()
            Me.ZoomControl.LockRedraw = True
            Me.TabControl3.SuspendLayout()
            Me.TabControl3.Controls.Add(Me.TabPage20)
            Me.TabControl3.ResumeLayout(True)
            Me.ZoomControl.LockRedraw = False
        ElseIf TypeOf Me.ActiveMdiChild Is Formes.MyProjet Then
            Me.ZoomControl.LockRedraw = True
            Me.TabControl3.SuspendLayout()
            Me.TabControl3.Controls.Add(Me.TabPage27)
            Me.TabControl3.Controls.Add(Me.TabPage20)
            Me.TabControl3.ResumeLayout(True)
            Me.ZoomControl.LockRedraw = False
        ElseIf TypeOf Me.ActiveMdiChild Is BaseDeDonnees Then
            Me.PanelExplo.Visible = False
            Me.PanelBDD.Visible = True
            Champs.BDD.AfficheFenetres()
        End If
        ' Resuming the layout does not repaint by itself, so the window is refreshed and
        ' invalidated with its children.
        If IsLoad = False Then Me.ResumeLayout()
        If IsLoad = False Then Me.Refresh() : Me.Invalidate(True)
    End Sub

    ''' <summary>
    ''' Each map window remembers whether its data panel and its line editor panel are visible;
    ''' changes are recorded only while a map is the active child.
    ''' </summary>
    Private Sub PanelDonnees_VisibleChange(ByVal Sender As Object, ByVal Visible As Boolean) Handles PanelDonnees.VisibleChange, PanelEditeurLigne.VisibleChange
        If TypeOf Me.ActiveMdiChild Is Cartes Then
            If Sender Is PanelEditeurLigne Then CType(Me.ActiveMdiChild, Cartes).IsPanelEditeurVisible = Visible
            If Sender Is PanelDonnees Then CType(Me.ActiveMdiChild, Cartes).IsPanelDonneesVisible = Visible
        End If
    End Sub

    ''' <summary>
    ''' All seven toolbars are hidden first, then only the one for the active child's type is shown,
    ''' and that child builds its own menu. A DatabaseDonnees child leaves every toolbar hidden and
    ''' the menu unchanged; with no child at all, the main window's own menus are rebuilt.
    ''' </summary>
    Private Sub ReInitBoutonsDeLaToolBar()
        Me.ToolBarCarte.Visible = False
        Me.ToolbarPGM.Visible = False
        Me.ToolbarGRAPH.Visible = False
        Me.ToolbarGPS.Visible = False
        Me.ToolbarDONNEES.Visible = False
        Me.ToolbarPROJET.Visible = False
        Me.ToolbarDB.Visible = False
        If TypeOf Me.ActiveMdiChild Is Cartes Then
            Me.ToolBarCarte.Visible = True
            CType(Me.ActiveMdiChild, Cartes).CreeMenu()
        ElseIf TypeOf Me.ActiveMdiChild Is GPS Then
            Me.ToolbarGPS.Visible = True
            CType(Me.ActiveMdiChild, GPS).CreeMenu()
        ElseIf TypeOf Me.ActiveMdiChild Is Donnees Then
            Me.ToolbarDONNEES.Visible = True
            CType(Me.ActiveMdiChild, Donnees).CreeMenu()
        ElseIf TypeOf Me.ActiveMdiChild Is PgmEdit Then
            Me.ToolbarPGM.Visible = True
            CType(Me.ActiveMdiChild, PgmEdit).CreeMenu()
        ElseIf TypeOf Me.ActiveMdiChild Is Formes.MyProjet Then
            Me.ToolbarPROJET.Visible = True
            CType(Me.ActiveMdiChild, Formes.MyProjet).CreeMenu()
        ElseIf TypeOf Me.ActiveMdiChild Is BaseDeDonnees Then
            Me.ToolbarDB.Visible = True
            CType(Me.ActiveMdiChild, BaseDeDonnees).CreeMenu()
        ElseIf TypeOf Me.ActiveMdiChild Is Graphique Then 'met a jour le menu
            Me.ToolbarGRAPH.Visible = True
            CType(Me.ActiveMdiChild, Graphique).CreeMenu()
        ElseIf TypeOf Me.ActiveMdiChild Is DatabaseDonnees Then

        ElseIf Me.ActiveMdiChild Is Nothing Then
            ' No child window to build the menu bar: the main window's own menus (Données, Fenêtre, Aide).
            ClearParentMenu()
            AddParentMenu()
        End If
    End Sub

#End Region

#Region "Main Menu Code"

    ''' <summary>
    ''' Removes every top-level menu item; AddParentMenu then adds the main window's own menus.
    ''' </summary>
    Friend Sub ClearParentMenu()
        Me.MenuStrip1.SuspendLayout()
        Me.MenuStrip1.Items.Clear()
        Me.MenuStrip1.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Builds the three top-level menus. MergeIndex 30, 31 and 32 set their positions when a
    ''' child's menu is merged into this strip. On a MenuStrip the string overload of Add creates a
    ''' ToolStripMenuItem, so taking back the last item as one works (Option Strict Off allows the
    ''' implicit narrowing).
    ''' </summary>
    Friend Sub AddParentMenu()
        Me.MenuStrip1.Items.Add(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Carte.10").ToString).MergeIndex = 30
        'DONNEES
        Dim ToolStripItemDonnees As ToolStripMenuItem = Me.MenuStrip1.Items.Item(Me.MenuStrip1.Items.Count - 1)
        Me.MenuStrip1.Items.Add(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11").ToString).MergeIndex = 31
        'FENETRE
        Dim ToolStripItemFenetre As ToolStripMenuItem = Me.MenuStrip1.Items.Item(Me.MenuStrip1.Items.Count - 1)
        Me.MenuStrip1.Items.Add(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12").ToString).MergeIndex = 32
        'AIDE
        Dim ToolStripItemAide As ToolStripMenuItem = Me.MenuStrip1.Items.Item(Me.MenuStrip1.Items.Count - 1)

        ' Each menu has one shared handler, which finds the clicked entry by its index in the
        ' drop-down list, separators included. Adding, removing or reordering an entry here
        ' therefore shifts the cases in MenuFenetre_Click or MenuAide_Click.
        Dim phandlerFen As EventHandler = AddressOf MenuFenetre_Click
        Dim phandler As EventHandler = AddressOf MenuAide_Click
        MyMenuManager.SetMenuDonnees(ToolStripItemDonnees)

        'Affichage
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.1"), phandlerFen, Keys.F3))
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.2"), phandlerFen, Keys.None))
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.3"), phandlerFen, Keys.F4))
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.4"), phandlerFen, Keys.F5))
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.5"), phandlerFen, Keys.None))
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.6"), phandlerFen, Keys.None))
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.7"), phandlerFen, Keys.None))
        ToolStripItemFenetre.DropDownItems.Add(New ToolStripSeparator())
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.8"), phandlerFen, Keys.F6))
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.9"), phandlerFen, Keys.F7))
        ToolStripItemFenetre.DropDownItems.Add(New ToolStripSeparator())
        ToolStripItemFenetre.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.11.10"), phandlerFen, Keys.None))

        'Aide
        ToolStripItemAide.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12.1"), phandler, Keys.Control Or Keys.H))
        ToolStripItemAide.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12.2"), phandler, Keys.None))
        ToolStripItemAide.DropDownItems.Add(New ToolStripSeparator())
        ToolStripItemAide.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12.3"), phandler, Keys.None))
        ToolStripItemAide.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12.4"), phandler, Keys.None))
        ToolStripItemAide.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12.5"), phandler, Keys.None))
        ToolStripItemAide.DropDownItems.Add(New ToolStripSeparator())
        ToolStripItemAide.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12.6"), phandler, Keys.None))
        ToolStripItemAide.DropDownItems.Add(New MyToolStripMenuItem(Selrazo.Config.Déclarations.NEWLANG.GetItemByNumber("Mother.12.7"), phandler, Keys.None))

        Me.MenuStrip1.ResumeLayout(False)
        ' PerformLayout lays out the new items right away.
        Me.MenuStrip1.PerformLayout()

    End Sub

#End Region

#Region "Fin du programme"
    ''' <summary>
    ''' MdiChildren returns a fresh array, so closing children inside the loop does not disturb the
    ''' iteration. Temporary files are deleted only after every child has been asked to close.
    ''' </summary>
    Private Sub Mother_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        For Each f As Form In Me.MdiChildren
            f.Close()
        Next
        Selrazo.Config.Fonctions.DestructionFichiersTemporaires()
    End Sub
#End Region

#Region "Affichage de formulaire par la MotherForm"
    ''' <summary>
    ''' Opens the structure dialog for the table in Path: the database editor when the table is
    ''' backed by a database, the file structure editor otherwise. Returns True only when the dialog
    ''' ends with OK; DC_Proprietes then reloads the data.
    ''' </summary>
    Friend Function AssistantProprietes(ByVal Path As String) As Boolean
        Dim DT As New MyTable
        DT.Fichier = Path
        If DT.IsDataBaseTable Then
            Dim StructItem As New Selrazo.Data.Formes.Database.CreateStructure(DT.DataBaseTable.DataBase, DT.DataBaseTable)
            If StructItem.ShowDialog = DialogResult.OK Then
                Return True
            End If
        Else
            Dim MyProp As New Selrazo.Data.Formes.Variables.StructureTable(DT)
            If MyProp.ShowDialog() = DialogResult.OK Then Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The export assistant for the table Path. The syntax it builds is compiled by the language,
    ''' and shown in a script window when the assistant is asked to.
    ''' </summary>
    Friend Sub AssistantExporter(ByVal Path As String)
        ' The handlers are attached before ShowDialog because the dialog is modal and raises
        ' Compile and AffichePGM while it is open.
        Dim F As New Selrazo.Data.AssistEXPORTER(Path)
        AddHandler F.Compile, AddressOf ONE_INSTANCE_APP.MyStart.DB_CompileSilent
        AddHandler F.AffichePGM, AddressOf AfficheCodePGM
        F.ShowDialog()
    End Sub

    ''' <summary>
    ''' Opens a program editor if none exists, then appends the code to the active editor's text.
    ''' </summary>
    Private Sub AfficheCodePGM(ByVal Code As String)
        If Champs.PGM.Count = 0 Then NouvelleFENETREPGM()
        Champs.PGM(Champs.PGM.ActiveIndex).RT.AjoutePGMText(Code)
    End Sub

    ''' <summary>
    ''' Nothing happens if the file does not exist. When a map is the active child, the import
    ''' targets that map's control; otherwise it uses the standalone import form. The CSV and DBF
    ''' methods below follow the same pattern.
    ''' </summary>
    Friend Sub AssistantImportExcelDirect(ByVal Path As String)
        If Not IO.File.Exists(Path) Then Exit Sub
        If TypeOf ActiveMdiChild Is Cartes Then
            Dim F As New Selrazo.Carte.Formes.Variables.DonneesImportExcel(CType(ActiveMdiChild, Cartes).CartesControl1, Path)
            F.ShowDialog()
        Else
            Dim F As New Selrazo.Data.Formes.Variables.DonneesImportExcel(Path)
            F.ShowDialog()
        End If
    End Sub

    Friend Sub AssistantImportCSVDirect(ByVal Path As String)
        If Not IO.File.Exists(Path) Then Exit Sub
        If TypeOf ActiveMdiChild Is Cartes Then
            Dim F As New Selrazo.Carte.Formes.Variables.DonneesImportCSV(CType(ActiveMdiChild, Cartes).CartesControl1, Path)
            F.ShowDialog()
        Else
            Dim F As New Selrazo.Data.Formes.Variables.DonneesImportCSV(Path)
            F.ShowDialog()
        End If
    End Sub

    Friend Sub AssistantImportDBFDirect(ByVal Path As String)
        If Not IO.File.Exists(Path) Then Exit Sub
        If TypeOf ActiveMdiChild Is Cartes Then
            Dim F As New Selrazo.Carte.Formes.Variables.DonneesImportDBF(CType(ActiveMdiChild, Cartes).CartesControl1, Path)
            F.ShowDialog()
        Else
            Dim F As New Selrazo.Data.Formes.Variables.DonneesImportDBF(Path)
            F.ShowDialog()
        End If
    End Sub

    ''' <summary>
    ''' Records the sizes and pinned states of the journal and explorer panels, which Maman_Load
    ''' restores at the next start.
    ''' </summary>
    Friend Sub SauveParametresFenetres()
        CONFIG.GENERAL.JournalHeight = Me.PanelJournal.DimensionMax
        CONFIG.GENERAL.IsJournalEpingle = Me.PanelJournal.Epingle
        CONFIG.GENERAL.ExplorateurWidth = Me.PanelExplo.DimensionMax
        CONFIG.GENERAL.IsExplorateurEpingle = Me.PanelExplo.Epingle
    End Sub

#End Region


#Region "Menu"

    ''' <summary>
    ''' The clicked item's index in its drop-down list chooses the action, as laid out in
    ''' AddParentMenu; indexes 7 and 10 are separators and have no case.
    ''' </summary>
    Private Sub MenuFenetre_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MyMI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim a As Integer = MyMI.GetCurrentParent.Items.IndexOf(MyMI)

        Select Case a
            Case 0
                AfficheCarte()
            Case 1
                AfficheGPS()
            Case 2
                AfficheDonnees()
            Case 3
                AffichePGM()
            Case 4
                AfficheBDD()
            Case 5
                AfficheGraphique()
            Case 6
                AfficheProjet()
            Case 8
                Me.PanelJournal.Visible = Not Me.PanelJournal.Visible
            Case 9
                Me.PanelExplo.Visible = Not Me.PanelExplo.Visible
            Case 11
                Dim DF As New Library()
                DF.ShowDialog()
        End Select
    End Sub

    ''' <summary>
    ''' Chooses the action by the item's index in the help menu. The licence user is read first
    ''' because the web page case passes it on, though the other cases do not use it.
    ''' </summary>
    Private Sub MenuAide_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MySerial As String = MyLicenceProvider.MyLicence.GetLicenceUser()
        Dim MyMI As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim a As Integer = MyMI.GetCurrentParent.Items.IndexOf(MyMI)
        Select Case a
            Case 0
                ' The help file is opened through the shell from the folder registered under the
                ' "AIDE" library; any failure, such as a missing file, shows a warning instead.
                Try
                    Process.Start(IO.Path.Combine(CONFIG.GENERAL.mLibs("AIDE"), "AideCynorel.pdf"))
                Catch ex As Exception
                    Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Config.20") 'Fichier d'aide non disponible
                End Try
            Case 1
                ' The web page is opened through the shell, and the licence user is added as a
                ' query parameter only when it is not empty.
                Try
                    Dim strDefault As String = "http:\\www.cartoediteur.example\php\start.php?var=FromApp"
                    If MySerial <> "" Then
                        strDefault &= "&UTILISATEUR=" & MySerial
                    End If
                    Process.Start(strDefault)
                Catch ex As Exception
                    Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Config.11")
                End Try
            Case 3
                Dim MySF As New Formes.DemandeDeLicence
                MySF.ShowDialog()
            Case 4
                Dim MySF As New Formes.SaisieLicence
                MySF.ShowDialog()
            Case 5
                ' True marks a check asked for from the menu, as opposed to the automatic one in
                ' Maman_Load, which passes False.
                ONE_INSTANCE_APP.MyStart.CheckForMiseAjour(True)
            Case 7
                ' The culture is set only for the current thread's UI and saved in the
                ' configuration; menus and forms that already exist keep their texts until they
                ' are built again.
                CONFIG.GENERAL.Culture = "fr-FR"
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(CONFIG.GENERAL.Culture)
                Selrazo.Config.Configuration.MyCONFIG.Save()
                Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Config.21")
            Case 8
                CONFIG.GENERAL.Culture = "en-US"
                System.Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(CONFIG.GENERAL.Culture)
                Selrazo.Config.Configuration.MyCONFIG.Save()
                Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Config.21")
        End Select
    End Sub

    ''' <summary>
    ''' Brings the active map forward if one exists, otherwise creates one with its tools loaded.
    ''' The other Affiche methods below follow this pattern for their own window kinds.
    ''' </summary>
    Private Sub AfficheCarte()
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
            Champs.CC(Champs.CC.ActiveIndex).Visible = True
            ' Mono's BringToFront makes an MDI child the active one without raising MdiChildActivate.
            Champs.CC(Champs.CC.ActiveIndex).Activate()
        Else
            Me.NouvelleFENETRECarte(True)
        End If
    End Sub

    Private Sub AfficheGPS()
        If Champs.GPSC.Count > 0 Then
            Champs.GPSC(Champs.GPSC.ActiveIndex).BringToFront()
            Champs.GPSC(Champs.GPSC.ActiveIndex).Visible = True
            Champs.GPSC(Champs.GPSC.ActiveIndex).Activate()
        Else
            Me.NouvelleFENETREGPS()
        End If
    End Sub

    Private Sub AfficheBDD()
        If Champs.BDD.Count > 0 Then
            Champs.BDD(Champs.BDD.ActiveIndex).BringToFront()
            Champs.BDD(Champs.BDD.ActiveIndex).Visible = True
            Champs.BDD(Champs.BDD.ActiveIndex).Activate()
        Else
            Me.NouvelleFENETREBDD()
        End If
    End Sub

    Private Sub AfficheDonnees()
        If Champs.DonC.Count > 0 Then
            Champs.DonC(Champs.DonC.ActiveIndex).BringToFront()
            Champs.DonC(Champs.DonC.ActiveIndex).Visible = True
            Champs.DonC(Champs.DonC.ActiveIndex).Activate()
        Else
            Me.NouvelleFENETREDonnees()
        End If
    End Sub

    Private Sub AffichePGM()
        If Champs.PGM.Count > 0 Then
            ' The editor's handle is recorded as the current editor before it is brought forward,
            ' just as NouvelleFENETREPGM does for a new editor.
            Selrazo.Config.Déclarations.EditeurIntPtr = Champs.PGM(Champs.PGM.ActiveIndex).Handle
            Champs.PGM(Champs.PGM.ActiveIndex).BringToFront()
            Champs.PGM(Champs.PGM.ActiveIndex).Visible = True
            Champs.PGM(Champs.PGM.ActiveIndex).Activate()
        Else
            Me.NouvelleFENETREPGM()
        End If
    End Sub

    ''' <summary>
    ''' Toggles the journal panel, like item 8 of the window menu.
    ''' </summary>
    Private Sub AfficheJournal()
        Me.PanelJournal.Visible = Not Me.PanelJournal.Visible
    End Sub

    ''' <summary>
    ''' A single chart window exists at most, held in Champs.Graph rather than in a collection.
    ''' </summary>
    Private Sub AfficheGraphique()
        If Not Champs.Graph Is Nothing Then
            Champs.Graph.BringToFront()
            Champs.Graph.Visible = True
            Champs.Graph.Activate()
        Else
            Me.NouvelleFENETREGraphique()
        End If
    End Sub

    Private Sub AfficheProjet()
        If Champs.ProjetC.Count > 0 Then
            ' Reading Handle creates the project tools control's window if it does not exist yet.
            ' The handle is recorded only when an existing project window is brought forward.
            Selrazo.Config.Déclarations.ToolBarProjetIntPtr = Me.OutilsProjetControl.Handle
            Champs.ProjetC(Champs.ProjetC.ActiveIndex).BringToFront()
            Champs.ProjetC(Champs.ProjetC.ActiveIndex).Visible = True
            Champs.ProjetC(Champs.ProjetC.ActiveIndex).Activate()
        Else
            Me.NouvelleFENETREProjet()
        End If
    End Sub

    ''' <summary>
    ''' New child windows all follow one order: add to the collection, set MdiParent, apply the
    ''' saved rectangle and window state, then Show. Code that creates a window and then uses
    ''' ActiveIndex, as the explorer handlers do, relies on the collection pointing at the new
    ''' window.
    ''' </summary>
    Public Sub NouvelleFENETREPGM()
        Dim FEN As New PgmEdit
        Champs.PGM.Add(FEN)
        Champs.PGM(Champs.PGM.Count - 1).MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTPGM
        Champs.PGM(Champs.PGM.Count - 1).SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.PGM(Champs.PGM.Count - 1).WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.PGM(Champs.PGM.Count - 1).Show()
        'Si C'est l'éditeur en cours
        Selrazo.Config.Déclarations.EditeurIntPtr = Champs.PGM(Champs.PGM.Count - 1).Handle
    End Sub

    ''' <summary>
    ''' Replaces whatever Champs.Graph held with a new chart window, placed using the chart's own
    ''' saved rectangle.
    ''' </summary>
    Public Sub NouvelleFENETREGraphique()
        Champs.Graph = New Graphique
        Champs.Graph.MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTGraphique
        Champs.Graph.SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.Graph.WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.Graph.Show()

    End Sub

    ''' <summary>
    ''' With IsLoadTools False the caller loads the tools itself, usually after opening a file. The
    ''' layer list is refreshed once and then subscribed to the new map's ChangeListeCouches event,
    ''' so it follows later changes.
    ''' </summary>
    Public Sub NouvelleFENETRECarte(ByVal IsLoadTools As Boolean)
        Dim FEN As Cartes = New Cartes
        Champs.CC.Add(FEN)
        Champs.CC(Champs.CC.Count - 1).MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.CC(Champs.CC.Count - 1).SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.CC(Champs.CC.Count - 1).WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.CC(Champs.CC.Count - 1).Show()
        Champs.CC(Champs.CC.Count - 1).CartesControl1.LoadCarteDefaut()

        If IsLoadTools Then Champs.CC(Champs.CC.Count - 1).CartesControl1.LoadTools()
        Cartes.onChangeListeCouches()
        AddHandler Champs.CC(Champs.CC.Count - 1).CartesControl1.ChangeListeCouches, AddressOf Cartes.onChangeListeCouches
    End Sub

    ''' <summary>
    ''' GPS windows, like database and database-table windows, are placed with the map's saved
    ''' rectangle.
    ''' </summary>
    Public Sub NouvelleFENETREGPS()
        Dim FEN As GPS = New GPS
        Champs.GPSC.Add(FEN)
        Champs.GPSC(Champs.GPSC.Count - 1).MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.GPSC(Champs.GPSC.Count - 1).SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.GPSC(Champs.GPSC.Count - 1).WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.GPSC(Champs.GPSC.Count - 1).Show()
    End Sub

    Public Sub NouvelleFENETREBDD()
        Dim FEN As BaseDeDonnees = New BaseDeDonnees
        Champs.BDD.Add(FEN)
        Champs.BDD(Champs.BDD.Count - 1).MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.BDD(Champs.BDD.Count - 1).SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.BDD(Champs.BDD.Count - 1).WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.BDD(Champs.BDD.Count - 1).Show()
    End Sub

    Public Sub NouvelleFENETREDonnees()
        Dim FEN As Donnees = New Donnees
        Champs.DonC.Add(FEN)
        Champs.DonC(Champs.DonC.Count - 1).MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTDonnees
        Champs.DonC(Champs.DonC.Count - 1).SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.DonC(Champs.DonC.Count - 1).WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.DonC(Champs.DonC.Count - 1).Show()
    End Sub

    ''' <summary>
    ''' Project windows are placed with the data window's saved rectangle.
    ''' </summary>
    Public Sub NouvelleFENETREProjet()
        Dim FEN As Formes.MyProjet = New Formes.MyProjet
        Champs.ProjetC.Add(FEN)
        Champs.ProjetC(Champs.ProjetC.Count - 1).MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTDonnees
        Champs.ProjetC(Champs.ProjetC.Count - 1).SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.ProjetC(Champs.ProjetC.Count - 1).WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.ProjetC(Champs.ProjetC.Count - 1).Show()
    End Sub

    Public Sub OuvreOPTIONS()
        Dim StartOptions As New FOptions
        StartOptions.ShowDialog()
    End Sub
#End Region

#Region "Gestionnaire event DC"
    ''' <summary>
    ''' Every handler of the data grid DC acts on the active map in Champs.CC and does nothing when
    ''' no map exists. Most of them update the map, rebind the grid with DCBind and bring the map
    ''' forward.
    ''' </summary>
    Private Sub DC_Recherche() Handles DC.Recherche
        If Champs.CC.Count > 0 Then Champs.CC(Champs.CC.ActiveIndex).CartesControl1.RechercheDonnees()
    End Sub

    Private Sub DC_Trier() Handles DC.Trier
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.TriMSH()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_Exporter(ByVal Path As String) Handles DC.Exporter
        AssistantExporter(Path)
    End Sub

    ''' <summary>
    ''' After the structure dialog ends with OK, the table is reopened in the grid and the active
    ''' map rebinds its data with DataBind(False); after a save, DC_Saved passes True instead.
    ''' </summary>
    Friend Sub DC_Proprietes(ByVal Path As String) Handles DC.Proprietes
        If Champs.Maman.AssistantProprietes(Path) Then
            Champs.Maman.DC.OuvreDonnees(Path)
            If Champs.CC.Count > 0 Then
                Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DataBind(False)
                Champs.CC(Champs.CC.ActiveIndex).BringToFront()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compiling is handed to the language module, with Silent passed through unchanged.
    ''' </summary>
    Private Sub DC_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean) Handles DC.CompileSilent
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile(StrCode, Silent)
    End Sub


    ''' <summary>
    ''' Copies TabIn to TabOut through the language module, passing KeepVars along.
    ''' </summary>
    Private Sub DC_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles DC.CopieFicSansDecomp
        Selrazo.Langage.m_FonctionsDivers.CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

    Private Sub DC_Saved() Handles DC.Saved
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DataBind(True)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeID(ByVal NomVar As String) Handles DC.ChangeID
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetIDVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String) Handles DC.ChangeNomVariable
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ChangeNomVariable(OldVar, NewVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ModifiedVariable(ByVal NomVar As String) Handles DC.ModifiedVariable
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ModifieVariable(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeIDORI(ByVal NomVar As String) Handles DC.ChangeIDORI
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetIDORIVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeRayonCercleVar(ByVal NomVar As String) Handles DC.ChangeRayonCercleVar
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetRayonCercleVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeIDDEST(ByVal NomVar As String) Handles DC.ChangeIDDEST
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetIDDESTVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeValeur(ByVal NomVar As String) Handles DC.ChangeValeur
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetValeurVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeCategorie(ByVal NomVar As String) Handles DC.ChangeCategorie
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetCategorieVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ChangeDiagrammes(ByVal NomVar As String) Handles DC.ChangeDiagrammes
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetDiagrammesVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.DCBind()
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' The selected rows are selected on the map as well; NomVar is not passed on.
    ''' </summary>
    Private Sub DC_SelectedCellules(ByVal NomVar As String, ByVal NumLignes As Selrazo.Data.Database.Index.MyRowIDArray) Handles DC.SelectedCellules
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SelectLignes(NumLignes)
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ResultatRechercheMultiple(ByVal A As Selrazo.Config.Index.MyRowIDArray) Handles DC.ResultatRechercheMultiple
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetResultatRechercheMultiple(A)
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_ResultatRechercheSimple(ByVal Index As Integer) Handles DC.ResultatRechercheSimple
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SelectLigne(Index)
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_SetEtiquettes(ByVal Var As MyVariable) Handles DC.SetEtiquettes
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetEtiquettes(Var)
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub

    Private Sub DC_CreerRapportStatistique(ByVal Var As MyVariable) Handles DC.CreerRapportStatistique
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.CreerRapportStatistique(Var)
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub
    Private Sub DC_SupprimeVariable(ByVal NomVar As String) Handles DC.SupprimeVariable
        If Champs.CC.Count > 0 Then
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetSupprimeVar(NomVar)
            Champs.CC(Champs.CC.ActiveIndex).BringToFront()
        End If
    End Sub
    ''' <summary>
    ''' The row is always loaded into the line editor. The map is asked to show the editor only if
    ''' its panel is hidden, so with no map the row is loaded but stays unseen.
    ''' </summary>
    Private Sub DC_EditeurDeLigne(ByVal NumLigne As Integer) Handles DC.EditeurDeLigne
        ED.Open(DC, NumLigne)
        If Not PanelEditeurLigne.Visible Then
            If Champs.CC.Count > 0 Then
                Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherEditeurLigne()
                Champs.CC(Champs.CC.ActiveIndex).BringToFront()
            End If
        End If
    End Sub

    ''' <summary>
    ''' While a map is the active child the panel is left to the map, and no separate window is
    ''' created; in every other case a floating window wraps the panel and its editor.
    ''' </summary>
    Private Sub PanelEditeurLigne_FenetreFlottante() Handles PanelEditeurLigne.FenetreFlottante
        If Not Me.ActiveMdiChild Is Nothing AndAlso TypeOf Me.ActiveMdiChild Is Cartes Then Exit Sub
        Dim F As New MyEditLigne(Me, PanelEditeurLigne, ED)
        F.Show()
    End Sub

    ''' <summary>
    ''' The floating journal window wraps the journal panel and its log control.
    ''' </summary>
    Private Sub PanelJournal_FenetreFlottante() Handles PanelJournal.FenetreFlottante
        Dim F As New MyJournal(Me, PanelJournal, RT)
        F.Show()
    End Sub

    Private Sub PanelProperties_FenetreFlottante() Handles PanelProperties.FenetreFlottante
        Dim F As New MyProperties(Me, PanelProperties, PG)
        F.Show()
    End Sub

    ''' <summary>
    ''' Each call opens a new window for the table, titled "database.table"; an already open window
    ''' for the same table is not reused.
    ''' </summary>
    Private Sub TreeBDD_OuvreDonnees(ByVal DT As Selrazo.Data.Database.MyDatabaseTable, ByVal IsTemporaire As Boolean) Handles Explo.OuvreDonnees, TreeBDD.OuvreDonnees
        Dim FEN As New DatabaseDonnees(DT, DT.DataBase.DatabaseName & "." & DT.TableName, IsTemporaire)
        Champs.BDDData.Add(FEN)
        Champs.BDDData(Champs.BDDData.Count - 1).MdiParent = Me
        Dim p_rectangle As Rectangle = CONFIG.GENERAL.RECTCarte
        Champs.BDDData(Champs.BDDData.Count - 1).SetBounds(p_rectangle.X, p_rectangle.Y, p_rectangle.Width, p_rectangle.Height)
        Champs.BDDData(Champs.BDDData.Count - 1).WindowState = CType(CONFIG.GENERAL.ChildWindowState, System.Windows.Forms.FormWindowState)
        Champs.BDDData(Champs.BDDData.Count - 1).Show()
    End Sub
    ''' <summary>
    ''' The explorer and the tree raise this event to ask for a list through the ByRef argument: the
    ''' active map's open layer paths, or an empty list when there is no map.
    ''' </summary>
    Private Sub GetListePathSELRAZOToUpperOpened(ByRef Liste As MyStringArray) Handles Explo.EventGetListePathSELRAZOToUpperOpened, TreeBDD.EventGetListePathSELRAZOToUpperOpened
        If Not Champs.CC Is Nothing AndAlso Champs.CC.Count <> 0 Then
            Liste = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListePathSELRAZOToUpperOpened()
        Else
            Liste = New MyStringArray()
        End If
    End Sub

    Private Sub GetListeIAVisible(ByRef Liste As MyBooleanArray) Handles Explo.EventGetListeIAVisible, TreeBDD.EventGetListeIAVisible
        If Not Champs.CC Is Nothing AndAlso Champs.CC.Count <> 0 Then
            Liste = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListeIAVisible()
        Else
            Liste = New MyBooleanArray
        End If
    End Sub

    ''' <summary>
    ''' Both lists are read from the active map, then the tree and the explorer are refreshed as
    ''' asked. The handlers below refresh whichever of the two views did not raise the event: an
    ''' event from the explorer refreshes the tree, and one from the tree refreshes the explorer.
    ''' </summary>
    Friend Sub TreeBDD_CalqueVisibleChanged(ByVal RefreshTree As Boolean, ByVal RefreshExplo As Boolean)
        If Champs.CC.Count = 0 Then Exit Sub
        Dim PathSELRAZOToUpperOpened As MyStringArray = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListePathSELRAZOToUpperOpened()
        Dim ListeIAVisible As MyBooleanArray = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetListeIAVisible()
        If RefreshTree Then TreeBDD.RefreshCarte(PathSELRAZOToUpperOpened, ListeIAVisible)
        If RefreshExplo Then Explo.RefreshCarte(PathSELRAZOToUpperOpened, ListeIAVisible)
    End Sub


    Private Sub TreeBDD_ActiveMSH(ByVal Sender As Object, ByVal PathMSH As String) Handles Explo.ActiveMSH, TreeBDD.ActiveMSH
        If Champs.CC.Count = 0 Then Exit Sub
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ActiverCouche(PathMSH)
    End Sub

    ''' <summary>
    ''' If no map exists one is created; its tools are loaded after the layer is opened, so they see
    ''' the new layer.
    ''' </summary>
    Private Sub TreeBDD_OuvreMSH(ByVal Sender As Object, ByVal PathMSH As String) Handles Explo.OuvreMSH, TreeBDD.OuvreMSH
        Dim NouvelleFenetre As Boolean = False
        If Champs.CC.Count = 0 Then NouvelleFENETRECarte(False) : NouvelleFenetre = True
        MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
        MyMenuManager.MenuOuvreMSH(PathMSH)
        If NouvelleFenetre Then Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
        If Sender Is Explo Then
            TreeBDD_CalqueVisibleChanged(True, False)
        Else
            TreeBDD_CalqueVisibleChanged(False, True)
        End If
    End Sub

    ''' <summary>
    ''' Adding, closing, unchecking and changing layers need an existing map and do nothing without
    ''' one; only opening and checking create a map.
    ''' </summary>
    Private Sub TreeBDD_AjouteMSH(ByVal Sender As Object, ByVal PathMSH As String) Handles Explo.AjouteMSH, TreeBDD.AjouteMSH
        If Champs.CC.Count = 0 Then Exit Sub
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AjouteCouche(PathMSH)
        If Sender Is Explo Then
            TreeBDD_CalqueVisibleChanged(True, False)
        Else
            TreeBDD_CalqueVisibleChanged(False, True)
        End If
    End Sub

    Private Sub TreeBDD_CloseMSH(ByVal Sender As Object, ByVal PathMSH As String) Handles Explo.CloseMSH, TreeBDD.CloseMSH
        If Champs.CC.Count = 0 Then Exit Sub
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.RemoveCouche(PathMSH)
        If Sender Is Explo Then
            TreeBDD_CalqueVisibleChanged(True, False)
        Else
            TreeBDD_CalqueVisibleChanged(False, True)
        End If
    End Sub

    Private Sub TreeBDD_ChangeTable(ByVal Sender As Object, ByVal PathMSH As String) Handles Explo.ChangeTable, TreeBDD.ChangeTable
        If Champs.CC.Count = 0 Then Exit Sub
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ChangeCoucheData(PathMSH)
    End Sub

    Private Sub TreeBDD_RenameTable(ByVal Sender As Object, ByVal oldPathMSH As String, ByVal NewPathMSH As String) Handles Explo.RenameTable, TreeBDD.RenameTable
        If Champs.CC.Count = 0 Then Exit Sub
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.RenameCouche(oldPathMSH, NewPathMSH)

    End Sub


    Private Sub Explo_Check(ByVal Sender As Object, ByVal PathSELRAZO As String) Handles Explo.Check, TreeBDD.Check
        Dim NouvelleFenetre As Boolean = False
        If Champs.CC.Count = 0 Then NouvelleFENETRECarte(False) : NouvelleFenetre = True
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AjouteCouche(PathSELRAZO)
        If NouvelleFenetre Then Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
        If Sender Is Explo Then
            TreeBDD_CalqueVisibleChanged(True, False)
        Else
            TreeBDD_CalqueVisibleChanged(False, True)
        End If

    End Sub

    Private Sub Explo_UnCheck(ByVal Sender As Object, ByVal PathSELRAZO As String) Handles Explo.UnCheck, TreeBDD.UnCheck
        If Champs.CC.Count = 0 Then Exit Sub
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.CacheCouche(PathSELRAZO)
        If Sender Is Explo Then
            TreeBDD_CalqueVisibleChanged(True, False)
        Else
            TreeBDD_CalqueVisibleChanged(False, True)
        End If

    End Sub

    ''' <summary>
    ''' The library is registered even if its folder does not exist; the return value only reports
    ''' whether the folder exists.
    ''' </summary>
    Public Function AjouteLib(ByVal Nom As String, ByVal Chemin As String) As Boolean
        CONFIG.GENERAL.Libs.Add(Nom, Chemin)

        If Directory.Exists(Chemin) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Returns False, and changes nothing, when no library has this name.
    ''' </summary>
    Public Function EffaceLib(ByVal Nom As String) As Boolean
        If CONFIG.GENERAL.Libs.NomExist(Nom) Then
            CONFIG.GENERAL.Libs.Remove(Nom)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Path and Fichier are joined without a separator, so Path must already end with one; this
    ''' holds for every double-click handler below.
    ''' </summary>
    Private Sub Explo_CARTE_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.CARTE_DblClick
        Dim NouvelleFenetre As Boolean = False
        If Champs.CC.Count = 0 Then NouvelleFENETRECarte(False) : NouvelleFenetre = True
        MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
        MyMenuManager.MenuOuvreCARTE(Path & Fichier)
        Champs.CC(Champs.CC.ActiveIndex).PathEtFile(Path & Fichier)
        If NouvelleFenetre Then Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

    Private Sub Explo_MSH_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MSH_DblClick
        Dim NouvelleFenetre As Boolean = False
        If Champs.CC.Count = 0 Then NouvelleFENETRECarte(False) : NouvelleFenetre = True
        MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
        MyMenuManager.MenuAjouteMSH(Path & Fichier)
        If NouvelleFenetre Then Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

    Private Sub Explo_MIR_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.IMG_DblClick, Explo.MIR_DblClick
        Dim NouvelleFenetre As Boolean = False
        If Champs.CC.Count = 0 Then NouvelleFENETRECarte(False) : NouvelleFenetre = True
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AjouteImageFond(Path & Fichier)
        If NouvelleFenetre Then Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

    ''' <summary>
    ''' Picks the window that receives the track. With no map and no GPS window, a new GPS window is
    ''' opened. If a map exists and is active, the map takes it; if a GPS window is active, that
    ''' window takes it. Otherwise a new GPS window is opened, for example when a GPS window exists
    ''' but a data window is active.
    ''' </summary>
    Private Sub Explo_GPX_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.GPX_DblClick
        Dim Ctrl As Selrazo.Carte.Base.Divers.ICarteControl
        If Champs.GPSC.Count = 0 And Champs.CC.Count = 0 Then
            NouvelleFENETREGPS()
            Ctrl = Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1
        ElseIf Champs.CC.Count > 0 And TypeOf Me.ActiveMdiChild Is Cartes Then
            Ctrl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
        ElseIf TypeOf Me.ActiveMdiChild Is GPS Then
            Ctrl = Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1
        Else
            NouvelleFENETREGPS()
            Ctrl = Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1
        End If

        Ctrl.OuvreGPX(Path & Fichier, True)
        'Rendre la fenetre gps visible
        Ctrl.AppliForm.BringToFront()

    End Sub

    Private Sub Explo_MIP_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIP_DblClick
        If Champs.ProjetC.Count = 0 Then
            NouvelleFENETREProjet()
        End If
        Champs.ProjetC(Champs.ProjetC.ActiveIndex).OuvrePROJET(Path & Fichier)
        Champs.ProjetC(Champs.ProjetC.ActiveIndex).BringToFront()
    End Sub

    ''' <summary>
    ''' Any exception, whether from reading the structure or from the dialog, ends in the same
    ''' invalid-file message.
    ''' </summary>
    Private Sub Explo_MIV_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIV_DblClick
        Dim MyVariable As New MyVariables
        Try
            MyVariable.OpenStructure(Path & Fichier)
            Dim MyF As New Selrazo.Parseur.Formes.Variables.StructureVars(MyVariable)
            MyF.ShowDialog()
        Catch ex As Exception
            MsgBox("Le fichier n'est pas un fichier dee structure valide !", MsgBoxStyle.Information, "Structure Cynorel")
        End Try

    End Sub
    Private Sub Explo_XLS_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.XLS_DblClick
        AssistantImportExcelDirect(Path & Fichier)
    End Sub

    Private Sub Explo_CSV_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.CSV_DblClick
        AssistantImportCSVDirect(Path & Fichier)
    End Sub

    Private Sub Explo_DBF_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.DBF_DblClick
        AssistantImportDBFDirect(Path & Fichier)
    End Sub

    ''' <summary>
    ''' Open returns Nothing for a file it cannot read, and then no dialog is shown.
    ''' </summary>
    Private Sub Explo_MIS_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIS_DblClick
        Dim Y As Selrazo.Utilities.Symboles.MySymbole = Selrazo.Utilities.Symboles.MySymbole.Open(Path & Fichier)
        If Not Y Is Nothing Then
            Dim F As New Selrazo.Utilities.Formes.Proprietes.SymboleProprietes(Y)
            F.ShowDialog()
        End If
    End Sub

    Private Sub Explo_SELRAZO_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.SELRAZO_DblClick
        If Champs.DonC.Count = 0 Then
            NouvelleFENETREDonnees()
        End If
        Champs.DonC(Champs.DonC.ActiveIndex).OuvreDONNEES(Path & Fichier)
        Champs.DonC(Champs.DonC.ActiveIndex).BringToFront()
    End Sub


    ''' <summary>
    ''' A file of any other kind opens in the program the system gives it.
    ''' </summary>
    Private Sub Explo_Autre_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.Autre_DblClick
        Try
            Process.Start(Path & Fichier)
        Catch ex As Exception
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Mother.1")
        End Try
    End Sub

    ''' <summary>
    ''' Only libraries that are also databases are renamed in the database collection. The renamed
    ''' database is then fetched under its new name and announced through onChange.
    ''' </summary>
    Private Sub Explo_RenameLibrairie(ByVal OldName As String, ByVal NewName As String) Handles Explo.RenameLibrairie
        If Not Selrazo.Data.Declarations.DataBases.DatabaseExiste(OldName) Then Exit Sub
        Selrazo.Data.Declarations.DataBases.RenameDB(OldName, NewName)
        Dim DB As Selrazo.Data.Database.MyDatabase = Selrazo.Data.Declarations.DataBases.Item(NewName)
        Selrazo.Data.Declarations.DataBases.onChange(DB)
    End Sub

    ''' <summary>
    ''' The folder and the file chosen in the explorer are shown in the first two status bar panels.
    ''' </summary>
    Private Sub Explo_AffichePanel(ByVal Index As Short, ByVal Message As String) Handles Explo.AffichePanel
        Fonctions.AfficheDansPanel(Index, Message)
    End Sub

    Private Sub GetIsDatabase(ByVal Name As String, ByRef IsDatabase As Boolean) Handles Explo.GetIsDatabase
        IsDatabase = Selrazo.Data.Declarations.DataBases.DatabaseExiste(Name)
    End Sub


    ''' <summary>
    ''' The file opens in the active program editor, or in a new one when none exists.
    ''' </summary>
    Private Sub Explo_MAT_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MAT_DblClick
        If Champs.PGM.Count = 0 Then
            NouvelleFENETREPGM()
        End If
        Champs.PGM(Champs.PGM.ActiveIndex).OuvrePGM(Path & Fichier)
        Champs.PGM(Champs.PGM.ActiveIndex).BringToFront()
    End Sub


    Private Sub Explo_SQL_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.SQL_DblClick
        If Champs.BDD.Count = 0 Then
            NouvelleFENETREBDD()
        End If
        Champs.BDD(Champs.BDD.ActiveIndex).OuvrePGMSQL(Path & Fichier)
        Champs.BDD(Champs.BDD.ActiveIndex).BringToFront()
    End Sub

    ''' <summary>
    ''' ReadWrite sharing lets the log be read while another process still has it open for writing.
    ''' The whole file is decoded as ISO-8859-1 and written to the journal, and any failure shows
    ''' the missing-or-invalid-file warning.
    ''' </summary>
    Private Sub Explo_LOG_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.LOG_DblClick
        Try
            Dim FS As New System.IO.FileStream(Path & Fichier, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
            Dim SR As New System.IO.StreamReader(FS, System.Text.Encoding.GetEncoding("iso-8859-1"))
            Dim strFileContent As String
            Try
                strFileContent = SR.ReadToEnd()
            Finally
                SR.Close()
                FS.Close()
            End Try
            Fonctions.InfoLog(strFileContent)
        Catch ex As Exception
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Mother.1") 'Impossible de charger le fichier car il est absent ou invalide."
        End Try
    End Sub

    ''' <summary>
    ''' When no chart exists, this handler creates one itself, with default bounds and state rather
    ''' than the saved rectangle that NouvelleFENETREGraphique applies.
    ''' </summary>
    Private Sub Explo_MMG_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MMG_DblClick
        Try
            If Champs.Graph Is Nothing Then
                Champs.Graph = New Graphique
                Champs.Graph.MdiParent = Me
                Champs.Graph.Show()
            End If
            Champs.Graph.LoadATTRIBUTS(Path & Fichier)
            Champs.Graph.BringToFront()

        Catch ex As Exception
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Mother.1") 'Impossible de charger le fichier car il est absent ou invalide."
        End Try

    End Sub

    ''' <summary>
    ''' Here a missing map is created with its tools already loaded, since nothing has to be opened
    ''' before them.
    ''' </summary>
    Private Sub Explo_RAPP_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.RAPP_DblClick
        If Champs.CC.Count = 0 Then
            NouvelleFENETRECarte(True)
        End If
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AjouteRAPP(Path & Fichier)
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

    Private Sub Explo_MIGLGD_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo.MIGLGD_DblClick
        If Champs.CC.Count = 0 Then
            NouvelleFENETRECarte(True)
        End If
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.OuvreMIGLGD(Path & Fichier)
        Champs.CC(Champs.CC.ActiveIndex).BringToFront()
    End Sub

#End Region

#Region "resize"

    ''' <summary>
    ''' Handles resizes of the zoom, clipboard and trace tab pages. It rebinds the zoom control, and
    ''' either the trace information or the clipboard control, to the active GPS window or map,
    ''' reinitializes the zoom and repaints. For other child types it does nothing.
    ''' </summary>
    Private Sub TabPage21_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage22.Resize, TabPage26.Resize, TabPage23.Resize

        If TypeOf Me.ActiveMdiChild Is GPS Then
            If Not Champs.GPSC Is Nothing Then
                If Champs.GPSC.Count > 0 Then
                    If Not Me.ZoomControl Is Nothing Then
                        Me.ZoomControl.Visible = True
                        If Not Champs.GPSC(Champs.GPSC.ActiveIndex) Is Nothing Then
                            Me.ZoomControl.SetCarteControl(Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1)
                            Me.ZoomControl.Init(Nothing, Nothing)
                            Me.ZoomControl.Invalidate(True)
                        End If
                    End If
                    If Not Me.TraceInfoControl Is Nothing Then
                        Me.TraceInfoControl.Visible = True
                        If Not Champs.GPSC(Champs.GPSC.ActiveIndex) Is Nothing Then
                            Me.TraceInfoControl.SetCarteControl(Champs.GPSC(Champs.GPSC.ActiveIndex).CartesControl1)
                            Me.TraceInfoControl.Invalidate(True)
                        End If
                    End If
                End If
            End If
        ElseIf TypeOf Me.ActiveMdiChild Is Cartes Then
            If (Not Champs.CC Is Nothing AndAlso Champs.CC.Count > 0) Then
                If Not Me.ZoomControl Is Nothing Then
                    Me.ZoomControl.Visible = True
                    If Not Champs.CC(Champs.CC.ActiveIndex) Is Nothing Then
                        Me.ZoomControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
                        Me.ZoomControl.Init(Nothing, Nothing)
                        Me.ZoomControl.Invalidate(True)
                    End If
                End If
                If Not Me.ClipBoardControl Is Nothing Then
                    Me.ClipBoardControl.Visible = True
                    If Not Champs.CC(Champs.CC.ActiveIndex) Is Nothing Then
                        Me.ClipBoardControl.SetCarteControl(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
                        Me.ClipBoardControl.Invalidate(True)
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#Region "GRAPHIQUE"

    ''' <summary>
    ''' The property grid edits a chart item. The edited item becomes the chart's selected object,
    ''' and its style is copied to its group. Its layer takes its visibility if IsVisible changed,
    ''' then a snapshot is saved before a partial redraw and repaint. The selected object is
    ''' expected to be a MyGraphItemFactory and the chart window must exist.
    ''' </summary>
    Private Sub propGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles PG.PropertyValueChanged
        Dim ObjT As MyGraphItemFactory = CType(PG.SelectedObject, MyGraphItemFactory)
        Champs.Graph.GR.Graph.mSelectedObj = ObjT

        ChangeGroupe(ObjT, Champs.Graph.GR.Graph)
        ' La visibilité de l'objet est celle de son calque, comme dans le panneau des calques.
        Dim Calque As Selrazo.Graph.Dessin.MyBMPCalque = Champs.Graph.GR.Graph.ListeBMP.Item(ObjT.Type.ToString & " " & ObjT.Groupe.ToString)
        If Calque IsNot Nothing AndAlso e.ChangedItem?.PropertyDescriptor?.Name = "IsVisible" Then Calque.Visible = ObjT.IsVisible
        Champs.Graph.GR.Graph.SaveSnapshot()
        Champs.Graph.GR.Graph.ReDrawPartiel(ObjT.Groupe, ObjT.Type)
        Champs.Graph.GR.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies the style of Ob to every other item of mGr with the same group and type. For example,
    ''' when one of three bars in group 1 is edited, the other two receive its bar type and fill.
    ''' Types not listed in the Select Case are left unchanged.
    ''' </summary>
    Private Sub ChangeGroupe(ByVal Ob As MyGraphItemFactory, ByVal mGr As MyGraph)

        For Each g As Selrazo.Graph.MyGraphItemFactory In mGr.mItems
            If Not g Is Ob AndAlso g.Groupe = Ob.Groupe AndAlso g.Type = Ob.Type Then
                Select Case g.Type
                    Case IGraphItem.TypeItem.Point
                        Dim pPoint As MyPoint = CType(g, MyPoint)
                        Dim pOrigine As MyPoint = CType(Ob, MyPoint)
                        pPoint.mBack.GetProprietesFrom(pOrigine.mBack) 'Couleur
                        ' The bullet is cloned so that each point holds its own instance and later
                        ' edits to one point do not reach the others.
                        pPoint.Puce = CType(pOrigine.Puce.Clone, Selrazo.Utilities.Dessin.MyPuce)
                    Case IGraphItem.TypeItem.Label
                        Dim pl As MyLabel = CType(g, MyLabel)
                        Dim pOrigine As MyLabel = CType(Ob, MyLabel)
                        pl.mPoliceValeurs.GetProprietesFromOpen(pOrigine.mPoliceValeurs, True) 'True car le dernier setting
                        mTailleLabelOrigine = pOrigine.mPoliceValeurs.F.Size
                    Case IGraphItem.TypeItem.LabelAbscisse
                        Dim pl As MyLabelAbscisse = CType(g, MyLabelAbscisse)
                        Dim pOrigine As MyLabelAbscisse = CType(Ob, MyLabelAbscisse)
                        pl.mPoliceValeurs.GetProprietesFromOpen(pOrigine.mPoliceValeurs, True) 'True car le dernier setting
                        mTailleLabelOrigine = pOrigine.mPoliceValeurs.F.Size
                    Case IGraphItem.TypeItem.LabelOrdonnee
                        Dim pl As MyLabelOrdonnee = CType(g, MyLabelOrdonnee)
                        Dim pOrigine As MyLabelOrdonnee = CType(Ob, MyLabelOrdonnee)
                        pl.mPoliceValeurs.GetProprietesFromOpen(pOrigine.mPoliceValeurs, True) 'True car le dernier setting
                        mTailleLabelOrigine = pOrigine.mPoliceValeurs.F.Size
                    Case IGraphItem.TypeItem.Titre
                        Dim pl As MyLabelTitre = CType(g, MyLabelTitre)
                        Dim pOrigine As MyLabelTitre = CType(Ob, MyLabelTitre)
                        pl.mTexte.GetProprietesFromOpen(pOrigine.mTexte, True) 'True car le dernier setting
                    ' Pies, circles and slices share only the border; axes and frames share only
                    ' the background.
                    Case IGraphItem.TypeItem.Pie, IGraphItem.TypeItem.Cercle, IGraphItem.TypeItem.Slice
                        g.Bord.GetProprietesFrom(Ob.Bord)
                    Case IGraphItem.TypeItem.Abscisse, IGraphItem.TypeItem.Ordonnee, IGraphItem.TypeItem.Cadre
                        g.mBack.GetProprietesFrom(Ob.mBack)
                    Case IGraphItem.TypeItem.Barre
                        ' Bars copy the bar type along with the fill.
                        Dim br As MyBarre = CType(g, MyBarre)
                        Dim brOrigine As MyBarre = CType(Ob, MyBarre)
                        br.TypeBarre = brOrigine.TypeBarre
                        br.mBack.GetProprietesFrom(brOrigine.mBack)
                    Case Else
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Records the font size of the label that has just been selected; other kinds of object leave
    ''' the stored size unchanged.
    ''' </summary>
    Private Sub propGrid_SelectedObjectsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PG.SelectedObjectsChanged
        If Me.PG.SelectedObject Is Nothing Then
            Exit Sub
        End If
        If TypeOf Me.PG.SelectedObject Is MyLabel Then
            mTailleLabelOrigine = CType(CType(Me.PG.SelectedObject, MyLabel).mPoliceValeurs.F.Size, Single)
        ElseIf TypeOf Me.PG.SelectedObject Is MyLabelAbscisse Then
            mTailleLabelOrigine = CType(CType(Me.PG.SelectedObject, MyLabelAbscisse).mPoliceValeurs.F.Size, Single)
        ElseIf TypeOf Me.PG.SelectedObject Is MyLabelOrdonnee Then
            mTailleLabelOrigine = CType(CType(Me.PG.SelectedObject, MyLabelOrdonnee).mPoliceValeurs.F.Size, Single)
        End If
    End Sub

#End Region

#Region "partie Self made instance"

#Region "Traitement de la ligne de commande"
    ''' <summary>
    ''' An argument is dropped if its upper-case form ends with "CYNOREL.EXE", so the program's own
    ''' path never counts as a file to open. For example, "C:\x\Cynorel.exe" "D:\a.mic" leaves only
    ''' "D:\a.mic".
    ''' </summary>
    Private Sub AddCommandLineExterne(ByVal Arg As String)
        If Not Arg.ToUpper.EndsWith("CYNOREL.EXE") Then
            ArrayCommandLineExterne.Add(Arg)
        End If
    End Sub

    ''' <summary>
    ''' Only the first queued argument is opened, and only if the file exists; otherwise nothing
    ''' happens. The case is chosen by the text after the last dot, in upper case. A second argument
    ''' of "1" starts a program or runs a project; for example "D:\p.mat" "1" opens the editor and
    ''' starts execution. A file name with no dot makes Substring throw, which ends in the warning.
    ''' Clearing the queue is left to the caller.
    ''' </summary>
    Private Sub TraiteLigneDeCommande()
        Try
            If 0 < ArrayCommandLineExterne.Count Then
                Dim CmdLine As String = CType(ArrayCommandLineExterne.Item(0), String)
                If IO.File.Exists(CmdLine) Then
                    Select Case CmdLine.Substring(CmdLine.LastIndexOf(".")).ToUpper
                        ' A schema file is accepted but opens nothing.
                        Case ".MIGSCHEMA"
                        Case ".MIC"
                            ' The map tools are loaded after the file is open, as in the explorer
                            ' handlers.
                            NouvelleFENETRECarte(False)
                            MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                            MyMenuManager.MenuOuvreCARTE(CmdLine)
                            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
                        Case ".MSH"
                            NouvelleFENETRECarte(False)
                            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.OuvreMSH(CmdLine, "", True)
                            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.LoadTools()
                        Case ".SELRAZO"
                            NouvelleFENETREDonnees()
                            Champs.DonC(Champs.DonC.ActiveIndex).OuvreDONNEES(CmdLine)
                            Champs.DonC(Champs.DonC.ActiveIndex).BringToFront()
                        Case ".MAT"
                            NouvelleFENETREPGM()
                            Champs.PGM(Champs.PGM.ActiveIndex).OuvrePGM(CmdLine)
                            If 1 < ArrayCommandLineExterne.Count Then
                                Select Case CType(ArrayCommandLineExterne.Item(1), String)
                                    Case "1"
                                        Champs.PGM(Champs.PGM.ActiveIndex).DemarreExecution()
                                End Select
                            End If
                            Champs.PGM(Champs.PGM.ActiveIndex).BringToFront()
                        Case ".MIP"
                            NouvelleFENETREProjet()
                            Champs.ProjetC(Champs.ProjetC.ActiveIndex).OuvrePROJET(CmdLine)
                            If 1 < ArrayCommandLineExterne.Count Then
                                Select Case CType(ArrayCommandLineExterne.Item(1), String)
                                    Case "1"
                                        Champs.ProjetC(Champs.ProjetC.ActiveIndex).Executer()
                                End Select
                            End If
                            Champs.ProjetC(Champs.ProjetC.ActiveIndex).BringToFront()
                        Case ".MMG"
                            If Champs.Graph Is Nothing Then
                                NouvelleFENETREGraphique()
                                ' Au démarrage, aucune fenêtre n'est encore agrandie : celle-ci, sans taille enregistrée, l'est avant l'ouverture, dont le graphique prend la taille d'export.
                                If IsLoad Then Champs.Graph.WindowState = FormWindowState.Maximized
                            End If
                            Champs.Graph.LoadATTRIBUTS(CmdLine)
                            Champs.Graph.BringToFront()

                    End Select
                End If

            End If
        Catch ex As Exception
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Mother.3") 'L'analyse des arguments de la ligne de commande a échouée"
        End Try

    End Sub
#End Region

#Region "Capture les infos de lancement d'un process partagé avancé"
    ''' <summary>
    ''' Handles the message registered under "WM_CYNOREL". A message with a non-zero LParam carries
    ''' one global atom naming one argument, and the atom is read, queued and deleted. A message
    ''' with a zero LParam ends the batch: the queued arguments are processed and the window is
    ''' activated. Every message, including these, still reaches MyBase.WndProc afterwards.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef msg As System.Windows.Forms.Message)
        ' LParam carries a global atom id, and the text it names is read into a buffer of 256
        ' characters. GlobalGetAtomName returns the length it copied, or 0 on failure, in which
        ' case the argument is skipped and the atom is left in place.
        If msg.HWnd.Equals(Me.Handle) And msg.Msg = _wmUserId Then
            If Not msg.LParam.Equals(IntPtr.Zero) Then
                Dim a As New System.Text.StringBuilder(256)
                If ONE_INSTANCE_APP.MyStart.GlobalGetAtomName(CType(msg.LParam.ToInt64, System.IntPtr), a, a.Capacity) > 0 Then
                    AddCommandLineExterne(a.ToString)
                    ONE_INSTANCE_APP.MyStart.GlobalDeleteAtom(CType(msg.LParam.ToInt64, System.IntPtr))
                End If
            Else
                ' The queue is processed and then cleared, so the next batch starts empty.
                TraiteLigneDeCommande()
                ArrayCommandLineExterne.Clear()
                ActiverFenetre()
            End If
            ' A result of 1 tells the sender that the message was handled.
            msg.Result = New IntPtr(1)
        End If

        MyBase.WndProc(msg)

        ' After the base handling, losing activation hides the children's tool windows and
        ' regaining it shows them again.
        If msg.Msg = WM_ACTIVATEAPP And msg.WParam.ToInt64 = 0 Then
            CacheFenetres()
        ElseIf msg.Msg = WM_ACTIVATEAPP And msg.WParam.ToInt64 <> 0 Then
            ActiverFenetre()
        End If
    End Sub

    ''' <summary>
    ''' The form is always activated, even during start-up. The tool windows of the active map, GPS
    ''' window or program editor are shown again, and for a map the menu manager is pointed back at
    ''' it and the layer list is refreshed.
    ''' </summary>
    Private Sub ActiverFenetre()
        Me.Activate()

        If IsLoad Then Exit Sub
        If LockActivateChild Then Exit Sub
        If Me.ActiveMdiChild Is Nothing Then Exit Sub
        If TypeOf Me.ActiveMdiChild Is Cartes Then
            CType(Me.ActiveMdiChild, Cartes).CartesControl1.AfficheFenetres()
            MyMenuManager.CarteControl = CType(Me.ActiveMdiChild, Cartes).CartesControl1
            Cartes.onChangeListeCouches()
        ElseIf TypeOf Me.ActiveMdiChild Is GPS Then
            CType(Me.ActiveMdiChild, GPS).CartesControl1.AfficheFenetres()
        ElseIf TypeOf Me.ActiveMdiChild Is PgmEdit Then
            CType(Me.ActiveMdiChild, PgmEdit).RT.AfficheFenetres()
        End If
    End Sub

    ''' <summary>
    ''' Passing Nothing to each collection means that no child is kept as active while the
    ''' application is inactive. Nothing is done during start-up, while locked, or when no child is
    ''' active.
    ''' </summary>
    Private Sub CacheFenetres()
        If IsLoad Then Exit Sub
        If LockActivateChild Then Exit Sub
        If Me.ActiveMdiChild Is Nothing Then
            Return
        End If
        Champs.CC.CacheFenetres(Nothing)
        Champs.GPSC.CacheFenetres(Nothing)
        Champs.PGM.CacheFenetres(Nothing)
    End Sub

#End Region

#End Region


End Class
