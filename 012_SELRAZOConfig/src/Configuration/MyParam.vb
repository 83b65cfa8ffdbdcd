' A named string value; the constructor sets both Nom and Value.
Namespace Configuration
Public Class MyParam
    Sub New(ByVal Nom As String, ByVal value As String)
        Me.Nom = Nom
        Me.Value = value
    End Sub
    Public Nom As String
    Public Value As String
End Class
End Namespace
