' Shared angle helpers built on MyVector2D: the direction of a segment in radians, the signed
' angle in degrees between two segments that share an origin, wrapping degrees into [0, 360), and
' radian/degree conversion.
Imports System.Drawing

Namespace Geometrie
Public Class MyGeometry

    'Entrée: deux points V1 et V2
    'Sortie: l'angle (en radians) du vecteur V1V2
    Public Shared Function GetAngleDroite(ByVal V1 As PointF, ByVal V2 As PointF) As Double
        Dim myVect As New MyVector2D(V1, V2)
        Return (myVect.GetAngle())
    End Function

    Public Shared Function GetAngleBetween3Points(ByVal v0v1Org As PointF, ByVal V0Dest As PointF, ByVal V1Dest As PointF) As Double
        Dim angle As Double = 0.0
        Dim v0v1 As New MyVector2D(v0v1Org, V0Dest)
        Dim vd2 As New MyVector2D(v0v1Org, V1Dest)
        ' Negated, so this is the first vector's angle minus the second's, not wrapped; e.g.
        ' V0Dest at 0° and V1Dest at 90° gives −90.
        angle = -v0v1.GetAngleDeg(vd2)
        Return angle
    End Function

    Public Shared Sub ConstraintAngle(ByRef angle As Double)
        ' Repeated adding and subtracting keep the result in [0, 360); e.g. −30 becomes 330 and
        ' 720 becomes 0.
        While angle < 0
            angle += 360
        End While
        While angle >= 360
            angle -= 360
        End While
    End Sub

    Public Shared Function RadToDeg(ByVal radAngle As Double) As Double
        Return radAngle * 180 / Math.PI
    End Function

    Public Shared Function DegToRad(ByVal degAngle As Double) As Double
        Return degAngle * Math.PI / 180
    End Function

End Class
End Namespace
