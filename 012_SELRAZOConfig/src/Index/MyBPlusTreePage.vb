' Implements one page of a B+ tree index whose keys are IIndexValue entries, each carrying a Row
' that the searches return. A page keeps its keys sorted by mComparer and reaches its children
' either as object references in fils or as page IDs in filsID, resolving IDs on demand through
' the tree owner. Inserts descend with choixNoeudAjout to a leaf and split full pages upward
' through AddValeur; deletes descend with choixNoeudDelete and rebalance or merge with a sibling
' through DeleteValeur, BalanceLeaves and MergeLeaves. Both entry points return the current root,
' and callers must keep it because splits and merges can replace it. The range searches locate the
' first child that can hold the lower bound, recurse into it, then continue into right-hand
' siblings while the bound still allows matches, appending row IDs into one MyRowIDArray.
Imports System.Collections

Namespace Index
Public Class MyBPlusTreePage
    ''' <summary>
    ''' Key under which the constructors register the page with TreeParent; GetFilsID uses -1 to
    ''' mean there is no child at an index.
    ''' </summary>
    Public PageID As Integer
    ''' <summary>
    ''' Child pages held as references. addNoeud and InsertNoeud keep this list aligned with filsID,
    ''' but either list may be empty on its own, and GetFils reads this one first whenever it has an
    ''' entry at the index.
    ''' </summary>
    Public fils As New MyBPlusTreePageArray
    ''' <summary>
    ''' Child page IDs stored as boxed Integers and read back with CInt; consulted only when fils
    ''' has no entry at the requested index. IsLeaf is true only when both lists are empty.
    ''' </summary>
    Public filsID As New ArrayList
    ''' <summary>
    ''' Sorted by mComparer. In a leaf each entry's Row is what the searches return; in an interior
    ''' page keys(i) separates GetFils(i), which holds smaller keys, from GetFils(i + 1), which
    ''' holds keys equal or greater.
    ''' </summary>
    Public keys As New MyIndexValueArray
    Friend TreeParent As MyBPlusTree
    ''' <summary>
    ''' Cached parent reference; it can be Nothing while ParentID is set, in which case the Parent
    ''' property looks the page up by ID.
    ''' </summary>
    Private mParent As MyBPlusTreePage
    ''' <summary>
    ''' -1 means no parent has been assigned; the Parent getter then falls through to Nothing.
    ''' </summary>
    Public ParentID As Integer = -1
    ''' <summary>
    ''' Compare places keys during inserts and deletes, while CompareUnique drives the searches.
    ''' Several loops test for exactly -1, 0 and 1, so the comparer is expected to return only those
    ''' three values.
    ''' </summary>
    Private mComparer As IIndexValueComparer
    ''' <summary>
    ''' Key count at which AddValeur splits a page; DeleteValeur rebalances a page once it drops
    ''' below u / 2 keys.
    ''' </summary>
    Private u As Integer
    ''' <summary>
    ''' Builds a page with a known ID and parent reference. It registers the page with TreeParent
    ''' first, then assigns through the Parent setter, which also copies the parent's PageID into
    ''' ParentID.
    ''' </summary>
    Public Sub New(ByVal TreeParent As MyBPlusTree, ByVal Parent As MyBPlusTreePage, ByVal PageID As Integer, ByVal u As Integer, ByVal Comparer As IIndexValueComparer)
        Me.TreeParent = TreeParent
        Me.PageID = PageID
        If TreeParent IsNot Nothing Then
            Me.TreeParent.Add(PageID, Me)
        End If
        'ajout au parent
        Me.Parent = Parent
        If Parent IsNot Nothing Then
            ParentID = Parent.PageID
        End If

        Me.u = u
        mComparer = Comparer
    End Sub
    ''' <summary>
    ''' Same as the constructor above, but the page takes a fresh ID from TreeParent.GetFreeID.
    ''' TreeParent is used for that call before the Nothing check, so it must always be supplied
    ''' here.
    ''' </summary>
    Public Sub New(ByVal TreeParent As MyBPlusTree, ByVal Parent As MyBPlusTreePage, ByVal u As Integer, ByVal Comparer As IIndexValueComparer)
        Me.TreeParent = TreeParent
        PageID = Me.TreeParent.GetFreeID
        If TreeParent IsNot Nothing Then
            Me.TreeParent.Add(PageID, Me)
        End If
        'ajout au parent
        Me.Parent = Parent
        If Parent IsNot Nothing Then
            ParentID = Parent.PageID
        End If

        Me.u = u
        mComparer = Comparer
    End Sub
    ''' <summary>
    ''' Builds a page whose parent is known only by ID. mParent stays Nothing, so the Parent getter
    ''' later resolves the parent through the tree owner.
    ''' </summary>
    Public Sub New(ByVal ParentID As Integer, ByVal TreeParent As MyBPlusTree, ByVal PageID As Integer, ByVal u As Integer, ByVal Comparer As IIndexValueComparer)
        Me.TreeParent = TreeParent
        Me.PageID = PageID
        If TreeParent IsNot Nothing Then
            Me.TreeParent.Add(PageID, Me)
        End If
        'ajout au parent
        Me.ParentID = ParentID
        Me.u = u
        mComparer = Comparer
    End Sub
    ''' <summary>
    ''' Returns the leaf whose keys hold valeur, or Nothing. Separator keys are not used to pick a
    ''' branch: every child is searched depth-first, left to right, and the scan stops at the first
    ''' child that returns a page.
    ''' </summary>
    Public Function Contains(ByVal valeur As IIndexValue) As MyBPlusTreePage
        Dim ReturnValue As MyBPlusTreePage = Nothing
        'Si la page contient la valeur on la retourne
        'Is Leaf => valeur contenue ou non dans la feuille
        If keys.Contains(valeur, mComparer) And IsLeaf() Then
            Return Me
        Else
            'on parcour les fils
            Dim i As Integer
            Dim page As MyBPlusTreePage = Nothing
            ' i starts at 0 by default. Testing both counts lets the scan work whether the
            ' children are held as references or only as IDs.
            While page Is Nothing And (i < fils.Count Or i < filsID.Count)
                Dim tmppage As MyBPlusTreePage = GetFils(i)
                If tmppage IsNot Nothing Then
                    page = tmppage.Contains(valeur)
                End If
                i += 1
            End While
            ReturnValue = page
        End If
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Get returns Nothing when TreeParent does not know ParentID, even if mParent is cached;
    ''' otherwise it returns mParent, or looks the parent up by ID. Set only rewrites ParentID for a
    ''' non-Nothing value. After assigning Nothing, Get returns Nothing only once the old parent's
    ''' ID is gone from TreeParent, and DeleteValeur removes the old root from TreeParent after
    ''' detaching the new one.
    ''' </summary>
    Private Property Parent() As MyBPlusTreePage
        Get
            If Not TreeParent.ContainsKey(ParentID) Then
                Return Nothing
            End If
            If mParent Is Nothing Then
                If ParentID > -1 Then
                    Return TreeParent.Parent.GetBPlusTreePage(ParentID, False)
                End If
            Else
                Return mParent
            End If
            Return Nothing
        End Get
        Set(ByVal value As MyBPlusTreePage)
            mParent = value
            If mParent IsNot Nothing Then
                ParentID = mParent.PageID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the position of Noeud among the children, or -1. When fils has any entries only fils
    ''' is searched, by reference; filsID is searched by PageID only when fils is empty.
    ''' </summary>
    Public Function GetIndexFils(ByVal Noeud As MyBPlusTreePage) As Integer
        Dim IndexReturn As Integer = -1
        If fils.Count > 0 Then
            If fils.Contains(Noeud) Then
                IndexReturn = fils.IndexOf(Noeud)
            End If
        ElseIf filsID.Count > 0 Then
            ' ArrayList.IndexOf compares with Equals, so the boxed Integer IDs match Noeud.PageID
            ' by value.
            IndexReturn = filsID.IndexOf(Noeud.PageID)
        End If
        Return IndexReturn
    End Function

    ''' <summary>
    ''' Right sibling of Noeud under this page. It returns Nothing when Noeud is not a child of this
    ''' page or is the last child, because GetFils returns Nothing past the end.
    ''' </summary>
    Public Function GetNextFils(ByVal Noeud As MyBPlusTreePage) As MyBPlusTreePage
        Dim indexNoeud As Integer = GetIndexFils(Noeud)
        If indexNoeud > -1 Then
            Return GetFils(indexNoeud + 1)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Left sibling of Noeud; a child at index 0 or one not found here has none.
    ''' </summary>
    Public Function GetPreviousFils(ByVal Noeud As MyBPlusTreePage) As MyBPlusTreePage
        Dim indexNoeud As Integer = GetIndexFils(Noeud)
        If indexNoeud > 0 Then
            Return GetFils(indexNoeud - 1)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Turns ID-only children into references so that BalanceLeaves and MergeLeaves can index fils
    ''' directly. Only positions at or beyond fils.Count are appended, so fils must already hold the
    ''' same prefix as filsID. For example, filsID {4, 7, 9} with an empty fils yields fils of pages
    ''' 4, 7 and 9 in that order.
    ''' </summary>
    Private Sub ChargeAllFils()
        For i As Integer = 0 To GetFilsCount() - 1
            If fils.Count <= i Then
                fils.Add(GetFils(i))
            End If
        Next
    End Sub
    Private Function GetFilsCount() As Integer
        Return Math.Max(filsID.Count, fils.Count)
    End Function
    ''' <summary>
    ''' Prefers the reference in fils, then resolves the ID through
    ''' TreeParent.Parent.GetBPlusTreePage. An index past both lists returns Nothing, which is what
    ''' ends the sibling walks in the searches and in addNoeud.
    ''' </summary>
    Private Function GetFils(ByVal Index As Integer) As MyBPlusTreePage
        If fils.Count > 0 And Index < fils.Count Then
            Return fils(Index)
        ElseIf filsID.Count > 0 And Index < filsID.Count Then
            Return TreeParent.Parent.GetBPlusTreePage(CInt(filsID(Index)), False)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Same lookup order as GetFils but returns only the ID, so no page is resolved; -1 past the
    ''' end.
    ''' </summary>
    Friend Function GetFilsID(ByVal Index As Integer) As Integer
        If fils.Count > 0 And Index < fils.Count Then
            Return fils(Index).PageID
        ElseIf filsID.Count > 0 And Index < filsID.Count Then
            Return CInt(filsID(Index))
        End If
        Return -1
    End Function
    ''' <summary>
    ''' Retourne le noeud feuille ou serait ajouter la valeur
    ''' </summary>
    ''' <param name="valeur"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function choixNoeudAjout(ByVal valeur As IIndexValue, ByVal Sorted As Boolean) As MyBPlusTreePage
        ' Returns the leaf that should receive valeur. In Sorted mode it always follows the last
        ' child, for values arriving in ascending order. Otherwise it stops at the first key not
        ' less than valeur: a greater key sends it to child i, an equal key to child i + 1, and no
        ' such key to the rightmost child. With keys {10, 20}, 15 goes to GetFils(1), 20 to
        ' GetFils(2) and 25 to GetFils(2). An unresolvable child yields Nothing.
        Dim PageReturn As MyBPlusTreePage = Nothing
        If IsLeaf() Then
            PageReturn = Me
        Else
            If Sorted Then
                ' Index of the last child, whichever list holds it.
                Dim i As Integer = Math.Max(filsID.Count, fils.Count) - 1
                Dim page As MyBPlusTreePage = GetFils(i)
                If page IsNot Nothing Then
                    PageReturn = page.choixNoeudAjout(valeur, Sorted)
                End If
            Else
                Dim i As Integer = 0
                Dim res As Integer = -1
                While res = -1 And i < keys.Count
                    res = mComparer.Compare(keys(i), valeur)
                    If res = -1 Then
                        i += 1
                    End If
                End While
                Dim page As MyBPlusTreePage = Nothing
                If res = 1 Then
                    page = GetFils(i)
                ElseIf res = 0 Then
                    page = GetFils(i + 1)
                ElseIf res = -1 Then
                    page = GetFils(i)
                End If
                If page IsNot Nothing Then
                    PageReturn = page.choixNoeudAjout(valeur, Sorted)
                End If
            End If
        End If
        Return PageReturn
    End Function
    ''' <summary>
    ''' Retourne le noeud feuille ou se trouverait la valeur
    ''' </summary>
    ''' <param name="valeur"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function choixNoeudDelete(ByVal valeur As IIndexValue) As MyBPlusTreePage
        ' Same routing as the unsorted branch of choixNoeudAjout, so a deleted key is looked for
        ' in the leaf where an insert would have placed it. It does not check that the key exists;
        ' DeleteValeur does.
        Dim PageReturn As MyBPlusTreePage = Nothing
        If IsLeaf() Then
            PageReturn = Me
        Else
            Dim i As Integer = 0
            Dim res As Integer = -1
            While res = -1 And i < keys.Count
                res = mComparer.Compare(keys(i), valeur)
                If res = -1 Then
                    i += 1
                End If
            End While
            Dim page As MyBPlusTreePage = Nothing
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                page = GetFils(i + 1)
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            If page IsNot Nothing Then
                PageReturn = page.choixNoeudDelete(valeur)
            End If
        End If
        Return PageReturn
    End Function

    ''' <summary>
    ''' Sorted mode appends without comparing, so the caller must supply keys in ascending order.
    ''' Otherwise the new key goes before the first existing key that Compare does not rank as -1,
    ''' and after any equal keys already present.
    ''' </summary>
    Private Sub Insert(ByVal valeur As IIndexValue, ByVal Sorted As Boolean)
        If Sorted Then
            keys.Add(valeur)
        Else
            Dim i As Integer = 0
            If keys.Count > 0 Then
                While mComparer.Compare(keys(i), valeur) = -1
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                End While
            End If
            ' When the new key becomes the page's first key, the old first key is replaced by it
            ' in the parent and every ancestor above it, keeping copied separators equal to the
            ' page's minimum.
            If (i = 0) Then
                'Switch parent
                If Parent IsNot Nothing Then
                    Parent.SwitchValeur(keys(0), valeur)
                End If

            End If
            keys.Insert(i, valeur)
        End If
    End Sub

    ''' <summary>
    ''' Removes the first key equal to valeur under Compare; an absent key leaves keys unchanged.
    ''' </summary>
    Private Sub RemoveValeur(ByVal valeur As IIndexValue)
        'determination de l'index de la valeur dans keys
        Dim i As Integer = GetIndexValeur(valeur)
        If i > -1 Then
            keys.RemoveAt(i)
        End If
    End Sub
    ''' <summary>
    ''' Removes at an index the caller already found; a negative Index leaves keys unchanged.
    ''' </summary>
    Private Sub RemoveValeur(ByVal Index As Integer, ByVal valeur As IIndexValue)
        If Index > -1 Then
            keys.RemoveAt(Index)
        End If
    End Sub


    ''' <summary>
    ''' Linear scan for the first key with Compare equal to 0; it returns -1 when no key matches. On
    ''' an empty page it returns 0 rather than -1.
    ''' </summary>
    Private Function GetIndexValeur(ByVal valeur As IIndexValue) As Integer
        'determination de l'index de la valeur dans keys
        Dim i As Integer = 0
        If keys.Count > 0 Then
            While mComparer.Compare(keys(i), valeur) <> 0
                i += 1
                If i >= keys.Count Then
                    Return -1
                End If
            End While
        End If
        Return i
    End Function
    ''' <summary>
    ''' Retourne l'ensemble des pointeurs d'enregistrement
    ''' </summary>
    ''' <param name="Valeur"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SearchEgal(ByVal Valeur As IIndexValue) As MyRowIDArray
        'Recherche l'index ou devrait se trouver la valeur
        'Si la valeur est null => keys(i) > valeur -1 ou keys.count
        '                         keys(i) = valeur 0
        '                         keys(i) < valeur la valeur > rien dans keys
        Dim i As Integer = 0
        ' Collects the Rows of every leaf key equal to Valeur under CompareUnique. The scan stops
        ' at the first key not less than Valeur. A leaf collects from there while keys stay equal.
        ' An interior page descends on equality to child i for a non-unique index, because
        ' duplicates may sit left of the separator, or to child i + 1 for a unique one. It then
        ' moves right while the visited child's last key is still not greater than Valeur.
        Dim res As Integer = -1
        While res = -1 And i < keys.Count
            res = mComparer.CompareUnique(keys(i), Valeur)
            If res = -1 Then
                i += 1
            End If
        End While
        ' At this point i is the first key not less than Valeur, or keys.Count when every key is
        ' smaller; res then still holds -1 and nothing is collected.
        If IsLeaf() Then 'Si c'est une feuille
            'retour des valeurs >= à Valeur tant que Valeur = keys(i)
            Dim rowcol As New MyRowIDArray
            If i < keys.Count Then
                While res = 0 And i < keys.Count
                    rowcol.Add(keys(i).Row)
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                    res = mComparer.CompareUnique(keys(i), Valeur)
                End While
            End If
            Return rowcol
        Else
            Dim page As MyBPlusTreePage = Nothing
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                ' IsUnique belongs to the object that owns the tree, reached through
                ' TreeParent.Parent.
                If Not TreeParent.Parent.IsUnique Then
                    page = GetFils(i)
                Else
                    page = GetFils(i + 1)
                End If
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            Dim rowcol As New MyRowIDArray
            'Appel récursif pour récupérer l'ensemble des feuilles suivantes égales à Valeur
            While Not page Is Nothing
                Dim tmprowcol As MyRowIDArray = page.SearchEgal(Valeur)
                rowcol.Add(tmprowcol)
                If page.keys.Count > 0 Then
                    ' Example for a non-unique index with keys {7, 9} and children A {5, 7}, B {7,
                    ' 7}, C {9}, searching 7: the page descends into A, whose last key 7 continues
                    ' to B, whose last key 7 continues to C; C's last key 9 ends the walk after C
                    ' has been searched.
                    If (mComparer.CompareUnique(page.keys(page.keys.Count - 1), Valeur) <= 0) Then
                        i += 1
                        page = GetFils(i)
                    Else
                        Exit While
                    End If
                Else
                    Exit While
                End If
            End While
            Return rowcol
        End If
    End Function

    ''' <summary>
    ''' Collects rows with ValeurMin &lt; key &lt; ValeurMax. The first loop skips keys not greater
    ''' than ValeurMin, and the first greater key is compared again with ValeurMax, so res then
    ''' places it against the upper bound. In an interior page every res case picks GetFils(i). With
    ''' keys {10, 20}, min 12 and max 25, i stops at 1 and res becomes -1, so the search starts in
    ''' GetFils(1) and moves to GetFils(2) if GetFils(1)'s last key is below 25.
    ''' </summary>
    Friend Function SearchBetweenStrict(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        'Recherche l'index de la valeur > Valeur min
        'Si la valeur est null => keys(i) > valeur -1 ou keys.count
        '                         keys(i) = valeur 0
        '                         keys(i) < valeur la valeur > rien dans keys
        Dim i As Integer = 0
        Dim res As Integer = -1
        While res < 1 And i < keys.Count
            res = mComparer.CompareUnique(keys(i), ValeurMin)
            If res < 1 Then
                i += 1
            Else
                res = mComparer.CompareUnique(keys(i), ValeurMax)
                Exit While
            End If
        End While
        'A ce niveau, si i < keys.Count, res <= 0 car si i=keys.Count alors res=-1 sinon res=1
        If IsLeaf() Then 'Si c'est une feuille
            Dim rowcol As New MyRowIDArray
            ' Collection starts only when some key exceeded ValeurMin, and it stops at the first
            ' key not below ValeurMax.
            If i < keys.Count Then
                While res < 0 And i < keys.Count
                    rowcol.Add(keys(i).Row)
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                    res = mComparer.CompareUnique(keys(i), ValeurMax)
                End While
            End If
            Return rowcol
        Else
            Dim page As MyBPlusTreePage = Nothing
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                If Not TreeParent.Parent.IsUnique Then
                    page = GetFils(i)
                Else
                    page = GetFils(i)
                End If
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            Dim rowcol As New MyRowIDArray
            'Appel récursif pour récupérer l'ensemble des feuilles suivantes égales à Valeur
            While Not page Is Nothing
                Dim tmprowcol As MyRowIDArray = page.SearchBetweenStrict(ValeurMin, ValeurMax)
                rowcol.Add(tmprowcol)
                If page.keys.Count > 0 Then
                    ' Siblings are visited only while the last key seen is still below ValeurMax.
                    ' A child with no keys does not end the walk; the next child is tried instead.
                    If (mComparer.CompareUnique(page.keys(page.keys.Count - 1), ValeurMax) < 0) Then
                        i += 1
                        page = GetFils(i)
                    Else
                        Exit While
                    End If
                Else
                    i += 1
                    page = GetFils(i)
                End If
            End While
            Return rowcol
        End If
    End Function

    ''' <summary>
    ''' Collects rows with ValeurMin &lt;= key &lt; ValeurMax. It differs from SearchBetweenStrict
    ''' only in the first loop, which stops at the first key not less than ValeurMin, so a key equal
    ''' to the minimum is included.
    ''' </summary>
    Friend Function SearchBetweenEgalStrict(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        'Recherche l'index de la valeur > Valeur min
        'Si la valeur est null => keys(i) > valeur -1 ou keys.count
        '                         keys(i) = valeur 0
        '                         keys(i) < valeur la valeur > rien dans keys
        Dim i As Integer = 0
        Dim res As Integer = -1
        While res = -1 And i < keys.Count
            res = mComparer.CompareUnique(keys(i), ValeurMin)
            If res = -1 Then
                i += 1
            Else
                res = mComparer.CompareUnique(keys(i), ValeurMax)
                Exit While
            End If
        End While
        'A ce niveau, si i < keys.Count, res <= 0 car si i=keys.Count alors res=-1 sinon res=1
        If IsLeaf() Then 'Si c'est une feuille
            Dim rowcol As New MyRowIDArray
            If i < keys.Count Then
                ' Strict upper bound: a key equal to ValeurMax ends collection.
                While res < 0 And i < keys.Count
                    rowcol.Add(keys(i).Row)
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                    res = mComparer.CompareUnique(keys(i), ValeurMax)
                End While
            End If
            Return rowcol
        Else
            Dim page As MyBPlusTreePage = Nothing
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                If Not TreeParent.Parent.IsUnique Then
                    page = GetFils(i)
                Else
                    page = GetFils(i)
                End If
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            Dim rowcol As New MyRowIDArray
            'Appel récursif pour récupérer l'ensemble des feuilles suivantes égales à Valeur
            While Not page Is Nothing
                Dim tmprowcol As MyRowIDArray = page.SearchBetweenEgalStrict(ValeurMin, ValeurMax)
                rowcol.Add(tmprowcol)
                If page.keys.Count > 0 Then
                    ' Continues to the next child only while this child's last key is below
                    ' ValeurMax, matching the strict upper bound.
                    If (mComparer.CompareUnique(page.keys(page.keys.Count - 1), ValeurMax) < 0) Then
                        i += 1
                        page = GetFils(i)
                    Else
                        Exit While
                    End If
                Else
                    i += 1
                    page = GetFils(i)
                End If
            End While
            Return rowcol
        End If
    End Function
    ''' <summary>
    ''' Collects rows with ValeurMin &lt; key &lt;= ValeurMax. It skips keys not greater than
    ''' ValeurMin, like SearchBetweenStrict, but keeps collecting and walking siblings while res
    ''' &lt; 1, so a key equal to ValeurMax is included.
    ''' </summary>
    Friend Function SearchBetweenStrictEgal(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        'Recherche l'index de la valeur > Valeur min
        'Si la valeur est null => keys(i) > valeur -1 ou keys.count
        '                         keys(i) = valeur 0
        '                         keys(i) < valeur la valeur > rien dans keys
        Dim i As Integer = 0
        Dim res As Integer = -1
        While res < 1 And i < keys.Count
            res = mComparer.CompareUnique(keys(i), ValeurMin)
            If res < 1 Then
                i += 1
            Else
                res = mComparer.CompareUnique(keys(i), ValeurMax)
                Exit While
            End If
        End While
        'A ce niveau, si i < keys.Count, res <= 0 car si i=keys.Count alors res=-1 sinon res=1
        If IsLeaf() Then 'Si c'est une feuille
            Dim rowcol As New MyRowIDArray
            If i < keys.Count Then
                While res < 1 And i < keys.Count
                    rowcol.Add(keys(i).Row)
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                    res = mComparer.CompareUnique(keys(i), ValeurMax)
                End While
            End If
            Return rowcol
        Else
            Dim page As MyBPlusTreePage = Nothing
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                If Not TreeParent.Parent.IsUnique Then
                    page = GetFils(i)
                Else
                    page = GetFils(i)
                End If
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            Dim rowcol As New MyRowIDArray
            'Appel récursif pour récupérer l'ensemble des feuilles suivantes égales à Valeur
            While Not page Is Nothing
                Dim tmprowcol As MyRowIDArray = page.SearchBetweenStrictEgal(ValeurMin, ValeurMax)
                rowcol.Add(tmprowcol)
                If page.keys.Count > 0 Then
                    ' A child whose last key equals ValeurMax lets the walk continue, because
                    ' equal keys may continue into the next child.
                    If (mComparer.CompareUnique(page.keys(page.keys.Count - 1), ValeurMax) < 1) Then
                        i += 1
                        page = GetFils(i)
                    Else
                        Exit While
                    End If
                Else
                    i += 1
                    page = GetFils(i)
                End If
            End While
            Return rowcol
        End If
    End Function
    ''' <summary>
    ''' Collects rows with ValeurMin &lt;= key &lt;= ValeurMax. The lower bound behaves as in
    ''' SearchEgal and the upper bound as in SearchBetweenStrictEgal.
    ''' </summary>
    Friend Function SearchBetween(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        'Recherche l'index de la valeur > Valeur min et < ValeurMax
        'Si la valeur est null => keys(i) > valeur -1 ou keys.count
        '                         keys(i) = valeur 0
        '                         keys(i) < valeur la valeur > rien dans keys
        Dim i As Integer = 0
        Dim res As Integer = -1
        While res = -1 And i < keys.Count
            res = mComparer.CompareUnique(keys(i), ValeurMin)
            If res = -1 Then
                i += 1
            Else
                res = mComparer.CompareUnique(keys(i), ValeurMax)
                Exit While
            End If
        End While
        'A ce niveau, si i < keys.Count, res <= 0 car si i=keys.Count alors res=-1 sinon res=1
        If IsLeaf() Then 'Si c'est une feuille
            Dim rowcol As New MyRowIDArray
            If i < keys.Count Then
                While res < 1 And i < keys.Count
                    rowcol.Add(keys(i).Row)
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                    res = mComparer.CompareUnique(keys(i), ValeurMax)
                End While
            End If
            Return rowcol
        Else
            Dim page As MyBPlusTreePage = Nothing
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                If Not TreeParent.Parent.IsUnique Then
                    page = GetFils(i)
                Else
                    page = GetFils(i)
                End If
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            Dim rowcol As New MyRowIDArray
            'Appel récursif pour récupérer l'ensemble des feuilles suivantes égales à Valeur
            While Not page Is Nothing
                Dim tmprowcol As MyRowIDArray = page.SearchBetween(ValeurMin, ValeurMax)
                rowcol.Add(tmprowcol)
                If page.keys.Count > 0 Then
                    If (mComparer.CompareUnique(page.keys(page.keys.Count - 1), ValeurMax) < 1) Then
                        i += 1
                        page = GetFils(i)
                    Else
                        Exit While
                    End If
                Else
                    i += 1
                    page = GetFils(i)
                End If
            End While
            Return rowcol
        End If
    End Function
    ''' <summary>
    ''' Collects rows with key &lt;= ValeurMax. There is no lower bound, so the scan always starts
    ''' at the first key and the first child, whatever res holds. An empty page returns an empty
    ''' array.
    ''' </summary>
    Friend Function SearchInferieurOuEgal(ByVal ValeurMax As IIndexValue) As MyRowIDArray
        Dim i As Integer = 0
        'Si il y a des feuille avec au moins une valeur => retour (Valeur min=existe une valeur?)
        If keys.Count > 0 Then
            Dim res As Integer = mComparer.CompareUnique(keys(i), ValeurMax)
            If IsLeaf() Then 'Si c'est une feuille
                'appele récursif renvoie un tableau de RowPointeur
                Dim rowcol As New MyRowIDArray
                If i < keys.Count Then
                    ' Leaf keys are sorted, so the first key above ValeurMax ends collection.
                    While res < 1 And i < keys.Count
                        rowcol.Add(keys(i).Row)
                        i += 1
                        If i >= keys.Count Then
                            Exit While
                        End If
                        res = mComparer.CompareUnique(keys(i), ValeurMax)
                    End While
                End If
                Return rowcol
            Else
                Dim page As MyBPlusTreePage = Nothing
                'Recherche du premier noeud (suivant l'index) ou la valeur existerait
                If res = 1 Then
                    page = GetFils(i)
                ElseIf res = 0 Then
                    If Not TreeParent.Parent.IsUnique Then
                        page = GetFils(i)
                    Else
                        page = GetFils(i)
                    End If
                ElseIf res = -1 Then
                    page = GetFils(i)
                End If
                Dim rowcol As New MyRowIDArray
                While Not page Is Nothing
                    Dim tmprowcol As MyRowIDArray = page.SearchInferieurOuEgal(ValeurMax)
                    rowcol.Add(tmprowcol)
                    If page.keys.Count > 0 Then
                        ' The walk moves right while each child's last key is not above ValeurMax.
                        ' For example, with children whose last keys are 9, 19 and 29 and
                        ' ValeurMax 19, the first two are followed and the walk stops after the
                        ' third.
                        If (mComparer.CompareUnique(page.keys(page.keys.Count - 1), ValeurMax) < 1) Then
                            i += 1
                            page = GetFils(i)
                        Else
                            Exit While
                        End If
                    Else
                        i += 1
                        page = GetFils(i)
                    End If
                End While
                Return rowcol
            End If
        Else
            Return New MyRowIDArray
        End If
    End Function
    ''' <summary>
    ''' Collects rows with key &lt; ValeurMax. It has the same shape as SearchInferieurOuEgal, but
    ''' both the leaf loop and the sibling walk use a strict comparison, so keys equal to ValeurMax
    ''' are left out.
    ''' </summary>
    Friend Function SearchInferieurStrict(ByVal ValeurMax As IIndexValue) As MyRowIDArray
        Dim i As Integer = 0
        'Si il y a des feuille avec au moins une valeur => retour (Valeur min=existe une valeur?)
        If keys.Count > 0 Then
            Dim res As Integer = mComparer.CompareUnique(keys(i), ValeurMax)
            If IsLeaf() Then 'Si c'est une feuille
                'appele récursif renvoie un tableau de RowPointeur
                Dim rowcol As New MyRowIDArray
                If i < keys.Count Then
                    While res < 0 And i < keys.Count
                        rowcol.Add(keys(i).Row)
                        i += 1
                        If i >= keys.Count Then
                            Exit While
                        End If
                        res = mComparer.CompareUnique(keys(i), ValeurMax)
                    End While
                End If
                Return rowcol
            Else
                Dim page As MyBPlusTreePage = Nothing
                'Recherche du premier noeud (suivant l'index) ou la valeur existerait
                If res = 1 Then
                    page = GetFils(i)
                ElseIf res = 0 Then
                    If Not TreeParent.Parent.IsUnique Then
                        page = GetFils(i)
                    Else
                        page = GetFils(i)
                    End If
                ElseIf res = -1 Then
                    page = GetFils(i)
                End If
                Dim rowcol As New MyRowIDArray
                While Not page Is Nothing
                    Dim tmprowcol As MyRowIDArray = page.SearchInferieurStrict(ValeurMax)
                    rowcol.Add(tmprowcol)
                    If page.keys.Count > 0 Then
                        If (mComparer.CompareUnique(page.keys(page.keys.Count - 1), ValeurMax) < 0) Then
                            i += 1
                            page = GetFils(i)
                        Else
                            Exit While
                        End If
                    Else
                        i += 1
                        page = GetFils(i)
                    End If
                End While
                Return rowcol
            End If
        Else
            Return New MyRowIDArray
        End If
    End Function
    ''' <summary>
    ''' Collects rows with key &gt;= ValeurMin. After finding the first key not less than ValeurMin,
    ''' a leaf returns every key from there to its end. An interior page starts at the matching
    ''' child, moving one child further right on an exact match in a unique index, and then visits
    ''' every child to its right, since there is no upper bound.
    ''' </summary>
    Friend Function SearchSuperieurOuEgal(ByVal ValeurMin As IIndexValue) As MyRowIDArray
        Dim i As Integer = 0
        Dim res As Integer = -1
        'Recherche de Valeur min=premier keys>= ValeurMin
        While res = -1 And i < keys.Count
            res = mComparer.CompareUnique(keys(i), ValeurMin)
            If res = -1 Then
                i += 1
            End If
        End While
        If IsLeaf() Then 'Si c'est une feuille
            'appele récursif renvoie un tableau de RowPointeur
            Dim rowcol As New MyRowIDArray
            If i < keys.Count Then
                ' Every remaining key of the leaf qualifies once the lower bound is met, so no
                ' further comparison is made.
                While i < keys.Count
                    rowcol.Add(keys(i).Row)
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                End While
            End If
            Return rowcol
        Else
            Dim page As MyBPlusTreePage = Nothing
            'Recherche du premier noeud (suivant l'index) ou la valeur existerait
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                If Not TreeParent.Parent.IsUnique Then
                    page = GetFils(i)
                Else
                    page = GetFils(i + 1)
                End If
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            Dim rowcol As New MyRowIDArray
            While Not page Is Nothing
                Dim tmprowcol As MyRowIDArray = page.SearchSuperieurOuEgal(ValeurMin)
                rowcol.Add(tmprowcol)
                If page.keys.Count > 0 Then
                    ' Both branches advance to the next child, so the walk ends only when GetFils
                    ' runs past the last child.
                    i += 1
                    page = GetFils(i)
                Else
                    i += 1
                    page = GetFils(i)
                End If
            End While
            Return rowcol
        End If
    End Function
    ''' <summary>
    ''' Collects rows with key &gt; ValeurMin. The first loop skips keys not greater than ValeurMin,
    ''' and every res case then starts at GetFils(i) before walking all children to the right.
    ''' </summary>
    Friend Function SearchSuperieurStrict(ByVal ValeurMin As IIndexValue) As MyRowIDArray
        Dim i As Integer = 0
        Dim res As Integer = -1
        'Recherche de Valeur min=premier keys> ValeurMin
        While res < 1 And i < keys.Count
            res = mComparer.CompareUnique(keys(i), ValeurMin)
            If res < 1 Then
                i += 1
            End If
        End While
        If IsLeaf() Then 'Si c'est une feuille
            'appele récursif renvoie un tableau de RowPointeur
            Dim rowcol As New MyRowIDArray
            If i < keys.Count Then
                While i < keys.Count
                    rowcol.Add(keys(i).Row)
                    i += 1
                    If i >= keys.Count Then
                        Exit While
                    End If
                End While
            End If
            Return rowcol
        Else
            Dim page As MyBPlusTreePage = Nothing
            'Recherche du premier noeud (suivant l'index) ou la valeur existerait
            If res = 1 Then
                page = GetFils(i)
            ElseIf res = 0 Then
                If Not TreeParent.Parent.IsUnique Then
                    page = GetFils(i)
                Else
                    page = GetFils(i)
                End If
            ElseIf res = -1 Then
                page = GetFils(i)
            End If
            Dim rowcol As New MyRowIDArray
            While Not page Is Nothing
                Dim tmprowcol As MyRowIDArray = page.SearchSuperieurStrict(ValeurMin)
                rowcol.Add(tmprowcol)
                If page.keys.Count > 0 Then
                    i += 1
                    page = GetFils(i)
                Else
                    i += 1
                    page = GetFils(i)
                End If
            End While
            Return rowcol
        End If
    End Function

    ''' <summary>
    ''' Ajoute un noeud parmi les fils dans la bonne position conforme au b+tree : 
    ''' si les noeuds contenu sont classé dans l'ordre croissant
    ''' si le premier element du noeud est plus grand que le dernier element du noeud fils choisi on prend le fils suivant
    ''' </summary>
    ''' <param name="noeud"></param>
    ''' <remarks></remarks>
    Public Sub addNoeud(ByVal noeud As MyBPlusTreePage)
        ' Adds noeud as a child in key order. A page with no children simply appends it. Otherwise
        ' it skips children whose last key Compare ranks below noeud's first key and inserts
        ' before the first child that is not skipped. noeud and each scanned child must have at
        ' least one key. With children ending at 9 and 19 and noeud starting at 20, both are
        ' skipped, GetFils(2) is Nothing, and noeud goes to index 2.
        Dim i As Integer = 0
        If IsLeaf() Then
            fils.Add(noeud)
            filsID.Add(noeud.PageID)
        Else
            'recherche de la position
            'recherche le premier noeud ou le noeud a inserer devrait etre a la suite
            Dim page As MyBPlusTreePage = GetFils(0)
            If page IsNot Nothing Then
                While mComparer.Compare(page.keys(page.keys.Count - 1), noeud.keys(0)) = -1
                    i += 1
                    page = GetFils(i)
                    If page Is Nothing Then Exit While
                End While
            End If
            ' Both lists receive the same index, so they stay aligned only if they were aligned
            ' before the call.
            fils.Insert(i, noeud)
            filsID.Insert(i, noeud.PageID)
        End If
    End Sub

    ''' <summary>
    ''' insert un noeud a l'indexe noeud, on verifie pas si cela est conforme au bplustree 
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <param name="noeud"></param>
    ''' <remarks></remarks>
    Public Sub InsertNoeud(ByVal Index As Integer, ByVal noeud As MyBPlusTreePage)
        ' Puts noeud at Index in both child lists without any ordering check; BalanceLeaves uses
        ' it to move a child across to the front of the right sibling.
        fils.Insert(Index, noeud)
        filsID.Insert(Index, noeud.PageID)
    End Sub

    ''' <summary>
    ''' Removes noeud from each child list independently, by reference from fils and by PageID from
    ''' filsID, and returns True if either list held it.
    ''' </summary>
    Public Function removeNoeud(ByVal noeud As MyBPlusTreePage) As Boolean
        Dim Reponse As Boolean = False
        If fils.Contains(noeud) Then
            fils.Remove(noeud)
            Reponse = True
        End If
        If filsID.Contains(noeud.PageID) Then
            filsID.Remove(noeud.PageID)
            Reponse = True
        End If
        Return Reponse
    End Function
    ''' <summary>
    ''' Entry point for inserts: searches from this page for the target leaf rather than forcing the
    ''' insert into this page.
    ''' </summary>
    Public Function AddValeur(ByVal nouvelleValeur As IIndexValue, ByVal Sorted As Boolean) As MyBPlusTreePage
        'La procedure retourne la nouvelle racine de l'arbre (NecessaireLes remontes d'escalier) ainsi que la modification du fils primaire et dinc des valeurs max des fils
        Dim NewRacine As MyBPlusTreePage = AddValeur(nouvelleValeur, False, Sorted)
        Return NewRacine
    End Function
    ''' <summary>
    ''' Walks up to the root first, which is returned unless a split reaches the root. With force
    ''' the key goes into this page, which is how a split pushes its median into a known parent;
    ''' otherwise choixNoeudAjout picks the leaf. Sorted mode splits a page that already holds u
    ''' keys and accepts duplicates. Unsorted mode skips a key already present under Compare, and
    ''' otherwise splits when the page is full.
    ''' </summary>
    Public Function AddValeur(ByVal nouvelleValeur As IIndexValue, ByVal force As Boolean, ByVal Sorted As Boolean) As MyBPlusTreePage
        'calcul de la mediane
        Dim median As Integer = 0
        Dim NewRacine As MyBPlusTreePage = Me
        While NewRacine.Parent IsNot Nothing
            NewRacine = NewRacine.Parent
        End While
        'trouve sa valeur mediane
        Dim CurrentNoeud As MyBPlusTreePage
        If force Then
            CurrentNoeud = Me
        Else
            CurrentNoeud = choixNoeudAjout(nouvelleValeur, Sorted)
        End If
        Dim number As Integer = CurrentNoeud.keys.Count
        'verifie si un eclatement est necessaire partage des valeurs MAX et MIN parmi les autres feuilles et ajout du noeud et de la valeur dans le parent
        Dim Eclatement As Boolean = False
        Dim UneInsertion As Boolean = True
        If Sorted Then
            If number = u Then
                Eclatement = True
            End If
        Else
            If Not CurrentNoeud.keys.Contains(nouvelleValeur, mComparer) Then
                If number = u Then Eclatement = True
            Else
                UneInsertion = False
            End If
        End If
        If Eclatement Then
            'rajout d'une valeur dans deux noeud qui sont les deux fils du noeud actuel 
            Dim fils1 As New MyBPlusTreePage(TreeParent, Nothing, u, mComparer)
            Dim fils2 As New MyBPlusTreePage(TreeParent, Nothing, u, mComparer)
            ' The full page first takes the new key, so it briefly holds u + 1 keys in order and
            ' the median is chosen from the combined set.
            CurrentNoeud.Insert(nouvelleValeur, Sorted)
            number += 1

            ' Zero-based median index. With u = 4, number = 5 gives (1 + 5) / 2 = 3, so the median
            ' is 2; with u = 3, number = 4 gives 1 + 2 = 3, so the median is again 2.
            If number Mod 2 = 0 Then
                median = CInt(1 + number / 2)
            Else
                median = CInt((1 + number) / 2)
            End If
            median -= 1
            'Recherche et set ValeurMin et Max des sous hierarchie, l'eclatement rajout une ligne dans keys
            Dim Indice As Integer
            Dim valeurmedian As IIndexValue = CurrentNoeud.keys(median)
            ' fils1 has neither parent nor children yet, so each AddValeur on it resolves to fils1
            ' itself and inserts the key directly.
            For Indice = 0 To median - 1
                fils1.AddValeur(CurrentNoeud.keys(Indice), Sorted)
            Next
            ' An interior split moves the median up and leaves it out of both halves. A leaf split
            ' keeps the median as fils2's first key, so it is copied into the parent and the leaf
            ' keeps its row pointer.
            If Not CurrentNoeud.IsLeaf Then
                For Indice = median + 1 To number - 1
                    fils2.AddValeur(CurrentNoeud.keys(Indice), Sorted)
                Next
            Else
                For Indice = median To number - 1
                    fils2.AddValeur(CurrentNoeud.keys(Indice), Sorted)
                Next
            End If
            Dim i As Integer
            ' Children are divided at median + 1. With 5 keys and 6 children, children 0 to 2 go
            ' to fils1 under keys 0 and 1, and children 3 to 5 go to fils2 under keys 3 and 4.
            If Not CurrentNoeud.IsLeaf Then
                median += 1
                For i = 0 To median - 1
                    fils1.addNoeud(CurrentNoeud.GetFils(i))
                    ' Each moved child is re-pointed at its new page; the setter also rewrites its
                    ' ParentID.
                    CurrentNoeud.GetFils(i).Parent = fils1
                Next
                For i = median To Math.Max(CurrentNoeud.fils.Count, CurrentNoeud.filsID.Count) - 1
                    fils2.addNoeud(CurrentNoeud.GetFils(i))
                    CurrentNoeud.GetFils(i).Parent = fils2
                Next
            End If


            'deuxieme partie parent
            If CurrentNoeud.Parent Is Nothing Then
                ' Splitting the root creates a new root with the two halves as its only children.
                ' The median is then forced into it; with no keys yet, it needs no split and
                ' becomes the new root that is returned.
                Dim newNoeud As New MyBPlusTreePage(TreeParent, Nothing, u, mComparer)
                newNoeud.addNoeud(fils1)
                newNoeud.addNoeud(fils2)
                fils1.Parent = newNoeud
                fils2.Parent = newNoeud
                newNoeud.AddValeur(valeurmedian, True, Sorted)
                NewRacine = newNoeud
            Else
                ' Both halves are added while CurrentNoeud is still a child. Its last key is not
                ' below either half's first key, so fils1 and then fils2 land just before it, and
                ' removing it leaves them in its place.
                CurrentNoeud.Parent.addNoeud(fils1)
                CurrentNoeud.Parent.addNoeud(fils2)
                CurrentNoeud.Parent.removeNoeud(CurrentNoeud)
                ' After re-parenting, the median is forced into the parent, which may split again
                ' and so move the root upward one level at a time.
                fils1.Parent = CurrentNoeud.Parent
                fils2.Parent = CurrentNoeud.Parent
                'Verifie si un nouvelle eclatement est necessaire
                NewRacine = CurrentNoeud.Parent.AddValeur(valeurmedian, True, Sorted)
            End If
        Else
            'ajout dans le noeud
            If UneInsertion Then
                ' In unsorted mode a key that is already present is dropped here without any
                ' error.
                CurrentNoeud.Insert(nouvelleValeur, Sorted)
            End If
        End If
        Return NewRacine
    End Function

    ''' <summary>
    ''' Replaces the first key equal to VOld with VNew in this page, then repeats in each ancestor
    ''' up to the root, so every copy of a leaf's first key used as a separator follows the change.
    ''' Pages that lack VOld are left unchanged.
    ''' </summary>
    Public Function SwitchValeur(ByVal VOld As IIndexValue, ByVal VNew As IIndexValue) As Boolean
        'CHERCHE TOUTES LES FEUILLES ET ON CHANGE LA VALEUR
        Dim index As Integer = GetIndexValeur(VOld)
        If index > -1 Then
            keys(index) = VNew
        End If
        'VERIFI EGAL ET PREVIOUS//NEXT ET LES MODIFIES
        'verifier si il y a un parent pour voir si la valeur existe
        If Parent IsNot Nothing Then
            Parent.SwitchValeur(VOld, VNew)
        End If
    End Function

    ''' <summary>
    ''' Entry point for deletes: locates the leaf that should hold Valeur and removes it there.
    ''' </summary>
    Public Function DeleteValeur(ByVal Valeur As IIndexValue) As MyBPlusTreePage
        'La procedure retourne la nouvelle racine de l'arbre (NecessaireLes remontes d'escalier) ainsi que la modification du fils primaire et dinc des valeurs max des fils
        Return DeleteValeur(Valeur, False)
    End Function
    ''' <summary>
    ''' Finds the root, then picks the target page: choixNoeudDelete's leaf, or this page itself
    ''' with force, which MergeLeaves uses to drop a separator from a parent. A key that is absent
    ''' changes nothing and the root is returned.
    ''' </summary>
    Public Function DeleteValeur(ByVal Valeur As IIndexValue, ByVal force As Boolean) As MyBPlusTreePage
        Dim median As Integer = 0
        Dim NewRacine As MyBPlusTreePage = Me
        While NewRacine.Parent IsNot Nothing
            NewRacine = NewRacine.Parent
        End While
        'trouve sa valeur mediane
        Dim CurrentNoeud As MyBPlusTreePage
        If force Then
            CurrentNoeud = Me
        Else
            CurrentNoeud = choixNoeudDelete(Valeur)
        End If
        Dim number As Integer = CurrentNoeud.keys.Count
        'verifie si un eclatement est necessaire partage des valeurs MAX et MIN parmi les autres feuilles et ajout du noeud et de la valeur dans le parent
        Dim balance As Boolean = False
        Dim merge As Boolean = False
        If CurrentNoeud.keys.Contains(Valeur, mComparer) Then
            Dim i As Integer = CurrentNoeud.GetIndexValeur(Valeur)
            If i > -1 Then
                ' Floating-point division: with u = 4, a page holding 3 keys keeps 2, and 2 < 2 is
                ' false, so no rebalancing; one holding 2 keeps 1 and is rebalanced. With u = 5
                ' the threshold is 2.5, so 3 keys falling to 2 already triggers it.
                If number - 1 < u / 2 Then
                    balance = True
                    'suppression de la valeur
                    CurrentNoeud.RemoveValeur(i, Valeur)
                    ' When a leaf loses its first key, the separator copy in its ancestors is
                    ' renamed to the new first key. This is skipped when the page is now empty,
                    ' since it has no first key.
                    If i = 0 AndAlso CurrentNoeud.Parent IsNot Nothing AndAlso CurrentNoeud.keys.Count > 0 Then
                        CurrentNoeud.Parent.SwitchValeur(Valeur, CurrentNoeud.keys(0))
                    End If


                    'suppression du fils si il y a
                    If Not CurrentNoeud.IsLeaf AndAlso CurrentNoeud.Parent IsNot Nothing Then
                        ' In an interior page below the root the child to the right of the removed
                        ' separator goes with it; the root drops that child further down.
                        Dim noeud As MyBPlusTreePage = CurrentNoeud.GetFils(i + 1)
                        If noeud IsNot Nothing Then
                            CurrentNoeud.removeNoeud(noeud)
                        End If
                    End If
                    ' A root left with no keys but with children collapses: its first child
                    ' becomes the root and is detached. A second child, if present, and the old
                    ' root are removed from TreeParent, which also makes the Parent getter return
                    ' Nothing for the new root.
                    If CurrentNoeud.Parent Is Nothing Then
                        If CurrentNoeud.keys.Count = 0 AndAlso CurrentNoeud.fils.Count > 0 Then
                            Dim nouvelleRacine As MyBPlusTreePage
                            nouvelleRacine = CurrentNoeud.GetFils(0)
                            nouvelleRacine.Parent = Nothing
                            If CurrentNoeud.fils.Count > 1 Then
                                Dim autreNoeud As MyBPlusTreePage = CurrentNoeud.GetFils(1)
                                TreeParent.Remove(autreNoeud)
                            End If
                            TreeParent.Remove(CurrentNoeud)
                            Return nouvelleRacine
                        End If
                    End If
                Else
                    ' No underflow, so the removal stays local. An interior page also drops the
                    ' child to the right of the removed separator, and a leaf that lost its first
                    ' key renames that separator in its ancestors. The page still has keys at this
                    ' point, since at least u / 2 remain.
                    CurrentNoeud.RemoveValeur(i, Valeur)
                    If Not CurrentNoeud.IsLeaf Then
                        Dim noeud As MyBPlusTreePage = CurrentNoeud.GetFils(i + 1)
                        If noeud IsNot Nothing Then
                            CurrentNoeud.removeNoeud(noeud)
                        End If
                    Else
                        If i = 0 AndAlso CurrentNoeud.Parent IsNot Nothing Then
                            CurrentNoeud.Parent.SwitchValeur(Valeur, CurrentNoeud.keys(0))
                        End If
                    End If
                    Return NewRacine

                End If
            End If
            ' Sibling choice after underflow. With one sibling, the two pages merge if their
            ' combined keys fit below u, otherwise keys are borrowed from that sibling. With two
            ' siblings, merging with the left is tried first, then with the right, and otherwise
            ' keys are borrowed from the fuller sibling. For example, with u = 4, a page left with
            ' 1 key beside a left sibling of 2 merges, since 2 + 2 - 1 = 3 < 4.
            If balance Then
                Dim RightNoeud, LeftNoeud, Middle As MyBPlusTreePage
                'Recherche des noeud freres
                If CurrentNoeud.Parent IsNot Nothing Then
                    LeftNoeud = CurrentNoeud.Parent.GetPreviousFils(CurrentNoeud)
                    RightNoeud = CurrentNoeud.Parent.GetNextFils(CurrentNoeud)
                    '  message d'erreur
                    If LeftNoeud Is Nothing And RightNoeud Is Nothing Then
                        ' A page with a parent but no sibling is only reported in a message box,
                        ' showing its ID and level; deletion then returns the root unchanged.
                        MsgBox("Problème de suppression pour le noeud " & CurrentNoeud.PageID.ToString & " niveau " & GetLevel.ToString, MsgBoxStyle.OkOnly)
                    ElseIf LeftNoeud Is Nothing And RightNoeud IsNot Nothing Then
                        If RightNoeud.keys.Count + number - 1 < u Then
                            Return MergeLeaves(NewRacine, CurrentNoeud, RightNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(CurrentNoeud))
                        Else
                            BalanceLeaves(CurrentNoeud, RightNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(CurrentNoeud))
                        End If
                    ElseIf LeftNoeud IsNot Nothing And RightNoeud Is Nothing Then
                        If LeftNoeud.keys.Count + number - 1 < u Then
                            Return MergeLeaves(NewRacine, LeftNoeud, CurrentNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(LeftNoeud))
                        Else
                            BalanceLeaves(LeftNoeud, CurrentNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(LeftNoeud))
                        End If
                    Else
                        If LeftNoeud.keys.Count + number - 1 < u Then
                            Return MergeLeaves(NewRacine, LeftNoeud, CurrentNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(LeftNoeud))
                        ElseIf RightNoeud.keys.Count + number - 1 < u Then
                            Return MergeLeaves(NewRacine, CurrentNoeud, RightNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(CurrentNoeud))
                        Else
                            If LeftNoeud.keys.Count > RightNoeud.keys.Count Then
                                BalanceLeaves(LeftNoeud, CurrentNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(LeftNoeud))
                            Else
                                BalanceLeaves(CurrentNoeud, RightNoeud, CurrentNoeud.Parent, CurrentNoeud.Parent.GetIndexFils(CurrentNoeud))
                            End If
                        End If

                    End If
                ElseIf Not CurrentNoeud.IsLeaf Then
                    ' An underflowing root that was not collapsed drops the child to the right of
                    ' the removed key.
                    Middle = CurrentNoeud.GetFils(i + 1)
                    If Middle IsNot Nothing Then
                        CurrentNoeud.removeNoeud(Middle)
                    End If
                End If
            End If
        End If
        Return NewRacine
    End Function

    Public Function IsLeaf() As Boolean
        ' Both lists are checked because children may be held only by reference or only by ID.
        If fils.Count = 0 And filsID.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function
    'equilibre le nombre d'elt dans chacune des deux feuilles
    'parent contient au moins deux entrée et index entrée de gauche
    Public Sub BalanceLeaves(ByRef left As MyBPlusTreePage, ByRef right As MyBPlusTreePage, ByVal parent As MyBPlusTreePage, ByVal LeftIndex As Integer)
        ' Moves floor(difference / 2) keys from the fuller sibling to the other; left 5 and right
        ' 1 moves 2 keys. Both pages load their children as references first, so fils can be
        ' indexed. Between interior pages the parent separator at LeftIndex moves down along with
        ' one child. Afterwards the old separator is replaced, through SwitchValeur, by right's
        ' new first key, and the change also climbs the ancestors.
        If left.keys.Count > right.keys.Count Then 'heuristique des droitier (à gauche)
            left.ChargeAllFils()
            right.ChargeAllFils()
            Dim nombreElt As Integer = CInt(Math.Floor((left.keys.Count - right.keys.Count) / 2))
            If Not (left.IsLeaf Or right.IsLeaf) Then
                If LeftIndex < parent.keys.Count Then
                    right.keys.Insert(0, parent.keys(LeftIndex))
                    right.InsertNoeud(0, left.GetFils(left.fils.Count - 1))
                    right.fils(0).Parent = (right)
                    left.fils.RemoveAt(left.fils.Count - 1)
                End If
            End If
            ' Taking left's last key each pass and inserting it at right's front keeps right
            ' sorted; with left {1,2,3,4,5} and 2 moves, right gains 4 then 5 ahead of its own
            ' keys.
            For i As Integer = 1 To nombreElt
                right.keys.Insert(0, left.keys(left.keys.Count - 1))
                left.keys.RemoveAt(left.keys.Count - 1)
                If Not (left.IsLeaf Or right.IsLeaf) Then
                    right.fils.Insert(0, left.fils(left.fils.Count - 1))
                    right.fils(0).Parent = (right)
                    left.fils.RemoveAt(left.fils.Count - 1)
                End If
            Next
            If left.IsLeaf And right.IsLeaf Then
                ' SwitchValeur finds the old separator by value, so the parent key at LeftIndex is
                ' read before it is replaced.
                parent.SwitchValeur(parent.keys(LeftIndex), right.keys(0))
            Else
                parent.SwitchValeur(parent.keys(LeftIndex), right.keys(0))
            End If
        ElseIf left.keys.Count < right.keys.Count Then 'heuristique droitier (à gauche)
            left.ChargeAllFils()
            right.ChargeAllFils()
            ' Mirror case: right's smallest keys move, in order, to the end of left, and right's
            ' new first key becomes the separator.
            Dim nombreElt As Integer = CInt(Math.Floor((right.keys.Count - left.keys.Count) / 2))
            If Not (left.IsLeaf Or right.IsLeaf) Then
                left.keys.Add(parent.keys(LeftIndex))
                left.fils.Add(right.fils(0))
                left.fils(left.fils.Count - 1).Parent = (left)
                right.fils.RemoveAt(0)
            End If
            For i As Integer = 1 To nombreElt
                left.keys.Add(right.keys(0))
                right.keys.RemoveAt(0)
                If Not (left.IsLeaf Or right.IsLeaf) Then
                    left.fils.Add(right.fils(0))
                    left.fils(left.fils.Count - 1).Parent = (left)
                    right.fils.RemoveAt(0)
                End If
            Next
            If left.IsLeaf And right.IsLeaf Then
                parent.SwitchValeur(parent.keys(LeftIndex), right.keys(0))
            Else
                parent.SwitchValeur(parent.keys(LeftIndex), right.keys(0))
            End If
        End If
    End Sub
    'vérifier si fusion ou balance
    Public Function MergeLeaves(ByVal Racine As MyBPlusTreePage, ByRef left As MyBPlusTreePage, ByRef right As MyBPlusTreePage, ByVal parent As MyBPlusTreePage, ByVal LeftIndex As Integer) As MyBPlusTreePage
        ' Merges only when all keys fit in one page; the callers already require the combined
        ' count after deletion to be below u, which satisfies this. Between interior pages the
        ' parent separator and right's children come along. The separator is then deleted from the
        ' parent with force, which also drops the child to its right, so the delete may cascade
        ' upward. The root it returns is passed back to the caller.
        If left.keys.Count + right.keys.Count <= u Then 'fusion des deux feuilles
            left.ChargeAllFils()
            right.ChargeAllFils()
            If (Not (left.IsLeaf Or right.IsLeaf)) Then
                left.keys.Add(parent.keys(LeftIndex))
                left.fils.Add(right.fils(0))
                left.fils(left.fils.Count - 1).Parent = left
                right.fils.RemoveAt(0)
            End If
            ' The loop bound is evaluated once, so taking right.keys(0) on each pass moves exactly
            ' the original count in ascending order.
            For i As Integer = 0 To right.keys.Count - 1
                left.keys.Add(right.keys(0))
                right.keys.RemoveAt(0)
                If Not (left.IsLeaf Or right.IsLeaf) Then
                    left.fils.Add(right.fils(0))
                    left.fils(left.fils.Count - 1).Parent = left
                    right.fils.RemoveAt(0)
                End If
            Next
            Return parent.DeleteValeur(parent.keys(LeftIndex), True)
        Else
            Return Racine
        End If
    End Function
    ''' <summary>
    ''' After a table row is deleted, every leaf entry pointing past it moves down by one, updating
    ''' each IIndexValue in place. For example, with rows 3, 5 and 7 and Row 5 deleted, 7 becomes 6
    ''' while 3 and 5 stay. The walk visits every child, so the whole subtree is updated.
    ''' </summary>
    Friend Sub DecreaseRowIDAfterDelete(ByVal Row As Integer)
        'si la feuille ajoute l'index
        If IsLeaf() Then
            For i As Integer = 0 To keys.Count - 1
                Dim ivalue As IIndexValue = keys(i)
                If ivalue.Row > Row Then
                    ivalue.Row -= 1
                End If
            Next
        End If
        'ajouter les fils
        For i As Integer = 0 To Math.Max(fils.Count, filsID.Count) - 1
            Dim page As MyBPlusTreePage = GetFils(i)
            If page IsNot Nothing Then
                page.DecreaseRowIDAfterDelete(Row)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Counts pages from this one up to the root: the root is level 1 and each parent step adds 1;
    ''' DeleteValeur shows the level in its message box.
    ''' </summary>
    Public Function GetLevel() As Integer
        Dim indice As Integer = 1
        Dim page As MyBPlusTreePage = Me
        While page.Parent IsNot Nothing
            page = page.Parent
            indice += 1
        End While
        Return indice
    End Function
End Class
End Namespace
