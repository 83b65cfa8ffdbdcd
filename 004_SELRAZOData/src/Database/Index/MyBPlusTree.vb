' Holds the B+ tree for one database index. Pages are kept in this table, keyed by page ID, and
' the tree tracks the current root page. Every insert, delete and search is passed on to that
' root. When the root's AddValeur or DeleteValeur returns a different page, that page becomes the
' new root. Pages are loaded through the owning index (Parent), and each page added here is also
' numbered in the parent's HashPageID table.
Namespace Database.Index
    Public Class MyBPlusTree
        Inherits Hashtable
        ''' <summary>
        ''' Root page where all operations start. It is replaced whenever the root's AddValeur or
        ''' DeleteValeur returns another page.
        ''' </summary>
        Private racine As MyBPlusTreePage
        Public Parent As MyDatabaseIndex
        ''' <summary>
        ''' Builds an empty tree whose root is a new page with ID 1, created with the given order u
        ''' and comparer.
        ''' </summary>
        Sub New(ByVal parent As MyDatabaseIndex, ByVal u As Integer, ByVal Comparer As MyIndexValueComparer)
            Me.Parent = parent
            racine = New MyBPlusTreePage(Me, Nothing, 1, u, Comparer)
        End Sub
        ''' <summary>
        ''' Reopens an existing tree: the root is fetched from the owning index by its stored page
        ''' ID and then registered in this table.
        ''' </summary>
        Sub New(ByVal parent As MyDatabaseIndex, ByVal PageIDRacine As Integer, ByVal u As Integer, ByVal Comparer As MyIndexValueComparer)
            Me.Parent = parent
            racine = Me.Parent.GetBPlusTreePage(PageIDRacine, True)
            Me.Add(PageIDRacine, racine)
        End Sub
        Public Overloads Sub Add(ByVal PageID As Integer, ByVal Page As MyBPlusTreePage)
            ' A repeated page ID is ignored, so the page stored first stays and its TreeParent is
            ' left as it was.
            If Me.Contains(PageID) = False Then
                Page.TreeParent = Me
                MyBase.Add(PageID, Page)
                If Parent.HashPageID.Contains(PageID) = False Then
                    ' The number given is the table's count plus one, so with three entries
                    ' already present the new page gets 4.
                    Parent.HashPageID.Add(PageID, Parent.HashPageID.Count + 1)
                End If
            End If
        End Sub
        Public Function GetPage(ByVal PageID As Integer) As MyBPlusTreePage
            If Me.Contains(PageID) Then
                Return CType(Me.Item(PageID), MyBPlusTreePage)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Scans upward from 2 and returns the first ID not in the table. ID 1 is the one a new
        ''' tree gives its root. With keys 1, 2, 3 and 5 stored, the result is 4.
        ''' </summary>
        Public Function GetFreeID() As Integer
            Dim i As Integer
            i = 2
            While MyBase.Contains(i)
                i += 1
            End While
            Return i
        End Function
        Public Function GetRacineID() As Integer
            If racine IsNot Nothing Then
                Return racine.PageID
            Else
                ' Returns -1 when there is no root page.
                Return -1
            End If
        End Function
        'Insertion
        Public Sub AddValeur(ByVal valeur As MyIndexValue, ByVal Sorted As Boolean)
            ' The sorted path inserts at once. The unsorted path first asks the root whether the
            ' value is already present and leaves the tree unchanged if it is.
            If Sorted Then
                Dim RacineParent As MyBPlusTreePage
                RacineParent = racine.AddValeur(valeur, Sorted)
                If racine IsNot RacineParent Then
                    racine = RacineParent
                End If
            Else
                If racine.Contains(valeur) IsNot Nothing Then
                    Exit Sub
                End If
                Dim RacineParent As MyBPlusTreePage
                RacineParent = racine.AddValeur(valeur, Sorted)
                If racine IsNot RacineParent Then
                    racine = RacineParent
                End If
            End If
        End Sub
        Public Sub DeleteValeur(ByVal valeur As MyIndexValue)
            '/// Si on dessert un index , il faut décaler les pointeurs. 
            '/// Lorsque l'on supprime une ligne, il faut décaler
            '/// Lorsque l'on efface un élément de la liste
            Dim Temp As MyRowIDArray
            ' Row IDs stored for the value are found before removal. Only when exactly one row
            ' matches does the root shift the stored row IDs that follow it. With zero or several
            ' matches, no shift is made.
            Temp = SearchEgal(valeur)
            If Temp.Count = 1 Then
                racine.DecreaseRowIDAfterDelete(Temp(0))
            End If


            Dim RacineParent As MyBPlusTreePage
            ' Removes the value, then adopts the page returned as the new root.
            RacineParent = racine.DeleteValeur(valeur)
            If racine IsNot RacineParent Then
                racine = RacineParent
            End If
        End Sub
        ''' <summary>
        ''' Unlike the searches, this gives Nothing rather than an empty array when there is no
        ''' root.
        ''' </summary>
        Friend Function GetDistinctValues() As MyIndexValueArray
            If racine IsNot Nothing Then
                Return racine.GetDistinctValues
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Each search returns an empty MyRowIDArray when the tree has no root.
        ''' </summary>
        Friend Function SearchEgal(ByVal Valeur As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchEgal(Valeur)
            End If
            Return New MyRowIDArray
        End Function
        Friend Function SearchBetween(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchBetween(ValeurMin, ValeurMax)
            End If
            Return New MyRowIDArray
        End Function
        '/// a() < t < b()
        Friend Function SearchBetweenStrict(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchBetweenStrict(ValeurMin, ValeurMax)
            End If
            Return New MyRowIDArray
        End Function
        '/// a() < t <= b()
        Friend Function SearchBetweenStrictEgal(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchBetweenStrictEgal(ValeurMin, ValeurMax)
            End If
            Return New MyRowIDArray
        End Function
        '/// a() <= t < b()
        Friend Function SearchBetweenEgalStrict(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchBetweenEgalStrict(ValeurMin, ValeurMax)
            End If
            Return New MyRowIDArray
        End Function
        Friend Function SearchInferieurOuEgal(ByVal ValeurMax As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchInferieurOuEgal(ValeurMax)
            End If
            Return New MyRowIDArray
        End Function
        ''' <summary>
        ''' Matches values strictly below ValeurMax.
        ''' </summary>
        Friend Function SearchInferieurStrict(ByVal ValeurMax As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchInferieurStrict(ValeurMax)
            End If
            Return New MyRowIDArray
        End Function
        '/// a() <= t 
        Friend Function SearchSuperieurOuEgal(ByVal ValeurMin As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchSuperieurOuEgal(ValeurMin)
            End If
            Return New MyRowIDArray
        End Function
        '/// a() < t
        Friend Function SearchSuperieurStrict(ByVal ValeurMin As MyIndexValue) As MyRowIDArray
            If racine IsNot Nothing Then
                Return racine.SearchSuperieurStrict(ValeurMin)
            End If
            Return New MyRowIDArray
        End Function



        ''' <summary>
        ''' Same as AddValeur, including its duplicate check on the unsorted path.
        ''' </summary>
        Friend Sub Insert(ByVal Valeur As MyIndexValue, ByVal Sorted As Boolean)
            AddValeur(Valeur, Sorted)
        End Sub

        ''' <summary>
        ''' The value is deleted, but False is returned whatever the outcome.
        ''' </summary>
        Friend Function Delete(ByVal Valeur As MyIndexValue) As Boolean
            DeleteValeur(Valeur)
            Return False
        End Function
    End Class
End Namespace
