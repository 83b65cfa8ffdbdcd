' Stores a 2D vector as an origin and a destination point and measures its direction with
' Math.Atan2, both on its own and relative to another vector.
Imports System.Drawing

Namespace Geometrie
    Public Class MyVector2D

        Public Org As New Drawing.PointF
        Private dest As New Drawing.PointF

        Public Sub New()

        End Sub

        'constructeur par deux points
        Public Sub New(ByVal ptOrg As PointF, ByVal ptDest As PointF)
            Org = ptOrg
            dest = ptDest
        End Sub

        'clône l'objet MyVector2D via constructeur par valeur
        Public Function clone() As MyVector2D
            clone = New MyVector2D(Org, dest)
        End Function

        'déplace le vecteur sans le modifier relativement à son origine
        Public Sub Translate(ByVal dx As Double, ByVal dy As Double)
            ' Both ends move by the same amount, so direction and length are kept.
            Org.X += dx
            Org.Y += dy
            dest.X += dx
            dest.Y += dy
        End Sub

        'On translate le vecteur pour le mettre à l'origine
        Public Sub MoveToZero()
            Me.dest.X -= Me.Org.X
            Me.dest.Y -= Me.Org.Y
            Me.Org.X = 0
            Me.Org.Y = 0
        End Sub

        Public Function GetAngle() As Double
            Dim value As Double = 0
            ' Working on a clone leaves this vector unchanged. Only dest - Org matters, and Atan2
            ' returns its angle in (-π, π].
            Dim V1 As MyVector2D = clone()
            V1.MoveToZero()
            value = Math.Atan2(V1.dest.Y, V1.dest.X)
            GetAngle = value
        End Function

        Public Function GetAngleRad(ByVal v As MyVector2D) As Double
            Dim a1 As Double = Me.GetAngle()
            Dim a2 As Double = v.GetAngle()
            ' The difference is not normalised, so it spans (-2π, 2π). Going from an angle of 3
            ' rad to one of -3 rad gives -6.
            GetAngleRad = a2 - a1
        End Function

        Public Function GetAngleDeg(ByVal v As MyVector2D) As Double
            Dim angleDeg As Double = Me.GetAngleRad(v)
            GetAngleDeg = MyGeometry.RadToDeg(angleDeg)
        End Function

    End Class
End Namespace
