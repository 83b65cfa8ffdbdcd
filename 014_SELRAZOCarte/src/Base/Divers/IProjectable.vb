' Holds an IProjection, receives one through SetProjectionBeforeProjecting, and recomputes bounds.
Imports SELRAZO.Parseur.GeoProjections

Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base.Symboles.Fonctions

Namespace Base.Divers
Public Interface IProjectable

    Property Projection() As IProjection
    Sub SetProjectionBeforeProjecting(ByVal Pr As IProjection)
    Sub RecalculBounds()
End Interface
End Namespace
