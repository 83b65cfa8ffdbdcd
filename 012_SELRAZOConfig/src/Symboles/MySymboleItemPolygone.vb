' Paints a filled and outlined closed polygon, passing Tension both to path building and to border
' drawing. The two overloads that take RF and R first map the stored points into the target
' rectangle, while Draw(g) uses them as stored. When Rotation is nonzero, the Graphics origin
' moves to the shape's bounding centre and is turned there. The points are then shifted to sit
' around that origin, and the saved Graphics state is restored after painting. The fill is drawn
' before the border, so the outline lies on top.
Imports System.Drawing.Drawing2D
Imports MapPart
Imports Selrazo.Config.Formats.MIS
Namespace Symboles

<Serializable()> _
Public Class MySymboleItemPolygone
    Inherits MySymboleItemFactory
    Public Overrides ReadOnly Property TypeItem() As MyMIS.ShapesEnum
        Get
            Return MyMIS.ShapesEnum.Polygon
        End Get
    End Property


    ''' <summary>
    ''' Uses the caller's smoothing mode S. Points map as x' = R.X + (x - RF.X) * R.Width /
    ''' RF.Width, likewise for y, so RF needs nonzero width and height. Fewer than three points draw
    ''' nothing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As SmoothingMode)
        If Points.Mop.Count > 2 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next
            T.CalculBounds()

            ' This is set before g.Save, so the later Restore does not undo it and the mode stays
            ' on g after the call.
            g.SmoothingMode = S
            If Rotation Then
                ' Saving here lets Restore undo the translate and rotate, so they do not leak into
                ' later drawing on g.
                Dim Save As GraphicsState = g.Save()
                g.TranslateTransform(CSng(T.Bounds.Centre.X), CSng(T.Bounds.Centre.Y))
                g.RotateTransform(CSng(Rotation))
                ' Shifts every point by the bounding centre so the shape is centred on the
                ' translated origin and turns about its own centre. For example, bounds 10..30 by
                ' 20..60 give centre (20,40), and (30,60) becomes (10,20), which the translation
                ' puts back at (30,60). This relies on T.Bounds still holding the centre taken
                ' before the loop.
                For I2 As Integer = 0 To Points.mOp.Count - 1
                    T(I2).X -= T.Bounds.Centre.X
                    T(I2).Y -= T.Bounds.Centre.Y
                Next
                ' Bounds are recomputed for the shifted points before the path is built.
                T.CalculBounds()
                Dim Gp As GraphicsPath = T.GetPath(Tension)
                Gp.CloseAllFigures()
                ' The fill goes first, then the border with closed set to True, so the last point
                ' joins the first.
                Back.Back.Draw(g, Gp)
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, True)
                Gp.Dispose()
                g.Restore(Save)
            Else
                Dim Gp As GraphicsPath = T.GetPath(Tension)
                Gp.CloseAllFigures()
                Back.Back.Draw(g, Gp)
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, True)
                Gp.Dispose()

            End If

        End If

    End Sub

    ''' <summary>
    ''' Same steps as the overload above, but always with anti-aliasing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Points.Mop.Count > 2 Then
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
                T.CalculBounds()
                Dim Gp As GraphicsPath = T.GetPath(Tension)
                Gp.CloseAllFigures()
                Back.Back.Draw(g, Gp)
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, True)
                Gp.Dispose()
                g.Restore(Save)
            Else
                Dim Gp As GraphicsPath = T.GetPath(Tension)
                Gp.CloseAllFigures()
                Back.Back.Draw(g, Gp)
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, True)
                Gp.Dispose()

            End If

        End If

    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Points.mOp.Count > 2 Then

            g.SmoothingMode = SmoothingMode.AntiAlias
            If Rotation Then
                ' Rotation works on clones of the stored points, so the shift toward the origin
                ' leaves the item's own points unchanged; without rotation the stored array is
                ' used directly.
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
                Dim Gp As GraphicsPath = T.GetPath(Tension)
                Gp.CloseAllFigures()
                Back.Back.Draw(g, Gp)
                Back.Bord.Draw(g, T.ToTableauPointf(), Tension, True)
                Gp.Dispose()
                g.Restore(Save)
            Else
                Dim Gp As GraphicsPath = Points.mOp.GetPath(Tension)
                Gp.CloseAllFigures()
                Back.Back.Draw(g, Gp)
                Back.Bord.Draw(g, Points.mOp.ToTableauPointf(), Tension, True)
                Gp.Dispose()

            End If


        End If
    End Sub

    ''' <summary>
    ''' Copies Back and Points through their Clone methods and carries Index, Rotation and Tension.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T As New MySymboleItemPolygone
        T.Back = CType(Back.Clone(), MyBackground)
        T.Points = CType(Points.Clone(), MyPoint)
        T.Index = Me.Index
        T.Rotation = Rotation
        T.Tension = Tension
        Return T
    End Function
End Class
End Namespace
