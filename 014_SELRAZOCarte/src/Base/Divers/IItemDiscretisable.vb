' Adds a category to IQuadObject for each item; the category can be set directly or through
' SetCategorie with an IsMissing flag.
Imports Selrazo.Parseur.GeoProjections

Namespace Base.Divers
Public Interface IItemDiscretisable
    Inherits IQuadObject

    Sub SetCategorie(ByVal Value As String, ByVal IsMissing As Boolean)
    Property Categorie() As String
    Property Etiquettes() As Couches.MyEtiquettes
End Interface
End Namespace
