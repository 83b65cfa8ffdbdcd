' A small tooltip form that resizes itself to its text on every paint, then draws a light-yellow
' box with a one-pixel black border and the text centred in black. The font is only created in the
' Load handler, so painting relies on Load having run first.
Imports System.Drawing.Drawing2D
Public Class FToolTip

    Dim mFont As Font
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Private Sub Liste_FoncParm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mFont = New Font("Arial", 8, FontStyle.Regular)

    End Sub
    Private Sub FToolTip_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Dim mS As SizeF = e.Graphics.MeasureString(Me.Text, mFont)
        ' The form is 5 px larger than the measured text, so text measuring 40 x 13 gives a form
        ' of about 45 x 18.
        Me.Height = mS.Height + 5
        Me.Width = mS.Width + 5


        Dim mrectangle As New RectangleF(0, 0, mS.Width + 5, mS.Height + 5)

        Dim sBrush As New SolidBrush(Color.LightYellow)
        e.Graphics.FillRectangle(sBrush, mrectangle)
        sBrush.Dispose()

        ' Shrinking the rectangle by 1 keeps the border's right and bottom edges on the last
        ' visible pixel row and column.
        mrectangle.Width -= 1
        mrectangle.Height -= 1
        Dim sPen As New Pen(Color.Black)
        e.Graphics.DrawRectangle(sPen, Rectangle.Round(mrectangle))
        sPen.Dispose()

        Dim fStr As New StringFormat
        fStr.Alignment = StringAlignment.Center
        fStr.LineAlignment = StringAlignment.Center


        ' Inflate grows the border rectangle by 1 px on each side, so the text is centred in a box
        ' slightly wider than the form rather than inside the border.
        mrectangle.Inflate(1, 1)
        sBrush = New SolidBrush(Color.Black)
        e.Graphics.DrawString(Me.Text, mFont, sBrush, mrectangle, fStr)
        sBrush.Dispose()
        fStr.Dispose()

    End Sub


End Class
