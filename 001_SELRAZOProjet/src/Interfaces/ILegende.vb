' Requires the ability to return syntax text for a legend.
Namespace Interfaces
    Public Interface ILegende
#Region "Méthodes"
        Function GetSyntaxe() As String
#End Region
    End Interface
End Namespace
