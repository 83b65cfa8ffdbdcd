Namespace Geometrie
    Partial Public Class MyArc

        ''' <summary>
        ''' Circle through the three points: its centre, bounding square, and the start and sweep
        ''' angles in degrees clockwise on screen (as Graphics.DrawArc takes them) going from ptOrg to
        ''' ptEnd through ptOver. Three aligned points give no circle and leave validArc False.
        ''' </summary>
        Private Sub GetArcFromPointF(ByVal ptOrg As PointF, ByVal ptOver As PointF, ByVal ptEnd As PointF)
            ptOrgArc = ptOrg
            ptOverArc = ptOver
            ptEndArc = ptEnd
            Dim D As Double = 2 * (ptOrg.X * (ptOver.Y - ptEnd.Y) + ptOver.X * (ptEnd.Y - ptOrg.Y) + ptEnd.X * (ptOrg.Y - ptOver.Y))
            If Math.Abs(D) < 0.000001 Then
                validArc = False
                Exit Sub
            End If
            Dim S1 As Double = ptOrg.X ^ 2 + ptOrg.Y ^ 2
            Dim S2 As Double = ptOver.X ^ 2 + ptOver.Y ^ 2
            Dim S3 As Double = ptEnd.X ^ 2 + ptEnd.Y ^ 2
            Dim Cx As Double = (S1 * (ptOver.Y - ptEnd.Y) + S2 * (ptEnd.Y - ptOrg.Y) + S3 * (ptOrg.Y - ptOver.Y)) / D
            Dim Cy As Double = (S1 * (ptEnd.X - ptOver.X) + S2 * (ptOrg.X - ptEnd.X) + S3 * (ptOver.X - ptOrg.X)) / D
            ptCentre = New PointF(CSng(Cx), CSng(Cy))
            Dim R As Double = Math.Sqrt((ptOrg.X - Cx) ^ 2 + (ptOrg.Y - Cy) ^ 2)
            rectCercle = New RectangleF(CSng(Cx - R), CSng(Cy - R), CSng(2 * R), CSng(2 * R))

            startAngle = AngleOf(ptOrg)
            Dim ToOver As Double = (AngleOf(ptOver) - startAngle + 360) Mod 360
            Dim ToEnd As Double = (AngleOf(ptEnd) - startAngle + 360) Mod 360
            ' Clockwise reaches ptOver before ptEnd, or else the arc runs the other way round.
            sweepAngle = If(ToOver <= ToEnd, ToEnd, ToEnd - 360)
        End Sub

        Private Function AngleOf(ByVal P As PointF) As Double
            Return (Math.Atan2(P.Y - ptCentre.Y, P.X - ptCentre.X) * 180 / Math.PI + 360) Mod 360
        End Function

        ''' <summary>
        ''' NbPoints points evenly spaced along the arc from ptOrg to ptEnd; for aligned points, the
        ''' three points themselves.
        ''' </summary>
        Public Function GetPointsArc(ByVal NbPoints As Integer) As PointF()
            If Not validArc Then Return New PointF() {ptOrgArc, ptOverArc, ptEndArc}
            Dim Pts(NbPoints - 1) As PointF
            Dim R As Double = rectCercle.Width / 2
            For i As Integer = 0 To NbPoints - 1
                Dim a As Double = (startAngle + sweepAngle * i / (NbPoints - 1)) * Math.PI / 180
                Pts(i) = New PointF(CSng(ptCentre.X + R * Math.Cos(a)), CSng(ptCentre.Y + R * Math.Sin(a)))
            Next
            Return Pts
        End Function

    End Class
End Namespace
