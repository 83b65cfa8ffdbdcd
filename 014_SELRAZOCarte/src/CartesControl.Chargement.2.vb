' Hosts the map inside a Windows Forms user control: it builds the child controls, loads the
' opening map, attaches mouse, keyboard and panel handlers, and maps the licence state onto the
' map object. LoadControle is the real entry point after construction: it stores the host form and
' data panels, fills the group list, opens a default map from configuration, loads cursors and
' only then subscribes the event handlers. The IsDCHandled and IsCCHandled flags make subscribing
' and unsubscribing idempotent. Dispose releases the map object and the licence object, each at
' most once.
Option Strict On

Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes.Divers
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes.Calques
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Formes.Transformations.Geo
Imports SELRAZO.Carte.Formes.Zoom
Imports SELRAZO.Carte.Objets
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Basiques
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Couches.Labels
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Imprimantes
Imports SELRAZO.Carte.ExcelCarte
Imports SELRAZO.Carte.Symboles

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements SELRAZO.Carte.Base.Divers.ICarteControl

    Public Sub New()
        MyBase.New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        SetStyle(System.Windows.Forms.ControlStyles.ResizeRedraw, True)

        ' The symbol band is built here and built again in LoadControle, once the control knows
        ' its host form.
        mSymbolesButtonBandXml = New SELRAZO.Utilities.Symboles.MySymboleButtonBandArray(Me)

        InitialiseBarresOutils()
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur Windows Forms
    'Elle peut être modifiée à l'aide du Concepteur Windows Forms.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only on an explicit Dispose, not during finalization.
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If

        ' The map object is released whether or not disposing is True; clearing mCarte afterwards
        ' makes a second Dispose call skip this block.
        If Not mCarte Is Nothing Then
            mCarte.Dispose()
            ' onFinProgress runs after the map is released, so any progress display is ended even
            ' when disposal happens mid-load.
            onFinProgress()
            GC.SuppressFinalize(mCarte)
            GC.Collect()
            mCarte = Nothing
        End If

        ' Same once-only pattern as the map: dispose, then clear the reference.
        If Not oLic Is Nothing Then
            oLic.Dispose()
            oLic = Nothing
        End If

        ' The base control is disposed last, after the map and licence objects it hosts.
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "

    'Requise par le Concepteur Windows Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CartesControl))
        Me.RT = New System.Windows.Forms.RichTextBox()
        Me.IL16 = New System.Windows.Forms.ImageList(Me.components)
        Me.IL162 = New System.Windows.Forms.ImageList(Me.components)
        Me.IsAjuste = New SELRAZO.Windows.Forms.Button(Me.components)
        Me.P = New SELRAZO.Carte.MyPBox()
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

#End Region

#Region "Declarations"

    Dim mMode As Fonctions.ModificationMode = Fonctions.ModificationMode.Normal

    Dim IsPucesFlottantes As Boolean = False

    'SourisCurseurs
    Dim oldAncrage As AncreEnum = AncreEnum.Flottant
    Dim NewAncrage As AncreEnum = AncreEnum.Flottant

    ''' <summary>
    ''' Set in LoadControle to the opposite of IsOpenDefaut, so it is True when the control is
    ''' loaded without opening a default map.
    ''' </summary>
    Dim IsModule As Boolean = False

    Dim IsControlPressed As Boolean = False

    ''' <summary>
    ''' Stays True from construction until the last step of LoadControle, letting other code tell
    ''' whether the initial load is still running.
    ''' </summary>
    Dim IsLoad As Boolean = True

    'connection de la descomposition des dialog box
    Dim IsDCHandled As Boolean = False
    ''' <summary>
    ''' Guard flags for SetHandlersPanel and SetHandlers; without them a second AddHandler would
    ''' make each event run its handler twice.
    ''' </summary>
    Dim IsCCHandled As Boolean = False

    Dim IsDrawOnSurvol As Boolean = True

    Dim mIsLockProgress As Boolean = False
    Friend mIsLockZoom As Boolean = False

    Dim IsChargementPointsEnCours As Boolean = False

    Dim onArrayIDBeforeDoubleClick As New SELRAZO.Config.Index.MyRowIDArray
    Dim mSelectedIDs As New SELRAZO.Config.Index.MyRowIDArray

    ''' <summary>
    ''' -1 means no item is selected.
    ''' </summary>
    Dim mSelectedIndice As Integer = -1
    Dim mSelEncart As New Couches.Duplication.MyEncart

    Dim mAdresses As New List(Of Geocodage.MyGeoPosition)
    Dim mSelPoints As New SELRAZO.Parseur.GeoProjections.MyTriPointArray
    Dim mSelPointsChemin As New SELRAZO.Parseur.GeoProjections.MyTriPointArray
    Dim mSelSommets As New ArrayList
    Dim mSelSommetsDest As New ArrayList
    Dim mSelectionActive As Fonctions.TypeDeParent = Fonctions.TypeDeParent.Aucun
    Dim mRayonLissage As Integer = 0

    'Rectangle zoom
    Dim mRectIsOn As New Rectangle
    'Rectangle selection
    Dim mTempRectSelection As New RectangleF

    Dim mClipRectangle As New Rectangle

    Friend TObj As New LObj
    ''' <summary>
    ''' Its owner is set to the host form in LoadControle.
    ''' </summary>
    Friend TCalque As New Formes.Calques.Calques

    Dim IsAlreadyHide As Boolean = False

    Dim mPrint As New MyPrint

    Dim IsDemarre As Boolean = False

    Dim mIsSymbolBarreHandle As Boolean = False


#End Region

    ''' <summary>
    ''' Must be called after construction and before the map is used; the order matters because
    ''' SetHandlers is the last step, so no mouse or paint event reaches the handlers while the
    ''' default map is still being opened.
    ''' </summary>
    Public Sub LoadControle(ByVal AppliForm As Object, ByVal Panel As SELRAZO.Windows.Forms.MyDockFormPanelCarteNew, ByVal DC As SELRAZO.Data.DonneeControl, ByVal IsOpenDefaut As Boolean, ByVal IsDCVisible As Boolean)
        Me.AppliForm = AppliForm
        mPanelDC = Panel
        mDC = DC
        mSymbolesButtonBandXml = New SELRAZO.Utilities.Symboles.MySymboleButtonBandArray(Me)
        ' AppliForm is typed Object but must be a Form; any other type makes this cast throw and
        ' the load stops here.
        TCalque.SetOwner(CType(AppliForm, System.Windows.Forms.Form))
        InitialiseBarresOutils()

        Dim IsCharge As Boolean
        Dim Nom, Fichier As String
        Dim Lat1, Lat2, Lon1, Lon2 As Double
        Dim TileType As SELRAZO.Carte.Couches.Rasters.MyOpenStreetMap.TileTypeEnum

        ' The panel is optional: with Nothing, the group list, the panel display and the panel
        ' handlers are all skipped.
        If Not mPanelDC Is Nothing Then
            mPanelDC.ListeGroupe.Items.Clear()
            ' The group list holds one entry per TypeDeParent name, and Carte is preselected.
            For Each Nom In [Enum].GetNames(GetType(Fonctions.TypeDeParent))
                mPanelDC.ListeGroupe.Items.Add(Nom)
            Next
            mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString()
            ' The panel is added to this control only when asked; otherwise the caller keeps it
            ' wherever it is.
            If IsDCVisible Then
                Me.Controls.Add(mPanelDC)
                mPanelDC.Visible = True
            End If
        End If

        RT.Visible = False
        IsModule = Not IsOpenDefaut

        IsCharge = False
        ' IsCharge is set to False just above, so only IsOpenDefaut decides whether a default map
        ' is opened.
        If IsOpenDefaut AndAlso Not IsCharge Then
            ' Configuration picks one of three starts: a background map file, a raster tile map,
            ' or a blank map.
            If SELRAZO.Config.Déclarations.CONFIG.CARTE.IsFond Then
                Fichier = SELRAZO.Config.Déclarations.CONFIG.CARTE.GetDefautFondDeCarte()
                ' A configured background file that is absent on disk falls back to a blank map
                ' rather than failing.
                If System.IO.File.Exists(Fichier) Then
                    OuvreMSH(Fichier, "", True)
                Else
                    OuvreCarteVierge()
                End If
            ElseIf SELRAZO.Config.Déclarations.CONFIG.CARTE.IsRaster Then
                Lon1 = SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon1
                Lon2 = SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon2
                Lat1 = SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat1
                Lat2 = SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat2
                ' Enum.Parse ignores case here, so "osm" and "OSM" give the same tile type; a name
                ' that matches no member throws an ArgumentException.
                TileType = CType([Enum].Parse(GetType(SELRAZO.Carte.Couches.Rasters.MyOpenStreetMap.TileTypeEnum), SELRAZO.Config.Déclarations.CONFIG.CARTE.OpenRaster, True), SELRAZO.Carte.Couches.Rasters.MyOpenStreetMap.TileTypeEnum)
                ' The bounds are passed in longitude, latitude, longitude, latitude order, not in
                ' the order they were read.
                OuvreOpenStreetMap(Lon1, Lat1, Lon2, Lat2, TileType, True)
            Else
                OuvreCarteVierge()
            End If
        End If

        RecuperationCurseurs()
        If Not mPanelDC Is Nothing Then SetHandlersPanel()
        SetHandlers()
        ' Cleared only after every handler is attached.
        IsLoad = False
    End Sub

    ''' <summary>
    ''' Writes the assembly-qualified name of 27 enum types through onAffichePGM, each followed by a
    ''' CRLF, giving the full type names as one block of text.
    ''' </summary>
    Private Sub AfficheTypes()
        Dim T As Type = GetType(SELRAZO.Config.IBord.TypeBordure)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Data.Declarations.ProviderEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Geocodage.MyNetGeocodeFactory.TypeGeocodeAPI)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Config.IBack.TypeDegrade)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Utilities.Dessin.MyPuce.TypeDePuce)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Utilities.Dessin.MyTexte.TypePositionTexte)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Graph.MyBarre.TypeDeBarre)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Graph.ISerie.TypeSerie)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Graph.MySpline.TypeDeCourbeEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Graph.ILabelAxe.TypeLabel)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Graph.ILabelAxe.TypeStep)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Parseur.GeoProjections.IProjection.UniteLongueur)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Parseur.GeoProjections.IProjection.UniteAngle)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Parseur.GeoProjections.IProjection.TypeCoordonnees)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Stat.TypeDePrevision)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Stat.NomLoiProba)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(Fonctions.TypeDeParent)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Carte.Couches.Rasters.MyOpenStreetMap.TileTypeEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Carte.Legendes.MyLegends.TypeOrientationLegende)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Carte.Legendes.MyGraph.TypeDiagramme)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Carte.Couches.Flux.MyFlu.TypeLigneEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Carte.Couches.Rapports.MyRapportStatistique.MyItem.TypePositionRelative)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Carte.Couches.Flux.MyFlux.TypeAnalyse)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Carte.Base.Divers.AncreEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Windows.Forms.MyDialog.TypeControl)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Parseur.MyVariable.TypeDeVariable)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
        T = GetType(SELRAZO.Data.Procedures.ExtensionEnum)
        onAffichePGM(T.AssemblyQualifiedName & vbCrLf)
    End Sub

    Private Sub CartesControl_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    ''' <summary>
    ''' CC must sit exactly two parent levels inside a MyDockFormPanelNew; a different nesting makes
    ''' the cast at the end throw, and a missing parent gives a null reference.
    ''' </summary>
    Public Sub AddCalqueControl(ByVal CC As SELRAZO.Carte.Formes.Calques.CalqueControl)
        mCalquesControl = CC
        ' The calque control receives a back reference to this control so it can call into it.
        mCalquesControl.SetCarteControl(Me)
        mPanelCalque = CType(mCalquesControl.Parent.Parent, SELRAZO.Windows.Forms.MyDockFormPanelNew)
    End Sub

    Public Sub AddProjectionZoomControl(ByVal PC As SELRAZO.Carte.Formes.Transformations.Geo.ProjectionsControl, ByVal ZC As SELRAZO.Carte.Formes.Zoom.ZoomControl, ByVal SP As SELRAZO.Windows.Forms.MySplitterHorizontal)
        mProjectionsControl = PC
        mZoomControl = ZC
        SplitterCalque = SP
        ' Both controls are given a back reference to this control once they are stored.
        mProjectionsControl.SetCarteControl(Me)
        mZoomControl.SetCarteControl(Me)
    End Sub

    ''' <summary>
    ''' Needs mPanelDC set; LoadControle checks this before calling.
    ''' </summary>
    Public Sub SetHandlersPanel()
        If Not IsDCHandled Then
            AddHandler mPanelDC.GroupeChanged, AddressOf mPanelDC_GroupeChanged
            AddHandler mPanelDC.NomGroupeChanged, AddressOf mPanelDC_NomGroupeChanged
            AddHandler mPanelDC.LoadPoints, AddressOf OpenLoadPoints
            IsDCHandled = True
        End If
    End Sub

    ''' <summary>
    ''' Safe to call when nothing is attached: the flag makes it a no-op.
    ''' </summary>
    Public Sub RemoveHandlersPanel()
        If IsDCHandled Then
            RemoveHandler mPanelDC.GroupeChanged, AddressOf mPanelDC_GroupeChanged
            RemoveHandler mPanelDC.NomGroupeChanged, AddressOf mPanelDC_NomGroupeChanged
            RemoveHandler mPanelDC.LoadPoints, AddressOf OpenLoadPoints
            IsDCHandled = False
        End If
    End Sub

    ''' <summary>
    ''' P receives mouse, paint, double-click and wheel events, while the keys are taken on this
    ''' control itself.
    ''' </summary>
    Friend Sub SetHandlers() Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.SetHandlers
        If Not IsCCHandled Then
            AddHandler P.MouseDown, AddressOf P_MouseDown
            AddHandler P.MouseUp, AddressOf P_MouseUp
            AddHandler P.MouseMove, AddressOf P_MouseMove
            AddHandler P.Paint, AddressOf P_Paint
            AddHandler P.DoubleClick, AddressOf P_DoubleClick
            AddHandler P.MouseWheel, AddressOf P_MouseWheel
            AddHandler Me.KeyUp, AddressOf CartesControl_KeyUp
            AddHandler Me.KeyDown, AddressOf CartesControl_KeyDown
            IsCCHandled = True
        End If
    End Sub

    ''' <summary>
    ''' Detaches exactly the set attached by SetHandlers and resets the flag so SetHandlers can
    ''' attach them again.
    ''' </summary>
    Friend Sub RemoveHandlers() Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.RemoveHandlers
        If IsCCHandled Then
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

    ''' <summary>
    ''' Loads four cursors from resources embedded in this assembly; each name must match the
    ''' manifest name exactly, since a missing resource returns Nothing and the Cursor constructor
    ''' then throws.
    ''' </summary>
    Private Sub RecuperationCurseurs()
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim St As System.IO.Stream = Asm.GetManifestResourceStream("SELRAZO.Carte.Hand.cur")
        CURHand = New System.Windows.Forms.Cursor(St)
        ' The stream is closed once the cursor is built, before the next resource is opened.
        St.Close()
        St = Asm.GetManifestResourceStream("SELRAZO.Carte.HandGrip.cur")
        CURHandGrip = New System.Windows.Forms.Cursor(St)
        St.Close()
        St = Asm.GetManifestResourceStream("SELRAZO.Carte.ZoomMoins.cur")
        CURZoomMoins = New System.Windows.Forms.Cursor(St)
        St.Close()
        St = Asm.GetManifestResourceStream("SELRAZO.Carte.ZoomPlus.cur")
        CURZoomPlus = New System.Windows.Forms.Cursor(St)
        St.Close()
    End Sub

    ''' <summary>
    ''' Does nothing until a map exists. Exactly one of the three flags ends True: Complet or
    ''' Illimite gives the complete mode, Evaluation gives evaluation, and any other access gives
    ''' expired.
    ''' </summary>
    Public Sub SetFonctionnement()
        If mCarte Is Nothing Then
            Return
        End If
        If SELRAZO.Config.Déclarations.AccesCynorel = SELRAZO.Config.Déclarations.TypeAcces.Complet Or SELRAZO.Config.Déclarations.AccesCynorel = SELRAZO.Config.Déclarations.TypeAcces.Illimite Then
            mCarte.mIsComplet = True
            mCarte.mIsExpire = False
            mCarte.mIsEvaluation = False
        ElseIf SELRAZO.Config.Déclarations.AccesCynorel = SELRAZO.Config.Déclarations.TypeAcces.Evaluation Then
            mCarte.mIsComplet = False
            mCarte.mIsEvaluation = True
            mCarte.mIsExpire = False
        Else
            mCarte.mIsComplet = False
            mCarte.mIsEvaluation = False
            mCarte.mIsExpire = True
        End If
    End Sub

    ''' <summary>
    ''' The control works on the object returned by C.Clone(), not on C itself.
    ''' </summary>
    Public Sub SetCarte(ByVal C As SELRAZO.Carte.Base.MyCartes)
        mCarte = CType(C.Clone(), SELRAZO.Carte.Base.MyCartes)
        ' The control takes the stored size of the map, and the map is then redrawn at that size
        ' before P is invalidated to repaint.
        Me.Height = mCarte.mHeight
        Me.Width = mCarte.mWidth
        mCarte.SetPictureBox(Me)
        mCarte.ReDraw(Me.Width, Me.Height)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' onCompile is subscribed only while SetLicence runs, so it receives Compile events raised
    ''' during that call and none afterwards.
    ''' </summary>
    Public Sub SetLicence(ByVal IsLoad As Boolean)
        AddHandler SELRAZO.Config.MyLicenceProvider.MyLicence.Compile, AddressOf onCompile
        SELRAZO.Config.MyLicenceProvider.MyLicence.SetLicence(IsLoad)
        RemoveHandler SELRAZO.Config.MyLicenceProvider.MyLicence.Compile, AddressOf onCompile
    End Sub

    ''' <summary>
    ''' Returns True, after sending a licence message, when access is insufficient. With
    ''' CheckComplet True, anything but Complet fails, so Evaluation returns True. With CheckComplet
    ''' False, Complet and Evaluation return False, while Illimite and every other value return
    ''' True.
    ''' </summary>
    Friend Function IsExpire(ByVal CheckComplet As Boolean) As Boolean Implements SELRAZO.Carte.Base.Divers.ICarteControl.IsExpire
        If CheckComplet And Not (SELRAZO.Config.Déclarations.AccesCynorel = SELRAZO.Config.Déclarations.TypeAcces.Complet) Then
            SELRAZO.Config.MyLicenceProvider.SendMessageLicence(CheckComplet, SELRAZO.Config.Déclarations.AccesCynorel)
            Return True
        End If
        ' This test is reached only when CheckComplet is False or access is Complet.
        If Not (SELRAZO.Config.Déclarations.AccesCynorel = SELRAZO.Config.Déclarations.TypeAcces.Complet Or SELRAZO.Config.Déclarations.AccesCynorel = SELRAZO.Config.Déclarations.TypeAcces.Evaluation) Then
            SELRAZO.Config.MyLicenceProvider.SendMessageLicence(CheckComplet, SELRAZO.Config.Déclarations.AccesCynorel)
            Return True
        End If
        Return False
    End Function
End Class
