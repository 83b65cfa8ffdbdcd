' Shared angle helpers working in degrees, with conversions to and from radians.
Imports System.Drawing

Namespace Geometrie
    Public Class MyGeometry

        Public Sub New()

        End Sub

        'Entrée: 3 points
        'Sortie: l'angle complet entre les vecteurs V0V1 et V0V2.
        Public Shared Function GetAngleBetween3Points(ByVal v0v1Org As PointF, ByVal V0Dest As PointF, ByVal V1Dest As PointF) As Double
            Dim theta As Double = 0
            Dim myV0Dest As New MyVector2D(v0v1Org, V0Dest)
            Dim myV1Dest As New MyVector2D(v0v1Org, V1Dest)
            ' Negates the MyVector2D angle difference without normalising it. For origin (0,0),
            ' V0Dest (1,0) and V1Dest (0,1), the result is -(90 - 0) = -90.
            theta = -myV0Dest.GetAngleDeg(myV1Dest)
            GetAngleBetween3Points = theta
        End Function

        'Entrée: un angle
        'Sortie: un angle ajusté entre 0 et 360
        Public Shared Sub ConstraintAngle(ByRef angle As Double)
            ' The loops bring any finite angle into [0, 360): -30 becomes 330 and 720 becomes 0.
            While (angle < 0)
                angle += 360
            End While
            While (angle >= 360)
                angle -= 360
            End While
        End Sub

        Public Shared Function RadToDeg(ByVal radAngle As Double) As Double
            RadToDeg = radAngle * 180 / Math.PI
        End Function

        Public Shared Function DegToRad(ByVal degAngle As Double) As Double
            DegToRad = degAngle * Math.PI / 180
        End Function

    End Class

End Namespace
