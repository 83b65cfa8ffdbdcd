' Keeps the graph items of a chart in one list and groups them by item type and group number. Add
' subscribes the collection to each item's DrawItem event and, for series items, to
' DataSourceChanged, so both reach listeners of the collection. Remove detaches those handlers and
' raises RemovedItem. Drawing, lookup and removal select items by type alone or by type and group,
' and RemoveGroupe renumbers the groups that follow the removed one.
Imports Selrazo.Utilities.Dessin
Imports System.Drawing

<Serializable()> Public Class MyGraphItems
    Inherits CollectionBase

    ''' <summary>
    ''' Reading an index outside the list, or an entry that is not a MyGraphItemFactory, returns
    ''' Nothing instead of throwing.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyGraphItemFactory
        Get
            Try
                Return CType(MyBase.List(Index), MyGraphItemFactory)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As MyGraphItemFactory)
            ' The setter stores the item without subscribing to its events, unlike Add.
            MyBase.List(Index) = Value
        End Set
    End Property

    Public Event DrawItem(ByVal It As IGraphItem)
    Public Event RemovedItem(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
    Public Event DataSourceChanged(ByVal Sender As Graph.MyGraphItemSerie)

    Public Sub Add(ByVal Lig As MyGraphItemFactory)
        AddHandler Lig.DrawItem, AddressOf OnDrawItem
        If TypeOf Lig Is MyGraphItemSerie Then
            AddHandler CType(Lig, MyGraphItemSerie).DataSourceChanged, AddressOf OnDataSourceChanged
        End If
        MyBase.List.Add(Lig)
    End Sub

    ''' <summary>
    ''' An out-of-range index is ignored, and any exception during removal is swallowed. RemovedItem
    ''' is raised only after the item has left the list, with the type and group the item had.
    ''' </summary>
    Public Sub Remove(ByVal Index As Integer)
        If Index > MyBase.Count - 1 Or Index < 0 Then Exit Sub
        Try
            Dim It As MyGraphItemFactory = Me.Item(Index)
            RemoveHandler It.DrawItem, AddressOf OnDrawItem
            If TypeOf It Is MyGraphItemSerie Then
                RemoveHandler CType(It, MyGraphItemSerie).DataSourceChanged, AddressOf OnDataSourceChanged
            End If
            MyBase.List.Remove(It)
            OnRemovedItems(It.Type, It.Groupe)
        Catch ex As Exception
        End Try

    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal T As IGraphItem.TypeItem)
        Dim It As MyGraphItemFactory
        For Each It In MyBase.List
            If It.Type = T Then
                It.Draw(g)
            End If
        Next
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
        Dim It As MyGraphItemFactory
        For Each It In MyBase.List
            If It.Type = T AndAlso It.Groupe = Groupe Then
                It.Draw(g)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Maps the key "Type Groupe", the type name and group number joined by a space, to the first
    ''' item found for that pair, giving one representative item per group.
    ''' </summary>
    Public Function GetListeGroupe() As Hashtable
        Dim Listeg As Hashtable = New Hashtable
        Dim lig As MyGraphItemFactory
        Dim i As Integer
        Dim l As String
        For i = 0 To MyBase.List.Count - 1
            lig = Item(i)
            l = lig.Type.ToString & " " & lig.Groupe.ToString
            If Not Listeg.ContainsKey(l) Then
                Listeg.Add(l, lig)
            End If
        Next
        Return Listeg
    End Function

    ''' <summary>
    ''' Counts the distinct group numbers for type T. For example, items in groups 0, 0 and 2 give
    ''' 2.
    ''' </summary>
    Public Function CountGroupe(ByVal T As IGraphItem.TypeItem) As Integer
        Dim Listeg As ArrayList = New ArrayList
        Dim lig As MyGraphItemFactory
        Dim i As Integer
        For i = 0 To MyBase.List.Count - 1
            lig = Item(i)
            If lig.Type = T Then
                If Listeg.Contains(lig.Groupe) = False Then
                    Listeg.Add(lig.Groupe)
                End If
            End If
        Next
        Return Listeg.Count
    End Function

    ''' <summary>
    ''' Goes through Remove from the last index down, so each item has its handlers detached and
    ''' RemovedItem raised, and the indexes still to visit stay valid.
    ''' </summary>
    Public Overloads Sub Clear()
        For i = Me.Count - 1 To 0 Step -1
            Me.Remove(i)
        Next
    End Sub

    ''' <summary>
    ''' Indexes are collected in ascending order and removed from the highest down, so earlier
    ''' removals do not shift the rest. Higher groups of the same type then move down by one:
    ''' removing group 1 from groups 0, 1, 2 and 3 leaves 0, 1 and 2.
    ''' </summary>
    Public Sub RemoveGroupe(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
        Dim ListeSup As ArrayList = New ArrayList
        Dim lig As MyGraphItemFactory
        Dim l As MyGraphItemFactory
        Dim i As Integer
        For i = 0 To MyBase.List.Count - 1
            lig = Item(i)
            If lig.Type = T AndAlso lig.Groupe = Groupe Then
                ListeSup.Add(i)
            End If
        Next
        For i = ListeSup.Count - 1 To 0 Step -1
            Me.Remove(CInt(ListeSup.Item(i)))
        Next

        For i = 0 To MyBase.List.Count - 1
            l = Item(i)
            If l.Type = T AndAlso l.Groupe > Groupe Then
                l.Groupe -= 1
            End If
        Next

    End Sub

    Public Function GroupeExiste(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer) As Boolean
        Dim It As MyGraphItemFactory
        For Each It In MyBase.List
            If It.Type = T AndAlso It.Groupe = Groupe Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first item of type T in list order, or Nothing.
    ''' </summary>
    Public Function GetGraphItem(ByVal T As IGraphItem.TypeItem) As MyGraphItemFactory
        Dim It As MyGraphItemFactory
        For Each It In MyBase.List
            If It.Type = T Then
                Return It
            End If
        Next
        Return Nothing
    End Function

    Public Function GetGraphItem(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer) As MyGraphItemFactory
        Dim It As MyGraphItemFactory
        For Each It In MyBase.List
            If It.Type = T AndAlso It.Groupe = Groupe Then
                Return It
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The result holds the same instances, not copies. They are placed in the new
    ''' collection without subscribing it to their events.
    ''' </summary>
    Public Function GetGraphItems(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer) As MyGraphItems
        Dim G As New Graph.MyGraphItems
        Dim It As MyGraphItemFactory
        For Each It In MyBase.List
            If It.Type = T AndAlso It.Groupe = Groupe Then
                G.List.Add(It)
            End If
        Next
        Return G
    End Function

    ''' <summary>
    ''' Like the grouped overload, fills a new collection with the same instances through List.Add,
    ''' so the new collection is not subscribed to their events.
    ''' </summary>
    Public Function GetGraphItems(ByVal T As IGraphItem.TypeItem) As MyGraphItems
        Dim G As New Graph.MyGraphItems
        Dim It As MyGraphItemFactory
        For Each It In MyBase.List
            If It.Type = T Then
                G.List.Add(It)
            End If
        Next
        Return G
    End Function

    ''' <summary>
    ''' Each item is cloned and added through Add, so unlike GetGraphItems the copy is subscribed to
    ''' its items' events and relays them itself.
    ''' </summary>
    Public Function Clone() As MyGraphItems
        Dim G As New Graph.MyGraphItems
        Dim It2 As MyGraphItemFactory
        For Each It2 In MyBase.List
            G.Add(CType(It2.Clone, MyGraphItemFactory))
        Next
        Return G
    End Function

    Protected Sub OnRemovedItems(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
        RaiseEvent RemovedItem(T, Groupe)
    End Sub

    Protected Sub OnDrawItem(ByVal It As IGraphItem)
        RaiseEvent DrawItem(It)
    End Sub

    Protected Sub OnDataSourceChanged(ByVal Sender As Graph.MyGraphItemSerie)
        RaiseEvent DataSourceChanged(Sender)
    End Sub


End Class
