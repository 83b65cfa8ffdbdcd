Namespace Dessin

    ''' <summary>
    ''' Outlines of the bullet and icon shapes drawn by MyPuce and MyBackIcone, as closed point lists
    ''' in the rectangle R. GetPlus is centred on the origin: its callers translate to the centre of R
    ''' first.
    ''' </summary>
    Public Module MyFormesPuces

        ''' <summary>
        ''' Five-pointed star with its first point at the top, the inner points at 40% of the radius.
        ''' </summary>
        Public Function GetEtoile(ByVal R As RectangleF) As PointF()
            Dim P(9) As PointF
            Dim cx As Single = R.X + R.Width / 2
            Dim cy As Single = R.Y + R.Height / 2
            For i As Integer = 0 To 9
                Dim a As Double = -Math.PI / 2 + i * Math.PI / 5
                Dim k As Double = If(i Mod 2 = 0, 0.5, 0.2)
                P(i) = New PointF(CSng(cx + k * R.Width * Math.Cos(a)), CSng(cy + k * R.Height * Math.Sin(a)))
            Next
            Return P
        End Function

        ''' <summary>
        ''' Point at the top centre, base along the bottom edge.
        ''' </summary>
        Public Function GetTriangle(ByVal R As RectangleF) As PointF()
            Return {New PointF(R.X + R.Width / 2, R.Top), New PointF(R.Right, R.Bottom), New PointF(R.Left, R.Bottom)}
        End Function

        ''' <summary>
        ''' Base along the top edge, point at the bottom centre.
        ''' </summary>
        Public Function GetTriangleInverse(ByVal R As RectangleF) As PointF()
            Return {New PointF(R.Left, R.Top), New PointF(R.Right, R.Top), New PointF(R.X + R.Width / 2, R.Bottom)}
        End Function

        ''' <summary>
        ''' Plus sign the size of R centred on the origin, each arm a third of the width thick.
        ''' </summary>
        Public Function GetPlus(ByVal R As RectangleF) As PointF()
            Dim w As Single = R.Width / 2
            Dim h As Single = R.Height / 2
            Dim e As Single = R.Width / 6
            Return {New PointF(-e, -h), New PointF(e, -h), New PointF(e, -e), New PointF(w, -e), New PointF(w, e), New PointF(e, e),
                    New PointF(e, h), New PointF(-e, h), New PointF(-e, e), New PointF(-w, e), New PointF(-w, -e), New PointF(-e, -e)}
        End Function

        ''' <summary>
        ''' Tent: apex at the centre a fifth of the height down, where the poles drawn by DrawCamping
        ''' start, sides down to the bottom corners.
        ''' </summary>
        Public Function GetCamping(ByVal R As RectangleF) As PointF()
            Return {New PointF(R.X + R.Width / 2, R.Top + R.Height / 5), New PointF(R.Right, R.Bottom), New PointF(R.Left, R.Bottom)}
        End Function

    End Module

End Namespace
