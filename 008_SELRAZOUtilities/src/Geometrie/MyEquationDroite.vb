' Represents a line as y = a·x + b, or as x = CstX when Vertical is true, in which case a and b
' are held at zero. UpdateEquation builds the line from two points, GetOrthoEqDroite derives the
' perpendicular through a point, and GetIntersectionWith solves two lines together; each of them
' branches on Vertical first.
Imports System.Drawing

Namespace Geometrie
Public Class MyEquationDroite

    Public Sub New()
        Vertical = False ' init
    End Sub

    Public Sub New(ByVal pt1 As PointF, ByVal pt2 As PointF)
        Vertical = False ' init
        UpdateEquation(pt1, pt2)
    End Sub

    Public Sub UpdateEquation(ByVal pt1 As PointF, ByVal pt2 As PointF)
        If pt1.X = pt2.X Then ' droite verticale
            Vertical = True
            a = 0
            b = 0
            CstX = pt1.X
            Exit Sub
        End If

        Vertical = False
        ' Slope and intercept from the two points: (1,3) and (3,7) give a = -4 / -2 = 2 and b = 3
        ' - (1 × -4) / -2 = 1, so y = 2x + 1.
        a = (pt1.Y - pt2.Y) / (pt1.X - pt2.X)
        b = pt1.Y - ((pt1.X * (pt1.Y - pt2.Y)) / (pt1.X - pt2.X))
        CstX = 0
    End Sub

    Public Function GetOrthoEqDroite(ByVal ptInter As PointF) As MyEquationDroite
        Dim drt As New MyEquationDroite

        If Vertical Then ' droite verticale : orthogonale horizontale
            drt.a = 0
            drt.b = ptInter.Y
            drt.Vertical = False
            drt.CstX = 0
        ElseIf a = 0 Then ' cas ou droite est horizontale
            drt.a = 0
            drt.b = 0
            drt.Vertical = True
            drt.CstX = ptInter.X
        Else
            ' The perpendicular slope is the negative reciprocal: for a = 2 through (1,3), a2 =
            ' -0.5 and b2 = 3 + 0.5 = 3.5.
            Dim a2 As Double = -1 / a
            Dim b2 As Double = ptInter.Y - (a2 * ptInter.X)
            drt.a = -1 / a
            drt.b = ptInter.Y - (a2 * ptInter.X)
            drt.Vertical = False
            drt.CstX = 0
        End If
        Return drt
    End Function


    Public Function GetIntersectionWith(ByVal drt As MyEquationDroite) As PointF
        Dim ptInter As PointF = PointF.Empty

        If (Me.Vertical Or drt.Vertical) Then
            If Me.Vertical Then
                ptInter.X = CstX
                ptInter.Y = (drt.a * CstX) + drt.b
            Else
                ptInter.X = drt.CstX
                ptInter.Y = (Me.a * drt.CstX) + b
            End If
        Else
            ' With equal slopes the divisor is zero, so the Double result is infinity or NaN.
            ptInter.X = ((drt.b - b) / (a - drt.a))
            ptInter.Y = (a * ptInter.X) + b
        End If

        Return ptInter
    End Function

    Public a As Double
    Public b As Double
    Public Vertical As Boolean = False
    Public CstX As Double

End Class
End Namespace
