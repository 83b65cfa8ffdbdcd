''' <summary>
''' Declares AsyncBaseControl with assembly-only (Friend) visibility and no members in this
''' declaration.
''' </summary>
Friend Class AsyncBaseControl

End Class
