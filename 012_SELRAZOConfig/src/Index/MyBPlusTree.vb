' B+ tree that maps index values to row IDs for a MyIndex parent, storing its pages in this
' Hashtable keyed by PageID. Every insert and delete starts at the root page and takes back the
' page it returns as the new root, so the root can change after any change to the tree. Pages
' added here are also numbered in the parent's HashPageID table, which keeps a sequence number for
' each page ID it has seen. The search methods delegate to the root and return an empty
' MyRowIDArray when there is no root.
Option Strict On
Option Explicit On
Namespace Index
'''<summary>
''' Arbre associant un ensemble de valeurs(Attribut de type Integer ou String)
''' à un ensemble de Rows, une ligne dans la table réelle (en-tête,1ere value,2eme valeur, rabe...
''' ...Rangée Nième)
'''</summary>
Public Class MyBPlusTree
    Inherits Hashtable
    Public Parent As MyIndex
    Private racine As MyBPlusTreePage
    '''<summary>
    ''' Créer une nouvelle racine pour les valeurs de type String
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <param name="u"></param>
    Public Sub New(ByVal parent As MyIndex, ByVal u As Integer, ByVal Comparer As IIndexValueComparer)
        Me.Parent = parent
        racine = New MyBPlusTreePage(Me, Nothing, 1, u, Comparer)
    End Sub
    ''' <summary>
    ''' Créer une nouvelle racine pour les valeurs de type String
    ''' avec un autre numéro de racine que 1 (cas typique d'un rechargement de l'arbre depuis la configuration)
    ''' </summary>
    ''' <param name="Parent"></param>
    ''' <param name="PageIDRacine">PageID de la racine</param>
    ''' <param name="u"></param>
    Public Sub New(ByVal parent As MyIndex, ByVal PageIDRacine As Integer, ByVal u As Integer, ByVal Comparer As IIndexValueComparer)
        Me.Parent = parent
        racine = Me.Parent.GetBPlusTreePage(PageIDRacine, True)
        Me.Add(PageIDRacine, racine)
    End Sub
    ''' <summary>
    ''' Ignores an ID already present, so a page is never replaced; a new page gets this tree as
    ''' TreeParent.
    ''' </summary>
    Public Shadows Sub Add(PageID As Integer, Page As MyBPlusTreePage)
        If Not Me.Contains(PageID) Then
            Page.TreeParent = Me
            MyBase.Add(PageID, Page)
            If Me.Parent.HashPageID.Contains(PageID) = False Then
                ' The sequence number is the parent table's size plus one: the first ID seen gets
                ' 1 and the next new one gets 2.
                Me.Parent.HashPageID.Add(PageID, Me.Parent.HashPageID.Count + 1)
            End If
        End If
    End Sub

    Public Function GetPage(PageID As Integer) As MyBPlusTreePage
        If Me.Contains(PageID) Then Return CType(Item(PageID), MyBPlusTreePage)
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the smallest ID from 2 upward that is not in use, so ID 1, which the first
    ''' constructor gives the root, is never handed out; with pages 1, 2, 3 and 5 it returns 4.
    ''' </summary>
    Public Function GetFreeID() As Integer
        Dim i As Integer = 2
        While MyBase.Contains(i)
            i += 1
        End While
        Return i
    End Function

    ''' <summary>
    ''' -1 marks a tree without a root.
    ''' </summary>
    Public Function GetRacineID() As Integer
        If racine IsNot Nothing Then Return racine.PageID
        Return -1
    End Function

    Public Sub AddValeur(ByVal valeur As IIndexValue, Sorted As Boolean)
        ' The sorted path inserts without a presence check; the unsorted path first asks the root
        ' whether the value is already there and returns early if so.
        If Sorted Then
            Dim racine2 As MyBPlusTreePage = racine.AddValeur(valeur, Sorted)
            If Not racine Is racine2 Then racine = racine2
        Else
            If racine.Contains(valeur) IsNot Nothing Then Exit Sub
            Dim racine2 As MyBPlusTreePage = racine.AddValeur(valeur, Sorted)
            If Not racine Is racine2 Then racine = racine2
        End If
    End Sub


    Public Sub DeleteValeur(ByVal valeur As IIndexValue)
        ' When exactly one row matches, the root adjusts row IDs against that row before the value
        ' is removed; with zero or several matches this step is skipped.
        Dim res As MyRowIDArray = SearchEgal(valeur)
        If res.Count = 1 Then racine.DecreaseRowIDAfterDelete(res(0))
        Dim racine2 As MyBPlusTreePage = racine.DeleteValeur(valeur)
        If Not racine Is racine2 Then racine = racine2
    End Sub

    Friend Function SearchEgal(ByVal Valeur As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchEgal(Valeur)
        Return New MyRowIDArray
    End Function
    Friend Function SearchBetween(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchBetween(ValeurMin, ValeurMax)
        Return New MyRowIDArray
    End Function
    Friend Function SearchBetweenStrict(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchBetweenStrict(ValeurMin, ValeurMax)
        Return New MyRowIDArray
    End Function
    Friend Function SearchBetweenStrictEgal(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchBetweenStrictEgal(ValeurMin, ValeurMax)
        Return New MyRowIDArray
    End Function
    Friend Function SearchBetweenEgalStrict(ByVal ValeurMin As IIndexValue, ByVal ValeurMax As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchBetweenEgalStrict(ValeurMin, ValeurMax)
        Return New MyRowIDArray
    End Function

    Friend Function SearchInferieurOuEgal(ByVal ValeurMax As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchInferieurOuEgal(ValeurMax)
        Return New MyRowIDArray
    End Function
    Friend Function SearchInferieurStrict(ByVal ValeurMax As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchInferieurStrict(ValeurMax)
        Return New MyRowIDArray
    End Function

    Friend Function SearchSuperieurOuEgal(ByVal ValeurMin As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchSuperieurOuEgal(ValeurMin)
        Return New MyRowIDArray
    End Function
    Friend Function SearchSuperieurStrict(ByVal ValeurMin As IIndexValue) As MyRowIDArray
        If racine IsNot Nothing Then Return racine.SearchSuperieurStrict(ValeurMin)
        Return New MyRowIDArray
    End Function

    Friend Sub Insert(ByVal Valeur As IIndexValue, Sorted As Boolean)
        AddValeur(Valeur, Sorted)
    End Sub
    ''' <summary>
    ''' Reports whether any row matched before deleting; the equality search runs again inside
    ''' DeleteValeur.
    ''' </summary>
    Friend Function Delete(ByVal Valeur As IIndexValue) As Boolean
        Dim existait As Boolean = SearchEgal(Valeur).Count > 0
        DeleteValeur(Valeur)
        Return existait
    End Function
End Class
End Namespace
