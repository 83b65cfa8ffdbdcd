' Runs query Index alone, with one Integer row ID, or with a MyRowIDArray, and manages the data
' view.
Imports SELRAZO.Data
Imports SELRAZO.Carte.Base

Namespace Base.Divers
Public Interface IRequetable

    Sub ExecuteQueury(ByVal Index As Integer)
    Sub ExecuteQueury(ByVal Index As Integer, ByVal RowID As Integer)
    Sub ExecuteQueury(ByVal Index As Integer, ByVal RowIDs As SELRAZO.Data.Database.Index.MyRowIDArray)
    Sub SetProprietesRequetes()
    Sub CloseDonneesView()
End Interface
End Namespace
