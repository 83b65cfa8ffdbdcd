' Declares, inside the partial procedure class, a nested warning exception and the delegate
' signatures for its events. The events cover panel display by index, a produced map control,
' compile requests with silent and forced flags, data-file copies without decompression, and log
' lines.
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur
Imports Selrazo.Config

Namespace Procedures

    Partial Public Class ClasseProcCOUCHEMSH : Implements IDisposable

        Partial Private Class MyAttentionException : Inherits Exception
            Public Sub New(ByVal message As String, ByVal Op As Config.MyOption)
                ' The message spans three ATTENTION lines: the option name with a note that
                ' processing continues, the given text, then the option's own ToString.
                MyBase.New("ATTENTION:" & ControlChars.Tab & "Option " & Op.Nom & ". Le traitement continue." & ControlChars.CrLf & "ATTENTION:" & ControlChars.Tab & message & ControlChars.CrLf & "ATTENTION:" & ControlChars.Tab & Op.ToString)
            End Sub
            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        Public Delegate Sub AffichePanelEventHandler(ByVal Index As Short, ByVal Info As String)
        Public Delegate Sub CarteProductedEventHandler(ByVal GR As CartesControl)
        Public Delegate Sub CompileEventHandler(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Public Delegate Sub CopieFicSansDecompEventHandler(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        Public Delegate Sub InfoLogEventHandler(ByVal Info As String)

    End Class

End Namespace
