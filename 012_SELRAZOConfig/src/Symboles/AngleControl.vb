' Lets the user pick an angle on a round dial. The public field angle holds the value and painting
' draws a red needle at it. A click, or a drag with the left button, recomputes the angle from the
' pointer and repaints.
Namespace Symboles
    ''' <summary>
    ''' Drop-down of AngleEditor: a dial where a click or a drag sets the angle, in degrees measured
    ''' clockwise on screen from the right-hand horizontal, as PaintValue draws it.
    ''' </summary>
    Public Class AngleControl
        Inherits UserControl

        Public angle As Double

        Public Sub New(ByVal InitialAngle As Double)
            angle = InitialAngle
            Size = New Size(120, 120)
            DoubleBuffered = True
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Dim C As New Point(Width \ 2, Height \ 2)
            ' The radius leaves a 4 px margin, so a 120 px square gives 56.
            Dim R As Integer = Math.Min(Width, Height) \ 2 - 4
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            e.Graphics.FillEllipse(Brushes.White, C.X - R, C.Y - R, 2 * R, 2 * R)
            e.Graphics.DrawEllipse(Pens.DarkBlue, C.X - R, C.Y - R, 2 * R, 2 * R)
            Dim a As Double = angle * Math.PI / 180
            e.Graphics.DrawLine(Pens.Red, C.X, C.Y, C.X + CInt(R * Math.Cos(a)), C.Y + CInt(R * Math.Sin(a)))
            e.Graphics.DrawString(Math.Round(angle, 1).ToString & "°", Font, Brushes.Black, 2, 2)
        End Sub

        Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
            SetAngleFromPoint(e.Location)
        End Sub

        Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then SetAngleFromPoint(e.Location)
        End Sub

        Private Sub SetAngleFromPoint(ByVal P As Point)
            ' Screen Y grows downward, so a point straight below the centre gives 90 and one above
            ' gives -90, which the next line raises to 270.
            Dim a As Double = Math.Atan2(P.Y - Height / 2, P.X - Width / 2) * 180 / Math.PI
            If a < 0 Then a += 360
            ' Rounded to whole degrees, so 359.6 becomes 360 rather than wrapping to 0.
            angle = Math.Round(a)
            Invalidate()
        End Sub
    End Class
End Namespace
