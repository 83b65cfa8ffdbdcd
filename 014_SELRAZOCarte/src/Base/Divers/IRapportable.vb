' Declares two interfaces. IRequetable is for objects backed by a MyDatabase with stored queries.
' IRapportable extends ILegendable with an ID index, a MyTable and MyRapportStatistiques.
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Couches
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Data.Formes.Database
Imports System.Collections
Imports Selrazo.Data.Database
Imports Selrazo.Config

Namespace Base.Divers
Public Interface IRequetable

    ReadOnly Property Database() As MyDatabase
    ReadOnly Property IsDatabaseTable() As Boolean
    ReadOnly Property DatabaseTable() As MyDatabaseTable
    Property DonneesView() As DatabaseDonneeView
    Property Requetes() As MyDatabaseRequetes


    ''' <summary>
    ''' Query Index can be run with no row, with a single RowID, or with a MyRowIDArray such as the
    ''' one IAttributable.SelectRegion returns.
    ''' </summary>
    Sub ExecuteQueury(ByVal Index As Integer)
    Sub ExecuteQueury(ByVal Index As Integer, ByVal RowID As Integer)
    Sub ExecuteQueury(ByVal Index As Integer, ByVal RowIDs As Config.Index.MyRowIDArray)
    Sub SetProprietesRequetes()

    Sub CloseDonneesView()

End Interface

Public Interface IRapportable
    Inherits ILegendable

    Property IDIndex() As Integer
    Property TableSELRAZO() As MyTable
    Property RapportStatistiques() As MyRapportStatistiques


    Sub SetRapportStatistique(ByVal V As MyVariable, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean)
    ''' <summary>
    ''' The longer overload adds an ID and an ArrayList to the variable, the x and y position and
    ''' the redraw flag.
    ''' </summary>
    Sub SetRapportStatistique(ByVal ID As String, ByVal V As MyVariable, ByVal A As ArrayList, ByVal x As Integer, ByVal y As Integer, ByVal Redessine As Boolean)
    Sub RedrawRapports()

End Interface
End Namespace
