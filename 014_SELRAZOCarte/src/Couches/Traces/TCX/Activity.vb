Namespace Couches.Traces.TCX
    Public Class Activity

        Public Property Id As String

        Public Property Sport As String

        ''' <summary>
        ''' Nothing until assigned; no list is created by default.
        ''' </summary>
        Public Property Laps As List(Of Lap)

    End Class

    Public Class Track

        ''' <summary>
        ''' Nothing until assigned by the reader.
        ''' </summary>
        Public Property TrackPoints As List(Of TrackPoint)

    End Class

    Public Class Position

        Public Property LatitudeDegrees As Double

        Public Property LongitudeDegrees As Double

    End Class

End Namespace
