' Turns point rings into MySegment lists and stitches segments back into chained outlines.
' AddBrute and Add cut a MyTriPointArray into consecutive segments plus a closing one.
' Remove_Doublons_Segments, also run by Fusionne, drops every segment present more than once in
' either direction, so a segment held by both merged sets disappears entirely. Chainage orders
' what is left into zones of end-to-end segments through a MyIndex keyed on endpoints, and records
' each zone's segment count in Zones. GetPointsFPolygones reads those counts to rebuild one point
' array per zone, and the comparer and index-value classes supply the keys for the MyIndex
' lookups.
Imports Selrazo.Config
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur
Imports Selrazo.Config.Index

Namespace Base.Regroupement
<Serializable()> _
Public Class MySegments
    Inherits CollectionBase
    Implements ICloneable

    ''' <summary>
    ''' Segment count of each zone found by Chainage, one slot per zone. Chainage writes it on the
    ''' instance it runs on, grows it with ReDim Preserve and copies it to its result, where
    ''' GetPointsFPolygones reads it.
    ''' </summary>
    Public Zones(0) As Integer

    ''' <summary>
    ''' An index outside the list makes List throw; the exception is swallowed and the getter
    ''' returns Nothing, which is what AddAndJoin meets on an empty list.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MySegment
        Get
            Try
                Return CType(List(Index), MySegment)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As MySegment)
            List(Index) = Value
        End Set
    End Property

    Public Sub Add(ByVal Lig As MySegment)
        List.Add(Lig)
    End Sub

    ''' <summary>
    ''' Appends Lig only if it continues the chain from the last segment's end Y: as is when its X
    ''' matches, or as a reversed clone when its Y matches, so each stored segment starts where the
    ''' previous one ends. Example: last A-B and Lig C-B give B-C. On an empty list the last item is
    ''' Nothing, and the resulting exception yields False.
    ''' </summary>
    Public Function AddAndJoin(ByVal Lig As MySegment) As Boolean
        Dim seg As MySegment = Me(List.Count - 1)
        Try
            If seg.Y.Equals(Lig.X) Then
                Me.Add(Lig)
                Return True
            ElseIf seg.Y.Equals(Lig.Y) Then
                Me.Add(Lig.CloneReversePoints)
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Does not clear the list: each point's mOp goes to AddBrute, so the segments of all points
    ''' accumulate in order.
    ''' </summary>
    Public Sub AddBrute(ByVal Pts As MyPoints, ByVal ID As String)
        For i As Integer = 0 To Pts.Count - 1
            Dim p As MyPoint
            p = CType(Pts(i), MyPoint)
            Me.AddBrute(p.mOp, ID)
        Next
    End Sub

    ''' <summary>
    ''' Builds a segment between each pair of neighbouring points and skips zero-length ones. It
    ''' then closes the ring with a last-to-first segment unless the array already ends on its start
    ''' point. Example: A, B, B, C gives A-B, B-C and C-A. Segments already in the list are kept.
    ''' </summary>
    Public Sub AddBrute(ByVal Pts As MyTriPointArray, ByVal ID As String)
        Dim Seg As MySegment
        For i As Integer = 1 To Pts.Length - 1
            Seg = New MySegment(ID, Pts(i - 1), Pts(i))
            If Not Seg.X.Equals(Seg.Y) Then Me.Add(Seg)
        Next
        If Not Pts(0).Equals(Pts(Pts.Length - 1)) Then
            Seg = New MySegment(ID, Pts(Pts.Length - 1), Pts(0))
            Me.Add(Seg)
        End If
    End Sub

    ''' <summary>
    ''' Same segment building as AddBrute, but the list is emptied first. With RemoveDoublons, every
    ''' duplicated segment is dropped and HasLimitrof is set to True if any was.
    ''' </summary>
    Public Function Add(ByVal Pts As MyTriPointArray, ByVal ID As String, _
                        ByVal RemoveDoublons As Boolean) As Object
        List.Clear()
        Dim Seg As MySegment
        For i As Integer = 1 To Pts.Length - 1
            Seg = New MySegment(ID, Pts(i - 1), Pts(i))
            If Not Seg.X.Equals(Seg.Y) Then Me.Add(Seg)
        Next
        If Not Pts(0).Equals(Pts(Pts.Length - 1)) Then
            Seg = New MySegment(ID, Pts(Pts.Length - 1), Pts(0))
            Me.Add(Seg)
        End If
        If RemoveDoublons Then
            If Me.Remove_Doublons_Segments Then
                HasLimitrof = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Set to True by Add and Fusionne once a duplicate removal dropped something; nothing in this
    ''' class sets it back to False.
    ''' </summary>
    Public HasLimitrof As Boolean = False

    ''' <summary>
    ''' Out-of-range indexes are ignored rather than raising.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then Exit Sub
        Try
            List.RemoveAt(Index)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Adds S's segment objects themselves, not copies, then removes every segment that now appears
    ''' more than once, keeping none of its copies. Example: two squares sharing an edge, one
    ''' holding B-C and the other C-B, leave only their six other edges. Returns this same, changed
    ''' instance.
    ''' </summary>
    Public Function Fusionne(ByVal S As MySegments) As MySegments
        For Each Seg As MySegment In S
            Me.Add(Seg)
        Next
        If Me.Remove_Doublons_Segments Then
            HasLimitrof = True
        End If
        Return Me
    End Function

    ''' <summary>
    ''' Removes zero-length segments, walking from the end so that a removal does not shift the
    ''' indexes still to visit.
    ''' </summary>
    Public Function NettoyeSegmentsNuls()
        Dim i As Integer
        Dim Seg As MySegment
        For i = List.Count - 1 To 0 Step -1
            Seg = Me.Item(i)
            If Seg.X.Equals(Seg.Y) Then
                Me.Remove(i)
            End If
        Next
    End Function


    ''' <summary>
    ''' Index of the first segment with the same two endpoints as S, in either direction, as Egale
    ''' decides.
    ''' </summary>
    Private Function GetIndice(ByVal S As MySegment) As Integer
        Dim i As Integer
        Dim S1 As MySegment
        For i = 0 To List.Count - 1
            S1 = Me.Item(i)
            If S1.Egale(S) Then Return i
        Next
    End Function

    ''' <summary>
    ''' Counts every matching pair between this list and S, ignoring direction, so duplicates count
    ''' once per pairing: two A-B here and one B-A in S give 2.
    ''' </summary>
    Public Function GetNbConnexion(ByVal S As MySegments) As Integer
        Dim i As Integer
        Dim nb As Integer
        Dim S1 As MySegment
        Dim S2 As MySegment
        nb = 0
        For i = List.Count - 1 To 0 Step -1
            S1 = CType(List(i), MySegment)
            For Each S2 In S
                If S1.Egale(S2) Then
                    nb += 1
                End If
            Next
        Next
        Return nb
    End Function

    ''' <summary>
    ''' Number of segments here equal to S in either direction.
    ''' </summary>
    Public Function GetNbConnexion(ByVal S As MySegment) As Integer
        Dim i As Integer
        Dim nb As Integer
        Dim S1 As MySegment
        nb = 0
        For i = List.Count - 1 To 0 Step -1
            S1 = CType(List(i), MySegment)
            If S1.Egale(S) Then
                nb += 1
            End If
        Next
        Return nb
    End Function

    ''' <summary>
    ''' Expects the segment order and Zones that Chainage leaves on its result. k is the 1-based
    ''' position of the current zone's first segment, and a zone of more than two segments gives its
    ''' first X followed by each segment's Y. Example: a zone of 4 at k = 1 gives Me(0).X and
    ''' Me(0).Y through Me(3).Y, five points, then k becomes 5. Zones of one or two segments add no
    ''' array but still advance k.
    ''' </summary>
    Public Function GetPointsFPolygones() As MyTabs
        Dim T As New MyTabs
        Dim Pts As MyTriPointArray
        Dim k As Integer = 1
        Dim Tab As MyTab
        For i As Integer = 0 To Zones.Length - 1
            If Zones(i) > 2 Then
                Pts = New MyTriPointArray()
                Pts.AddSansBounds(Me(k - 1).X)
                For j As Integer = k To k + Zones(i) - 1
                    Pts.AddSansBounds(Me(j - 1).Y)
                Next
                ' Points go in through AddSansBounds, and CalculBounds runs once after the whole
                ' zone is in.
                Pts.CalculBounds()
                Tab = New MyTab
                Tab.Tab = Pts
                T.Add(Tab)
            End If
            k += Zones(i)
            ' A zone that did not come back to its start was closed by Chainage with one more
            ' segment, which Zones does not count.
            If Not Me(k - 2).Y.Equals(Me(k - 1 - Zones(i)).X) Then k += 1
        Next
        Return T
    End Function

    ''' <summary>
    ''' Groups the segments into zones of end-to-end chains and returns them as a new MySegments,
    ''' each zone followed by a closing segment when its chain ends away from its start. The
    ''' result's Zones gives each zone's chained count. Zone starts are clones, but a segment joined
    ''' in its own direction is the same object as in this list.
    ''' </summary>
    Public Function Chainage() As MySegments
        Dim T As New MySegments
        Dim Seg As MySegment
        Dim Seg2 As MySegment
        Dim c As MyRowIDArray
        Dim Comparer As MyTriPointComparer
        Dim Index2 As Integer
        ' Index in this list of the segment last added to the chain.
        Dim rowid As Integer = -1
        ' Count of segments chained into the current zone, starting at 1 for its first segment.
        Dim Key As Integer = 1
        Dim i As Integer = 0
        Dim a As Boolean
        Dim vIVC As New MySegmentIndexValue
        ' Point index: segment j is entered twice below, as row 2j under its X and as row 2j+1
        ' under its Y, so a search on a point returns rows whose half, rounded down, is a segment
        ' index.
        Dim Index As New MyIndex(New MySegmentConnexionComparer, vIVC, False)
        Dim IV As MySegmentIndexValue
        '/ Construction de l'index
        For j As Integer = 0 To Count - 1
            Seg = Me(j)
            IV = vIVC.GetNewInstance
            IV.T(0) = Seg.X
            IV.T(1) = Seg
            IV.Row = 2 * j
            Index.Add(IV, False)

            IV = vIVC.GetNewInstance
            IV.T(0) = Seg.Y
            IV.T(1) = Seg
            IV.Row = 2 * j + 1
            Index.Add(IV, False)
        Next
        Index.ConstruitIndex(False)
        '/ Fin construction de l'index

        Dim Row As New MyRowIDArray
' Row holds the indexes of all segments already placed, across every zone; each pass from here
' starts a new zone with an unused segment.
nouvzone:

        While True
            ' Sorting lets the gap scan below find the first unused index that follows a used one.
            Row.Sort()

            ' The first zone starts with segment 0.
            If Row.Count = 0 Then
                Seg = Me(0).Clone
                rowid = 0
                Row.Add(0)
            Else
                ' A later zone starts at the first hole in the used indexes, for example at 3 when
                ' Row is 0, 1, 2, 5; with no hole it starts just after the highest used index.
                For j1 As Integer = 1 To Row.Count - 1
                    If Row(j1) > Row(j1 - 1) + 1 Then
                        Dim Start As Integer = Row(j1 - 1) + 1
                        Seg = Me(Start).Clone
                        rowid = Start
                        Row.Add(Start)
                        GoTo nexts
                    End If
                Next

                '/ On cherche la suite logique
                Dim IndexNext As Integer = Row(Row.Count - 1) + 1
                If IndexNext < List.Count Then
                    Seg = Me(IndexNext).Clone
                    rowid = IndexNext
                    Row.Add(IndexNext)
                End If
            End If
nexts:
            '/ On a le premier de la zone 
            '/ On construit sa zone
            Try
                ' Seg2 tracks the last segment in T, whose Y is the open end to extend.
                T.Add(Seg)
                Seg2 = T(T.Count - 1)
            Catch ex As Exception
            End Try
            Comparer = New MyTriPointComparer
            ' Each pass adds at most one segment: it tries the next segment in list order, then
            ' the previous one, and only then an index search on the open end.
            While Row.Count < List.Count

                a = False
                '/ on cherche la suite logique
                Index2 = rowid + 1
                ' Only an unused neighbour touching the open end qualifies, and AddAndJoin
                ' reverses it when its Y is the touching point.
                If Index2 < List.Count AndAlso Not Row.Contains(Index2) Then
                    'On cherche si l'un des points est egal au point de la seg2 puis on ajout
                    If (Comparer.Compare(Me(Index2).X, Seg2.Y) = 0 Or Comparer.Compare(Me(Index2).Y, Seg2.Y) = 0) Then
                        If T.AddAndJoin(Me(Index2)) Then
                            Seg2 = T(T.Count - 1)
                            Row.Add(Index2)
                            rowid = Index2
                            Key += 1
                            a = True
                        End If
                    End If
                End If

                '/ Cas particulier si le segment est à l'envers..
                If Not a Then
                    Index2 = rowid - 1
                    If Index2 >= 0 AndAlso Not Row.Contains(Index2) Then
                        'On cherche si l'un des points est egal au point de la seg2 puis on ajout
                        If (Comparer.Compare(Me(Index2).X, Seg2.Y) = 0 Or Comparer.Compare(Me(Index2).Y, Seg2.Y) = 0) Then
                            If T.AddAndJoin(Me(Index2)) Then
                                Seg2 = T(T.Count - 1)
                                Row.Add(Index2)
                                rowid = Index2
                                Key += 1
                                a = True
                            End If
                        End If
                    End If
                End If


                '/ (pas possible mais solution de backup quand meme)
                '/ on cherche une autre connexion
                If Not a Then
                    Dim IVC As MySegmentIndexValue
                    IVC = CType(vIVC.GetNewInstance, MySegmentIndexValue)
                    IVC.T(0) = Seg2.Y
                    IVC.T(1) = Seg2
                    c = Index.SearchEgal(IVC)
                    ' One of the hits is the current segment's own entry for this point, so at
                    ' least two are needed for another segment to touch it.
                    If c.Count >= 2 Then
                        For j1 As Integer = 0 To c.Count - 1
                            ' Rows 2j and 2j+1 both map back to segment j; for example, row 7
                            ' gives segment 3.
                            Index2 = CInt(Math.Floor(c(j1) / 2))
                            If Index2 <> rowid Then
                                If Not Row.Contains(Index2) Then

                                    If T.AddAndJoin(Me(Index2)) Then
                                        Seg2 = T(T.Count - 1)
                                        Row.Add(Index2)
                                        rowid = Index2
                                        Key += 1
                                        a = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If


                ' The zone ends when nothing connects or every segment is placed. If the chain
                ' stopped away from its start, S3 closes it from Seg2.Y back to Seg.X; S3 gets no
                ' ID, and Zones(i) receives Key, which leaves S3 out.
                If Not a Or Row.Count = List.Count Then
                    If Not Seg2.Y.Equals(Seg.X) Then
                        Dim S3 As New MySegment
                        S3.X = Seg2.Y
                        S3.Y = Seg.X
                        T.Add(S3)
                    End If

                    Zones(i) = Key

                    If Row.Count < List.Count Then

                        ' Segments remain, so Zones gains one slot and a new zone starts from the
                        ' top with Key back at 1.
                        ReDim Preserve Zones(Zones.Length)
                        i += 1
                        Key = 1
                        GoTo nouvzone
                    End If
                End If


            End While
            Exit While
        End While
        ' The counts are cloned so that T keeps its own array.
        T.Zones = CType(Zones.Clone, Integer())
        Return T
    End Function

    ''' <summary>
    ''' Drops every copy of any segment present more than once, compared without regard to direction
    ''' through MySegmentIndexValueSeulComparer, and returns True if anything was removed. Example:
    ''' A-B, B-C, B-A loses both A-B and B-A and keeps B-C.
    ''' </summary>
    Public Function Remove_Doublons_Segments() As Boolean
        Dim V As New MySegmentIndexValueSeul
        Dim Index As New MyIndex(New MySegmentIndexValueSeulComparer, V, False)
        Dim ID As MySegmentIndexValueSeul
        Dim Seg As MySegment
        For i As Integer = 0 To Count - 1
            Seg = Me(i)
            ID = CType(V.GetNewInstance, MySegmentIndexValueSeul)
            ID.T(0) = Seg
            ID.Row = i
            Index.Add(ID, False)
        Next
        Index.ConstruitIndex(False)

        Dim R As New MyRowIDArray
        Dim Row As MyRowIDArray
        Dim segI As MySegment
        For i As Integer = 0 To Count - 1
            segI = Me(i)
            ID = CType(V.GetNewInstance, MySegmentIndexValueSeul)
            ID.T(0) = segI
            Row = Index.SearchEgal(ID)
            ' A hit list longer than one holds the segment's own row and those of its duplicates;
            ' all of them go into R, each only once.
            If Row.Count > 1 Then
                For j2 As Integer = 0 To Row.Count - 1
                    If Not R.Contains(Row(j2)) Then R.Add(Row(j2))
                Next
            End If
        Next

        ' Removing from the highest index down keeps the remaining indexes in R valid.
        R.Sort()
        For j As Integer = R.Count - 1 To 0 Step -1
            RemoveAt(R(j))
        Next

        If R.Count > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The copy gets a clone of every segment, but keeps the default one-slot Zones and a False
    ''' HasLimitrof.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim S As New MySegments
        Dim Seg As MySegment
        For Each Seg In List
            S.Add(Seg.Clone)
        Next
        Return S
    End Function

    ''' <summary>
    ''' Builds the segments from a point ring without duplicate removal.
    ''' </summary>
    Public Sub New(ByVal Pts As MyTriPointArray, ByVal ID As String)
        Me.Add(Pts, ID, False)
    End Sub

    Public Sub New()

    End Sub

End Class

<Serializable()> _
Public Class MySegment
    Implements ICloneable
    '/ composé de point X et de point Y x = debut        y = fin

    Public X As MyTriPoint
    Public Y As MyTriPoint
    Public ID As String
    Public IsLimitrof As Boolean = False
    ''' <summary>
    ''' Which endpoints two segments share, as returned by Connexe; for example, X1Y2 means this X
    ''' equals the other's Y.
    ''' </summary>
    Enum TypeDeConnexion
        X1X2
        X1Y2
        Y1X2
        Y1Y2
        Aucune
    End Enum
    ''' <summary>
    ''' True when the two segments have the same endpoints in either direction, the same test as
    ''' Egale.
    ''' </summary>
    Public Shared Function Equals(ByVal Seg1 As MySegment, ByVal Seg2 As MySegment) As Boolean
        If Seg1.X.Equals(Seg2.X) And Seg1.Y.Equals(Seg2.Y) Then
            Return True
        End If
        If Seg1.X.Equals(Seg2.Y) And Seg1.Y.Equals(Seg2.X) Then
            Return True
        End If
        Return False
    End Function

    Public Function Egale(ByVal Seg As MySegment) As Boolean
        If X.Equals(Seg.X) And Y.Equals(Seg.Y) Then
            Return True
        End If
        If X.Equals(Seg.Y) And Y.Equals(Seg.X) Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reports a single shared endpoint, taking the checks in order. Segments with distinct
    ''' endpoints that coincide, in either direction, get Aucune. Example: A-B against B-C gives
    ''' Y1X2.
    ''' </summary>
    Public Function Connexe(ByVal Seg As MySegment) As TypeDeConnexion
        If X.Equals(Seg.X) And Not Y.Equals(Seg.Y) Then
            Return TypeDeConnexion.X1X2
        End If
        If X.Equals(Seg.Y) And Not Y.Equals(Seg.X) Then
            Return TypeDeConnexion.X1Y2
        End If
        If Not X.Equals(Seg.X) And Y.Equals(Seg.Y) Then
            Return TypeDeConnexion.Y1Y2
        End If
        If Not X.Equals(Seg.Y) And Y.Equals(Seg.X) Then
            Return TypeDeConnexion.Y1X2
        End If
        Return TypeDeConnexion.Aucune
    End Function
    ''' <summary>
    ''' Swaps the endpoints on a copy, cloning both points and keeping ID and IsLimitrof. AddAndJoin
    ''' uses it so that a chain keeps running end to start.
    ''' </summary>
    Public Function CloneReversePoints() As MySegment
        Dim S As New MySegment
        S.X = CType(Y.Clone, MyTriPoint)
        S.Y = CType(X.Clone, MyTriPoint)
        S.ID = ID
        S.IsLimitrof = IsLimitrof
        Return S
    End Function
    ''' <summary>
    ''' Copies both endpoints through their Clone, along with ID and IsLimitrof.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim S As New MySegment
        S.X = CType(X.Clone, MyTriPoint)
        S.Y = CType(Y.Clone, MyTriPoint)
        S.ID = ID
        S.IsLimitrof = IsLimitrof
        Return S
    End Function

    Public Sub New(ByVal ID As String, ByVal X As MyTriPoint, ByVal Y As MyTriPoint)
        Me.ID = ID
        Me.X = X
        Me.Y = Y
    End Sub

    Public Sub New()

    End Sub
End Class

''' <summary>
''' Comparer for the endpoint index that Chainage builds, whose entries hold a point in T(0).
''' </summary>
Public Class MySegmentConnexionComparer
    Implements IIndexValueComparer

    Private ObjectCompare As New MyTriPointComparer


    ''' <summary>
    ''' Applied to integer rows, which CaseInsensitiveComparer orders with the default comparer
    ''' since they are not strings.
    ''' </summary>
    Private RowCompare As New CaseInsensitiveComparer


    Private mIsUnique As Boolean
    Property IsUnique() As Boolean Implements IIndexValueComparer.IsUnique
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
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim res As Integer = CompareUnique(x, y)
        If res <> 0 Then Return res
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
''' Index entry for Chainage: T(0) is one endpoint, T(1) the segment it belongs to, and Row the 2j
''' or 2j+1 position.
''' </summary>
Public Class MySegmentIndexValue
    Inherits MyIndexValueFactory

    Dim mSegment As MySegment
    Private mLongueurLigne As Integer = 0

    ''' <summary>
    ''' The prototype holds a blank point and a placeholder segment, so T already has both slots.
    ''' </summary>
    Public Sub New()
        Dim s As New MySegment("ID", New MyTriPoint, New MyTriPoint)
        T.Add(New MyTriPoint) '/ Point de départ
        T.Add(s) '/ Segment pour avoir un repère
        TOrder = New MyOrderValueArray
        TOrder.Add(MyIndexValueFactory.SortOrder.Asc)
    End Sub

    Public Sub New(ByVal pt As MyTriPoint, ByVal S As MySegment, ByVal Order As MyOrderValueArray)
        T.Add(pt)
        T.Add(S)
        TOrder = New MyOrderValueArray
        TOrder.Add(MyIndexValueFactory.SortOrder.Asc)
    End Sub

    ''' <summary>
    ''' Positions past Count give an empty string instead of failing.
    ''' </summary>
    Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            If i < Me.Count Then
                Return (T(i))
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Stores clones of the given point and segment, so the entry does not share them with the
    ''' caller.
    ''' </summary>
    Public Overrides Sub SetValues(ByVal RowID As Integer, ByVal T As ArrayList)
        Row = RowID
        Me.T(0) = CType(T(0), MyTriPoint).Clone
        Me.T(1) = CType(T(1), MySegment).Clone
    End Sub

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
    ''' Copies both the point and the segment through their Clone.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim v As New MySegmentIndexValue
        v.LongueurLigne = LongueurLigne
        v.T = New ArrayList
        v.T.Add(CType(T(0), MyTriPoint).Clone)
        v.T.Add(CType(T(1), MySegment).Clone)
        v.TOrder = TOrder.Clone
        v.Row = Row
        Return v
    End Function

    ''' <summary>
    ''' Fresh entry with a blank point and segment, copying the prototype's sort order, Row and
    ''' LongueurLigne; Chainage then fills T(0), T(1) and Row.
    ''' </summary>
    Public Overrides Function GetNewInstance() As IIndexValue
        Dim v As New MySegmentIndexValue
        v.T = New ArrayList
        v.T.Add(New MyTriPoint)
        v.T.Add(New MySegment)
        v.TOrder = TOrder.Clone
        v.Row = Row
        v.LongueurLigne = LongueurLigne
        Return v
    End Function

End Class

''' <summary>
''' Orders segments regardless of direction: each segment's endpoints are taken smaller first, then
''' the smaller ends are compared, then the larger ones. Example: with A before B, A-B and B-A both
''' compare as (A, B) and give 0.
''' </summary>
Public Class MySegmentComparer
    Implements IComparer
    Private ObjectCompare As New MyTriPointComparer

    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim Seg1 As MySegment = CType(x, MySegment)
        Dim Seg2 As MySegment = CType(y, MySegment)

        Dim l As Integer
        Dim m As Integer
        Dim res2 As Integer = 0
        Dim res1 As Integer = 0

        l = ObjectCompare.Compare(Seg1.X, Seg1.Y)
        m = ObjectCompare.Compare(Seg2.X, Seg2.Y)

        If l <= 0 Then
            If m <= 0 Then
                res1 = ObjectCompare.Compare(Seg1.X, Seg2.X)
                res2 = ObjectCompare.Compare(Seg1.Y, Seg2.Y)
            Else
                res1 = ObjectCompare.Compare(Seg1.X, Seg2.Y)
                res2 = ObjectCompare.Compare(Seg1.Y, Seg2.X)
            End If
        Else
            If m <= 0 Then
                res1 = ObjectCompare.Compare(Seg1.Y, Seg2.X)
                res2 = ObjectCompare.Compare(Seg1.X, Seg2.Y)
            Else
                res1 = ObjectCompare.Compare(Seg1.Y, Seg2.Y)
                res2 = ObjectCompare.Compare(Seg1.X, Seg2.X)
            End If
        End If

        If res1 = 0 And res2 = 0 Then
            Return 0
        End If

        If res1 <> 0 Then Return res1

        Return res2

    End Function
End Class


''' <summary>
''' Compares the segment held in T(1), the slot where MySegmentIndexValue keeps it.
''' </summary>
Public Class MySegmentIndexValueComparer
    Implements IIndexValueComparer

    Private ObjectCompare As New MySegmentComparer



    Private mIsUnique As Boolean
    Property IsUnique() As Boolean Implements IIndexValueComparer.IsUnique
        Get
            Return mIsUnique
        End Get
        Set(ByVal Value As Boolean)
            mIsUnique = Value
        End Set
    End Property

    ''' <summary>
    ''' Compares the segments (T(1)) of the two values, whichever way round they were drawn.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' There is no row tie-break, so entries for the same segment compare equal under both
        ' Compare and CompareUnique.
        Return CompareUnique(x, y)
    End Function
    Public Function CompareUnique(ByVal x As Object, ByVal y As Object) As Integer Implements IIndexValueComparer.CompareUnique
        Return ObjectCompare.Compare(DirectCast(x, IIndexValue).T(1), DirectCast(y, IIndexValue).T(1))
    End Function

End Class

''' <summary>
''' Comparer for the duplicate index of Remove_Doublons_Segments, whose entries hold a segment in
''' T(0).
''' </summary>
Public Class MySegmentIndexValueSeulComparer
    Implements IIndexValueComparer

    Private ObjectCompare As New MySegmentComparer
    Private RowCompare As New CaseInsensitiveComparer


    Private mIsUnique As Boolean
    Property IsUnique() As Boolean Implements IIndexValueComparer.IsUnique
        Get
            Return mIsUnique
        End Get
        Set(ByVal Value As Boolean)
            mIsUnique = Value
        End Set
    End Property

    ''' <summary>
    ''' Orders by the stored segment, then by row, so entries with the same segment stay distinct.
    ''' </summary>
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim res As Integer = CompareUnique(x, y)
        If res <> 0 Then Return res
        Return RowCompare.Compare(DirectCast(x, IIndexValue).Row, DirectCast(y, IIndexValue).Row)
    End Function
    ''' <summary>
    ''' Compares the stored segment only, so a search finds every row that holds it.
    ''' </summary>
    Public Function CompareUnique(ByVal x As Object, ByVal y As Object) As Integer Implements IIndexValueComparer.CompareUnique
        Return ObjectCompare.Compare(DirectCast(x, IIndexValue).T(0), DirectCast(y, IIndexValue).T(0))
    End Function

End Class

''' <summary>
''' Index entry holding only a segment in T(0), used by Remove_Doublons_Segments with Row set to the
''' segment's position.
''' </summary>
Public Class MySegmentIndexValueSeul
    Inherits MyIndexValueFactory

    Dim mSegment As MySegment
    Private mLongueurLigne As Integer = 0

    Public Sub New()
        Dim s As New MySegment("ID", New MyTriPoint, New MyTriPoint)
        T.Add(s) '/ Segment pour avoir un repère
        TOrder = New MyOrderValueArray
        TOrder.Add(MyIndexValueFactory.SortOrder.Asc)
    End Sub

    Public Sub New(ByVal S As MySegment, ByVal Order As MyOrderValueArray)
        T.Add(S)
        TOrder = New MyOrderValueArray
        TOrder.Add(MyIndexValueFactory.SortOrder.Asc)
    End Sub

    Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            If i < Me.Count Then
                Return (T(i))
            Else
                Return ""
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the segment from position 1 of the given list, where the MySegmentIndexValue layout
    ''' keeps it, and stores a clone in T(0).
    ''' </summary>
    Public Overrides Sub SetValues(ByVal RowID As Integer, ByVal T As ArrayList)
        Row = RowID
        Me.T(0) = CType(T(1), MySegment).Clone
    End Sub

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

    Public Overrides Function Clone() As Object
        Dim v As New MySegmentIndexValueSeul
        v.LongueurLigne = LongueurLigne
        v.T = New ArrayList
        v.T.Add(CType(T(0), MySegment).Clone)
        v.TOrder = TOrder.Clone
        v.Row = Row
        Return v
    End Function

    ''' <summary>
    ''' Fresh entry with a blank segment; the caller fills T(0) and Row.
    ''' </summary>
    Public Overrides Function GetNewInstance() As IIndexValue
        Dim v As New MySegmentIndexValueSeul
        v.T = New ArrayList
        v.T.Add(New MySegment)
        v.TOrder = TOrder.Clone
        v.Row = Row
        v.LongueurLigne = LongueurLigne
        Return v
    End Function

End Class

''' <summary>
''' Collection of the per-zone point arrays produced by GetPointsFPolygones.
''' </summary>
<Serializable()> _
Public Class MyTabs
    Inherits CollectionBase
    Implements ICloneable

    Public Zones() As Integer

    ''' <summary>
    ''' An out-of-range read returns Nothing, because the exception is swallowed.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyTab
        Get
            Try
                Return CType(List(Index), MyTab)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As MyTab)
            List(Index) = Value
        End Set
    End Property

    Public Sub Add(ByVal Lig As MyTab)
        List.Add(Lig)
    End Sub

    ''' <summary>
    ''' Out-of-range indexes are ignored rather than raising.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        If Index > Count - 1 Or Index < 0 Then Exit Sub
        Try
            List.RemoveAt(Index)
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Copies each MyTab through its Clone, and leaves Zones unset on the copy.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim S As New MyTabs
        Dim Seg As MyTab
        For Each Seg In List
            S.Add(CType(Seg.Clone, MyTab))
        Next
        Return S
    End Function
End Class

''' <summary>
''' Holds one zone's points; Clone copies them through MyTriPointArray.Clone.
''' </summary>
<Serializable()> _
Public Class MyTab
    Implements ICloneable

    Public Tab As MyTriPointArray

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim T As New MyTab
        T.Tab = Tab.Clone
        Return T
    End Function
End Class
End Namespace
