' Adds an item, or modifies one by ID or without one.
Namespace Base.Divers
Public Interface IDrawable
    Sub AddNewItem()
    Sub ModifyItem(ByVal ID As String)
    Sub ModifyItem()
End Interface
End Namespace
