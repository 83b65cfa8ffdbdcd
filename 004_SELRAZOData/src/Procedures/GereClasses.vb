' Holds the state a procedure shares across steps: the source table, its classes and their column
' indices.
Namespace Procedures
Public Class GereClasses
    Public Fcl As New MyFSs
    Public MyCl As New MyClasses
    Public TIndCL() As Integer
    Public TIndVa() As Integer
    Public LVar() As String
    Public Ta As MyTable

    Public Function IsTableTriee() As Boolean
        Dim I As Integer
        ' Only adjacent classes are compared, so any class ordered before its predecessor marks
        ' the table as unsorted.
        For I = 1 To Fcl.Count - 1
            If Fcl.Item(I).InferieurStrict(Fcl.Item(I - 1)) Then
                Return False
            End If
        Next I
        Return True
    End Function

End Class
End Namespace
