' Four text forms; Complet, value 0, is the default.
Namespace Couches.Geo
Public Enum TextEnum
    Complet
    Initiale
    CompletAnglais
    InitialeAnglais
End Enum
End Namespace
