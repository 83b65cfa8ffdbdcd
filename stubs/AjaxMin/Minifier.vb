' Stand-in for the Microsoft Ajax Minifier library (Microsoft.Ajax.Utilities), which no package
' registry serves, used by PROC GOOGLEMAPJS of 014 to minify the script it writes. Only the members
' the program calls: Minifier.MinifyJavaScript and the CodeSettings LocalRenaming and OutputMode.
' The minifying itself is handed on to the NUglify package.
Namespace Microsoft.Ajax.Utilities

    Public Enum LocalRenaming
        KeepAll
        KeepLocalizationVars
        CrunchAll
    End Enum

    Public Enum OutputMode
        SingleLine
        MultipleLines
    End Enum

    Public Class CodeSettings
        Public Property LocalRenaming As LocalRenaming = LocalRenaming.CrunchAll
        Public Property OutputMode As OutputMode = OutputMode.SingleLine
    End Class

    Public Class Minifier
        ''' <summary>
        ''' The minified script; on a syntax error the source is returned unchanged.
        ''' </summary>
        Public Function MinifyJavaScript(ByVal Source As String, ByVal Settings As CodeSettings) As String
            Dim S As New NUglify.JavaScript.CodeSettings
            S.LocalRenaming = CType(Settings.LocalRenaming, NUglify.JavaScript.LocalRenaming)
            S.OutputMode = If(Settings.OutputMode = OutputMode.SingleLine, NUglify.OutputMode.SingleLine, NUglify.OutputMode.MultipleLines)
            Dim R As NUglify.UglifyResult = NUglify.Uglify.Js(Source, S)
            If R.HasErrors Then Return Source
            Return R.Code
        End Function
    End Class

End Namespace
