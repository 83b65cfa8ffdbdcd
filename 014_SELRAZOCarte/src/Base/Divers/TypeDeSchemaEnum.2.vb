' Scheme kinds matching IDiscretisable's colour, bullet and border loaders.
Namespace Base.Divers
Public Enum TypeDeSchemaEnum
    Couleurs
    Puces
    Bordures
End Enum
End Namespace
