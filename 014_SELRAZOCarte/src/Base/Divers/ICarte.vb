' Declares a drawable map object that holds a zoom factor, bounds, a projection and overlays. It
' converts between PointF/RectangleF and MyTriPoint/MyRectangleF coordinates, renders to a
' Graphics or to Bitmaps, and relays progress notifications. It is paired with ICarteControl:
' Picture and SetPictureBox link the map to its control, and ICarteControl.Carte links back, so
' each side can reach the other. IsExpire, onDemarreProgress and onFinProgress have identical
' signatures on both interfaces. ReBuildSpatialIndex and ChangeRapportObjectsNonMovable share
' their signatures with IAttributable.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D


Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Fichiers
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Geocodage
Imports Selrazo.Config
Imports Selrazo.Stat


Namespace Base.Divers
''' <summary>
''' Inherits ITableauAble, and DessinChanged is the only event it adds.
''' </summary>
Public Interface ICarte
    Inherits ITableauAble
    Event DessinChanged()

    Property TreeQuadIndex() As MyQuadTripointIndex(Of IQuadObject)
    Property IsAsync() As Boolean
    Property Rasters() As MyGroupesRasters
    Property DockManager() As MyDockManager
    Property Echelle() As Couches.Geo.MyEchelle
    Property Tableaux() As MyTableaux
    Property Titres() As Couches.Titres.MyTitre2s
    Property Encart() As Couches.Duplication.MyEncarts
    Property ZoomFactor() As Double
    Property OrigineBounds() As MyRectangleF
    Property Bounds() As MyRectangleF
    Property Picture() As ICarteControl
    Property Projection() As IProjection
    Property BackGround() As MyCadreBackground
    Property RectangleEncart() As MyRectangleF
    Property LockRedrawFinal() As Boolean
    Property IsUndoRedoPossible() As Boolean
    ''' <summary>
    ''' The only read-only property in this interface; every other property here can be set.
    ''' </summary>
    ReadOnly Property Count() As Integer
    Property OpenRaster() As MyOpenRaster
    ''' <summary>
    ''' Despite the Get prefix, GetWidth and GetHeight are read-write properties, not functions.
    ''' </summary>
    Property GetWidth() As Integer
    Property GetHeight() As Integer
    Property CadreDessin() As Rectangle
    Property TranslateDeplacement() As MyTriPoint
    ''' <summary>The GPS traces shown on the map.</summary>
    Property TraceGPS() As Couches.Traces.MyTracesGPS



    ''' <summary>
    ''' Three overloads accept Integer, Double or PointF positions and each returns a MyTriPoint;
    ''' GetPTPBoxFromReelCoordonnees converts the other way, back to a PointF.
    ''' </summary>
    Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
    Function GetReelCoordonneesFromPTPBox(ByVal x As Double, ByVal y As Double) As MyTriPoint
    Function GetReelCoordonneesFromPTPBox(ByVal pt As PointF) As MyTriPoint
    Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF
    ''' <summary>
    ''' Bounds counterpart of the point conversions: this member maps MyRectangleF to RectangleF,
    ''' and the next one maps RectangleF back to MyRectangleF.
    ''' </summary>
    Function GetBoundsPBoxFromReelCoordonnees(ByVal Bounds As MyRectangleF) As RectangleF
    Function GetReelBoundsFromPTPBox(ByVal R As RectangleF) As MyRectangleF


    Function GetTransformMatrix() As Matrix
    Function GetTransformRapportTrait() As Single

    ''' <summary>
    ''' Takes the source bounds, the source projection and an OpenStreetMap tile type, and returns
    ''' an ICarte.
    ''' </summary>
    Function GetCarteMercator(ByVal ROrigineBounds As MyRectangleF, ByVal ProjSoucre As IProjection, ByVal T As MyOpenStreetMap.TileTypeEnum) As ICarte
    Function ProjectSansRedraw(ByVal T As MyProjectionTransform) As Boolean
    Sub ChangeRapportSansRedraw(ByVal R As Double, ByVal WithObjects As Boolean, ByVal WithCadreDessin As Boolean)
    Sub AjusteCarteTailleCadre()
    Sub Translate(ByVal x As Double, ByVal y As Double)
    Sub TranslateSansRedraw(ByVal x As Double, ByVal y As Double)
    Sub Draw(ByVal g As Graphics)
    Sub ReDraw()
    Sub ReDraw(ByVal Width As Integer, ByVal Height As Integer)
    Sub ReDrawMovable(ByVal IsAsync As Boolean)
    Sub ReDrawMovable(ByVal Width As Integer, ByVal Height As Integer, ByVal WithBMPFinal As Boolean, ByVal IsAsync As Boolean)
    Sub ReDrawSansBMPFinal(ByVal Width As Integer, ByVal Height As Integer)
    Sub RedrawEncart()
    Sub RedrawRasters()
    Sub RedrawCadreAP()
    Sub RedrawTracesGPS(ByVal MovableOnly As Boolean)
    Sub AjusterRapportSansRedraw()
    Sub RecalculBoundsCouches()
    Sub SetProjectionBeforeProjecting()
    Sub SetPictureBox(ByVal P As ICarteControl)
    ''' <summary>
    ''' There are five GetBitmap overloads, differing by transparency flag, printer resolution,
    ''' explicit size and an Integer i; GetVignette, declared among them, takes only a size.
    ''' </summary>
    Function GetBitmap(ByVal IsTransparent As Boolean) As Bitmap
    Function GetBitmap(ByVal Resolution As Printing.PrinterResolution) As Bitmap
    Function GetVignette(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
    Function GetBitmap(ByVal Width As Integer, ByVal Height As Integer, ByVal IsTransparent As Boolean) As Bitmap
    Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer) As Bitmap
    Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal Resolution As Printing.PrinterResolution) As Bitmap

    ''' <summary>
    ''' Two overloads return an ICarte, one from a Double ratio and one from a pixel width and
    ''' height.
    ''' </summary>
    Function GetTransformedParent2(ByVal R As Double) As ICarte
    Function GetTransformedParent2(ByVal Width As Integer, ByVal Height As Integer) As ICarte


    Function GetRegionPBox() As Region
    Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
    Function GetBoundsAt100Pct() As Rectangle
    Function GetBitmapContour(Width As Integer, Height As Integer, IsCadredessinOnly As Boolean) As Bitmap

    Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF, ByVal IsAsync As Boolean)
    Sub SaveXML(ByVal Path As String)

    Function IsExpire(ByVal CheckComplet As Boolean) As Boolean
    ''' <summary>
    ''' These progress callbacks have the same parameter shapes as ICarteControl's ProgressInfoText,
    ''' PerformStep and InitialiseProgressBar.
    ''' </summary>
    Sub onProgressInfoText(ByVal text As String)
    Sub onPerformStep()
    Sub onDemarreProgress()
    Sub onFinProgress()
    Sub onInitialiseProgressBar(ByVal Count As Integer)
    Sub SaveCalque(ByVal B As Bitmap, ByVal Calque As String, ByVal i As Integer)
    Overloads Sub RedrawBMPFinal(ByVal nImages As Integer)


    ''' <summary>
    ''' Both overloads return Object, so with Option Strict On callers need a cast to ICarte; the
    ''' second overload takes flags for the spatial index and for async mode.
    ''' </summary>
    Function Clone() As Object
    Function Clone(ByVal IsSpatialIndex As Boolean, ByVal IsAsync As Boolean) As Object
End Interface
End Namespace
