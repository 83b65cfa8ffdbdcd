' Simplifies a set of polygon rings with the Douglas-Peucker algorithm while keeping the borders
' shared by adjacent rings identical in both. Execute first indexes the rings in a quadtree and
' builds each ring's neighbour list once. It then walks the rings in order. Each border shared
' with a higher-numbered neighbour is reduced once and written back into both rings, and then the
' ring's remaining unshared stretches are reduced. Input rings are edited in place, copies go to
' mArrayOpOut, a final pass closes every output ring, and progress events report each pass.
Imports Selrazo.Parseur.GeoProjections.Voronoi.Data

Namespace GeoProjections
Public Class MyDouglasPeuker
    ''' <summary>
    ''' Input rings, edited in place by SetVoisins and Execute: closing duplicates are removed and
    ''' reduced runs are spliced in.
    ''' </summary>
    Public mArrayOp As List(Of MyTriPointArray) = New List(Of MyTriPointArray)
    ''' <summary>
    ''' Reduced rings, one per input ring and in the same order, filled by Execute.
    ''' </summary>
    Public mArrayOpOut As List(Of MyTriPointArray) = New List(Of MyTriPointArray)
    ''' <summary>
    ''' Voisins(i) holds the mArrayOp indices of the rings adjacent to ring i, built once by
    ''' SetVoisins.
    ''' </summary>
    Public Voisins As List(Of List(Of Integer)) = New List(Of List(Of Integer))
    Public VoisinsArray As List(Of Integer) = New List(Of Integer)
    Public mTolerance As Double = 10.0
    ''' <summary>
    ''' Lets SetVoisins run its neighbour search only once until Clear resets it.
    ''' </summary>
    Public IsVoisinsInit As Boolean = False
    Public Event Progress(ByVal Message As String, ByVal n As Integer)
    Public Event ProgressMax(ByVal max As Integer)
    Public Event AffichePanel(ByVal Index As Int16, ByVal Info As String)
    ''' <summary>
    ''' Spatial index over mArrayOp, rebuilt on each Execute call.
    ''' </summary>
    Private mTreeQuad As MyQuadTripointIndex(Of IQuadObject)

    Public Sub New(ByVal ArrayOp As List(Of MyTriPointArray), Tolerance As Double)
        mArrayOp = ArrayOp
        mTolerance = Tolerance
    End Sub

    ''' <summary>
    ''' Empties the point lists of every ring as well as both lists, so rings passed in by the
    ''' caller are cleared too; resetting the flag makes the next Execute search for neighbours
    ''' again.
    ''' </summary>
    Public Sub Clear()
        For i As Integer = 0 To mArrayOp.Count - 1
            Dim Obj As MyTriPointArray = mArrayOp(i)
            Obj.Clear()
        Next
        mArrayOp.Clear()

        For i As Integer = 0 To mArrayOpOut.Count - 1
            Dim Obj As MyTriPointArray = mArrayOpOut(i)
            Obj.Clear()
        Next
        mArrayOpOut.Clear()
        Voisins.Clear()
        IsVoisinsInit = False
    End Sub

    ''' <summary>
    ''' Numbers each ring with its list position before inserting it; SetVoisins takes each query
    ''' result's Row as an mArrayOp index, so the two must agree.
    ''' </summary>
    Private Sub CreateQuadIndex()
        mTreeQuad = New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
        For i As Integer = 0 To mArrayOp.Count - 1
            mArrayOp(i).mIndice = i
            mTreeQuad.Insert(mArrayOp(i))
        Next i
    End Sub

    Private Sub SetVoisins()
        If IsVoisinsInit = False Then
            RaiseEvent ProgressMax(mArrayOp.Count - 1)
            For i As Integer = 0 To mArrayOp.Count - 1
                RaiseEvent Progress("Recherche des voisins", i)
                RaiseEvent AffichePanel(1, "Recherche des voisins " & i.ToString & "/" & mArrayOp.Count.ToString)

                Dim A As MyTriPointArray = mArrayOp(i)
                ' Drops trailing points equal to the first one (rounded to 9 digits), so each ring
                ' is kept open, without its closing duplicate.
                While A(A.Count - 1).EqualsRound(A(0), 9)
                    A.RemoveAt(A.Count - 1)
                End While

                ' Exactly one list is added per ring, so Voisins(i) lines up with mArrayOp(i).
                Voisins.Add(New List(Of Integer))
                Dim List As List(Of Integer) = Voisins(i)
                Dim R As MyRectangleF = mArrayOp(i).Bounds
                Dim ListQuads As List(Of IQuadObject) = mTreeQuad.Query(R)
                ' Adjacency is symmetric: lower rings have already tested this one, so their
                ' result is reused instead of calling IsVoisin again.
                For h As Integer = 0 To i - 1
                    Dim src As List(Of Integer) = Voisins(h)

                    If src.Contains(i) Then
                        List.Add(h)
                    End If

                Next
                For j As Integer = 0 To ListQuads.Count - 1
                    Dim Q As IQuadObject = ListQuads(j)

                    ' Only higher indices are tested here; pairs with lower ones were taken from
                    ' the loop above, so each pair is tested once.
                    If Q.Row > i Then
                        Dim B As MyTriPointArray = mArrayOp(Q.Row)

                        If A.IsVoisin(B) Then
                            List.Add(Q.Row)
                        End If
                    End If
                Next
            Next
            IsVoisinsInit = True
        End If
    End Sub
    ''' <summary>
    ''' Réduction 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Execute()
        ' CreateQuadIndex must run first because SetVoisins queries mTreeQuad.
        CreateQuadIndex()
        SetVoisins()
        RaiseEvent ProgressMax(mArrayOp.Count - 1)
        For i As Integer = 0 To mArrayOp.Count - 1
            RaiseEvent Progress("Réduction des zones", i)
            RaiseEvent AffichePanel(1, "Réduction des zones " & i.ToString & "/" & mArrayOp.Count.ToString)
            Dim A As MyTriPointArray = mArrayOp(i)
            Dim Voisins2 As List(Of Integer) = New List(Of Integer)

            Dim listVoisins As List(Of Integer) = Me.Voisins(i)

            If listVoisins.Count > 0 Then
                For j As Integer = 0 To listVoisins.Count - 1

                    ' Each shared border is reduced only by its lower-numbered ring; since the
                    ' result is also written into B, ring B later finds that border already
                    ' simplified.
                    If listVoisins(j) > i Then
                        Dim B As MyTriPointArray = mArrayOp(listVoisins(j))
                        Dim List As List(Of List(Of MyTriPoint)) = A.GetArraySegmentsCommuns(B)

                        For h As Integer = 0 To List.Count - 1
                            Dim ListPoints As List(Of MyTriPoint) = List(h)
                            Dim oReduceList As List(Of MyTriPoint)

                            Dim PointReduce As List(Of Integer) = New List(Of Integer)()

                            ' When the shared run covers all of A, closed mode is used so the
                            ' result cannot collapse to its two end points.
                            If A.Count = ListPoints.Count Then
                                oReduceList = DouglasPeuckerReduction(ListPoints, mTolerance, PointReduce, True)
                            Else
                                oReduceList = DouglasPeuckerReduction(ListPoints, mTolerance, PointReduce, False)
                            End If

                            Dim oCount = ListPoints.Count
                            Dim oIndiceMin As Integer = A.GetIndexTriPoint(ListPoints(0))
                            Dim Indice As Integer = oIndiceMin

                            ' Removes oCount points starting at the run's first point; if the run
                            ' wraps past the end of A, removal continues at index 0 and the
                            ' insertion point moves to 0. Example: with 10 points and a run of 4
                            ' starting at 8, indices 8 and 9 go, then two from the start, and the
                            ' reduced points are inserted at 0.
                            For k As Integer = 1 To oCount
                                If (oIndiceMin < A.Count) Then
                                    A.RemoveAt(oIndiceMin)
                                Else
                                    Indice = 0

                                    If (A.Count > 0) Then
                                        A.RemoveAt(0)
                                    End If
                                End If
                            Next

                            ' Inserting from the last reduced point backwards at a fixed index
                            ' leaves them in their original order starting at Indice.
                            For k As Integer = 1 To oReduceList.Count
                                A.Insert(Indice, oReduceList(oReduceList.Count - k))
                            Next

                            ' Rings with the same orientation walk their shared border in opposite
                            ' directions, so in B the run starts at the segment's last point and
                            ' the reduced points must end up reversed.
                            If A.IsOrientedClockwise = B.IsOrientedClockwise Then
                                oIndiceMin = B.GetIndexTriPoint(ListPoints(ListPoints.Count - 1))
                                If oIndiceMin > -1 Then
                                    Indice = oIndiceMin
                                    For k As Integer = 1 To oCount
                                        If (oIndiceMin < B.Count) Then
                                            B.RemoveAt(oIndiceMin)
                                        Else
                                            Indice = 0

                                            If B.Count > 0 Then
                                                B.RemoveAt(0)
                                            End If
                                        End If
                                    Next

                                    ' Inserting in forward order at a fixed index leaves the
                                    ' reduced points reversed in B.
                                    For k As Integer = 1 To oReduceList.Count
                                        B.Insert(Indice, oReduceList(k - 1))
                                    Next
                                End If
                            Else
                                ' With opposite orientations B walks the border the same way as A,
                                ' so the run starts at the first point and the order is kept.
                                oIndiceMin = B.GetIndexTriPoint(ListPoints(0))
                                If oIndiceMin > -1 Then
                                    Indice = oIndiceMin
                                    For k As Integer = 1 To oCount
                                        If (oIndiceMin < B.Count) Then
                                            B.RemoveAt(oIndiceMin)
                                        Else
                                            Indice = 0

                                            If B.Count > 0 Then
                                                B.RemoveAt(0)
                                            End If
                                        End If
                                    Next

                                    For k As Integer = 1 To oReduceList.Count
                                        B.Insert(Indice, oReduceList(oReduceList.Count - k))
                                    Next
                                End If
                            End If
                        Next
                    End If
                Next

                ' All neighbours, lower-numbered ones included, are passed so that only stretches
                ' shared with none of them are reduced next.
                Dim ArrayList As List(Of MyTriPointArray) = New List(Of MyTriPointArray)()
                For j As Integer = 0 To listVoisins.Count - 1
                    Dim B As MyTriPointArray = mArrayOp(listVoisins(j))
                    ArrayList.Add(B)
                Next

                Dim Liste As List(Of List(Of MyTriPoint)) = A.GetArraySegmentsNonCommuns(ArrayList)

                ' Unshared stretches belong to A alone, so they are spliced only into A, with the
                ' same wrap-around removal as above.
                For h As Integer = 0 To Liste.Count - 1
                    Dim ListPoints As List(Of MyTriPoint) = Liste(h)
                    Dim oReduceList As List(Of MyTriPoint)
                    Dim PointReduce As List(Of Integer) = New List(Of Integer)()

                    If A.Count = ListPoints.Count Then
                        oReduceList = DouglasPeuckerReduction(ListPoints, mTolerance, PointReduce, True)
                    Else
                        oReduceList = DouglasPeuckerReduction(ListPoints, mTolerance, PointReduce, False)
                    End If

                    Dim oCount = ListPoints.Count
                    Dim oIndiceMin As Integer = A.GetIndexTriPoint(ListPoints(0))
                    Dim Indice As Integer = oIndiceMin

                    For k As Integer = 1 To oCount
                        If (oIndiceMin < A.Count) Then
                            A.RemoveAt(oIndiceMin)
                        Else
                            Indice = 0

                            If (A.Count > 0) Then
                                A.RemoveAt(0)
                            End If
                        End If
                    Next

                    For k As Integer = 1 To oReduceList.Count
                        A.Insert(Indice, oReduceList(oReduceList.Count - k))
                    Next
                Next

                ' The output copy is taken before A is closed; the final loop closes it.
                Dim oA As MyTriPointArray = New MyTriPointArray()

                For j As Integer = 0 To A.Count - 1
                    oA.AddSansBounds(A(j))
                Next

                If (A(0).EqualsRound(A(A.Count - 1), 9) = False) Then
                    A.AddSansBounds(A(0))
                End If

                mArrayOpOut.Add(oA)
            Else

                ' A ring with no neighbours is reduced whole in closed mode, leaving out its
                ' closing duplicate point.
                Dim w As List(Of MyTriPoint) = New List(Of MyTriPoint)()
                Dim Fin As Integer = A.Count - 1
                If (A(0).EqualsRound(A(Fin), 9)) Then
                    Fin -= 1
                    If Voisins2.Contains(A.Count - 1) Then Voisins2.Remove(A.Count - 1)
                End If
                For j As Integer = 0 To Fin
                    w.Add(CType(A(j), MyTriPoint))
                Next
                ' Voisins2 is still a fresh empty list here and serves as the list of indices to
                ' keep.
                Dim base As List(Of MyTriPoint) = DouglasPeuckerReduction(w, mTolerance, Voisins2, True)
                Dim Tout As MyTriPointArray = New MyTriPointArray()

                For j As Integer = 0 To base.Count - 1
                    Tout.AddSansBounds(base(j))
                Next

                If (A(0).EqualsRound(A(A.Count - 1), 9) = False) Then
                    A.AddSansBounds(A(0))
                End If

                mArrayOpOut.Add(Tout)
            End If
        Next

        ' Reajustement des triarray
        For j As Integer = 0 To mArrayOpOut.Count - 1
            ' Appends the first point to each output ring whose last point differs from it at 9
            ' rounded digits, so every result is closed.
            Dim oZone As MyTriPointArray = mArrayOpOut(j)
            If (oZone(0).EqualsRound(oZone(oZone.Count - 1), 9) = False) Then
                oZone.AddSansBounds(oZone(0))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns Points itself when it is Nothing or has 3 points or fewer. Otherwise the first and
    ''' last indices are always kept, the recursive overload adds the points that lie beyond
    ''' Tolerance from their chord, and the sorted indices are mapped back to points.
    ''' pointIndexsToKeep is the caller's list: it is modified, and any indices already in it are
    ''' kept too.
    ''' </summary>
    Public Shared Function DouglasPeuckerReduction(Points As List(Of MyTriPoint), Tolerance As Double, pointIndexsToKeep As List(Of Integer), Closed As Boolean) As List(Of MyTriPoint)
        If (Points Is Nothing) OrElse (Points.Count() <= 3) Then Return Points
        Dim firstPoint As Integer = 0
        Dim lastPoint As Integer = Points.Count - 1
        'doit absoluement conserver les premier et dernier point
        If Not pointIndexsToKeep.Contains(firstPoint) Then
            pointIndexsToKeep.Add(firstPoint)
        End If
        If Not pointIndexsToKeep.Contains(lastPoint) Then
            pointIndexsToKeep.Add(lastPoint)
        End If

        ' Skips trailing points equal to the first so that the top-level chord has nonzero length;
        ' the original last index stays in the keep list.
        While (Points(firstPoint).EqualsRound(Points(lastPoint), 9))
            lastPoint -= 1
        End While

        DouglasPeuckerReduction(Points, firstPoint, lastPoint, Tolerance, pointIndexsToKeep)

        Dim returnPoints As List(Of MyTriPoint) = New List(Of MyTriPoint)
        pointIndexsToKeep.Sort()

        ' A closed ring reduced to only two points would collapse to a line, so the point farthest
        ' from the chord between the first and middle points is added from each half. Example:
        ' lastPoint 9 gives CenterPoint 4, and indices 1 to 3 and 5 to 8 are searched.
        If ((pointIndexsToKeep.Count = 2) And Closed) Then
            Dim MaxDistance As Double = 0
            Dim i As Integer = 0
            Dim maxDistancePointIndex As Int32 = 0
            Dim CenterPoint As Int32 = Int(lastPoint / 2)
            Dim Position As Int32 = 1
            For i = (firstPoint + 1) To CenterPoint - 1
                Dim distance As Double = PerpendicularDistance(Points(firstPoint), Points(CenterPoint), Points(i))
                If (distance > MaxDistance) Then
                    MaxDistance = distance
                    maxDistancePointIndex = i
                End If
            Next
            If maxDistancePointIndex > 0 Then
                ' After the sort, index 0 comes first; inserting at Position keeps the list
                ' ascending, because first-half indices lie below CenterPoint and second-half ones
                ' above it.
                pointIndexsToKeep.Insert(Position, maxDistancePointIndex)
                Position += 1
            End If
            maxDistancePointIndex = 0
            MaxDistance = 0
            For i = CenterPoint + 1 To lastPoint - 1
                Dim distance As Double = PerpendicularDistance(Points(firstPoint), Points(CenterPoint), Points(i))
                If (distance > MaxDistance) Then
                    MaxDistance = distance
                    maxDistancePointIndex = i
                End If
            Next
            If maxDistancePointIndex > 0 Then
                pointIndexsToKeep.Insert(Position, maxDistancePointIndex)
            End If
        End If
        For Each idx As Integer In pointIndexsToKeep
            returnPoints.Add(Points(idx))
        Next

        Return returnPoints
    End Function

    ''' <summary>
    ''' Finds the point between firstPoint and lastPoint farthest from their chord; if it lies
    ''' beyond tolerance it is kept and both sub-ranges are processed, otherwise every interior
    ''' point is dropped. Example: with tolerance 1 and points (0,0),(1,0.2),(2,3),(4,0), index 2 at
    ''' distance 3 is kept, index 1 lies about 0.72 from chord 0..2 and is dropped, giving indices
    ''' 0, 2, 3.
    ''' </summary>
    Private Shared Sub DouglasPeuckerReduction(points As List(Of MyTriPoint), firstPoint As Integer, lastPoint As Integer, tolerance As Double, ByRef pointIndexsToKeep As List(Of Integer))
        Dim maxDistance As Double = 0
        Dim indexFarthest As Integer = 0

        For index As Integer = firstPoint + 1 To (lastPoint - 1)
            Dim distance As Double = PerpendicularDistance(points(firstPoint), points(lastPoint), points(index))
            If (distance > maxDistance) Then
                maxDistance = distance
                indexFarthest = index
            End If
        Next

        ' indexFarthest stays 0 when the range has no interior point or no distance exceeds 0,
        ' because the loop never visits index 0.
        If (maxDistance > tolerance) _
                AndAlso (indexFarthest <> 0) Then
            ' The farthest point is outside the tolerance: it is an element of the reduced set.
            ' Add it to the list.
            pointIndexsToKeep.Add(indexFarthest)
            ' Recursive call to process remaining points.
            DouglasPeuckerReduction(points, firstPoint, indexFarthest, tolerance, pointIndexsToKeep)
            DouglasPeuckerReduction(points, indexFarthest, lastPoint, tolerance, pointIndexsToKeep)
        End If
    End Sub

    ''' <summary>
    ''' Example: chord (0,0)-(4,0) and point (1,3) give area 6 and base 4, so the height is 3. If
    ''' Point1 equals Point2 the area is also 0 and the result is NaN, which never passes a &gt;
    ''' comparison, so such a point is never chosen.
    ''' </summary>
    Public Shared Function PerpendicularDistance(Point1 As MyTriPoint, Point2 As MyTriPoint, Point As MyTriPoint) As Double
        ' Area = |(1/2)(x1y2 + x2y3 + x3y1 - x2y1 - x3y2 - x1y3)|   *Area of triangle
        ' Base = √((x1-x2)²+(y1-y2)²)                               *Base of Triangle*
        ' Area = .5*Base*H                                          *Solve for height
        ' Height = Area/.5/Base
        Dim area As Double = Math.Abs(0.5 * (Point1.X * Point2.Y + Point2.X * Point.Y + Point.X * Point1.Y - Point2.X * Point1.Y - Point.X * Point2.Y - Point1.X * Point.Y))
        Dim bottom As Double = Math.Sqrt(Math.Pow(Point1.X - Point2.X, 2) + Math.Pow(Point1.Y - Point2.Y, 2))
        Dim height As Double = area / bottom * 2
        Return height
    End Function


End Class
End Namespace
