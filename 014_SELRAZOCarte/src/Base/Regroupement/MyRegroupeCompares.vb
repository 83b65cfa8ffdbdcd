' Records ID pairs in the parallel lists A1 and A2, one pair per index. IsAlreadyCompared scans
' them linearly and treats a pair as recorded in either order.
Namespace Base.Regroupement
Friend Class MyRegroupeCompares
    Public A1 As New ArrayList
    Public A2 As New ArrayList

    Friend Sub Add(ByVal ID1 As String, ByVal ID2 As String)
        A1.Add(ID1)
        A2.Add(ID2)
    End Sub

    Friend Function IsAlreadyCompared(ByVal Id1 As String, ByVal Id2 As String) As Boolean
        Dim i As Integer
        For i = 0 To A1.Count - 1
            If ((A1(i) = Id1) And (A2(i) = Id2)) Or ((A1(i) = Id2) And (A2(i) = Id1)) Then
                Return True
            End If
        Next
        Return False
    End Function
End Class
End Namespace
