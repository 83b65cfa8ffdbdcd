' Contract for a data view that exposes its vertical scrollbar and searches its rows. Searches can
' return every matching row ID, a single index found from a start position in either direction, or
' the rows matching a multi-criteria phrase.
Imports Selrazo.Config.Index

Public Interface IDonneesControl
    Property VerticalScroll() As System.Windows.Forms.VScrollBar
    ReadOnly Property IsFondDeCarte() As Boolean
    Function RechercheTout(ByVal Variable As String, ByVal Valeur As String, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As MyRowIDArray
    Function RechercheUnElement(ByVal Variable As String, ByVal Valeur As String, ByVal iDeb As Integer, ByVal VersLeBas As Boolean, ByVal CaseSensitive As Boolean, ByVal Partielle As Boolean) As Integer
    Function RechercheMultiCriteres(ByVal Phrase As String) As MyRowIDArray
End Interface
