' Implements one page of a B+ tree index: sorted MyIndexValue keys, each carrying a Row, plus
' child pages held either as loaded objects in fils or as page IDs in filsID, which are loaded
' through the owning tree when reached. Inserts descend to a leaf, add the key and split a full
' page, pushing the middle key into the parent and possibly growing a new root. Deletes descend
' the same way and merge or rebalance an underfull page with a sibling. Both return the tree's
' root, which may have changed, so callers must keep the returned page. The Search methods answer
' equality and range predicates by descending to the first child that can hold a match, then
' visiting the children to its right and gathering row IDs.
Imports System.Collections.Generic
Imports Selrazo.Data.Database.SQLEngine
Imports Selrazo.Data.Database.Schema
Imports Selrazo.Data.Database.Script
Imports System.Collections

Namespace Database.Index
Public Class MyBPlusTreePage
    ''' <summary>
    ''' Key under which the page is registered in TreeParent and stored in a parent's filsID.
    ''' </summary>
    Public PageID As Integer
    ''' <summary>
    ''' Children already in memory. GetFils and GetFilsID read it first and turn to filsID only for
    ''' indexes past its end; GetIndexFils uses filsID only when fils is empty. Both lists are
    ''' updated together so their order matches.
    ''' </summary>
    Public fils As New MyBPlusTreePageArray
	''' <summary>
	''' Child page IDs as Integers in child order; a child listed only here is loaded with
	''' TreeParent.Parent.GetBPlusTreePage when GetFils reaches it.
	''' </summary>
	Public filsID As New ArrayList
    ''' <summary>
    ''' Keys in ascending mComparer order. On an inner page, key i divides child i, which receives
    ''' smaller values, from child i+1, which receives equal and larger ones; on a leaf each key's
    ''' Row identifies an indexed row.
    ''' </summary>
    Public keys As New MyIndexValueArray
	''' <summary>
	''' Owning tree, used as a registry of pages by PageID (Add, Remove, ContainsKey, GetFreeID);
	''' its Parent loads pages by ID and reports IsUnique.
	''' </summary>
	Friend TreeParent As MyBPlusTree
	''' <summary>
	''' Cached parent; when Nothing, the Parent property resolves ParentID instead.
	''' </summary>
	Private mParent As MyBPlusTreePage
	''' <summary>
	''' -1 means the page has no recorded parent.
	''' </summary>
	Public ParentID As Integer = -1
	''' <summary>
	''' Orders every key. The descent loops test results for exactly -1, 0 and 1, so the comparer
	''' must return only those three values.
	''' </summary>
	Private mComparer As MyIndexValueComparer
	''' <summary>
	''' Registers the page under the given PageID and links it to Parent, taking ParentID from it
	''' when Parent is supplied.
	''' </summary>
	Public Sub New(ByVal TreeParent As MyBPlusTree, ByVal Parent As MyBPlusTreePage, ByVal PageID As Integer, ByVal u As Integer, ByVal Comparer As MyIndexValueComparer)
		Me.TreeParent = TreeParent
		Me.PageID = PageID
		If Not TreeParent Is Nothing Then Me.TreeParent.Add(PageID, Me)
		Me.Parent = Parent
		If Not Parent Is Nothing Then Me.ParentID = Parent.PageID
		Me.u = u
		mComparer = Comparer
	End Sub
	''' <summary>
	''' Draws a fresh PageID from TreeParent.GetFreeID, so TreeParent must be set; AddValeur uses
	''' this overload for every page a split creates.
	''' </summary>
	Public Sub New(ByVal TreeParent As MyBPlusTree, ByVal Parent As MyBPlusTreePage,ByVal u As Integer, ByVal Comparer As MyIndexValueComparer)
		Me.TreeParent =TreeParent 
		PageID = Me.TreeParent.GetFreeID
		If Not TreeParent Is Nothing Then Me.TreeParent.Add(PageID, Me)
		Me.Parent = Parent
		If Not Parent Is Nothing Then Me.ParentID = Parent.PageID
		Me.u = u
		mComparer = Comparer
	End Sub
    ''' <summary>
    ''' Keeps only the parent's ID; because mParent stays Nothing, the Parent property loads that
    ''' page each time it is read.
    ''' </summary>
    Public Sub New(ByVal ParentID As Integer, ByVal TreeParent As MyBPlusTree, ByVal PageID As Integer, ByVal u As Integer, ByVal Comparer As MyIndexValueComparer)
		Me.TreeParent = TreeParent
		Me.PageID = PageID
		If Not TreeParent Is Nothing Then Me.TreeParent.Add(PageID, Me)
		Me.ParentID = ParentID
		Me.u = u
		mComparer = Comparer
	End Sub
	''' <summary>
	''' Depth-first search for the leaf holding valeur, returning Nothing when none does. Only a
	''' leaf can return itself, so an inner page whose separator equals valeur still searches its
	''' children; children are tried in order, not chosen by key, so the search may visit every
	''' page.
	''' </summary>
	Public Function Contains(ByVal valeur As MyIndexValue) As MyBPlusTreePage
		Dim res As MyBPlusTreePage = Nothing
		If keys.Contains(valeur,mComparer) And Me.IsLeaf Then
			Return Me
		Else
			Dim i As Integer
			Dim resf As MyBPlusTreePage = Nothing
			i = 0
			While (resf Is Nothing And (i < fils.Count Or i < filsID.Count))
				Dim temp As MyBPlusTreePage = GetFils(i)
				If Not temp Is Nothing Then
					resf = temp.Contains(valeur)
				End If
				i += 1
			End While
			res = resf
		End If
		Return res
	End Function
	''' <summary>
	''' Read: returns Nothing unless ParentID is still registered in TreeParent, then prefers the
	''' cached mParent and otherwise loads the page by ID. Write: caches the page and copies its
	''' PageID. Assigning Nothing clears only the cache, so the old ParentID keeps resolving until
	''' that page leaves TreeParent, as happens when DeleteValeur collapses the root.
	''' </summary>
	Private Property Parent As MyBPlusTreePage
		Get
			If Not Me.TreeParent.ContainsKey(Me.ParentID) Then
				Return Nothing
			End If
			If mParent Is Nothing Then
				If Me.ParentID > -1 Then
					Return Me.TreeParent.Parent.GetBPlusTreePage(Me.ParentID, False)
				End If
			Else
				Return mParent
			End If
			Return Nothing
		End Get
		Set(ByVal Value As MyBPlusTreePage)
			mParent = value
			If Not mParent Is Nothing Then
				Me.ParentID = mParent.PageID
			End If
		End Set
	End Property
	''' <summary>
	''' Position of Noeud among this page's children, or -1. When fils holds any page the answer
	''' comes from fils alone; otherwise filsID is searched by PageID.
	''' </summary>
	Public Function GetIndexFils(ByVal Noeud As MyBPlusTreePage) As Integer
		Dim res As Integer = -1
		If fils.Count > 0 Then
			If fils.Contains(Noeud) Then
				res = fils.IndexOf(Noeud)
			End If
		ElseIf filsID.Count > 0 Then
			res = filsID.IndexOf(Noeud.PageID)
		End If
		Return res
	End Function
	''' <summary>
	''' Returns Nothing for the last child, because GetFils yields Nothing past the end, and for a
	''' page that is not a child.
	''' </summary>
	Public Function GetNextFils(ByVal Noeud As MyBPlusTreePage) As MyBPlusTreePage
		Dim i As Integer = GetIndexFils(Noeud)
		If i > -1 Then
			Return GetFils(i + 1)
		End If
		Return Nothing
	End Function
	Public Function GetPreviousFils(ByVal Noeud As MyBPlusTreePage) As MyBPlusTreePage
		' The test i > 0 makes the first child, as well as a non-child, return Nothing.
		Dim i As Integer = GetIndexFils(Noeud)
		If i > 0 Then
			Return GetFils(i - 1)
		End If
		Return Nothing
	End Function
	''' <summary>
	''' Loads every child listed only in filsID into fils, so that fils covers all children;
	''' BalanceLeaves and MergeLeaves index fils directly and call this first. Each pass appends at
	''' position i, where GetFils(i) misses fils and reads filsID(i).
	''' </summary>
	Private Sub ChargeAllFils()
		Dim i As Integer
		For i = 0 To Me.GetFilsCount - 1
			If Me.fils.Count <= i Then Me.fils.Add(Me.GetFils(i))
		Next
	End Sub

    Private Function GetFilsCount() As Integer
        Return Math.Max(filsID.Count, fils.Count)
    End Function
	''' <summary>
	''' Returns the child at Index from fils when loaded, else loads it by the ID at that index;
	''' Nothing when Index is past both lists. With two pages in fils and four IDs in filsID, index
	''' 1 comes from fils and index 3 is loaded via GetBPlusTreePage.
	''' </summary>
	Private Function GetFils(ByVal Index As Integer) As MyBPlusTreePage
		If fils.Count > 0 And Index < fils.Count Then
			Return fils(index)
		ElseIf filsID.Count > 0 And Index < filsID.Count Then
			Return TreeParent.Parent.GetBPlusTreePage(CType(filsID(index),Integer), False)
		End If
		Return Nothing
	End Function
	''' <summary>
	''' Same lookup as GetFils, but yields the ID without loading the page; -1 when Index is out of
	''' range.
	''' </summary>
	Friend Function GetFilsID(ByVal Index As Integer) As Integer
		If fils.Count > 0 And Index < fils.Count Then
			Return fils(index).PageID
		ElseIf filsID.Count > 0 And Index < filsID.Count Then
			Return CType(filsID(index), Integer)
		End If
		Return -1
	End Function

	''' <summary>
	''' Routes a new value down to the leaf that should receive it and returns that leaf, or Nothing
	''' if a needed child cannot be found.
	''' </summary>
	Public Function choixNoeudAjout(ByVal valeur As MyIndexValue,ByVal Sorted As Boolean) As MyBPlusTreePage
		Dim res As MyBPlusTreePage = Nothing
		If Me.IsLeaf Then
			Return Me
		End If
		If Sorted Then
			' Sorted input arrives in ascending order, so each value belongs in the rightmost
			' subtree.
			Dim R As MyBPlusTreePage = GetFils(System.Math.Max(filsID.Count, fils.Count) - 1)
			If Not R Is Nothing Then res = R.choixNoeudAjout(valeur,Sorted)
		Else
			Dim i As Integer
			Dim comp As Integer
			i = 0
			comp = -1
			' Stops at the first key not less than valeur; if every key is less, i ends at
			' keys.Count, the last child.
			While (comp = -1 And i < keys.Count)
				comp = mComparer.Compare(keys(i), valeur)
				If comp = -1 Then i += 1
			End While
			Dim ResFils As MyBPlusTreePage = Nothing
			' Equal values go to the right of their separator. With keys 10,20: value 15 stops at
			' i=1 with comp=1 and takes child 1; value 20 stops at i=1 with comp=0 and takes child
			' 2; value 25 ends with i=2, comp=-1 and takes child 2.
			If comp = 1 Then
				ResFils = GetFils(i)
			ElseIf comp = 0 Then
				ResFils = GetFils(i + 1)
			ElseIf comp = -1 Then
				ResFils = GetFils(i)
			End If
			If Not ResFils Is Nothing Then
				res = ResFils.choixNoeudAjout(valeur,Sorted)
			End If
		End If
		Return res
	End Function
	''' <summary>
	''' Uses the same routing as unsorted insertion, so it reaches the leaf where the value would
	''' have been added.
	''' </summary>
	Public Function choixNoeudDelete(ByVal valeur As MyIndexValue) As MyBPlusTreePage
		Dim res As MyBPlusTreePage = Nothing
		If Me.IsLeaf Then
			Return Me
		End If
		Dim i As Integer
		Dim comp As Integer
		Dim ResFils As MyBPlusTreePage = Nothing
		i = 0
		comp = -1
		While (comp = -1 And i < keys.Count)
			comp = mComparer.Compare(keys(i), valeur)
			If comp = -1 Then i += 1
		End While
		If comp = 1 Then
			ResFils = GetFils(i)
		ElseIf comp = 0 Then
			ResFils = GetFils(i + 1)
		ElseIf comp = -1 Then
			ResFils = GetFils(i)
		End If
		If Not ResFils Is Nothing Then
			res = ResFils.choixNoeudDelete(valeur)
		End If
		Return res
	End Function
	''' <summary>
	''' Puts valeur into this page's keys: appended when Sorted, otherwise placed before the first
	''' key that is not less than it.
	''' </summary>
	Private Sub Insert(ByVal valeur As MyIndexValue, ByVal Sorted As Boolean)
        If Sorted Then
            Me.keys.Add(valeur)
        Else
            Dim i As Integer = 0
            If keys.Count > 0 Then
                While mComparer.Compare(Me.keys(i), valeur) = -1
                    i += 1
                    If i >= keys.Count Then Exit While
                End While
            End If
            ' A new smallest key replaces the old first key wherever ancestors hold it as a
            ' separator, keeping each separator equal to its subtree's first key.
            If i = 0 Then
                If Not Me.Parent Is Nothing Then
                    Me.Parent.SwitchValeur(keys(0), valeur)
                End If
            End If
            Me.keys.Insert(i, valeur)
        End If
	End Sub
	''' <summary>
	''' Removes the first key equal to valeur under Compare, doing nothing when none matches.
	''' </summary>
	Private Sub RemoveValeur(ByVal valeur As MyIndexValue)
		Dim i As Integer = Me.GetIndexValeur(valeur)
		If i > -1 Then
			Me.keys.RemoveAt(i)
		End If
	End Sub
	''' <summary>
	''' Removes by position only; valeur is not read.
	''' </summary>
	Private Sub RemoveValeur(ByVal Index As Integer, ByVal valeur As MyIndexValue)
		If Index > -1 Then
			Me.keys.RemoveAt(Index)
		End If
	End Sub
	''' <summary>
	''' Linear scan for the first key with Compare = 0, returning -1 when no key matches.
	''' </summary>
	Private Function GetIndexValeur(ByVal valeur As MyIndexValue) As Integer
		Dim i As Integer = 0
		If keys.Count > 0 Then
			While mComparer.Compare(Me.keys(i), valeur) <> 0
				i += 1
				If i >= keys.Count Then
					Return -1
				End If
			End While
		End If
		Return i
	End Function
	''' <summary>
	''' Collects the values of this subtree without repeats, as judged by CompareUnique. It reads
	''' keys(0) and keys(1) before any check, so the page needs at least two keys.
	''' </summary>
	Friend Function GetDistinctValues() As MyIndexValueArray
		Dim i As Integer
		Dim res As New MyIndexValueArray
		i = 0
		res.Add(keys(i))
		Dim comp As Integer = -1
		i += 1
		Dim key As MyIndexValue = keys(i)
		If Me.IsLeaf Then
			' A leaf's keys are sorted, so a key is kept when CompareUnique ranks it above the
			' last value kept; for example, 5,5,7 yields 5,7.
			While i < keys.Count
				comp = mComparer.CompareUnique(res(res.Count - 1), key)
				If comp = -1 Then
					res.Add(keys(i))
				End If
				i += 1
				If i < keys.Count Then
					key = keys(i)
				End If
			End While
		Else
			' On an inner page, each separator above the last kept value brings in the distinct
			' values of the child to its left; each is added only if not already present.
			While comp = -1 And i < keys.Count

				comp = mComparer.CompareUnique(res(res.Count - 1), key)
				If comp = -1 Then
					Dim F As MyBPlusTreePage = GetFils(i - 1)
					Dim Fres As MyIndexValueArray = F.GetDistinctValues
					Dim j As Integer
					For j = 0 To Fres.Count - 1
						If Not res.Contains(Fres(j), mComparer) Then
							res.Add(Fres(j))
						End If
					Next
				End If
				i += 1
				If i < keys.Count Then
					key = keys(i)
				End If
			End While
		End If
		Return res
	End Function
	''' <summary>
	''' Returns the row IDs of keys equal to Valeur under CompareUnique in this subtree.
	''' </summary>
	Friend Function SearchEgal(ByVal Valeur As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		Dim comp As Integer = -1
		' Finds the first key not below Valeur; comp stays -1 only when every key is below.
		While (comp = -1 And i < keys.Count)
			comp = mComparer.CompareUnique(keys(i), Valeur)
			If comp = -1 Then
				i += 1
			End If
		End While
		' A leaf gathers the run of equal keys starting at i; the run ends at the first larger key
		' or at the end of the page.
		If Me.IsLeaf Then
			Dim res As New MyRowIDArray
			If i < keys.Count Then
				While (comp = 0 And i < keys.Count)
					res.Add(keys(i).Row)
					i += 1
					If i >= keys.Count Then Exit While
					comp = mComparer.CompareUnique(keys(i), Valeur)
				End While
			End If
			Return res
		End If
		Dim fistTemp As MyBPlusTreePage = Nothing
		' On a separator equal to Valeur, a non-unique index starts in child i, since duplicates
		' may lie to its left; a unique index goes straight to child i+1.
		If comp = 1 Then
			fistTemp = GetFils(i)
		ElseIf comp = 0 Then
			If Me.TreeParent.Parent.IsUnique = False Then
				fistTemp = GetFils(i)
			Else
				fistTemp = GetFils(i + 1)
			End If
		ElseIf comp = -1 Then
			fistTemp = GetFils(i)
		End If
		Dim res2 As New MyRowIDArray
		' Walks right while the child just searched ends with a key not above Valeur, since
		' matches can continue into the next child; it stops at an empty child or at one whose
		' last key is larger.
		Do While (Not fistTemp Is Nothing)
			Dim resTemp As MyRowIDArray = fistTemp.SearchEgal(Valeur)
			res2.Add(resTemp)
			If fistTemp.keys.Count > 0 Then
				If mComparer.CompareUnique(fistTemp.keys(fistTemp.keys.Count - 1), Valeur) <= 0 Then
					i += 1
					fistTemp = GetFils(i)
				Else
					Exit Do
				End If
			Else
				Exit Do
			End If
		Loop
		Return res2
	End Function
	''' <summary>
	''' Rows with ValeurMin &lt; key &lt; ValeurMax. The scan skips keys up to and including
	''' ValeurMin, then compares the first larger key with ValeurMax. For a leaf 3,5,7,9 with bounds
	''' 5 and 9, scanning stops at 7, which is collected, and 9 ends the run.
	''' </summary>
	Friend Function SearchBetweenStrict(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		Dim comp As Integer = -1
		While (comp < 1 And i < keys.Count)
			comp = mComparer.CompareUnique(keys(i), ValeurMin)
			If comp < 1 Then
				i += 1
			Else
				comp = mComparer.CompareUnique(keys(i), ValeurMax)
				Exit While
			End If
		End While
		If Me.IsLeaf Then
			Dim res As New MyRowIDArray
			If i < keys.Count Then
				While (comp < 0 And i < keys.Count)
					res.Add(keys(i).Row)
					i += 1
					If i >= keys.Count Then Exit While
					comp = mComparer.CompareUnique(keys(i), ValeurMax)
				End While
			End If
			Return res
		End If
		Dim fistTemp As MyBPlusTreePage = Nothing
		' Every comparison outcome descends into child i, the subtree of values below the first
		' key past ValeurMin.
		If comp = 1 Then
			fistTemp = GetFils(i)
		ElseIf comp = 0 Then
			If Me.TreeParent.Parent.IsUnique = False Then
				fistTemp = GetFils(i)
			Else
				fistTemp = GetFils(i)
			End If
		ElseIf comp = -1 Then
			fistTemp = GetFils(i)
		End If
		Dim res2 As New MyRowIDArray
		' Continues to the next child while the one searched ends below ValeurMax; an empty child
		' is stepped over rather than ending the walk.
		Do While (Not fistTemp Is Nothing)
			Dim resTemp As MyRowIDArray = fistTemp.SearchBetweenStrict(ValeurMin, ValeurMax)
			res2.Add(resTemp)
			If fistTemp.keys.Count > 0 Then
				If mComparer.CompareUnique(fistTemp.keys(fistTemp.keys.Count - 1), ValeurMax) < 0 Then
					i += 1
					fistTemp = GetFils(i)
				Else
					Exit Do
				End If
			Else
				i += 1
				fistTemp = GetFils(i)
			End If
		Loop
		Return res2
	End Function

	''' <summary>
	''' Rows with ValeurMin &lt;= key &lt; ValeurMax; the scan stops at the first key not below
	''' ValeurMin.
	''' </summary>
	Friend Function SearchBetweenEgalStrict(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		Dim comp As Integer = -1
		While (comp = -1 And i < keys.Count)
			comp = mComparer.CompareUnique(keys(i), ValeurMin)
			If comp = -1 Then
				i += 1
			Else
				comp = mComparer.CompareUnique(keys(i), ValeurMax)
				Exit While
			End If
		End While
		If Me.IsLeaf Then
			Dim res As New MyRowIDArray
			If i < keys.Count Then
				While (comp < 0 And i < keys.Count)
					res.Add(keys(i).Row)
					i += 1
					If i >= keys.Count Then Exit While
					comp = mComparer.CompareUnique(keys(i), ValeurMax)
				End While
			End If
			Return res
		End If
		Dim fistTemp As MyBPlusTreePage = Nothing
		If comp = 1 Then
			fistTemp = GetFils(i)
		ElseIf comp = 0 Then
			If Me.TreeParent.Parent.IsUnique = False Then
				fistTemp = GetFils(i)
			Else
				fistTemp = GetFils(i)
			End If
		ElseIf comp = -1 Then
			fistTemp = GetFils(i)
		End If
		Dim res2 As New MyRowIDArray
		Do While (Not fistTemp Is Nothing)
			Dim resTemp As MyRowIDArray = fistTemp.SearchBetweenEgalStrict(ValeurMin, ValeurMax)
			res2.Add(resTemp)
			If fistTemp.keys.Count > 0 Then
				If mComparer.CompareUnique(fistTemp.keys(fistTemp.keys.Count - 1), ValeurMax) < 0 Then
					i += 1
					fistTemp = GetFils(i)
				Else
					Exit Do
				End If
			Else
				i += 1
				fistTemp = GetFils(i)
			End If
		Loop
		Return res2
	End Function
	''' <summary>
	''' Rows with ValeurMin &lt; key &lt;= ValeurMax; collection and the walk across children
	''' continue while keys are not above ValeurMax.
	''' </summary>
	Friend Function SearchBetweenStrictEgal(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		Dim comp As Integer = -1
		While (comp < 1 And i < keys.Count)
			comp = mComparer.CompareUnique(keys(i), ValeurMin)
			If comp < 1 Then
				i += 1
			Else
				comp = mComparer.CompareUnique(keys(i), ValeurMax)
				Exit While
			End If
		End While
		If Me.IsLeaf Then
			Dim res As New MyRowIDArray
			If i < keys.Count Then
				While (comp < 1 And i < keys.Count)
					res.Add(keys(i).Row)
					i += 1
					If i >= keys.Count Then Exit While
					comp = mComparer.CompareUnique(keys(i), ValeurMax)
				End While
			End If
			Return res
		End If
		Dim fistTemp As MyBPlusTreePage = Nothing
		If comp = 1 Then
			fistTemp = GetFils(i)
		ElseIf comp = 0 Then
			If Me.TreeParent.Parent.IsUnique = False Then
				fistTemp = GetFils(i)
			Else
				fistTemp = GetFils(i)
			End If
		ElseIf comp = -1 Then
			fistTemp = GetFils(i)
		End If
		Dim res2 As New MyRowIDArray
		Do While (Not fistTemp Is Nothing)
			Dim resTemp As MyRowIDArray = fistTemp.SearchBetweenStrictEgal(ValeurMin, ValeurMax)
			res2.Add(resTemp)
			If fistTemp.keys.Count > 0 Then
				If mComparer.CompareUnique(fistTemp.keys(fistTemp.keys.Count - 1), ValeurMax) < 1 Then
					i += 1
					fistTemp = GetFils(i)
				Else
					Exit Do
				End If
			Else
				i += 1
				fistTemp = GetFils(i)
			End If
		Loop
		Return res2
	End Function

	''' <summary>
	''' Rows with ValeurMin &lt;= key &lt;= ValeurMax, with both bounds included.
	''' </summary>
	Friend Function SearchBetween(ByVal ValeurMin As MyIndexValue, ByVal ValeurMax As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		Dim comp As Integer = -1
		While (comp = -1 And i < keys.Count)
			comp = mComparer.CompareUnique(keys(i), ValeurMin)
			If comp = -1 Then
				i += 1
			Else
				comp = mComparer.CompareUnique(keys(i), ValeurMax)
				Exit While
			End If
		End While
		If Me.IsLeaf Then
			Dim res As New MyRowIDArray
			If i < keys.Count Then
				While (comp < 1 And i < keys.Count)
					res.Add(keys(i).Row)
					i += 1
					If i >= keys.Count Then Exit While
					comp = mComparer.CompareUnique(keys(i), ValeurMax)
				End While
			End If
			Return res
		End If
		Dim fistTemp As MyBPlusTreePage = Nothing
		If comp = 1 Then
			fistTemp = GetFils(i)
		ElseIf comp = 0 Then
			If Me.TreeParent.Parent.IsUnique = False Then
				fistTemp = GetFils(i)
			Else
				fistTemp = GetFils(i)
			End If
		ElseIf comp = -1 Then
			fistTemp = GetFils(i)
		End If
		Dim res2 As New MyRowIDArray
		Do While (Not fistTemp Is Nothing)
			Dim resTemp As MyRowIDArray = fistTemp.SearchBetween(ValeurMin, ValeurMax)
			res2.Add(resTemp)
			If fistTemp.keys.Count > 0 Then
				If mComparer.CompareUnique(fistTemp.keys(fistTemp.keys.Count - 1), ValeurMax) < 1 Then
					i += 1
					fistTemp = GetFils(i)
				Else
					Exit Do
				End If
			Else
				i += 1
				fistTemp = GetFils(i)
			End If
		Loop
		Return res2
	End Function
	''' <summary>
	''' Only keys(0) is compared, so an inner page starts at child 0, whose keys all lie below
	''' keys(0). A leaf is scanned from its start. An empty page yields an empty result.
	''' </summary>
	Friend Function SearchInferieurOuEgal(ByVal ValeurMax As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		If keys.Count > 0 Then
			Dim comp As Integer
			comp = mComparer.CompareUnique(keys(i), ValeurMax)
			If Me.IsLeaf Then
				Dim res As New MyRowIDArray
				If i < keys.Count Then
					While (comp < 1 And i < keys.Count)
						res.Add(keys(i).Row)
						i += 1
						If i >= keys.Count Then Exit While
						comp = mComparer.CompareUnique(keys(i), ValeurMax)
					End While
				End If
				Return res
			End If
			Dim fistTemp As MyBPlusTreePage = Nothing
			If comp = 1 Then
				fistTemp = GetFils(i)
			ElseIf comp = 0 Then
				If Me.TreeParent.Parent.IsUnique = False Then
					fistTemp = GetFils(i)
				Else
					fistTemp = GetFils(i)
				End If
			ElseIf comp = -1 Then
				fistTemp = GetFils(i)
			End If
			Dim res2 As New MyRowIDArray
			' Moves right while the searched child's last key does not exceed ValeurMax; an empty
			' child is skipped.
			Do While (Not fistTemp Is Nothing)
				Dim resTemp As MyRowIDArray = fistTemp.SearchInferieurOuEgal(ValeurMax)
				res2.Add(resTemp)
				If fistTemp.keys.Count > 0 Then
					If mComparer.CompareUnique(fistTemp.keys(fistTemp.keys.Count - 1), ValeurMax) < 1 Then
						i += 1
						fistTemp = GetFils(i)
					Else
						Exit Do
					End If
				Else
					i += 1
					fistTemp = GetFils(i)
				End If
			Loop
			Return res2
		Else
			Return New MyRowIDArray
		End If
	End Function
	''' <summary>
	''' Rows with key &lt; ValeurMax. As in SearchInferieurOuEgal, only keys(0) is compared, so
	''' descent starts at child 0, and the walk moves right while a child's last key is below
	''' ValeurMax.
	''' </summary>
	Friend Function SearchInferieurStrict(ByVal ValeurMax As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		If keys.Count > 0 Then
			Dim comp As Integer
			comp = mComparer.CompareUnique(keys(i), ValeurMax)
			If Me.IsLeaf Then
				Dim res As New MyRowIDArray

				If i < keys.Count Then
					While (comp < 0 And i < keys.Count)
						res.Add(keys(i).Row)
						i += 1
						If i >= keys.Count Then Exit While
						comp = mComparer.CompareUnique(keys(i), ValeurMax)
					End While
				End If
            	Return res
			End If
			Dim fistTemp As MyBPlusTreePage = Nothing
			If comp = 1 Then
				fistTemp = GetFils(i)
			ElseIf comp = 0 Then
				If Me.TreeParent.Parent.IsUnique = False Then
					fistTemp = GetFils(i)
				Else
					fistTemp = GetFils(i)
				End If
			ElseIf comp = -1 Then
				fistTemp = GetFils(i)
			End If
			Dim res2 As New MyRowIDArray
			Do While (Not fistTemp Is Nothing)
				Dim resTemp As MyRowIDArray = fistTemp.SearchInferieurStrict(ValeurMax)
				res2.Add(resTemp)
				If fistTemp.keys.Count > 0 Then
					If mComparer.CompareUnique(fistTemp.keys(fistTemp.keys.Count - 1), ValeurMax) < 0 Then
						i += 1
						fistTemp = GetFils(i)
					Else
						Exit Do
					End If
				Else
					i += 1
					fistTemp = GetFils(i)
				End If
			Loop
			Return res2
		Else
			Return New MyRowIDArray
		End If
	End Function
	''' <summary>
	''' Rows with key &gt;= ValeurMin. With no upper bound, a leaf returns everything from the first
	''' qualifying key to its end, and an inner page searches every child from the starting one
	''' onward.
	''' </summary>
	Friend Function SearchSuperieurOuEgal(ByVal ValeurMin As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		Dim comp As Integer = -1
		While (comp = -1 And i < keys.Count)
			comp = mComparer.CompareUnique(keys(i), ValeurMin)
			If comp = -1 Then
				i += 1
			End If
		End While
		If Me.IsLeaf Then
			Dim res As New MyRowIDArray
			If i < keys.Count Then
				While (i < keys.Count)
					res.Add(keys(i).Row)
					i += 1
					If i >= keys.Count Then Exit While
				End While
			End If
			Return res
		End If
		Dim fistTemp As MyBPlusTreePage = Nothing
		If comp = 1 Then
			fistTemp = GetFils(i)
		ElseIf comp = 0 Then
			If Me.TreeParent.Parent.IsUnique = False Then
				fistTemp = GetFils(i)
			Else
				' In a unique index, a value equal to the separator lies only in child i+1;
				' otherwise duplicates may also sit in child i.
				fistTemp = GetFils(i + 1)
			End If
		ElseIf comp = -1 Then
			fistTemp = GetFils(i)
		End If
		Dim res2 As New MyRowIDArray
		' Both branches advance, so the walk ends only when GetFils runs out of children.
		Do While (Not fistTemp Is Nothing)
			Dim resTemp As MyRowIDArray = fistTemp.SearchSuperieurOuEgal(ValeurMin)
			res2.Add(resTemp)
			If fistTemp.keys.Count > 0 Then
				i += 1
				fistTemp = GetFils(i)
			Else
				i += 1
				fistTemp = GetFils(i)
			End If
		Loop
		Return res2
	End Function
	''' <summary>
	''' Rows with key &gt; ValeurMin; the scan skips keys not above ValeurMin, and everything to
	''' their right is taken, as in SearchSuperieurOuEgal.
	''' </summary>
	Friend Function SearchSuperieurStrict(ByVal ValeurMin As MyIndexValue) As MyRowIDArray
		Dim i As Integer = 0
		Dim comp As Integer = -1
		While (comp < 1 And i < keys.Count)
			comp = mComparer.CompareUnique(keys(i), ValeurMin)
			If comp < 1 Then
				i += 1
			End If
		End While
		If Me.IsLeaf Then
			Dim res As New MyRowIDArray
			If i < keys.Count Then
				While (i < keys.Count)
					res.Add(keys(i).Row)
					i += 1
					If i >= keys.Count Then Exit While
				End While
			End If
			Return res
		End If
		Dim fistTemp As MyBPlusTreePage = Nothing
		If comp = 1 Then
			fistTemp = GetFils(i)
		ElseIf comp = 0 Then
			If Me.TreeParent.Parent.IsUnique = False Then
				fistTemp = GetFils(i)
			Else
				fistTemp = GetFils(i)
			End If
		ElseIf comp = -1 Then
			fistTemp = GetFils(i)
		End If
		Dim res2 As New MyRowIDArray
		Do While (Not fistTemp Is Nothing)
			Dim resTemp As MyRowIDArray = fistTemp.SearchSuperieurStrict(ValeurMin)
			res2.Add(resTemp)
			If fistTemp.keys.Count > 0 Then
				i += 1
				fistTemp = GetFils(i)
			Else
				i += 1
				fistTemp = GetFils(i)
			End If
		Loop
		Return res2
	End Function
	''' <summary>
	''' Adds noeud as a child at the position its keys belong. A page without children simply
	''' appends. Otherwise it skips children whose last key is below noeud's first key: with
	''' children ending at 10 and 30, a page starting at 20 goes at index 1. Both noeud and every
	''' child passed over need at least one key.
	''' </summary>
	Public Sub addNoeud(ByVal noeud As MyBPlusTreePage)
		Dim index As Integer = 0
		If Me.IsLeaf Then
			fils.Add(noeud)
			filsID.Add(noeud.PageID)
		Else
			Dim f As MyBPlusTreePage = Me.GetFils(0)
			If Not f Is Nothing Then
				While mComparer.Compare(f.keys(f.keys.Count - 1), noeud.keys(0)) = -1
					index += 1
					f = GetFils(index)
					If f Is Nothing Then Exit While
				End While
			End If
			fils.Insert(index, noeud)
			filsID.Insert(index, noeud.PageID)
		End If 
	End Sub
	''' <summary>
	''' Inserts at a position chosen by the caller, updating both child lists without checking
	''' order.
	''' </summary>
	Public Sub InsertNoeud(ByVal Index As Integer, ByVal noeud As MyBPlusTreePage)
		fils.Insert(Index, noeud)
		filsID.Insert(Index, noeud.PageID)
	End Sub
	''' <summary>
	''' Detaches noeud from both child lists and returns True if either held it; the page stays
	''' registered in TreeParent.
	''' </summary>
	Public Function removeNoeud(ByVal noeud As MyBPlusTreePage) As Boolean
		Dim res As Boolean = False
		If fils.Contains(noeud) Then
			fils.Remove(noeud)
			res = True
		End If
		If filsID.Contains(noeud.PageID) Then
			filsID.Remove(noeud.PageID)
			res = True
		End If
		Return res
	End Function

	''' <summary>
	''' Normal insertion entry point: Force is False, so the value is first routed to a leaf.
	''' Returns the root.
	''' </summary>
	Public Function AddValeur(ByVal nouvelleValeur As MyIndexValue,ByVal Sorted As Boolean) As MyBPlusTreePage
		Dim res As MyBPlusTreePage = AddValeur(nouvelleValeur, False,Sorted)
		Return res
	End Function
	''' <summary>
	''' Inserts nouvelleValeur and returns the tree's root afterwards. With Force, the value goes
	''' into this page itself, which is how a split pushes its middle key into the parent; otherwise
	''' choixNoeudAjout picks the leaf.
	''' </summary>
	Public Function AddValeur(ByVal nouvelleValeur As MyIndexValue, ByVal Force As Boolean,ByVal Sorted As Boolean) As MyBPlusTreePage
		Dim i As Integer = 0
		Dim CorrectionRow As Boolean
		Dim mValeur As MyIndexValue
		Dim OK As Boolean
		Dim res As MyBPlusTreePage
		Dim roott As MyBPlusTreePage = Me
		' The root is found before any split and is returned unless a split creates a new one.
		While Not roott.Parent Is Nothing
			roott = roott.Parent
		End While
		Dim root As MyBPlusTreePage = roott
		If Force Then
			res = Me
		Else
			res = choixNoeudAjout(nouvelleValeur,Sorted)
		End If
		Dim n As Integer
		n = res.keys.Count
		OK = False
		CorrectionRow = True
		' Unsorted inserts skip a value already in the target page (CorrectionRow is False), so
		' nothing is added; sorted loads skip that check. A page splits only when it already holds
		' u keys.
		If Sorted Then
			If n = u Then OK = True
		Else
			If Not res.keys.Contains(nouvelleValeur, mComparer) Then
				If n = u Then OK = True
			Else
				CorrectionRow = False
			End If
		End If
		If OK Then
			Dim Tjour As MyBPlusTreePage
			' Dtemp receives the lower half and Tjour the upper half; each gets a fresh PageID and
			' no parent yet.
			Dim Dtemp As MyBPlusTreePage = New MyBPlusTreePage(Me.TreeParent, Nothing, u, mComparer)
			Tjour = New MyBPlusTreePage(Me.TreeParent, Nothing, u, mComparer)
			res.Insert(nouvelleValeur,Sorted)
			n += 1
			' i is the position of the key sent up. With u=4, adding 25 to 10,20,30,40 gives n=5
			' and i=2, so 25 moves up and 10,20 go left. With n=4, the even branch also gives i=2.
			If n Mod 2 = 0 Then
				i = CInt(1 + n / 2)
			Else
				i = CInt((1 + n) / 2)

			End If
			i -= 1
			mValeur = res.keys(i)
			Dim l As Integer
			Dim m As Integer
			Dim o As Integer
			Dim p As Integer
			For l = 0 To i - 1
				Dtemp.AddValeur(res.keys(l),Sorted)
			Next
			' A leaf keeps the middle key as the first key of Tjour (25,30,40 in the example),
			' since leaves must hold every value; an inner page hands it only to the parent (Tjour
			' gets 30,40).
			If Not res.IsLeaf Then
				For m = i + 1 To n - 1
					Tjour.AddValeur(res.keys(m),Sorted)
				Next
			Else
				For m = i To n - 1
					Tjour.AddValeur(res.keys(m),Sorted)
				Next

			End If
			'Réaffectation des noeuds
			If Not res.IsLeaf Then
				' An inner page with n keys has n+1 children: the first i+1 go to Dtemp and the
				' rest to Tjour, each relinked to its new parent. In the n=5 example, children 0
				' to 2 go left and 3 to 5 go right.
				i += 1
				For o = 0 To i - 1
					Dtemp.addNoeud(res.GetFils(o))
					res.GetFils(o).Parent = Dtemp
				Next
				For p = i To Math.Max(res.fils.Count, res.filsID.Count) - 1
					Tjour.addNoeud(res.GetFils(p))
					res.GetFils(p).Parent = Tjour
				Next
			End If
			' Splitting the root builds a new root that holds the two halves and the middle key,
			' adding one level.
			If res.Parent Is Nothing Then
				Dim Tperej As New MyBPlusTreePage(Me.TreeParent, Nothing, u, mComparer)
				Tperej.addNoeud(Dtemp)
				Tperej.addNoeud(Tjour)
				Dtemp.Parent = Tperej
				Tjour.Parent = Tperej
				Tperej.AddValeur(mValeur, True,Sorted)
				root = Tperej
			Else
				' The halves replace res among the parent's children, ordered by addNoeud. The
				' middle key is forced into the parent, which may split in turn, and the root
				' returned by that call propagates back up.
				res.Parent.addNoeud(Dtemp)
				res.Parent.addNoeud(Tjour)
				res.Parent.removeNoeud(res)
				Dtemp.Parent = res.Parent
				Tjour.Parent = res.Parent
				root = res.Parent.AddValeur(mValeur, True,Sorted)
			End If
		ElseIf CorrectionRow Then
			res.Insert(nouvelleValeur,Sorted)
		End If
		Return root
	End Function

	''' <summary>
	''' Replaces VOld by VNew in this page when present and repeats the step in every ancestor, so a
	''' changed first key reaches each separator copy of it up to the root.
	''' </summary>
	Public Function SwitchValeur(ByVal VOld As MyIndexValue, ByVal VNew As MyIndexValue) As Boolean
		Dim i As Integer = GetIndexValeur(VOld)
		If i > -1 Then keys(i) = VNew
		If Not Me.Parent Is Nothing Then
			Me.Parent.SwitchValeur(VOld, VNew)
		End If
	End Function
	Public Function DeleteValeur(ByVal Valeur As MyIndexValue) As MyBPlusTreePage
		Dim res As MyBPlusTreePage = DeleteValeur(Valeur, False)
		Return res
	End Function
	''' <summary>
	''' Removes Valeur and returns the tree's root afterwards, which changes when the root
	''' collapses. Force deletes from this page itself, which MergeLeaves uses to remove a separator
	''' from the parent.
	''' </summary>
	Public Function DeleteValeur(ByVal Valeur As MyIndexValue,ByVal Force As Boolean) As MyBPlusTreePage
		Dim cpt As Integer = 0
		Dim roott As MyBPlusTreePage = Me
		While Not roott.Parent Is Nothing
			roott = roott.Parent
		End While
		Dim root As MyBPlusTreePage = roott
		Dim ResChoix As MyBPlusTreePage
		If Force Then
			ResChoix = Me
		Else
			ResChoix = choixNoeudDelete(Valeur)
		End If
		Dim n As Integer
		n = ResChoix.keys.Count
		Dim changeA2 As Boolean = False
		Dim changeA3 As Boolean = False
		' Nothing happens when the chosen page does not hold Valeur, and the original root is
		' returned.
		If ResChoix.keys.Contains(Valeur, mComparer) Then
			Dim Pos As Integer = ResChoix.GetIndexValeur(Valeur)
			If Pos > -1 Then
				' Underflow means fewer than u/2 keys would remain: with u=4, a page of 2 keys
				' underflows after a delete and a page of 3 does not.
				If (n - 1 < Me.u / 2) Then
					changeA2 = True
					ResChoix.RemoveValeur(Pos, Valeur)
					'change Index..
					If Pos = 0 And ResChoix.keys.Count > 0 Then
						If Not ResChoix.Parent Is Nothing Then
							ResChoix.Parent.SwitchValeur(Valeur, ResChoix.keys(0))
						End If
					End If
					' On an inner page below the root, the child to the right of the removed separator is
					' dropped. After a merge that child's contents already sit in its left
					' neighbour.
					If Not ResChoix.IsLeaf And Not ResChoix.Parent Is Nothing Then
						'Suppression du filsId de droite, donc plus unique
						Dim Fils As MyBPlusTreePage = ResChoix.GetFils(Pos + 1)
						If Not Fils Is Nothing Then ResChoix.removeNoeud(Fils)
					End If
					' A root emptied by a merge hands the root role to its first child. The second
					' child and the old root leave TreeParent, after which the new root's old
					' ParentID resolves to Nothing.
					If ResChoix.Parent Is Nothing Then
						If ResChoix.keys.Count = 0 And ResChoix.fils.Count > 0 Then
							Dim NewRacine As MyBPlusTreePage = ResChoix.GetFils(0)
							NewRacine.Parent = Nothing
							If ResChoix.fils.Count > 1 Then
								Dim FilsDroit As MyBPlusTreePage = ResChoix.GetFils(1)
								Me.TreeParent.Remove(FilsDroit)
							End If
							Me.TreeParent.Remove(ResChoix)
							Return NewRacine
						End If
					End If
				Else
					' With no underflow, the key is removed, then an inner page drops the child to
					' its right, or a leaf pushes a new first key to its ancestors; no rebalancing
					' follows.
					ResChoix.RemoveValeur(Pos, Valeur)
					'est ce le premier fils ???
					If Not ResChoix.IsLeaf Then
						Dim Fils As MyBPlusTreePage = ResChoix.GetFils(Pos + 1)
						If Not Fils Is Nothing Then ResChoix.removeNoeud(Fils)
					Else
						If Pos = 0 Then
							If Not ResChoix.Parent Is Nothing Then
								ResChoix.Parent.SwitchValeur(Valeur, ResChoix.keys(0))
							End If
						End If
					End If
					Return root
				End If
			End If
			' An underfull non-root page merges with a sibling when the two fit in one page, and
			' otherwise borrows keys from one.
			If changeA2 Then
				If Not ResChoix.Parent Is Nothing Then
					'Y a-t-il un noeud à sa gauche et à sa droite  ?
					Dim LeftF As MyBPlusTreePage = ResChoix.Parent.GetPreviousFils(ResChoix)
					Dim RightF As MyBPlusTreePage = ResChoix.Parent.GetNextFils(ResChoix)
					If LeftF Is Nothing And RightF Is Nothing Then
						MsgBox("Problème de suppression pour le noeud " & ResChoix.PageID.ToString & " niveau " & Me.GetLevel.ToString)
					ElseIf LeftF Is Nothing And Not RightF Is Nothing Then
						' n-1 is the page's count after removal. With u=4, one key left and a
						' 2-key sibling gives 3 < 4 and a merge; a 3-key sibling gives 4 and a
						' rebalance instead.
						If RightF.keys.Count + n - 1 < u Then
							Return MergeLeaves(root, ResChoix, RightF, ResChoix.Parent, ResChoix.Parent.GetIndexFils(ResChoix))
						Else
							BalanceLeaves(ResChoix, RightF, ResChoix.Parent, ResChoix.Parent.GetIndexFils(ResChoix))
						End If
					ElseIf Not LeftF Is Nothing And RightF Is Nothing Then
						If LeftF.keys.Count + n - 1 < u Then
							Return MergeLeaves(root, LeftF, ResChoix, ResChoix.Parent, ResChoix.Parent.GetIndexFils(LeftF))
						Else
							BalanceLeaves(LeftF, ResChoix, ResChoix.Parent, ResChoix.Parent.GetIndexFils(LeftF))
						End If
					Else
						' With two siblings, a merge with the left one is tried first, then with
						' the right one.
						If LeftF.keys.Count + n - 1 < u Then
							Return MergeLeaves(root, LeftF, ResChoix, ResChoix.Parent, ResChoix.Parent.GetIndexFils(LeftF))
						ElseIf RightF.keys.Count + n - 1 < u Then
							Return MergeLeaves(root, ResChoix, RightF, ResChoix.Parent, ResChoix.Parent.GetIndexFils(ResChoix))
						Else
							' When neither merge fits, the fuller sibling lends keys; a tie goes
							' to the right sibling.
							If LeftF.keys.Count > RightF.keys.Count Then
								BalanceLeaves(LeftF, ResChoix, ResChoix.Parent, ResChoix.Parent.GetIndexFils(LeftF))
							Else
								BalanceLeaves(ResChoix, RightF, ResChoix.Parent, ResChoix.Parent.GetIndexFils(ResChoix))
							End If
						End If
					End If
				Else
					' An underfull root that was not collapsed only drops the child to the right
					' of the removed separator.
					If Not ResChoix.IsLeaf Then
						Dim Fils As MyBPlusTreePage = ResChoix.GetFils(Pos + 1)
						If Not Fils Is Nothing Then ResChoix.removeNoeud(Fils)
					End If
				End If
			End If
		End If

		Return root

	End Function

	''' <summary>
	''' A page is a leaf when neither child list holds anything, so a new page starts as a leaf and
	''' becomes inner once a child is added.
	''' </summary>
	Public Function IsLeaf() As Boolean
		If fils.Count = 0 And filsID.Count = 0 Then
			Return True
		End If
		Return False
	End Function
	''' <summary>
	''' Evens out key counts between adjacent siblings, moving floor(difference/2) keys from the
	''' fuller to the other, then rewrites the parent's separator at LeftIndex to right's new first
	''' key. With 4 keys left and 1 right, Diff=1 and the result is 3 and 2. Equal counts change
	''' nothing.
	''' </summary>
	Public Sub BalanceLeaves(ByRef left As MyBPlusTreePage, ByRef right As MyBPlusTreePage, ByVal parent As MyBPlusTreePage, ByVal LeftIndex As Integer)
		Dim Diff As Integer
		Dim i As Integer
		Dim j As Integer
		If left.keys.Count > right.keys.Count Then
			' Children are moved through fils, so every child must be loaded first.
			left.ChargeAllFils
			right.ChargeAllFils
			Diff = System.Math.Floor((left.keys.Count - right.keys.Count) / 2)
			' For inner pages, the parent separator rotates down into right together with left's
			' last child before any key moves.
			If Not (left.IsLeaf Or right.IsLeaf) Then
				If LeftIndex < parent.keys.Count Then
					right.keys.Insert(0, parent.keys(LeftIndex))
					right.InsertNoeud(0, left.GetFils(left.fils.Count - 1))
					right.fils(0).Parent = right
					left.fils.RemoveAt(left.fils.Count - 1)
				End If
			End If
			' Each step moves left's last key to the front of right and, for inner pages, the
			' matching last child, relinking its Parent.
			For i = 1 To Diff
				right.keys.Insert(0, left.keys(left.keys.Count - 1))
				left.keys.RemoveAt(left.keys.Count - 1)
				If Not (left.IsLeaf Or right.IsLeaf) Then
					right.fils.Insert(0, left.fils(left.fils.Count - 1))
					right.fils(0).Parent = right
					left.fils.RemoveAt(left.fils.Count - 1)
				End If
			Next
			If left.IsLeaf And right.IsLeaf Then
				' SwitchValeur also updates every ancestor above parent that holds the old
				' separator.
				parent.SwitchValeur(parent.keys(LeftIndex), right.keys(0))
			Else
				'Doit on suupprimer
				parent.SwitchValeur(parent.keys(LeftIndex), right.keys(0))
			End If
		ElseIf left.keys.Count < right.keys.Count Then
			left.ChargeAllFils
			right.ChargeAllFils
			Diff = System.Math.Floor((right.keys.Count - left.keys.Count) / 2)
			' Mirror case: the separator rotates into left with right's first child, then keys and
			' children move from the front of right to the end of left.
			If Not (left.IsLeaf Or right.IsLeaf) Then
				left.keys.Add(parent.keys(LeftIndex))
				left.fils.Add(right.fils(0))
				left.fils(left.fils.Count - 1).Parent = left
				right.fils.RemoveAt(0)
			End If
			For j = 1 To Diff
				left.keys.Add(right.keys(0))
				right.keys.RemoveAt(0)
				If Not (left.IsLeaf Or right.IsLeaf) Then
					left.fils.Add(right.fils(0))
					left.fils(left.fils.Count - 1).Parent = left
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
	''' <summary>
	''' Merges right into left when their keys fit in one page (at most u in total), then removes
	''' the separating key at LeftIndex from parent by a forced DeleteValeur, which may cascade
	''' upward. Returns the resulting root, or Racine untouched when the pages do not fit.
	''' </summary>
	Public Function MergeLeaves(ByVal Racine As MyBPlusTreePage, ByRef left As MyBPlusTreePage, ByRef right As MyBPlusTreePage, ByVal parent As MyBPlusTreePage, ByVal LeftIndex As Integer) As MyBPlusTreePage
		Dim i As Integer
		If left.keys.Count + right.keys.Count <= u Then
			left.ChargeAllFils
			right.ChargeAllFils
			' Inner pages first take the parent separator and right's first child, keeping one
			' more child than keys.
			If Not (left.IsLeaf Or right.IsLeaf) Then
				left.keys.Add(parent.keys(LeftIndex))
				left.fils.Add(right.fils(0))
				left.fils(left.fils.Count - 1).Parent = left
				right.fils.RemoveAt(0)
			End If
			' The For limit is evaluated once, so removing right.keys(0) on each pass still moves
			' every key in order.
			For i = 0 To right.keys.Count - 1
				left.keys.Add(right.keys(0))
				right.keys.RemoveAt(0)
				If Not (left.IsLeaf Or right.IsLeaf) Then
					left.fils.Add(right.fils(0))
					left.fils(left.fils.Count - 1).Parent = left
					right.fils.RemoveAt(0)
				End If
			Next
			' The forced deletion also drops right, child LeftIndex+1, from parent, or from
			' TreeParent when the root collapses.
			Return parent.DeleteValeur(parent.keys(LeftIndex),True)
		End If
		Return Racine
	End Function
	''' <summary>
	''' Walks every leaf of the subtree. For each key whose Row is above the deleted row, it
	''' subtracts one from Row on MyValue, which is assigned from that key. Inner pages skip their
	''' own keys and only recurse into each child, loading children by ID when needed.
	''' </summary>
	Friend Sub DecreaseRowIDAfterDelete(ByVal Row As Integer)
		Dim i As Integer
		Dim Value As MyIndexValue
		If Me.IsLeaf Then
			For i = 0 To keys.Count - 1
				Value = keys(i)
				If Value.Row > Row Then

					Dim MyValue As MyIndexValue = Value
					MyValue.Row -= 1
				End If
			Next
		End If
		Dim j As Integer
		Dim FilsCourant As MyBPlusTreePage
		For j = 0 To Math.Max(fils.Count,filsID.Count) - 1
			FilsCourant = GetFils(j)
			If Not FilsCourant Is Nothing Then
				FilsCourant.DecreaseRowIDAfterDelete(Row)
			End If
		Next

	End Sub

	''' <summary>
	''' Depth counted from the root, which is level 1; a leaf directly under the root is level 2.
	''' </summary>
	Public Function GetLevel() As Integer
		Dim res As Integer = 1
		Dim curnode As MyBPlusTreePage = Me
		While Not curnode.Parent Is Nothing
			curnode = curnode.Parent
			res += 1
		End While
		Return res

	End Function

    ''' <summary>
    ''' Page capacity: a page already holding u keys splits on the next insert, and a page left with
    ''' fewer than u/2 keys after a delete is underfull.
    ''' </summary>
    Private u As Integer
    End Class
End Namespace
