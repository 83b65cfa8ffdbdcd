' Represents a straight line either as y = a·x + b or, when Vertical is set, as x = CstX, with the
' unused fields left at zero. UpdateEquation picks the form from two points. GetOrthoEqDroite
' builds the perpendicular through a given point. GetIntersectionWith solves two lines against
' each other, and the Vertical flag of each side decides which fields it reads.
Namespace Geometrie
Public Class MyEquationDroite
    Public a As Double
    Public b As Double
    Public Vertical As Boolean = False
    Public CstX As Double

    Sub New()
        Vertical = False
    End Sub
    Sub New(ByVal pt1 As PointF, ByVal pt2 As PointF)
        UpdateEquation(pt1, pt2)
    End Sub

    Sub UpdateEquation(ByVal pt1 As PointF, ByVal pt2 As PointF)
        If pt1.X = pt2.X Then
            Vertical = True
            a = 0
            b = 0
            CstX = pt1.X
        Else
            Vertical = False
            a = (pt1.Y - pt2.Y) / (pt1.X - pt2.X)
            ' b is the y-intercept; e.g. for (1,3) and (3,7), a = 2 and b = 3 − 1·2 = 1.
            b = pt1.Y - (pt1.X * (pt1.Y - pt2.Y) / (pt1.X - pt2.X))
            CstX = 0
        End If
    End Sub

    Function GetOrthoEqDroite(ByVal ptInter As PointF) As MyEquationDroite
        Dim eq As New MyEquationDroite
        If Vertical Then
            eq.a = 0
            eq.b = ptInter.Y
            eq.Vertical = False
            eq.CstX = 0
        ElseIf a = 0 Then
            eq.a = 0
            eq.b = 0
            eq.Vertical = True
            eq.CstX = ptInter.X
        Else
            eq.a = -1 / a
            eq.b = ptInter.Y - eq.a * ptInter.X
            eq.Vertical = False
            eq.CstX = 0
        End If
        Return eq
    End Function

    Function GetIntersectionWith(ByVal drt As MyEquationDroite) As PointF
        Dim pt As PointF = PointF.Empty
        If Me.Vertical Or drt.Vertical Then
            If Me.Vertical Then
                pt.X = CSng(Me.CstX)
                pt.Y = CSng(drt.a * Me.CstX + drt.b)
            Else
                pt.X = CSng(drt.CstX)
                pt.Y = CSng(Me.a * drt.CstX + Me.b)
            End If
        Else
            ' Solves a1·x + b1 = a2·x + b2 for x; equal slopes divide by zero in Double, giving
            ' infinity or NaN rather than an exception.
            pt.X = CSng((drt.b - Me.b) / (Me.a - drt.a))
            pt.Y = CSng(Me.a * pt.X + Me.b)
        End If
        Return pt
    End Function
End Class
End Namespace
