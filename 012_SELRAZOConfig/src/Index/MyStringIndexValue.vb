' A one-field string index key built on MyIndexValueFactory: T holds a single string, TOrder a
' single ascending order, and Row the row ID. SetValues replaces that string with the first item
' of the given list. Clone and GetNewInstance both copy the order list, row and line length into a
' new key, but GetNewInstance starts it with an empty string instead of the current value.
Namespace Index
Public Class MyStringIndexValue
    Inherits MyIndexValueFactory

    Private mLongueurLigne As Integer = 0

    Public Sub New()
        T.Add("")
        TOrder = New MyOrderValueArray
        TOrder.Add(SortOrder.Asc)
    End Sub
    Public Sub New(ByVal St As String)
        T.Add(St)
        TOrder = New MyOrderValueArray
        TOrder.Add(SortOrder.Asc)
    End Sub
    Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
        Get
            ' Indexes at or past Count return an empty string instead of throwing; negative
            ' indexes still reach T.
            If i < Count Then
                Return T.Item(i)
            Else
                Return ""
            End If
        End Get
    End Property

    Public Overrides Sub SetValues(ByVal RowID As Integer, ByVal T As ArrayList)
        Row = RowID
        ' Only the first element is used; the parameter shadows the field, hence Me.T on the left.
        Me.T.Item(0) = T.Item(0)
    End Sub

    Public Overrides Sub WriteBytes(ByVal FWrite As System.IO.BinaryWriter)

    End Sub

    Public Overrides Sub SetBytes(ByVal RowID As Integer, ByVal B() As Byte)

    End Sub

    Public Overrides Sub WriteHeader(ByVal FWrite As System.IO.BinaryWriter)

    End Sub

    Public Overrides Function GetLongueurHeader() As Integer

    End Function

    Public Overrides Function GetLongueurLigne() As Integer

    End Function

    Public Overrides Sub SetHeader(ByVal B() As Byte)

    End Sub

    Public Overrides Function Clone() As Object
        Dim ID As New MyStringIndexValue
        ID.LongueurLigne = LongueurLigne
        ID.T = New ArrayList
        ID.T.Add(T.Item(0))
        ID.TOrder = TOrder.Clone
        ID.Row = Row
        Return ID
    End Function

    Public Overrides Function GetNewInstance() As IIndexValue
        Dim ID As New MyStringIndexValue
        ID.T = New ArrayList
        ID.T.Add("")
        ID.TOrder = TOrder.Clone
        ID.Row = Row
        ID.LongueurLigne = LongueurLigne
        Return ID
    End Function
End Class
End Namespace
