''' <summary>
''' Keeps an ordered list of integer line indices, read by position through Item; Clone copies each
''' value into a new MyLignes, so adding to the clone leaves the source list unchanged.
''' </summary>
Public Class MyLignes
    Inherits System.Collections.CollectionBase
    Implements System.ICloneable

    Public Sub New()
        MyBase.New()
    End Sub

    Default Public ReadOnly Property Item(ByVal Index As Integer) As Integer
        Get
            Return CType(List.Item(Index), Integer)
        End Get
    End Property

    Public Sub Add(ByVal Index As Integer)
        List.Add(Index)
    End Sub

    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim MyClone As New MyLignes

        Dim Index As Integer
        For Each Index In List
            MyClone.Add(Index)
        Next

        Return MyClone
    End Function
End Class
