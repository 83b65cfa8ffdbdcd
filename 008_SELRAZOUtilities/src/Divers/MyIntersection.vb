' Geometry helpers for hit-testing and measuring drawn shapes: region tests against GraphicsPath
' vertices, bounding-box overlap of two MyPoint shapes, perimeter and area of MyTriPoint polygons,
' and minimum distances between points and paths. The array overloads either merge the paths with
' GetPath or take the minimum over each element, delegating to the single-item overloads. Region
' tests look only at a path's bounds and its vertex points, never at the edges between them. Array
' arguments to the Distance overloads need at least one element, because index 0 is read before
' the loop.
Imports Selrazo.Parseur.GeoProjections.MyTriPoint
Imports Selrazo.Parseur.GeoProjections

Namespace Divers
    Public Class MyIntersection
        Public Shared Function IsIntersect(ByVal R As Region, ByVal P As Drawing2D.GraphicsPath()) As Boolean
            Dim PathPoly As Drawing2D.GraphicsPath

            ' GetPath builds a new merged path, and the Using block disposes it once the
            ' single-path test returns.
            PathPoly = GetPath(P)
            Using PathPoly
                Return IsIntersect(R, PathPoly)
            End Using
        End Function
        Public Shared Function IsIntersect(ByVal R As Region, ByVal P As Drawing2D.GraphicsPath) As Boolean
            Dim ptss As PointF()
            ptss = P.PathPoints

            Dim Rc As RectangleF
            Rc = P.GetBounds
            ' The bounds test is a quick reject. A true result then needs at least one vertex of
            ' the path to lie inside the region.
            If R.IsVisible(Rc) = True Then
                Dim i As Integer
                For i = 0 To ptss.Length - 1 Step 1
                    If R.IsVisible(ptss(i)) = True Then
                        Return True
                    End If
                Next
            End If
            Return False
        End Function
        Public Shared Function IsInclus(ByVal R As Region, ByVal P As Drawing2D.GraphicsPath()) As Boolean
            Dim PathPoly As Drawing2D.GraphicsPath
            PathPoly = GetPath(P)
            Using PathPoly
                Return IsInclus(R, PathPoly)
            End Using
        End Function
        Public Shared Function IsInclus(ByVal R As Region, ByVal P As Drawing2D.GraphicsPath) As Boolean
            Dim ptss As PointF()
            ptss = P.PathPoints
            Dim Rc As RectangleF
            Rc = P.GetBounds
            ' The path counts as included only when its bounds touch the region and every vertex
            ' lies inside it. A path with no points but visible bounds returns True.
            If R.IsVisible(Rc) = True Then
                Dim i As Integer
                For i = 0 To ptss.Length - 1 Step 1
                    If R.IsVisible(ptss(i)) = False Then
                        Return False
                    End If
                Next
                Return True
            End If
            Return False
        End Function
        Public Shared Function IsCentroid(ByVal R As Region, ByVal Pt As PointF) As Boolean
            ' The point is tested against the region directly. The caller supplies the centroid,
            ' which is not computed here.
            Return R.IsVisible(Pt)
        End Function
        Public Shared Function IsCentroid(ByVal R As Region, ByVal Pt As Point) As Boolean
            Return R.IsVisible(Pt)
        End Function

        Public Shared Function IsIntersect(ByVal Pts1 As Selrazo.Utilities.Dessin.MyPoint, ByVal Pts2 As Selrazo.Utilities.Dessin.MyPoint) As Boolean
            Dim path1 As Drawing2D.GraphicsPath
            Dim path2 As Drawing2D.GraphicsPath

            path1 = Pts1.GetPath
            path2 = Pts2.GetPath

            ' Either shape may yield no path. Whichever path did get created is disposed, and the
            ' pair counts as not intersecting.
            If path1 Is Nothing Or path2 Is Nothing Then
                If path1 IsNot Nothing Then
                    path1.Dispose()
                End If
                If path2 IsNot Nothing Then
                    path2.Dispose()
                End If
                Return False
            End If


            Dim Rc1 As RectangleF
            Dim Rc2 As RectangleF
            Dim Rc As RectangleF
            Rc1 = path1.GetBounds
            Rc2 = path2.GetBounds
            path1.Dispose()
            path2.Dispose()

            Rc = RectangleF.Intersect(Rc1, Rc2)
            ' Only bounding boxes are compared. For example, (0,0,10,10) and (10,5,5,5) touch
            ' along x = 10, which gives (10,5,0,5) with height 5, so the result is True. Boxes
            ' with no overlap give an empty rectangle and return False.
            If Rc.Width = 0 And Rc.Height = 0 Then
                Return False
            End If
            Return True
        End Function

        Public Shared Function GetPath(ByVal P() As Drawing2D.GraphicsPath) As Drawing2D.GraphicsPath
            GetPath = New Drawing2D.GraphicsPath
            Dim i As Integer
            For i = 0 To P.Length - 1
                ' Null and empty paths are skipped. Passing False to AddPath keeps each figure
                ' separate instead of joining it to the previous one.
                If P(i) IsNot Nothing AndAlso P(i).PointCount > 0 Then
                    GetPath.AddPath(P(i), False)
                End If
            Next
        End Function
        Public Shared Function GetPerimetre(ByVal Pts As MyTriPointArray, ByVal IsPoly As Boolean) As Double
            Dim nb As Integer
            GetPerimetre = 0
            ' With four points, a polygon sums segments 0-1, 1-2, 2-3 and 3-0 through the wrap to
            ' index 0, while an open line stops at 2-3. Only X and Y are used.
            If IsPoly = True Then
                nb = Pts.Length - 1
            Else
                nb = Pts.Length - 2
            End If
            Dim i As Integer
            Dim p1 As MyTriPoint
            Dim p2 As MyTriPoint
            For i = 0 To nb
                p1 = Pts(i)
                If i = Pts.Length - 1 Then
                    p2 = Pts(0)
                Else
                    p2 = Pts(i + 1)
                End If
                GetPerimetre += Distance(p1, p2)
            Next
        End Function
        Public Shared Function GetArea(ByVal Pts As MyTriPointArray) As Double
            Dim h As Object
            Dim b As Object
            Dim T1 As Object
            Dim T2 As Object
            Dim Ty As Object
            GetArea = 0
            For i = 0 To Pts.Length - 1
                Dim P1 As MyTriPoint
                Dim P2 As MyTriPoint
                P1 = Pts(i)
                If i + 1 = Pts.Length Then
                    P2 = Pts(0)
                Else
                    P2 = Pts(i + 1)
                End If
                ' Each edge adds the signed trapezoid b×(y1+y2)/2 under it, written as the
                ' triangle b×h/2 plus the rectangle b×min(y). For the square
                ' (0,0),(1,0),(1,1),(0,1), only edge (1,1)-(0,1) contributes: 1×0/2 + 1×1 = 1. The
                ' absolute value makes the result independent of winding order.
                b = P1.X - P2.X
                h = Math.Abs(P1.Y - P2.Y)
                Ty = Math.Min(P1.Y, P2.Y)
                T1 = (b * h) / 2
                T2 = b * Ty
                GetArea += T1 + T2
            Next
            GetArea = Math.Abs(GetArea)
        End Function
        Public Shared Function Distance(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As Double
            Dim t As Double
            t = (Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2
            Distance = Math.Sqrt(t)
        End Function
        Public Shared Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
            Dim t As Double
            t = (Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2
            Distance = Math.Sqrt(t)
        End Function

        Public Shared Function Distance(ByVal Pt1() As PointF, ByVal Pt2 As PointF) As Double
            'Retour=min distance

            Distance = Distance(Pt1(0), Pt2)
            Dim i As Integer
            For i = 1 To Pt1.Length - 1
                Dim d As Double
                d = Distance(Pt1(i), Pt2)
                Distance = Math.Min(Distance, d)
            Next
        End Function
        Public Shared Function Distance(ByVal Pa() As Drawing2D.GraphicsPath, ByVal Pt2 As PointF) As Double
            'Retour=min distance

            If Pa(0).IsVisible(Pt2) = True Then
                Distance = 0
            Else
                Distance = Distance(Pa(0).PathPoints, Pt2)
            End If
            Dim i As Integer
            For i = 1 To Pa.Length - 1
                ' Once the distance is 0, later Math.Min calls keep it at 0, so one containing
                ' path decides the result.
                If Pa(i).IsVisible(Pt2) = True Then
                    Distance = 0
                Else
                    Dim d As Double
                    d = Distance(Pa(i).PathPoints, Pt2)
                    Distance = Math.Min(Distance, d)
                End If
            Next
        End Function
        Public Shared Function Distance(ByVal Pa() As Drawing2D.GraphicsPath, ByVal Pt2() As PointF) As Double
            ' The result is the smallest point-to-paths distance over all the given points.
            Distance = Distance(Pa, Pt2(0))
            Dim i As Integer
            For i = 1 To Pt2.Length - 1
                Dim d As Double
                d = Distance(Pa, Pt2(i))
                Distance = Math.Min(Distance, d)
            Next
        End Function
        Public Shared Function Distance(ByVal Pa1() As Drawing2D.GraphicsPath, ByVal Pa2() As Drawing2D.GraphicsPath) As Double
            ' The vertices of each path in Pa2 are measured against the paths in Pa1, and the
            ' overall minimum is kept. Containment is checked only one way, with the Pa2 vertices
            ' inside Pa1 paths.
            Distance = Distance(Pa1, Pa2(0).PathPoints)
            Dim i As Integer
            For i = 1 To Pa2.Length - 1
                Dim d As Double
                d = Distance(Pa1, Pa2(i).PathPoints)
                Distance = Math.Min(Distance, d)
            Next
        End Function
        ''' <summary>
        ''' A new table is built from the entries whose value, converted to Double, is at most dmax.
        ''' The input table is left unchanged. A value that cannot be converted throws.
        ''' </summary>
        Public Shared Function GetHashTableDistance(ByVal H As Hashtable, ByVal dmax As Double)

            Dim H2 As New Hashtable
            Dim S As Object
            For Each S In H
                Dim D As Double
                Dim De As DictionaryEntry
                De = CType(S, DictionaryEntry)
                D = CDbl(De.Value)
                If D <= dmax Then
                    H2.Add(De.Key, De.Value)
                End If
            Next

            Return H2
        End Function
        Public Shared Function IsOnLines_(ByVal Pt As PointF, ByVal P As Drawing2D.GraphicsPath) As Boolean
            ' At least two points are needed to form a segment. The bounds check rejects points
            ' far from the path before the segments are tested.
            If Not P Is Nothing AndAlso P.PointCount > 1 Then
                If P.GetBounds.Contains(Pt) = True Then
                    Dim i As Integer
                    ' Consecutive path points are tested as segments. No closing segment from the
                    ' last point back to the first is tested.
                    For i = 1 To P.PathPoints.Length - 1
                        If IsOnLine(Pt, P.PathPoints(i - 1), P.PathPoints(i)) = True Then
                            Return True
                        End If
                    Next
                End If
            End If
            Return False
        End Function
        Public Shared Function IsOnLine(ByVal Pt As Point, ByVal pt1 As Point, ByVal pt2 As Point) As Boolean
            Dim P1 As PointF
            Dim p2 As PointF
            Dim p3 As PointF
            P1 = New PointF(Pt.X, Pt.Y)
            p2 = New PointF(pt1.X, pt1.Y)
            p3 = New PointF(pt2.X, pt2.Y)

            Return IsOnLine(P1, p2, p3)
        End Function

        Public Shared Function IsOnLine(ByVal Pt As PointF, ByVal pt1 As PointF, ByVal pt2 As PointF) As Boolean
            Dim d0 As Single
            Dim d1 As Single

            Dim d2 As Single
            d0 = Math.Sqrt((Pt.X - pt1.X) ^ 2 + (Pt.Y - pt1.Y) ^ 2)
            d1 = Math.Sqrt((Pt.X - pt2.X) ^ 2 + (Pt.Y - pt2.Y) ^ 2)

            d2 = Math.Sqrt((pt1.X - pt2.X) ^ 2 + (pt1.Y - pt2.Y) ^ 2)
            ' A point lies on the segment when its distances to the two ends add up to within 0.1%
            ' of the segment length. For (0,0)-(100,0), the point (50,1) gives 100.02 against 100,
            ' so it passes, while (50,3) gives 100.18 and fails. A zero-length segment has zero
            ' tolerance, so it never matches.
            If Math.Abs((d0 + d1) - d2) < d2 * 0.1 / 100 Then
                Return True
            End If
            Return False
        End Function
    End Class
End Namespace
