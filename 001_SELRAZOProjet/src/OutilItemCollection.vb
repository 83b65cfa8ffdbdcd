' A typed list of OutilItem owned by one OutilGroup. The CollectionBase hooks keep each item's
' back-reference to that group in step and repaint the group after every insert, removal or clear.
Imports System.ComponentModel

Public Class OutilItemCollection
    Inherits System.Collections.CollectionBase

    Private _oOutilGroup As OutilGroup

    Public Sub New(ByVal oParent As OutilGroup)
        MyBase.New()
        _oOutilGroup = oParent
    End Sub

    Public Function Add(ByVal OutilItem As OutilItem) As OutilItem
        List.Add(OutilItem)
        Return OutilItem
    End Function


    Public Function Add(ByVal Group As TypeOutil) As OutilItem
        Dim item As OutilItem = Add(New OutilItem(Group))
        Return item
    End Function

    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As OutilItem
        Get
            Return CType(List.Item(iIndex), OutilItem)
        End Get
    End Property

    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        CType(value, OutilItem).setXPGroup(Nothing)
        _oOutilGroup.Invalidate()
    End Sub

    Protected Overrides Sub OnClear()
        ' OnClear runs while the items are still in InnerList, so each can be detached before the
        ' list empties. The repaint waits for OnClearComplete.
        For Each oItem As OutilItem In InnerList
            oItem.setXPGroup(Nothing)
        Next
    End Sub

    Protected Overrides Sub OnClearComplete()
        _oOutilGroup.Invalidate()
    End Sub

    ''' <summary>
    ''' Every insertion, including both Add overloads, attaches the item to this group.
    ''' </summary>
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
        CType(value, OutilItem).setXPGroup(_oOutilGroup)
        _oOutilGroup.Invalidate()
    End Sub

End Class
