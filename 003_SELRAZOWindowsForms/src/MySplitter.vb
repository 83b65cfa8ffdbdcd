' A vertical splitter that paints a small grip centred on its height: two triangles around a pair
' of short lines. A click inside the grip band flips Orientation, which turns both triangles the
' other way. OnMouseUp does not repaint, so a 100 ms timer that keeps invalidating the control is
' what makes the flip appear. IsInItem defines the 50-pixel band used both for the click and for
' the hand cursor.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Public Class MySplitter
    Inherits Splitter

    Enum Oriente
        Droite
        Gauche
    End Enum

    Dim WithEvents oTimer As New Timer
    Private mOriente As Oriente
    Private mColor As Color = Color.Black

    Public Sub New()
        MyBase.New()

        mOriente = Oriente.Gauche

        oTimer.Enabled = True
        oTimer.Interval = 100

        Me.SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.DoubleBuffer Or ControlStyles.UserPaint, True)
    End Sub

    Public Property Orientation() As Oriente
        Get
            Return mOriente
        End Get
        Set(ByVal value As Oriente)
            mOriente = value
        End Set
    End Property
    Public Property ColorItem As Color
        Get
            Return mColor
        End Get
        Set(ByVal value As Color)
            mColor = value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' The origin moves to the client rectangle's middle, 2 left and 25 up. With a 6 by 200 client
        ' area the origin is (1, 75).
        e.Graphics.TranslateTransform(Me.ClientRectangle.Width / 2 - 2, Me.ClientRectangle.Height / 2 - 25)

        Dim aPoints(3) As PointF

        ' Gauche puts the apex at x=0 and the base at x=5, so the triangles point toward smaller
        ' x. The other value puts the base at x=0 and the apex at x=4.
        If Orientation = Oriente.Gauche Then
            aPoints(0).X = 0 : aPoints(0).Y = 3
            aPoints(1).X = 5 : aPoints(1).Y = 0
            aPoints(2).X = 5 : aPoints(2).Y = 6
            aPoints(3).X = 0 : aPoints(3).Y = 3
        Else
            aPoints(0).X = 0 : aPoints(0).Y = 0
            aPoints(1).X = 4 : aPoints(1).Y = 3
            aPoints(2).X = 0 : aPoints(2).Y = 6
            aPoints(3).X = 0 : aPoints(3).Y = 0
        End If

        Dim mBrush As New SolidBrush(ColorItem)

        e.Graphics.FillPolygon(mBrush, aPoints)
        ' Translations add up. The lines start 11 below the first triangle, and the second
        ' triangle sits 45 below it. With a height of 200, the grip covers y 75 to 126.
        e.Graphics.TranslateTransform(0, 11)

        Dim mPen As New Pen(ColorItem)
        e.Graphics.DrawLine(mPen, 1, 0, 1, 28)
        e.Graphics.DrawLine(mPen, 3, 0, 3, 28)
        mPen.Dispose()

        e.Graphics.TranslateTransform(0, 34)
        e.Graphics.FillPolygon(mBrush, aPoints)
        mBrush.Dispose()

        MyBase.OnPaint(e)
    End Sub

    Private Function IsInItem(ByVal Y As Integer) As Boolean
        ' For a height of 200, the band is 75 < Y < 125, about the span of the drawn grip.
        Return (Y > Me.Height / 2 - 25 AndAlso Y < Me.Height / 2 + 25)
    End Function

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        Cursor = Cursors.VSplit
        If IsInItem(e.Y) = True Then
            Cursor = Cursors.Hand
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If IsInItem(e.Y) = True Then
            If Orientation = Oriente.Droite Then
                Orientation = Oriente.Gauche
            Else
                Orientation = Oriente.Droite
            End If
        End If
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Cursor = Cursors.Default
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                ' The timer is stopped and released together with the control, so its ticks end.
                oTimer.Stop()
                oTimer.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        ' The control repaints ten times a second whether or not anything changed.
        Me.Invalidate()
    End Sub

End Class
