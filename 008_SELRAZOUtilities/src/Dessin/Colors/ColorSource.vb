#Region "Namespace Imports"

Namespace Dessin.Colors

#End Region

    ''' <summary>
    ''' Specifies possible values for the source of color in collection.
    ''' </summary>
    Public Enum ColorSource

        ''' <summary>
        ''' Indicates none colors to attach.
        ''' </summary>
        None

        ''' <summary>
        ''' Indicates standard colors attach.
        ''' </summary>
        Standard

        ''' <summary>
        ''' Indicates custom colors attach.
        ''' </summary>
        Custom

    End Enum

End Namespace
