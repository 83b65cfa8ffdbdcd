' Declares the label contract for a legendable layer: indexed access to IEtiquettes per item ID,
' hit-testing by Short coordinates or by Point, and adding, removing, restyling and redrawing
' labels per ID or all at once.
Imports System.Drawing
Imports SELRAZO.Carte.Base.Divers

Namespace Base.Divers
Public Interface IEtiquettable
    Inherits ILegendable

    ''' <summary>
    ''' Parameterised property keyed by both an item ID and an Integer index, so one ID can hold
    ''' several labels.
    ''' </summary>
    Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As SELRAZO.Carte.Couches.IEtiquettes
    Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean
    Function IsOnEtiquette(ByVal Pt As Point) As Boolean
    Function GetEtiquette(ByVal PositionSouris As Point) As SELRAZO.Carte.Couches.IEtiquettes
    Function HasMacroTexteItems(ByVal ID As String) As Boolean
    Sub RemoveEtiquette(ByVal ID As String, ByVal Index As Integer)
    Sub AddEtiquette(ByVal Et As SELRAZO.Carte.Couches.MyEtiquette, ByVal Index As Integer)
    Sub ChangeProprietesItemsEtiquettes(ByVal ID As String)
    Sub ChangeProprietesItemsTexteEtiquettes(ByVal ID As String)
    Sub ChangeProprietesItemsEtiquettesSansTexte(ByVal ID As String)
    Sub RemoveEtiquettes(ByVal ID As String)
    Sub RedrawEtiquettes()
    Sub RedrawEtiquettes(ByVal ID As String)
    Sub RedrawEtiquettes(ByVal ID As String, ByVal nImage As Integer)
End Interface
End Namespace
