Imports System.Runtime.CompilerServices

Namespace GeoProjections
''' <summary>
''' Quadtree of objects by their bounds, for the queries of layers and geometry (objects under a
''' point, in a visible area, near a zone). The covered area grows from the first object to take in
''' every new one. A node splits into four quarters once it holds more than the leaf capacity and
''' its quarters stay at least MinLeafSize wide and high; an object goes down into the quarter that
''' holds its whole bounds, else stays in the node. An object whose bounds change (BoundsChanged) is
''' moved to its new place.
''' </summary>
Public Class MyQuadTripointIndex(Of T As IQuadObject)

    ''' <summary>
    ''' Leaf capacity used when the caller gives 0 or less.
    ''' </summary>
    Private Const CAPACITE_DEFAUT As Integer = 8

    Private Class Noeud
        Public X, Y, W, H As Double
        Public Objets As New List(Of T)
        Public Quarts() As Noeud
        Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal W As Double, ByVal H As Double)
            Me.X = X : Me.Y = Y : Me.W = W : Me.H = H
        End Sub
        Public Function Contient(ByVal R As MyRectangleF) As Boolean
            Return R.Left >= X AndAlso R.Right <= X + W AndAlso R.Top >= Y AndAlso R.Bottom <= Y + H
        End Function
        Public Function Coupe(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Boolean
            Return X <= X2 AndAlso X1 <= X + W AndAlso Y <= Y2 AndAlso Y1 <= Y + H
        End Function
    End Class

    ''' <summary>
    ''' Objects are keyed by reference, whatever Equals their class defines.
    ''' </summary>
    Private Class ComparateurReference
        Implements IEqualityComparer(Of T)
        Public Overloads Function Equals(ByVal a As T, ByVal b As T) As Boolean Implements IEqualityComparer(Of T).Equals
            Return Object.ReferenceEquals(a, b)
        End Function
        Public Overloads Function GetHashCode(ByVal o As T) As Integer Implements IEqualityComparer(Of T).GetHashCode
            Return RuntimeHelpers.GetHashCode(o)
        End Function
    End Class

    Private mMinLeafSize As MyTriPoint
    Private mCapacite As Integer
    Private mSort As Boolean
    Private mRacine As Noeud
    Private mPlace As New Dictionary(Of T, Noeud)(New ComparateurReference)
    Private mOrdre As New Dictionary(Of T, Long)(New ComparateurReference)
    Private mCompteur As Long

    ''' <summary>
    ''' MinLeafSize: smallest width (X) and height (Y) of a node. MaxObjectsPerLeaf: objects a leaf
    ''' holds before it splits (0: the default). Sort: queries give objects in insertion order.
    ''' </summary>
    Public Sub New(ByVal MinLeafSize As MyTriPoint, ByVal MaxObjectsPerLeaf As Integer, ByVal Sort As Boolean)
        mMinLeafSize = MinLeafSize
        mCapacite = If(MaxObjectsPerLeaf > 0, MaxObjectsPerLeaf, CAPACITE_DEFAUT)
        mSort = Sort
    End Sub

    Public ReadOnly Property Count() As Integer
        Get
            Return mOrdre.Count
        End Get
    End Property

    Public Sub Insert(ByVal Item As T)
        mCompteur += 1
        mOrdre(Item) = mCompteur
        AddHandler Item.BoundsChanged, AddressOf Item_BoundsChanged
        Place(Item)
    End Sub

    Public Sub Remove(ByVal Item As T)
        If Not mOrdre.ContainsKey(Item) Then Exit Sub
        RemoveHandler Item.BoundsChanged, AddressOf Item_BoundsChanged
        Retire(Item)
        mOrdre.Remove(Item)
    End Sub

    Public Sub Clear()
        For Each o As T In mOrdre.Keys
            RemoveHandler o.BoundsChanged, AddressOf Item_BoundsChanged
        Next
        mOrdre.Clear()
        mPlace.Clear()
        mRacine = Nothing
    End Sub

    ''' <summary>
    ''' Objects whose bounds meet R, edges included.
    ''' </summary>
    Public Function Query(ByVal R As MyRectangleF) As List(Of T)
        Return Cherche(R.Left, R.Top, R.Right, R.Bottom)
    End Function

    ''' <summary>
    ''' Objects whose bounds hold the point, edges included.
    ''' </summary>
    Public Function Query(ByVal Pt As MyTriPoint) As List(Of T)
        Return Cherche(Pt.X, Pt.Y, Pt.X, Pt.Y)
    End Function

    ''' <summary>
    ''' Objects whose bounds meet R and that are of type TR.
    ''' </summary>
    Public Function Query(Of TR)(ByVal R As MyRectangleF) As List(Of TR)
        Dim Res As New List(Of TR)
        For Each o As T In Query(R)
            If TypeOf o Is TR Then Res.Add(CType(CObj(o), TR))
        Next
        Return Res
    End Function

    Public Function GetAllObjects() As List(Of T)
        Dim Res As New List(Of T)(mOrdre.Keys)
        If mSort Then Res.Sort(AddressOf CompareOrdre)
        Return Res
    End Function

    Private Function CompareOrdre(ByVal a As T, ByVal b As T) As Integer
        Return mOrdre(a).CompareTo(mOrdre(b))
    End Function

    Private Function Cherche(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As List(Of T)
        Dim Res As New List(Of T)
        If mRacine Is Nothing Then Return Res
        Dim Pile As New Stack(Of Noeud)
        Pile.Push(mRacine)
        While Pile.Count > 0
            Dim N As Noeud = Pile.Pop
            For Each o As T In N.Objets
                Dim B As MyRectangleF = o.Bounds
                If B.Left <= X2 AndAlso X1 <= B.Right AndAlso B.Top <= Y2 AndAlso Y1 <= B.Bottom Then Res.Add(o)
            Next
            If N.Quarts IsNot Nothing Then
                For Each Q As Noeud In N.Quarts
                    If Q.Coupe(X1, Y1, X2, Y2) Then Pile.Push(Q)
                Next
            End If
        End While
        If mSort Then Res.Sort(AddressOf CompareOrdre)
        Return Res
    End Function

    Private Sub Item_BoundsChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim Item As T = CType(sender, T)
        If Not mPlace.ContainsKey(Item) Then Exit Sub
        Retire(Item)
        Place(Item)
    End Sub

    Private Sub Retire(ByVal Item As T)
        Dim N As Noeud = Nothing
        If mPlace.TryGetValue(Item, N) Then
            N.Objets.Remove(Item)
            mPlace.Remove(Item)
        End If
    End Sub

    Private Sub Place(ByVal Item As T)
        Dim B As MyRectangleF = Item.Bounds
        Dim Fini As Boolean = Not (Double.IsNaN(B.Left + B.Right + B.Top + B.Bottom) OrElse Double.IsInfinity(B.Left + B.Right + B.Top + B.Bottom))
        If mRacine Is Nothing Then
            mRacine = New Noeud(If(Fini, B.Left, 0), If(Fini, B.Top, 0), Math.Max(Math.Max(If(Fini, B.Width, 0), mMinLeafSize.X), Double.Epsilon), Math.Max(Math.Max(If(Fini, B.Height, 0), mMinLeafSize.Y), Double.Epsilon))
        End If
        If Not Fini Then
            mRacine.Objets.Add(Item)
            mPlace(Item) = mRacine
            Exit Sub
        End If
        ' The root doubles toward the object until it holds it; the old root is one of its quarters.
        While Not mRacine.Contient(B)
            Dim VersGauche As Boolean = B.Left < mRacine.X
            Dim VersHaut As Boolean = B.Top < mRacine.Y
            Dim Ancienne As Noeud = mRacine
            mRacine = New Noeud(Ancienne.X - If(VersGauche, Ancienne.W, 0), Ancienne.Y - If(VersHaut, Ancienne.H, 0), Ancienne.W * 2, Ancienne.H * 2)
            Decoupe(mRacine)
            mRacine.Quarts(If(VersHaut, 2, 0) + If(VersGauche, 1, 0)) = Ancienne
        End While
        Dim N As Noeud = mRacine
        Do
            If N.Quarts Is Nothing AndAlso N.Objets.Count >= mCapacite AndAlso N.W / 2 >= mMinLeafSize.X AndAlso N.H / 2 >= mMinLeafSize.Y Then
                Decoupe(N)
                Dim Anciens As New List(Of T)(N.Objets)
                N.Objets.Clear()
                For Each o As T In Anciens
                    Dim Q As Noeud = Quart(N, o.Bounds)
                    If Q Is Nothing Then Q = N
                    Q.Objets.Add(o)
                    mPlace(o) = Q
                Next
            End If
            Dim Suivant As Noeud = If(N.Quarts Is Nothing, Nothing, Quart(N, B))
            If Suivant Is Nothing Then Exit Do
            N = Suivant
        Loop
        N.Objets.Add(Item)
        mPlace(Item) = N
    End Sub

    ''' <summary>
    ''' Quarters in the order top-left, top-right, bottom-left, bottom-right (top: the smaller Y), so
    ''' that the index is (bottom ? 2 : 0) + (right ? 1 : 0).
    ''' </summary>
    Private Sub Decoupe(ByVal N As Noeud)
        Dim W2 As Double = N.W / 2, H2 As Double = N.H / 2
        N.Quarts = New Noeud() {New Noeud(N.X, N.Y, W2, H2), New Noeud(N.X + W2, N.Y, W2, H2),
                                New Noeud(N.X, N.Y + H2, W2, H2), New Noeud(N.X + W2, N.Y + H2, W2, H2)}
    End Sub

    Private Function Quart(ByVal N As Noeud, ByVal B As MyRectangleF) As Noeud
        For Each Q As Noeud In N.Quarts
            If Q.Contient(B) Then Return Q
        Next
        Return Nothing
    End Function

End Class
End Namespace
