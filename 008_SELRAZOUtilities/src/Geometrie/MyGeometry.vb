' Shared angle helpers: the angle at a vertex between two points is computed in degrees through
' MyVector2D, and ConstraintAngle folds any degree value into [0, 360).
Imports System.Drawing

Namespace Geometrie
Public Class MyGeometry

    Public Shared Function GetAngleBetween3Points(ByVal v0v1Org As PointF, ByVal V0Dest As PointF, ByVal V1Dest As PointF) As Double
        Dim angle As Double = 0
        Dim v0v1 As New MyVector2D(v0v1Org, V0Dest)
        Dim v0v2 As New MyVector2D(v0v1Org, V1Dest)

        ' GetAngleDeg returns the second direction minus the first, so the negation gives the
        ' first minus the second, possibly outside [0, 360).
        angle = -v0v1.GetAngleDeg(v0v2)

        Return angle
    End Function

    ''' <summary>
    ''' For example, -30 becomes 330 and 725 becomes 5.
    ''' </summary>
    Public Shared Sub ConstraintAngle(ByRef angle As Double)
        While angle < 0
            angle = angle + 360
        End While
        While angle >= 360
            angle = angle - 360
        End While
    End Sub

    Public Shared Function RadToDeg(ByVal radAngle As Double) As Double
        Dim degAngle As Double = radAngle * 180 / Math.PI
        Return degAngle
    End Function

    Public Shared Function DegToRad(ByVal degAngle As Double) As Double
        Dim radAngle As Double = degAngle * Math.PI / 180
        Return radAngle
    End Function
End Class
End Namespace
