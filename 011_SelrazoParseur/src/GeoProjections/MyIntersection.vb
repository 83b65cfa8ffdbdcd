' Finds where segments cross and cuts two closed outlines against each other so that only the
' boundary of their shared area remains. It also supplies index entries and comparers for points
' and rectangles. GetIntersection solves each edge pair with a parametric line formula, and
' GetIntersections gathers the crossings of one segment with a whole outline.
' GetSortedArraySegment then orders those crossings along the segment, which lets
' IntersectSegments and IntersectArray keep the inside pieces of each outline and chain them. The
' index-value classes each hold one point or one rectangle as the single key at T(0), and the
' comparers order such keys by coordinates and then by row.
Imports Selrazo.Config.Index

Namespace GeoProjections
''' <summary>
''' Holds only shared methods and keeps no state between calls, so each method works from its
''' arguments alone.
''' </summary>
Public Class MyIntersection

#Region "Shared"

    ''' <summary>
    ''' Solves A + t(B-A) = C + u(D-C). _Denom is the cross product of AB and CD. It is zero when
    ''' the segments are parallel, collinear or of zero length, and such pairs are reported as not
    ''' meeting, even collinear ones that overlap.
    ''' </summary>
    Public Shared Function IsSegmentsIntersection(ByVal Ax#, ByVal Ay#, ByVal Bx#, ByVal By#, ByVal Cx#, ByVal Cy#, ByVal Dx#, ByVal Dy#) As Boolean
        Dim _Denom# = (Bx - Ax) * (Dy - Cy) - (By - Ay) * (Dx - Cx)
        If _Denom = 0 Then Return False
        ' _InvRap1 is t along AB and _InvRap2 is u along CD. For A(0,0) B(2,0) C(1,-1) D(1,1):
        ' _Denom = 2*2 - 0*0 = 4, t = (1*0 - (-1)*2)/4 = 0.5 and u = (1*2 - (-1)*0)/4 = 0.5, so
        ' the segments cross at their midpoints.
        Dim _InvRap1# = ((Ay - Cy) * (Dx - Cx) - (Ax - Cx) * (Dy - Cy)) / _Denom
        Dim _InvRap2# = ((Ay - Cy) * (Bx - Ax) - (Ax - Cx) * (By - Ay)) / _Denom
        ' The bounds are inclusive, so segments that only touch at an endpoint count as meeting.
        If _InvRap1 >= 0 And _InvRap1 <= 1 And _InvRap2 >= 0 And _InvRap2 <= 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Runs the same test on the X and Y of the points; Z plays no part.
    ''' </summary>
    Public Shared Function IsSegmentsIntersection(ByVal PtA As MyTriPoint, ByVal PtB As MyTriPoint, ByVal PtC As MyTriPoint, ByVal PtD As MyTriPoint) As Boolean
        Return IsSegmentsIntersection(PtA.X, PtA.Y, PtB.X, PtB.Y, PtC.X, PtC.Y, PtD.X, PtD.Y)
    End Function

    ''' <summary>
    ''' Treats consecutive points of Pts as edges and collects every crossing with segment CD, in
    ''' edge order. Fewer than two points give an empty array. A crossing exactly at a vertex is
    ''' found by both edges that share it (the first and last edges share the closing vertex). It
    ''' is kept once where the outline crosses CD there, and twice where it only touches CD, so
    ''' that the crossings still pair up.
    ''' </summary>
    Public Shared Function GetIntersections(ByVal Pts As MyTriPointArray, ByVal PtC As MyTriPoint, ByVal PtD As MyTriPoint) As MyTriPointArray
        Dim _Res As New MyTriPointArray
        ' Edge i joins Pts(i-1) to Pts(i). No edge is made from the last point back to the first,
        ' so an outline is closed only when its last point repeats the first, which is what the
        ' test against Pts(0) below relies on.
        For i = 1 To Pts.Count - 1
            Dim PA As MyTriPoint = Pts(i - 1)
            Dim PB As MyTriPoint = Pts(i)
            Dim _Pt = GetIntersection(PA.X, PA.Y, PB.X, PB.Y, PtC.X, PtC.Y, PtD.X, PtD.Y)
            If _Pt IsNot Nothing Then
                ' _Av and _Ap are the neighbours of a vertex that the other edge has already found.
                Dim _Av As MyTriPoint = Nothing, _Ap As MyTriPoint = PB
                ' A crossing that equals this edge's start and also the crossing just stored is
                ' the shared vertex Pts(i-1), already found by the previous edge. Its neighbours
                ' are Pts(i-2) and PB.
                If i > 1 AndAlso _Res.Count > 0 AndAlso _Pt.Equals(PA) AndAlso _Pt.Equals(_Res(_Res.Count - 1)) Then
                    _Av = Pts(i - 2)
                ElseIf i = Pts.Count - 1 AndAlso _Res.Count > 0 AndAlso _Pt.Equals(PB) AndAlso PB.Equals(Pts(0)) AndAlso _Pt.Equals(_Res(0)) Then
                    _Av = PA : _Ap = Pts(1)
                End If
                ' A crossing that is not a repeated vertex is always stored. A repeated vertex is
                ' stored a second time only when both neighbours lie strictly on the same side of
                ' line CD, which is a touch. Neighbours on opposite sides, or one neighbour on the
                ' line, give a product of zero or less, and the vertex stays once.
                If _Av Is Nothing OrElse Cote(_Av, PtC, PtD) * Cote(_Ap, PtC, PtD) > 0 Then
                    _Res.AddSansBounds(_Pt)
                End If
            End If
        Next
        Return _Res
    End Function
    ''' <summary>
    ''' Side of the line CD on which Pt lies: 1 or -1, and 0 on the line.
    ''' </summary>
    Private Shared Function Cote(ByVal Pt As MyTriPoint, ByVal PtC As MyTriPoint, ByVal PtD As MyTriPoint) As Integer
        ' Sign of the cross product (D-C) x (Pt-C). With C(0,0) and D(1,0), Pt(0,1) gives 1*1 -
        ' 0*0 = 1, Pt(0,-1) gives -1, and any Pt with Y = 0 gives 0.
        Return Math.Sign((PtD.X - PtC.X) * (Pt.Y - PtC.Y) - (PtD.Y - PtC.Y) * (Pt.X - PtC.X))
    End Function
    ''' <summary>
    ''' Returns Nothing when the segments do not meet or are parallel; Z of the inputs is not used.
    ''' </summary>
    Public Shared Function GetIntersection(ByVal PtA As MyTriPoint, ByVal PtB As MyTriPoint, ByVal PtC As MyTriPoint, ByVal PtD As MyTriPoint) As MyTriPoint
        Return GetIntersection(PtA.X, PtA.Y, PtB.X, PtB.Y, PtC.X, PtC.Y, PtD.X, PtD.Y)
    End Function
    ''' <summary>
    ''' Uses the same parametric solution as IsSegmentsIntersection, but also builds the meeting
    ''' point.
    ''' </summary>
    Public Shared Function GetIntersection(ByVal Ax#, ByVal Ay#, ByVal Bx#, ByVal By#, ByVal Cx#, ByVal Cy#, ByVal Dx#, ByVal Dy#) As MyTriPoint
        Dim _Denom# = (Bx - Ax) * (Dy - Cy) - (By - Ay) * (Dx - Cx)
        If _Denom = 0 Then
            Return Nothing
        End If
        Dim _InvRap1# = ((Ay - Cy) * (Dx - Cx) - (Ax - Cx) * (Dy - Cy)) / _Denom
        Dim _InvRap2# = ((Ay - Cy) * (Bx - Ax) - (Ax - Cx) * (By - Ay)) / _Denom
        If _InvRap1 >= 0 And _InvRap1 <= 1 And _InvRap2 >= 0 And _InvRap2 <= 1 Then
            ' The point is A moved by t along AB. With the example above this gives (0 + 0.5*2, 0
            ' + 0.5*0) = (1, 0). Only X and Y are passed to the new point.
            Dim _X# = (Ax + _InvRap1 * (Bx - Ax))
            Dim _Y# = (Ay + _InvRap1 * (By - Ay))
            Return New MyTriPoint(_X, _Y)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the chained overlap boundary as one point array, or Nothing whenever
    ''' IntersectSegments yields nothing.
    ''' </summary>
    Public Shared Function Intersect(ByVal Pts1 As MyTriPointArray, ByVal Pts2 As MyTriPointArray) As MyTriPointArray
        Dim _S As MySegments = IntersectSegments(Pts1, Pts2)
        If _S IsNot Nothing Then
            Return _S.ToMyTripointArray
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' The rectangle is turned into a point array by ToMyTripointArray and is then handled like any
    ''' other outline.
    ''' </summary>
    Public Shared Function Intersect(ByVal Pts1 As MyTriPointArray, ByVal R As MyRectangleF) As MyTriPointArray
        Return Intersect(Pts1, R.ToMyTripointArray)
    End Function
    ''' <summary>
    ''' Each outline's edges are cut at their crossings with the other outline, and only the pieces
    ''' lying inside the other are kept. The kept pieces of both outlines together form the
    ''' overlap's boundary, which Chainage links up. Both arrays are read as rings whose last point
    ''' repeats the first.
    ''' </summary>
    Public Shared Function IntersectSegments(ByVal Pts1 As MyTriPointArray, ByVal Pts2 As MyTriPointArray) As MySegments
        ' --------------------------------------------------------------------------------------------
        ' si le rectangle des Pts1 n'intersecte pas le rectangle des Pts2
        ' il n'y a pas d'intersection et il est inutile de continuer
        ' --------------------------------------------------------------------------------------------
        If Not Pts1.Bounds.IntersectWith(Pts2.Bounds) Then
            Return Nothing
        End If
        ' Both lists get one slot per edge, Count-1 slots in all, set here to -2 and Nothing. The
        ' loops below handle an edge only while its slot in the first list holds -2.
        Dim _ListIntersect1 As New ArrayList ' indique les ID des pts2 d'intersection avec les indices des segments de Pts1
        Dim _TPtToIntersectPc1 As New ArrayList ' tableaux des pts d'intersection pour chaque indice d'intersection pour les Pts1

        ' initialisation du tableau d'intersection des pts1 avec les lignes du tableau Pts2
        For i As Integer = 0 To Pts1.Count - 2
            _ListIntersect1.Add(-2)
            _TPtToIntersectPc1.Add(Nothing)
        Next
        Dim _ListIntersect2 As New ArrayList
        Dim _TPtToIntersectPc2 As New ArrayList

        ' initialisation du tableau d'intersection des pts2 avec les lignes du tableau Pts1
        For i As Integer = 0 To Pts2.Count - 2
            _ListIntersect2.Add(-2)
            _TPtToIntersectPc2.Add(Nothing)
        Next
        ' --------------------------------------------------------------------------------------------
        'Chargement des points visibles du Pts1 dans le tableau Visible1
        ' --------------------------------------------------------------------------------------------
        Dim _Visible1(Pts1.Count - 1) As Byte
        ' _Visible1 holds one flag per point of Pts1: 1 when Pts2.IsVisible reports that point,
        ' else 0. The last point is left for the line after the loop.
        For i As Integer = 0 To Pts1.Count - 2
            If _ListIntersect1(i) = -2 Then
                If Pts2.IsVisible(Pts1(i)) Then
                    _Visible1(i) = 1
                Else
                    _Visible1(i) = 0
                End If

            End If
        Next
        ' The last point repeats the first, so it takes the first point's flag. Edge Count-2 then
        ' reads the right state for its end.
        _Visible1(Pts1.Count - 1) = _Visible1(0)
        ' --------------------------------------------------------------------------------------------
        'Chargement des points visibles du Pts2 dans le tableau Visible2
        ' --------------------------------------------------------------------------------------------
        Dim _Visible2(Pts2.Count - 1) As Byte
        For i As Integer = 0 To Pts2.Count - 2
            If _ListIntersect2(i) = -2 Then
                If Pts1.IsVisible(Pts2(i)) Then
                    _Visible2(i) = 1
                Else
                    _Visible2(i) = 0
                End If
            End If
        Next
        ' The same closing rule applies to Pts2.
        _Visible2(Pts2.Count - 1) = _Visible2(0)
        ' --------------------------------------------------------------------------------------------
        'Centrage critères
        ' A,B   : Pts1
        ' C,D   : Pts2
        ' ------------
        '  A - B
        '  - C -
        '  - D -
        '  A - B
        ' Ax = A.X
        ' Ay = A.Y
        ' -------------------------------
        '  Pts1      BBBB dans pts2    intersection
        '  ++++      B visible         B invisible
        '            ============      ==============
        '  A pt      B0 C               C ---------B0
        '            B1 D			    D ---------B1
        '            1 seul B visible
        ' --------------------------------------------------------------------------------------------
        Dim _Res As New MySegments
        ' ---------------------------------------------------------------
        ' BOUCLE SUR LES SEGMENTS DE PTS1
        ' ---------------------------------------------------------------
        For i As Integer = 0 To Pts1.Count - 2 ' on considère que le dernier point est également le premier
            If _ListIntersect1(i) = -2 Then
                ' Crossings of this edge with the whole Pts2 outline, sorted by distance from
                ' Pts1(i). Consecutive entries then alternate between entering and leaving Pts2.
                Dim _PtsInter As MyTriPointArray = GetIntersections(Pts2, Pts1(i), Pts1(i + 1))
                _PtsInter = GetSortedArraySegment(_PtsInter, Pts1(i))
                ' Both ends outside: the edge enters at crossing 0, leaves at 1, re-enters at 2,
                ' and so on, so the pairs (0,1), (2,3)… lie inside. For crossings at distances 1,
                ' 2, 4 and 5 from the start, the kept pieces span 1–2 and 4–5. An odd last
                ' crossing stays unpaired because of the loop bound.
                If _Visible1(i) = 0 And _Visible1(i + 1) = 0 Then
                    For j As Integer = 0 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible1(i) = 0 And _Visible1(i + 1) = 1 Then
                    For j As Integer = 0 To _PtsInter.Count - 3 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                    If _PtsInter.Count > 0 Then
                        ' No piece is added when the end itself is the last crossing, because that
                        ' piece would have zero length.
                        If Not Pts1(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts1(i + 1)))
                        End If
                    End If
                ElseIf _Visible1(i) = 1 And _Visible1(i + 1) = 0 Then
                    If _PtsInter.Count > 0 AndAlso Not Pts1(i).Equals(_PtsInter(0)) Then
                        _Res.Add(New MySegment(Pts1(i), _PtsInter(0)))
                    End If
                    For j As Integer = 1 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible1(i) = 1 And _Visible1(i + 1) = 1 Then
                    If _PtsInter.Count > 0 Then
                        If Not Pts1(i).Equals(_PtsInter(0)) Then
                            _Res.Add(New MySegment(Pts1(i), _PtsInter(0)))
                        End If
                        For j As Integer = 1 To _PtsInter.Count - 3 Step 2
                            _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                        Next
                        If Not Pts1(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts1(i + 1)))
                        End If
                    Else
                        _Res.Add(New MySegment(Pts1(i), Pts1(i + 1)))
                    End If
                End If
            End If
        Next
        ' ---------------------------------------------------------------
        ' BOUCLE SUR LES SEGMENTS DE PTS2
        ' ---------------------------------------------------------------
        For i As Integer = 0 To Pts2.Count - 2
            If _ListIntersect2(i) = -2 Then
                Dim _PtsInter As MyTriPointArray = GetIntersections(Pts1, Pts2(i), Pts2(i + 1))
                ' Crossings with the Pts1 outline, ordered from Pts2(i) so that entries alternate
                ' as above.
                _PtsInter = GetSortedArraySegment(_PtsInter, Pts2(i))
                If _Visible2(i) = 0 And _Visible2(i + 1) = 0 Then
                    For j As Integer = 0 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible2(i) = 0 And _Visible2(i + 1) = 1 Then  'OK
                    For j As Integer = 0 To _PtsInter.Count - 3 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                    If _PtsInter.Count > 0 Then
                        If Not Pts2(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts2(i + 1)))
                        End If
                    End If
                ElseIf _Visible2(i) = 1 And _Visible2(i + 1) = 0 Then 'OK
                    If _PtsInter.Count > 0 AndAlso Not Pts2(i).Equals(_PtsInter(0)) Then
                        _Res.Add(New MySegment(Pts2(i), _PtsInter(0)))
                    End If
                    For j As Integer = 1 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible2(i) = 1 And _Visible2(i + 1) = 1 Then
                    If _PtsInter.Count > 0 Then
                        If Not Pts2(i).Equals(_PtsInter(0)) Then
                            _Res.Add(New MySegment(Pts2(i), _PtsInter(0)))
                        End If
                        For j As Integer = 1 To _PtsInter.Count - 3 Step 2
                            _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                        Next
                        If Not Pts2(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts2(i + 1)))
                        End If
                    Else
                        _Res.Add(New MySegment(Pts2(i), Pts2(i + 1)))
                    End If
                End If
            End If
        Next
        ' Chainage links the collected pieces into the returned boundary. A single piece or none
        ' gives Nothing.
        If _Res.Count > 1 Then
            Dim _SC As MySegments = _Res.Chainage
            Return _SC
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Rectangle variant: the rectangle goes through ToMyTripointArray first.
    ''' </summary>
    Public Shared Function IntersectSegments(ByVal Pts1 As MyTriPointArray, ByVal R As MyRectangleF) As MySegments
        Return IntersectSegments(Pts1, R.ToMyTripointArray)
    End Function
    ''' <summary>
    ''' Cuts and keeps pieces exactly as IntersectSegments does and differs only at the end. The
    ''' pieces are linked with ChainageArray, and each MySegments it yields is returned as its own
    ''' MyTriPointArray inside the ArrayList.
    ''' </summary>
    Public Shared Function IntersectArray(ByVal Pts1 As MyTriPointArray, ByVal Pts2 As MyTriPointArray) As ArrayList
        ' --------------------------------------------------------------------------------------------
        ' si le rectangle des Pts1 n'intersecte pas le rectangle des Pts2
        ' il n'y a pas d'intersection et il est inutile de continuer
        ' --------------------------------------------------------------------------------------------
        If Not Pts1.Bounds.IntersectWith(Pts2.Bounds) Then
            Return Nothing
        End If
        Dim _ListIntersect1 As New ArrayList ' indique les ID des pts2 d'intersection avec les indices des segments de Pts1
        Dim _TPtToIntersectPc1 As New ArrayList ' tableaux des pts d'intersection pour chaque indice d'intersection pour les Pts1

        ' initialisation du tableau d'intersection des pts1 avec les lignes du tableau Pts2
        For i As Integer = 0 To Pts1.Count - 2
            _ListIntersect1.Add(-2)
            _TPtToIntersectPc1.Add(Nothing)
        Next
        Dim _ListIntersect2 As New ArrayList
        Dim _TPtToIntersectPc2 As New ArrayList

        ' initialisation du tableau d'intersection des pts2 avec les lignes du tableau Pts1
        For i As Integer = 0 To Pts2.Count - 2
            _ListIntersect2.Add(-2)
            _TPtToIntersectPc2.Add(Nothing)
        Next
        ' --------------------------------------------------------------------------------------------
        'Chargement des points visibles du Pts1 dans le tableau Visible1
        ' --------------------------------------------------------------------------------------------
        Dim _Visible1(Pts1.Count - 1) As Byte
        ' Flags each vertex of Pts1 as in IntersectSegments: 1 when Pts2.IsVisible reports it.
        For i As Integer = 0 To Pts1.Count - 2
            If _ListIntersect1(i) = -2 Then
                If Pts2.IsVisible(Pts1(i)) Then
                    _Visible1(i) = 1
                Else
                    _Visible1(i) = 0
                End If

            End If
        Next
        ' The last point repeats the first, so it takes the first point's flag.
        _Visible1(Pts1.Count - 1) = _Visible1(0)
        ' --------------------------------------------------------------------------------------------
        'Chargement des points visibles du Pts2 dans le tableau Visible2
        ' --------------------------------------------------------------------------------------------
        Dim _Visible2(Pts2.Count - 1) As Byte
        For i As Integer = 0 To Pts2.Count - 2
            If _ListIntersect2(i) = -2 Then
                If Pts1.IsVisible(Pts2(i)) Then
                    _Visible2(i) = 1
                Else
                    _Visible2(i) = 0
                End If
            End If
        Next
        _Visible2(Pts2.Count - 1) = _Visible2(0)
        ' --------------------------------------------------------------------------------------------
        'Centrage critères
        ' A,B   : Pts1
        ' C,D   : Pts2
        ' ------------
        '  A - B
        '  - C -
        '  - D -
        '  A - B
        ' Ax = A.X
        ' Ay = A.Y
        ' -------------------------------
        '  Pts1      BBBB dans pts2    intersection
        '  ++++      B visible         B invisible
        '            ============      ==============
        '  A pt      B0 C               C ---------B0
        '            B1 D			    D ---------B1
        '            1 seul B visible
        ' --------------------------------------------------------------------------------------------
        Dim _Res As New MySegments
        ' ---------------------------------------------------------------
        ' BOUCLE SUR LES SEGMENTS DE PTS1
        ' ---------------------------------------------------------------
        For i As Integer = 0 To Pts1.Count - 2 ' on considère que le dernier point est également le premier
            If _ListIntersect1(i) = -2 Then
                ' Crossings sorted from the edge start. The four cases below keep the same inside
                ' pieces as in IntersectSegments.
                Dim _PtsInter As MyTriPointArray = GetIntersections(Pts2, Pts1(i), Pts1(i + 1))
                _PtsInter = GetSortedArraySegment(_PtsInter, Pts1(i))
                If _Visible1(i) = 0 And _Visible1(i + 1) = 0 Then
                    For j As Integer = 0 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible1(i) = 0 And _Visible1(i + 1) = 1 Then
                    For j As Integer = 0 To _PtsInter.Count - 3 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                    If _PtsInter.Count > 0 Then
                        If Not Pts1(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts1(i + 1)))
                        End If
                    End If
                ElseIf _Visible1(i) = 1 And _Visible1(i + 1) = 0 Then
                    If _PtsInter.Count > 0 AndAlso Not Pts1(i).Equals(_PtsInter(0)) Then
                        _Res.Add(New MySegment(Pts1(i), _PtsInter(0)))
                    End If
                    For j As Integer = 1 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible1(i) = 1 And _Visible1(i + 1) = 1 Then
                    If _PtsInter.Count > 0 Then
                        If Not Pts1(i).Equals(_PtsInter(0)) Then
                            _Res.Add(New MySegment(Pts1(i), _PtsInter(0)))
                        End If
                        For j As Integer = 1 To _PtsInter.Count - 3 Step 2
                            _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                        Next
                        If Not Pts1(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts1(i + 1)))
                        End If
                    Else
                        _Res.Add(New MySegment(Pts1(i), Pts1(i + 1)))
                    End If
                End If
            End If
        Next
        ' ---------------------------------------------------------------
        ' BOUCLE SUR LES SEGMENTS DE PTS2
        ' ---------------------------------------------------------------
        For i As Integer = 0 To Pts2.Count - 2
            If _ListIntersect2(i) = -2 Then
                ' Mirror pass over the edges of Pts2, cut against the Pts1 outline.
                Dim _PtsInter As MyTriPointArray = GetIntersections(Pts1, Pts2(i), Pts2(i + 1))
                _PtsInter = GetSortedArraySegment(_PtsInter, Pts2(i))
                If _Visible2(i) = 0 And _Visible2(i + 1) = 0 Then
                    For j As Integer = 0 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible2(i) = 0 And _Visible2(i + 1) = 1 Then  'OK
                    For j As Integer = 0 To _PtsInter.Count - 3 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                    If _PtsInter.Count > 0 Then
                        If Not Pts2(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts2(i + 1)))
                        End If
                    End If
                ElseIf _Visible2(i) = 1 And _Visible2(i + 1) = 0 Then 'OK
                    If _PtsInter.Count > 0 AndAlso Not Pts2(i).Equals(_PtsInter(0)) Then
                        _Res.Add(New MySegment(Pts2(i), _PtsInter(0)))
                    End If
                    For j As Integer = 1 To _PtsInter.Count - 2 Step 2
                        _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                    Next
                ElseIf _Visible2(i) = 1 And _Visible2(i + 1) = 1 Then
                    If _PtsInter.Count > 0 Then
                        If Not Pts2(i).Equals(_PtsInter(0)) Then
                            _Res.Add(New MySegment(Pts2(i), _PtsInter(0)))
                        End If
                        For j As Integer = 1 To _PtsInter.Count - 3 Step 2
                            _Res.Add(New MySegment(_PtsInter(j), _PtsInter(j + 1)))
                        Next
                        If Not Pts2(i + 1).Equals(_PtsInter(_PtsInter.Count - 1)) Then
                            _Res.Add(New MySegment(_PtsInter(_PtsInter.Count - 1), Pts2(i + 1)))
                        End If
                    Else
                        _Res.Add(New MySegment(Pts2(i), Pts2(i + 1)))
                    End If
                End If
            End If
        Next
        ' Fewer than two pieces give Nothing, as in IntersectSegments.
        If _Res.Count > 1 Then
            Dim SSal As ArrayList = _Res.ChainageArray
            Dim _Tal As New ArrayList
            For i As Integer = 0 To SSal.Count - 1
                ' Each chain found by ChainageArray becomes one point array in the result.
                _Tal.Add(DirectCast(SSal(i), MySegments).ToMyTripointArray)
            Next
            Return _Tal
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Rectangle variant through ToMyTripointArray.
    ''' </summary>
    Public Shared Function IntersectArray(ByVal Pts1 As MyTriPointArray, ByVal R As MyRectangleF) As ArrayList
        Return IntersectArray(Pts1, R.ToMyTripointArray)
    End Function
    ''' <summary>
    ''' Orders points by distance from FromPt with a selection sort: each pass takes the nearest
    ''' remaining point, so the cost grows with the square of the count. Pts is emptied as its
    ''' points move to the result, so callers keep the returned array and must not reuse the one
    ''' they passed. An empty Pts gives an empty result.
    ''' </summary>
    Private Shared Function GetSortedArraySegment(ByVal Pts As MyTriPointArray, ByVal FromPt As MyTriPoint) As MyTriPointArray
        Dim _IR As New ArrayList
        For iR As Integer = 0 To Pts.Count - 1
            _IR.Add(FromPt.Distance(Pts(iR)))
        Next
        Dim _Res As New MyTriPointArray
        While Pts.Count > 0
            ' GetMinIndex keeps the first of equal distances, so equal-distance points keep their
            ' input order. For distances 3, 1 and 3 the order becomes the 1, then the first 3,
            ' then the second 3, which keeps a vertex stored twice as two adjacent entries.
            Dim Imin As Integer = GetMinIndex(_IR)
            _Res.Add(Pts(Imin))
            Pts.RemoveAt(Imin)
            _IR.RemoveAt(Imin)
        End While
        Return _Res
    End Function
    ''' <summary>
    ''' Returns the index of the smallest value, taking the first one on ties because the test is
    ''' strict. An empty list gives -1, a case GetSortedArraySegment never reaches because it stops
    ''' once Pts is empty.
    ''' </summary>
    Private Shared Function GetMinIndex(ByVal A As ArrayList) As Integer
        Dim _Index As Integer = -1
        Dim _Value As Double = Double.MaxValue
        For i As Integer = 0 To A.Count - 1
            ' Each element is unboxed to Double; GetSortedArraySegment fills the list with
            ' distances.
            Dim C As Double = A(i)
            If C < _Value Then
                _Value = C
                _Index = i
            End If
        Next
        Return _Index
    End Function
#End Region

End Class
' --------------------------------------------------------------------------------------------------------
' INDEX DES TRIPOINTS
' --------------------------------------------------------------------------------------------------------
Public Class MyTriPointIndexValue
    Inherits MyIndexValueFactory
    Dim mLongueurLigne As Integer = 0
    ''' <summary>
    ''' The default constructor starts with a new MyTriPoint so that T(0) exists before SetValues
    ''' replaces it. The sort order is one ascending entry.
    ''' </summary>
    Sub New()
        Dim _New As New MyTriPoint
        T.Add(_New)
        TOrder = New MyOrderValueArray
        TOrder.Add(SortOrder.ASC)
    End Sub
    ''' <summary>
    ''' Stores Pt itself as the single key, with one ascending sort entry.
    ''' </summary>
    Sub New(ByVal Pt As MyTriPoint, ByVal Order As MyOrderValueArray)
        T.Add(Pt)
        TOrder = New MyOrderValueArray
        TOrder.Add(SortOrder.ASC)
    End Sub
    ''' <summary>
    ''' Any index below Count returns the same point, because the entry holds only one value. An
    ''' index beyond that returns an empty string rather than raising an error.
    ''' </summary>
    Default Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            If i < Count Then
                Return T(0)
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Replaces the key with Pt itself, so later changes to that point object show through this
    ''' entry.
    ''' </summary>
    Public Overloads Sub SetValues(ByVal RowID As Integer, ByVal Pt As MyTriPoint)
        Row = RowID
        T(0) = Pt
    End Sub
    ''' <summary>
    ''' Takes the first element of the list as the point and stores its clone, unlike the overload
    ''' above.
    ''' </summary>
    Public Overrides Sub SetValues(ByVal RowID As Integer, ByVal T As System.Collections.ArrayList)
        Row = RowID
        Me.T(0) = DirectCast(T(0), MyTriPoint).Clone
    End Sub
    ''' <summary>
    ''' The byte, header and length members have empty bodies: writing and reading do nothing, and
    ''' the two length functions return Integer's default, 0.
    ''' </summary>
    Public Overrides Sub WriteBytes(ByVal FWrite As System.IO.BinaryWriter)
    End Sub
    Public Overrides Sub SetBytes(ByVal RowID As Integer, ByVal B() As Byte)
    End Sub
    Public Overrides Sub WriteHeader(ByVal FWrite As System.IO.BinaryWriter)
    End Sub
    Public Overrides Function GetLongueurHeader() As Integer
    End Function
    Public Overrides Function GetLongueurLigne() As Integer
    End Function
    Public Overrides Sub SetHeader(ByVal B() As Byte)
    End Sub
    ''' <summary>
    ''' Makes the copy from a fresh instance whose constructor-made list is swapped for one holding
    ''' a clone of the point. Order, Row and LongueurLigne are copied as well.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim _New As New MyTriPointIndexValue
        _New.LongueurLigne = LongueurLigne
        _New.T = New ArrayList
        _New.T.Add(DirectCast(T(0), MyTriPoint).Clone)
        _New.TOrder = TOrder.Clone
        _New.Row = Row
        Return _New
    End Function
    ''' <summary>
    ''' Builds the same copy as Clone, returned as IIndexValue.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Selrazo.Config.Index.IIndexValue
        Dim _New As New MyTriPointIndexValue
        _New.T = New ArrayList
        _New.T.Add(DirectCast(T(0), MyTriPoint).Clone)
        _New.TOrder = TOrder.Clone
        _New.Row = Row
        _New.LongueurLigne = LongueurLigne
        Return _New
    End Function

End Class
' --------------------------------------------------------------------------------------------------------
' INDEX DES RECTANGLES
' --------------------------------------------------------------------------------------------------------
Public Class MyRectangleFIndexValue
    Inherits MyIndexValueFactory
    Dim mLongueurLigne As Integer = 0
    ''' <summary>
    ''' Same layout as MyTriPointIndexValue, with a MyRectangleF as the single key at T(0).
    ''' </summary>
    Sub New()
        Dim _New As New MyRectangleF
        T.Add(_New)
        TOrder = New MyOrderValueArray
        TOrder.Add(SortOrder.ASC)
    End Sub
    Sub New(ByVal R As MyRectangleF, ByVal Order As MyOrderValueArray)
        T.Add(R)
        TOrder = New MyOrderValueArray
        TOrder.Add(SortOrder.ASC)
    End Sub
    ''' <summary>
    ''' Any index below Count returns the rectangle; beyond that an empty string.
    ''' </summary>
    Default Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            If i < Count Then
                Return T(0)
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Stores R as given, while the ArrayList overload stores a clone.
    ''' </summary>
    Public Overloads Sub SetValues(ByVal RowID As Integer, ByVal R As MyRectangleF)
        Row = RowID
        T(0) = R
    End Sub
    Public Overrides Sub SetValues(ByVal RowID As Integer, ByVal T As System.Collections.ArrayList)
        Row = RowID
        Me.T(0) = (DirectCast(T(0), MyRectangleF)).Clone
    End Sub
    ''' <summary>
    ''' These members have empty bodies as well; the length functions return 0.
    ''' </summary>
    Public Overrides Sub WriteBytes(ByVal FWrite As System.IO.BinaryWriter)
    End Sub
    Public Overrides Sub SetBytes(ByVal RowID As Integer, ByVal B() As Byte)
    End Sub
    Public Overrides Sub WriteHeader(ByVal FWrite As System.IO.BinaryWriter)
    End Sub
    Public Overrides Function GetLongueurHeader() As Integer
    End Function
    Public Overrides Function GetLongueurLigne() As Integer
    End Function
    Public Overrides Sub SetHeader(ByVal B() As Byte)
    End Sub
    ''' <summary>
    ''' Replaces the constructor-made list with one holding a clone of the rectangle, then copies
    ''' order, row and LongueurLigne.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim _New As New MyRectangleFIndexValue
        _New.LongueurLigne = LongueurLigne
        _New.T = New ArrayList
        _New.T.Add((DirectCast(T(0), MyRectangleF)).Clone)
        _New.TOrder = TOrder.Clone
        _New.Row = Row
        Return _New
    End Function
    ''' <summary>
    ''' Unlike Clone, T is not replaced here. The new entry keeps the new MyRectangleF from its
    ''' constructor rather than a copy of this rectangle, while order, row and LongueurLigne are
    ''' copied.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Selrazo.Config.Index.IIndexValue
        Dim _New As New MyRectangleFIndexValue
        _New.TOrder = TOrder.Clone
        _New.Row = Row
        _New.LongueurLigne = LongueurLigne
        Return _New
    End Function
End Class

''' <summary>
''' Orders points by X, then Y, then Z.
''' </summary>
Public Class MyTriPointComparer
    Implements IComparer

    ''' <summary>
    ''' CaseInsensitiveComparer folds case only for strings; for numeric coordinates it falls back
    ''' to ordinary value comparison.
    ''' </summary>
    Dim ObjectCompare As New CaseInsensitiveComparer

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        ' Both arguments must be MyTriPoint instances for these conversions to work.
        Dim _PtX As MyTriPoint = x
        Dim _PtY As MyTriPoint = y
        Dim ResX As Integer = 0
        Dim ResY As Integer = 0
        Dim ResZ As Integer = 0
        ' All three comparisons are made up front and the first non-zero one wins. (1,5,0) against
        ' (1,2,9) gives ResX 0 and ResY 1, so 1 is returned even though Z alone would order the
        ' points the other way.
        ResX = ObjectCompare.Compare(_PtX.X, _PtY.X)
        ResY = ObjectCompare.Compare(_PtX.Y, _PtY.Y)
        ResZ = ObjectCompare.Compare(_PtX.Z, _PtY.Z)
        If ResX = 0 And ResY = 0 And ResZ = 0 Then Return 0
        If ResX <> 0 Then Return ResX
        If ResY <> 0 Then Return ResY
        If ResZ <> 0 Then Return ResZ
    End Function
End Class
''' <summary>
''' Compares index entries by the point held at T(0).
''' </summary>
Public Class MyTriPointIndexValueComparer

    Implements IIndexValueComparer

    ''' <summary>
    ''' ObjectCompare orders the stored points; RowCompare orders row numbers as plain integers.
    ''' </summary>
    Dim ObjectCompare As New MyTriPointComparer
    Dim RowCompare As New CaseInsensitiveComparer
    Dim mIsUnique As Boolean
    ''' <summary>
    ''' Only stored and returned here; neither comparison method reads it.
    ''' </summary>
    Public Property IsUnique() As Boolean Implements Selrazo.Config.Index.IIndexValueComparer.IsUnique
        Get
            Return mIsUnique
        End Get
        Set(ByVal Value As Boolean)
            mIsUnique = Value
        End Set
    End Property


    ''' <summary>
    ''' Orders by the stored point, then by row, so entries with the same point stay distinct.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim res As Integer = CompareUnique(x, y)
        If res <> 0 Then Return res
        ' Equal points fall back to the row number, so 0 comes back only when both the point and
        ' the row match.
        Return RowCompare.Compare(DirectCast(x, IIndexValue).Row, DirectCast(y, IIndexValue).Row)
    End Function
    ''' <summary>
    ''' Compares the stored point only, so a search finds every row that holds it.
    ''' </summary>
    Public Function CompareUnique(ByVal x As Object, ByVal y As Object) As Integer Implements IIndexValueComparer.CompareUnique
        Return ObjectCompare.Compare(DirectCast(x, IIndexValue).T(0), DirectCast(y, IIndexValue).T(0))
    End Function
End Class
''' <summary>
''' Compares entries whose T(0) is a MyRectangleF, using the point comparer on the rectangle's
''' corners.
''' </summary>
Public Class MyRectangleFIndexValueComparer

    Implements IIndexValueComparer

    Dim ObjectCompare As New MyTriPointComparer
    Dim RowCompare As New CaseInsensitiveComparer
    Dim mIsUnique As Boolean
    Public Property IsUnique() As Boolean Implements Selrazo.Config.Index.IIndexValueComparer.IsUnique
        Get
            Return mIsUnique
        End Get
        Set(ByVal Value As Boolean)
            mIsUnique = Value
        End Set
    End Property


    ''' <summary>
    ''' Orders by the stored rectangle, then by row, so entries with the same rectangle stay distinct.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim res As Integer = CompareUnique(x, y)
        If res <> 0 Then Return res
        ' Equal rectangles fall back to the row number.
        Return RowCompare.Compare(DirectCast(x, IIndexValue).Row, DirectCast(y, IIndexValue).Row)
    End Function
    ''' <summary>
    ''' Compares the stored rectangle only, so a search finds every row that holds it.
    ''' </summary>
    Public Function CompareUnique(ByVal x As Object, ByVal y As Object) As Integer Implements IIndexValueComparer.CompareUnique
        Dim Rx As MyRectangleF = DirectCast(x, IIndexValue).T(0)
        Dim Ry As MyRectangleF = DirectCast(y, IIndexValue).T(0)
        ' TopLeft decides first and BottomRight only breaks ties. A rectangle with corners (0,0)
        ' and (5,5) against one with (0,0) and (3,9) is decided by the X of BottomRight, 5 against
        ' 3, giving 1.
        Dim res As Integer = ObjectCompare.Compare(Rx.TopLeft, Ry.TopLeft)
        If res <> 0 Then Return res
        Return ObjectCompare.Compare(Rx.BottomRight, Ry.BottomRight)
    End Function
End Class
End Namespace
