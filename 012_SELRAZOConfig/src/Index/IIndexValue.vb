' Declares an index entry that holds one row's values in an ArrayList together with order data. It
' reports its header and line lengths, writes both to a BinaryWriter, and is filled back from byte
' arrays or from a row number and a value list. IIndexValueComparer adds an IsUnique switch and
' CompareUnique beside IComparer.
#Region "Imports"
Imports System.IO
#End Region

Namespace Index

    Public Interface IIndexValue
        Inherits System.Collections.ICollection, ICloneable

        Property T As ArrayList
        Property TOrder As MyOrderValueArray
        Property Row As Integer
        Default ReadOnly Property Item(i As Integer) As Object
        ReadOnly Property Order(i As Integer) As Integer
        Property LongueurLigne As Integer

        Function GetLongueurHeader() As Integer
        Function GetLongueurLigne() As Integer

        Sub WriteHeader(ByVal FWrite As BinaryWriter)
        Sub WriteBytes(ByVal FWrite As BinaryWriter)
        Sub SetBytes(ByVal RowID As Integer, ByVal B() As Byte)
        Sub SetHeader(ByVal B() As Byte)
        Sub SetValues(ByVal RowID As Integer, ByVal T As ArrayList)

        Function GetNewInstance() As IIndexValue
    End Interface

    Public Interface IIndexValueComparer
        Inherits IComparer

        Property IsUnique() As Boolean
        Function CompareUnique(ByVal x As Object, ByVal y As Object) As Integer
    End Interface

End Namespace
