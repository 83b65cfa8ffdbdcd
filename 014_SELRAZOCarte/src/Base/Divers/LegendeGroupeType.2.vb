' Two legend grouping modes; Grouper, value 0, is the default.
Namespace Base.Divers
Public Enum LegendeGroupeType
    Grouper
    Dissocier
End Enum
End Namespace
