' An ArrayList of integer row IDs with typed access and set operations. Complementaire lists the
' IDs missing from a range, while Intersect and Union merge two lists. All three sort their inputs
' in place first, so the caller's arrays come back sorted. The merges then walk both sorted lists
' with one cursor each.
Namespace Index
Public Class MyRowIDArray
    Inherits ArrayList

    Default Public Overloads Property Item(ByVal Index As Integer) As Integer
        Get
            Return CInt(MyBase.Item(Index))
        End Get
        Set(ByVal Value As Integer)
            MyBase.Item(Index) = Value
        End Set
    End Property

    Public Shadows Sub Add(ByVal RowID As Integer)
        MyBase.Add(RowID)
    End Sub

    ''' <summary>
    ''' Appends every ID of A in order; duplicates are kept.
    ''' </summary>
    Public Shadows Sub Add(ByVal A As MyRowIDArray)
        For i As Integer = 0 To A.Count - 1
            MyBase.Add(A.Item(i))
        Next
    End Sub

    Public Shadows Sub Insert(ByVal Index As Integer, ByVal RowID As Integer)
        MyBase.Insert(Index, RowID)
    End Sub

    Public Function Clone() As MyRowIDArray
        Dim Cln As New MyRowIDArray
        Cln.AddRange(CType(Me, ICollection))
        Return Cln
    End Function

    Public ReadOnly Property ToArrayList() As ArrayList
        Get
            Dim Ar As New ArrayList
            For i As Integer = 0 To Count - 1
                Ar.Add(Item(i))
            Next
            Return Ar
        End Get

    End Property

    Public ReadOnly Property ToList() As List(Of Integer)
        Get
            Dim Ar As New List(Of Integer)
            For i As Integer = 0 To Count - 1
                Ar.Add(Item(i))
            Next
            Return Ar
        End Get

    End Property

    ''' <summary>
    ''' Returns 1..n minus the IDs in R1; e.g. R1 = {2, 5}, n = 6 gives {1, 3, 4, 6}. R1 must be
    ''' non-empty because Item(0) is read, and duplicates add nothing since their gap range is
    ''' empty.
    ''' </summary>
    Public Shared Function Complementaire(ByVal R1 As MyRowIDArray, ByVal n As Integer) As MyRowIDArray
        Dim R As New MyRowIDArray
        R1.Sort()
        If R1.Item(0) > 1 Then
            For i As Integer = 1 To R1.Item(0) - 1
                R.Add(i)
            Next
        End If
        For i As Integer = 0 To R1.Count - 2
            For j As Integer = R1.Item(i) + 1 To R1.Item(i + 1) - 1
                R.Add(j)
            Next
        Next
        If R1.Item(R1.Count - 1) < n Then
            For i As Integer = R1.Item(R1.Count - 1) + 1 To n
                R.Add(i)
            Next
        End If

        Return R
    End Function
    ''' <summary>
    ''' Same as above but clipped to deb..fin; e.g. R1 = {3, 8}, deb = 2, fin = 6 gives {2, 4, 5,
    ''' 6}, the gap 4..7 being cut at fin.
    ''' </summary>
    Public Shared Function Complementaire(ByVal R1 As MyRowIDArray, ByVal deb As Integer, ByVal fin As Integer) As MyRowIDArray
        Dim R As New MyRowIDArray
        R1.Sort()
        If R1.Item(0) > deb Then
            For i As Integer = deb To Math.Min(R1.Item(0) - 1, fin)
                R.Add(i)
            Next
        End If
        For i As Integer = 0 To R1.Count - 2
            For j As Integer = Math.Max(R1.Item(i) + 1, deb) To Math.Min(R1.Item(i + 1) - 1, fin)
                R.Add(j)
            Next
        Next
        If R1.Item(R1.Count - 1) < fin Then
            For i As Integer = Math.Max(R1.Item(R1.Count - 1) + 1, deb) To fin
                R.Add(i)
            Next
        End If

        Return R
    End Function

    Public Shared Function Intersect(ByVal R1 As MyRowIDArray, ByVal R2 As MyRowIDArray) As MyRowIDArray
        Dim R As New MyRowIDArray
        Dim i, j As Integer
        R1.Sort()
        R2.Sort()
        i = 0
        j = 0
        ' Advances whichever cursor holds the smaller ID; a match is emitted once and both cursors
        ' move, so duplicates pair one-to-one, e.g. {2, 2, 5} ∩ {2, 5} = {2, 5}.
        While ((i < R1.Count) And (j < R2.Count))
            If R1.Item(i) = R2.Item(j) Then
                R.Add(R1.Item(i))
                i += 1
                j += 1
            ElseIf R1.Item(i) < R2.Item(j) Then
                i += 1
            Else
                j += 1
            End If
        End While
        Return R
    End Function

    Public Shared Function Union(ByVal R1 As MyRowIDArray, ByVal R2 As MyRowIDArray) As MyRowIDArray
        Dim R As New MyRowIDArray
        Dim i, j As Integer
        R1.Sort()
        R2.Sort()
        i = 0
        j = 0
        ' An empty side returns the other input itself, not a copy, so the result can be the
        ' caller's own list.
        If R1.Count = 0 Then Return R2
        If R2.Count = 0 Then Return R1

        While ((i < R1.Count) And (j < R2.Count))
            If R1.Item(i) = R2.Item(j) Then
                R.Add(R1.Item(i))
                i += 1
                j += 1
            ElseIf R1.Item(i) < R2.Item(j) Then
                R.Add(R1.Item(i))
                i += 1
            Else
                R.Add(R2.Item(j))
                j += 1
            End If
        End While
        ' Copies the tail of whichever list still has IDs; e.g. {1, 4} ∪ {2} ends the loop at 4
        ' and appends it, giving {1, 2, 4}.
        If i < R1.Count Then
            For m As Integer = i To R1.Count - 1
                R.Add(R1.Item(m))
            Next
            i = R1.Count
        End If
        If j < R2.Count Then
            For m As Integer = j To R2.Count - 1
                R.Add(R2.Item(m))
            Next
            j = R2.Count
        End If

        Return R
    End Function

End Class
End Namespace
