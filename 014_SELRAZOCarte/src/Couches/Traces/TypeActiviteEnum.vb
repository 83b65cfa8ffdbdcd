' Four values numbered 0 to 3; Vélo and Randonnée are accented identifiers, which VB allows.
Namespace Couches.Traces
Public Enum TypeActiviteEnum
    Course
    Vélo
    Randonnée
    Voiture
End Enum
End Namespace
