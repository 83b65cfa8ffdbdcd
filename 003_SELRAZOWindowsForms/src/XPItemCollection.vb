' Holds the items of one XPGroup and keeps each inserted item linked to that group. Every Add
' overload goes through List.Add, so CollectionBase calls OnInsertComplete, which gives the item
' the group's ImageList and the group itself, then redraws the group. Removing and clearing items
' also invalidate the group.
#Region "Imports"

Imports System.ComponentModel

#End Region

    ''' <summary>
    ''' Collection d'items du group OutlookBar
    ''' </summary>
    ''' <remarks></remarks>
Public Class XPItemCollection
	Inherits CollectionBase

#Region "Membres privés"

	''' <summary>
	''' Owner group given at construction; every completion hook dereferences it, so it must not be
	''' Nothing.
	''' </summary>
	Private _oXPGroup As XPGroup

#End Region

#Region "Constructeurs"

	Public Sub New(ByVal oParent As XPGroup)
		MyBase.New()
		_oXPGroup = oParent
	End Sub

#End Region

#Region "Méthodes Public"

	Public Overloads Function Add(ByVal XPItem As XPItem) As XPItem
		MyBase.List.Add(XPItem)
		Return XPItem
	End Function

	Public Overloads Function Add(ByVal sText As String) As XPItem
		' The item is inserted before its text is set, so OnInsertComplete has already linked it
		' to the group.
		Dim oXPI As XPItem = Add(New XPItem)
		oXPI.Text = sText
		Return oXPI
	End Function

	Public Overloads Function Add(ByVal sText As String, ByVal oTextColor As Color) As XPItem
		Dim oXPI As XPItem = Add(New XPItem)
		oXPI.Text = sText
		oXPI.TextColor = oTextColor
		Return oXPI
	End Function

	Public Overloads Function Add(ByVal sText As String, ByVal oTextColor As Color, ByVal iImageIndex As Integer) As XPItem
		Dim oXPI As XPItem = Add(New XPItem)
		oXPI.Text = sText
		oXPI.TextColor = oTextColor
		oXPI.ImageIndex = iImageIndex
		Return oXPI
	End Function

#End Region

#Region "Propriétés publiques"

	Default Public ReadOnly Property Item(ByVal iIndex As Integer) As XPItem
		Get
			' Casts the stored object; an index outside 0 to Count-1 throws
			' ArgumentOutOfRangeException from the underlying list.
			Return CType(MyBase.List.Item(iIndex), XPItem)
		End Get

	End Property

#End Region

#Region "Surcharge des fonctions de base"

	''' <summary>
	''' CollectionBase.Clear does not call this method, so OnClearComplete invalidates the group
	''' instead. A removed item keeps its XPGroup and ImageList.
	''' </summary>
	Protected Overrides Sub OnRemoveComplete(ByVal [index] As Integer, ByVal [value] As Object)
		_oXPGroup.Invalidate()
	End Sub

	Protected Overrides Sub OnClearComplete()
		_oXPGroup.Invalidate()
	End Sub

	Protected Overrides Sub OnInsertComplete(ByVal [index] As Integer, ByVal [value] As Object)
		' Copies the group's current ImageList reference into the item, which keeps it until it is
		' set again.
		CType([value], XPItem).setImageList(_oXPGroup.ImageList)
		CType([value], XPItem).setXPGroup(_oXPGroup)
		_oXPGroup.Invalidate()
	End Sub

#End Region

End Class
