' Sets up and tears down the map user control, and links it to the data panel, its companion
' windows and the licence level. LoadControle stores the owner form and the DC panel, fills the
' panel's group list, loads the cursors and attaches the event handlers. LoadCarteDefaut then
' picks a starting map from the configuration. The Set and Remove handler pairs are guarded by
' IsDCHandled and IsCCHandled, so repeated calls neither double nor miss a subscription.
' SetFonctionnement and IsExpire turn AccesCynorel into flags on mCarte or into a refusal.
Imports Selrazo.Data
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Carte.Formes.Carres
Imports System.IO
Imports Selrazo.Utilities
Imports System.ComponentModel
Imports Selrazo.Config
Imports Selrazo.Carte.Couches.Vecteurs
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Polygones
Imports Selrazo.Carte.Couches.Textes
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Formes.Tools
Imports Fonctions
Imports Selrazo.Carte.Formes.Calques
Imports Selrazo.Carte.Base.Les_menus_associés
Imports Selrazo.Carte.Formes.Transformations.Geo
Imports Selrazo.Carte.Formes.Zoom
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Fichiers
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Parseur.MyExpression

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements Base.Divers.ICarteControl

#Region "Déclaration des événements"

#End Region

#Region "RPZ"

    ''' <summary>
    ''' Designer components are released only when disposing is True, but mCarte and oLic are
    ''' released on every call. Each field is set to Nothing afterwards, so a second Dispose skips
    ''' those blocks. onFinProgress runs after the map is disposed, and then a full collection is
    ''' forced.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Arrêt protée de toute ressource
        If disposing AndAlso Not (components Is Nothing) Then
            components.Dispose()
        End If
        If mCarte IsNot Nothing Then
            mCarte.Dispose()
            onFinProgress()
            GC.SuppressFinalize(mCarte)
            GC.Collect()
            mCarte = Nothing
        End If
        If oLic IsNot Nothing Then
            oLic.Dispose()
            oLic = Nothing
        End If
        MyBase.Dispose(disposing)
    End Sub

#End Region

    ''' <summary>
    ''' Declared WithEvents, but its mouse, paint and wheel events are attached by SetHandlers
    ''' through AddHandler rather than by Handles clauses.
    ''' </summary>
    Public WithEvents P As MyPBox

#Region "Déclarations des boutons"

#End Region

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
    'Peut être modifiée à l'aide du Concepteur Windows Form.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CartesControl))
        Me.RT = New System.Windows.Forms.RichTextBox()
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.IL162 = New System.Windows.Forms.ImageList(Me.components)
        Me.IsAjuste = New Selrazo.Windows.Forms.Button(Me.components)
        Me.P = New Selrazo.Carte.MyPBox()
        CType(Me.P, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RT
        '
        Me.RT.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RT.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RT.ForeColor = System.Drawing.Color.SteelBlue
        Me.RT.Location = New System.Drawing.Point(56, 32)
        Me.RT.Name = "RT"
        Me.RT.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RT.Size = New System.Drawing.Size(648, 280)
        Me.RT.TabIndex = 4
        Me.RT.Text = ""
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
        'IsAjuste
        '
        Me.IsAjuste.BackColor = System.Drawing.Color.LightSteelBlue
        Me.IsAjuste.Location = New System.Drawing.Point(336, 208)
        Me.IsAjuste.Name = "IsAjuste"
        Me.IsAjuste.Size = New System.Drawing.Size(80, 24)
        Me.IsAjuste.TabIndex = 81
        Me.IsAjuste.Text = "Ajuster"
        Me.IsAjuste.UseVisualStyleBackColor = False
        Me.IsAjuste.Visible = False
        '
        'P
        '
        Me.P.BackColor = System.Drawing.Color.White
        Me.P.Dock = System.Windows.Forms.DockStyle.Fill
        Me.P.Location = New System.Drawing.Point(0, 0)
        Me.P.Name = "P"
        Me.P.Size = New System.Drawing.Size(752, 440)
        Me.P.TabIndex = 2
        Me.P.TabStop = False
        '
        'CartesControl
        '
        Me.Controls.Add(Me.IsAjuste)
        Me.Controls.Add(Me.RT)
        Me.Controls.Add(Me.P)
        Me.Name = "CartesControl"
        Me.Size = New System.Drawing.Size(752, 440)
        CType(Me.P, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' IsFond is tested before IsRaster, so when both are set the background file wins. A missing
    ''' background file, or neither flag, falls back to the manual open menu.
    ''' </summary>
    Public Sub LoadCarteDefaut()
        If Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsFond Then
            'Chargement du fond de carte par défaut
            Dim tmp As String = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GetDefautFondDeCarte()
            If File.Exists(tmp) Then
                OuvreMSH(tmp, "", True)
            Else
                'Chargement manuel
                MenuCarte.MyMenuManager.MenuOuvreMSH()
            End If
        ElseIf Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IsRaster Then
            'Ouverture du raster par défaut
            Dim [Long] As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon1
            Dim Lat As Double = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat1
            ' CInt rounds halves to the even integer, so a zoom level of 12.5 gives 12 and 13.5
            ' gives 14.
            Dim z As Integer = CInt(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.zLevel)
            ' Enum.Parse is called with ignoreCase True, so a configured name that differs only in
            ' letter case still matches. A name that matches no member throws ArgumentException,
            ' and the raster is not opened.
            Dim OpenStreet As MyOpenStreetMap.TileTypeEnum = CType([Enum].Parse(GetType(MyOpenStreetMap.TileTypeEnum), Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.OpenRaster, True), MyOpenStreetMap.TileTypeEnum)
            OuvreOpenStreetMap(z, [Long], Lat, OpenStreet, True)
        Else
            'Chargement manuel
            MenuCarte.MyMenuManager.MenuOuvreMSH()
        End If
    End Sub

#Region "Ouverture du contrôle d'après le Panel et la DC"

    ''' <summary>
    ''' The three references must be stored first, because SetHandlersPanel only subscribes when
    ''' mPanelDC is not Nothing. Panel may be Nothing, in which case the group list and the panel
    ''' handlers are skipped. IsModule is the inverse of IsOpenDefaut.
    ''' </summary>
    Public Sub LoadControle(ByVal AppliForm As Object, ByVal Panel As MyDockFormPanelCarteNew, _
                            ByVal DC As DonneeControl, _
                            ByVal IsOpenDefaut As Boolean, ByVal IsDCVisible As Boolean)
        Me.AppliForm = AppliForm
        mPanelDC = Panel
        mDC = DC

        TCalque.SetOwner(AppliForm)

        'Charger le panel DC
        If mPanelDC IsNot Nothing Then
            With mPanelDC
                ' The list is cleared before refilling, so calling LoadControle again does not
                ' duplicate the group names.
                .ListeGroupe.Items.Clear()

                Dim a As String()
                a = [Enum].GetNames(GetType(TypeDeParent))
                Dim b As String
                For Each b In a
                    mPanelDC.ListeGroupe.Items.Add(b)
                Next
                ' The text is taken from the same enum that filled the list, so it always equals
                ' one of the items just added.
                .ListeGroupe.Text = TypeDeParent.Carte.ToString
            End With

            ' The panel is placed inside this control only when IsDCVisible is True; otherwise it
            ' keeps its current parent.
            If IsDCVisible Then
                Me.Controls.Add(mPanelDC)
                mPanelDC.Visible = True
            End If
        End If

        'Légende
        RT.Visible = False
        'Control d'origine Modules.dll ou migracarte stanalone:
        IsModule = Not IsOpenDefaut

        Dim tmp As Boolean = False

        'Get du curseur
        RecuperationCurseurs()
        'Handlers
        SetHandlersPanel()
        ' Both handler setups are guarded by their flags, so a second LoadControle does not attach
        ' the mouse and key handlers twice.
        SetHandlers()
        mPrint = New MyPrint

        IsLoad = False
    End Sub

#End Region

#Region "Ouverture des la boîte à outils pour se connecter aux handles"

    ''' <summary>
    ''' Passes this control to the factory so that the tool windows can connect to it.
    ''' </summary>
    Public Sub LoadTools()
        ToolWindowFactory.LoadTools(Me)
    End Sub

#End Region

#Region "Listing des clases à sérialiser"

    ''' <summary>
    ''' Writes the assembly-qualified name of each listed enum type through onAffichePGM, one per
    ''' line ending in CRLF. Lines come out in the order of the GetType calls, grouped under the
    ''' comment headings.
    ''' </summary>
    Private Sub AfficheTypes()
        ' Listing des clases à sérialiser : 
        Dim T As Type
        T = GetType(IBord.TypeBordure)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Data.Declarations.ProviderEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Geocodage.MyNetGeocodeFactory.TypeGeocodeAPI)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(IInterieur.TypeDegrade)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Utilities.Dessin.MyPuce.TypeDePuce)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(MyTexte.TypePositionTexte)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Graph.MyBarre.TypeDeBarre)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Graph.ISerie.TypeSerie)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Graph.MySpline.TypeDeCourbeEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Graph.ILabelAxe.TypeLabel)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Graph.ILabelAxe.TypeStep)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        'Carte
        T = GetType(Parseur.GeoProjections.IProjection.UniteLongueur)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Parseur.GeoProjections.IProjection.UniteAngle)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Parseur.GeoProjections.IProjection.TypeCoordonnees)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Stat.TypeDePrevision)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Stat.NomLoiProba)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        'Rôle DC
        T = GetType(Fonctions.TypeDeParent)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(MyOpenStreetMap.TileTypeEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(MyLegends.TypeOrientationLegende)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(MyGraphs.TypeDiagramme)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(MyRapportStatistique.MyItem.TypePositionRelative)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(MyCoucheFactory.TypeAnalyseEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(AncreEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        'Dialogue
        T = GetType(MyDialog.TypeControl)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(MyVariable.TypeDeVariable)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)

        T = GetType(Data.Procedures.ExtensionEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
    End Sub

#End Region

#Region "Chargement du contrôle depuis un design ou autre source"

    Private Sub CartesControl_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

#End Region

#Region "Méthodes à synchroniser avec les différents contrôles chargés à Load"

#Region "Ouverture des fenêtres complémentaires"

    ''' <summary>
    ''' The calque control receives this map control in return. mPanelCalque is replaced only when
    ''' CC's grandparent is a MyDockFormPanelNew; otherwise the previous value stays. CC must
    ''' already sit two levels deep, or reading Parent.Parent throws.
    ''' </summary>
    Public Sub AddCalqueControl(ByVal CC As CalqueControl)
        mCalquesControl = CC
        mCalquesControl.SetCarteControl(Me)

        If TypeOf mCalquesControl.Parent.Parent Is Windows.Forms.MyDockFormPanelNew Then
            mPanelCalque = mCalquesControl.Parent.Parent
        End If
    End Sub

    ''' <summary>
    ''' Stores the line editor and its panel as given; nothing is wired here.
    ''' </summary>
    Public Sub AddEditeurLigneControl(ByVal Panel As MyDockFormPanelNew, ByVal ED As Data.Formes.MyLigneEditeurCtrl)
        mPanelEditeurLigne = Panel
        mED = ED
    End Sub

    ''' <summary>
    ''' Both the projection and zoom controls get a reference back to this control. The splitter is
    ''' only stored.
    ''' </summary>
    Public Sub AddProjectionZoomControl(ByVal PC As ProjectionsControl, ByVal ZC As ZoomControl, _
                                        ByVal SP As MySplitterHorizontal)
        ProjectionsControl = PC
        mZoomControl = ZC
        SplitterCalque = SP

        ProjectionsControl.SetCarteControl(Me)
        mZoomControl.SetCarteControl(Me)
    End Sub

#End Region

#Region "Gestionnaire d'évenements"

    ''' <summary>
    ''' When mPanelDC is Nothing, nothing is attached and IsDCHandled stays False, so a later call
    ''' once a panel exists will still subscribe.
    ''' </summary>
    Public Sub SetHandlersPanel()
        If IsDCHandled = False AndAlso mPanelDC IsNot Nothing Then
            AddHandler mPanelDC.GroupeChanged, AddressOf mPanelDC_GroupeChanged
            AddHandler mPanelDC.NomGroupeChanged, AddressOf mPanelDC_NomGroupeChanged

            AddHandler mPanelDC.LoadPoints, AddressOf OpenLoadPoints
            AddHandler mPanelDC.RemoveCoucheActive, AddressOf RemoveCoucheActive
            IsDCHandled = True
        End If
    End Sub

    ''' <summary>
    ''' Removal uses whatever mPanelDC holds now. mPanelDC must therefore still be the panel that
    ''' SetHandlersPanel subscribed to.
    ''' </summary>
    Public Sub RemoveHandlersPanel()
        If IsDCHandled = True Then
            RemoveHandler mPanelDC.GroupeChanged, AddressOf mPanelDC_GroupeChanged
            RemoveHandler mPanelDC.NomGroupeChanged, AddressOf mPanelDC_NomGroupeChanged

            RemoveHandler mPanelDC.LoadPoints, AddressOf OpenLoadPoints
            RemoveHandler mPanelDC.RemoveCoucheActive, AddressOf RemoveCoucheActive
            IsDCHandled = False
        End If
    End Sub

    ''' <summary>
    ''' IsCCHandled prevents a second subscription, which would make each mouse, paint and key event
    ''' run its handler twice.
    ''' </summary>
    Friend Sub SetHandlers() Implements Utilities.Symboles.IBarreSymboleControl.SetHandlers
        If IsCCHandled = False Then
            'Controls
            AddHandler P.MouseDown, AddressOf P_MouseDown
            AddHandler P.MouseUp, AddressOf P_MouseUp
            AddHandler P.MouseMove, AddressOf P_MouseMove
            AddHandler P.Paint, AddressOf P_Paint
            AddHandler P.DoubleClick, AddressOf P_DoubleClick
            AddHandler P.MouseWheel, AddressOf P_MouseWheel

            AddHandler Me.KeyUp, AddressOf CartesControl_KeyUp
            AddHandler Me.KeyDown, AddressOf CartesControl_KeyDown

            '=> Contournement à surveiller à l'avenir  :
            IsCCHandled = True
        End If
    End Sub

    ''' <summary>
    ''' Mirrors SetHandlers and clears IsCCHandled, so a later SetHandlers attaches again.
    ''' </summary>
    Friend Sub RemoveHandlers() Implements Utilities.Symboles.IBarreSymboleControl.RemoveHandlers
        If IsCCHandled = True Then
            'Controls
            RemoveHandler P.MouseDown, AddressOf P_MouseDown
            RemoveHandler P.MouseUp, AddressOf P_MouseUp
            RemoveHandler P.MouseMove, AddressOf P_MouseMove
            RemoveHandler P.Paint, AddressOf P_Paint
            RemoveHandler P.DoubleClick, AddressOf P_DoubleClick
            RemoveHandler P.MouseWheel, AddressOf P_MouseWheel

            RemoveHandler Me.KeyUp, AddressOf CartesControl_KeyUp
            RemoveHandler Me.KeyDown, AddressOf CartesControl_KeyDown
            IsCCHandled = False
        End If
    End Sub

#End Region

#Region "Curseurs"

    ''' <summary>
    ''' Each cursor is read from an embedded resource whose manifest name is the namespace prefix
    ''' plus the file name. The names must match exactly, or no stream is returned and the Cursor
    ''' constructor fails. Each stream is closed once its cursor has been built.
    ''' </summary>
    Private Sub RecuperationCurseurs()
        Dim a As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()

        Dim myStream As Stream = a.GetManifestResourceStream("Selrazo.Carte.Hand.cur")
        CURHand = New Cursor(myStream)
        myStream.Close()

        myStream = a.GetManifestResourceStream("Selrazo.Carte.HandGrip.cur")
        CURHandGrip = New Cursor(myStream)
        myStream.Close()

        myStream = a.GetManifestResourceStream("Selrazo.Carte.ZoomMoins.cur")
        CURZoomMoins = New Cursor(myStream)
        myStream.Close()

        myStream = a.GetManifestResourceStream("Selrazo.Carte.ZoomPlus.cur")
        CURZoomPlus = New Cursor(myStream)
        myStream.Close()
    End Sub

#End Region

#End Region

#Region "Branchements sur la licence"

    ''' <summary>
    ''' Complet and CompletLimite both count as complete access, and Evaluation sets only the
    ''' evaluation flag. Every other level marks the map as expired. With no map loaded this does
    ''' nothing. Because SetCarte replaces mCarte, the flags must be set again after each SetCarte.
    ''' </summary>
    Public Sub SetFonctionnement()
        'Branchement
        '---------------Fonctionnement---------------
        If mCarte Is Nothing Then Exit Sub
        If AccesCynorel = Déclarations.TypeAcces.Complet _
                Or AccesCynorel = Déclarations.TypeAcces.CompletLimite Then
            mCarte.mIsComplet = True
            mCarte.mIsExpire = False
            mCarte.mIsEvaluation = False
        ElseIf AccesCynorel = Déclarations.TypeAcces.Evaluation Then
            mCarte.mIsComplet = False
            mCarte.mIsEvaluation = True
            mCarte.mIsExpire = False
        Else
            mCarte.mIsComplet = False
            mCarte.mIsEvaluation = False
            mCarte.mIsExpire = True
        End If
        '--------------------------------------------
    End Sub

#Region "Ajout de l'interface MyLicence"

    ''' <summary>
    ''' From here on the control works on the object returned by C.Clone, not on C itself. The
    ''' control takes the clone's stored height and width before the redraw, so the drawing uses
    ''' those dimensions unless layout has already changed them. P.Invalidate then queues a repaint
    ''' of the picture box.
    ''' </summary>
    Public Sub SetCarte(ByVal C As MyCartes)
        'Clonage systématique pour vérifier si des méthodes réentrantes sont appelées
        mCarte = C.Clone

        Me.Height = mCarte.mHeight
        Me.Width = mCarte.mWidth

        mCarte.SetPictureBox(Me)
        mCarte.ReDraw(Me.Width, Me.Height)

        P.Invalidate()

    End Sub

    ''' <summary>
    ''' onCompile is subscribed only for the duration of the SetLicence call. Only Compile events
    ''' raised during that call reach it.
    ''' </summary>
    Public Sub SetLicence(ByVal IsLoad As Boolean)
        AddHandler MyLicenceProvider.MyLicence.Compile, AddressOf onCompile
        MyLicenceProvider.MyLicence.SetLicence(IsLoad)
        RemoveHandler MyLicenceProvider.MyLicence.Compile, AddressOf onCompile
    End Sub

    'Interface ICarteControl
    Friend Function IsExpire(ByVal CheckComplet As Boolean) As Boolean Implements ICarteControl.IsExpire
        ' With CheckComplet, only Complet passes. Without it, Complet or Evaluation pass. Every other
        ' level, CompletLimite included, sends the licence message and returns True.
        If CheckComplet And Not (AccesCynorel = Déclarations.TypeAcces.Complet) Then
            MyLicenceProvider.SendMessageLicence(CheckComplet, AccesCynorel)
            Return True
        ElseIf Not (AccesCynorel = Déclarations.TypeAcces.Complet _
                    Or AccesCynorel = Déclarations.TypeAcces.Evaluation) Then
            MyLicenceProvider.SendMessageLicence(CheckComplet, AccesCynorel)

            Return True

        Else
            Return False
        End If
    End Function

#End Region

#End Region

#Region "Sélection de la trace pour connexion à la table et l'outil de profil"


#End Region

End Class
