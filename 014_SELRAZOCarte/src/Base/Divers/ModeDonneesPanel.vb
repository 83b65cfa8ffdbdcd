' Two values, Normal = 0 and Progress = 1, numbered in declaration order.
Namespace Base.Divers
Public Enum ModeDonneesPanel
    Normal
    Progress
End Enum
End Namespace
