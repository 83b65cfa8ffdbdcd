' Declares where a dockable element sits: Rectangle bounds, an AncreEnum anchor that can be set
' directly or through SetAncrage, and links to its DockManager and ICarte.
Imports Selrazo.Parseur.GeoProjections

Namespace Base.Divers
Public Interface IDockable


    Property Bounds() As Rectangle
    Property CadreDispo() As Rectangle
    Property Ancre() As AncreEnum
    Property DockManager() As MyDockManager
    Property Carte() As ICarte
    Property Calque() As String
    Property IsAffiche() As Boolean
    Property IsCadre() As Boolean


    Sub GetProprietesFromGroupe(ByVal g As MyDockManager)

    Sub SetAncrage(ByVal A As AncreEnum)
End Interface
End Namespace
