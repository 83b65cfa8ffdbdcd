' Typed ArrayList of MyBPlusTreePage objects: the indexer, Add and Insert take and return pages
' instead of Object, while storage and every other member remain the base ArrayList's.
Namespace Index
Public Class MyBPlusTreePageArray
    Inherits ArrayList

    Default Public Shadows Property Item(ByVal Index As Integer) As MyBPlusTreePage
        Get
            Return MyBase.Item(Index)
        End Get
        Set(ByVal value As MyBPlusTreePage)
            MyBase.Item(Index) = value
        End Set
    End Property

    Public Shadows Sub Add(ByVal T As MyBPlusTreePage)
        MyBase.Add(T)
    End Sub
    Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As MyBPlusTreePage)
        MyBase.Insert(Index, T)
    End Sub

End Class
End Namespace
