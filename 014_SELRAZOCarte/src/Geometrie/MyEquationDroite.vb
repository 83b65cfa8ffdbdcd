' Represents a plane line either as y = a·x + b or, when vertical, as x = CstX. It builds
' perpendiculars and intersections from those coefficients, and each method checks the Vertical
' flag before trusting a and b.
Imports System.Drawing

Namespace Geometrie
    Public Class MyEquationDroite
        Public a As Double
        Public b As Double
        Public Vertical As Boolean = False 'appliquée à une droite verticale en X (ie x=cst)
        Public CstX As Double

        Public Sub New()
            Vertical = False
        End Sub

        Public Sub New(ByVal pt1 As PointF, ByVal pt2 As PointF)
            UpdateEquation(pt1, pt2)
        End Sub

        Public Sub UpdateEquation(ByVal pt1 As PointF, ByVal pt2 As PointF)
            ' Equal X values would make the slope divide by zero, so such lines are stored as x =
            ' CstX with a and b zeroed.
            If (pt1.X = pt2.X) Then
                Vertical = True
                Me.a = 0
                Me.b = 0
                Me.CstX = pt1.X
            Else
                Vertical = False
                ' Points (0,1) and (2,5) give a = (1-5)/(0-2) = 2 and b = 1 - 0·2 = 1.
                Me.a = (pt1.Y - pt2.Y) / (pt1.X - pt2.X)
                Me.b = pt1.Y - pt1.X * (pt1.Y - pt2.Y) / (pt1.X - pt2.X)
                Me.CstX = 0
            End If
        End Sub

        'Entrée: un point du plan
        'Sortie: une droite ortho à l'actuelle passant par le point donné
        Public Function GetOrthoEqDroite(ByVal ptInter As PointF) As MyEquationDroite
            Dim OrtosEqDr As New MyEquationDroite
            Dim a1, b1 As Double

            If Vertical Then
                OrtosEqDr.a = 0
                OrtosEqDr.b = ptInter.Y
                OrtosEqDr.Vertical = False
                OrtosEqDr.CstX = 0
            ElseIf (a = 0) Then
                OrtosEqDr.a = 0
                OrtosEqDr.b = 0
                OrtosEqDr.Vertical = True
                OrtosEqDr.CstX = ptInter.X
            Else
                ' Perpendicular slopes multiply to -1. For a = 2 through (2,3), a1 = -0.5 and b1 =
                ' 3 + 0.5·2 = 4.
                a1 = -1 / a
                b1 = ptInter.Y - a1 * ptInter.X
                OrtosEqDr.a = -1 / a
                OrtosEqDr.b = ptInter.Y - a1 * ptInter.X
                OrtosEqDr.Vertical = False
                OrtosEqDr.CstX = 0
            End If
            Return OrtosEqDr
        End Function

        'Entrée: une droite représentée par son équation y=ax+b
        'Sortie: le point d'intersection s'il existe
        Public Function GetIntersectionWith(ByVal drt As MyEquationDroite) As PointF

            Dim ptInter As PointF = PointF.Empty

            If (Vertical Or drt.Vertical) Then
                ' A vertical line fixes x, and the other line's equation supplies y.
                If Vertical Then
                    ptInter.X = CstX
                    ptInter.Y = drt.a * CstX + drt.b
                Else
                    ptInter.X = drt.CstX
                    ptInter.Y = a * drt.CstX + b
                End If
            Else
                ' Solving a·x + b = drt.a·x + drt.b: the lines y = 2x + 1 and y = -0.5x + 4 meet
                ' at x = 3/2.5 = 1.2, y = 3.4.
                ptInter.X = (drt.b - b) / (a - drt.a)
                ptInter.Y = a * ptInter.X + b
            End If
            Return ptInter
        End Function
    End Class
End Namespace
