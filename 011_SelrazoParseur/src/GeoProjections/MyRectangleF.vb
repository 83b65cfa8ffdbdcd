' Holds an axis-aligned rectangle in double precision as an origin plus a width and height, with Y
' growing downward so that Bottom is Y plus Height. It converts to and from System.Drawing
' rectangles and point types, grows a bounding box one point at a time, and runs containment,
' overlap, intersection and union tests. An IsInit flag records whether the box has a real origin:
' the constructors clear it for degenerate sizes, and AddPoint relies on it to choose between
' starting a new box and extending the current one. The Bounds and Row members let the rectangle
' act as an IQuadObject.
Imports System.Drawing
Imports System.Runtime.Serialization
Imports Selrazo.Parseur.Serialisation

Namespace GeoProjections
<Serializable()> Public Class MyRectangleF
    Implements ICloneable, ISerializable, IQuadObject
    Private mX As Double = 0
    Private mY As Double = 0
    Private mWidth As Double = 0
    Private mHeight As Double = 0
    ''' <summary>
    ''' Stays -1 unless the constructor that takes Row is used, and is exposed read-only through
    ''' Row.
    ''' </summary>
    Private mRow As Integer = -1 '>= 0 = ila lahya bil row f flhaja matrice

    ''' <summary>
    ''' False means the next AddPoint discards the current origin and starts the box at that point.
    ''' The Width and Height setters, Offset, Inflate, Intersect and Union never change it.
    ''' </summary>
    Private IsInit As Boolean = False

    Public Sub New()
        IsInit = False

    End Sub

    ''' <summary>
    ''' Normalises any two opposite corners. For example, (10,4) and (2,8) give X=2, Y=4, Width=8,
    ''' Height=4. Two points sharing an X or a Y give a zero-size, uninitialised box.
    ''' </summary>
    Public Sub New(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint)
        Me.New(Math.Min(Pt1.X, Pt2.X), Math.Min(Pt1.Y, Pt2.Y), Math.Abs(Pt1.X - Pt2.X), Math.Abs(Pt1.Y - Pt2.Y))
    End Sub

    Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Width As Double, ByVal Height As Double)
        mX = X
        mY = Y
        mWidth = Width
        mHeight = Height
        ' Any non-positive dimension collapses both to zero. For example, (5,5,0,3) keeps origin
        ' (5,5) with size 0x0 and IsInit False, so a later AddPoint(1,2) moves the origin to
        ' (1,2).
        If mWidth <= 0 Or mHeight <= 0 Then
            mWidth = 0
            mHeight = 0
            IsInit = False
        Else
            IsInit = True
        End If

    End Sub

    Public Sub New(ByVal R As Rectangle)
        mX = R.X
        mY = R.Y
        mWidth = R.Width
        mHeight = R.Height
        If mWidth <= 0 Or mHeight <= 0 Then
            mWidth = 0
            mHeight = 0
            IsInit = False
        Else
            IsInit = True
        End If
    End Sub

    Public Sub New(ByVal R As RectangleF)
        mX = R.X
        mY = R.Y
        mWidth = R.Width
        mHeight = R.Height
        If mWidth <= 0 Or mHeight <= 0 Then
            mWidth = 0
            mHeight = 0
            IsInit = False
        Else
            IsInit = True
        End If
    End Sub

    Public Sub New(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint, ByVal Row As Integer)
        Me.New(Math.Min(Pt1.X, Pt2.X), Math.Min(Pt1.Y, Pt2.Y), Math.Abs(Pt1.X - Pt2.X), Math.Abs(Pt1.Y - Pt2.Y))
        mRow = Row
    End Sub

    Public Property X() As Double
        Get
            X = mX
        End Get
        Set(ByVal value As Double)
            mX = value
        End Set
    End Property

    Public Property Y() As Double
        Get
            Y = mY
        End Get
        Set(ByVal value As Double)
            mY = value
        End Set
    End Property

    Public Property Width() As Double
        Get
            Width = mWidth
        End Get
        Set(ByVal value As Double)
            mWidth = value
            ' Setting one dimension to zero or below also zeroes the other, so the box never has
            ' one positive and one non-positive side through this setter.
            If mWidth <= 0 Then
                mWidth = 0
                mHeight = 0
            End If
        End Set
    End Property

    Public Property Height() As Double
        Get
            Height = mHeight
        End Get
        Set(ByVal value As Double)
            mHeight = value
            If mHeight <= 0 Then
                mWidth = 0
                mHeight = 0
            End If
        End Set
    End Property

    Public ReadOnly Property Top() As Double
        Get
            Top = mY
        End Get
    End Property

    Public ReadOnly Property Bottom() As Double
        Get
            Bottom = mY + mHeight
        End Get
    End Property

    Public ReadOnly Property Left() As Double
        Get
            Left = mX
        End Get
    End Property

    Public ReadOnly Property Right() As Double
        Get
            Right = mX + mWidth
        End Get
    End Property

    Public ReadOnly Property BottomLeft() As MyTriPoint
        Get
            BottomLeft = New MyTriPoint(mX, Bottom)
        End Get
    End Property

    Public ReadOnly Property BottomRight() As MyTriPoint
        Get
            BottomRight = New MyTriPoint(Right, Bottom)
        End Get
    End Property

    Public ReadOnly Property TopLeft() As MyTriPoint
        Get
            TopLeft = New MyTriPoint(mX, mY)
        End Get
    End Property

    Public ReadOnly Property TopRight() As MyTriPoint
        Get
            TopRight = New MyTriPoint(Right, mY)
        End Get
    End Property

    Public ReadOnly Property Centre() As MyTriPoint
        Get
            Centre = New MyTriPoint(mX + mWidth / 2, mY + mHeight / 2)
        End Get
    End Property

    ''' <summary>
    ''' Offset overloads move the origin only; the size is untouched.
    ''' </summary>
    Public Sub Offset(ByVal x As Double, ByVal y As Double)
        mX = mX + x
        mY = mY + y
    End Sub

    Public Sub Offset(ByVal Pt As PointF)
        mX = mX + Pt.X
        mY = mY + Pt.Y
    End Sub

    Public Sub Offset(ByVal Pt As MyTriPoint)
        mX = mX + Pt.X
        mY = mY + Pt.Y
    End Sub

    ''' <summary>
    ''' Grows the size from a fixed origin. No clamp is applied, so negative amounts can leave
    ''' negative dimensions.
    ''' </summary>
    Public Sub Inflate(ByVal x As Double, ByVal y As Double)
        mWidth = mWidth + x
        mHeight = mHeight + y
    End Sub

    ''' <summary>
    ''' Scales by factor r while keeping Right and Bottom fixed. For example, X=0 and Width=10 with
    ''' r=2 give X=-10 and Width=20, so Right stays at 10.
    ''' </summary>
    Public Sub Inflate(ByVal r As Double)
        mX = mX - (r - 1) * mWidth
        mY = mY - (r - 1) * mHeight
        mWidth = mWidth * r
        mHeight = mHeight * r
    End Sub

    Public Sub AddPoint(ByVal Pts As MyTriPointArray)
        For i = 0 To Pts.Count - 1
            AddPoint(Pts(i))
        Next
    End Sub

    ''' <summary>
    ''' Each point of the array passes through AddPoint(x, y) in order.
    ''' </summary>
    Public Sub AddPoint(ByVal Pt As MyTriPoint)
        AddPoint(Pt.X, Pt.Y)
    End Sub

    Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
        ' The first point after construction, Clear or a degenerate constructor gives a zero-size
        ' box at that point.
        If Not IsInit Then
            mX = x
            mY = y
            mWidth = 0
            mHeight = 0
            IsInit = True
        Else
            ' Extends only the side the point lies beyond. For example, after (3,4), adding (1,7)
            ' sets X=1, Width=2 (old Right 3 minus 1) and Height=3 (7 minus the old Bottom 4).
            If x < mX Then
                ' Right is read before mX changes, so the far edge is kept while the near edge
                ' moves out.
                mWidth = Right - x
                mX = x
            ElseIf x > Right Then
                mWidth = x - mX
            End If
            If y < mY Then
                mHeight = Bottom - y
                mY = y
            ElseIf y > Bottom Then
                mHeight = y - mY
            End If
        End If
    End Sub

    Public Sub Clear()
        mX = 0
        mY = 0
        mWidth = 0
        mHeight = 0
        IsInit = False
    End Sub

    Public Function Aire() As Double
        Aire = mWidth * mHeight
    End Function

    Public Function Perimetre() As Double
        Perimetre = 2 * (mWidth + mHeight)
    End Function

    Public Function ToRectangleF() As RectangleF
        ' Degenerate boxes map to the default RectangleF. The CSng conversion can lose precision
        ' for large coordinates.
        If mWidth > 0 And mHeight > 0 Then
            ToRectangleF = New RectangleF(CSng(mX), CSng(mY), CSng(mWidth), CSng(mHeight))
        Else
            ToRectangleF = New RectangleF
        End If
    End Function

    Public Function ToRectangle() As Rectangle
        If mWidth > 0 And mHeight > 0 Then
            ' CInt rounds each value on its own, so the resulting Right can differ from the
            ' rounded double Right.
            ToRectangle = New Rectangle(CInt(mX), CInt(mY), CInt(mWidth), CInt(mHeight))
        Else
            ToRectangle = New Rectangle
        End If
    End Function

    Public Function Contains(ByVal Pt As Point) As Boolean
        Return Contains(CDbl(Pt.X), CDbl(Pt.Y))
    End Function

    Public Function Contains(ByVal Pt As PointF) As Boolean
        Return Contains(CDbl(Pt.X), CDbl(Pt.Y))
    End Function

    Public Function Contains(ByVal Pt As MyTriPoint) As Boolean
        Return Contains(Pt.X, Pt.Y)
    End Function

    ''' <summary>
    ''' Containment is decided by the top-left and bottom-right corners alone, with edges inclusive.
    ''' Falling off the end returns the Boolean default, False.
    ''' </summary>
    Public Function Contains(ByVal R As MyRectangleF) As Boolean
        If Contains(R.X, R.Y) And Contains(R.Right, R.Bottom) Then Return True
    End Function

    Public Function Contains(ByVal R As RectangleF) As Boolean
        If Contains(CDbl(R.X), CDbl(R.Y)) And Contains(CDbl(R.Right), CDbl(R.Bottom)) Then Return True
    End Function

    Public Function Contains(ByVal R As Rectangle) As Boolean
        If Contains(CDbl(R.X), CDbl(R.Y)) And Contains(CDbl(R.Right), CDbl(R.Bottom)) Then Return True
    End Function

    Public Function Contains(ByVal x As Double, ByVal y As Double) As Boolean
        ' All four edges are inclusive, so a point on the border counts as inside. Otherwise the
        ' function returns False by default.
        If x <= Right And x >= Left And y <= Bottom And y >= Top Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' An overload rather than an override of Object.Equals. It compares the four stored values
    ''' exactly and ignores Row and IsInit.
    ''' </summary>
    Public Function Equals(ByVal R As MyRectangleF) As Boolean
        If mX.Equals(R.X) And mY.Equals(R.Y) And mWidth.Equals(R.Width) And mHeight.Equals(R.Height) Then
            Equals = True
        End If
    End Function

    Public Function IsEmpty() As Boolean
        ' Only exactly zero counts. Negative sizes left by Inflate, Intersect or Union are not
        ' reported as empty.
        If mWidth = 0 Or mHeight = 0 Then Return True
    End Function

    Public Function IntersectWith(ByVal R As Rectangle) As Boolean
        Dim H As Double
        Dim w As Double
        ' The overlap along each axis is the smaller far edge minus the larger near edge. Both
        ' must be strictly positive, so rectangles spanning [0,10] and [10,20] only touch and
        ' return False.
        w = Math.Min(R.Right, Right) - Math.Max(R.X, mX)
        H = Math.Min(R.Bottom, Bottom) - Math.Max(R.Y, mY)
        If H > 0 And w > 0 Then Return True
    End Function

    Public Function IntersectWith(ByVal R As RectangleF) As Boolean
        Dim H As Double
        Dim w As Double
        w = Math.Min(R.Right, Right) - Math.Max(R.X, mX)
        H = Math.Min(R.Bottom, Bottom) - Math.Max(R.Y, mY)
        If H > 0 And w > 0 Then Return True
    End Function

    Public Function IntersectWith(ByVal R As MyRectangleF) As Boolean
        Dim H As Double
        Dim w As Double
        w = Math.Min(R.Right, Right) - Math.Max(R.X, mX)
        H = Math.Min(R.Bottom, Bottom) - Math.Max(R.Y, mY)
        If H > 0 And w > 0 Then Return True
    End Function

    Public Function ToMyTripointArray() As MyTriPointArray
        ' Builds a closed ring of five points, top-left, top-right, bottom-right, bottom-left and
        ' back to top-left. The ring's bounds come from a fresh clone, so later changes to this
        ' rectangle do not reach the array.
        Dim Pts As New MyTriPointArray
        Pts.AddSansBounds(New MyTriPoint(Left, Top))
        Pts.AddSansBounds(New MyTriPoint(Right, Top))
        Pts.AddSansBounds(New MyTriPoint(Right, Bottom))
        Pts.AddSansBounds(New MyTriPoint(Left, Bottom))
        Pts.AddSansBounds(New MyTriPoint(Left, Top))
        Pts.Bounds = CType(Clone(), MyRectangleF)
        Return Pts
    End Function

    Public Overrides Function ToString() As String
        ToString = "X = " & mX.ToString & " ; Y = " & mY.ToString & " ; Width = " & mWidth.ToString & " ; Height = " & mHeight.ToString
    End Function

    Public Shared Function FromRectangleF(ByVal RF As RectangleF) As MyRectangleF
        FromRectangleF = New MyRectangleF(CDbl(RF.X), CDbl(RF.Y), CDbl(RF.Width), CDbl(RF.Height))
    End Function

    Public Shared Function Intersect(ByVal R1 As MyRectangleF, ByVal R2 As MyRectangleF) As MyRectangleF
        ' Goes through the four-argument constructor, so disjoint inputs collapse to size 0x0. For
        ' example, (0,0,5,5) with (10,10,5,5) gives origin (10,10), width 5-10=-5, which is then
        ' zeroed with IsInit False.
        Intersect = New MyRectangleF(Math.Max(R1.X, R2.X), Math.Max(R1.Y, R2.Y), Math.Min(R1.Right, R2.Right) - Math.Max(R1.X, R2.X), Math.Min(R1.Bottom, R2.Bottom) - Math.Max(R1.Y, R2.Y))
    End Function

    Public Sub Intersect(ByVal R As MyRectangleF)
        ' Width and height must be computed before mX and mY move, because Right and Bottom are
        ' derived from the current origin. This form does not clamp, so disjoint rectangles leave
        ' negative dimensions.
        mWidth = Math.Min(R.Right, Right) - Math.Max(R.X, mX)
        mHeight = Math.Min(R.Bottom, Bottom) - Math.Max(R.Y, mY)
        mY = Math.Max(R.Y, mY)
        mX = Math.Max(R.X, mX)
    End Sub

    Public Shared Function Union(ByVal R1 As MyRectangleF, ByVal R2 As MyRectangleF) As MyRectangleF
        ' The union spans from the smaller near edges to the larger far edges. It is built through
        ' the four-argument constructor, so a result with a non-positive extent is collapsed.
        Union = New MyRectangleF(Math.Min(R1.X, R2.X), Math.Min(R1.Y, R2.Y), Math.Max(R1.Right, R2.Right) - Math.Min(R1.X, R2.X), Math.Max(R1.Bottom, R2.Bottom) - Math.Min(R1.Y, R2.Y))
    End Function

    Public Sub Union(ByVal R As MyRectangleF)
        ' As in Intersect, the size uses the old Right and Bottom, so the origin is updated last.
        mWidth = Math.Max(R.Right, Right) - Math.Min(R.X, mX)
        mHeight = Math.Max(R.Bottom, Bottom) - Math.Min(R.Y, mY)
        mY = Math.Min(R.Y, mY)
        mX = Math.Min(R.X, mX)
    End Sub

#Region "Methodes Interface"

    ''' <summary>
    ''' Row is not copied, so the clone's Row is -1.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Retour As New MyRectangleF
        Retour.mX = mX
        Retour.mY = mY
        Retour.mWidth = mWidth
        Retour.mHeight = mHeight
        Retour.IsInit = IsInit
        Return Retour
    End Function

    ''' <summary>
    ''' Starts from the parameterless state, then hands this instance and the stored info to
    ''' MySerialiseur.SetValues to populate it.
    ''' </summary>
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        Me.New()
        Dim Obj As Object = Me
        MySerialiseur.SetValues(Obj, info)
    End Sub

    ''' <summary>
    ''' Filling the info is delegated to MySerialiseur.GetValues. The constructor above reads it
    ''' back through SetValues.
    ''' </summary>
    Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub

    Public Property Bounds() As MyRectangleF Implements IQuadObject.Bounds
        Get
            ' Returns this same instance, not a copy, so changes made through the returned value
            ' change this rectangle.
            Bounds = Me
        End Get
        Set(ByVal value As MyRectangleF)
            ' Copies the four values and marks the box initialised even when the incoming size is
            ' zero.
            mX = value.X
            mY = value.Y
            mWidth = value.Width
            mHeight = value.Height
            IsInit = True
        End Set
    End Property

    Public Event BoundsChanged As EventHandler Implements IQuadObject.BoundsChanged

    Public ReadOnly Property Row() As Integer Implements IQuadObject.Row
        Get
            Row = mRow
        End Get
    End Property

#End Region

End Class
End Namespace
