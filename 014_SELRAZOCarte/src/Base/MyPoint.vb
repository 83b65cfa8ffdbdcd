' Holds one map shape as an array of points, mOp, and turns it into GDI+ paths for drawing and hit
' testing. Points come in through AddPoint or AddPointSansRedim, which create the array on first
' use. Translate, ChangeRapport, Rotate and Projection then rewrite every point in place.
' GetBounds recomputes the bounds from the points on each call, and GetPath, GetDrawablePaths,
' IsOnObject and IsInclude all go through it, so a shape with no points or with a zero width or
' height gives an empty path. mTension chooses between straight segments and a spline wherever a
' path is built, and MySerialiseur handles serialization in both directions.
Imports System.Security
Imports System.Security.Permissions
Imports System.Runtime.Serialization
Imports Selrazo


Namespace Base

<System.Serializable()> _
<VBA(False)> _
Public Class MyPoint
    Implements ICloneable
    Implements IDisposable
    Implements ISerializable

    Public mZone As String
    ''' <summary>
    ''' Zero draws the points as straight segments; any other value is passed to
    ''' GraphicsPath.AddCurve as the spline tension.
    ''' </summary>
    Public mTension As Single = 0
    ''' <summary>
    ''' Holds only the factor of the last ChangeRapport call, not the product of all calls.
    ''' </summary>
    Public mRapport As Single = 1
    Public mOp As Parseur.GeoProjections.MyTriPointArray
    ''' <summary>
    ''' Read only by IsInclude: when both shapes carry this flag, inclusion is False.
    ''' </summary>
    Public IsExclude As Boolean = False

    Public Sub New()
    End Sub

    Public Property Center As Parseur.GeoProjections.MyTriPoint
        Get
            Return mOp.Centroid
        End Get
        Set(value As Parseur.GeoProjections.MyTriPoint)
            mOp.Centroid = value
        End Set
    End Property

    ''' <summary>
    ''' Widens R by 20 units on every side before testing, so R = (0, 0, 100, 50) becomes (-20, -20,
    ''' 140, 90).
    ''' </summary>
    Public Function GetDrawablePaths(R As Parseur.GeoProjections.MyRectangleF) As Drawing2D.GraphicsPath

        Dim B As Parseur.GeoProjections.MyRectangleF
        Dim Gp As Drawing2D.GraphicsPath

        B = GetBounds()
        Dim CB As New Parseur.GeoProjections.MyRectangleF(R.X - 20, R.Y - 20, R.Width + 40, R.Height + 40)

        If Not B.IntersectWith(CB) Then Return New Drawing2D.GraphicsPath

        ' The whole path is kept unless the shape is more than ten times the widened view in width
        ' or height. With a 140 × 90 view, a 1000 × 500 shape is drawn whole, while a 2000 × 500
        ' shape is clipped.
        If Not (B.Width > 10 * CB.Width) And Not (B.Height > 10 * CB.Height) Then
            Return GetPath()
        Else

            If CB.Contains(B) Then
                Return GetPath()                        'Plus rapide
            End If

            If CB.IntersectWith(B) Then


                ' Clips the points to the widened view. Each returned piece becomes its own closed
                ' figure, built with the same lines-or-curve choice as GetPath.
                Dim Ao As ArrayList = Parseur.GeoProjections.MyIntersection.IntersectArray(mOp, CB)
                Dim i As Integer
                Dim Op As Parseur.GeoProjections.MyTriPointArray

                Gp = New Drawing2D.GraphicsPath

                If Not Ao Is Nothing Then
                    For i = 0 To Ao.Count - 1
                        Op = Ao.Item(i)

                        If mTension = 0 Then
                            Gp.AddLines(Op.ToTableauPointf)
                        Else
                            Gp.AddCurve(Op.ToTableauPointf, mTension)
                        End If
                        Gp.CloseFigure()
                    Next

                End If
                Return Gp
            Else
                Return New Drawing2D.GraphicsPath
            End If
        End If

    End Function

    Public Function IsBoundsOK() As Boolean
        ' Each GetBounds call recomputes the bounds, so each test here walks the points again.
        If GetBounds.Width > 0 And GetBounds.Height > 0 Then Return True
        Return False
    End Function

    Public Function HasLowBounds() As Boolean
        If (GetBounds.Width < 1) Or (GetBounds.Height < 1) Then Return True
        Return False
    End Function

    Public Function GetLowBounds() As Double
        Return Math.Min(GetBounds.Width, GetBounds.Height)
    End Function

    Public Function GetPath() As Drawing2D.GraphicsPath

        ' This test also covers a shape whose mOp is Nothing, because GetBounds then returns an
        ' empty rectangle.
        If GetBounds.Width = 0 Or GetBounds.Height = 0 Then Return New Drawing2D.GraphicsPath
        Dim Gp As New Drawing2D.GraphicsPath
        Dim Pt1, Pt2 As Parseur.GeoProjections.MyTriPoint

        ' With exactly two points, they are treated as opposite corners of an axis-aligned
        ' rectangle: (5, 8) and (2, 3) give x 2, y 3, width 3, height 5.
        If (mOp.Length = 2) Then
            Pt1 = mOp(0) : Pt2 = mOp(1)
            Gp.AddRectangle(New System.Drawing.RectangleF(Math.Min(Pt1.X, Pt2.X), Math.Min(Pt1.Y, Pt2.Y), Math.Abs(Pt1.X - Pt2.X), Math.Abs(Pt1.Y - Pt2.Y)))
        ElseIf (mTension = 0) Then
            Gp.AddLines(mOp.ToTableauPointf)
        Else
            Gp.AddCurve(mOp.ToTableauPointf, mTension)
        End If


        Return Gp
    End Function


    ''' <summary>
    ''' Hit-tests against the filled interior of GetPath. Return Nothing in a Boolean function
    ''' yields False.
    ''' </summary>
    Public Function IsOnObject(x As Integer, y As Integer) As Boolean
        Dim g As Drawing2D.GraphicsPath = GetPath()
        If g.IsVisible(x, y) Then

            g.Dispose()
            Return True
        End If
        g.Dispose()
        Return Nothing
    End Function

    ''' <summary>
    ''' Scales every coordinate, Z included, about the origin, so repeated calls compound: R = 2
    ''' turns (3, 4, 1) into (6, 8, 2).
    ''' </summary>
    Public Sub ChangeRapport(R As Double)
        Dim i As Integer
        mRapport = R
        For i = 0 To mOp.Length - 1
            mOp(i) = New Parseur.GeoProjections.MyTriPoint(mOp(i).X * R, mOp(i).Y * R, mOp(i).Z * R)
        Next
    End Sub

    Public Sub Translate(x As Double, y As Double)
        Dim i As Integer

        For i = 0 To mOp.Length - 1
            mOp(i) = New Parseur.GeoProjections.MyTriPoint(mOp(i).X + x, mOp(i).Y + y, mOp(i).Z)
        Next

    End Sub

    Public Sub Translate(x As Double, y As Double, z As Double)
        Dim i As Integer

        For i = 0 To mOp.Length - 1
            mOp(i) = New Parseur.GeoProjections.MyTriPoint(mOp(i).X + x, mOp(i).Y + y, mOp(i).Z + z)
        Next

    End Sub


    ''' <summary>
    ''' The Integer overload works in a box starting at 0; only RetourneY uses Y, and Flip90 mirrors
    ''' each point's offsets from the box centre.
    ''' </summary>
    Public Sub Rotate(R As Fonctions.TypeRotation, X As Integer, Y As Integer, W As Integer, H As Integer)
        Dim i As Integer
        Dim IsO As Boolean

        ' Reflections reverse the winding. The point order is reversed afterwards so the clockwise
        ' sense matches what it was before.
        IsO = mOp.IsOrientedClockwise
        For i = 0 To mOp.Length - 1
            Select Case R
                Case Fonctions.TypeRotation.Flip90
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint((W / 2) + (mOp(i).Y - (H / 2)), (H / 2) + (mOp(i).X - (W / 2)), mOp(i).Z)
                Case Fonctions.TypeRotation.Flip180
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(W - (mOp(i).X), H - (mOp(i).Y), mOp(i).Z)
                Case Fonctions.TypeRotation.Flip270

                Case Fonctions.TypeRotation.ReflectionVerticale
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(mOp(i).X, H - (mOp(i).Y), mOp(i).Z)

                Case Fonctions.TypeRotation.ReflectionHorizontale
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(W - (mOp(i).X), mOp(i).Y, mOp(i).Z)

                Case Fonctions.TypeRotation.RetourneY
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(mOp(i).X, Y + H - (mOp(i).Y - Y), mOp(i).Z)

            End Select

        Next
        mOp.CalculBounds()
        If mOp.IsOrientedClockwise <> IsO Then
            mOp.Reverse()
        End If

    End Sub

    ''' <summary>
    ''' The same turns as the Integer overload, within the box X, Y, W, H (the map's extent, in map
    ''' units, which need not start at 0); bounds are not recalculated and the winding is not
    ''' restored.
    ''' </summary>
    Public Sub Rotate(R As Fonctions.TypeRotation, X As Double, Y As Double, W As Double, H As Double)
        Dim i As Integer

        For i = 0 To mOp.Length - 1
            Select Case R
                Case Fonctions.TypeRotation.Flip90
                    ' With X = 10, Y = 20, W = 100, H = 50, the centre is (60, 45), so the point
                    ' (30, 40) maps to (60 + (40 - 45), 45 + (30 - 60)) = (55, 15).
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(X + (W / 2) + (mOp(i).Y - (Y + H / 2)), Y + (H / 2) + (mOp(i).X - (X + W / 2)), mOp(i).Z)
                Case Fonctions.TypeRotation.Flip180
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(X + W - (mOp(i).X - X), Y + H - (mOp(i).Y - Y), mOp(i).Z)
                Case Fonctions.TypeRotation.Flip270

                Case Fonctions.TypeRotation.ReflectionVerticale
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(mOp(i).X, Y + H - (mOp(i).Y - Y), mOp(i).Z)

                Case Fonctions.TypeRotation.ReflectionHorizontale
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(X + W - (mOp(i).X - X), mOp(i).Y, mOp(i).Z)

                Case Fonctions.TypeRotation.RetourneY
                    mOp(i) = New Parseur.GeoProjections.MyTriPoint(mOp(i).X, Y + H - (mOp(i).Y - Y), mOp(i).Z)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Replaces each point with its transformed copy; the bounds are refreshed at the next
    ''' GetBounds call.
    ''' </summary>
    Public Sub Projection(P As Parseur.GeoProjections.MyProjectionTransform)
        Dim i As Integer

        For i = 0 To mOp.Length - 1
            mOp(i) = P.Transform(mOp(i))
        Next

    End Sub
    Friend Function GetBoundsFromPCT(Bounds As Parseur.GeoProjections.MyRectangleF) As Parseur.GeoProjections.MyRectangleF

        If Not mOp Is Nothing Then

            Return mOp.GetBoundsFromPCT(Bounds)
        Else
            Return New Parseur.GeoProjections.MyRectangleF
        End If
    End Function

    ''' <summary>
    ''' Recalculates the bounds before returning them, so callers never see bounds left stale by
    ''' in-place point edits.
    ''' </summary>
    Friend Function GetBounds() As Parseur.GeoProjections.MyRectangleF

        If Not mOp Is Nothing Then
            mOp.CalculBounds()
            Return mOp.Bounds
        Else
            Return New Parseur.GeoProjections.MyRectangleF
        End If
    End Function


    Public Function IsInclude(Pt As MyPoint) As Boolean
        Dim g As Drawing2D.GraphicsPath = GetPath()
        Dim g2 As Drawing2D.GraphicsPath
        Dim r As New Region(g)
        g.Dispose()
        g2 = Pt.GetPath()

        ' AndAlso skips the IsInclus region test when both shapes are excluded.
        IsInclude = ((Not IsExclude) Or (Not Pt.IsExclude)) AndAlso MyIntersection.IsInclus(r, g2)
        r.Dispose()
        g2.Dispose()

    End Function

    Public Sub AddPointSansRedim(x As Double, y As Double, Index As Integer, IsCalculeCentre As Boolean)
        AddPointSansRedim(New Parseur.GeoProjections.MyTriPoint(x, y), Index, IsCalculeCentre)
    End Sub

    ''' <summary>
    ''' When IsCalculeCentre is False, the bounds are left for the next GetBounds call to recompute.
    ''' </summary>
    Public Sub AddPointSansRedim(Pt As Parseur.GeoProjections.MyTriPoint, Index As Integer, IsCalculeCentre As Boolean)

        If mOp Is Nothing Then mOp = New Parseur.GeoProjections.MyTriPointArray

        mOp.AddSansBounds(Pt)
        If IsCalculeCentre Then
            Me.CalculCentre()
        End If


    End Sub

    Public Sub AddPoint(x As Double, y As Double, IsCalculeCentre As Boolean)
        Me.AddPoint(New Parseur.GeoProjections.MyTriPoint(x, y), IsCalculeCentre)
    End Sub

    Public Sub AddPoint(Pt As Parseur.GeoProjections.MyTriPoint, IsCalculeCentre As Boolean)

        If mOp Is Nothing Then mOp = New Parseur.GeoProjections.MyTriPointArray

        mOp.AddSansBounds(Pt)
        If IsCalculeCentre Then
            Me.CalculCentre()
        End If


    End Sub

    Friend Sub CalculCentre()
        If mOp Is Nothing Then Exit Sub
        If mOp.Length = 0 Then Exit Sub

        mOp.CalculBounds()
        ' Writing through Center stores the clone back as mOp's centroid.
        Center = mOp.Centroid.Clone
    End Sub


    ''' <summary>
    ''' Uses the area centroid rather than the plain centroid and converts it to real coordinates
    ''' through oP before storing it as the centre.
    ''' </summary>
    Friend Sub CalculCentreFromPtBox(oP As MyCartes)
        If mOp Is Nothing Then Exit Sub
        If mOp.Length = 0 Then Exit Sub
        mOp.CalculBounds()
        mOp.CalculCentroidArea()
        Center = oP.GetReelCoordonneesFromPTPBox(mOp.Centroid.X, mOp.Centroid.Y)

    End Sub

    ''' <summary>
    ''' Scans backwards from StartIndex - 1 to 0 for the earlier point nearest mOp(StartIndex);
    ''' StartIndex must be at least 1. With (0,0), (3,4), (1,1) and StartIndex 2, index 1 is 3.61
    ''' away and index 0 is 1.41 away, so MinIndex is 0. Ties keep the higher index.
    ''' </summary>
    Public Sub MinDistance(StartIndex As Integer, ByRef MinD As Double, ByRef MinIndex As Integer)

        Dim i As Integer
        Dim d As Single
        MinD = Distance(mOp(StartIndex), mOp(StartIndex - 1))
        MinIndex = StartIndex - 1
        For i = StartIndex - 2 To 0 Step -1
            d = Distance(mOp(StartIndex), mOp(i))
            If d < MinD Then
                MinD = d
                MinIndex = i
            End If

        Next

    End Sub
    Public Function Distance(Pt1 As Parseur.GeoProjections.MyTriPoint, Pt2 As Parseur.GeoProjections.MyTriPoint) As Double
        ' Planar distance only; Z is ignored, and the squared sum is held in a Single.
        Dim c As Single = (Pt1.X - Pt2.X) ^ 2 + (Pt1.Y - Pt2.Y) ^ 2


        Return Math.Sqrt(c)

    End Function

    Public Sub Remove(Index As Integer)
        If mOp Is Nothing Then Exit Sub
        ' An index at or past the end is ignored.
        If Index < mOp.Length Then mOp.RemoveAt(Index)

    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim c As New MyPoint
        c.mZone = mZone
        c.mTension = mTension
        c.mRapport = mRapport
        c.IsExclude = IsExclude

        ' A shape without points stays without points in the copy.
        If Not mOp Is Nothing Then
            c.mOp = mOp.Clone
            c.Center = Center
        End If

        Return c

    End Function

    Public Sub Dispose() Implements System.IDisposable.Dispose
        ' After this, GetBounds returns an empty rectangle and GetPath an empty path.
        If Not mOp Is Nothing Then mOp.Clear()
        mOp = Nothing
    End Sub


    Protected Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        ' Field defaults are applied first, then replaced by the stored values.
        Me.New()
        MySerialiseur.SetValues(Me, info)
    End Sub

    Public Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info)
    End Sub

End Class
End Namespace
