' Draws an open line through the stored points using only the border style. Nothing is filled, and
' the border is drawn with closed set to False, with Tension passed along. Two points are enough.
' The overloads that take RF and R first map the points from RF into R, while Draw(g) uses them as
' stored. A nonzero Rotation moves the Graphics origin to the line's bounding centre and turns it
' there. The points are then shifted around that origin, and the saved state is restored after
' drawing.
Imports System.Drawing.Drawing2D
Imports MapPart
Imports Selrazo.Config.Formats.MIS
Namespace Symboles

<Serializable()> _
Public Class MySymboleItemReseau
    Inherits MySymboleItemFactory
    Public Overrides ReadOnly Property TypeItem() As MyMIS.ShapesEnum
        Get
            Return MyMIS.ShapesEnum.PolyLine
        End Get
    End Property

    ''' <summary>
    ''' S becomes the smoothing mode. Points map as x' = R.X + (x - RF.X) * R.Width / RF.Width,
    ''' likewise for y. They are added without bounds updates, and the bounds are computed once
    ''' afterwards because the rotation centre needs them.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As SmoothingMode)
        If Points.mOp.Count > 1 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next
            T.CalculBounds()
            ' This is set before g.Save, so Restore does not undo it.
            g.SmoothingMode = S
            If Rotation Then
                Dim Save As GraphicsState = g.Save()
                g.TranslateTransform(CSng(T.Bounds.Centre.X), CSng(T.Bounds.Centre.Y))
                g.RotateTransform(CSng(Rotation))
                ' Centres the points on the translated origin so the rotation turns the line about
                ' its own bounding centre; no bounds are read after this shift, so none are
                ' recomputed here.
                For I2 As Integer = 0 To Points.mOp.Count - 1
                    T(I2).X -= T.Bounds.Centre.X
                    T(I2).Y -= T.Bounds.Centre.Y
                Next
                ' With closed set to False, the last point is not joined back to the first.
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, False)
                g.Restore(Save)
            Else
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same steps as above, with anti-aliasing fixed instead of the caller's mode.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Points.mOp.Count > 1 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next
            T.CalculBounds()
            g.SmoothingMode = SmoothingMode.AntiAlias
            If Rotation Then
                Dim Save As GraphicsState = g.Save()
                g.TranslateTransform(CSng(T.Bounds.Centre.X), CSng(T.Bounds.Centre.Y))
                g.RotateTransform(CSng(Rotation))
                For I2 As Integer = 0 To Points.mOp.Count - 1
                    T(I2).X -= T.Bounds.Centre.X
                    T(I2).Y -= T.Bounds.Centre.Y
                Next
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, False)
                g.Restore(Save)
            Else
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, False)
            End If
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Points.mOp.Count > 1 Then

            g.SmoothingMode = SmoothingMode.AntiAlias
            If Rotation Then
                ' Clones are shifted, so the stored points keep their positions.
                Dim T As New MyTriPointArray
                For I As Integer = 0 To Points.mOp.Count - 1
                    T.AddSansBounds(CType(Points.mOp(I).Clone(), MyTriPoint))
                Next
                T.CalculBounds()
                Dim Save As GraphicsState = g.Save()
                g.TranslateTransform(CSng(T.Bounds.Centre.X), CSng(T.Bounds.Centre.Y))
                g.RotateTransform(CSng(Rotation))
                For I2 As Integer = 0 To Points.mOp.Count - 1
                    T(I2).X -= T.Bounds.Centre.X
                    T(I2).Y -= T.Bounds.Centre.Y
                Next
                T.CalculBounds()
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, False)
                g.Restore(Save)
            Else
                Back.Bord.Draw(g, Points.mOp.ToTableauPointf(), Tension, False)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies Back and Points via Clone and carries Index, Rotation and Tension.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T As New MySymboleItemReseau
        T.Back = CType(Back.Clone(), MyBackground)
        T.Points = CType(Points.Clone(), MyPoint)
        T.Index = Me.Index
        T.Rotation = Rotation
        T.Tension = Tension
        Return T
    End Function
End Class
End Namespace
