#Region "Namespace Imports"

Namespace Dessin.Colors

#End Region

    ''' <summary>
    ''' Represents style of border of cell in color grid.
    ''' </summary>
    Public Enum ColorCellBorderStyle

        ''' <summary>
        ''' Indicates no border.
        ''' </summary>
        None

        ''' <summary>
        ''' Indicates fixed, single-line border.
        ''' </summary>
        FixedSingle

        ''' <summary>
        ''' Indicates soft, double-line border with rounded style.
        ''' </summary>
        DoubleSoft

    End Enum

End Namespace
