' Typed ArrayList of index values: the indexer casts items back, Add and Insert take only index
' values, and Contains tests membership through a supplied comparer.
Imports System.Collections

Namespace Database.Index
Public Class MyIndexValueArray
    Inherits ArrayList
    Default Public Property Item(ByVal Index As Integer) As MyIndexValue
        Get
            Return CType(MyBase.Item(Index), MyIndexValue)
        End Get
        Set(ByVal Value As MyIndexValue)
            MyBase.Item(Index) = Value
        End Set
    End Property
    Public Shadows Sub Add(ByVal T As MyIndexValue)
        MyBase.Add(T)
    End Sub
    Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As MyIndexValue)
        MyBase.Insert(Index, T)
    End Sub
    ''' <summary>
    ''' Linear scan that reports a match when the comparer returns 0, so an equal value counts even
    ''' when it is a different object.
    ''' </summary>
    Public Overloads Function Contains(ByVal T As MyIndexValue, ByVal Comparer As MyIndexValueComparer) As Boolean
        Dim i As Integer
        For i = 0 To Count - 1
            If Comparer.Compare(Item(i), T) = 0 Then Return True
        Next
        Return False
    End Function
End Class
End Namespace
