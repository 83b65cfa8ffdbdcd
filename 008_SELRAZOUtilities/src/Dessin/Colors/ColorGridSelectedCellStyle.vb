#Region "Namespace Imports"

Namespace Dessin.Colors

#End Region

    ''' <summary>
    ''' Represents the layout of the selected cell.
    ''' </summary>
    Public Enum ColorGridSelectedCellStyle

        ''' <summary>
        ''' Indicates that selected cell is not rendered in special style.
        ''' </summary>
        None

        ''' <summary>
        ''' Indicates standard selected cell style with additional focus rectangle.
        ''' </summary>
        Standard

        ''' <summary>
        ''' Indicates zoomed selected cell style with additional visual indication of configurability and focus.
        ''' </summary>
        Zoomed

    End Enum

End Namespace
