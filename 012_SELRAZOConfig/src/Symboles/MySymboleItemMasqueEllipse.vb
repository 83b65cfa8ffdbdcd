' Masks an elliptical area rather than painting one. Each Draw overload builds an ellipse inside
' the bounds of the points and turns it about its centre when Rotation is non-zero. It then
' removes that ellipse from the clipping region of g. Drawing done on g after this item, until the
' clip is reset, stays out of the ellipse.
Namespace Symboles
<Serializable()> _
Public Class MySymboleItemMasqueEllipse
    Inherits MySymboleItemFactory
    Public Overrides ReadOnly Property TypeItem() As Selrazo.Config.Formats.MIS.MyMIS.ShapesEnum
        Get
            Return Formats.MIS.MyMIS.ShapesEnum.MasqueEllipse
        End Get
    End Property

    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, _
                               ByVal R As RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode)
        ' The smoothing mode has no effect on clipping, so S is ignored.
        Me.Draw(g, RF, R)
    End Sub
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, _
                              ByVal R As RectangleF)

        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim P As New MyTriPointArray
        Dim i As Integer
        For i = 0 To Me.Points.mOp.Count - 1
            ' Points are mapped from RF into R the same way as in the drawing items, and RF needs
            ' non-zero width and height.
            P.Add(New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
        Next
        Dim GP As New System.Drawing.Drawing2D.GraphicsPath
        GP.AddEllipse(P.Bounds.ToRectangle)

        Dim RE As New System.Drawing.Region
        ' A new Region is infinite, so it is emptied first, and the union then leaves exactly the
        ' ellipse.
        RE.MakeEmpty()
        RE.Union(GP)
        If Me.Rotation <> 0 Then
            Dim M As New System.Drawing.Drawing2D.Matrix
            ' RotateAt turns the region by Rotation degrees about the ellipse centre, the same
            ' pivot the ellipse items rotate about.
            M.RotateAt(Me.Rotation, P.Bounds.Centre.ToPointF)
            RE.Transform(M)
        End If
        ' ExcludeClip subtracts the region from the current clip, and that clip stays on g after
        ' this method returns.
        g.ExcludeClip(RE)
        RE.Dispose()
        GP.Dispose()
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim GP As New System.Drawing.Drawing2D.GraphicsPath
        GP.AddEllipse(Me.Points.mOp.Bounds.ToRectangle)
        Dim RE As New System.Drawing.Region
        RE.MakeEmpty()
        RE.Union(GP)
        If Me.Rotation <> 0 Then
            Dim M As New System.Drawing.Drawing2D.Matrix
            M.RotateAt(Me.Rotation, Me.Points.mOp.Bounds.Centre.ToPointF)
            RE.Transform(M)
        End If
        g.ExcludeClip(RE)
        RE.Dispose()
        GP.Dispose()
    End Sub
    Public Overrides Function Clone() As Object
        Dim Res As New MySymboleItemMasqueEllipse
        Res.Back = Me.Back.Clone
        Res.Points = Me.Points.Clone
        Res.Index = Me.Index
        Res.Rotation = Me.Rotation
        Return Res
    End Function

End Class
End Namespace
