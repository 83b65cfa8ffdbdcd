' Ordered collection of graph items that passes each item's DrawItem and DataSourceChanged events
' on as its own, and raises RemovedItem when an item is removed through Remove. Items are keyed by
' type and group number, which drawing, lookup and counting filter on. RemoveGroupe renumbers the
' higher groups of the same type so the group numbers stay contiguous. Add and Remove attach and
' detach the event handlers in pairs, and Clear routes through Remove.
Imports System.Drawing
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas

<Serializable()> _
Public Class MyGraphItems
    Inherits CollectionBase

    Public Event DrawItem(ByVal It As IGraphItem)
    Public Event RemovedItem(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
    Public Event DataSourceChanged(ByVal Sender As MyGraphItemSerie)

#Region "Propriétés"
    ''' <summary>
    ''' An index out of range or an item of the wrong type returns Nothing instead of throwing.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyGraphItemFactory
        Get
            Try
                Return CType(List(Index), MyGraphItemFactory)
            Catch ex As Exception
            End Try
            Return Nothing
        End Get
        Set(ByVal Value As MyGraphItemFactory)
            List.Item(Index) = Value
        End Set
    End Property

#End Region


    ''' <summary>
    ''' Handlers are attached before the item is stored, so the item's events reach this
    ''' collection's listeners.
    ''' </summary>
    Public Sub Add(ByVal Lig As MyGraphItemFactory)
        AddHandler Lig.DrawItem, AddressOf OnDrawItem
        If TypeOf Lig Is MyGraphItemSerie Then
            AddHandler CType(Lig, MyGraphItemSerie).DataSourceChanged, AddressOf OnDataSourceChanged
        End If
        List.Add(Lig)
    End Sub

    Public Sub Remove(ByVal Index As Integer)
        ' An invalid index is ignored without error.
        If (Index > (Count - 1)) Or (Index < 0) Then
            Return
        End If
        Try
            Dim It As MyGraphItemFactory = Item(Index)
            RemoveHandler It.DrawItem, AddressOf OnDrawItem
            If TypeOf It Is MyGraphItemSerie Then
                RemoveHandler CType(It, MyGraphItemSerie).DataSourceChanged, AddressOf OnDataSourceChanged
            End If
            List.Remove(It)
            ' RemovedItem is raised after removal, with the removed item's type and group.
            OnRemovedItems(It.Type, It.Groupe)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal T As IGraphItem.TypeItem)

        For Each It As MyGraphItemFactory In List
            If It.Type = T Then
                It.Draw(g)
            End If
        Next

    End Sub

    Public Sub Draw(ByVal g As Graphics, ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
        For Each It As MyGraphItemFactory In List
            If (It.Type = T) AndAlso (It.Groupe = Groupe) Then
                It.Draw(g)
            End If
        Next
    End Sub

    ''' <summary>
    ''' The key joins the type name and the group, for example "&lt;type&gt; 2"; only the first item
    ''' for each pair is kept.
    ''' </summary>
    Public Function GetListeGroupe() As Collections.Hashtable
        Dim hTmp As New Collections.Hashtable

        For i As Integer = 0 To List.Count - 1
            Dim It As MyGraphItemFactory = Item(i)
            Dim sTmp As String = It.Type.ToString & " " & It.Groupe.ToString

            If hTmp.ContainsKey(sTmp) = False Then
                hTmp.Add(sTmp, It)
            End If
        Next

        Return hTmp
    End Function

    ''' <summary>
    ''' Counts distinct group numbers among items of type T.
    ''' </summary>
    Public Function CountGroupe(ByVal T As IGraphItem.TypeItem) As Integer
        Dim aGroupe As New ArrayList
        For i As Integer = 0 To List.Count - 1
            Dim It As MyGraphItemFactory = Item(i)
            If (It.Type = T) AndAlso (Not aGroupe.Contains(It.Groupe)) Then
                aGroupe.Add(It.Groupe)
            End If
        Next
        Return aGroupe.Count
    End Function

    ''' <summary>
    ''' Shadows the base Clear so each item goes through Remove, which detaches its handlers and
    ''' raises RemovedItem; it runs from the end so the remaining indices stay valid.
    ''' </summary>
    Public Shadows Sub Clear()
        For i As Integer = Count - 1 To 0 Step -1
            Remove(i)
        Next
    End Sub

    Public Sub RemoveGroupe(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
        Dim aIndice As New ArrayList
        For i As Integer = 0 To List.Count - 1
            Dim It As MyGraphItemFactory = Item(i)
            If (It.Type = T) AndAlso (It.Groupe = Groupe) Then
                aIndice.Add(i)
            End If
        Next
        ' Removes from the highest index down so the indices still to be removed do not shift.
        For i As Integer = aIndice.Count - 1 To 0 Step -1
            Remove(CType(aIndice(i), Integer))
        Next
        ' Example: with groups 0, 1 and 2 of type T, removing group 1 turns group 2 into group 1.
        For i As Integer = 0 To List.Count - 1
            Dim It As MyGraphItemFactory = Item(i)
            If (It.Type = T) AndAlso (It.Groupe > Groupe) Then
                It.Groupe -= 1
            End If
        Next
    End Sub

    Public Function GroupeExiste(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer) As Boolean
        For Each It As MyGraphItemFactory In List
            If (It.Type = T) AndAlso (It.Groupe = Groupe) Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Function GetGraphItem(ByVal T As IGraphItem.TypeItem) As MyGraphItemFactory
        For Each Item As MyGraphItemFactory In List
            If Item.Type = T Then
                Return Item
            End If
        Next
        Return Nothing
    End Function

    Public Function GetGraphItem(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer) As MyGraphItemFactory
        For Each Item As MyGraphItemFactory In List
            If (Item.Type = T) AndAlso (Item.Groupe = Groupe) Then
                Return Item
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' The new collection is filled through Add, so it holds the same item objects and also
    ''' subscribes to their events.
    ''' </summary>
    Public Function GetGraphItems(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer) As MyGraphItems
        Dim Dossier As New MyGraphItems
        For Each Item As MyGraphItemFactory In List
            If (Item.Type = T) AndAlso (Item.Groupe = Groupe) Then
                Dossier.Add(Item)
            End If
        Next
        Return Dossier
    End Function

    Public Function GetGraphItems(ByVal T As IGraphItem.TypeItem) As MyGraphItems
        Dim items As New MyGraphItems
        For Each It As MyGraphItemFactory In List
            If (It.Type = T) Then
                items.Add(It)
            End If
        Next
        Return items
    End Function

    ''' <summary>
    ''' Each item is copied by its own Clone, and the new collection subscribes to the copies'
    ''' events.
    ''' </summary>
    Public Function Clone() As MyGraphItems
        Dim items As New MyGraphItems
        For Each It As MyGraphItemFactory In List
            items.Add(DirectCast(It.Clone, MyGraphItemFactory))
        Next
        Return items
    End Function

    Protected Sub OnRemovedItems(ByVal T As IGraphItem.TypeItem, ByVal Groupe As Integer)
        RaiseEvent RemovedItem(T, Groupe)
    End Sub

    Protected Sub OnDrawItem(ByVal It As IGraphItem)
        RaiseEvent DrawItem(It)
    End Sub

    Protected Sub OnDataSourceChanged(ByVal Sender As MyGraphItemSerie)
        RaiseEvent DataSourceChanged(Sender)
    End Sub

End Class
