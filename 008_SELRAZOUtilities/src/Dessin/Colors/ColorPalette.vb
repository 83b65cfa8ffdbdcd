#Region "Namespace Imports"

Namespace Dessin.Colors

#End Region

    ''' <summary>
    ''' Specifies possible palette values.
    ''' </summary>
    Public Enum ColorPalette

        ''' <summary>
        ''' Indicates none palette.
        ''' </summary>
        None

        ''' <summary>
        ''' Indicates named colors palette.
        ''' </summary>
        Named

        ''' <summary>
        ''' Indicates Office 2010 palette.
        ''' </summary>
        Office2010

        ''' <summary>
        ''' Indicates palette of colors from Paint.Net application.
        ''' </summary>
        Paint

        ''' <summary>
        ''' Indicates standard palette.
        ''' </summary>
        Standard

        ''' <summary>
        ''' Indicates web safe palette.
        ''' </summary>
        WebSafe

        ''' <summary>
        ''' Indicates standard 256-color palette.
        ''' </summary>
        Standard256

        ''' <summary>
        ''' Indicates Cynorel palette.
        ''' </summary>
        Cynorel

    End Enum

End Namespace
