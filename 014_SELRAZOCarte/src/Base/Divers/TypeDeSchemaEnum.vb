' Six scheme kinds numbered 0 to 5; IDiscretisable.TypeDeSchema holds one of them.
Namespace Base.Divers
Public Enum TypeDeSchemaEnum
    Couleurs
    Puces
    Bordures
    TexteEtiquettes
    FondEtiquettes
    Fleches
End Enum
End Namespace
