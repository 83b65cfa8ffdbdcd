' Keeps a set of objects in a Hashtable whose keys are the members and whose values are all one
' shared placeholder object. Enumeration, Count and CopyTo work on the keys, and the
' synchronisation members pass straight through to the Hashtable.
Namespace GeoProjections.Voronoi.Data
    Public Class HashSet
        Implements System.Collections.IEnumerable, System.Collections.ICollection
        Private H As _
          New System.Collections.Hashtable

        Private Dummy As Object = New Object()

        Sub Add(ByVal O As Object)
            ' Assigning through the indexer overwrites an existing key, so adding a duplicate
            ' leaves a single entry; a Nothing key makes the Hashtable throw.
            H(O) = Dummy
        End Sub

        Sub AddRange(ByVal List As System.Collections.IEnumerable)
            For Each O As Object In List
                Add(O)
            Next O
        End Sub

        Sub Remove(ByVal O As Object)
            ' Hashtable.Remove does nothing when the key is absent.
            H.Remove(O)
        End Sub

        Function Contains(ByVal O As Object) As Boolean
            Return H.ContainsKey(O)
        End Function

        Sub Clear()
            H.Clear()
        End Sub

#Region "IMPLEMENTATION OF INTERFACES"

        ''' <summary>As defined in the IEnumerable interface</summary>
        Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            ' Enumeration follows the Hashtable's key order, not the order of insertion.
            Return H.Keys.GetEnumerator
        End Function

        ''' <summary>As defined in the ICollection interface</summary>
        Public ReadOnly Property Count() As Integer Implements System.Collections.ICollection.Count
            Get
                Return H.Count
            End Get
        End Property

        ''' <summary>As defined in the ICollection interface</summary>
        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.ICollection.IsSynchronized
            Get
                Return H.IsSynchronized
            End Get
        End Property

        ''' <summary>As defined in the ICollection interface</summary>
        Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.ICollection.CopyTo
            H.Keys.CopyTo(array, index)
        End Sub

        ''' <summary>As defined in the ICollection interface</summary>
        Public ReadOnly Property SyncRoot() As Object Implements System.Collections.ICollection.SyncRoot
            Get
                Return H.SyncRoot
            End Get
        End Property

#End Region
    End Class
End Namespace
