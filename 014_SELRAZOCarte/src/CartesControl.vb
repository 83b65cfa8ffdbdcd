' Declares the state of a WinForms UserControl that shows a map held in mCarte and exposes it
' through ICarteControl. The constructor builds the designer's controls and turns on full
' repainting on resize. It then creates TObj, TCalque and the symbol button bands, fills the
' selection collections with empty instances, and sets up the toolbars last. The remaining fields
' are shared state kept between calls: drawing helpers, the current selection and a copy slot per
' object kind, cutting, lasso and path geometry, and flags. The declared events let a host react
' to zoom, projection, progress, layer and selection changes.
Imports System.Threading
Imports System.ComponentModel
Imports System.Environment
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Couches
Imports Selrazo.Config
Imports Selrazo.Geocodage
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Editeur
Imports Selrazo.Windows.Forms
Imports Selrazo.Config.Section
Imports Selrazo.Config.Index
Imports Selrazo.Parseur
Imports Selrazo.Parseur.Formes
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Formes.Calques
Imports Selrazo.Carte.Formes.Transformations.Geo
Imports Selrazo.Carte.Formes.Geocodage
Imports Selrazo.Carte.Formes.Dessin.Points
Imports Selrazo.Carte.Formes.Dessin.Flux
Imports Selrazo.Carte.Formes.Dessin.Polygones
Imports Selrazo.Carte.Formes.Dessin.Reseaux
Imports Selrazo.Carte.Formes.Dessin.Rasters
Imports Selrazo.Carte.Formes.Dessin.Icones
Imports Selrazo.Carte.Formes.Dessin.Cercles
Imports Selrazo.Carte.Formes.Dessin.Objets
Imports Selrazo.Carte.Formes.Zoom
Imports System.IO.Path
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches.Diagrammes
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Graphiques
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Carte.Couches.Divers
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Couches.Tableaux
Imports Selrazo.Parseur.GeoProjections.Voronoi.Mathematics
Imports Selrazo.Carte.Couches.Titres

<ToolboxBitmap(GetType(CartesControl), "Carte.ico"), Serializable(), LicenseProvider(GetType(MyLicenceProvider))> Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

    ''' <summary>
    ''' Public and not set in the constructor, so it stays Nothing until a caller assigns a map;
    ''' code that reads it must expect that.
    ''' </summary>
    Public mCarte As MyCartes 'carte en cours
    Friend mAppliForm As Object
    ''' <summary>
    ''' WithEvents lets methods with a Handles clause on these fields receive their events, and
    ''' assigning a new panel moves those handlers to the new instance.
    ''' </summary>
    Friend WithEvents mPanelDC As Windows.Forms.MyDockFormPanelCarteNew
    Friend WithEvents mPanelCalque As Windows.Forms.MyDockFormPanelNew
    Friend WithEvents mPanelEditeurLigne As Windows.Forms.MyDockFormPanelNew
    Friend mED As Data.Formes.MyLigneEditeurCtrl
    Friend mDC As Data.DonneeControl
    Public mCalquesControl As CalqueControl
    Public mProjectionsControl As ProjectionsControl

    Public mMode As Fonctions.ModificationMode

    Private IsPucesFlottantes As Boolean

    Private oldAncrage As AncreEnum
    Private NewAncrage As AncreEnum

    Friend mZoomControl As ZoomControl

    Friend SplitterCalque As MySplitterHorizontal
    ''' <summary>
    ''' Field initializers run after MyBase.New and before the rest of the constructor body, so this
    ''' object already exists when InitializeComponent runs.
    ''' </summary>
    Friend mPrint As New MyPrint

    ''' <summary>
    ''' One drawing or search helper per kind of map content, all private, so only this class
    ''' reaches them; none is created in the constructor.
    ''' </summary>
    Private DVilles As DessinVilles
    Private DReseaux As DessinReseaux
    Private DFlux As DessinFlux
    Private DObjets As DessinObjets
    Private DPolys As DessinPolygones
    Private DCercles As DessinCercles
    Private DRasters As DessinRasters
    Private DIcones As DessinIcones
    Private DAdresses As RechercheAdresse
    Private DDistanceAdresses As RechercheDistanceAdresse


    Private CURHand As System.Windows.Forms.Cursor
    Private CURHandGrip As System.Windows.Forms.Cursor
    Private CURZoomPlus As System.Windows.Forms.Cursor
    Private CURZoomMoins As System.Windows.Forms.Cursor

    Private oLic As System.ComponentModel.License


    Private IsModule As Boolean

    Private IsControlPressed As Boolean


    Private IsLoad As Boolean
    Private IsDCHandled As Boolean
    Friend IsCCHandled As Boolean

    Private IsDrawOnSurvol As Boolean


    Public mIsLockProgress As Boolean
    Public mIsLockZoom As Boolean


    Private IsChargementPointsEnCours As Boolean
    ''' <summary>
    ''' Created at declaration, so it is not Nothing after construction, but being Public any caller
    ''' may replace or clear it.
    ''' </summary>
    Public onArrayIDBeforeDoubleClick As New MyRowIDArray
    Public onInfosGPS As MyTraceInfo
    Public onGraphGPS As MyTraceGraph
    Public onMark As MyAnnotation
    Public onFiche As MyFiche
    Public onTitre As MyTitre2
    Public onLegende As MyLegends
    Public onGraph As MyGraphLegend
    Public onGraphDiag As MyGraphDiagrammeLegend
    Public onImage As MyImage

    ''' <summary>
    ''' Each mSel field holds the current item of one kind. The mCopy fields are separate slots, so
    ''' selecting another item leaves a held copy unchanged.
    ''' </summary>
    Friend mSelObjet As Couches.Objets.MyObjet
    Friend mSelReseau As MyReseau
    Friend mSelPoly As MyPolygone
    Friend mSelVille As MyVille
    Friend mSelCercle As MyCercle
    Friend mSelFlu As MyFlu
    Friend mSelCarte2 As MyCarte
    Friend mCopyReseau As MyReseau
    Friend mCopyPoly As MyPolygone
    Friend mCopyCercle As MyCercle
    Friend mCopyVille As MyVille
    Friend mCopyFlu As MyFlu
    Friend mCopyCarte As MyCarte
    ''' <summary>
    ''' An Integer field starts at 0, so it reads 0 until something sets it.
    ''' </summary>
    Friend mSelectedIndice As Integer

    Friend mSelRapp As MyRapportStatistique
    Friend mSelTableau As Utilities.Tableaux.MyTableau
    Friend mSelGraphique As MyGraphique
    ''' <summary>
    ''' Unlike the other selection fields, this one is created at declaration and is never Nothing
    ''' at start.
    ''' </summary>
    Friend mSelEncart As New MyEncart
    Friend mSelEtiq As MyEtiquette

    Private mDistancePts As MyTriPointArray

    Friend mAdresses As List(Of MyGeoPosition)
    Public mSelectedTrace As MyTraceGPS

    Friend mSelPoints As MyTriPointArray
    Friend mSelPointsChemin As MyTriPointArray
    Friend mSelPointsCheminLonLat As List(Of MyTriPointArray)
    Friend mListeTemps As List(Of Single)
    Friend mListeDistance As List(Of Single)
    Friend mListeNoeudOri As List(Of String)
    Friend mListeNoeudDest As List(Of String)
    Friend mSelIsolines As List(Of MyTriPointArray)
    Friend mVoronoiGraph As VoronoiGraph


    ''' <summary>
    ''' ArrayList stores Object, so code that reads these items has to cast them back to their real
    ''' type.
    ''' </summary>
    Friend mSelSommets As ArrayList
    Friend mSelSommetsDest As ArrayList
    Friend mSelPoint As PointF


    ''' <summary>
    ''' The two cutting paths stay Nothing until assigned, so code that draws or combines them must
    ''' check for Nothing first.
    ''' </summary>
    Friend mDecoupePath1 As GraphicsPath
    Friend mDecoupePath2 As GraphicsPath
    Friend mSelCenter As MyTriPointArray
    Friend mSelRadius As ArrayList
    Friend mPointEtiquette As Point
    Friend mPointDock As Point
    Friend mPoint As Point
    Private mTranslateItems As Point


    Private mTempTitrePoint As Point
    Friend mLassoLastPoint As Point
    Friend mLassoPath As GraphicsPath
    ''' <summary>
    ''' Public and defaulting to 0 until a caller or other code sets a radius.
    ''' </summary>
    Public mRayonLissage As Integer
    Private mRectIsOn As Rectangle
    Friend mTempRectSelection As RectangleF


    Public mClipRectangle As Rectangle

    Private mBmpTempSelection As Bitmap

    ''' <summary>
    ''' Created in the constructor before the symbol bands and the toolbars, and Public, so callers
    ''' can reach these two windows directly.
    ''' </summary>
    Public TObj As Formes.Divers.LObj
    Public TCalque As Formes.Calques.Calques
    Private TObjVisible As Boolean
    Private TCalqueVisible As Boolean
    Private IsAlreadyHide As Boolean

    ''' <summary>
    ''' Assigned in the constructor, so any Handles clauses on its events are connected from then
    ''' on; passing Me gives the band array a reference back to this control.
    ''' </summary>
    Public WithEvents mSymbolesButtonBandXml As MySymboleButtonBandArray

    ''' <summary>
    ''' Builds the designer's controls, the layer and object tool windows, and the symbol bands of
    ''' the toolbars (from the embedded ActionBouton.xml) before LoadControle hands the control its owner.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' ResizeRedraw invalidates the whole client area on every resize, so the map is repainted
        ' at the new size and not only in the newly exposed strip.
        SetStyle(ControlStyles.ResizeRedraw, True)
        TObj = New Formes.Divers.LObj
        TCalque = New Formes.Calques.Calques
        ' Created after InitializeComponent and after TObj and TCalque, so the designer's controls
        ' and both windows already exist when the band array receives this control.
        mSymbolesButtonBandXml = New MySymboleButtonBandArray(Me)
        ' The highlights the paint and the analysis windows (shortest path, tour, barycentre,
        ' addresses, isolines) fill and clear; empty, they draw nothing.
        mSelPoints = New MyTriPointArray : mSelPointsChemin = New MyTriPointArray
        mSelPointsCheminLonLat = New List(Of MyTriPointArray) : mSelIsolines = New List(Of MyTriPointArray)
        mSelSommets = New ArrayList : mSelSommetsDest = New ArrayList
        mSelCenter = New MyTriPointArray : mSelRadius = New ArrayList
        mAdresses = New List(Of MyGeoPosition)
        mListeTemps = New List(Of Single) : mListeDistance = New List(Of Single)
        mListeNoeudOri = New List(Of String) : mListeNoeudDest = New List(Of String)
        ' Called last, once the designer's controls, both windows, the band array and the
        ' selection collections all exist.
        InitialiseBarresOutils()
    End Sub

    Friend PB As Formes.Divers.MyProgressForm
    Private Th As Thread

    ''' <summary>
    ''' RaiseEvent on an event with no subscribers does nothing, so each event below can be raised
    ''' without first checking for listeners.
    ''' </summary>
    Public Event ChangeListeCouches As ChangeListeCouchesEventHandler
    Public Event AfficheRegroupe As AfficheRegroupeEventHandler
    Public Event AffichePanel As AffichePanelEventHandler
    Public Event AffichePanelProgresse As AffichePanelProgresseEventHandler
    Public Event InitProgresse As InitProgresseEventHandler
    Public Event IncrementeProgresse As IncrementeProgresseEventHandler
    Public Event AffichePGM As AffichePGMEventHandler
    Public Event AfficheDonnees As AfficheDonneesEventHandler
    Public Event OuvreDonnees As OuvreDonneesEventHandler
    Public Event Compile As CompileEventHandler
    Public Event Break As BreakEventHandler
    Public Event InfoLog As InfoLogEventHandler
    Public Event Close As CloseEventHandler
    Public Event IsFlux As IsFluxEventHandler
    Public Event IsReseaux As IsReseauxEventHandler
    Public Event IsCercle As IsCercleEventHandler
    Public Event ChangeID As ChangeIDEventHandler
    Public Event ChangeRayonCercleVar As ChangeRayonCercleVarEventHandler
    Public Event ChangeIDORI As ChangeIDORIEventHandler
    Public Event ChangeIDDEST As ChangeIDDESTEventHandler
    Public Event ChangeValeur As ChangeValeurEventHandler
    Public Event CopieFicSansDecomp As CopieFicSansDecompEventHandler
    Public Event ProprietesTable As ProprietesTableEventHandler
    Public Event SaveMIC As SaveMICEventHandler
    Public Event ReinitMenuAttributs As ReinitMenuAttributsEventHandler
    Public Event ZoomChanged As ZoomChangedEventHandler
    ''' <summary>
    ''' MainMoved, ProjectionChanged and TraceActiveChanged also satisfy ICarteControl, so code that
    ''' holds only the interface can subscribe to them.
    ''' </summary>
    Public Event MainMoved As ICarteControl.MainMovedEventHandler Implements ICarteControl.MainMoved
    Public Event NbCalqueChanged As NbCalqueChangedEventHandler
    Public Event ProjectionChanged As ICarteControl.ProjectionChangedEventHandler Implements ICarteControl.ProjectionChanged
    Public Event TraceActiveChanged As ICarteControl.TraceActiveChangedEventHandler Implements ICarteControl.TraceActiveChanged
    Public Event ClipBoardChanged As ClipBoardChangedEventHandler

    ''' <summary>
    ''' Declared as pairs, so a subscriber that enables something on the Activate event can undo it
    ''' on the matching DeActivate event.
    ''' </summary>
    Public Event SelectionActivate As SelectionActivateEventHandler
    Public Event SelectionDeActivate As SelectionDeActivateEventHandler
    Public Event AttributsActivate As AttributsActivateEventHandler
    Public Event AttributsDeActivate As AttributsDeActivateEventHandler

    Public Event CalqueVisibleChanged As CalqueVisibleChangedEventHandler

    Public Event BeforeFocused As BeforeFocusedEventHandler
    Public Event AfterFocused As AfterFocusedEventHandler

    Public Event FinProgress As FinProgressEventHandler
    Public Event DemarreDessin As DemarreDessinEventHandler
    Public Event Library As LibraryEventHandler

    'Composants requis par le Concepteur de contrôles
    Private components As System.ComponentModel.IContainer
    Friend WithEvents RT As System.Windows.Forms.RichTextBox
    Friend WithEvents IL16 As System.Windows.Forms.ImageList
    Friend WithEvents IL162 As System.Windows.Forms.ImageList
    Friend WithEvents IsAjuste As Selrazo.Windows.Forms.Button
    ''' <summary>
    ''' Boolean fields start False, so both address displays count as hidden until set.
    ''' </summary>
    Friend mIsVisibleAdresses As Boolean
    Friend mIsVisibleDistanceAdresses As Boolean

    Private moffsetSelection As Point

    Private IsDessinEnCours As Boolean

    Private mIsSymbolBarreHandle As Boolean

End Class
