' Nine values used by IDockable.Ancre and IDockable.SetAncrage, numbered 0 to 8 in declaration
' order, so Flottant is 4.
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
