' Name and path pair used for the library and name/path lists.
Namespace Configuration
Public Class MyXMLLib
    Public Nom As String
    Public Path As String
End Class
End Namespace
