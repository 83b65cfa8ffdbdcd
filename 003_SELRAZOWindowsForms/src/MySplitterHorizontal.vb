' The horizontal counterpart of MySplitter: a grip of two triangles and two short lines is painted
' centred on the control's width. A click whose X falls in the 50-pixel grip band toggles
' Orientation between Haut and Bas. OnMouseUp does not repaint itself, so the new state appears
' through the 100 ms timer's Invalidate calls. The orientation starts as Bas.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.ComponentModel.Design
Imports System.Windows.Forms.Design

Public Class MySplitterHorizontal
    Inherits Splitter

    Enum Oriente
        Haut
        Bas
    End Enum

    Dim WithEvents oTimer As New Timer
    Private mOriente As Oriente
    Private mColor As Color = Color.Black

    Public Sub New()
        MyBase.New()

        mOriente = Oriente.Bas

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
        ' The origin moves to the control's middle, 25 left and 2 up. With a 200 by 6 control
        ' the origin is (75, 1).
        e.Graphics.TranslateTransform(Me.Width / 2 - 25, Me.Height / 2 - 2)

        Dim aPoints(3) As PointF

        ' Bas puts the apex on top at (3,0) with the base along y=4. Haut flips the triangle, with
        ' the base along y=0 and the apex at (3,4).
        If Orientation = Oriente.Bas Then
            aPoints(0).X = 3 : aPoints(0).Y = 0
            aPoints(1).X = 0 : aPoints(1).Y = 4
            aPoints(2).X = 6 : aPoints(2).Y = 4
            aPoints(3).X = 3 : aPoints(3).Y = 0
        Else
            aPoints(0).X = 0 : aPoints(0).Y = 0
            aPoints(1).X = 3 : aPoints(1).Y = 4
            aPoints(2).X = 6 : aPoints(2).Y = 0
            aPoints(3).X = 0 : aPoints(3).Y = 0
        End If

        Dim mBrush As New SolidBrush(ColorItem)

        e.Graphics.FillPolygon(mBrush, aPoints)
        ' Offsets accumulate, so the lines begin 11 right of the first triangle and the second
        ' triangle lands 45 right of it. For a width of 200, the grip runs from x 75 to 126.
        e.Graphics.TranslateTransform(11, 0)

        Dim mPen As New Pen(ColorItem)
        e.Graphics.DrawLine(mPen, 0, 1, 28, 1)
        e.Graphics.DrawLine(mPen, 0, 3, 28, 3)
        mPen.Dispose()

        e.Graphics.TranslateTransform(34, 0)
        e.Graphics.FillPolygon(mBrush, aPoints)
        mBrush.Dispose()


        MyBase.OnPaint(e)
    End Sub

    Private Function IsInItem(ByVal X As Integer) As Boolean
        ' For a width of 200, the band is 75 < X < 125.
        Return (X > Me.Width / 2 - 25 AndAlso X < Me.Width / 2 + 25)
    End Function

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseMove(e)

        ' Outside the grip band the horizontal-split cursor shows; inside it, the hand cursor.
        Cursor = Cursors.HSplit

        If IsInItem(e.X) = True Then
            Cursor = Cursors.Hand
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If IsInItem(e.X) = True Then
            If Orientation = Oriente.Haut Then
                Orientation = Oriente.Bas
            Else
                Orientation = Oriente.Haut
            End If
        End If
        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As System.EventArgs)
        MyBase.OnMouseLeave(e)
        Cursor = Cursors.Default
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The repaint timer is stopped when the control is disposed.
        If disposing Then
            oTimer.Stop()
            oTimer.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub oTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles oTimer.Tick
        ' Every tick repaints, which is what makes orientation changes visible.
        Me.Invalidate()
    End Sub

End Class
