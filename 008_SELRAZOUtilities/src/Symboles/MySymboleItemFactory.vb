Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Geometrie
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Formats.MIS
Imports System.Runtime.Serialization
Imports Selrazo.Utilities.Serialisation

Namespace Symboles
    ''' <summary>
    ''' Base for symbol items. It holds the geometry in Points.mOp and the style in Back. Subclasses
    ''' supply TypeItem, Draw, Clone and SetProprietes.
    ''' </summary>
    <Serializable()> _
    Public MustInherit Class MySymboleItemFactory : Implements ISymboleItem, ISerializable

#Region "Membres"
        ''' <summary>
        ''' Degrees, passed to Graphics.RotateTransform by the ellipse. 0 skips the transform.
        ''' </summary>
        Private mAngleRotation As Integer = 0
        Private mTension As Integer = 0
        Private mID As String
        Private mGroupe As String
        Private mBack As New MyBackground
        Private mIndex As Integer
        Private mPoints As New MyPoint
#End Region

#Region "Propriétés"

        Public MustOverride ReadOnly Property TypeItem As MyMIS.ShapesEnum Implements ISymboleItem.TypeItem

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

        Public Property ID() As String Implements ISymboleItem.ID
            Get
                Return mID
            End Get
            Set(ByVal value As String)
                mID = value
            End Set
        End Property

        Public Property Groupe() As String Implements ISymboleItem.Groupe
            Get
                Return mGroupe
            End Get
            Set(ByVal value As String)
                mGroupe = value
            End Set
        End Property

        'Fill, Bord et Fleches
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

        Public Overridable Property Bounds As MyRectangleF Implements ISymboleItem.Bounds
            Get
                Dim R As MyRectangleF
                If Points IsNot Nothing Then
                    Points.mOp.CalculBounds()
                    R = Points.mOp.Bounds
                    ' A horizontal or vertical Flux or PolyLine has a zero-size side. It is given
                    ' a thickness of 1 so the bounds is not empty. For example, a line from (10,5)
                    ' to (40,5) gives 30x0, which becomes 30x1. Lines shorter than 1 are left as
                    ' they are.
                    If Not (R.Width > 0 And R.Height > 0) _
                        AndAlso (TypeItem = MyMIS.ShapesEnum.Flux Or TypeItem = MyMIS.ShapesEnum.PolyLine) AndAlso (R.Width >= 1 Or R.Height >= 1) Then
                        'Élargit la zone de clic pour les lignes
                        If R.Width = 0 Then
                            R = New MyRectangleF(R.X, R.Y, 1, R.Height)
                        Else
                            R = New MyRectangleF(R.X, R.Y, R.Width, 1)
                        End If
                    End If
                    Return R
                End If
                ' Nothing when there are no points. Position relies on this.
                Return Nothing
            End Get
            Set(ByVal Rn As MyRectangleF)
                If Points IsNot Nothing Then
                    Dim R As MyRectangleF = Points.mOp.Bounds 'Récupère l'ensemble du bounds
                    ' Scales uniformly by the smaller ratio, so the aspect is kept and the result
                    ' fits inside Rn. The item stays on its current centre and does not move to
                    ' Rn's location. For example, 100x50 into 200x200 gives a zoom of 2 and a size
                    ' of 200x100.
                    Dim Zoom As Double = Math.Min(Rn.Width / R.Width, Rn.Height / R.Height)
                    Inflate(Zoom)
                End If
            End Set
        End Property

        ''' <summary> Position de l'Item dans le plan </summary>
        ''' <remarks> Récupère les coordonnées du centre du bounds </remarks>
        Public Property Position() As MyTriPoint Implements ISymboleItem.Position
            Get
                ' The getter returns Nothing when Bounds is Nothing.
                If Bounds IsNot Nothing Then
                    Dim R As MyTriPoint = Bounds.Centre
                    Return R
                End If
            End Get
            Set(ByVal value As MyTriPoint)
                'Transforme la propriété then centre en changement de coordonnées de l'Item
                If Bounds IsNot Nothing Then
                    Dim R As MyTriPoint = Bounds.Centre
                    ' Moves by the offset from the current centre, so the new centre lands on
                    ' value.
                    Dim R1 As New MyTriPoint(value.X - R.X, value.Y - R.Y)
                    Translate(R1.X, R1.Y)
                End If
            End Set
        End Property

#End Region
#Region "Méthodes"

        ''' <summary> Renvoie un clone de l'Item </summary>
        ''' <returns></returns>
        ''' <remarks> Implémenté selon le type de l'Item </remarks>
        Public MustOverride Function Clone() As Object Implements ICloneable.Clone

        ''' <summary> Agrandit la taille de l'Item selon le ratio R </summary>
        ''' <param name="R"></param>
        ''' <remarks> Calcul effectués ; Changement de coordonnées de la structure </remarks>
        Public Sub Inflate(ByVal R As Double) Implements ISymboleItem.Inflate
            If Points Is Nothing Then Exit Sub
            If Points.mOp Is Nothing Then Exit Sub
            ' A single point has no extent to scale about its own centre, so nothing is done.
            If Points.mOp.Count <= 1 Then Exit Sub
            Points.mOp.CalculBounds()
            ' Scales about the bounds centre so the centre stays put. For example, points 0 and 10
            ' with R = 2 have centre 5 and become -5 and 15.
            Dim C As MyTriPoint = Points.mOp.Bounds.Centre
            Me.Inflate(R, C)
        End Sub

        ''' <summary> Agrandit la taille de l'Item selon le ratio R par rapport à un centre C </summary>
        ''' <param name="R"></param>
        ''' <param name="Centre"></param>
        ''' <remarks> Calcul effectués ; Changement de coordonnées de la structure </remarks>
        Public Sub Inflate(ByVal R As Double, ByVal Centre As MyTriPoint) Implements ISymboleItem.Inflate
            If Points Is Nothing Then Exit Sub
            If Points.mOp Is Nothing Then Exit Sub
            ' With an explicit centre, even one point can move.
            If Points.mOp.Count < 1 Then Exit Sub
            For j As Integer = 0 To Points.mOp.Count - 1
                ' Each point ends R times as far from Centre. R below 1 shrinks the item, and a
                ' negative R mirrors it through Centre.
                Points.mOp(j) = New MyTriPoint(Centre.X + R * (Points.mOp(j).X - Centre.X), Centre.Y + R * (Points.mOp(j).Y - Centre.Y))
            Next j
            Points.mOp.CalculBounds()
        End Sub

        ''' <summary> Agrandit la taille de l'Item selon le rectangle R </summary>
        ''' <param name="R"></param>
        ''' <remarks> Calcul effectués ; Changement de coordonnées de la structure </remarks>
        Public Sub Inflate(ByVal R As MyRectangleF) Implements ISymboleItem.Inflate
            If Points Is Nothing Then Exit Sub
            If Points.mOp Is Nothing Then Exit Sub
            If Points.mOp.Count <= 1 Then Exit Sub
            ' Maps the current bounds onto R on each axis, so the aspect is not kept. For example,
            ' R0 (0,0,10,10) onto R (100,100,20,40) sends (5,5) to (110,120). R0 must have a
            ' nonzero width and height.
            Dim R0 As MyRectangleF = Points.mOp.Bounds
            Dim P As MyTriPoint
            For j As Integer = 0 To Points.mOp.Count - 1
                P = Points.mOp(j)
                Points.mOp(j) = New MyTriPoint( _
                    R.X + (P.X - R0.X) * R.Width / R0.Width, _
                    R.Y + (P.Y - R0.Y) * R.Height / R0.Height)
            Next
            Points.mOp.CalculBounds()
        End Sub

        ''' <summary> Translation de la géométrie de l'Item selon x et y </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <remarks> Calcul effectués ; Changement de coordonnées de la structure </remarks>
        Public Sub Translate(ByVal x As Integer, ByVal y As Integer) Implements ISymboleItem.Translate
            If Points Is Nothing Then Exit Sub
            If Points.mOp Is Nothing Then Exit Sub
            If Points.mOp.Count < 1 Then Exit Sub
            Points.mOp.CalculCentroidArea()
            Dim C As MyTriPoint = Points.mOp.Centroid
            For j As Integer = 0 To Points.mOp.Count - 1
                Points.mOp(j) = New MyTriPoint(Points.mOp(j).X + x, Points.mOp(j).Y + y)
            Next j
            ' Bounds and centroid are recomputed after the move so that Bounds, Position and hit
            ' tests see the new place.
            Points.mOp.CalculBounds() 'Calcul le Bounds
            Points.mOp.CalculCentroidArea()
        End Sub

        ''' <summary> Vrai si le point (x,y) est sur l'item </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ISymboleItem.IsOnItem
            If Points IsNot Nothing Then
                If Points.mOp IsNot Nothing Then
                    ' Hit testing is delegated to the point list. Returns False when there are no
                    ' points.
                    Return Points.mOp.IsVisible(x, y)
                End If
            End If
        End Function

#End Region
#Region "Constructeur"

        Public Sub New()
        End Sub

        Public MustOverride Overloads Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As Drawing2D.SmoothingMode) Implements ISymboleItem.Draw
        Public MustOverride Overloads Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF) Implements ISymboleItem.Draw
        Public MustOverride Overloads Sub Draw(ByVal g As Graphics) Implements ISymboleItem.Draw

        Public MustOverride Function SetProprietes() As Boolean Implements ISymboleItem.SetProprietes

#End Region

#Region "Serialization"
        ''' <summary> Constructeur après désérialisation </summary>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            Dim t As Type = Me.GetType
            Dim FIc As Reflection.FieldInfo
            ' Reads only the fields GetMembresBaseType lists; each subclass restores its own
            ' through GetMembres. A missing name makes GetValue throw, and the empty Catch leaves
            ' the field at its initial value, such as 0 rotation or a new MyBackground.
            Dim L As ArrayList = MySerialiseur.GetMembresBaseType(t)
            For Each FIc In L
                Try
                    FIc.SetValue(Me, info.GetValue(FIc.Name, FIc.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary> Serialisation des données </summary>
        ''' <remarks></remarks>
        Public Overridable Overloads Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) _
            Implements ISerializable.GetObjectData
            Dim t As Type = Me.GetType
            Dim FIc As Reflection.FieldInfo
            Dim L As ArrayList = MySerialiseur.GetMembresBaseType(t)
            For Each FIc In L
                ' Names written here must match those the constructor reads, and each value must
                ' itself be serializable.
                info.AddValue(FIc.Name, FIc.GetValue(Me))
            Next
        End Sub

#End Region


    End Class
End Namespace
