' Declares the control that hosts an ICarte and reaches it through Carte. It exposes a PictureBox,
' an edit mode, undo and redo, and progress reporting. It also opens, profiles, inspects and saves
' MyTraceGPS traces. Three events signal movement, projection changes and changes to the active
' trace.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Rasters.MyOpenStreetMap

Namespace Base.Divers
Public Interface ICarteControl
    Inherits Utilities.Symboles.IBarreSymboleControl

    Event MainMoved()
    Event ProjectionChanged()
    Event TraceActiveChanged()

    Sub OuvreOpenStreetMap(ByVal T As TileTypeEnum, ByVal Redessine As Boolean, ByVal IsChangeRapport As Boolean)
    Function IsExpire(ByVal CheckComplet As Boolean) As Boolean
    Sub onDemarreProgress()
    Sub onFinProgress()
    Sub onZoomChanged()
    Sub onSaveMIC(ByVal Path As String)
    Sub onCalqueVisibleChanged()
    Sub onProjectionChanged()

    ''' <summary>
    ''' A Sub here, whereas ICarte.Projection is an IProjection property; likewise, Titres is a
    ''' Boolean function here but a property on ICarte.
    ''' </summary>
    Sub Projection()
    Sub AfficheDonnesPanel(ByVal Sender As ICarte, ByVal x As Integer, ByVal y As Integer)
    Sub ZoomSelectedTrace()
    Sub ProfilTrace(ByVal It As Traces.MyTraceGPS)
    Sub ProfilTraces()
    Sub ProprietesTrace(ByVal It As Traces.MyTraceGPS)
    Sub ProprietesTraces()
    Sub SaveTraces()
    Sub SaveTrace()
    Sub SaveTrace(ByVal Tr As Traces.MyTraceGPS)
    Function Titres() As Boolean
    ''' <summary>
    ''' Three overloads: no arguments, a redraw flag alone, or a path plus a redraw flag.
    ''' </summary>
    Sub OuvreGPX()
    Sub OuvreGPX(ByVal Redraw As Boolean)
    Sub OuvreGPX(ByVal Path As String, ByVal Redraw As Boolean)
    Property AppliForm() As Object
    Property CalquesControl() As Formes.Calques.CalqueControl
    Property Carte() As ICarte
    Property ClipRectangle() As Rectangle
    Property DistancePts() As Parseur.GeoProjections.MyTriPointArray
    Sub Incremente(ByVal Value As Integer)
    Sub InitialiseProgressBar(ByVal max As Integer)
    Property IsLockProgress() As Boolean
    Property Mode() As Fonctions.ModificationMode
    Sub PassageModeDistanceLignes()
    Sub PassageModeNormal()
    Sub PerformStep()
    Sub ProgressInfoText(ByVal Texte As String)
    Property ProjectionsControl() As Formes.Transformations.Geo.ProjectionsControl
    Sub Redo()
    Sub Refresh()
    Property SelectedTrace() As Couches.Traces.MyTraceGPS
    ''' <summary>
    ''' Typed as a PictureBox, unlike ICarte.Picture, which holds an ICarteControl.
    ''' </summary>
    Property Picture() As PictureBox
    Property SelPoint() As PointF
    Property SizeControl() As Size
    Property IsLockZoom() As Boolean
    Sub Undo()
End Interface

End Namespace
