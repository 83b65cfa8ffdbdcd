' Shape of a subroutine read from XML before MySubRoutines turns it into a MySubRoutine.
Namespace Configuration
Public Class MyXMLSubroutine
    Public Nom As String
    Public Corps As String
    Public Definition As String
    Public Params As IEnumerable(Of String)
End Class
End Namespace
