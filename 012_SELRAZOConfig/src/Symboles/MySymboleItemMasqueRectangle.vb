' Builds a rectangular clipping mask from the bounding box of the stored points. The box can be
' turned by Rotation degrees about its centre. It is then cut out of the Graphics clip, so later
' drawing on g skips that area. The clip change remains on g after the call.
Imports System.Drawing.Drawing2D
Imports MapPart
Imports Selrazo.Config.Formats.MIS
Namespace Symboles

<Serializable()> _
Public Class MySymboleItemMasqueRectangle
    Inherits MySymboleItemFactory
    Public Overrides ReadOnly Property TypeItem() As MyMIS.ShapesEnum
        Get
            Return MyMIS.ShapesEnum.MasqueRectangle
        End Get
    End Property

    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF, ByVal S As SmoothingMode)
        ' S is not needed for clipping, so the call just forwards to the three-argument overload.
        Draw(g, RF, R)
    End Sub

    ''' <summary>
    ''' Needs at least two points, mapped from RF into R as x' = R.X + (x - RF.X) * R.Width /
    ''' RF.Width. The masked area is the points' bounding box, not the shape they trace.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Points.mOp.Count > 1 Then
            Dim T As New MyTriPointArray
            For I As Integer = 0 To Points.mOp.Count - 1
                T.Add(New MyTriPoint(R.X + (Points.mOp(I).X - RF.X) * R.Width / RF.Width, _
                                      R.Y + (Points.mOp(I).Y - RF.Y) * R.Height / RF.Height))
            Next

            Dim Reg As New Region()
            ' Emptied first because a new Region is infinite; the union then holds only the box.
            Reg.MakeEmpty()
            Reg.Union(T.Bounds.Torectangle())
            If Rotation Then
                Dim Mat As New Matrix
                Mat.RotateAt(CSng(Rotation), T.Bounds.Centre.ToPointF())
                Reg.Transform(Mat)
            End If
            g.ExcludeClip(Reg)
            Reg.Dispose()
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Points.mOp.Count > 1 Then

            Dim Reg As New Region()
            Reg.MakeEmpty()
            Reg.Union(Points.mOp.Bounds.ToRectangle())
            If Rotation Then
                Dim Mat As New Matrix
                Mat.RotateAt(CSng(Rotation), Points.mOp.Bounds.Centre.ToPointF())
                Reg.Transform(Mat)
            End If
            g.ExcludeClip(Reg)
            Reg.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Copies Back and Points through their Clone methods, plus Index and Rotation.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim T As New MySymboleItemMasqueRectangle
        T.Back = CType(Back.Clone(), MyBackground)
        T.Points = CType(Points.Clone(), MyPoint)
        T.Index = Me.Index
        T.Rotation = Rotation
        Return T
    End Function
End Class
End Namespace
