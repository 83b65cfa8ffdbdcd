''' <summary>
''' Holds the XPItem entries of one XPGroup, passed to the constructor, and keeps each entry linked
''' to that group. Every insertion, whichever Add overload is used, ends in OnInsertComplete, which
''' gives the item the group's current ImageList and the group itself, then invalidates the group so
''' it repaints; removal invalidates it too. The string overloads first add a default item, so it is
''' already attached, then set text, colour and image index on it. The parent must not be Nothing,
''' since both hooks dereference it, and an item keeps the ImageList the group held when it was
''' inserted.
''' </summary>
Public Class XPItemCollection
    Inherits System.Collections.CollectionBase

    ' The Parent Group.
    Private _oXPGroup As XPGroup

#Region " Constructor "
    Public Sub New(ByVal oParent As XPGroup)
        MyBase.New()
        Me._oXPGroup = oParent
    End Sub
#End Region

#Region " Methods "

    Public Overloads Function Add(ByVal XPItem As XPItem) As XPItem
        List.Add(XPItem)
        Return XPItem
    End Function

    Public Overloads Function Add(ByVal sText As String) As XPItem
        Dim item As XPItem = Me.Add(New XPItem())
        item.Text = sText
        Return item
    End Function

    Public Overloads Function Add(ByVal sText As String, ByVal oTextColor As System.Drawing.Color) As XPItem
        Dim item As XPItem = Me.Add(New XPItem())
        item.Text = sText
        item.TextColor = oTextColor
        Return item
    End Function

    Public Overloads Function Add(ByVal sText As String, ByVal oTextColor As System.Drawing.Color, ByVal iImageIndex As Integer) As XPItem
        Dim item As XPItem = Me.Add(New XPItem())
        item.Text = sText
        item.TextColor = oTextColor
        item.ImageIndex = iImageIndex

        Return item
    End Function

#End Region

#Region " Properties "
    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As XPItem
        Get
            Return List.Item(iIndex)
        End Get
    End Property

#End Region

#Region " CollectionBase overrides "
    Protected Overrides Sub OnRemoveComplete(ByVal index As Integer, ByVal value As Object)
        'You need some kind of reference to the owning
        'and invalidate that control
        Me._oXPGroup.Invalidate()
    End Sub
    Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)

        ' add code OnInsertComplete use function "setXPGroup" in class XPItem.
        ' This is function is "Friend" for don't create lost-link with textbox.
        CType(value, XPItem).setImageList(Me._oXPGroup.ImageList)
        CType(value, XPItem).setXPGroup(Me._oXPGroup)

        Me._oXPGroup.Invalidate()
    End Sub
#End Region

End Class
