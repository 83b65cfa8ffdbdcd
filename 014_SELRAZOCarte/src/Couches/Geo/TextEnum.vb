' Four values numbered 0 to 3 in declaration order, so Complet is the default 0.
Namespace Couches.Geo
Public Enum TextEnum
    Complet
    Initiale
    CompletAnglais
    InitialeAnglais
End Enum
End Namespace
