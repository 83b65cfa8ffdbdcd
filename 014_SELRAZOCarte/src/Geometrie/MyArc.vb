Imports System.Drawing

Namespace Geometrie
    Partial Public Class MyArc
        ''' <summary>
        ''' Fields are public and filled in place; a new instance has validArc True before
        ''' GetArcFromPointF runs.
        ''' </summary>
        Public rectCercle As RectangleF
        Public startAngle As Double
        Public sweepAngle As Double
        Public validArc As Boolean = True
        Public ptOrgArc As PointF
        Public ptOverArc As PointF
        Public ptEndArc As PointF
        Public ptCentre As PointF

        'Entrée: trois points pour définir l'arc
        'Sortie: un rectangle, un angle de départ et l'angle du parcours (sens trigo)
        Public Sub New(ByVal ptOrg As PointF, ByVal ptOver As PointF, ByVal ptEnd As PointF)
            GetArcFromPointF(ptOrg, ptOver, ptEnd)
        End Sub
    End Class
End Namespace
