''' <summary>
''' A Panel that turns on user painting and double buffering at construction, so its drawing
''' repaints without flicker on every resize.
''' </summary>
Public Class MyPanel
    Inherits Panel

    Public Sub New()
        SetStyle(ControlStyles.ResizeRedraw Or _
                ControlStyles.UserPaint Or _
                ControlStyles.ContainerControl Or ControlStyles.Selectable Or _
                ControlStyles.AllPaintingInWmPaint Or _
                ControlStyles.DoubleBuffer, True)
    End Sub

End Class
