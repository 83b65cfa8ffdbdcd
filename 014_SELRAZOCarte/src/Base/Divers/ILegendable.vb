' Declares name and label strings, a read-only parent type, a MyLegends value and two redraw entry
' points.
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base.Variables

Namespace Base.Divers
Public Interface ILegendable

    Property NomCouche() As String
    Property LabelCouche() As String

    ReadOnly Property TypeParent() As Fonctions.TypeDeParent
    Property Legende() As MyLegends


    Sub RedrawLegende()
    Sub RedrawLegendeDiagrammes()

End Interface
End Namespace
