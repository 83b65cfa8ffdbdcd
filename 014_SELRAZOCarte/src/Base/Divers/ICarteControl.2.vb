' Declares the control that hosts cartes: progress and zoom notifications, projection changes, a
' data panel fed with a sending ICarte and an x,y position, and opening, profiling, saving and
' inspecting MyTraceGPS traces. It inherits IBarreSymboleControl and nests three parameterless
' delegate types.
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities.Symboles

Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Symboles.Fonctions
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Base

Namespace Base.Divers
Public Interface ICarteControl
    Inherits IBarreSymboleControl

    Delegate Sub MainMovedEventHandler()
    Delegate Sub ProjectionChangedEventHandler()
    Delegate Sub TraceActiveChangedEventHandler()

    Sub OuvreOpenStreetMap(ByVal T As MyOpenStreetMap.TileTypeEnum, ByVal Redessine As Boolean)
    Function IsExpire(ByVal CheckComplet As Boolean) As Boolean
    Sub onDemarreProgress()
    Sub onFinProgress()
    Sub onZoomChanged()
    Sub onSaveMIC(ByVal Path As String)
    Sub onCalqueVisibleChanged()
    Sub onProjectionChanged()

    Sub Projection()
    Sub AfficheDonnesPanel(ByVal Sender As ICarte, ByVal x As Integer, ByVal y As Integer)

    ' for Traces GPS
    Sub ZoomSelectedTrace()
    Sub ProfilTrace(ByVal It As MyTraceGPS)
    Sub ProfilTraces()
    Sub ProprietesTrace(ByVal It As MyTraceGPS)
    Sub ProprietesTraces()
    Sub SaveTraces()
    Sub SaveTrace()
    ''' <summary>
    ''' SaveTrace and OuvreGPX each have overloads ranging from no argument to an explicit trace or
    ''' path; OuvreGPX(Path, Redraw) is the fullest form.
    ''' </summary>
    Sub SaveTrace(ByVal Tr As MyTraceGPS)
    Function Titres() As Boolean
    Sub OuvreGPX()
    Sub OuvreGPX(ByVal Redraw As Boolean)
    Sub OuvreGPX(ByVal Path As String, ByVal Redraw As Boolean)

End Interface
End Namespace
