' Numbered links: LinkNb counts them; text and action take Short indices.
Namespace Base.Divers
Public Interface ILinkAction
    ReadOnly Property LinkNb() As Short
    Function LinkText(ByVal Index As Short) As String
    Function LinkAction(ByVal Index As Short) As Boolean
End Interface
End Namespace
