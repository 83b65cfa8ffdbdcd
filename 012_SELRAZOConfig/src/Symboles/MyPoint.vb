' Keeps a shape as a list of three-coordinate points (mOp) and turns it into a GDI+ path for
' drawing and hit-testing. Two points make a rectangle; more points make a polyline when mTension
' is 0, or a cardinal spline otherwise. Scaling, translating and removing points leave Center
' unchanged, and CalculCentre recomputes it, either when called directly or through the
' IsCalculeCentre flag of the Add methods. Clone copies the array through its own Clone, while
' CloneFromPCT rebuilds each point against a rectangle.
Imports System.Drawing.Drawing2D
Imports Selrazo.Config.Geometrie

Namespace Symboles
Public Class MyPoint
    Implements ICloneable, IDisposable
    Public mZone As String
    Public mTension As Single = 0 ' tension = 0 => GraphicsPath.AddLines
    Public mRapport As Single = 1
    Public mOp As MyTriPointArray ' tableau des points
    Public Center As New MyTriPoint ' centre
    Public IsExclude As Boolean = False
    ''' <summary>
    ''' Returns a new path that the caller must dispose. A bounding box under one unit wide or high
    ''' gives an empty path.
    ''' </summary>
    Public Function GetPath() As GraphicsPath
        If Me.GetBounds.Width < 1 Or Me.GetBounds.Height < 1 Then
            Return New GraphicsPath
        End If

        Dim P As New GraphicsPath
        If Me.mOp.Length = 2 Then
            ' Min and Abs accept either corner order: (10,5) and (2,9) give X 2, Y 5, width 8 and
            ' height 4.
            P.AddRectangle(New RectangleF(Math.Min(Me.mOp(0).X, Me.mOp(1).X), Math.Min(Me.mOp(0).Y, Me.mOp(1).Y), Math.Abs(Me.mOp(0).X - Me.mOp(1).X), Math.Abs(Me.mOp(0).Y - Me.mOp(1).Y)))
        Else
            If Me.mTension = 0 Then
                P.AddLines(Me.mOp.ToTableauPointf)
            Else
                P.AddCurve(Me.mOp.ToTableauPointf, Me.mTension)
            End If
        End If
        Return P
    End Function
    ''' <summary>
    ''' Disposes the path on both branches. When the point is outside, the function ends with the
    ''' Boolean default False.
    ''' </summary>
    Public Function IsOnObject(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim P As GraphicsPath = Me.GetPath
        If P.IsVisible(x, y) Then
            P.Dispose()
            Return True
        End If
        P.Dispose()
    End Function
    ''' <summary>
    ''' Scales the points as they currently stand, so calling it with 2 twice makes them four times
    ''' larger while mRapport holds 2. Center is not rescaled.
    ''' </summary>
    Public Sub ChangeRapport(ByVal R As Double)
        Me.mRapport = R
        For I As Integer = 0 To Me.mOp.Length - 1
            Me.mOp(I) = New MyTriPoint(Me.mOp(I).X * R, Me.mOp(I).Y * R, Me.mOp(I).Z * R)
        Next
    End Sub
    Public Sub Translate(ByVal x As Double, ByVal y As Double)
        For I As Integer = 0 To Me.mOp.Length - 1
            Me.mOp(I) = New MyTriPoint(Me.mOp(I).X + x, Me.mOp(I).Y + y, Me.mOp(I).Z)
        Next
    End Sub
    Public Sub Translate(ByVal x As Double, ByVal y As Double, ByVal z As Double)
        For I As Integer = 0 To Me.mOp.Length - 1
            Me.mOp(I) = New MyTriPoint(Me.mOp(I).X + x, Me.mOp(I).Y + y, Me.mOp(I).Z + z)
        Next
    End Sub
    Friend Function GetBoundsFromPCT(ByVal Bounds As MyRectangleF) As MyRectangleF
        If Me.mOp IsNot Nothing Then
            Return Me.mOp.GetBoundsFromPCT(Bounds)
        End If
        Return New MyRectangleF
    End Function
    ''' <summary>
    ''' Bounds are recomputed on every call, so the result reflects points added or replaced since
    ''' the last call.
    ''' </summary>
    Friend Function GetBounds() As MyRectangleF
        If Me.mOp IsNot Nothing Then
            Me.mOp.CalculBounds()
            Return Me.mOp.Bounds
        End If
        Return New MyRectangleF
    End Function
    Public Sub AddPointSansRedim(ByVal x As Double, ByVal y As Double, ByVal Index As Integer, ByVal IsCalculeCentre As Boolean)
        Me.AddPointSansRedim(New MyTriPoint(x, y), Index, IsCalculeCentre)
    End Sub
    Public Sub AddPointSansRedim(ByVal Pt As MyTriPoint, ByVal Index As Integer, ByVal IsCalculeCentre As Boolean)
        If Me.mOp Is Nothing Then Me.mOp = New MyTriPointArray
        Me.mOp.AddSansBounds(Pt)
        If IsCalculeCentre Then Me.CalculCentre()
    End Sub
    Public Sub AddPoint(ByVal x As Double, ByVal y As Double, ByVal IsCalculeCentre As Boolean)
        Me.AddPoint(New MyTriPoint(x, y), IsCalculeCentre)
    End Sub
    Public Sub AddPoint(ByVal Pt As MyTriPoint, ByVal IsCalculeCentre As Boolean)
        If Me.mOp Is Nothing Then Me.mOp = New MyTriPointArray
        Me.mOp.AddSansBounds(Pt)
        If IsCalculeCentre Then Me.CalculCentre()
    End Sub
    ''' <summary>
    ''' With no points, Center keeps its old value. Otherwise bounds are computed before the area
    ''' centroid, and Center is cloned from that centroid.
    ''' </summary>
    Friend Sub CalculCentre()
        If Me.mOp Is Nothing Then Exit Sub
        If Me.mOp.Length = 0 Then Exit Sub
        Me.mOp.CalculBounds()
        Me.mOp.CalculCentroidArea()
        Me.Center = CType(Me.mOp.Centroid.Clone, MyTriPoint)
    End Sub
    ''' <summary>
    ''' Finds the earlier point nearest to point StartIndex, which must be at least 1. The scan runs
    ''' downward, and ties keep the higher index because only a strictly smaller distance wins. With
    ''' (0,0),(3,4),(10,0),(6,0) and StartIndex 3, the distances are 4, 5 and 6, so MinD is 4 and
    ''' MinIndex is 2.
    ''' </summary>
    Public Sub MinDistance(ByVal StartIndex As Integer, ByRef MinD As Double, ByRef MinIndex As Integer)
        MinD = Me.Distance(Me.mOp(StartIndex), Me.mOp(StartIndex - 1))
        MinIndex = StartIndex - 1
        For i As Integer = StartIndex - 2 To 0 Step -1
            Dim d As Single = Distance(Me.mOp(StartIndex), Me.mOp(i))
            If d < MinD Then
                MinD = d
                MinIndex = i
            End If
        Next
    End Sub
    ''' <summary>
    ''' Planar distance that ignores Z. The squared sum is rounded to Single before the root is
    ''' taken.
    ''' </summary>
    Public Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
        Dim R As Single

        R = CSng(Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(R)
    End Function
    Public Sub Remove(ByVal Index As Integer)
        If Me.mOp Is Nothing Then Exit Sub
        If Index < Me.mOp.Length Then
            Me.mOp.RemoveAt(Index)
        End If
    End Sub
    ''' <summary>
    ''' Each point is mapped through GetPointFromPCT against Bounds. Center is copied from the
    ''' source, not taken from the newly computed centroid.
    ''' </summary>
    Friend Function CloneFromPCT(ByVal Bounds As MyRectangleF) As MyPoint
        Dim Temp As New MyPoint
        Temp.mZone = Me.mZone
        Temp.mTension = Me.mTension
        Temp.mRapport = Me.mRapport
        Temp.Center = Me.Center
        Temp.IsExclude = Me.IsExclude
        If Me.mOp IsNot Nothing Then
            For I As Integer = 0 To Me.mOp.Length - 1
                Temp.AddPoint(Me.mOp.Item(I).GetPointFromPCT(Bounds), False)
            Next
            Temp.mOp.CalculBounds()
            Temp.mOp.CalculCentroidArea()
        End If
        Return Temp
    End Function

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Temp As New MyPoint

        Temp.mZone = Me.mZone
        Temp.mTension = Me.mTension
        Temp.mRapport = Me.mRapport
        Temp.Center = Me.Center
        Temp.IsExclude = Me.IsExclude
        If Me.mOp IsNot Nothing Then
            Temp.mOp = CType(Me.mOp.Clone, MyTriPointArray)
        End If
        Return Temp
    End Function

    ''' <summary>
    ''' Empties and drops the array; the Add methods recreate it on their next call.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Me.mOp IsNot Nothing Then Me.mOp.Clear()
        Me.mOp = Nothing
    End Sub
End Class
End Namespace
