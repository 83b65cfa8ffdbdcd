#Region "Namespace Imports"

Namespace Dessin.Colors

#End Region

    ''' <summary>
    ''' Specifies the sort order for the colors within the <see cref="ColorCollection"/> class.
    ''' </summary>
    Public Enum ColorCollectionSortOrder

        ''' <summary>
        ''' Specifies that the colors should be sorted by the hue value.
        ''' </summary>
        Hue

        ''' <summary>
        ''' Specifies that the colors should be sorted by the brightness value.
        ''' </summary>
        Brightness

        ''' <summary>
        ''' Specifies that the colors should be sorted by the value value.
        ''' </summary>
        Value

    End Enum

End Namespace
