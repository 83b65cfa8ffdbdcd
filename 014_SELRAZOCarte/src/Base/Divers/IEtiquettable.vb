' Extends IAttributable with per-ID sets of IEtiquettes. Implementers look them up by ID and
' index, hit-test them at a point, add and remove them, propagate their properties and draw them,
' and also supply a per-ID quad index and an Integer ordering list.
Imports Selrazo.Carte.Couches
Imports Selrazo.Parseur.GeoProjections

Namespace Base.Divers
Public Interface IEtiquettable
    Inherits IAttributable

    Property CarteBounds() As MyRectangleF
    Property Etiquettes() As MyEtiquettes

    ReadOnly Property ListeEtiquettes() As List(Of String)
    ''' <summary>
    ''' Default property keyed by a String ID.
    ''' </summary>
    Default Property Etiquette(ByVal ID As String) As IEtiquettes
    Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes
    ReadOnly Property CountEtiquette() As Integer

    Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean
    Function IsOnEtiquette(ByVal Pt As Point) As Boolean
    Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes
    'Permet de savoir si les valeurs à Etiquete
    Function HasMacroTexteItems(ByVal ID As String) As Boolean

    Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer)
    Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of Parseur.GeoProjections.IQuadObject)

    ''' <summary>
    ''' Removal takes an ID and an index, whereas AddEtiquette takes the MyEtiquette object itself
    ''' plus an index.
    ''' </summary>
    Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer)
    Sub AddEtiquette(ByVal Et As MyEtiquette, ByVal Index As Integer)


    Sub ChangeProprietesItemsEtiquettes(ByVal ID As String)
    Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String)
    Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String)
    Sub RemoveEtiquettes(ByVal ID As String)

    ''' <summary>
    ''' Three overloads: one for all IDs, one for a single ID, and one for a single ID with an
    ''' nImage Integer.
    ''' </summary>
    Sub RedrawEtiquettes()
    Sub RedrawEtiquettes(ByVal ID As String)
    Sub RedrawEtiquettes(ByVal ID As String, ByVal nImage As Integer)
    Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF, ByVal BoundsImage As Rectangle)
End Interface
End Namespace
