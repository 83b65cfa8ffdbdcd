' Declares an item placed by a MyDockManager: Rectangle bounds and available frame, an AncreEnum
' anchor, its owning ICarte and calque name, and display flags.
Imports SELRAZO.Carte.Couches.Geo
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Rapports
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
