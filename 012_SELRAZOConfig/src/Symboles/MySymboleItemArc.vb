' Draws an arc item as the circular arc that MyArc derives from the item's first three points,
' through Back.Bord.DrawArc. With two points or fewer, every Draw overload draws nothing. The
' overloads differ only in how the points reach the drawing: mapped from a source rectangle to a
' target one, or used as stored.
Imports Selrazo.Config.Geometrie

Namespace Symboles

<Serializable()> _
Public Class MySymboleItemArc
    Inherits MySymboleItemFactory

    Public Overrides ReadOnly Property TypeItem() As Formats.MIS.MyMIS.ShapesEnum
        Get
            Return Formats.MIS.MyMIS.ShapesEnum.Arc
        End Get
    End Property

    ''' <summary>
    ''' Maps each point from RF to R per axis: RF 0, 0, 10, 10 to R 100, 100, 50, 50 sends 4, 2 to
    ''' 120, 110. The smoothing mode is set on g and left there, and the circle rectangle is rounded
    ''' to whole pixels.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode)
        If Points.mOp.Count > 2 Then
            Dim MyP As New MyTriPointArray
            For i As Integer = 0 To Points.mOp.Count - 1
                MyP.Add(New MyTriPoint(R.X + (Points.mOp.Item(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp.Item(i).Y - RF.Y) * R.Height / RF.Height))
            Next
            g.SmoothingMode = S
            Dim MyArc As MyArc = New MyArc(MyP.Item(0).ToPointF, MyP.Item(1).ToPointF, MyP.Item(2).ToPointF)
            Back.Bord.DrawArc(g, Rectangle.Round(MyArc.rectCercle), MyArc.startAngle, MyArc.sweepAngle)

        End If
    End Sub

    ''' <summary>
    ''' Same mapping, with antialiasing fixed.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RF As System.Drawing.RectangleF, ByVal R As System.Drawing.RectangleF)
        If Points.mOp.Count > 2 Then
            Dim MyP As New MyTriPointArray
            For i As Integer = 0 To Points.mOp.Count - 1
                MyP.Add(New MyTriPoint(R.X + (Points.mOp.Item(i).X - RF.X) * R.Width / RF.Width, R.Y + (Points.mOp.Item(i).Y - RF.Y) * R.Height / RF.Height))
            Next
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim MyArc As MyArc = New MyArc(MyP.Item(0).ToPointF, MyP.Item(1).ToPointF, MyP.Item(2).ToPointF)
            Back.Bord.DrawArc(g, Rectangle.Round(MyArc.rectCercle), MyArc.startAngle, MyArc.sweepAngle)
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
        If Points.mOp.Count > 2 Then
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim MyArc As MyArc = New MyArc(Points.mOp.Item(0).ToPointF, Points.mOp.Item(1).ToPointF, Points.mOp.Item(2).ToPointF)
            Back.Bord.DrawArc(g, Rectangle.Round(MyArc.rectCercle), MyArc.startAngle, MyArc.sweepAngle)
        End If
    End Sub

    ''' <summary>
    ''' Back and Points are copied through their own Clone; ID and Groupe are not copied, and
    ''' MySymbole.Add assigns a fresh ID when the copy is added.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim Out As New MySymboleItemArc
        Out.Back = DirectCast(Me.Back.Clone, MyBackground)
        Out.Points = DirectCast(Me.Points.Clone, MyPoint)
        Out.Index = Me.Index
        Out.Rotation = Me.Rotation
        Return Out
    End Function

End Class
End Namespace
