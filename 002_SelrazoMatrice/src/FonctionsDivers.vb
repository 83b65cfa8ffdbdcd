''' <summary>
''' Returns the largest element of an array using late-bound comparison.
''' </summary>
Public Module FonctionsDivers
    Public Function Max(ByVal Ta() As Object) As Object
        Dim j As Integer
        ' Scanning starts at index 1, so index 0 is ignored.
        Max = Ta(1)
        Try
            For j = 2 To UBound(Ta)
                If Ta(j) > Max Then Max = Ta(j)
            Next
        Catch ex As Exception
            Throw
        End Try
    End Function
End Module
