' Typed ArrayList wrapper for B+ tree pages: the indexer casts stored items back to pages, and Add
' and Insert shadow the base methods so callers using this type add only pages.
Imports System.Collections

Namespace Database.Index
Public Class MyBPlusTreePageArray
    Inherits ArrayList
    Default Public Property Item(ByVal Index As Integer) As MyBPlusTreePage
        Get
            Return CType(MyBase.Item(Index), MyBPlusTreePage)
        End Get
        Set(ByVal Value As MyBPlusTreePage)
            MyBase.Item(Index) = Value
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
