' Plain data holders with no behaviour: almost every value is a String, and nesting is expressed
' through IEnumerable properties, so whatever fills or reads these objects does all parsing,
' numeric conversion and validation. MyMGPTrack is the root of one tree that branches into points,
' projections, parameters, graphs, annotation groups, infos and attributes, with MyMGPBounds and
' MyMGPPas reused as shared leaf shapes. MyTracks, MyFitlogTracks and MyTCXTracks are three
' separate roots, each listing segments. Nothing sets defaults, so every collection and string is
' Nothing until assigned.
Namespace Formats.Externes
    Public Class MyMGPTrack

        Public Property Name As String
        Public Property User As IEnumerable(Of MyMGPUser)
        Public Property Points As IEnumerable(Of MyMGPPoint)
        Public Property ProjSource As IEnumerable(Of MyMGPProjection)
        ''' <summary>
        ''' ProjSource and Proj share the same element type; only the consuming code tells them
        ''' apart.
        ''' </summary>
        Public Property Proj As IEnumerable(Of MyMGPProjection)
        Public Property Params As IEnumerable(Of MyMGPParams)
        Public Property Graphs As IEnumerable(Of MyMGPGraphs)
        Public Property ListeMarks As IEnumerable(Of MyMGPAnnotations)
        Public Property Infos As IEnumerable(Of MyMGPInfos)
        Public Property Attributs As IEnumerable(Of MyMGPAttribut)
    End Class
    Public Class MyMGPInfos
        Public Property Bounds As IEnumerable(Of MyMGPBounds)
        Public Property Texte As String
        ''' <summary>
        ''' These three flags are real Booleans, while the Is* members elsewhere (IsSchema, IsTitre,
        ''' IsUnite, IsAxeAuto) are Strings that callers must interpret themselves.
        ''' </summary>
        Public Property IsParcours As Boolean
        Public Property IsVitesse As Boolean
        Public Property IsAffiche As Boolean
    End Class
    Public Class MyMGPPoint
        ''' <summary>
        ''' Numeric and time values are kept as raw text, so converting them, including any
        ''' decimal-separator handling, is left to the code that reads them.
        ''' </summary>
        Public Property Latitude As String
        Public Property Longitude As String
        Public Property Altitude As String
        Public Property Heure As String
        Public Property FrequenceCardiaque As String
    End Class
    Public Class MyMGPProjection
        Public Property Id As String
        Public Property Unite As String
        Public Property AngleUnite As String
    End Class
    Public Class MyMGPAttribut
        Public Property Nom As String
        Public Property Libelle As String
        Public Property Typ As String
        Public Property Format As String
    End Class
    Public Class MyMGPParams
        Public Property IntervalleTemps As String
        Public Property IntervalleDistance As String
        Public Property IntervalleDistanceAltitude As String
        Public Property Trait As String

        Public Property IsSchema As String
        Public Property Schema As String
        Public Property VarSchema As String
    End Class
    ''' <summary>
    ''' Unlike every other class here, these members are public fields rather than properties, so
    ''' code that enumerates only properties through reflection will not see them.
    ''' </summary>
    Public Class MyMGPUser
        Public Observation As String
        Public Libelle As String
        Public mDate As String
        Public User As String
        Public Poids As String
        Public Taille As String
        Public Activite As String
    End Class
    Public Class MyMGPAnnotations
        Public Property Index As String
        ''' <summary>
        ''' Each group carries its own Index beside the Index of every annotation it contains.
        ''' </summary>
        Public Property Marks As IEnumerable(Of MyMGPAnnotation)
    End Class
    Public Class MyMGPAnnotation
        Public Property Index As String
        Public Property macro As String
        Public Property Texte As String
        Public Property Puce As String
        Public Property IsUnite As String
        Public Property Format As String
        Public Property FormatTemps As String
        ''' <summary>
        ''' Anchor positions reuse the X/Y pair type that graphs use for Pas.
        ''' </summary>
        Public Property Pos As IEnumerable(Of MyMGPPas)
    End Class
    Public Class MyMGPGraphs
        Public Property Type As String
        Public Property VarX As String
        Public Property VarY As String
        Public Property Ancre As String
        ''' <summary>
        ''' Bounds and BoundsReel have the same shape; which one a consumer uses decides the
        ''' rectangle it draws with.
        ''' </summary>
        Public Property Bounds As IEnumerable(Of MyMGPBounds)
        Public Property BoundsReel As IEnumerable(Of MyMGPBounds)
        Public Property Pas As IEnumerable(Of MyMGPPas)
        Public Property Params As IEnumerable(Of MyMGPGraphParams)

    End Class
    Public Class MyMGPGraphParams
        Public Property Spline As String
        Public Property TexteBas As String
        Public Property TexteGauche As String
        Public Property TexteTitre As String
        Public Property IsTitre As String
        Public Property Titre As String
        Public Property TitreBas As String
        Public Property TitreGauche As String

        Public Property Barre As String
        Public Property Cadre As String
        Public Property IntervalleDistance As String
        Public Property IntervalleTemps As String
        Public Property IsAxeAuto As String
        Public Property IntervalleType As String
    End Class
    Public Class MyTracks
        Public Property Name As String
        Public Property Segs As IEnumerable(Of MyTrackSegment)

    End Class
    Public Class MyTrackSegment
        Public Property Latitude As String
        Public Property Longitude As String
        Public Property Elevation As String
        Public Property Time As String
    End Class
    Public Class MyFitlogTracks
        Public Property Name As String
        Public Property StartTime As String
        Public Property Segs As IEnumerable(Of MyFitlogTrackSegment)
    End Class
    Public Class MyTCXTracks
        Public Property Name As String
        Public Property StartTime As String
        Public Property Segs As IEnumerable(Of MyTCXTrack)
    End Class
    ''' <summary>
    ''' The TCX shape adds an extra level: MyTCXTracks holds tracks, and each track holds segments,
    ''' whereas the other two roots list segments directly.
    ''' </summary>
    Public Class MyTCXTrack
        Public Property Name As String
        Public Property Segs As IEnumerable(Of MyTCXTrackSegment)
    End Class
    Public Class MyFitlogTrackSegment

        Public Property Latitude As String
        Public Property Longitude As String
        Public Property Elevation As String
        Public Property Time As String
        ''' <summary>
        ''' The Fitlog segment keeps heart rate as a single flat string, while the TCX segment below
        ''' wraps it in a collection.
        ''' </summary>
        Public Property HeartRate As String
    End Class
    Public Class MyTCXTrackSegment
        Public Property Elevation As String
        Public Property Time As String
        ''' <summary>
        ''' HeartRate and Pos are collections, so a reader that needs one value must pick an
        ''' element, and must handle an empty or Nothing collection.
        ''' </summary>
        Public Property HeartRate As IEnumerable(Of MyTCXHeart)
        Public Property Pos As IEnumerable(Of MyTCXPosition)
    End Class
    Public Class MyTCXHeart
        Public Property Value As String
    End Class
    Public Class MyTCXPosition
        Public Property Latitude As String
        Public Property Longitude As String
    End Class
    ''' <summary>
    ''' This four-value rectangle is shared by MyMGPInfos and MyMGPGraphs.
    ''' </summary>
    Public Class MyMGPBounds
        Public Property X As String
        Public Property Y As String
        Public Property Width As String
        Public Property Height As String
    End Class
    ''' <summary>
    ''' This X/Y pair is shared by graph steps (Pas) and annotation positions (Pos).
    ''' </summary>
    Public Class MyMGPPas
        Public Property X As String
        Public Property Y As String
    End Class
End Namespace
