' Declares the settings of an interior fill: two colours, a gradient kind with two tuning values,
' a hatch style, an opacity and a centre point. Flags switch the background, the gradient and the
' hatching on or off.
#Region "Imports"
Imports System.Drawing.Drawing2D
#End Region

Public Interface IInterieur

    Enum TypeDegrade
        Horizontal = 0
        Vertical = 1
        Aucun = 3
        CentreVertical = 4
        CentreHorizontal = 5
        Radial = 6
        ' The names the fills of 008 give the same gradients.
        LinAiVsHMx = Horizontal
        LinAiVsVMx = Vertical
        Erf = CentreVertical
        Sigma = CentreHorizontal
        ''' <summary>
        ''' Rectangle and Vierge both resolve to Radial, so three names share the value 6.
        ''' </summary>
        Rectangle = Radial
        Vierge = Radial
    End Enum

    Property Col1() As Color
    Property Col2() As Color
    Property BackDegrade() As TypeDegrade
    Property BackDegradeSigma() As Single
    Property BackDegradeVitesse() As Single
    Property IsBack() As Boolean
    Property IsDegrade() As Boolean
    Property IsHachure() As Boolean
    Property TypeHachure() As HatchStyle
    Property Opacite() As Integer ' Opacité du fond
    Property Centre() As Point
End Interface
