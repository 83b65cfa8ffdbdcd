''' <summary>
''' Gradient band of HoverGradientButtons. With AutoArrange, its buttons are laid out in the order
''' of Controls along AutoArrangeDirection, AutoArrangMargin from the start and
''' AutoArrangeButtonSpace apart, centred across the band.
''' </summary>
Public Class HoverButtonBand
    Inherits GradientPanelXP
    Implements System.ComponentModel.ISupportInitialize

    ''' <summary>
    ''' Horizontal is 1 and Vertical 2: the bands of XML tool windows set the orientation of their
    ''' bar plus one.
    ''' </summary>
    Public Enum HowReorder
        Horizontal = 1
        Vertical = 2
    End Enum

    Public Property AutoArrange As Boolean = False
    Public Property AutoArrangMargin As Integer = 2
    Public Property AutoArrangeButtonSpace As Integer = 2
    Public Property AutoArrangeDirection As HowReorder = HowReorder.Horizontal
    Public Property ImageList As ImageList

    ''' <summary>
    ''' Adds a square button of side Width, with ImageString for its icon and Tag for its action.
    ''' </summary>
    Public Function AddBoutonBand(ByVal ToolTipText As String, ByVal Width As Integer, ByVal Tag As String, ByVal ImageString As String) As HoverGradientButton
        Dim B As New HoverGradientButton With {.Size = New Size(Width, Width), .Tag = Tag, .ToolTipActive = True, .BackColor1 = BackColor1, .BackColor2 = BackColor2}
        B.ToolTipText = ToolTipText
        B.ImageString = ImageString
        Controls.Add(B)
        Return B
    End Function

    ''' <summary>
    ''' Adds a button of the band's height whose action is Tag; the tool window that owns the band
    ''' gives it its tooltip and icon from Tag afterwards.
    ''' </summary>
    Public Function AddBoutonBand(ByVal Tag As String) As HoverGradientButton
        Return AddBoutonBand("", 26, Tag, "")
    End Function

    ''' <summary>
    ''' The designers of the bands' windows bracket their settings with these; a band needs
    ''' nothing done.
    ''' </summary>
    Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
    End Sub
    Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
    End Sub

    Protected Overrides Sub OnLayout(ByVal levent As LayoutEventArgs)
        MyBase.OnLayout(levent)
        If Not AutoArrange Then Return
        Dim P As Integer = AutoArrangMargin
        For Each C As Control In Controls
            If AutoArrangeDirection = HowReorder.Vertical Then
                C.Location = New Point((Width - C.Width) \ 2, P)
                P += C.Height + AutoArrangeButtonSpace
            Else
                C.Location = New Point(P, (Height - C.Height) \ 2)
                P += C.Width + AutoArrangeButtonSpace
            End If
        Next
    End Sub
End Class

''' <summary>
''' Band of the window buttons of the older main window: one HoverGradientButtonDeroulant a window.
''' </summary>
Public Class HoverButtonBandDeroulant
    Inherits HoverButtonBand

    Public Function AddButton(ByVal B As HoverGradientButtonDeroulant) As HoverGradientButtonDeroulant
        Controls.Add(B)
        Return B
    End Function
    Public Sub RemoveButton(ByVal B As HoverGradientButtonDeroulant)
        Controls.Remove(B)
    End Sub
End Class
