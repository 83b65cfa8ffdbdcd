' Two legend redraws, inherited by IDiscretisable and IEtiquettable.
Namespace Base.Divers
Public Interface ILegendable
    Sub RedrawLegende()
    Sub RedrawLegendeDiagrammes()
End Interface
End Namespace
