' Describes an arc through three points: the constructor sets validArc to true first, then passes
' the origin, intermediate and end points to GetArcFromPointF.
Imports System.Drawing

Namespace Geometrie
Public Partial Class MyArc
    Public rectCercle As RectangleF
    Public startAngle As Double
    Public sweepAngle As Double
    Public validArc As Boolean
    Public ptOrgArc As PointF
    Public ptOverArc As PointF
    Public ptEndArc As PointF
    Public ptCentre As PointF
    Public Sub New(ByVal ptOrg As PointF, ByVal ptOver As PointF, ByVal ptEnd As PointF)
        validArc = True ' init
        GetArcFromPointF(ptOrg, ptOver, ptEnd)
    End Sub


End Class
End Namespace
