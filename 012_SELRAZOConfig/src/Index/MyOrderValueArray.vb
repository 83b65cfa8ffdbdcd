' An ArrayList limited to SortOrder values, with typed access, and a Clone that builds a separate
' list holding the same orders.
Namespace Index
Public Class MyOrderValueArray
    Inherits ArrayList

    Default Public Overloads Property Item(ByVal Index As Integer) As MyIndexValueFactory.SortOrder
        Get
            ' CInt unboxes the stored value, which is then converted back to SortOrder.
            Return CInt(MyBase.Item(Index))
        End Get
        Set(ByVal Value As MyIndexValueFactory.SortOrder)
            MyBase.Item(Index) = Value
        End Set
    End Property

    Public Shadows Sub Add(ByVal T As MyIndexValueFactory.SortOrder)
        MyBase.Add(T)
    End Sub

    Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As MyIndexValueFactory.SortOrder)
        MyBase.Insert(Index, T)
    End Sub

    Public Function Clone() As MyOrderValueArray
        Dim Cln As New MyOrderValueArray
        For i As Integer = 0 To Count - 1
            Cln.Add(Item(i))
        Next
        Return Cln
    End Function
End Class
End Namespace
