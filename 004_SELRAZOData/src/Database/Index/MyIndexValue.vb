' Builds and compares composite index keys for database tables, and provides the typed lists used
' around them. Each MyIndexValue stores a key as parallel lists of string values, sort directions
' and column types. MyIndexValueComparer reads each position back through the key's typed Value
' and compares position by position, flipping the sign for descending columns. MyIndexValues holds
' the keys of one index and uses that comparer both to reject duplicates and to sort once
' CheckNoDoublons has passed. In non-unique mode a key carries an extra trailing Int64 column (the
' row number, or -1 when no row is given); Compare uses it and CompareUnique skips it.
' MyRowIDArray supplies sorted set operations over row numbers.
Imports Selrazo.Parseur

Namespace Database.Index
    ''' <summary>
    ''' Orders MyDatabaseIndex objects by KeyName without regard to case; both arguments are cast
    ''' with CType, so anything else throws InvalidCastException.
    ''' </summary>
    Public Class MyDatabaseIndexComparer
        Implements System.Collections.IComparer

        Private ObjectCompare As System.Collections.CaseInsensitiveComparer

        Public Sub New()
            ObjectCompare = New System.Collections.CaseInsensitiveComparer
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim Res As Integer = 0
            Dim oIndexX As MyDatabaseIndex = CType(x, MyDatabaseIndex)
            Dim oIndexY As MyDatabaseIndex = CType(y, MyDatabaseIndex)
            Res = ObjectCompare.Compare(oIndexX.KeyName, oIndexY.KeyName)
            Return Res
        End Function
    End Class

    ''' <summary>
    ''' Typed view over ArrayList: Item, Add and Insert shadow the base members so callers deal in
    ''' MyDatabaseIndex directly, and the getter casts back on each read.
    ''' </summary>
    Public Class MyDatabaseIndexArray
        Inherits System.Collections.ArrayList

        Public Sub New()
        End Sub

        Default Public Shadows Property Item(ByVal Index As Integer) As MyDatabaseIndex
            Get
                Return CType(MyBase.Item(Index), MyDatabaseIndex)
            End Get
            Set(ByVal value As MyDatabaseIndex)
                MyBase.Item(Index) = value
            End Set
        End Property

        Public Shadows Sub Add(ByVal T As MyDatabaseIndex)
            MyBase.Add(T)
        End Sub

        Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As MyDatabaseIndex)
            MyBase.Insert(Index, T)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the keys of one index. Checked records whether the last CheckNoDoublons pass found no
    ''' duplicates. IsUnique is overwritten by every Add call and pushed into the shared comparer,
    ''' so later lookups run in the same mode.
    ''' </summary>
    Public Class MyIndexValues
        Inherits System.Collections.ArrayList

        ''' <summary>
        ''' Single comparer shared by all lookups and by Sort; its IsUnique flag decides whether the
        ''' trailing row column takes part in CompareUnique.
        ''' </summary>
        Private mComparer As MyIndexValueComparer = New MyIndexValueComparer
        Public Checked As Boolean = False
        Public IsUnique As Boolean = True

        Default Public Shadows Property Item(ByVal i As Integer) As MyIndexValue
            Get
                Return CType(MyBase.Item(i), MyIndexValue)
            End Get
            Set(ByVal value As MyIndexValue)
                MyBase.Item(i) = value
            End Set
        End Property

        ''' <summary>
        ''' Builds the key from a full row, passing Brute as True so ColumnIDs are read as 1-based
        ''' column numbers into St, then hands it to the other overload.
        ''' </summary>
        Public Shadows Sub Add(ByVal Row As Integer, ByVal St() As String, ByVal ColumnIDs As System.Collections.ArrayList, ByVal Vs As MyVariables, ByVal SortOrders As MyOrderValueArray, ByVal CheckExist As Boolean, ByVal IsUnique As Boolean)
            Dim oIndexValue As MyIndexValue = New MyIndexValue(Row, St, ColumnIDs, Vs, SortOrders, IsUnique, True)
            Add(oIndexValue, CheckExist, IsUnique)
        End Sub

        ''' <summary>
        ''' Duplicates are only searched for when the index is unique and CheckExist is set;
        ''' otherwise the key is appended without any check. Nothing is sorted here, so order
        ''' follows insertion until CheckNoDoublons sorts.
        ''' </summary>
        Public Shadows Sub Add(ByVal T As MyIndexValue, ByVal CheckExist As Boolean, ByVal IsUnique As Boolean)
            Dim Existe As Boolean = False
            Me.IsUnique = IsUnique
            mComparer.IsUnique = Me.IsUnique
            If Me.IsUnique Then
                If CheckExist Then
                    ' Linear scan, so each checked Add costs time proportional to Count.
                    Existe = KeyExiste(T)
                End If
            End If
            If Not Existe Then
                MyBase.Add(T)
            End If
        End Sub

        ''' <summary>
        ''' True when some stored key equals T under CompareUnique; in non-unique mode the row
        ''' column is skipped, so keys that differ only by row count as the same.
        ''' </summary>
        Public Function KeyExiste(ByVal T As MyIndexValue) As Boolean
            For i As Integer = 0 To Count - 1
                If mComparer.CompareUnique(Me(i), T) = 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same test as KeyExiste; shadowing Contains replaces ArrayList's Equals-based lookup with
        ''' a key comparison.
        ''' </summary>
        Public Shadows Function Contains(ByVal T As MyIndexValue) As Boolean
            For i As Integer = 0 To Count - 1
                If mComparer.CompareUnique(Me(i), T) = 0 Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Removes every key equal to T under Compare, which includes the trailing row column in
        ''' non-unique mode, so a key built with the same row number matches only that row's entry.
        ''' Walking from the end keeps the indexes of unvisited items valid after each RemoveAt.
        ''' </summary>
        Public Sub DeleteKey(ByVal T As MyIndexValue)
            For i As Integer = Count - 1 To 0 Step -1
                If mComparer.Compare(Me(i), T) = 0 Then
                    RemoveAt(i)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Removes every entry whose Row matches, whatever its key values; it walks backwards for
        ''' the same reason as the overload above.
        ''' </summary>
        Public Sub DeleteKey(ByVal Row As Integer)
            For i As Integer = Count - 1 To 0 Step -1
                If Me(i).Row = Row Then
                    RemoveAt(i)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Pairwise check for keys equal under CompareUnique, costing time proportional to Count
        ''' squared. At the first equal pair it returns False, leaving Checked False and the list
        ''' unsorted; in non-unique mode that includes two rows with the same values, such as
        ''' ("a",1) and ("a",2).
        ''' </summary>
        Public Function CheckNoDoublons() As Boolean
            Checked = False
            Dim oValue1 As MyIndexValue
            Dim oValue2 As MyIndexValue
            For i As Integer = 0 To Count - 2
                oValue1 = Me(i)
                For j As Integer = i + 1 To Count - 1
                    oValue2 = Me(j)
                    If mComparer.CompareUnique(oValue1, oValue2) = 0 Then
                        Return False
                    End If
                Next
            Next
            Checked = True
            ' Sort uses the IComparer Compare method, not CompareUnique, so in non-unique mode
            ' ties on the values are broken by the row column: ("b",1) and ("a",2) become ("a",2),
            ' ("b",1).
            Sort(mComparer)
            Return True
        End Function
    End Class

    ''' <summary>
    ''' T, TOrder and TType stay parallel: position i holds the key value as a string, its sort
    ''' direction and the type used to convert it back. Row stays -1 unless a row-based constructor
    ''' sets it.
    ''' </summary>
    Public Class MyIndexValue
        Public T As System.Collections.ArrayList = New System.Collections.ArrayList
        Public TOrder As MyOrderValueArray = New MyOrderValueArray
        Public TType As MyColumnTypeArray = New MyColumnTypeArray
        Public Row As Integer = -1

        ''' <summary>
        ''' With Brute True, St is a whole row and each ColumnIDs entry is a 1-based column number,
        ''' so ColumnIDs {3,1} over St {"a","b","c"} gives T {"c","a"}; with Brute False, St already
        ''' holds the key values in order. The type for position i comes from Vs(i), so Vs must be
        ''' ordered like the key, not like the row. Every position is ascending, and a non-unique
        ''' key gets a trailing Int64 "-1".
        ''' </summary>
        Public Sub New(ByVal St() As String, ByVal ColumnIDs As System.Collections.ArrayList, ByVal Vs As MyVariables, ByVal IsUnique As Boolean, ByVal Brute As Boolean)
            For i As Integer = 0 To ColumnIDs.Count - 1
                If Brute Then
                    T.Add(St(ColumnIDs(i) - 1))
                Else
                    T.Add(St(i))
                End If
                TOrder.Add(MyIndexValue.SortOrder.Asc)
                TType.Add(Vs(i).mType)
            Next
            If Not IsUnique Then
                T.Add(CStr(-1))
                TOrder.Add(MyIndexValue.SortOrder.Asc)
                TType.Add(MyVariable.TypeDeVariable.Int64)
            End If
        End Sub

        ''' <summary>
        ''' Like the constructor above, but it records Row and takes each direction from SortOrders
        ''' where that list has an entry, Asc otherwise. In non-unique mode it appends the row
        ''' number itself, so Row 7 turns ("c","a") into ("c","a","7") and equal values from
        ''' different rows still sort apart.
        ''' </summary>
        Public Sub New(ByVal Row As Integer, ByVal St() As String, ByVal ColumnIDs As System.Collections.ArrayList, ByVal Vs As MyVariables, ByVal SortOrders As MyOrderValueArray, ByVal IsUnique As Boolean, ByVal Brute As Boolean)
            Me.Row = Row
            For i As Integer = 0 To ColumnIDs.Count - 1
                If Brute Then
                    T.Add(St(ColumnIDs(i) - 1))
                Else
                    T.Add(St(i))
                End If
                If SortOrders.Count > i Then
                    TOrder.Add(SortOrders(i))
                Else
                    TOrder.Add(MyIndexValue.SortOrder.Asc)
                End If
                TType.Add(Vs(i).mType)
            Next
            If Not IsUnique Then
                T.Add(Row.ToString)
                TOrder.Add(MyIndexValue.SortOrder.Asc)
                TType.Add(MyVariable.TypeDeVariable.Int64)
            End If
        End Sub

        ''' <summary>
        ''' Key with a single Int32 position holding _N_, also stored as Row; a non-unique key
        ''' repeats _N_ as the Int64 row column.
        ''' </summary>
        Public Sub New(ByVal _N_ As Integer, ByVal IsUnique As Boolean)
            Row = _N_
            T.Add(_N_.ToString)
            TOrder.Add(MyIndexValue.SortOrder.Asc)
            TType.Add(MyVariable.TypeDeVariable.Int32)
            If Not IsUnique Then
                T.Add(_N_.ToString)
                TOrder.Add(MyIndexValue.SortOrder.Asc)
                TType.Add(MyVariable.TypeDeVariable.Int64)
            End If
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return T.Count
            End Get
        End Property

        ''' <summary>
        ''' Converts the stored string through MyVariable.GetValue with the position's type, so
        ''' comparisons work on what GetValue returns rather than on the raw text; an index past the
        ''' end yields an empty String.
        ''' </summary>
        Default Public ReadOnly Property Value(ByVal i As Integer) As Object
            Get
                If i < Count Then
                    Return MyVariable.GetValue(CStr(T(i)), TType(i))
                End If
                Return ""
            End Get
        End Property

        ''' <summary>
        ''' Sign multiplier for the comparer: 1 for Asc, -1 for Desc, and 1 for any position past
        ''' the end.
        ''' </summary>
        Public ReadOnly Property Order(ByVal i As Integer) As Integer
            Get
                If i < Count Then
                    If TOrder(i) = MyIndexValue.SortOrder.Asc Then
                        Return 1
                    End If
                    Return -1
                End If
                Return 1
            End Get
        End Property

        Public Enum SortOrder As Integer
            Asc = 0
            Desc = 1
        End Enum
    End Class

    ''' <summary>
    ''' Compares two objects as strings with String.Compare's default culture-sensitive,
    ''' case-sensitive rules, unlike the case-insensitive comparers elsewhere in this file.
    ''' </summary>
    Public Class MyStringComparer
        Implements System.Collections.IComparer

        Public Sub New()
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim Res As Integer = 0
            Dim StrX As String = CStr(x)
            Dim StrY As String = CStr(y)
            Res = String.Compare(CStr(x), CStr(y))
            Return Res
        End Function
    End Class

    ''' <summary>
    ''' IsUnique is set by MyIndexValues before lookups and affects only CompareUnique.
    ''' </summary>
    Public Class MyIndexValueComparer
        Implements System.Collections.IComparer

        Private ObjectCompare As System.Collections.CaseInsensitiveComparer
        Public IsUnique As Boolean

        Public Sub New()
            ObjectCompare = New System.Collections.CaseInsensitiveComparer
        End Sub

        ''' <summary>
        ''' Equality test for duplicate detection, where keys of different lengths give 0. In unique
        ''' mode every position is compared; otherwise the loop stops before the last position, the
        ''' row column, so ("a",3) and ("a",9) give 0. Each position is compared case-insensitively
        ''' and multiplied by x's Order. Values of different runtime types give -1 whichever way
        ''' round they are passed.
        ''' </summary>
        Public Function CompareUnique(ByVal x As Object, ByVal y As Object) As Integer
            Dim Res As Integer = 0
            Dim oValueX As MyIndexValue = CType(x, MyIndexValue)
            Dim oValueY As MyIndexValue = CType(y, MyIndexValue)
            If oValueX.Count <> oValueY.Count Then
                Return Res
            End If
            If IsUnique Then
                For i As Integer = 0 To oValueX.Count - 1
                    Dim ValX As Object = oValueX(i)
                    Dim ValY As Object = oValueY(i)
                    If ValX.GetType Is ValY.GetType Then
                        Res = oValueX.Order(i) * ObjectCompare.Compare(ValX, ValY)
                        If Res <> 0 Then
                            Exit For
                        End If
                    Else
                        Res = -1
                        Exit For
                    End If
                Next
            Else
                For i As Integer = 0 To oValueX.Count - 2
                    Dim ValX As Object = oValueX(i)
                    Dim ValY As Object = oValueY(i)
                    If ValX.GetType Is ValY.GetType Then
                        Res = oValueX.Order(i) * ObjectCompare.Compare(ValX, ValY)
                        If Res <> 0 Then
                            Exit For
                        End If
                    Else
                        Res = -1
                        Exit For
                    End If
                Next
            End If
            Return Res
        End Function

        ''' <summary>
        ''' Full ordering used by Sort, over all positions whatever IsUnique says; the first
        ''' non-zero position decides. For a Desc position holding 5 in x and 3 in y, the
        ''' case-insensitive compare is positive, and multiplying by -1 puts x first.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim Res As Integer = 0
            Dim oValueX As MyIndexValue = CType(x, MyIndexValue)
            Dim oValueY As MyIndexValue = CType(y, MyIndexValue)
            If oValueX.Count <> oValueY.Count Then
                Return Res
            End If
            For i As Integer = 0 To oValueX.Count - 1
                Dim ValX As Object = oValueX(i)
                Dim ValY As Object = oValueY(i)
                If ValX.GetType Is ValY.GetType Then
                    Res = oValueX.Order(i) * ObjectCompare.Compare(ValX, ValY)
                    If Res <> 0 Then
                        Exit For
                    End If
                Else
                    Res = -1
                    Exit For
                End If
            Next
            Return Res
        End Function
    End Class

    ''' <summary>
    ''' Typed list of SortOrder values, used for TOrder and for the per-position directions passed
    ''' to MyIndexValue.
    ''' </summary>
    Public Class MyOrderValueArray
        Inherits System.Collections.ArrayList

        Public Sub New()
        End Sub

        Default Public Shadows Property Item(ByVal Index As Integer) As MyIndexValue.SortOrder
            Get
                Return CType(MyBase.Item(Index), MyIndexValue.SortOrder)
            End Get
            Set(ByVal value As MyIndexValue.SortOrder)
                MyBase.Item(Index) = value
            End Set
        End Property

        Public Shadows Sub Add(ByVal T As MyIndexValue.SortOrder)
            MyBase.Add(T)
        End Sub

        Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As MyIndexValue.SortOrder)
            MyBase.Insert(Index, T)
        End Sub

        ''' <summary>
        ''' Returns a new list with the same directions in the same order; because SortOrder is an
        ''' enum, changing the copy leaves this list untouched.
        ''' </summary>
        Public Shadows Function Clone() As MyOrderValueArray
            Dim Res As MyOrderValueArray = New MyOrderValueArray
            For i As Integer = 0 To Count - 1
                Res.Add(Me(i))
            Next
            Return Res
        End Function
    End Class

    ''' <summary>
    ''' List of row numbers with a forward cursor and set operations; Intersect, Union and
    ''' Complementaire sort their input lists in place before using them.
    ''' </summary>
    Public Class MyRowIDArray
        Inherits System.Collections.ArrayList

        Private mCursor As Integer = 0
        Private En As System.Collections.IEnumerator

        Public Sub New()
        End Sub

        Default Public Shadows Property Item(ByVal Index As Integer) As Integer
            Get
                Return CInt(MyBase.Item(Index))
            End Get
            Set(ByVal value As Integer)
                MyBase.Item(Index) = value
            End Set
        End Property

        Public Shadows Sub Add(ByVal RowID As Integer)
            MyBase.Add(RowID)
        End Sub

        ''' <summary>
        ''' Appends all row numbers of A in their order, keeping duplicates.
        ''' </summary>
        Public Shadows Sub Add(ByVal A As MyRowIDArray)
            For i As Integer = 0 To A.Count - 1
                MyBase.Add(A(i))
            Next
        End Sub

        Public Shadows Sub Insert(ByVal Index As Integer, ByVal RowID As Integer)
            MyBase.Insert(Index, RowID)
        End Sub

        ''' <summary>
        ''' Must run before GetNextItem: it starts an ArrayList range enumerator over positions
        ''' index to Count-1, which becomes invalid once the list is modified.
        ''' </summary>
        Public Sub SetCurseur(ByVal index As Integer)
            mCursor = index
            En = MyBase.GetEnumerator(index, Count - index)
        End Sub

        ''' <summary>
        ''' Advances the enumerator and returns the row it lands on; the MoveNext result is not
        ''' checked, so a call past the last row makes Current throw InvalidOperationException.
        ''' </summary>
        Public Function GetNextItem() As Integer
            En.MoveNext()
            Dim Res As Integer = CInt(En.Current)
            mCursor += 1
            Return Res
        End Function

        ''' <summary>
        ''' Copies the row numbers one by one into the Selrazo.Config.Index list type.
        ''' </summary>
        Public ReadOnly Property ToConfigIndex() As Selrazo.Config.Index.MyRowIDArray
            Get
                Dim Res As Selrazo.Config.Index.MyRowIDArray = New Selrazo.Config.Index.MyRowIDArray
                For i As Integer = 0 To Count - 1
                    Res.Add(Me(i))
                Next
                Return Res
            End Get
        End Property

        ''' <summary>
        ''' Rows 1 to n that are absent from R1: it fills the gap before the first row, the gap
        ''' between each pair of neighbours, and the gap after the last. R1 {5,2} with n 6 sorts to
        ''' {2,5} and yields {1,3,4,6}, and an empty R1 yields 1 to n. Duplicates in R1 leave empty
        ''' gaps and add nothing.
        ''' </summary>
        Public Shared Function Complementaire(ByVal R1 As MyRowIDArray, ByVal n As Integer) As MyRowIDArray
            Dim Res As MyRowIDArray = New MyRowIDArray
            If R1.Count = 0 Then
                For i As Integer = 1 To n
                    Res.Add(i)
                Next
                Return Res
            End If
            R1.Sort()
            If R1(0) > 1 Then
                For i As Integer = 1 To R1(0) - 1
                    Res.Add(i)
                Next
            End If
            For i As Integer = 0 To R1.Count - 2
                For j As Integer = R1(i) + 1 To R1(i + 1) - 1
                    Res.Add(j)
                Next
            Next
            If R1(R1.Count - 1) < n Then
                For i As Integer = R1(R1.Count - 1) + 1 To n
                    Res.Add(i)
                Next
            End If
            Return Res
        End Function

        ''' <summary>
        ''' Merge of two sorted lists: the side with the smaller value advances, and an equal pair
        ''' is kept once while both sides advance. Duplicates pair off, so {2,2} with {2} gives {2}.
        ''' </summary>
        Public Shared Function Intersect(ByVal R1 As MyRowIDArray, ByVal R2 As MyRowIDArray) As MyRowIDArray
            Dim i, j As Integer
            Dim Res As MyRowIDArray = New MyRowIDArray
            R1.Sort()
            R2.Sort()
            i = 0
            j = 0
            While i < R1.Count And j < R2.Count
                If R1(i) = R2(j) Then
                    Res.Add(R1(i))
                    i += 1
                    j += 1
                ElseIf R1(i) < R2(j) Then
                    i += 1
                Else
                    j += 1
                End If
            End While
            Return Res
        End Function

        ''' <summary>
        ''' Sorted merge that keeps every value from either side, with a value present in both kept
        ''' once per matching pair: {1,3} and {2,3} give {1,2,3}. When one input is empty, the other
        ''' input object itself is returned rather than a copy, so later changes to the result also
        ''' change that input.
        ''' </summary>
        Public Shared Function Union(ByVal R1 As MyRowIDArray, ByVal R2 As MyRowIDArray) As MyRowIDArray
            Dim i, j As Integer
            Dim Res As MyRowIDArray = New MyRowIDArray
            R1.Sort()
            R2.Sort()
            i = 0
            j = 0
            If R1.Count = 0 Then
                Return R2
            End If
            If R2.Count = 0 Then
                Return R1
            End If
            While i < R1.Count And j < R2.Count
                If R1(i) = R2(j) Then
                    Res.Add(R1(i))
                    i += 1
                    j += 1
                ElseIf R1(i) < R2(j) Then
                    Res.Add(R1(i))
                    i += 1
                Else
                    Res.Add(R2(j))
                    j += 1
                End If
            End While
            ' Copies whichever list still holds values after the merge loop; at most one of these
            ' two blocks adds anything.
            If i < R1.Count Then
                For k As Integer = i To R1.Count - 1
                    Res.Add(R1(k))
                Next
                i = R1.Count
            End If
            If j < R2.Count Then
                For k As Integer = j To R2.Count - 1
                    Res.Add(R2(k))
                Next
                j = R2.Count
            End If
            Return Res
        End Function
    End Class

    ''' <summary>
    ''' Typed list of MyVariable.TypeDeVariable values, used for TType.
    ''' </summary>
    Public Class MyColumnTypeArray
        Inherits System.Collections.ArrayList

        Public Sub New()
        End Sub

        Default Public Shadows Property Item(ByVal Index As Integer) As MyVariable.TypeDeVariable
            Get
                Return CType(MyBase.Item(Index), MyVariable.TypeDeVariable)
            End Get
            Set(ByVal value As MyVariable.TypeDeVariable)
                MyBase.Item(Index) = value
            End Set
        End Property

        Public Shadows Sub Add(ByVal T As MyVariable.TypeDeVariable)
            MyBase.Add(T)
        End Sub

        Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As MyVariable.TypeDeVariable)
            MyBase.Insert(Index, T)
        End Sub
    End Class
End Namespace
