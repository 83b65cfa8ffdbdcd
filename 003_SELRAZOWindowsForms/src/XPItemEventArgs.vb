''' <summary>
''' Event data for ItemClick, carrying the clicked XPItem both as a public field and as a read-only
''' property.
''' </summary>
Public Class XPItemEventArgs
   Inherits EventArgs

   <CLSCompliant(False)> _
   Public _oXPItem As XPItem

   Public Sub New()
   End Sub

   Public Sub New(ByVal oXPItem As XPItem)
      Me._oXPItem = oXPItem
   End Sub

   Public ReadOnly Property XPItem() As XPItem
      Get
         Return Me._oXPItem
      End Get
   End Property

End Class
