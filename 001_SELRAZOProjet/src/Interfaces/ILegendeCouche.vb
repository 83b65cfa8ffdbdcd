' Requires a layer legend to be able to return its syntax text.
Namespace Interfaces
    Public Interface ILegendeCouche
#Region "Méthodes"
        Function GetSyntaxe() As String
#End Region
    End Interface
End Namespace
