' Places a text label, held as a MyTitre2, at the first stored point. Drawing into a target
' rectangle works on a clone of the text. The clone is moved to the mapped point and its font is
' scaled by the smaller of the two axis scale factors, so the stored text is not changed. Draw(g)
' instead moves the stored text to the point for the call and then puts its old position back.
' Inflate scales the points about the first one and the font size by the same factor. Setting
' either Bounds property has no effect.
Imports System.Drawing.Drawing2D
Imports MapPart
Imports Selrazo.Config.Formats.MIS
Namespace Symboles

<Serializable()> _
Public Class MySymboleItemTexte
    Inherits MySymboleItemFactory
    Public Overrides ReadOnly Property TypeItem() As MyMIS.ShapesEnum
        Get
            Return MyMIS.ShapesEnum.Texte
        End Get
    End Property

    Private mText As New MyTitre2()

    Public Property Texte() As MyTitre2
        Get
            Return mText
        End Get
        Set(ByVal value As MyTitre2)
            mText = value
        End Set
    End Property

    ''' <summary>
    ''' New labels start with no border and no background, and with black text.
    ''' </summary>
    Public Sub New()
        mText.Back.IsAfficheBord = False
        mText.Back.Back.IsBack = False
        mText.ForeColor = Color.Black

    End Sub

    ''' <summary>
    ''' Returns the text's own bounds from GetBounds, looking at Points only for the null check; it
    ''' is Nothing when Points is Nothing.
    ''' </summary>
    Public Overrides Property Bounds() As MyRectangleF
        Get
            If Points IsNot Nothing Then
                Dim R As Rectangle = Texte.GetBounds()
                Return New MyRectangleF(R.X, R.Y, R.Width, R.Height)
            End If
            Return Nothing
        End Get
        Set(ByVal value As MyRectangleF)

        End Set
    End Property


    ''' <summary>
    ''' Takes the text size measured on g and centres the box on (0,0), so a 40 by 10 box becomes
    ''' (-20,-5,40,10). The box is then offset by the first point when there is one; with no point
    ''' it stays centred on the origin.
    ''' </summary>
    Public Overloads Property Bounds(ByVal g As Graphics) As MyRectangleF
        Get
            If Points IsNot Nothing Then
                Dim R As Rectangle = Texte.GetBounds(g)
                Dim RF As New MyRectangleF(R.X - R.Width / 2, R.Y - R.Height / 2, R.Width, R.Height)

                If Points IsNot Nothing AndAlso Points.mOp IsNot Nothing AndAlso Points.mOp.Count > 0 Then
                    RF.Offset(Points.mOp(0))
                End If
                Return RF
            End If
            Return Nothing
        End Get
        Set(ByVal value As MyRectangleF)

        End Set
    End Property

    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As SmoothingMode)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub
        If Points.mOp.Count > 0 Then
            Dim T As New MyTriPointArray

            ' Only the first point is used. It is mapped from RF into R as x' = R.X + (x - RF.X) *
            ' R.Width / RF.Width, likewise for y.
            T.Add(New MyTriPoint(R.X + (Points.mOp(0).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))

            ' A clone is drawn, so the stored text keeps its position and font.
            Dim T2 As MyTitre2 = CType(mText.Clone(), MyTitre2)
            Dim P As New Point(mText.Position.X, mText.Position.Y)
            T2.Position = Point.Round(T(0).ToPointF())

            ' Any exception from font creation or drawing is swallowed and the label is skipped.
            ' One example is a zero font size from an R with no width or height, which New Font
            ' rejects.
            Try
                ' The smaller axis scale is used for the font. With R = 50 by 30 over RF = 100 by
                ' 100, D is 0.3, so a 10-point font becomes 3-point.
                Dim D As Double = Math.Min(R.Width / RF.Width, R.Height / RF.Height)
                T2.F = New Font(T2.F.FontFamily, CSng(T2.F.Size * D), T2.F.Style)
                T2.Draw(g)
            Catch Ex As Exception

            End Try
            T2.Position = P
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub

        If Points.mOp.Count > 0 Then
            Dim T As New MyTriPointArray

            T.Add(New MyTriPoint(R.X + (Points.mOp(0).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(0).Y - RF.Y) * R.Height / RF.Height))

            Dim T2 As MyTitre2 = CType(mText.Clone(), MyTitre2)
            Dim P As New Point(mText.Position.X, mText.Position.Y)
            T2.Position = Point.Round(T(0).ToPointF())

            Try
                Dim D As Double = Math.Min(R.Width / RF.Width, R.Height / RF.Height)
                T2.F = New Font(T2.F.FontFamily, CSng(T2.F.Size * D), T2.F.Style)
                T2.Draw(g)
            Catch Ex As Exception

            End Try
            T2.Position = P
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub

        If Points.mOp.Count > 0 Then
            ' The stored text moves to the first point only for this call, and its previous
            ' position is put back afterwards; with no points it is drawn where it already is.
            Dim P As New Point(mText.Position.X, mText.Position.Y)
            Dim T As New MyTriPoint(Points.mOp(0).X, Points.mOp(0).Y)
            mText.Position = Point.Round(T.ToPointF())
            mText.Draw(g)
            mText.Position = P
        Else
            mText.Draw(g)
        End If
    End Sub

    ''' <summary>
    ''' Scales every point about the first, which stays fixed. With the first point at (10,10), R =
    ''' 2 turns (20,14) into (30,18). The font size is multiplied by the same R, and New Font
    ''' rejects a resulting size of zero or less.
    ''' </summary>
    Public Sub Inflate(ByVal R As Double)
        If Points Is Nothing Then Exit Sub
        If Points.mOp Is Nothing Then Exit Sub
        If Points.mOp.Count < 1 Then Exit Sub
        For I As Integer = 0 To Points.mOp.Count - 1

            Points.mOp(I) = New MyTriPoint(Points.mOp(0).X + R * (Points.mOp(I).X - Points.mOp(0).X), _
                         Points.mOp(0).Y + R * (Points.mOp(I).Y - Points.mOp(0).Y))
        Next

        If mText IsNot Nothing Then mText.F = New Font(mText.F.FontFamily, CSng(mText.F.Size * R), mText.F.Style)
    End Sub

    ''' <summary>
    ''' Copies Back, Points and the text through their Clone methods and carries Index and Rotation.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T As New MySymboleItemTexte
        T.Back = CType(Back.Clone(), MyBackground)
        T.Points = CType(Points.Clone(), MyPoint)
        T.Index = Me.Index
        T.Rotation = Rotation
        T.mText = CType(mText.Clone(), MyTitre2)
        Return T
    End Function
End Class
End Namespace
