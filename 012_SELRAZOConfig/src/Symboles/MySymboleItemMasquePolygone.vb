' Turns a polygon of stored points into a clipping mask. Each Draw overload builds a closed path
' from the points and wraps it in a region. When Rotation is nonzero, the region is turned by that
' many degrees about the polygon's bounding centre. The region is then cut out of the Graphics
' clip, so later drawing on the same Graphics leaves the polygon unpainted. The mask paints
' nothing itself, and the clip change stays on g after the call.
Imports System.Drawing.Drawing2D
Imports MapPart
Imports Selrazo.Config.Formats.MIS
Namespace Symboles

<Serializable()> _
Public Class MySymboleItemMasquePolygone
    Inherits MySymboleItemFactory
    Public Overrides ReadOnly Property TypeItem() As MyMIS.ShapesEnum
        Get
            Return MyMIS.ShapesEnum.MasquePolygon
        End Get
    End Property

    ''' <summary>
    ''' Points map linearly from the RF frame into R: x' = R.X + (x - RF.X) * R.Width / RF.Width,
    ''' and likewise for y. With RF = (0,0,100,100) and R = (10,20,50,50), the point (40,60) lands
    ''' at (30,50). RF needs nonzero width and height, and fewer than three points draw nothing.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As SmoothingMode)
        If Points.mOp.Count > 2 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next
            ' Points were added without bounds updates, so the bounds are computed once here
            ' because the rotation centre depends on them.
            T.CalculBounds()

            Dim Gp As GraphicsPath = T.GetPath(Tension)
            Gp.CloseAllFigures()
            Dim Reg As New Region()
            ' A new Region covers the whole plane, so it is emptied first; without this the union
            ' would stay infinite and ExcludeClip would remove the entire clip.
            Reg.MakeEmpty()
            Reg.Union(Gp)
            ' Rotation is numeric, and any nonzero value counts as true here.
            If Rotation Then
                Dim Mat As New Matrix
                Mat.RotateAt(CSng(Rotation), T.Bounds.Centre.ToPointF())
                Reg.Transform(Mat)
            End If
            g.ExcludeClip(Reg)
            Reg.Dispose()
            Gp.Dispose()
        End If

    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Points.mOp.Count > 2 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.AddSansBounds(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next
            T.CalculBounds()

            Dim Gp As GraphicsPath = T.GetPath(Tension)
            Gp.CloseAllFigures()
            Dim Reg As New Region()
            Reg.MakeEmpty()
            Reg.Union(Gp)
            If Rotation Then
                Dim Mat As New Matrix
                Mat.RotateAt(CSng(Rotation), T.Bounds.Centre.ToPointF())
                Reg.Transform(Mat)
            End If
            g.ExcludeClip(Reg)
            Reg.Dispose()
            Gp.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Builds the same mask straight from the stored points, with no mapping into a target
    ''' rectangle.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics)
        If Points.mOp.Count > 2 Then
            Dim R As GraphicsPath = Points.mOp.GetPath(Tension)
            R.CloseAllFigures()
            Dim Reg As New Region()
            Reg.MakeEmpty()
            Reg.Union(R)
            If Rotation Then
                Dim Mat As New Matrix
                Mat.RotateAt(CSng(Rotation), Points.mOp.Bounds.Centre.ToPointF())
                Reg.Transform(Mat)
            End If
            g.ExcludeClip(Reg)
            Reg.Dispose()
            R.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Copies Back and Points through their own Clone methods and carries over Index, Rotation and
    ''' Tension.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T As New MySymboleItemMasquePolygone
        T.Back = CType(Back.Clone(), MyBackground)
        T.Points = CType(Points.Clone(), MyPoint)
        T.Index = Me.Index
        T.Rotation = Rotation
        T.Tension = Tension
        Return T
    End Function
End Class
End Namespace
