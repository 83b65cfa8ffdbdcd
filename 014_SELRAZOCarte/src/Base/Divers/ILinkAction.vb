' Exposes LinkNb entries; each has text and an action returning a Boolean, both selected by a
' Short index.
Namespace Base.Divers
Public Interface ILinkAction
    ReadOnly Property LinkNb() As Short
    Function LinkText(ByVal Index As Short) As String
    Function LinkAction(ByVal Index As Short) As Boolean
End Interface
End Namespace
