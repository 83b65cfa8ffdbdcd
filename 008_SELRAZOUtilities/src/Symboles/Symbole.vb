' Defines two drawable symbol items that share the base item's Points, Back, Rotation and Index
' state: a polyline drawn with its border pen, and a text label anchored at its first point. Each
' item has three Draw overloads. Two of them map stored coordinates from a source rectangle RF
' into a target rectangle R; the third draws in stored coordinates. Rotation works the same way in
' every case: translate the graphics to the shape's bounds centre, rotate, draw the points
' re-expressed relative to that centre, then restore the saved graphics state. Both items
' serialise their own fields by reflection after the base data.
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Dessin

Namespace Symboles
<Serializable()> _
Public Class MySymboleItemReseau
    Inherits MySymboleItemFactory

#Region "Contructeur"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

    Public Overrides ReadOnly Property TypeItem() As Utilities.Formats.MIS.MyMIS.ShapesEnum
        Get
            Return Utilities.Formats.MIS.MyMIS.ShapesEnum.PolyLine
        End Get
    End Property

    ''' <summary>
    ''' Drawing needs at least two points. Each point is mapped linearly from RF to R as x' = R.X +
    ''' (x - RF.X) * R.Width / RF.Width. With RF.X 0, RF.Width 100, R.X 10 and R.Width 200, a point
    ''' at x 50 lands at 110; y works the same way. The copy is filled without per-add bound
    ''' updates, and its bounds are computed once afterwards.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As Drawing2D.SmoothingMode)
        If Points.mOp.Count > 1 Then
            Dim Tp As New MyTriPointArray
            For i = 0 To Points.mOp.Count - 1
                Tp.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
            Next
            Tp.CalculBounds()
            g.SmoothingMode = S
            If Rotation <> 0 Then
                ' Saving the state lets Restore undo the translate and rotate, so later drawing on
                ' g is not left rotated. The copied points are shifted by the bounds centre after
                ' translating to that centre, which makes the polyline turn about its own centre
                ' rather than about the graphics origin.
                Dim gs As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(Tp.Bounds.Centre.X, Tp.Bounds.Centre.Y)
                g.RotateTransform(Rotation)
                For i = 0 To Points.mOp.Count - 1
                    Tp(i).X -= Tp.Bounds.Centre.X
                    Tp(i).Y -= Tp.Bounds.Centre.Y
                Next
                Back.Bord.Draw(g, Tp.ToTableauPointf, Tension, False)
                g.Restore(gs)
            Else
                Back.Bord.Draw(g, Tp.ToTableauPointf, Tension, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the same mapping and rotation as the overload above, but always with anti-aliasing
    ''' instead of a caller-chosen smoothing mode.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
        If Points.mOp.Count > 1 Then
            Dim Tp As New MyTriPointArray
            For i = 0 To Points.mOp.Count - 1
                Tp.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
            Next
            Tp.CalculBounds()
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If Rotation <> 0 Then
                Dim gs As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(Tp.Bounds.Centre.X, Tp.Bounds.Centre.Y)
                g.RotateTransform(Rotation)
                For i = 0 To Points.mOp.Count - 1
                    Tp(i).X -= Tp.Bounds.Centre.X
                    Tp(i).Y -= Tp.Bounds.Centre.Y
                Next
                Back.Bord.Draw(g, Tp.ToTableauPointf, Tension, False)
                g.Restore(gs)
            Else
                Back.Bord.Draw(g, Tp.ToTableauPointf, Tension, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws in stored coordinates. Only the rotated path copies the points through Clone, so
    ''' re-centring them leaves the stored points unchanged; the unrotated path passes the stored
    ''' points directly.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        If Points.mOp.Count > 1 Then
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            If Rotation <> 0 Then
                Dim Tp As New MyTriPointArray
                For i = 0 To Points.mOp.Count - 1
                    Tp.AddSansBounds(Points.mOp(i).Clone)
                Next
                Tp.CalculBounds()

                Dim gs As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(Tp.Bounds.Centre.X, Tp.Bounds.Centre.Y)
                g.RotateTransform(Rotation)
                For i = 0 To Points.mOp.Count - 1
                    Tp(i).X -= Tp.Bounds.Centre.X
                    Tp(i).Y -= Tp.Bounds.Centre.Y
                Next
                Tp.CalculBounds()
                Back.Bord.Draw(g, Tp.ToTableauPointf, Tension, False)
                g.Restore(gs)
            Else
                Back.Bord.Draw(g, Points.mOp.ToTableauPointf, Tension, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Delegates to the border's SetBordureSimple and returns its result unchanged.
    ''' </summary>
    Public Overrides Function SetProprietes() As Boolean
        'Gestion des propriétés du symbole...
        If Back.Bord.SetBordureSimple Then Return True
        Return False
    End Function

#Region "Serialisation"
    ''' <summary>
    ''' Base fields are restored first. Then each field that MySerialiseur.GetMembres lists for the
    ''' runtime type is read by its name. A field that is absent or cannot be converted is skipped
    ''' by the empty Catch and keeps its current value.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        Dim tt As Type = Me.GetType
        Dim m As ArrayList = MySerialiseur.GetMembres(tt)
        For Each f As Reflection.FieldInfo In m
            Try
                f.SetValue(Me, info.GetValue(f.Name, f.FieldType))
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Mirrors the deserialisation constructor: base data goes first, then every GetMembres field
    ''' is stored under its own name, so the names written here are the ones read back.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        Dim tt As Type = Me.GetType
        Dim m As ArrayList = MySerialiseur.GetMembres(tt)
        For Each f As Reflection.FieldInfo In m
            info.AddValue(f.Name, f.GetValue(Me))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Background and points are copied through their Clone methods; Index, Rotation and Tension
    ''' are copied as values.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim R As New MySymboleItemReseau
        R.Back = CType(Me.Back.Clone, MyBackground)
        R.Points = CType(Me.Points.Clone, MyPoint)
        R.Index = Me.Index
        R.Rotation = Me.Rotation
        R.Tension = Me.Tension
        Return R
    End Function


End Class
<Serializable()> _
Public Class MySymboleItemTexte
    Inherits MySymboleItemFactory

#Region "Attributes"
    ''' <summary>
    ''' The title holds the label's text, font, colour and position; Draw(g) temporarily moves it to
    ''' the first point.
    ''' </summary>
    Private mText As New Titres.MyTitre
#End Region

#Region "Constructeur"
    ''' <summary>
    ''' A new label starts with no border, no fill and black text.
    ''' </summary>
    Public Sub New()
        mText.Back.Bord.IsBord = False
        mText.Back.Interieur.IsBack = False
        mText.ForeColor = Color.Black
    End Sub
#End Region

    Public Overrides ReadOnly Property TypeItem() As Utilities.Formats.MIS.MyMIS.ShapesEnum
        Get
            Return Utilities.Formats.MIS.MyMIS.ShapesEnum.Texte
        End Get
    End Property

#Region "Properties"
    ''' <summary>
    ''' Renvoie Le texte ou affecte un texte...
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Texte() As Titres.MyTitre
        Get
            Return mText
        End Get
        Set(ByVal Value As Titres.MyTitre)
            mText = Value
        End Set
    End Property

    ''' <summary>
    ''' The size comes from the title's own bounds, not from Points; Points only has to be non-null
    ''' for a rectangle to be returned. The setter ignores its value.
    ''' </summary>
    Public Overrides Property Bounds() As MyRectangleF
        Get
            If Points IsNot Nothing Then
                Dim RF As Rectangle = Me.Texte.GetBounds
                Return New MyRectangleF(RF.X, RF.Y, RF.Width, RF.Height)
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As MyRectangleF)

        End Set
    End Property

    ''' <summary>
    ''' Measures the title with g, shifts the rectangle back by half its width and height so it is
    ''' centred on its origin, then moves it to the first point. For example, a 40 by 10 measurement
    ''' at 0,0 becomes -20,-5, and a first point at 100,50 puts it at 80,45.
    ''' </summary>
    Public Overloads Property Bounds(ByVal g As Drawing.Graphics) As MyRectangleF
        Get
            If Points IsNot Nothing Then
                Dim RF As Rectangle = Me.Texte.GetBounds(g)
                Dim R As New MyRectangleF(RF.X - RF.Width / 2.0, RF.Y - RF.Height / 2.0, RF.Width, RF.Height)
                If Points IsNot Nothing AndAlso Points.mOp IsNot Nothing AndAlso Points.mOp.Count > 0 Then
                    R.Offset(CType(Me.Points.mOp(0), MyTriPoint))
                End If
                Return R
            Else
                Return Nothing
            End If
        End Get
        Set(ByVal Value As MyRectangleF)

        End Set
    End Property

#End Region

#Region "Dessin"
    ''' <summary>
    ''' Only the first point is used, mapped from RF to R. Drawing works on a clone of the title, so
    ''' the stored font and position stay as they are. The font size is scaled by the smaller axis
    ''' ratio: with R 200 by 100 and RF 100 by 100 the factor is min(2, 1) = 1. Any exception while
    ''' building the font or drawing is swallowed.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As Drawing2D.SmoothingMode)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub
        If Points.mOp.Count > 0 Then
            Dim Tp As New MyTriPointArray
            Tp.Add(New MyTriPoint(R.X + (Points.mOp(0).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))
            Dim kt As Titres.MyTitre = CType(Me.mText.Clone, Titres.MyTitre)
            Dim Pt As New Point(mText.Position.X, mText.Position.Y)
            kt.Position = Point.Round(Tp.Item(0).ToPointF)
            Try
                Dim Coef As Double = Math.Min(R.Width / RF.Width, R.Height / RF.Height)
                kt.F = New Drawing.Font(kt.F.FontFamily, CSng(kt.F.Size * Coef), kt.F.Style)
                kt.Draw(g)
            Catch ex As Exception

            End Try
            kt.Position = Pt

        End If
    End Sub
    ''' <summary>
    ''' Same as the overload above, but without a smoothing parameter.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub
        If Points.mOp.Count > 0 Then
            Dim Tp As New MyTriPointArray
            Tp.Add(New MyTriPoint(R.X + (Points.mOp(0).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))

            Dim kt As Titres.MyTitre = CType(Me.mText.Clone, Titres.MyTitre)
            Dim Pt As New Point(mText.Position.X, mText.Position.Y)
            kt.Position = Point.Round(Tp.Item(0).ToPointF)
            Try
                Dim Coef As Double = Math.Min(R.Width / RF.Width, R.Height / RF.Height)
                kt.F = New Drawing.Font(kt.F.FontFamily, CSng(kt.F.Size * Coef), kt.F.Style)
                kt.Draw(g)
            Catch ex As Exception

            End Try
            kt.Position = Pt

        End If
    End Sub

    ''' <summary>
    ''' Draws the stored title itself. Its position is set to the first point for the call and then
    ''' put back. With an empty point list the title is drawn at its own position.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Drawing.Graphics)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub
        If Points.mOp.Count > 0 Then
            Dim Pt As New Point(mText.Position.X, mText.Position.Y)
            Dim mP As MyTriPoint = New MyTriPoint(Points.mOp(0).X, Points.mOp(0).Y)
            mText.Position = Point.Round(mP.ToPointF)
            mText.Draw(g)
            mText.Position = Pt
        Else
            mText.Draw(g)
        End If
    End Sub
#End Region

    Public Overrides Function SetProprietes() As Boolean
        If Texte.SetProprietes Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Scales every point about the first point by factor R, and scales the font size by the same
    ''' factor. For example, with the first point at 0,0 and R 2, a point at 10,4 moves to 20,8. The
    ''' first point stays fixed because its offset from itself is zero.
    ''' </summary>
    Public Sub Inflate(ByVal R As Double)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub
        If Points.mOp.Count < 1 Then Exit Sub
        For i = 0 To Points.mOp.Count - 1
            Points.mOp(i) = New MyTriPoint(Points.mOp(0).X + R * (Points.mOp(i).X - Points.mOp(0).X), Points.mOp(0).Y + R * (Points.mOp(i).Y - Points.mOp(0).Y))
        Next
        If mText IsNot Nothing Then
            mText.F = New Drawing.Font(mText.F.FontFamily, CSng(mText.F.Size * R), mText.F.Style)
        End If
    End Sub

#Region "Serialisation"
    ''' <summary>
    ''' Uses the same reflective restore as the polyline item. The parameterless constructor body
    ''' does not run here, so mText starts as the plain title from its field initializer until a
    ''' stored value replaces it.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
        Dim tt As Type = Me.GetType
        Dim m As ArrayList = MySerialiseur.GetMembres(tt)
        For Each f As Reflection.FieldInfo In m
            Try
                f.SetValue(Me, info.GetValue(f.Name, f.FieldType))
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Writes the base data, then each GetMembres field under its name, matching the constructor
    ''' above.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
        Dim tt As Type = Me.GetType
        Dim m As ArrayList = MySerialiseur.GetMembres(tt)
        For Each f As Reflection.FieldInfo In m
            info.AddValue(f.Name, f.GetValue(Me))
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Gives the copy its own cloned title, so editing one label's text or font does not change the
    ''' other.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim R As New MySymboleItemTexte
        R.Back = CType(Me.Back.Clone, MyBackground)
        R.Points = CType(Me.Points.Clone, MyPoint)
        R.Index = Me.Index
        R.Rotation = Me.Rotation
        R.mText = CType(Me.mText.Clone, Titres.MyTitre)
        Return R
    End Function

End Class
End Namespace
