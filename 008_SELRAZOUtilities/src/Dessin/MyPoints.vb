' Holds a list of MyPoint shapes, each tagged by a zone string, and applies geometric operations
' to the members to build path arrays, a merged path, Regions, bounds and an SVG polygon string. A
' lookup by zone name that finds nothing creates and appends a new shape, so reading the string
' indexer can grow the list. mPath keeps the paths built by OpenPath; the next OpenPath and
' Dispose release them, and Dispose also disposes every member and empties the list. Serialization
' runs through MySerialiseur in both directions, typed by MyPoint.
Imports System.Drawing
Imports System.Runtime.Serialization
Imports Selrazo.Utilities.Formats.Externes
Imports Selrazo.Parseur.GeoProjections.MyProjections
Imports Selrazo.Parseur.GeoProjections
Namespace Dessin
<Serializable()> Public Class MyPoints
    Inherits CollectionBase
    Implements System.ICloneable, System.IDisposable, ISerializable
    ''' <summary>
    ''' Excluded from serialization, so a deserialized collection starts with no cached paths until
    ''' OpenPath runs.
    ''' </summary>
    <Config.Serialisation.NonSerialisable(), NonSerialized()> Public mPath() As System.Drawing.Drawing2D.GraphicsPath
    Public Sub New()
    End Sub
    Default Public Property Item(ByVal Index As Integer) As MyPoint
        Get
            ' An out-of-range index throws inside the Try; the exception is swallowed and the
            ' getter returns Nothing.
            Try
                Item = CType(List.Item(Index), MyPoint)
            Catch ex As Exception

            End Try
        End Get
        Set(ByVal Value As MyPoint)
            List.Item(Index) = Value
        End Set
    End Property
    Default Public Property Item(ByVal Zone As String) As MyPoint
        Get
            Dim Element As MyPoint
            For Each Element In List
                ' Matches the exact zone or its upper-case form, so a stored "AB" is found by
                ' "ab", but a stored "ab" is found only by "ab".
                If Element.mZone = Zone OrElse Element.mZone = Zone.ToUpper Then Return Element
            Next
            ' With no match, a new empty shape with the upper-cased zone is appended and returned,
            ' so a later read with the same string finds it.
            Dim nZ As New MyPoint
            nZ.mZone = Zone.ToUpper
            Me.Add(nZ)
            Return nZ
        End Get
        Set(ByVal Value As MyPoint)
            Dim Element As MyPoint
            For t As Integer = 0 To List.Count - 1
                Element = CType(List.Item(t), MyPoint)
                ' Compares the zone exactly, replaces every matching entry rather than the first,
                ' and does nothing when none match.
                If Element.mZone = Zone Then List.Item(t) = Value
            Next
        End Set
    End Property
    Public Sub Add(ByVal Lig As MyPoint)
        List.Add(Lig)
    End Sub
    Public Sub Remove(ByVal Index As Integer)
        ' Out-of-range indexes are ignored silently.
        If Index > Count - 1 Or Index < 0 Then Exit Sub
        Try
            List.RemoveAt(Index)
        Catch ex As Exception

        End Try
    End Sub
    Public Sub Remove(ByVal Zone As String)
        Dim t As Integer
        ' Only the first exact match is removed; Exit For stops the loop because removal shifts
        ' later indexes while the loop bound was fixed at the start.
        For t = 0 To List.Count - 1
            If Me.Item(t).mZone = Zone Then
                Me.Remove(t)
                Exit For
            End If
        Next
    End Sub
    Public Function ZoneExiste(ByVal Z As String) As Boolean
        Dim Sm As MyPoint
        For Each Sm In List
            ' Exact comparison with no upper-case fallback, and it never adds a shape, unlike the
            ' string getter.
            If Sm.mZone = Z Then Return True
        Next
        Return False
    End Function
    Public Function OpenPath()
        ' Disposes the previously cached paths before replacing them.
        If mPath IsNot Nothing Then
            For t As Integer = 0 To mPath.Length - 1
                If mPath(t) IsNot Nothing Then mPath(t).Dispose()
            Next
        End If
        mPath = GetPaths()
    End Function
    Public Function GetPaths() As Drawing2D.GraphicsPath()
        ' Ri always keeps one empty trailing slot: each shape with at least two points fills the
        ' last slot and grows the array by one. With three such shapes the length reaches 4 and is
        ' trimmed to 3; with none, the trim leaves an empty array.
        Dim Ri(0) As System.Drawing.Drawing2D.GraphicsPath
        For Each Sm As MyPoint In List
            If Sm.mOp.Length >= 2 Then
                Ri(UBound(Ri)) = Sm.GetPath
                ReDim Preserve Ri(UBound(Ri) + 1)
            End If
        Next
        ReDim Preserve Ri(UBound(Ri) - 1)
        Return Ri
    End Function
    ''' <summary>
    ''' Uses the same grow-then-trim array pattern as GetPaths, but takes each shape's path for
    ''' rectangle R.
    ''' </summary>
    Public Function GetDrawablePaths(ByVal R As MyRectangleF) As Drawing2D.GraphicsPath()
        Dim Ri(0) As System.Drawing.Drawing2D.GraphicsPath
        For Each Sm As MyPoint In List
            If Sm.mOp.Length >= 2 Then
                Ri(UBound(Ri)) = Sm.GetDrawablePaths(R)
                ReDim Preserve Ri(UBound(Ri) + 1)
            End If
        Next
        ReDim Preserve Ri(UBound(Ri) - 1)
        Return Ri
    End Function
    Public Function GetRegion() As System.Drawing.Region
        Dim R As New System.Drawing.Region
        R.MakeEmpty()
        For Each Sm As MyPoint In List
            ' Shapes whose bounds are 1 or less in width or height are skipped. Order matters: an
            ' excluding shape removes only area that earlier shapes added, and a later union can
            ' add it back.
            If Sm.GetBounds.Width > 1 And Sm.GetBounds.Height > 1 Then
                Dim p As Drawing2D.GraphicsPath = Sm.GetPath
                If Sm.mOp.Length > 2 Then
                    If Sm.IsExclude = True Then R.Exclude(p) Else R.Union(p)
                End If
                ' The temporary path is disposed once it has been merged into the region.
                p.Dispose()
            End If
        Next
        Return R
    End Function
    Public Function GetDrawableRegion(ByVal RF As MyRectangleF) As System.Drawing.Region
        Dim R As New System.Drawing.Region
        R.MakeEmpty()
        For Each Sm As MyPoint In List
            ' Unlike GetRegion, there is no bounds-size filter here; only the point count decides.
            If Sm.mOp.Length > 2 Then
                If Sm.IsExclude = True Then R.Exclude(Sm.GetDrawablePaths(RF)) Else R.Union(Sm.GetDrawablePaths(RF))
            End If
        Next
        Return R
    End Function
    Public Function GetBounds() As MyRectangleF
        ' Grows one rectangle over every member's points, including members too small for the
        ' region methods.
        Dim R As New MyRectangleF
        For t As Integer = 0 To Count - 1
            Dim P As MyPoint = Item(t)
            R.AddPoint(P.mOp)
        Next
        Return R
    End Function
    Public Function IsBoundsOK() As Boolean
        For t As Integer = 0 To Count - 1
            Dim P As MyPoint = Item(t)
            If P.IsBoundsOK = False Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' True only if every member reports low bounds; an empty list gives True.
    ''' </summary>
    Public Function HasLowBounds() As Boolean
        For t As Integer = 0 To Count - 1
            Dim P As MyPoint = Item(t)
            If P.HasLowBounds = False Then Return False
        Next
        Return True
    End Function
    Public Function GetLowBounds() As Double
        ' -1 marks "no value yet", so an empty list returns -1 and the first member's value seeds
        ' the minimum.
        Dim res As Double = -1
        For t As Integer = 0 To Count - 1
            Dim P As MyPoint = Item(t)
            If res = -1 Then
                res = P.GetLowBounds
            Else
                res = Math.Min(res, P.GetLowBounds)
            End If
        Next
        Return res
    End Function
    Public Function GetPath() As System.Drawing.Drawing2D.GraphicsPath
        Dim RR As New System.Drawing.Drawing2D.GraphicsPath()
        For Each Sm As MyPoint In List
            If Sm.mOp.Length >= 2 Then
                Dim P As Drawing2D.GraphicsPath = Sm.GetPath
                If P IsNot Nothing Then
                    RR.AddPath(P, False)
                End If
            End If
        Next
        Return RR
    End Function
    ''' <summary>
    ''' Picks the member with the largest bounding-box area, keeping the earliest on ties: areas 4,
    ''' 9, 9 give index 1. An empty list gives -1.
    ''' </summary>
    Public Function GetMajeurPointsIndex() As Integer
        Dim R As Integer = -1
        If Count > 0 Then
            Dim Max As MyRectangleF = Item(0).GetBounds
            R = 0
            For t As Integer = 1 To List.Count - 1
                Dim R2 As MyRectangleF = Item(t).GetBounds
                If R2.Width * R2.Height > Max.Width * Max.Height Then
                    Max = R2
                    R = t
                End If
            Next
        End If
        Return R
    End Function
    Public Function GetMajeurPoints() As MyPoint
        ' On an empty list the index is -1, and the Integer indexer swallows the error and returns
        ' Nothing.
        Dim i As Integer = GetMajeurPointsIndex()
        Return Item(i)
    End Function
    Public Function GetPOLYSVG(ByVal BackColor As System.Drawing.Color, ByVal BorderColor As System.Drawing.Color, ByVal BorderWidth As Integer) As String
        ' Appends one polygon string per member to the function's return value; an empty list
        ' returns Nothing.
        For Each SM As MyPoint In List
            GetPOLYSVG += MySVG.GetPOLY(BackColor, BorderColor, BorderWidth, SM.mOp.ToTableauPointf)
        Next
    End Function
    Friend Function GetBoundsFromPCT(ByVal Bounds As MyRectangleF) As MyRectangleF
        Dim RectF As New MyRectangleF()
        For t As Integer = 0 To List.Count - 1
            ' The first member's rectangle seeds the result so the union does not include the
            ' default empty rectangle.
            If t = 0 Then
                RectF = Item(t).GetBoundsFromPCT(Bounds)
            Else
                RectF = MyRectangleF.Union(RectF, Item(t).GetBoundsFromPCT(Bounds))
            End If
        Next
        Return RectF
    End Function
    Public Function Contains(ByVal Pt As MyTriPoint) As Boolean
        Dim M As MyPoint
        For t As Integer = 0 To Count - 1
            M = Item(t)
            ' True as soon as any member with points contains Pt; members without a point array
            ' are skipped.
            If M.mOp IsNot Nothing Then
                If M.mOp.IsVisible(Pt) Then Return True
            End If
        Next
        Return False
    End Function
    Public Function RetourneCarte(ByVal W As Integer, ByVal H As Integer)
        Dim p As MyPoint
        For Each p In List
            ' Flips each Y about height H: with H = 100, Y = 30 becomes 70.
            For t As Integer = 0 To p.mOp.Length - 1
                Dim Liste As New MyTriPoint(p.mOp(t).X, p.mOp(t).Y, p.mOp(t).Z)
                p.mOp(t).Y = H - Liste.Y
            Next
        Next
    End Function
    Public Function ChangeRapport(ByVal R As Double)
        Dim p As MyPoint
        For Each p In List
            Call p.ChangeRapport(R)
        Next
    End Function
    Public Sub Translate(ByVal x As Double, ByVal y As Double)
        Dim p As MyPoint
        For Each p In List
            p.Translate(x, y)
        Next
    End Sub
    Public Sub Rotate(ByVal R As Fonctions.TypeRotation, ByVal X As Integer, ByVal Y As Integer, ByVal W As Integer, ByVal H As Integer)
        Dim p As MyPoint
        For Each p In List
            p.Rotate(R, X, Y, W, H)
        Next
    End Sub
    Public Sub Rotate(ByVal R As Fonctions.TypeRotation, ByVal X As Double, ByVal Y As Double, ByVal W As Double, ByVal H As Double)
        Dim p As MyPoint
        For Each p In List
            p.Rotate(R, X, Y, W, H)
        Next
    End Sub
    Public Sub Projection(ByVal P As MyProjectionTransform)
        Dim p1 As MyPoint
        For Each p1 In List
            p1.Projection(P)
        Next
    End Sub
    Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As MyPoints
        ' Returns a clone of the whole collection when any member is hit at (x, y), otherwise
        ' Nothing.
        For Each Pt As MyPoint In List
            If Pt.IsOnObject(x, y) = True Then Return Clone()
        Next
    End Function
    Friend Function CloneFromPCT(ByVal Bounds As MyRectangleF) As MyPoints
        Dim R As New MyPoints
        For t As Integer = 0 To List.Count - 1
            R.Add(Item(t).CloneFromPCT(Bounds))
        Next
        Return R
    End Function
    ''' <summary>
    ''' Copies each member through MyPoint.Clone; the cached mPath is not carried over.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim l As New MyPoints
        For Each p As MyPoint In List
            l.Add(CType(p.Clone, MyPoint))
        Next
        Return l
    End Function
    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' Members are disposed before the cached paths, and the list is cleared last so no
        ' disposed shape stays reachable.
        For Each Sm As MyPoint In List
            Sm.Dispose()
        Next
        If mPath IsNot Nothing Then
            For t As Integer = 0 To mPath.Length - 1
                If mPath(t) IsNot Nothing Then mPath(t).Dispose()
            Next
            mPath = Nothing
        End If
        List.Clear()
    End Sub
    ''' <summary>
    ''' Deserialization constructor: MySerialiseur fills the list back from info using MyPoint as
    ''' the element type.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyPoint), True, False)
    End Sub
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyPoint), True, False)
    End Sub
End Class
End Namespace
