' Typed ArrayList of IIndexValue keys with a comparer-based Contains; the indexer, Add and Insert
' only retype the base ArrayList members.
Namespace Index
Public Class MyIndexValueArray
    Inherits ArrayList

    Default Public Shadows Property Item(ByVal Index As Integer) As IIndexValue
        Get
            Return MyBase.Item(Index)
        End Get
        Set(ByVal value As IIndexValue)
            MyBase.Item(Index) = value
        End Set
    End Property

    Public Shadows Sub Add(ByVal T As IIndexValue)
        MyBase.Add(T)
    End Sub
    Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As IIndexValue)
        MyBase.Insert(Index, T)
    End Sub


    ''' <summary>
    ''' Linear scan that returns True at the first key the given comparer's Compare rates equal
    ''' (result 0).
    ''' </summary>
    Public Overloads Function Contains(ByVal T As IIndexValue, ByVal Comparer As IIndexValueComparer) As Boolean
        Dim i As Integer
        For i = 0 To Count - 1
            If Comparer.Compare(Me.Item(i), T) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
End Namespace
