' Plain data classes mirror a TCX activity as activity, laps, tracks and track points, where each
' point holds a text time, altitude in metres, heart rate and a separate Position with latitude
' and longitude in degrees.
Namespace Couches.Traces.TCX
    Public Class Activity

        Public Property Id As String

        Public Property Sport As String

        Public Property Laps As List(Of Lap)

    End Class

    Public Class Track

        Public Property TrackPoints As List(Of TrackPoint)

    End Class

    Public Class Position

        Public Property LatitudeDegrees As Double

        Public Property LongitudeDegrees As Double

    End Class

    Public Class Lap

        Public Property Tracks As List(Of Track)

    End Class

    Public Class TrackPoint

        Public Property Time As String

        Public Property AltitudeMeters As Double

        Public Property HeartRateBpm As Int32

        Public Property Position As Position

    End Class

End Namespace
