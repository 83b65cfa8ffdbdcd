' Three item-editing hooks; ModifyItem comes in two overloads, with and without a String ID.
Namespace Base.Divers
Public Interface IDrawable
    Sub AddNewItem()
    Sub ModifyItem(ByVal ID As String)
    Sub ModifyItem()
End Interface
End Namespace
