' Paints a filled and outlined rectangle given by the bounding box of at least two stored points,
' so any extra points only widen the box. The overloads that take RF and R map the points into R
' first, while Draw(g) uses them as stored. With a nonzero Rotation, the Graphics is translated to
' the box centre and turned there. The box is redrawn around that origin, and the saved state is
' restored afterwards. Tension plays no part here.
Imports System.Drawing.Drawing2D
Imports MapPart
Imports Selrazo.Config.Formats.MIS
Namespace Symboles


<Serializable()> _
Public Class MySymboleItemRectangle
    Inherits MySymboleItemFactory

    Public Overrides ReadOnly Property TypeItem() As MyMIS.ShapesEnum
        Get
            Return MyMIS.ShapesEnum.Rectangle
        End Get
    End Property

    ''' <summary>
    ''' S sets the smoothing mode. Points map as x' = R.X + (x - RF.X) * R.Width / RF.Width,
    ''' likewise for y, so RF needs nonzero width and height. A single point draws nothing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As SmoothingMode)
        If Points.mOp.Count > 1 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.Add(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next

            ' This is set before g.Save, so it outlasts the Restore and stays on g.
            g.SmoothingMode = S
            If Rotation Then
                Dim Save As GraphicsState = g.Save()
                g.TranslateTransform(CSng(T.Bounds.Centre.X), CSng(T.Bounds.Centre.Y))
                g.RotateTransform(CSng(Rotation))
                ' Moves the box so its centre sits on the translated origin; bounds 0..40 by 0..20
                ' become -20..20 by -10..10, and the rotation then turns the box about its own
                ' centre.
                For I2 As Integer = 0 To Points.mOp.Count - 1
                    T(I2).X -= T.Bounds.Centre.X
                    T(I2).Y -= T.Bounds.Centre.Y
                Next
                T.CalculBounds()
                ' The background fill goes first, then the border over it, both on the same
                ' rectangle.
                Back.Back.DrawRectangle(g, T.Bounds.Torectangle())
                Back.Bord.DrawRectangle(g, T.Bounds.Torectangle())

                g.Restore(Save)
            Else
                Back.Back.DrawRectangle(g, T.Bounds.Torectangle())
                Back.Bord.DrawRectangle(g, T.Bounds.Torectangle())

            End If


        End If
    End Sub

    ''' <summary>
    ''' Same steps as the overload above, but fixed to anti-aliasing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Points.mOp.Count > 1 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.Add(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next

            g.SmoothingMode = SmoothingMode.AntiAlias
            If Rotation Then
                Dim Save As GraphicsState = g.Save()
                g.TranslateTransform(CSng(T.Bounds.Centre.X), CSng(T.Bounds.Centre.Y))
                g.RotateTransform(CSng(Rotation))
                For I2 As Integer = 0 To Points.mOp.Count - 1
                    T(I2).X -= T.Bounds.Centre.X
                    T(I2).Y -= T.Bounds.Centre.Y
                Next
                T.CalculBounds()
                Back.Back.DrawRectangle(g, T.Bounds.Torectangle())
                Back.Bord.DrawRectangle(g, T.Bounds.Torectangle())

                g.Restore(Save)
            Else
                Back.Back.DrawRectangle(g, T.Bounds.Torectangle())
                Back.Bord.DrawRectangle(g, T.Bounds.Torectangle())

            End If


        End If

    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Points.mOp.Count > 1 Then

            g.SmoothingMode = SmoothingMode.AntiAlias

            If Rotation Then
                ' Clones of the stored points are shifted, so the item's own points keep their
                ' positions.
                Dim T As New MyTriPointArray
                For I As Integer = 0 To Points.mOp.Count - 1
                    T.Add(CType(Points.mOp(I).Clone(), MyTriPoint))
                Next
                Dim Save As GraphicsState = g.Save()
                g.TranslateTransform(CSng(T.Bounds.Centre.X), CSng(T.Bounds.Centre.Y))
                g.RotateTransform(CSng(Rotation))
                For I2 As Integer = 0 To Points.mOp.Count - 1
                    T(I2).X -= T.Bounds.Centre.X
                    T(I2).Y -= T.Bounds.Centre.Y
                Next
                T.CalculBounds()
                Back.Back.DrawRectangle(g, T.Bounds.Torectangle())
                Back.Bord.DrawRectangle(g, T.Bounds.Torectangle())

                g.Restore(Save)
            Else
                ' Without rotation, the stored points' bounding box is drawn directly.
                Back.Back.DrawRectangle(g, Points.mOp.Bounds.Torectangle())
                Back.Bord.DrawRectangle(g, Points.mOp.Bounds.Torectangle())

            End If


        End If
    End Sub

    ''' <summary>
    ''' Copies Back and Points via their Clone methods and carries Index and Rotation.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T As New MySymboleItemRectangle
        T.Back = CType(Back.Clone(), MyBackground)
        T.Points = CType(Points.Clone(), MyPoint)
        T.Index = Me.Index
        T.Rotation = Rotation
        Return T
    End Function
End Class
End Namespace
