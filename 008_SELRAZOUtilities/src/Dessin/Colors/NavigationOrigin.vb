#Region "Namespace Imports"

Namespace Dessin.Colors

#End Region

    ''' <summary>
    ''' Specifies possible values for the search origin.
    ''' </summary>
    Public Enum NavigationOrigin

        ''' <summary>
        ''' Indicates none item search.
        ''' </summary>
        Begin

        ''' <summary>
        ''' Indicates of current item search.
        ''' </summary>
        Current

        ''' <summary>
        ''' Indicates of last item search.
        ''' </summary>
        [End]

    End Enum

End Namespace
