' Four line kinds, straight (Droite) or curved (Courbe), each Normale or Bizaute.
Namespace Dessin
Public Enum TypeLigneEnum
    DroiteNormale = 0
    CourbeNormale = 1
    DroiteBizaute = 2
    CourbeBizaute = 3
End Enum
End Namespace
