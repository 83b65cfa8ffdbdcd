' Requires the ability both to generate and to return selection syntax.
Namespace Interfaces
    Public Interface ISelectionnable
#Region "Méthodes"
        Function GenereSyntaxe() As String
        Function GetSyntaxe() As String
#End Region
    End Interface
End Namespace
