' A directed segment from Org to dest, used to measure directions. GetAngle works on a clone
' shifted to the origin, so the vector itself is unchanged, and takes Atan2 of the shifted end.
' GetAngleRad and GetAngleDeg subtract two such directions.
Namespace Geometrie
Public Class MyVector2D
    Public Org As New PointF
    Private dest As New PointF

    Public Sub New()

    End Sub

    Public Sub New(ByVal ptOrg As PointF, ByVal ptDest As PointF)
        Me.Org = ptOrg
        Me.dest = ptDest
    End Sub

    Public Function clone() As MyVector2D
        Return New MyVector2D(Me.Org, Me.dest)
    End Function

    Public Sub Translate(ByVal dx As Double, ByVal dy As Double)
        Org.X = CSng(Org.X + dx)
        Org.Y = CSng(Org.Y + dy)
        dest.X = CSng(dest.X + dx)
        dest.Y = CSng(dest.Y + dy)
    End Sub

    ''' <summary>
    ''' dest must be shifted by the old Org before Org is zeroed; reversing the steps would lose the
    ''' offset.
    ''' </summary>
    Public Sub MoveToZero()
        dest.X -= Org.X
        dest.Y -= Org.Y
        Org.X = 0
        Org.Y = 0
    End Sub

    Public Function GetAngle() As Double
        Dim angle As Double = 0.0
        Dim vTest As MyVector2D = clone()
        vTest.MoveToZero()
        angle = Math.Atan2(vTest.dest.Y, vTest.dest.X)
        Return angle
    End Function

    Public Function GetAngleRad(ByVal v As MyVector2D) As Double
        Dim angle1, angle2, finalAngle As Double
        angle1 = GetAngle()
        angle2 = v.GetAngle()
        ' The difference lies in (−2π, 2π) and is not wrapped; e.g. 170° to −170° gives −340°, not
        ' 20°.
        finalAngle = angle2 - angle1
        Return finalAngle
    End Function

    Public Function GetAngleDeg(ByVal v As MyVector2D) As Double
        Dim angle As Double = GetAngleRad(v)
        Return MyGeometry.RadToDeg(angle)
    End Function

End Class
End Namespace
