#Region "Namespace Imports"

Namespace Dessin.Colors

#End Region

    ''' <summary>
    ''' Specifies possible editing modes for user-defined colors.
    ''' </summary>
    Public Enum ColorEditingMode

        ''' <summary>
        ''' Indicates that the editing is disallowed.
        ''' </summary>
        None

        ''' <summary>
        ''' Indicates that editing is allowed for user-defined colors only.
        ''' </summary>
        CustomOnly

        ''' <summary>
        ''' Indicates that editing is allowed for all colors.
        ''' </summary>
        Both

    End Enum

End Namespace
