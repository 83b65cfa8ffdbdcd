' Abstract base for index values: each instance holds one row number, an ordered list of column
' values and a matching list of sort orders. Subclasses supply the byte format through WriteBytes,
' SetBytes, WriteHeader, SetHeader and the length functions. MyIndex uses one instance as a
' template, asking it for line and header lengths and for fresh instances when it reads pages.
Namespace Index
Public MustInherit Class MyIndexValueFactory
    Implements IIndexValue
    Public Enum SortOrder
        Asc
        Desc
    End Enum
    Private mLongueurLigne As Integer = 0
    Private mT As New ArrayList
    Private mTOrder As New MyOrderValueArray

    ''' <summary>
    ''' -1 until a row is assigned.
    ''' </summary>
    Private mRow As Integer = -1
    Protected Sub New()

    End Sub
    Public Property Row() As Integer Implements IIndexValue.Row
        Get
            Return mRow
        End Get
        Set(ByVal value As Integer)
            mRow = value
        End Set
    End Property
    Public Property T() As ArrayList Implements IIndexValue.T
        Get
            Return mT
        End Get
        Set(ByVal value As ArrayList)
            mT = value
        End Set
    End Property
    Public Property TOrder() As MyOrderValueArray Implements IIndexValue.TOrder
        Get
            Return mTOrder
        End Get
        Set(ByVal value As MyOrderValueArray)
            mTOrder = value
        End Set
    End Property

    Public ReadOnly Property Count() As Integer Implements IIndexValue.Count
        Get
            Return T.Count()
        End Get
    End Property

    ''' <summary>
    ''' Positions at or past Count return an empty string instead of raising an error.
    ''' </summary>
    Default Public Overridable ReadOnly Property Item(ByVal i As Integer) As Object Implements IIndexValue.Item
        Get
            If i < Count Then
                Return T.Item(i)
            Else
                Return ""
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns a sign, 1 for ascending and -1 for descending, read from TOrder at the same
    ''' position; positions past the last value count as ascending. TOrder must have at least Count
    ''' entries.
    ''' </summary>
    Public ReadOnly Property [Order](ByVal i As Integer) As Integer Implements IIndexValue.Order
        Get
            If i < Count Then
                If TOrder.Item(i) = SortOrder.Asc Then
                    Return 1
                Else
                    Return -1
                End If
            Else
                Return 1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Reading always calls the subclass's GetLongueurLigne, not the value the setter stores;
    ''' MyIndex adds 5 bytes to it for the flag and ID of each page line.
    ''' </summary>
    Public Property LongueurLigne() As Integer Implements IIndexValue.LongueurLigne
        Get
            Return GetLongueurLigne()
        End Get
        Set(ByVal value As Integer)
            mLongueurLigne = value
        End Set
    End Property
    Public MustOverride Sub WriteBytes(ByVal FWrite As System.IO.BinaryWriter) Implements IIndexValue.WriteBytes
    Public MustOverride Sub WriteHeader(ByVal FWrite As System.IO.BinaryWriter) Implements IIndexValue.WriteHeader
    Public MustOverride Sub SetBytes(ByVal RowID As Integer, ByVal B As Byte()) Implements IIndexValue.SetBytes
    Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo

    End Sub
    Public MustOverride Function GetLongueurHeader() As Integer Implements IIndexValue.GetLongueurHeader
    Public MustOverride Function GetLongueurLigne() As Integer Implements IIndexValue.GetLongueurLigne
    Public MustOverride Sub SetHeader(ByVal B As Byte()) Implements IIndexValue.SetHeader
    Public MustOverride Function Clone() As Object Implements ICloneable.Clone

    Public MustOverride Function GetNewInstance() As IIndexValue Implements IIndexValue.GetNewInstance
    Public MustOverride Sub SetValues(ByVal RowID As Integer, ByVal T As ArrayList) Implements IIndexValue.SetValues
    Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
        Get
            Return Nothing
        End Get
    End Property

    Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' Enumerates the column values, not the sort orders.
    ''' </summary>
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return mT.GetEnumerator()
    End Function
    
End Class
End Namespace
