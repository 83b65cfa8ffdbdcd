' Two values, Grouper = 0 and Dissocier = 1, numbered in declaration order.
Namespace Base.Divers
Public Enum LegendeGroupeType
    Grouper
    Dissocier
End Enum
End Namespace
