' Holds a polygon as an array of PointF and computes its overlap with another polygon, its signed
' area and its vertex average. Intersect turns both polygons into GDI+ GraphicsPaths and collects
' every vertex of each polygon that lies inside the other. It then adds every crossing of the two
' polygons' edge lines that lies on both outlines. The collected points are ordered by angle
' around the centre of their bounding box. No overlap yields a default structure with no points,
' which IsEmpty reports as true and IntersectsWith uses.
Imports System.Drawing

Public Structure Polygon2DF

#Region "#AppGeom"

#Region "Property"
    Public Property Points() As PointF()

    ''' <summary>
    ''' A zero-length array also counts as empty, because the loop does not run.
    ''' </summary>
    Public ReadOnly Property IsEmpty() As Boolean
        Get
            If Me._points Is Nothing Then
                Return True
            End If
            For i As Integer = Me._points.GetLowerBound(0) To Me._points.GetUpperBound(0)
                If Me._points(i).X <> CSng(0) OrElse Me._points(i).Y <> CSng(0) Then
                    Return False
                End If
            Next
            Return True
        End Get
    End Property
#End Region

    Public Sub New(ByVal points As PointF())
        _points = points
    End Sub

#Region "IntersectionPolygon"


    Public Shared Function Intersect(ByVal polygonA As Polygon2DF, ByVal polygonB As Polygon2DF) As Polygon2DF
        Dim centerOfGravity As PointF
        Dim angle As Single()
        Dim currentPoint As PointF
        Dim startPoint As PointF
        Dim intersectionPoint As PointF
        Dim centralLine As Line2DF
        Dim currentLine As Integer
        Dim lineA As Line2DF()
        Dim lineB As Line2DF()
        Dim currentLineA As Line2DF
        Dim currentLineB As Line2DF


        Dim polygonGraphicsPathA As Drawing2D.GraphicsPath
        Dim polygonGraphicsPathB As Drawing2D.GraphicsPath
        Dim polygonGraphicsPathINTER As Drawing2D.GraphicsPath
        Dim rectPoly As RectangleF

        polygonGraphicsPathA = polygonA.ToGraphicsPath()
        polygonGraphicsPathB = polygonB.ToGraphicsPath()

        Dim countPointA As Integer = polygonGraphicsPathA.PathPoints.Length
        Dim countPointB As Integer = polygonGraphicsPathB.PathPoints.Length
        Dim polygonSurface As PointF()
        Dim polygon As Polygon2DF

        startPoint = New PointF()
        Dim hasStartPoint As Boolean = False
        Dim nbPointInter As Integer = 0

        ' The point buffer is oversized and is trimmed to nbPointInter once collection ends.
        ReDim polygonSurface((countPointA + countPointB) * 2)

        ' Each array holds one spare slot. The loop fills one edge fewer than there are vertices,
        ' and the trim at the end leaves room for the closing edge.
        ReDim lineA(countPointA)
        ReDim lineB(countPointB)

        currentLine = 0

        For Each currentPoint In polygonGraphicsPathA.PathPoints
            ' IsVisible tests the filled interior, so vertex A is kept only when it lies inside
            ' polygon B.
            If polygonGraphicsPathB.IsVisible(currentPoint) Then
                polygonSurface(nbPointInter) = currentPoint
                nbPointInter += 1
            End If

            ' hasStartPoint stays False until the first vertex is seen, so the first vertex
            ' opens no edge.
            If hasStartPoint Then
                With lineA(currentLine)
                    .StartPoint = startPoint
                    .EndPoint = currentPoint
                End With
                currentLine += 1
            End If
            startPoint = currentPoint
            hasStartPoint = True
        Next
        ' The last slot joins the final vertex back to the first one, which closes the ring of
        ' edges.
        ReDim Preserve lineA(currentLine)
        With lineA(currentLine)
            .StartPoint = startPoint
            .EndPoint = lineA(0).StartPoint
        End With

        currentLine = 0
        startPoint = New PointF()
        hasStartPoint = False
        For Each currentPoint In polygonGraphicsPathB.PathPoints
            If polygonGraphicsPathA.IsVisible(currentPoint) Then
                polygonSurface(nbPointInter) = currentPoint
                nbPointInter += 1
            End If

            If hasStartPoint Then
                With lineB(currentLine)
                    .StartPoint = startPoint
                    .EndPoint = currentPoint
                End With
                currentLine += 1
            End If
            startPoint = currentPoint
            hasStartPoint = True
        Next

        ReDim Preserve lineB(currentLine)
        With lineB(currentLine)
            .StartPoint = startPoint
            .EndPoint = lineB(0).StartPoint
        End With

        Dim pen As New Pen(Color.Black, 2)

        For Each currentLineA In lineA
            For Each currentLineB In lineB
                intersectionPoint = currentLineA.Intersect(currentLineB)
                ' Edge lines are unbounded, so a crossing counts only if it falls within a
                ' 2-unit-wide stroke of both outlines. Points found both as a vertex and as a
                ' crossing are kept twice.
                If Not intersectionPoint.IsEmpty AndAlso _
                (polygonGraphicsPathB.IsOutlineVisible(intersectionPoint, pen) And _
                polygonGraphicsPathA.IsOutlineVisible(intersectionPoint, pen)) Then
                    polygonSurface(nbPointInter) = intersectionPoint
                    nbPointInter += 1
                End If
            Next
        Next
        pen.Dispose()
        polygonGraphicsPathA.Dispose()
        polygonGraphicsPathB.Dispose()

        ' Returning Nothing gives a default Polygon2DF whose points are Nothing.
        If nbPointInter > 0 Then
            ReDim Preserve polygonSurface(nbPointInter - 1)
        Else
            'Pas d'intersection, donc pas d'intercept
            Return Nothing
        End If

        polygonGraphicsPathINTER = New Drawing2D.GraphicsPath
        polygonGraphicsPathINTER.AddPolygon(polygonSurface)
        rectPoly = polygonGraphicsPathINTER.GetBounds
        polygonGraphicsPathINTER.Dispose()

        ' The centre is the middle of the bounding box of the collected points, not their average.
        centerOfGravity.X = rectPoly.X + rectPoly.Width / 2
        centerOfGravity.Y = rectPoly.Y + rectPoly.Height / 2


        ' array angle to sort points
        centralLine.StartPoint = New PointF(0, 0)

        ReDim angle(polygonSurface.Length - 1)

        ' Each point is shifted so that the centre becomes the origin. Its angle from the origin
        ' is then taken. With centre (1,1), the points (2,1), (1,2), (0,1) and (1,0) get angles 0,
        ' 90, 180 and -90.
        For currentLine = 0 To polygonSurface.Length - 1
            currentPoint = New PointF(polygonSurface(currentLine).X - centerOfGravity.X, polygonSurface(currentLine).Y - centerOfGravity.Y)
            centralLine.EndPoint = currentPoint
            angle(currentLine) = centralLine.AngleF()
        Next

        ' sort points by angle
        Array.Sort(angle, polygonSurface)

        polygon = New Polygon2DF(polygonSurface)

        Return polygon

    End Function

    Public Function Intersect(ByVal polygon As Polygon2DF) As Polygon2DF
        Return Intersect(Me, polygon)
    End Function

    ''' <summary>
    ''' The result is true when the overlap has at least one point away from (0,0).
    ''' </summary>
    Public Function IntersectsWith(ByVal polygon As Polygon2DF) As Boolean
        If Me.Intersect(polygon).IsEmpty Then
            Return False
        End If
        Return True
    End Function

#End Region

#Region "IntersectionPolygonArea"

    ''' <summary>
    ''' Signed shoelace sum over consecutive pairs, including the pair from the last point back
    ''' to the first. (0,0),(2,0),(2,2) gives -2, and fewer than two points give 0.
    ''' </summary>
    Public Shared Function Area(ByVal points As PointF()) As Double
        Dim total As Double
        Dim Index As Integer
        For Index = points.GetLowerBound(0) To points.GetUpperBound(0) - 1
            total -= points(Index).X * points(Index + 1).Y _
             - points(Index + 1).X * points(Index).Y
        Next Index
        If points.Length > 1 Then
            total -= points(points.GetUpperBound(0)).X * points(points.GetLowerBound(0)).Y _
             - points(points.GetLowerBound(0)).X * points(points.GetUpperBound(0)).Y
        End If

        Return total / 2.0
    End Function

    Public Function Area() As Double
        Return Area(Me._points)
    End Function

    ''' <summary>
    ''' The result is the plain average of the vertices, not the area centroid. For example, (0,0),
    ''' (2,0) and (2,2) give (4/3, 2/3). The count assumes a lower bound of 0, and an empty array
    ''' gives NaN coordinates.
    ''' </summary>
    Public Shared Function CentreOfGravity(ByVal points As PointF()) As PointF
        Dim cpt As Integer
        Dim x As Single = 0
        Dim y As Single = 0
        Dim Index As Integer
        cpt = points.GetUpperBound(0) + 1
        For Index = points.GetLowerBound(0) To points.GetUpperBound(0)
            x += points(Index).X
            y += points(Index).Y
        Next Index
        Dim centre As New PointF(x / cpt, y / cpt)
        Return centre
    End Function

    Public Function CentreOfGravity() As PointF
        Return CentreOfGravity(Me._points)
    End Function

#End Region

    ''' <summary>
    ''' The internal array itself is returned, so changes to it change this polygon.
    ''' </summary>
    Public Function ToPointsF() As PointF()
        Return Me._points
    End Function

    ''' <summary>
    ''' The caller must dispose of the returned path, as Intersect does with its own paths.
    ''' </summary>
    Public Function ToGraphicsPath() As Drawing2D.GraphicsPath
        Dim graphicsPath As New Drawing2D.GraphicsPath
        graphicsPath.StartFigure()
        graphicsPath.AddPolygon(Me._points)
        graphicsPath.CloseFigure()
        Return graphicsPath
    End Function

#End Region
End Structure ' Polygon2DF
