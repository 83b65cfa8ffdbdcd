' Nine anchor values used as IDockable's Ancre type; HautGauche (0) is the default.
Namespace Base.Divers
Public Enum AncreEnum
    HautGauche
    HautDroite
    BasGauche
    BasDroite
    Flottant
    Haut
    Bas
    Gauche
    Droite
End Enum
End Namespace
