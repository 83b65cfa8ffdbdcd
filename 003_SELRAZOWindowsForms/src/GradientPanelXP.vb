' Draws a gradient behind the panel's children: the constructor makes every resize repaint the
' whole panel, double-buffered, and OnPaintBackground fills the client area with a new brush on
' each paint.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' Panel painted with a BackColor1 to BackColor2 gradient in the Gradient direction.
''' </summary>
Public Class GradientPanelXP
    Inherits Panel

    Public Sub New()
        ' ResizeRedraw rescales the gradient to the new size instead of painting only the
        ' uncovered strip.
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
    End Sub

    Public Property BackColor1 As Color = SystemColors.Control
    Public Property BackColor2 As Color = Color.White
    Public Property Gradient As LinearGradientMode = LinearGradientMode.Vertical

    ''' <summary>
    ''' Panel hides Text, so these attributes show it in the designer and save it.
    ''' </summary>
    <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> _
    Public Overrides Property Text As String
        Get
            Return MyBase.Text
        End Get
        Set(ByVal value As String)
            MyBase.Text = value
        End Set
    End Property

    Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
        ' LinearGradientBrush throws on a rectangle with zero width or height, so an empty panel
        ' paints nothing.
        If Width < 1 OrElse Height < 1 Then Return
        Using B As New LinearGradientBrush(ClientRectangle, BackColor1, BackColor2, Gradient)
            e.Graphics.FillRectangle(B, ClientRectangle)
        End Using
    End Sub
End Class
