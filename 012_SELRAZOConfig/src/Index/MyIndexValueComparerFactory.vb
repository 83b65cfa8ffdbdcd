' Compares index keys (IIndexValue) field by field with a case-insensitive comparer, scaling each
' field's result by the key's Order for that field. The first non-zero field decides, and later
' fields are not read. Compare uses every field. CompareUnique drops the last field unless
' IsUnique is set. Keys with different field counts compare as equal, and fields whose runtime
' types differ yield −1.
Namespace Index
Public Class MyIndexValueComparerFactory
    Implements IComparer
    Implements IIndexValueComparer

    Private ObjectCompare As New CaseInsensitiveComparer
    Private mIsUnique As Boolean

    Public Property IsUnique As Boolean Implements IIndexValueComparer.IsUnique
        Get
            Return mIsUnique
        End Get
        Set(value As Boolean)
            mIsUnique = value
        End Set
    End Property

    Public Function CompareUnique(x As Object, y As Object) As Integer Implements IIndexValueComparer.CompareUnique
        Dim rValue As Integer = 0
        Dim Ix, Iy As IIndexValue
        Ix = CType(x, IIndexValue)
        Iy = CType(y, IIndexValue)
        If Ix.Count <> Iy.Count Then Return rValue
        Dim i As Integer
        Dim TypeIx, TypeIy As Object
        If IsUnique Then
            For i = 0 To Ix.Count - 1
                TypeIx = Ix.Item(i)
                TypeIy = Iy.Item(i)
                If TypeIx.GetType Is TypeIy.GetType Then
                    rValue = Ix.Order(i) * ObjectCompare.Compare(TypeIx, TypeIy)
                    If rValue = 0 Then Continue For
                    Exit For
                Else
                    rValue = -1
                    Exit For
                End If
            Next
        Else
            ' Stops one field short, so a three-field key is compared on its first two fields
            ' only; a one-field key runs no iterations and returns 0.
            For i = 0 To Ix.Count - 2
                TypeIx = Ix.Item(i)
                TypeIy = Iy.Item(i)
                If TypeIx.GetType Is TypeIy.GetType Then
                    rValue = Ix.Order(i) * ObjectCompare.Compare(TypeIx, TypeIy)
                    If rValue = 0 Then Continue For
                    Exit For
                Else
                    rValue = -1
                    Exit For
                End If
            Next
        End If
        Return rValue
    End Function

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim rValue As Integer = 0
        Dim Ix, Iy As IIndexValue
        Ix = CType(x, IIndexValue)
        Iy = CType(y, IIndexValue)
        If Ix.Count <> Iy.Count Then Return rValue
        Dim i As Integer
        Dim TypeIx, TypeIy As Object
        For i = 0 To Ix.Count - 1
            TypeIx = Ix.Item(i)
            TypeIy = Iy.Item(i)
            If TypeIx.GetType Is TypeIy.GetType Then
                rValue = Ix.Order(i) * ObjectCompare.Compare(TypeIx, TypeIy)
                If rValue = 0 Then Continue For
                Exit For
            Else
                rValue = -1
                Exit For
            End If
        Next
        Return rValue
    End Function

End Class
End Namespace
