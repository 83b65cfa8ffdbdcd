' Three values, Centre = 0, Gauche = 1 and Droite = 2, numbered in declaration order.
Namespace Base.Divers
Public Enum AlignementEnum
    Centre
    Gauche
    Droite
End Enum
End Namespace
