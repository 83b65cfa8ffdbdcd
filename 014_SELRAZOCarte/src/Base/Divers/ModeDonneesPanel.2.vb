' Data panel modes; Normal is 0 and thus the default.
Namespace Base.Divers
Public Enum ModeDonneesPanel
    Normal
    Progress
End Enum
End Namespace
