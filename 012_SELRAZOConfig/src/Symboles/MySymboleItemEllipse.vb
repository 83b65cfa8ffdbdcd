' Draws an ellipse item of a symbol inside the bounding box of its points, either mapped into a
' target rectangle or as stored. Each Draw overload draws the box twice through DrawDisque, first
' with Back.Back and then with Back.Bord. A non-zero Rotation turns the drawing about the box
' centre inside a saved graphics state. The rotated and mapped paths work on a new point array, so
' the stored points are not changed. With fewer than two points nothing is drawn.
Namespace Symboles
<Serializable()> _
Public Class MySymboleItemEllipse
    Inherits MySymboleItemFactory

    Public Overrides ReadOnly Property TypeItem() As Selrazo.Config.Formats.MIS.MyMIS.ShapesEnum
        Get
            Return Formats.MIS.MyMIS.ShapesEnum.Ellipse
        End Get
    End Property

    ''' <summary>
    ''' Maps each point from the source frame RF into the target R. For example, with RF
    ''' (0,0,100,100), R (10,20,200,50) and the point (50,40), X = 10 + 50*200/100 = 110 and Y = 20
    ''' + 40*50/100 = 40. RF must have non-zero width and height.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, _
                              ByVal R As RectangleF, ByVal S As System.Drawing.Drawing2D.SmoothingMode)
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim P As New MyTriPointArray
        Dim i As Integer
        For i = 0 To Me.Points.mOp.Count - 1
            P.Add( _
            New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
        Next
        ' The caller chooses S here, while the other two overloads always use AntiAlias.
        g.SmoothingMode = S
        If Me.Rotation <> 0 Then
            ' Saving the state lets Restore undo the translate and rotate, so items drawn after
            ' this one are not rotated.
            Dim SaveG As System.Drawing.Drawing2D.GraphicsState = g.Save

            ' The origin moves to the box centre and the points are shifted back by the same
            ' amount. The rotation in degrees therefore turns the ellipse about its own centre.
            g.TranslateTransform(P.Bounds.Centre.X, P.Bounds.Centre.Y)
            g.RotateTransform(Me.Rotation)
            For i = 0 To Me.Points.mOp.Count - 1
                P(i).X -= P.Bounds.Centre.X
                P(i).Y -= P.Bounds.Centre.Y
            Next
            ' Bounds are recalculated after the shift so that the rectangle given to DrawDisque is
            ' centred on the new origin.
            P.CalculBounds()
            ' Back.Back draws first and Back.Bord second, so the Bord drawing lies over the Back
            ' one.
            Back.Back.DrawDisque(g, P.Bounds.ToRectangle)
            Back.Bord.DrawDisque(g, P.Bounds.ToRectangle)

            g.Restore(SaveG)
        Else

            Back.Back.DrawDisque(g, P.Bounds.ToRectangle)
            Back.Bord.DrawDisque(g, P.Bounds.ToRectangle)

        End If
    End Sub

    ''' <summary>
    ''' Same steps as the overload above, but with the smoothing mode fixed to AntiAlias.
    ''' </summary>
    Public Overrides Sub Draw(ByVal g As Graphics, ByVal RF As RectangleF, ByVal R As RectangleF)
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        Dim P As New MyTriPointArray
        Dim i As Integer
        For i = 0 To Me.Points.mOp.Count - 1
            P.Add( _
            New MyTriPoint(R.X + (Me.Points.mOp(i).X - RF.X) * R.Width / RF.Width, _
                           R.Y + (Me.Points.mOp(i).Y - RF.Y) * R.Height / RF.Height))
        Next
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If Me.Rotation <> 0 Then
            Dim SaveG As System.Drawing.Drawing2D.GraphicsState = g.Save

            g.TranslateTransform(P.Bounds.Centre.X, P.Bounds.Centre.Y)
            g.RotateTransform(Me.Rotation)
            For i = 0 To Me.Points.mOp.Count - 1
                P(i).X -= P.Bounds.Centre.X
                P(i).Y -= P.Bounds.Centre.Y
            Next
            P.CalculBounds()
            Back.Back.DrawDisque(g, P.Bounds.ToRectangle)
            Back.Bord.DrawDisque(g, P.Bounds.ToRectangle)

            g.Restore(SaveG)
        Else
            Back.Back.DrawDisque(g, P.Bounds.ToRectangle)
            Back.Bord.DrawDisque(g, P.Bounds.ToRectangle)
        End If
    End Sub

    Public Overrides Sub Draw(ByVal g As Graphics)
        If Me.Points.mOp.Count <= 1 Then Exit Sub
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        If Me.Rotation <> 0 Then
            ' The points are cloned only in this branch, because only this branch shifts them. The
            ' unrotated branch draws straight from the stored bounds.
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
            P.CalculBounds()
            Back.Back.DrawDisque(g, P.Bounds.ToRectangle)
            Back.Bord.DrawDisque(g, P.Bounds.ToRectangle)
            g.Restore(SaveG)
        Else


            Back.Back.DrawDisque(g, Me.Points.mOp.Bounds.ToRectangle)
            Back.Bord.DrawDisque(g, Me.Points.mOp.Bounds.ToRectangle)

        End If
    End Sub

    ''' <summary>
    ''' Back and Points are cloned rather than shared. ID, Groupe and Tension are not copied, so the
    ''' clone keeps their defaults.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim SC As New MySymboleItemEllipse
        SC.Back = Me.Back.Clone
        SC.Points = Me.Points.Clone
        SC.Index = Me.Index
        SC.Rotation = Me.Rotation
        Return SC
    End Function
End Class
End Namespace
