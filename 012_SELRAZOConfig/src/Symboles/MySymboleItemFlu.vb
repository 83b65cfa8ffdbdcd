' Draws a flux item as an arrowed line through its points. It calls the background's DrawFleche
' with the border width, the item's Tension and an arrow cap taken from the border. Each Draw
' overload maps or copies the points into a new array before shifting them. A non-zero Rotation is
' applied about the centre of their bounds inside a saved graphics state. With fewer than two
' points nothing is drawn. The base class gives the bounds a width or height of at least 1 when
' the line is horizontal or vertical.
Namespace Symboles
<Serializable()> _
Public Class MySymboleItemFlu
    Inherits MySymboleItemFactory

    Public Overrides ReadOnly Property TypeItem() As Selrazo.Config.Formats.MIS.MyMIS.ShapesEnum
        Get
            Return Formats.MIS.MyMIS.ShapesEnum.Flux
        End Get
    End Property

    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, _
                              ByVal R As RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode)
        ' A line needs at least two points.
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim P As New MyTriPointArray
        Dim i As Integer
        ' Points are mapped from the frame RF into R. For example, RF (0,0,100,100) mapped to R
        ' (0,0,50,50) halves every coordinate. RF needs non-zero width and height.
        For i = 0 To Me.Points.mOp.Count - 1
            P.Add( _
            New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
        Next
        g.SmoothingMode = S
        If Me.Rotation <> 0 Then
            ' Rotation is done in the graphics transform. The origin goes to the centre of the
            ' mapped bounds and the points are made relative to it. Restore then clears the
            ' transform so later drawing is not rotated.
            Dim SaveG As System.Drawing.Drawing2D.GraphicsState = g.Save
            g.TranslateTransform(P.Bounds.Centre.X, P.Bounds.Centre.Y)
            g.RotateTransform(Me.Rotation)
            For i = 0 To Me.Points.mOp.Count - 1
                P(i).X -= P.Bounds.Centre.X
                P(i).Y -= P.Bounds.Centre.Y
            Next

            ' The arrow cap and the pen width come from Back.Bord, while the line itself is drawn
            ' through Back.Back.
            Dim adjARCP As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
            Back.Back.DrawFleche(g, Back.Bord.DWidth1, P.ToTableauPointf, Me.Tension, adjARCP)
            g.Restore(SaveG)
        Else
            Dim adjARCP As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
            Back.Back.DrawFleche(g, Back.Bord.DWidth1, P.ToTableauPointf, Me.Tension, adjARCP)
        End If
    End Sub
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, _
                              ByVal R As RectangleF)
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim P As New MyTriPointArray
        Dim i As Integer
        For i = 0 To Me.Points.mOp.Count - 1
            P.Add(New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
        Next

        ' The smoothing mode here is always AntiAlias, unlike the overload that takes S.
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If Me.Rotation <> 0 Then
            Dim SaveG As System.Drawing.Drawing2D.GraphicsState = g.Save
            g.TranslateTransform(P.Bounds.Centre.X, P.Bounds.Centre.Y)
            g.RotateTransform(Me.Rotation)
            For i = 0 To Me.Points.mOp.Count - 1
                P(i).X -= P.Bounds.Centre.X
                P(i).Y -= P.Bounds.Centre.Y
            Next
            Dim adjARCP As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
            Back.Back.DrawFleche(g, Back.Bord.DWidth1, P.ToTableauPointf, Me.Tension, adjARCP)
            g.Restore(SaveG)
        Else
            Dim adjARCP As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
            Back.Back.DrawFleche(g, Back.Bord.DWidth1, P.ToTableauPointf, Me.Tension, adjARCP)
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If Me.Rotation <> 0 Then
            ' Only the rotated branch copies the points, since only it shifts them. The other
            ' branch passes the stored points directly.
            Dim P As New MyTriPointArray
            Dim i As Integer
            For i = 0 To Me.Points.mOp.Count - 1
                P.Add(Me.Points.mOp(i).Clone)
            Next
            Dim SaveG As System.Drawing.Drawing2D.GraphicsState = g.Save
            g.TranslateTransform(P.Bounds.Centre.X, P.Bounds.Centre.Y)
            g.RotateTransform(Me.Rotation)
            For i = 0 To Me.Points.mOp.Count - 1
                P(i).X -= P.Bounds.Centre.X
                P(i).Y -= P.Bounds.Centre.Y
            Next
            Dim adjARCP As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
            Back.Back.DrawFleche(g, Back.Bord.DWidth1, P.ToTableauPointf, Me.Tension, adjARCP)

            g.Restore(SaveG)
        Else
            Dim adjARCP As System.Drawing.Drawing2D.AdjustableArrowCap = Back.Bord.GetAdjustableArrowCap
            Back.Back.DrawFleche(g, Back.Bord.DWidth1, Me.Points.mOp.ToTableauPointf, Me.Tension, adjARCP)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the ellipse clone, this one copies Tension because DrawFleche uses it. ID and Groupe
    ''' are not copied.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim SC As New MySymboleItemFlu
        SC.Back = Me.Back.Clone
        SC.Points = Me.Points.Clone
        SC.Index = Me.Index
        SC.Rotation = Me.Rotation
        SC.Tension = Me.Tension
        Return SC
    End Function
End Class
End Namespace
