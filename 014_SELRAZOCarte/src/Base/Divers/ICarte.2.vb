' Declares the map surface contract: converting between MyTriPoint or MyRectangleF coordinates and
' PointF or RectangleF box coordinates, giving the transform Matrix, translating and rescaling,
' drawing to a Graphics or rendering Bitmaps at a chosen size, and relaying progress
' notifications. It inherits ITableauAble, and its control is attached through SetPictureBox as an
' ICarteControl.
Imports System.Drawing
Imports SELRAZO.Parseur.GeoProjections
Imports System.Drawing.Drawing2D

Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Symboles.Fonctions
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Base
Imports SELRAZO.Editeur

Namespace Base.Divers
Public Interface ICarte
    Inherits SELRAZO.Utilities.Tableaux.ITableauAble

    ''' <summary>
    ''' Nested in the interface, so outside code names it ICarte.DessinChangedEventHandler; no event
    ''' using it is declared here.
    ''' </summary>
    Delegate Sub DessinChangedEventHandler()

    ''' <summary>
    ''' Three overloads accept Integer, Double or PointF input and all return a MyTriPoint;
    ''' GetPTPBoxFromReelCoordonnees goes the other way.
    ''' </summary>
    Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
    Function GetReelCoordonneesFromPTPBox(ByVal x As Double, ByVal y As Double) As MyTriPoint
    Function GetReelCoordonneesFromPTPBox(ByVal pt As PointF) As MyTriPoint
    Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF
    ''' <summary>
    ''' Bounds counterpart of the point conversions, paired with GetReelBoundsFromPTPBox for the
    ''' reverse direction.
    ''' </summary>
    Function GetBoundsPBoxFromReelCoordonnees(ByVal Bounds As MyRectangleF) As RectangleF
    Function GetReelBoundsFromPTPBox(ByVal R As RectangleF) As MyRectangleF
    Function GetTransformMatrix() As Matrix
    Function GetTransformRapportTrait() As Single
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
    Function GetBitmap() As Bitmap
    ''' <summary>
    ''' GetBitmap comes at the current size, at an explicit size, or with an extra Integer i ahead
    ''' of the size; SaveCalque likewise pairs a Bitmap with an Integer i.
    ''' </summary>
    Function GetBitmap(ByVal Width As Integer, ByVal Height As Integer) As Bitmap
    Function GetBitmap(ByVal i As Integer, ByVal Width As Integer, ByVal Height As Integer) As Bitmap
    Function GetTransformedParent2(ByVal R As Double) As ICarte
    Function GetTransformedParent2(ByVal Width As Integer, ByVal Height As Integer) As ICarte
    Function GetRegionPBox() As Region
    Sub ChangeRapportObjectsNonMovable(ByVal R As Double)
    Function GetBoundsAt100Pct() As Rectangle
    Function GetBitmapContour(ByVal Width As Integer, ByVal Height As Integer, ByVal IsCadredessinOnly As Boolean) As Bitmap
    ''' <summary>
    ''' Same signature as IAttributable.ReBuildSpatialIndex(Cs, VisibleReelBounds).
    ''' </summary>
    Sub ReBuildSpatialIndex(ByVal Cs As ICarte, ByVal VisibleReelBounds As MyRectangleF)
    Sub SaveXML(ByVal Path As String)
    Function IsExpire(ByVal CheckComplet As Boolean) As Boolean
    ''' <summary>
    ''' onDemarreProgress, onFinProgress and IsExpire(CheckComplet) are also declared on
    ''' ICarteControl.
    ''' </summary>
    Sub onProgressInfoText(ByVal text As String)
    Sub onPerformStep()
    Sub onDemarreProgress()
    Sub onFinProgress()
    Sub onInitialiseProgressBar(ByVal Count As Integer)
    Sub SaveCalque(ByVal B As Bitmap, ByVal Calque As String, ByVal i As Integer)
    Sub RedrawBMPFinal(ByVal nImages As Integer)
    ''' <summary>
    ''' Declared directly rather than inherited from ICloneable, so an ICarte is not an ICloneable
    ''' by this interface alone, and callers cast the Object result.
    ''' </summary>
    Function Clone() As Object

End Interface
End Namespace
