' Holds the state and geometry common to the symbol item classes: rotation, tension, identifiers,
' background, index and the point set. Each subclass supplies its own TypeItem, drawing and Clone.
' Translate, the Inflate overloads and the Position setter change Points.mOp and end by
' recalculating its bounds, so later reads of Bounds and Position see the new shape. Position
' reads the bounds centre. The Bounds setter is built on Inflate and scales about that centre. The
' subclasses' Draw overloads read Rotation, Tension, Back and Points from here.
Imports Selrazo.Config.Formats
Imports System.Xml.Linq
Imports System.Xml.XPath
Namespace Symboles


    <Serializable()> _
    Public MustInherit Class MySymboleItemFactory
        Implements ISymboleItem

        ''' <summary>
        ''' This is an angle in degrees. The drawing subclasses pass it to Graphics.RotateTransform
        ''' or Matrix.RotateAt, and zero means no rotation transform is applied.
        ''' </summary>
        Private mAngleRotation As Integer = 0
        ''' <summary>
        ''' The Flux item passes this value as the tension argument of DrawFleche.
        ''' </summary>
        Private mTension As Integer = 0
        Private mID As String
        Private mGroupe As String
        Private mBack As MyBackground = New MyBackground
        Private mIndex As Integer
        Private mPoints As MyPoint = New MyPoint
        Private mTypeItem As Formats.MIS.MyMIS.ShapesEnum = Formats.MIS.MyMIS.ShapesEnum.Polygon

        Public MustOverride ReadOnly Property TypeItem() As Formats.MIS.MyMIS.ShapesEnum Implements ISymboleItem.TypeItem
        Public MustOverride Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode) Implements ISymboleItem.Draw
        Public MustOverride Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF) Implements ISymboleItem.Draw
        Public MustOverride Sub Draw(ByVal g As Graphics) Implements ISymboleItem.Draw

        Public MustOverride Function Clone() As Object Implements ICloneable.Clone

        Public Sub New()
        End Sub
        Public Property Rotation() As Integer Implements ISymboleItem.Rotation
            Get
                Return mAngleRotation
            End Get
            Set(ByVal value As Integer)
                mAngleRotation = value
            End Set
        End Property
        Public Property Tension() As Integer Implements ISymboleItem.Tension
            Get
                Return mTension
            End Get
            Set(ByVal value As Integer)
                mTension = value
            End Set
        End Property
        Public Property ID As String Implements ISymboleItem.ID
            Get
                Return mID
            End Get
            Set(ByVal value As String)
                mID = value
            End Set
        End Property
        Public Property Groupe As String Implements ISymboleItem.Groupe
            Get
                Return mGroupe
            End Get
            Set(ByVal value As String)
                mGroupe = value
            End Set
        End Property
        Public Property Back() As MyBackground Implements ISymboleItem.Back
            Get
                Return mBack
            End Get
            Set(ByVal value As MyBackground)
                mBack = value
            End Set
        End Property
        Public Property Index() As Integer Implements ISymboleItem.Index
            Get
                Return mIndex
            End Get
            Set(ByVal value As Integer)
                mIndex = value
            End Set
        End Property
        Public Property Points() As MyPoint Implements ISymboleItem.Points
            Get
                Return mPoints
            End Get
            Set(ByVal value As MyPoint)
                mPoints = value
            End Set
        End Property

        Public Overridable Property Bounds() As MyRectangleF Implements ISymboleItem.Bounds
            Get
                ' The bounds are recalculated on each read, so the result follows the current
                ' points.
                If Me.Points Is Nothing = False Then
                    Me.Points.mOp.CalculBounds()
                    Dim B As MyRectangleF = Me.Points.mOp.Bounds
                    If B.Width > 0 And B.Height > 0 Then

                    Else

                        ' A horizontal or vertical Flux or PolyLine has one zero dimension, and
                        ' that dimension is set to 1. For example, the points (0,5) and (10,5)
                        ' give (0,5,10,0), which is returned as (0,5,10,1). Other types, or a box
                        ' below 1 in both dimensions, are returned unchanged.
                        If (Me.TypeItem = Formats.MIS.MyMIS.ShapesEnum.Flux Or Me.TypeItem = Formats.MIS.MyMIS.ShapesEnum.PolyLine) AndAlso (B.Width >= 1 Or B.Height >= 1) Then
                            If B.Width = 0 Then B = New MyRectangleF(B.X, B.Y, 1, B.Height) Else B = New MyRectangleF(B.X, B.Y, B.Width, 1)
                        End If
                    End If
                    Return B
                Else
                    ' Returns Nothing when there is no point set, which Position checks for.
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As MyRectangleF)
                If Me.Points Is Nothing = False Then
                    Dim B As MyRectangleF = Me.Points.mOp.Bounds
                    ' The smaller ratio keeps the proportions so the shape fits inside Value. For
                    ' example, a 100x50 box set to 50x50 gives min(0.5, 1) = 0.5 and becomes
                    ' 50x25. Only Value's size is used: scaling is about the current centre, so
                    ' Value's X and Y do not move the item. The bounds used are the last
                    ' calculated ones, and they need non-zero width and height.
                    Dim R As Double = Math.Min(Value.Width / B.Width, Value.Height / B.Height)
                    Me.Inflate(R)
                End If
            End Set
        End Property
        Public Property Position As MyTriPoint Implements ISymboleItem.Position
            Get
                If Me.Bounds Is Nothing = False Then
                    ' Position is the centre of the bounds, not the centroid.
                    Return Me.Bounds.Centre
                End If
                Return Nothing
            End Get
            Set(value As MyTriPoint)
                If Me.Bounds Is Nothing = False Then
                    Dim OldPos As MyTriPoint = Me.Bounds.Centre
                    ' Every point moves by the offset between the new and old centres, so the size
                    ' is kept. For example, moving a centre from (5,5) to (15,0) adds (10,-5) to
                    ' each point.
                    Dim dX As Double = value.X - OldPos.X
                    Dim dY As Double = value.Y - OldPos.Y
                    Dim i As Integer
                    For i = 0 To Me.Points.mOp.Count - 1
                        Me.Points.mOp(i) = New MyTriPoint(Me.Points.mOp(i).X + dX, _
                                                          Me.Points.mOp(i).Y + dY)
                    Next
                    ' Both bounds and centroid are refreshed because every point was replaced.
                    Me.Points.mOp.CalculBounds()
                    Me.Points.mOp.CalculCentroidArea()
                End If
            End Set
        End Property
        ''' <summary>
        ''' Scales about the centre of freshly recalculated bounds. This overload needs at least two
        ''' points, while the overload below accepts one.
        ''' </summary>
        Public Sub Inflate(ByVal R As Double) Implements ISymboleItem.Inflate
            If Me.Points Is Nothing = True Then Exit Sub
            If Me.Points.mOp Is Nothing = True Then Exit Sub
            If Me.Points.mOp.Count <= 1 Then Exit Sub
            Me.Points.mOp.CalculBounds()
            Dim C As MyTriPoint = Me.Points.mOp.Bounds.Centre
            Me.Inflate(R, C)
        End Sub
        Public Sub Inflate(ByVal R As Double, ByVal Centre As MyTriPoint) Implements ISymboleItem.Inflate
            If Me.Points Is Nothing = True Then Exit Sub
            If Me.Points.mOp Is Nothing = True Then Exit Sub
            If Me.Points.mOp.Count < 1 Then Exit Sub

            Dim i As Integer
            For i = 0 To Me.Points.mOp.Count - 1
                ' Each point's offset from Centre is multiplied by R. For example, with Centre
                ' (10,10) and R = 2, the point (20,10) becomes (30,10). An R between 0 and 1
                ' shrinks the shape, and a negative R also mirrors it through Centre.
                Me.Points.mOp(i) = New MyTriPoint(Centre.X + R * (Me.Points.mOp(i).X - Centre.X), _
                                                  Centre.Y + R * (Me.Points.mOp(i).Y - Centre.Y))
            Next
            Me.Points.mOp.CalculBounds()
        End Sub
        ''' <summary>
        ''' Maps the points from the current bounds onto R with the same formula the Draw overloads
        ''' use. The shape fills R exactly and does not keep its proportions. The current bounds
        ''' must have non-zero width and height.
        ''' </summary>
        Public Sub Inflate(ByVal R As MyRectangleF) Implements ISymboleItem.Inflate
            If Me.Points Is Nothing = True Then Exit Sub
            If Me.Points.mOp Is Nothing = True Then Exit Sub
            If Me.Points.mOp.Count <= 1 Then Exit Sub

            Dim B As MyRectangleF = Me.Points.mOp.Bounds
            Dim i As Integer
            For i = 0 To Me.Points.mOp.Count - 1
                Dim P As MyTriPoint = Me.Points.mOp(i)
                Me.Points.mOp(i) = New MyTriPoint(R.X + (P.X - B.X) * R.Width / B.Width, _
                                                  R.Y + (P.Y - B.Y) * R.Height / B.Height)
            Next
            Me.Points.mOp.CalculBounds()

        End Sub
        ''' <summary>
        ''' Shifts every point by (x, y), then refreshes bounds and centroid so that Bounds,
        ''' Position and hit tests follow the move.
        ''' </summary>
        Public Sub Translate(ByVal x As Integer, ByVal y As Integer) Implements ISymboleItem.Translate
            If Me.Points Is Nothing = True Then Exit Sub
            If Me.Points.mOp Is Nothing = True Then Exit Sub
            If Me.Points.mOp.Count < 1 Then Exit Sub
            Me.Points.mOp.CalculCentroidArea()

            Dim C As MyTriPoint = Me.Points.mOp.Centroid
            Dim i As Integer
            For i = 0 To Me.Points.mOp.Count - 1
                Me.Points.mOp(i) = New MyTriPoint(Me.Points.mOp(i).X + x, _
                                                  Me.Points.mOp(i).Y + y)
            Next

            Me.Points.mOp.CalculBounds()
            Me.Points.mOp.CalculCentroidArea()
        End Sub
        ''' <summary>
        ''' The hit test is delegated to the point array's IsVisible, and a missing point set gives
        ''' False.
        ''' </summary>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ISymboleItem.IsOnItem
            If Me.Points Is Nothing = True Then Return False
            If Me.Points.mOp Is Nothing = True Then Return False
            Return Me.Points.mOp.IsVisible(x, y)
        End Function
    End Class
End Namespace
