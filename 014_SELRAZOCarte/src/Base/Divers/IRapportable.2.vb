' Places a statistical report for a MyVariable at x,y; one overload also takes an ID and
' ArrayList.
Imports SELRAZO.Parseur

Namespace Base.Divers
Public Interface IRapportable
    Sub SetRapportStatistique(ByVal V As MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean)
    Sub SetRapportStatistique(ByVal ID As String, ByVal V As MyVariable, ByVal A As ArrayList, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean)
    Sub RedrawRapports()
End Interface
End Namespace
