Imports Selrazo.Config

Namespace Procedures
''' <summary>
''' Holds the events and message types for the IMPORT step.
''' </summary>
Public Class ClasseProcIMPORT
    Public Event InfoLog(ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)

    ''' <summary>
    ''' Informations Log
    ''' </summary>
    ''' <param name="Info"></param>
    ''' <remarks></remarks>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    ''' <summary>
    ''' Silent and Forced arrive as text and go through CBool. Only "True", "False" or numeric text
    ''' convert; anything else throws InvalidCastException.
    ''' </summary>
    Protected Sub onCompile(ByVal Code As String, ByVal Silent As String, ByVal Forced As String)
        RaiseEvent Compile(Code, CBool(Silent), CBool(Forced))
    End Sub
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)

        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)

        End Sub

        ''' <summary>
        ''' Same two-line layout as the error message, but prefixed ATTENTION and stating that
        ''' processing continues.
        ''' </summary>
        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)

        End Sub

    End Class
End Class
End Namespace
