' Holds a map's bitmap layers in a dictionary keyed by upper-cased name, alongside OrderDraw, a
' separate list of those keys that fixes the order in which DrawGROS and DrawGROSMovable paint
' them. Add and Remove keep the dictionary and OrderDraw in step and raise AddCalque or
' RemoveCalque, while the Insert methods only reorder OrderDraw. GetXML writes each layer's name,
' visibility, position and label in draw order, and SetXML reads that shape back onto layers that
' already exist. SetParent pushes one parent object into every layer, and Add and Clone keep later
' layers attached to it. The shared methods split a Width by Height image into a grid of tiles
' numbered from 1 row by row, with 800 by 600 as the default tile size.
Option Explicit On

Imports System.Drawing
Imports System.Xml.XPath

Imports Selrazo.Config.Index

Namespace Base.Divers

    Public Class MyBMPCalques
        Inherits DictionaryBase
        Implements Selrazo.Utilities.Tableaux.IBmpListe, ICloneable, IDisposable

#Region "Membres privés"
        ''' <summary>
        ''' Default tile size for the shared overloads that take no tile size. These are public
        ''' mutable shared fields, so changing them changes the tiling for every caller.
        ''' </summary>
        Public Shared TailleDalleX As Integer = 800
        Public Shared TailleDalleY As Integer = 600
        ''' <summary>
        ''' Layer keys in paint order, upper-cased as Add stores them. It can hold names with no
        ''' stored layer; lookups then return Nothing and drawing skips them.
        ''' </summary>
        Private mOrderDraw As New List(Of String)
        ''' <summary>
        ''' Parent object set by SetParent and handed to every layer, including layers added later
        ''' through Add.
        ''' </summary>
        Private oC As MyCartes

#End Region

#Region "Méthodes publiques"

        ''' <summary>
        ''' Builds the XML by string concatenation. niveau is the indent depth in tabs, and IsHeader
        ''' prepends the XML declaration.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim Result As String = ""
            Dim NiveauChaine As String = ""
            Dim NiveauSRceChaine As String = ""
            ' With niveau = 2, Calques gets two tabs, each Calque gets three and its child
            ' elements get four.
            For K As Integer = 1 To niveau
                NiveauChaine &= "" & vbTab
            Next
            NiveauSRceChaine = NiveauChaine & vbTab
            If IsHeader Then
                Result &= "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
            End If
            Result &= NiveauChaine & "<Calques>" & vbCrLf


            For IndiceCalque As Integer = 0 To OrderDraw.Count - 1
                Dim Calque As String = OrderDraw(IndiceCalque)
                ' The name goes through the string indexer, which upper-cases it. Names in
                ' OrderDraw with no stored layer write nothing, but their position still counts
                ' toward later Indice values.
                Dim Objet As MyBMPCalque = DirectCast(Me(Calque), MyBMPCalque)
                If Not Objet Is Nothing Then
                    Result &= NiveauSRceChaine & "<Calque Nom='" & System.Security.SecurityElement.Escape(Objet.Nom) & "'>" & vbCrLf
                    Result &= NiveauSRceChaine & vbTab & "<Visible>" & Objet.IsVisible.ToString & "</Visible>" & vbCrLf
                    ' Indice is the position in OrderDraw, not a running count of written layers.
                    ' SetXML relies on that to rebuild the order.
                    Result &= NiveauSRceChaine & vbTab & "<Indice>" & IndiceCalque.ToString & "</Indice>" & vbCrLf
                    Result &= NiveauSRceChaine & vbTab & "<Label>" & Selrazo.Config.MyXML.GetXMLString(Objet.Label) & "</Label>" & vbCrLf
                    Result &= NiveauSRceChaine & "</Calque>" & vbCrLf
                End If
            Next
            Result &= NiveauChaine & "</Calques>" & vbCrLf
            Return Result
        End Function
        ''' <summary>
        ''' Restores labels, visibility and draw order from the Calque elements that GetXML writes.
        ''' Names are upper-cased to match the stored keys; names with no stored layer are read and
        ''' then ignored. OrderDraw must already hold at least as many entries as
        ''' layers loaded, because slots are overwritten, not added.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim ValeurIndiceReal As New List(Of Integer)
            Dim OrderDrawTemp As New List(Of String)
            Dim ListeSortCalque As New List(Of MySortCalque)
            Dim IndexCalque As Integer
            Dim NomCalque As String
            Dim Calque As MyBMPCalque
            Dim NList As XPathNodeIterator
            Dim ValeurIndiceReel As Integer
            Dim ValeurIndiceNew As Integer
            Dim ValeurIndiceDecalage As Integer
            While (It.MoveNext())
                NomCalque = It.Current.GetAttribute("Nom", "").ToUpper
                If Me.Contains(NomCalque) Then
                    Calque = Me(NomCalque)

                    'Chargement du label
                    NList = It.Current.Select("Label")
                    If NList.MoveNext Then Calque.Label = NList.Current.Value

                    NList = It.Current.Select("Visible")
                    ' Boolean.Parse accepts only True or False text, in any case, and throws on
                    ' anything else.
                    If NList.MoveNext Then Calque.IsVisible = Boolean.Parse(NList.Current.Value)

                    NList = It.Current.Select("Indice")
                    If NList.MoveNext Then
                        ' OrderDrawTemp records only names whose element has an Indice. The CADRE
                        ' step at the end uses it to find layers the XML did not place.
                        OrderDrawTemp.Add(NomCalque)
                        ValeurIndiceReel = Integer.Parse(NList.Current.Value)
                        ListeSortCalque.Add(New MySortCalque(ValeurIndiceReel, NomCalque))
                        ValeurIndiceDecalage = 0
                        For K As Integer = 0 To ValeurIndiceReal.Count - 1
                            If ValeurIndiceReel > ValeurIndiceReal(K) Then
                                ValeurIndiceDecalage += 1
                            End If
                        Next
                        ValeurIndiceReel -= ValeurIndiceDecalage
                    End If
                Else
                    ' Unknown names still have their Indice recorded. Their sort entry gets -1 so
                    ' the placement loop skips it.
                    NList = It.Current.Select("Indice")
                    If NList.MoveNext Then
                        OrderDrawTemp.Add("")
                        ValeurIndiceNew = Integer.Parse(NList.Current.Value)
                        ValeurIndiceReal.Add(ValeurIndiceNew)
                        ListeSortCalque.Add(New MySortCalque(-1, NomCalque))
                    End If
                End If
            End While
            IndexCalque = 0
            ' Sorting by Indice puts all -1 entries first, then known layers in their saved order.
            ListeSortCalque.Sort()

            Dim MySortCalqueTemp As MySortCalque
            ' Known layers are packed into consecutive slots from 0 while keeping their saved
            ' order. Example: saved indices 0, 2 and 5 give A at 0. For 2 > 1, this and later
            ' entries drop by one, so B lands at 1 and 5 becomes 4. For 4 > 2, two more drops, so
            ' C lands at 2.
            For K As Integer = 0 To ListeSortCalque.Count - 1
                MySortCalqueTemp = ListeSortCalque.Item(K)
                If MySortCalqueTemp.Indice > -1 Then
                    Do While MySortCalqueTemp.Indice > IndexCalque
                        For L As Integer = K To ListeSortCalque.Count - 1
                            With ListeSortCalque(L)
                                ' This works because MySortCalque is a class, so With changes the
                                ' stored object and not a copy.
                                .Indice -= 1
                            End With
                        Next
                    Loop
                    ' Two entries saved with the same Indice end up writing the same slot. Slots
                    ' not written keep whatever name OrderDraw held before.
                    OrderDraw(MySortCalqueTemp.Indice) = MySortCalqueTemp.Nom
                    IndexCalque += 1
                End If
            Next

            'Chargement commun
            For Each p As DictionaryEntry In Me
                ' Of the layers the XML did not place, only the one keyed CADRE is handled: it is
                ' written into the last OrderDraw slot.
                If Not OrderDrawTemp.Contains(CStr(p.Key)) Then
                    If p.Key = "CADRE" Then
                        OrderDraw(OrderDraw.Count - 1) = CStr(p.Key)
                    End If
                End If
            Next
        End Sub

#End Region

#Region "Interface"
        ''' <summary>
        ''' The setter stores the given list itself, so the caller and this object then share one
        ''' list.
        ''' </summary>
        Public Overloads Property OrderDraw() As System.Collections.Generic.List(Of String) Implements Selrazo.Utilities.Tableaux.IBmpListe.OrderDraw
            Get
                Return mOrderDraw
            End Get
            Set(ByVal value As List(Of String))
                mOrderDraw = value
            End Set
        End Property
        ''' <summary>
        ''' The name is upper-cased to match stored keys. An unknown name returns Nothing instead of
        ''' throwing.
        ''' </summary>
        Default Public Overloads Property Item(ByVal NomCalque As String) As Selrazo.Utilities.Tableaux.IBmpCalque Implements Selrazo.Utilities.Tableaux.IBmpListe.Item
            Get
                If Me.Dictionary.Contains(NomCalque.ToUpper) Then
                    Return Me.Dictionary(NomCalque.ToUpper)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Selrazo.Utilities.Tableaux.IBmpCalque)

            End Set
        End Property
        ''' <summary>
        ''' Index is a position in OrderDraw, not in the dictionary. An index outside OrderDraw
        ''' throws, and a slot naming no stored layer returns Nothing.
        ''' </summary>
        Default Public Overloads Property Item(ByVal Index As Integer) As Selrazo.Utilities.Tableaux.IBmpCalque Implements Selrazo.Utilities.Tableaux.IBmpListe.Item
            Get
                If Me.Dictionary.Contains(OrderDraw(Index)) Then
                    Return Me.Dictionary(OrderDraw(Index))
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As Selrazo.Utilities.Tableaux.IBmpCalque)

            End Set
        End Property
        ''' <summary>
        ''' Dispatches on the runtime type. A MyCoucheFactory is matched by reference against each
        ''' layer's oB, and an Integer or String goes to the positional or named overload. Any other
        ''' type gives Nothing.
        ''' </summary>
        Default Public Overloads Property Item(ByVal ParentObject As Object) As Selrazo.Utilities.Tableaux.IBmpCalque Implements Selrazo.Utilities.Tableaux.IBmpListe.Item
            Get
                Dim f As Selrazo.Carte.Base.Divers.MyBMPCalque
                If TypeOf ParentObject Is Selrazo.Carte.Couches.MyCoucheFactory Then
                    For Each o As DictionaryEntry In Dictionary
                        f = Me(CStr(o.Key))
                        If f.oB Is ParentObject Then
                            Return o.Value
                        End If
                    Next
                ElseIf TypeOf ParentObject Is Integer Then
                    Return Me(CInt(ParentObject))
                ElseIf TypeOf ParentObject Is String Then
                    Return Me(CStr(ParentObject))
                End If
                Return Nothing
            End Get
            Set(ByVal Value As Selrazo.Utilities.Tableaux.IBmpCalque)


                Dim f As Selrazo.Carte.Base.Divers.MyBMPCalque
                Dim Cle As Object = Nothing
                ' For a MyCoucheFactory the new value replaces the old one under the same key, so
                ' OrderDraw needs no change. If no layer matches, nothing happens.
                If TypeOf ParentObject Is Selrazo.Carte.Couches.MyCoucheFactory Then
                    For Each o As DictionaryEntry In Dictionary
                        f = Me(CStr(o.Key))
                        If f.oB Is ParentObject Then
                            Cle = o.Key
                            Exit For
                        End If
                    Next
                    If Cle IsNot Nothing Then Dictionary(Cle) = Value
                ElseIf TypeOf ParentObject Is Integer Then
                    Me(CInt(ParentObject)) = Value
                ElseIf TypeOf ParentObject Is String Then
                    Me(CStr(ParentObject)) = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Sets the shared parent and copies it into every stored layer. Layers added afterwards
        ''' get it from Add.
        ''' </summary>
        Sub SetParent(ByVal Cs As Object) Implements Selrazo.Utilities.Tableaux.IBmpListe.SetParent
            oC = Cs
            For Each o As DictionaryEntry In Me
                Dim Calque As MyBMPCalque = o.Value
                Calque.oC = oC
            Next
        End Sub

        ''' <summary>
        ''' A name already present, in any case, is ignored silently and raises no event. The key
        ''' and OrderDraw entry are upper-cased, but the layer's Nom keeps the casing passed in.
        ''' </summary>
        Public Sub Add(ByVal NomCalque As String, ByVal B As Selrazo.Utilities.Tableaux.IBmpCalque) Implements Selrazo.Utilities.Tableaux.IBmpListe.Add
            If Not Contains(NomCalque.ToUpper) Then
                OrderDraw.Add(NomCalque.ToUpper)
                B.Nom = NomCalque
                ' CType throws InvalidCastException if B is an IBmpCalque that is not a
                ' MyBMPCalque.
                CType(B, MyBMPCalque).oC = oC
                Dictionary.Add(NomCalque.ToUpper, B)
                onAddCalque()
            End If
        End Sub
        Public Sub Remove(ByVal NomCalque As String) Implements Selrazo.Utilities.Tableaux.IBmpListe.Remove

            ' The name is upper-cased to match the keys and OrderDraw entries Add stores.
            If Contains(NomCalque.ToUpper) Then
                Dim Index As Integer = GetIndiceOrder(NomCalque.ToUpper)
                If Index > -1 Then OrderDraw.RemoveAt(Index)
                Dictionary.Remove(NomCalque.ToUpper)
                onRemoveCalque()

            End If
        End Sub
        Public Function Contains(ByVal Key As String) As Boolean Implements Selrazo.Utilities.Tableaux.IBmpListe.Contains
            Return Dictionary.Contains(Key)
        End Function
        ''' <summary>
        ''' Returns the first position whose entry equals NomCalque, or -1. The name is not
        ''' upper-cased here, unlike in the indexer.
        ''' </summary>
        Public Function GetIndiceOrder(ByVal NomCalque As String) As Integer Implements Selrazo.Utilities.Tableaux.IBmpListe.GetIndiceOrder
            For K As Integer = 0 To OrderDraw.Count - 1
                If NomCalque = OrderDraw(K) Then
                    Return K
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Moves an entry already in OrderDraw. An Index of -1 moves it to the front, and any Index
        ''' past the end moves it to the end. Otherwise it ends at exactly Index: with A,B,C,D,
        ''' moving A to 2 removes A and inserts it at 2, giving B,C,A,D. If the entry is already at
        ''' Index, nothing changes.
        ''' </summary>
        Public Sub InsertOrder(ByVal Index As Integer, ByVal NomCalque As String) Implements Selrazo.Utilities.Tableaux.IBmpListe.InsertOrder
            Dim CurrentIndex As Integer = GetIndiceOrder(NomCalque)
            If Index = -1 Then
                OrderDraw.RemoveAt(CurrentIndex)
                OrderDraw.Insert(0, NomCalque)
            ElseIf Index > OrderDraw.Count - 1 Then
                OrderDraw.RemoveAt(CurrentIndex)
                OrderDraw.Add(NomCalque)
            ElseIf CurrentIndex > Index Then
                OrderDraw.RemoveAt(CurrentIndex)
                OrderDraw.Insert(Index, NomCalque)
            ElseIf CurrentIndex < Index Then
                OrderDraw.RemoveAt(CurrentIndex)
                OrderDraw.Insert(Index, NomCalque)
            End If
        End Sub
        ''' <summary>
        ''' Rebuilds the list, placing NomCalque just before the entry that was at Index and
        ''' dropping its old occurrence. With A,B,C, InsertBefore(0, "C") gives C,A,B. An Index
        ''' outside 0 to Count-1 leaves the name out entirely.
        ''' </summary>
        Public Sub InsertBefore(ByVal Index As Integer, ByVal NomCalque As String) Implements Selrazo.Utilities.Tableaux.IBmpListe.InsertBefore
            Dim OrderDrawTemp As New List(Of String)
            For k As Integer = 0 To OrderDraw.Count - 1
                If k = Index Then OrderDrawTemp.Add(NomCalque)
                If OrderDraw(k) <> NomCalque Then OrderDrawTemp.Add(OrderDraw(k))
            Next
            ' OrderDraw is replaced by a new list, so references to the old list do not see the
            ' change.
            OrderDraw = OrderDrawTemp
        End Sub
        ''' <summary>
        ''' Same rebuild as InsertBefore, but NomCalque goes just after the entry that was at Index.
        ''' With A,B,C, InsertAfter(0, "C") gives A,C,B.
        ''' </summary>
        Public Sub InsertAfter(ByVal Index As Integer, ByVal NomCalque As String) Implements Selrazo.Utilities.Tableaux.IBmpListe.InsertAfter
            Dim OrderDrawTemp As New List(Of String)
            For k As Integer = 0 To OrderDraw.Count - 1
                If OrderDraw(k) <> NomCalque Then OrderDrawTemp.Add(OrderDraw(k))
                If k = Index Then OrderDrawTemp.Add(NomCalque)
            Next
            OrderDraw = OrderDrawTemp
        End Sub

        ''' <summary>
        ''' Layers are drawn in OrderDraw order, so later entries are drawn after earlier ones.
        ''' Names with no stored layer are skipped.
        ''' </summary>
        Public Sub DrawGROS(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer) Implements Selrazo.Utilities.Tableaux.IBmpListe.DrawGROS
            Dim Calque As MyBMPCalque
            For K As Integer = 0 To OrderDraw.Count - 1
                Calque = Me(OrderDraw(K))
                If Not Calque Is Nothing Then
                    Calque.Draw(g, NumFile, L, T)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Same as DrawGROS, but only layers whose IsMovable is set are drawn.
        ''' </summary>
        Public Sub DrawGROSMovable(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer) Implements Selrazo.Utilities.Tableaux.IBmpListe.DrawGROSMovable
            Dim Calque As MyBMPCalque
            For K As Integer = 0 To OrderDraw.Count - 1
                Calque = Me(OrderDraw(K))
                If Not Calque Is Nothing AndAlso Calque.IsMovable Then
                    Calque.Draw(g, NumFile, L, T)
                End If
            Next
        End Sub

#End Region

#Region "Méthodes statique"
        ''' <summary>
        ''' Returns the number of tiles across Width. The nbL1 value is not used here.
        ''' </summary>
        Public Shared Function GetNbLignes(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            ' VB's / gives a Double, which is rounded when stored in an Integer. The check below
            ' then raises a short count by one, so the result is the ceiling. For example,
            ' 1000/800 = 1.25 rounds to 1 and becomes 2. A zero tile size makes the conversion
            ' overflow.
            Dim nbD1 As Integer = Width / DalleX
            Dim nbL1 As Integer = Height / DalleY
            If DalleX * nbD1 < Width Then
                nbD1 += 1
            End If
            Return nbD1
        End Function
        ''' <summary>
        ''' Returns the number of tiles down Height, using the same rounding-then-bump ceiling as
        ''' GetNbLignes.
        ''' </summary>
        Public Shared Function GetNbColonnes(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            Dim nbD1 As Integer = Width / DalleX
            Dim nbL1 As Integer = Height / DalleY
            If DalleY * nbL1 < Height Then
                nbL1 += 1
            End If
            Return nbL1
        End Function
        ''' <summary>
        ''' Returns the total tile count: across times down. Example: 2000 x 1000 with 800 x 600
        ''' tiles gives 3 x 2 = 6.
        ''' </summary>
        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            Dim nbD1 As Integer = Width / DalleX
            Dim nbL1 As Integer = Height / DalleY
            If DalleX * nbD1 < Width Then
                nbD1 += 1
            End If
            If DalleY * nbL1 < Height Then
                nbL1 += 1
            End If
            Return nbD1 * nbL1
        End Function
        ''' <summary>
        ''' k is 1-based and counts row by row. Tiles on the last row or column are trimmed to the
        ''' pixels left over.
        ''' </summary>
        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Rectangle
            Dim nbD1 As Integer = Width / DalleX
            Dim nbL1 As Integer = Height / DalleY
            If DalleX * nbD1 < Width Then
                nbD1 += 1
            End If
            If DalleY * nbL1 < Height Then
                nbL1 += 1
            End If
            ' Computes row l1 as the ceiling of k/nbD1. For k = 4 and nbD1 = 3, 1.33 rounds to 1
            ' and is bumped to 2, so c1 = 4 - 3 = 1.
            Dim l1 As Integer = k / nbD1
            If l1 < k / nbD1 Then l1 += 1
            Dim c1 As Integer = k - (l1 - 1) * nbD1
            Dim LargeurDef As Integer = DalleX
            Dim HauteurDef As Integer = DalleY
            ' Example: 2000 x 1000 with 800 x 600 tiles, k = 6, gives row 2, column 3. Only 400
            ' pixels remain each way, so the result is (1600, 600, 400, 400).
            If Height - (l1 - 1) * DalleY < DalleY Then
                HauteurDef = Height - (l1 - 1) * DalleY
            End If

            If Width - (c1 - 1) * DalleX < DalleX Then
                LargeurDef = Width - (c1 - 1) * DalleX
            End If
            Dim r1 As Rectangle = New Rectangle((c1 - 1) * DalleX, (l1 - 1) * DalleY, LargeurDef, HauteurDef)
            Return r1
        End Function
        ''' <summary>
        ''' Same as the four-argument overload, using the shared TailleDalleX and TailleDalleY.
        ''' </summary>
        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer) As Integer
            Dim nbD1 As Integer = Width / TailleDalleX
            Dim nbL1 As Integer = Height / TailleDalleY
            If TailleDalleX * nbD1 < Width Then
                nbD1 += 1
            End If
            If TailleDalleY * nbL1 < Height Then
                nbL1 += 1
            End If
            Return nbD1 * nbL1
        End Function

        ''' <summary>
        ''' Same as the five-argument overload, using the shared tile size.
        ''' </summary>
        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer) As Rectangle
            Dim nbD1 As Integer = Width / TailleDalleX
            Dim nbL1 As Integer = Height / TailleDalleY
            If TailleDalleX * nbD1 < Width Then
                nbD1 += 1
            End If
            If TailleDalleY * nbL1 < Height Then
                nbL1 += 1
            End If
            Dim l1 As Integer = k / nbD1
            If l1 < k / nbD1 Then l1 += 1
            Dim c1 As Integer = k - (l1 - 1) * nbD1
            Dim LargeurDef As Integer = TailleDalleX
            Dim HauteurDef As Integer = TailleDalleY
            If Height - (l1 - 1) * TailleDalleY < TailleDalleY Then
                HauteurDef = Height - (l1 - 1) * TailleDalleY
            End If

            If Width - (c1 - 1) * TailleDalleX < TailleDalleX Then
                LargeurDef = Width - (c1 - 1) * TailleDalleX
            End If
            Dim r1 As Rectangle = New Rectangle((c1 - 1) * TailleDalleX, (l1 - 1) * TailleDalleY, LargeurDef, HauteurDef)
            Return r1
        End Function
        ''' <summary>
        ''' Returns the 1-based number of the tile containing the point, or -1. Rectangle.Contains
        ''' excludes the right and bottom edges, so x = Width never matches. Example: (1700, 700) in
        ''' 2000 x 1000 gives 6.
        ''' </summary>
        Public Shared Function GetIndexBounds(ByVal x As Integer, ByVal y As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
            Dim C As Integer = GetNbImages(Width, Height)
            Dim Bounds As Rectangle
            For K As Integer = 1 To C
                Bounds = GetBoundsImage(K, Width, Height)
                If Bounds.Contains(x, y) Then
                    Return K
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Collects, in ascending order, the 1-based numbers of every tile that overlaps Bounds.
        ''' Rectangles that only touch at an edge do not count as intersecting.
        ''' </summary>
        Public Shared Function GetFileIDs(ByVal Width As Integer, ByVal Height As Integer, ByVal Bounds As Rectangle) As MyRowIDArray
            Dim IDs As New MyRowIDArray
            Dim C As Integer = GetNbImages(Width, Height)
            Dim BoundsTemp As Rectangle

            For K As Integer = 1 To C
                BoundsTemp = GetBoundsImage(K, Width, Height)
                If BoundsTemp.IntersectsWith(Bounds) Then
                    IDs.Add(K)
                End If
            Next
            Return IDs
        End Function

#End Region

#Region "Méthodes Partagés"

        ''' <summary>
        ''' Each layer is cloned through Add, which sets its Nom to the upper-cased key and appends
        ''' to OrderDraw in dictionary enumeration order.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim B As New MyBMPCalques
            For Each o As DictionaryEntry In Me
                B.Add(CStr(o.Key), DirectCast(o.Value, MyBMPCalque).Clone)
            Next
            ' The order built by Add follows dictionary enumeration, so it is replaced with a copy
            ' of this object's OrderDraw.
            B.OrderDraw = New List(Of String)
            For K As Integer = 0 To OrderDraw.Count - 1
                B.OrderDraw.Add(OrderDraw(K))
            Next
            ' Add handed the clones the new object's oC, which is still Nothing at that point, so
            ' SetParent re-attaches them to this object's parent.
            B.SetParent(oC)
            Return B
        End Function
        ''' <summary>
        ''' Same steps as Clone, but each layer is copied with its own CloneWithFiles.
        ''' </summary>
        Public Function CloneWithFiles() As Object
            Dim B As New MyBMPCalques
            For Each o As DictionaryEntry In Me
                B.Add(CStr(o.Key), DirectCast(o.Value, MyBMPCalque).CloneWithFiles)
            Next
            B.OrderDraw = New List(Of String)
            For K As Integer = 0 To OrderDraw.Count - 1
                B.OrderDraw.Add(OrderDraw(K))
            Next
            B.SetParent(oC)
            Return B
        End Function
        ''' <summary>
        ''' Delegates to every stored layer, whatever its position in OrderDraw.
        ''' </summary>
        Public Sub EffaceImageTemporaires()
            For Each o As DictionaryEntry In Me
                CType(o.Value, MyBMPCalque).EffaceImageTemporaires()
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose, Selrazo.Utilities.Tableaux.IBmpListe.Dispose
            Clear()
        End Sub
        ''' <summary>
        ''' Shadows, not Overrides: calling Clear through a DictionaryBase reference runs only the
        ''' base Clear, which neither disposes layers nor empties OrderDraw. Neither this nor
        ''' Dispose raises RemoveCalque.
        ''' </summary>
        Public Shadows Sub Clear()
            For Each o As DictionaryEntry In Me
                ' Layers are disposed before the dictionary is emptied, while they can still be
                ' reached through it.
                CType(o.Value, MyBMPCalque).Dispose()
            Next
            MyBase.Clear()
            OrderDraw.Clear()
        End Sub

#End Region

#Region "Evènement"
        ''' <summary>
        ''' AddCalque is raised only by Add, and only when a new key was stored. RemoveCalque is
        ''' raised only by Remove, after a stored layer is taken out.
        ''' </summary>
        Public Event AddCalque() Implements Selrazo.Utilities.Tableaux.IBmpListe.AddCalque
        Private Sub onAddCalque()
            RaiseEvent AddCalque()
        End Sub

        Public Event RemoveCalque() Implements Selrazo.Utilities.Tableaux.IBmpListe.RemoveCalque
        Private Sub onRemoveCalque()
            RaiseEvent RemoveCalque()
        End Sub

#End Region

        ''' <summary>
        ''' Pairs a saved Indice with a layer name so SetXML can sort by position. Indice is a
        ''' public field because the placement loop lowers it in place.
        ''' </summary>
        Private Class MySortCalque
            Implements IComparable

            Public Sub New(ByVal Index As Integer, ByVal Nom As String)
                Me.Indice = Index
                Me.Nom = Nom
            End Sub

            Public Nom As String
            Public Indice As Integer

            ''' <summary>
            ''' Orders by Indice ascending, with equal values comparing as 0. Comparing with any
            ''' other type makes DirectCast throw.
            ''' </summary>
            Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
                Dim o As MySortCalque = DirectCast(obj, MySortCalque)
                If o.Indice > Me.Indice Then
                    Return -1
                ElseIf Me.Indice = o.Indice Then
                    Return 0
                Else
                    Return 1
                End If
            End Function
        End Class
    End Class
End Namespace
