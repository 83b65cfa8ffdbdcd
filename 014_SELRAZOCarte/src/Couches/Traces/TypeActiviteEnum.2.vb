' Four activity kinds; Vélo and Randonnée are accented identifiers, legal in VB.
Namespace Couches.Traces
Public Enum TypeActiviteEnum
    Course
    Vélo
    Randonnée
    Voiture
End Enum
End Namespace
