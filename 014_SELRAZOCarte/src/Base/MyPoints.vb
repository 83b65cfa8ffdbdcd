' Holds an ordered list of MyPoint rings for one shape and turns them into GDI+ paths, regions,
' bounds and SVG polygons. Rings flagged as excluded, or wound counter-clockwise in the clipped
' variants, are handled as holes: they are returned apart from outer rings and subtracted when
' regions are built. Looking up a zone name that is not present creates that entry, while integer
' access returns Nothing on a bad index. Geometric transforms change every ring in place. OpenPath
' caches the unclipped outer paths in a field that Dispose releases and Clone does not copy.
Imports System.Runtime.Serialization
Imports System.Security.Permissions
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Formats.Externes
Imports Selrazo.Carte.Serialisation
Imports Selrazo.Parseur.GeoProjections

Namespace Base
<Serializable(), VBA(False)> Public Class MyPoints : Inherits CollectionBase
    Implements ICloneable
    Implements IDisposable
    Implements ISerializable

    ''' <summary>
    ''' Cache of outer-ring paths filled by OpenPath. Dispose disposes its paths and sets it to
    ''' Nothing, and a Clone starts without it.
    ''' </summary>
    <NonSerialisable(), NonSerialized()> Private mPath() As System.Drawing.Drawing2D.GraphicsPath

    Public Sub New()
    End Sub

    Default Public Property Item(ByVal Index As Integer) As MyPoint
        Get
            ' Any failure, such as an index outside 0..Count-1, is swallowed and the getter
            ' returns Nothing; the setter below has no such guard.
            Try
                Item = List(Index)
            Catch ex As Exception
            End Try
        End Get
        Set(ByVal Value As MyPoint)
            List(Index) = Value
        End Set
    End Property
    Default Public Property Item(ByVal Zone As String) As MyPoint
        Get
            Dim o As MyPoint
            For Each o In List
                ' Matches the name as given or its upper-case form, so a lookup of "nord" finds a
                ' ring stored as "NORD".
                If o.mZone = Zone OrElse o.mZone = Zone.ToUpper Then
                    Return o
                End If
            Next
            ' When no zone matches, reading adds a new empty ring named in upper case and returns
            ' it, so a plain lookup grows the collection; ZoneExiste tests without that side
            ' effect.
            Dim N As New MyPoint
            N.mZone = Zone.ToUpper
            Add(N)
            Return N
        End Get
        Set(ByVal Value As MyPoint)
            Dim o As MyPoint
            For Each o In List
                ' The setter compares exactly, without the upper-case fallback, and does nothing
                ' when no zone matches.
                If o.mZone = Zone Then
                    List(List.IndexOf(o)) = Value
                    Exit For
                End If
            Next
        End Set
    End Property
    ''' <summary>
    ''' correspond aux contours (seulement pour le premier path)
    ''' </summary>
    Public Property Path() As System.Drawing.Drawing2D.GraphicsPath()
        Get
            Return mPath
        End Get
        Set(ByVal Value() As System.Drawing.Drawing2D.GraphicsPath)
            mPath = Value
        End Set
    End Property

    Public Sub Add(ByVal Lig As MyPoint)
        List.Add(Lig)
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        ' An out-of-range index is ignored silently instead of throwing.
        If Index > Count - 1 Or Index < 0 Then
            Exit Sub
        End If
        Try
            List.RemoveAt(Index)
        Catch ex As Exception
        End Try
    End Sub
    Public Sub Remove(ByVal Zone As String)
        Dim i As Integer
        For i = 0 To List.Count - 1
            ' The comparison is case-sensitive, and only the first ring with that zone is removed.
            If Me(i).mZone = Zone Then
                Remove(i)
                Exit Sub
            End If
        Next
    End Sub

    Public Function ZoneExiste(ByVal Z As String) As Boolean
        Dim o As MyPoint
        For Each o In List
            ' The comparison is exact, unlike the Zone indexer, so "abc" reports False for a ring
            ' stored as "ABC" even though Item("abc") returns that ring.
            If o.mZone = Z Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Function OpenPath()
        ' Fills the Path cache with the current outer rings; later transforms do not refresh it,
        ' so it must be called again after them.
        mPath = GetPaths()
    End Function
    Public Function GetPaths() As System.Drawing.Drawing2D.GraphicsPath()
        ' The array always keeps one spare trailing slot: each accepted path fills it, a new slot
        ' is appended, and the final ReDim drops it. With two accepted rings the length goes 1, 2,
        ' 3 and is trimmed to 2; with none, trimming to upper bound -1 gives an empty array.
        Dim GP() As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath(0) {}
        Dim m As MyPoint, p As System.Drawing.Drawing2D.GraphicsPath
        For Each m In List
            If Not m.IsExclude Then
                ' Rings with fewer than two points are skipped; unlike the other path getters,
                ' this one keeps paths that come back empty.
                If m.mOp.Length >= 2 Then
                    p = m.GetPath
                    GP(UBound(GP)) = p
                    ReDim Preserve GP(UBound(GP) + 1)
                End If
            End If
        Next
        ReDim Preserve GP(UBound(GP) - 1)
        Return GP
    End Function
    ''' <summary>
    ''' Retourne les paths Visibles
    ''' </summary>
    Public Function GetDrawablePaths(ByVal R As MyRectangleF) As System.Drawing.Drawing2D.GraphicsPath()
        Dim GP() As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath(0) {}
        Dim m As MyPoint, p As System.Drawing.Drawing2D.GraphicsPath
        For Each m In List
            ' Outer rings are chosen here by clockwise winding rather than by IsExclude, and each
            ' one is clipped to R by MyPoint.GetDrawablePaths.
            If m.mOp.ClockWise AndAlso m.mOp.Length >= 2 Then
                p = m.GetDrawablePaths(R)
                ' A ring lying entirely outside R gives an empty path, which is disposed and left
                ' out.
                If p.PathData.Points.Length <> 0 Then
                    GP(UBound(GP)) = p
                    ReDim Preserve GP(UBound(GP) + 1)
                Else
                    p.Dispose()
                End If
            End If
        Next
        ' The spare slot is always there, so this trims it; when no ring is visible the result is
        ' an empty array.
        If GP.Length > 0 Then
            ReDim Preserve GP(UBound(GP) - 1)
        End If
        Return GP
    End Function
    Public Function GetExcludePaths() As System.Drawing.Drawing2D.GraphicsPath()
        Dim GP() As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath(0) {}
        Dim m As MyPoint, p As System.Drawing.Drawing2D.GraphicsPath
        For Each m In List
            ' Holes are chosen by flag and are not clipped; the spare-slot growth and trim work as
            ' in GetPaths.
            If m.IsExclude AndAlso m.mOp.Length >= 2 Then
                p = m.GetPath
                If p.PathData.Points.Length <> 0 Then
                    GP(UBound(GP)) = p
                    ReDim Preserve GP(UBound(GP) + 1)
                Else
                    p.Dispose()
                End If
            End If
        Next
        If GP.Length > 0 Then
            ReDim Preserve GP(UBound(GP) - 1)
        End If
        Return GP
    End Function
    ''' <summary>
    ''' Retourne les paths visibles
    ''' </summary>
    Public Function GetDrawableExcludePaths(ByVal R As MyRectangleF) As System.Drawing.Drawing2D.GraphicsPath()
        Dim GP() As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath(0) {}
        Dim m As MyPoint, p As System.Drawing.Drawing2D.GraphicsPath
        For Each m In List
            ' Counter-clockwise rings count as holes here, mirroring GetDrawablePaths, and are
            ' clipped to R.
            If Not m.mOp.ClockWise AndAlso m.mOp.Length >= 2 Then
                p = m.GetDrawablePaths(R)
                If p.PathData.Points.Length <> 0 Then
                    GP(UBound(GP)) = p
                    ReDim Preserve GP(UBound(GP) + 1)
                Else
                    p.Dispose()
                End If
            End If
        Next
        If GP.Length > 0 Then
            ReDim Preserve GP(UBound(GP) - 1)
        End If
        Return GP
    End Function

    ''' <summary>
    ''' Retourne une region qui contient tous les contours 
    ''' </summary>
    Public Function GetRegion() As System.Drawing.Region
        ' Starts from an empty region so that the first outer ring defines the area.
        Dim R As New System.Drawing.Region
        R.MakeEmpty()
        Dim m As MyPoint, p As System.Drawing.Drawing2D.GraphicsPath
        ' Rings are applied in list order: a hole removes area only from rings already united, and
        ' a later outer ring can fill that area back.
        For Each m In List
            ' Rings whose box has zero width or zero height are skipped.
            If m.GetBounds.Width > 0 And m.GetBounds.Height > 0 Then
                p = m.GetPath()
                ' A ring needs more than two points to enclose an area. The path is disposed
                ' whether or not it was used.
                If m.mOp.Length > 2 Then
                    If m.IsExclude Then
                        R.Exclude(p)
                    Else
                        R.Union(p)
                    End If
                End If
                p.Dispose()
            End If
        Next
        Return R
    End Function
    Public Function GetDrawableRegion(ByVal RF As MyRectangleF) As System.Drawing.Region
        Dim R As New System.Drawing.Region
        R.MakeEmpty()
        Dim m As MyPoint, p As System.Drawing.Drawing2D.GraphicsPath
        For Each m In List
            ' Follows the same ordering rule as GetRegion, but uses clipped paths and has no
            ' bounding-box check; an empty clipped path leaves the region unchanged.
            If m.mOp.Length > 2 Then
                If m.IsExclude Then
                    p = m.GetDrawablePaths(RF)
                    If p.PathData.Points.Length <> 0 Then
                        R.Exclude(p)
                    End If
                Else
                    p = m.GetDrawablePaths(RF)
                    If p.PathData.Points.Length <> 0 Then
                        R.Union(p)
                    End If
                End If
                p.Dispose()
            End If
        Next
        Return R
    End Function

    Public Function GetBounds() As MyRectangleF
        ' The points of every ring, holes included, are added to one rectangle, which gives the
        ' box around all rings.
        Dim R As New MyRectangleF, i As Integer
        For i = 0 To Count - 1
            With Me(i)
                R.AddPoint(.mOp)
            End With
        Next
        Return R
    End Function
    Public Sub CalculeBounds()
        Dim i As Integer
        For i = 0 To Count - 1
            With Me(i)
                ' Recomputes the stored bounds of each ring in place.
                .mOp.CalculBounds()
            End With
        Next
    End Sub
    Public Function IsBoundsOK() As Boolean
        Dim i As Integer
        ' Returns True only if every ring passes, and also when the collection is empty.
        For i = 0 To Count - 1
            With Me(i)
                If Not .IsBoundsOK Then
                    Return False
                End If
            End With
        Next
        Return True
    End Function
    Public Function HasLowBounds() As Boolean
        Dim i As Integer
        ' Applies the same all-or-nothing rule as IsBoundsOK and is also True for an empty
        ' collection.
        For i = 0 To Count - 1
            With Me(i)
                If Not .HasLowBounds Then
                    Return False
                End If
            End With
        Next
        Return True
    End Function
    Public Function GetLowBounds() As Double
        ' -1 marks that no value has been taken yet. The result is the smallest ring value, so
        ' values 5 and 3 give 3, and an empty collection returns -1.
        Dim i As Integer, D As Double = -1
        For i = 0 To Count - 1
            With Me(i)
                If D = -1 Then
                    D = .GetLowBounds
                Else
                    D = Math.Min(D, .GetLowBounds)
                End If
            End With
        Next
        Return D
    End Function
    Public Function GetPath() As System.Drawing.Drawing2D.GraphicsPath
        Dim P As New System.Drawing.Drawing2D.GraphicsPath
        Dim m As MyPoint, X As System.Drawing.Drawing2D.GraphicsPath
        For Each m In List
            ' Every ring with at least two points, holes included, goes into one path. Passing
            ' False to AddPath keeps each ring a separate figure instead of joining it to the
            ' previous one.
            If m.mOp.Length >= 2 Then
                X = m.GetPath
                If X IsNot Nothing Then
                    P.AddPath(X, False)
                End If
            End If
        Next
        Return P
    End Function
    ''' <summary>
    ''' Retourne l'index du Point ayant la +Grde boites
    ''' </summary>
    Public Function GetMajeurPointsIndex() As Integer
        ' -1 signals an empty collection; GetMajeurPoints then receives Nothing through the
        ' integer indexer.
        If Count = 0 Then
            Return -1
        End If
        GetMajeurPointsIndex = 0
        Dim R As MyRectangleF = Me(0).GetBounds(), i As Integer, TmpR As MyRectangleF
        For i = 1 To List.Count - 1
            TmpR = Me(i).GetBounds()
            ' The strict comparison keeps the earliest ring on ties: box areas 4, 10, 10 give
            ' index 1.
            If TmpR.Width * TmpR.Height > R.Width * R.Height Then
                R = TmpR
                GetMajeurPointsIndex = i
            End If
        Next
    End Function
    ''' <summary>
    ''' Retourne le Point ayant la +Grde boites
    ''' </summary>
    Public Function GetMajeurPoints() As MyPoint
        Dim Index As Integer = GetMajeurPointsIndex()
        Return Me(Index)
    End Function
    ''' <summary>
    ''' Each ring becomes one polygon with the same colours and border width, and the strings are
    ''' concatenated into the function's return value.
    ''' </summary>
    Public Function GetPOLYSVG(ByVal BackColor As System.Drawing.Color, ByVal BorderColor As System.Drawing.Color, ByVal BorderWidth As Integer, Optional ByVal Transformation As System.Drawing.Drawing2D.Matrix = Nothing) As String
        Dim m As MyPoint
        For Each m In List
            ' Holes are written as polygons too, in list order; an empty collection returns
            ' Nothing. Transformation, if given, takes the points to the drawing's pixels.
            Dim Pts() As System.Drawing.PointF = m.mOp.ToTableauPointf
            If Transformation IsNot Nothing Then Transformation.TransformPoints(Pts)
            GetPOLYSVG += MySVG.GetPOLY(BackColor, BorderColor, BorderWidth, Pts)
        Next
    End Function
    Friend Function GetBoundsFromPCT(ByVal Bounds As MyRectangleF) As MyRectangleF
        Dim R As New MyRectangleF, i As Integer
        For i = 0 To List.Count - 1
            If i = 0 Then
                R = Me(i).GetBoundsFromPCT(Bounds)
            Else
                ' Builds the union of each ring's box, as computed by MyPoint.GetBoundsFromPCT
                ' against Bounds; an empty collection returns a new MyRectangleF.
                R = MyRectangleF.Union(R, Me(i).GetBoundsFromPCT(Bounds))
            End If
        Next
        Return R
    End Function
    Public Function Contains(ByVal Pt As MyTriPoint) As Boolean
        Dim i As Integer, P As MyPoint
        For i = 0 To Count - 1
            P = Me(i)
            ' Rings without point data are skipped. Holes are tested like outer rings, so a point
            ' inside a hole still returns True.
            If CObj(P.mOp) IsNot Nothing AndAlso P.mOp.IsVisible(Pt) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function RetourneCarte(ByVal W As Integer, ByVal H As Integer) As Object
        Dim M As MyPoint, I As Integer, P As MyTriPoint
        For Each M In List
            For I = 0 To M.mOp.Length - 1
                ' Flips each point vertically within height H, in place: with H = 100, Y = 30
                ' becomes 70. X and Z are unchanged, and the function returns Nothing.
                P = New MyTriPoint(M.mOp(I).X, M.mOp(I).Y, M.mOp(I).Z)
                M.mOp(I).Y = H - P.Y
            Next
        Next
    End Function
    Public Function ChangeRapport(ByVal R As Double) As Object
        Dim M As MyPoint
        For Each M In List
            ' Applied to every ring in place; like the other transforms below, it leaves the
            ' OpenPath cache unchanged.
            M.ChangeRapport(R)
        Next
    End Function
    ''' <summary>
    ''' Translation du Tracké
    ''' </summary>
    Public Sub Translate(ByVal x As Double, ByVal y As Double)
        Dim M As MyPoint
        For Each M In List
            M.Translate(x, y)
        Next
    End Sub

    ''' <summary>
    ''' Rotation du Tracké
    ''' </summary>
    Public Sub Rotate(ByVal R As TypeRotation, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer)
        Dim M As MyPoint
        For Each M In List
            M.Rotate(R, X, Y, W, H)
        Next
    End Sub
    Public Sub Rotate(ByVal R As TypeRotation, ByVal X As Double, ByVal Y As Double, ByVal W As Double, ByVal H As Double)
        Dim M As MyPoint
        For Each M In List
            M.Rotate(R, X, Y, W, H)
        Next
    End Sub
    Public Sub Projection(ByVal P As MyProjectionTransform)
        Dim M As MyPoint
        For Each M In List
            ' Each ring is reprojected in place by the given transform.
            M.Projection(P)
        Next
    End Sub
    ''' <returns>Retourne un Objet contenant le Point contenu</returns>
    Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As MyPoints
        Dim M As MyPoint
        For Each M In List
            ' A hit on any ring returns a copy of the whole collection, not only that ring; when
            ' nothing is hit the result is Nothing.
            If M.IsOnObject(x, y) Then
                Return Clone()
            End If
        Next
    End Function
    ''' <summary>
    ''' Clone les point du tracker
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Each ring is copied through its own Clone into a new collection; the cached Path array
        ' is not copied.
        Dim P As New MyPoints, C As MyPoint
        For Each C In List
            P.Add(DirectCast(C.Clone, MyPoint))
        Next
        Return P
    End Function
    Public Sub Dispose() Implements IDisposable.Dispose
        Dim M As MyPoint, I As Integer
        ' Releases every ring, then the cached paths, and clears the list, which leaves an empty
        ' collection.
        For Each M In List
            M.Dispose()
        Next
        If mPath IsNot Nothing Then
            For I = 0 To mPath.Length - 1
                If mPath(I) IsNot Nothing Then
                    mPath(I).Dispose()
                End If
            Next
            mPath = Nothing
        End If
        List.Clear()
    End Sub

#Region "Serialisation"
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        ' Rebuilds the rings from the stream through MySerialiseur with MyPoint as the element
        ' type. GetObjectData writes them with the same arguments, so the two calls must stay in
        ' step.
        MySerialiseur.SetValues(Me, info, GetType(MyPoint), True, False)
    End Sub
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyPoint), True, False)
    End Sub
#End Region
End Class
End Namespace
