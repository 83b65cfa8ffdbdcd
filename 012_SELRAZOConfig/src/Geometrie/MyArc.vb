' Holds an arc's bounding rectangle, start and sweep angles, its three defining points, centre and
' a validity flag; the constructor passes its three points to GetArcFromPointF.
Namespace Geometrie
Partial Public Class MyArc
    Public rectCercle As RectangleF
    Public startAngle As Double
    Public sweepAngle As Double
    Public validArc As Boolean = True
    Public ptOrgArc As PointF
    Public ptOverArc As PointF
    Public ptEndArc As PointF
    Public ptCentre As PointF

    Sub New(ByVal ptOrg As PointF, ByVal ptOver As PointF, ByVal ptEnd As PointF)
        GetArcFromPointF(ptOrg, ptOver, ptEnd)
    End Sub

End Class
End Namespace
