' Plain data classes describe a parsed activity as a hierarchy: an activity holds laps, each lap
' holds tracks, and each track holds points with a text time, altitude, distance, heart rate and
' coordinates.
Namespace Couches.Traces.MGP
    Public Class Activity

        Public Property Id As String

        Public Property Sport As String

        Public Property Laps As List(Of Lap)

    End Class

    Public Class Track

        Public Property TrackPoints As List(Of TrackPoint)

    End Class

    Public Class TrackPoint

        Public Property Time As String

        Public Property Altitude As Double

        Public Property Distance As Double

        Public Property HeartRateBpm As Int32

        Public Property Latitude As Double

        Public Property Longitude As Double
    End Class

    Public Class Lap

        Public Property Tracks As List(Of Track)

    End Class

End Namespace
