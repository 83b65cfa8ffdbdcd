' Requires the ability to return syntax text for a diagram legend.
Namespace Interfaces
    Public Interface ILegendeDiagramme
#Region "Méthodes"
        Function GetSyntaxe() As String
#End Region
    End Interface


End Namespace
