' Stores a vector as origin and destination points. Angle queries work on a clone moved so that
' its origin is at zero, which leaves the instance unchanged, and take its direction with Atan2 in
' radians.
Imports System.Drawing

Namespace Geometrie
Public Class MyVector2D
    Public Org As PointF
    Private dest As PointF

    Public Sub New()
        Org = Nothing
        dest = Nothing
    End Sub

    Public Sub New(ByVal ptOrg As PointF, ByVal ptDest As PointF)
        Me.Org = ptOrg
        Me.dest = ptDest
    End Sub

    Public Function clone() As MyVector2D
        Return New MyVector2D(Org, dest)
    End Function

    Public Sub Translate(ByVal dx As Double, ByVal dy As Double)
        Org.X = CSng(Org.X + dx)
        Org.Y = CSng(Org.Y + dy)

        dest.X = CSng(dest.X + dx)
        dest.Y = CSng(dest.Y + dy)
    End Sub

    ''' <summary>
    ''' dest is shifted by the old Org before Org is zeroed, so the direction and length are kept;
    ''' reversing these steps would lose the offset.
    ''' </summary>
    Public Sub MoveToZero()
        dest.X = dest.X - Org.X
        dest.Y = dest.Y - Org.Y
        Org.X = 0
        Org.Y = 0
    End Sub

    Public Function GetAngle() As Double
        Dim radAngle As Double = 0

        Dim v As MyVector2D = clone()
        v.MoveToZero()

        radAngle = Math.Atan2(v.dest.Y, v.dest.X)

        Return radAngle
    End Function

    Public Function GetAngleRad(ByVal v As MyVector2D) As Double
        Dim radAngle1 As Double = GetAngle()
        Dim radAngle2 As Double = v.GetAngle()

        ' This is a raw difference with no normalisation, so it lies in (-2π, 2π).
        Return radAngle2 - radAngle1
    End Function

    Public Function GetAngleDeg(ByVal v As MyVector2D) As Double
        Dim radAngle As Double = GetAngleRad(v)
        Dim degAngle As Double = MyGeometry.RadToDeg(radAngle)

        Return degAngle
    End Function
End Class
End Namespace
