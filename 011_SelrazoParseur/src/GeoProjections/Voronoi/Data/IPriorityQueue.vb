' Priority queue contract layered over list, collection and cloning interfaces; Push returns an
' integer, and Update takes an index.
Imports System.Collections

Namespace GeoProjections.Voronoi.Data
    Public Interface IPriorityQueue
        Inherits ICollection, ICloneable, IList

        Function Push(ByVal O As Object) As Integer

        Function Pop() As Object

        Function Peek() As Object

        Sub Update(ByVal i As Integer)
    End Interface
End Namespace
