Namespace Interfaces
    ''' <summary>
    ''' The diagram tools (Batons, Disques, Secteurs, SecteursAffrontes, Symboles): a diagram legend
    ''' links only to them.
    ''' </summary>
    Public Interface IDiagramme
    End Interface
End Namespace
