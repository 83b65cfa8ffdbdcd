' Requires the ability to return syntax text for a map item.
Namespace Interfaces
    Public Interface ICarteItem
#Region "Méthodes"
        Function GetSyntaxe() As String
#End Region
    End Interface
End Namespace
