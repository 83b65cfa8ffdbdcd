' Database-specific exception type whose three constructors pass an optional message and inner
' exception straight to Exception.
Imports Selrazo.Parseur

Namespace Database
Public Class MyDatabaseException : Inherits Exception
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)
    End Sub

End Class
End Namespace
