' Keeps a set of bitmap layers in the inherited dictionary, keyed by upper-cased name, and a
' separate OrderDraw list holding those keys in drawing order. Add and Remove keep the two
' structures in step, the Insert methods move entries within OrderDraw only, and the drawing
' methods walk OrderDraw and call Draw on each layer found. Shared helpers split a Width×Height
' area into tiles, 800×600 by default, numbered from 1 row by row; they count tiles, return a
' tile's bounds, find the tile under a point and list the tiles a rectangle touches. GetXML writes
' each layer's name, visibility, draw position and label, and SetXML applies them back to layers
' that still exist. SetParent passes the owning MyCartes down to every layer, and the clone
' methods copy both the layers and the order list.
Option Explicit On

Imports System.Drawing
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Serialization
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Config
Imports SELRAZO.Config.Index

Namespace Base.Divers

    ''' <summary>
    ''' Classe représentant un ensemble de calques de type Graphique
    ''' </summary>
    <Serializable(), VBA(False)> _
    Public Class MyBMPCalques
        Inherits System.Collections.DictionaryBase
        Implements ICloneable, IDisposable, ISerializable, IBmpListe

        '*** Taille par défaut des dalles
        Public Shared TailleDalleX As Integer = 800
        ''' <summary>
        ''' Both shared sizes are writable and are read by the GetNbImages and GetBoundsImage
        ''' overloads that take no tile size, and through them by GetIndexBounds and GetFileIDs, so
        ''' changing them changes the tiling for every caller.
        ''' </summary>
        Public Shared TailleDalleY As Integer = 600

        ''' <summary>
        ''' Owning map set by SetParent; Add copies it into each new layer, so a parent set before
        ''' adding reaches later layers without another SetParent call.
        ''' </summary>
        Friend oC As MyCartes

        ''' <summary>
        ''' Both events carry no arguments; they are raised only after a real add or remove, never
        ''' for a duplicate Add or for a missing name in Remove.
        ''' </summary>
        Public Event AddCalque() Implements IBmpListe.AddCalque
        Public Event RemoveCalque() Implements IBmpListe.RemoveCalque

        ''' <summary>
        ''' Builds the XML text by string concatenation; niveau sets the tab depth, and IsHeader
        ''' prepends an XML declaration. With niveau 1, &lt;Calques&gt; gets one tab, each
        ''' &lt;Calque&gt; two and its children three. Layers come out in dictionary order, not
        ''' drawing order, so Indice is what carries the order.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String

            Dim st, prof, profsup As String
            st = "" : prof = "" : profsup = ""
            For i As Integer = 1 To niveau : prof &= vbTab : Next
            profsup = prof & vbTab
            If IsHeader Then
                st = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
            End If

            st &= prof & "<Calques>" & vbCrLf

            Dim e As IDictionaryEnumerator = GetEnumerator()
            Dim item As DictionaryEntry
            Dim BMP As MyBMPCalque
            Dim indice As Integer
            While e.MoveNext
                item = CType(e.Current, DictionaryEntry)
                BMP = CType(item.Value, MyBMPCalque)
                ' Indice is the layer's position in OrderDraw, or -1 if its key is not in that
                ' list.
                indice = GetIndiceOrder(CType(item.Key, String))

                st &= profsup & "<Calque Nom='" & System.Security.SecurityElement.Escape(BMP.Nom) & "'>" & vbCrLf
                st &= profsup & vbTab & "<Visible>" & BMP.IsVisible.ToString & "</Visible>" & vbCrLf
                st &= profsup & vbTab & "<Indice>" & indice.ToString & "</Indice>" & vbCrLf
                ' Label goes through GetXMLString and Nom is escaped for the attribute; the other
                ' values are written as they are.
                st &= profsup & vbTab & "<Label>" & SELRAZO.Config.MyXML.GetXMLString(BMP.Label) & "</Label>" & vbCrLf
                st &= profsup & "</Calque>" & vbCrLf
            End While

            st &= prof & "</Calques>" & vbCrLf

            Return st

        End Function

        ''' <summary>
        ''' Reads the Calque nodes written by GetXML. For a layer that still exists it restores
        ''' Label and Visible and puts its name at the saved Indice, lowered by one for each missing
        ''' layer read earlier whose saved Indice was smaller. For a missing layer it records the
        ''' saved Indice and moves the later entries of OrderDraw one place toward the front,
        ''' without shortening the list. Only missing layers already read adjust later ones, so the
        ''' result depends on the order of the nodes.
        ''' </summary>
        Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)


            '*** Mémoriser les indices des calques modifier
            Dim RangMaxIndice As New List(Of Integer)           'Indice effectif de la dernier couche


            While (It.MoveNext())

                Dim NomCalque As String = It.Current.GetAttribute("Nom", "").ToUpper
                ' Dictionary keys are stored upper-cased, and this check uses the saved name
                ' upper-cased in the same way.
                If Me.Contains(NomCalque) Then
                    Dim oB As MyBMPCalque = CType(Me.Item(NomCalque), MyBMPCalque)

                    Dim ousIt As System.Xml.XPath.XPathNodeIterator
                    ousIt = It.Current.Select("Label")
                    If ousIt.MoveNext() Then
                        oB.Label = ousIt.Current.Value
                    End If

                    ousIt = It.Current.Select("Visible")
                    If ousIt.MoveNext Then
                        ' Boolean.Parse accepts the True/False text that GetXML writes from
                        ' Boolean.ToString.
                        oB.IsVisible = Boolean.Parse(ousIt.Current.Value)
                    End If

                    ousIt = It.Current.Select("Indice")
                    If ousIt.MoveNext Then
                        '*** Trouver l'indice actuel du calque
                        Dim currRang As Integer = Integer.Parse(ousIt.Current.Value)
                        Dim DecRang As Integer = 0

                        'Il faut ajuster l'indice courant en tenant compte de modifs existantes
                        For i As Integer = 0 To RangMaxIndice.Count - 1

                            ' Example: saved A=0, B=1, C=2 with B gone, OrderDraw [A, C]. B
                            ' records 1, and its shift loop runs from 1 to 0, so nothing moves. C
                            ' has 2 > 1, so DecRang is 1, and C is written at position 1, leaving
                            ' [A, C].
                            If (currRang > RangMaxIndice(i)) Then           'Si l'indice courant est supérieur au dernier indice,
                                DecRang = DecRang + 1                       'il faut le décrémenter de 1
                            End If

                        Next

                        currRang = currRang - DecRang

                        ' A saved position at or past the end of OrderDraw is ignored, so that
                        ' layer keeps its current place.
                        If (currRang < OrderDraw.Count) Then
                            OrderDraw(currRang) = NomCalque                                    'Attitrer l'indice au calque
                        End If


                    End If
                Else

                    Dim ousIt As System.Xml.XPath.XPathNodeIterator
                    ousIt = It.Current.Select("Indice")
                    If ousIt.MoveNext Then
                        Dim newRang As Integer = Integer.Parse(ousIt.Current.Value)
                        ' This index is recorded before the shift so that nodes read later can
                        ' lower their own Indice by it.
                        RangMaxIndice.Add(newRang)
                        For i As Integer = newRang To OrderDraw.Count - 2
                            OrderDraw(i) = OrderDraw(i + 1)

                        Next

                    End If


                End If

            End While


        End Sub

        ''' <summary>
        ''' Exposes the list itself, not a copy; InsertBefore, InsertAfter, Clone and CloneWithFiles
        ''' replace it through the setter, so a reference taken earlier no longer reflects later
        ''' reorders.
        ''' </summary>
        Public Property OrderDraw() As ArrayList Implements IBmpListe.OrderDraw
            Get
                Return mOrderDraw
            End Get
            Set(ByVal value As ArrayList)
                mOrderDraw = value

            End Set
        End Property
        ''' <summary>
        ''' Entries are the upper-cased keys stored by Add; GetIndiceOrder and the Insert methods
        ''' compare against them with the name exactly as passed.
        ''' </summary>
        Private mOrderDraw As New ArrayList             ' Récupérer les No si l'ordre d'affichage des Calques

        ''' <summary>
        ''' Upper-cases the name before the lookup, so any casing finds the layer; returns Nothing
        ''' when the name is absent.
        ''' </summary>
        Default Public Overloads Property Item(ByVal NomCalque As String) As IBmpCalque Implements IBmpListe.ITem
            Get
                If Me.Dictionary.Contains(NomCalque.ToUpper) Then
                    Return CType(Me.Dictionary.Item(NomCalque.ToUpper), IBmpCalque)
                Else
                    Return Nothing
                End If
            End Get

            Set(ByVal Value As IBmpCalque)
            End Set
        End Property

        ''' <summary>
        ''' Index is a drawing position, not a dictionary slot: the key at OrderDraw(Index) is
        ''' looked up. An Index outside the list is rejected by the ArrayList indexer. A key missing
        ''' from the dictionary gives Nothing.
        ''' </summary>
        Default Public Overloads Property Item(ByVal Index As Integer) As IBmpCalque
            Get
                If Me.Dictionary.Contains(OrderDraw.Item(Index)) Then
                    Return CType(Me.Dictionary.Item(OrderDraw.Item(Index)), IBmpCalque)
                Else
                    Return Nothing
                End If
            End Get

            Set(ByVal Value As IBmpCalque)
            End Set
        End Property


        ''' <summary>
        ''' Chooses by runtime type: an IAttributable is matched by reference against each layer's
        ''' oB field; an Integer is treated as a drawing position; a String as a name. Any other
        ''' type gives Nothing.
        ''' </summary>
        Default Public Overloads Property Item(ByVal ParentObject As Object) As IBmpCalque Implements IBmpListe.ITem
            Get
                If TypeOf ParentObject Is IAttributable Then
                    Dim BMP As MyBMPCalque
                    Dim itm As DictionaryEntry
                    Dim e As IDictionaryEnumerator = Me.Dictionary.GetEnumerator()
                    While e.MoveNext
                        itm = CType(e.Current, DictionaryEntry)
                        ' The lookup goes through Item(String), which upper-cases a key that is
                        ' already upper-case, and the result is cast so oB can be read.
                        BMP = CType(Me.Item(CType(itm.Key, String)), MyBMPCalque)
                        If BMP.oB Is ParentObject Then
                            Return CType(itm.Value, IBmpCalque)
                        End If
                    End While
                Else
                    If TypeOf ParentObject Is Integer Then
                        Return Me.Item(CType(ParentObject, Integer))
                    ElseIf TypeOf ParentObject Is String Then
                        Return Me.Item(CType(ParentObject, String))
                    End If
                End If
                Return Nothing

            End Get

            Set(ByVal Value As IBmpCalque)
                ' Replaces only the value of the first layer whose oB is the given object. The key
                ' and OrderDraw stay as they were, so the new layer takes over the old one's name
                ' and drawing position.
                If TypeOf ParentObject Is IAttributable Then
                    Dim BMP As MyBMPCalque
                    Dim item As DictionaryEntry
                    Dim e As IDictionaryEnumerator = Me.Dictionary.GetEnumerator()
                    While e.MoveNext
                        item = CType(e.Current, DictionaryEntry)
                        BMP = CType(Me.Item(CType(item.Key, String)), MyBMPCalque)
                        If BMP.oB Is ParentObject Then
                            Me.Dictionary.Item(item.Key) = Value
                            Exit While
                        End If
                    End While
                Else
                    If TypeOf ParentObject Is Integer Then
                        Me.Item(CType(ParentObject, Integer)) = Value
                    ElseIf TypeOf ParentObject Is String Then
                        Me.Item(CType(ParentObject, String)) = Value
                    End If
                End If
            End Set
        End Property

        ''' <summary>
        ''' Cs must be a MyCartes or Nothing, or CType raises an InvalidCastException. The parent is
        ''' stored here and then copied into every current layer.
        ''' </summary>
        Public Sub SetParent(ByVal Cs As Object)

            oC = CType(Cs, MyCartes)
            Dim B As MyBMPCalque
            Dim item As DictionaryEntry
            Dim e As IDictionaryEnumerator = Me.GetEnumerator()
            While e.MoveNext
                item = CType(e.Current, DictionaryEntry)
                B = CType(item.Value, MyBMPCalque)
                B.oC = oC
            End While

        End Sub

        '*** Ajouter une coupe au catalogue
        Public Sub Add(ByVal NomCalque As String, ByVal B As SELRAZO.Utilities.Tableaux.IBmpCalque)

            ' A duplicate name, in any casing, is ignored without raising an event. The key and
            ' the OrderDraw entry are upper-cased, while Nom keeps the casing passed in. B must
            ' really be a MyBMPCalque for the cast. The new layer goes to the end of OrderDraw, so
            ' it is drawn after all the others.
            If Not Me.Contains(NomCalque.ToUpper) Then
                OrderDraw.Add(NomCalque.ToUpper)
                B.Nom = NomCalque
                CType(B, MyBMPCalque).oC = oC
                Me.Dictionary.Add(NomCalque.ToUpper, B)
                onAddCalque()
            End If

        End Sub

        '*** Supprimer un calque du catalogue
        Public Overloads Sub Remove(ByVal NomCalque As String)

            ' The name is removed from OrderDraw first, then from the dictionary, and the event is
            ' raised afterwards, so handlers see a consistent state.
            If Me.Contains(NomCalque.ToUpper) Then
                Dim Index As Integer = GetIndiceOrder(NomCalque.ToUpper)
                If Index > -1 Then
                    OrderDraw.RemoveAt(Index)
                End If
                Me.Dictionary.Remove(NomCalque.ToUpper)
                onRemoveCalque()
            End If

        End Sub

        '*** Teste si un calque existe dans le catalogue
        Public Overloads Function Contains(ByVal Key As String) As Boolean

            ' Unlike Item(String), Add and Remove, the key is not upper-cased here, so only an
            ' upper-cased name matches a stored key.
            Return Me.Dictionary.Contains(Key)

        End Function

        '*** Retourne le no d'index d'un calque par rapport à son ordre de dessin
        Public Function GetIndiceOrder(ByVal NomCalque As String) As Integer

            ' Linear search through the drawing order; returns the first position that matches, or
            ' -1.
            For i As Integer = 0 To OrderDraw.Count - 1
                If NomCalque = OrderDraw.Item(i) Then
                    Return i
                End If
            Next

            Return -1

        End Function

        '*** Changer l'ordre de dessin du calque à partir de son no
        Public Sub InsertOrder(ByVal Index As Integer, ByVal NomCalque As String)

            ' NomCalque must already be in OrderDraw, since each branch removes it at oldIndex. -1
            ' moves it to the front, an Index past the end moves it to the end, and an Index equal
            ' to its current place changes nothing. Example: [A,B,C,D], moving A to 2 gives
            ' [B,C,D] and then [B,C,A,D], so A ends at position 2.
            Dim oldIndex As Integer = GetIndiceOrder(NomCalque)
            If Index = -1 Then
                OrderDraw.RemoveAt(oldIndex)
                OrderDraw.Insert(0, NomCalque)
            ElseIf Index > OrderDraw.Count - 1 Then
                OrderDraw.RemoveAt(oldIndex)
                OrderDraw.Add(NomCalque)
            ElseIf oldIndex > Index Then
                OrderDraw.RemoveAt(oldIndex)
                OrderDraw.Insert(Index, NomCalque)
            ElseIf oldIndex < Index Then
                OrderDraw.RemoveAt(oldIndex)
                OrderDraw.Insert(Index, NomCalque)
            End If

        End Sub
        '*** Insérer avant le calque cible
        Public Sub InsertBefore(ByVal Index As Integer, ByVal NomCalque As String)

            ' Rebuilds the order, placing the name just before the entry that was at Index and
            ' dropping its old place. Example: [A,B,C,D] with InsertBefore(1,"D") gives [A,D,B,C].
            ' With Index at or past Count the name is never added, so it leaves the order.
            Dim NewOrder As New ArrayList
            For i As Integer = 0 To OrderDraw.Count - 1
                If i = Index Then
                    NewOrder.Add(NomCalque)
                End If
                If Not OrderDraw.Item(i) = NomCalque Then
                    NewOrder.Add(OrderDraw.Item(i))
                End If
            Next

            OrderDraw = NewOrder

        End Sub

        '*** Insérer après le calque cible
        Public Sub InsertAfter(ByVal Index As Integer, ByVal NomCalque As String)

            ' Like InsertBefore, but the name goes just after the entry at Index. Example:
            ' [A,B,C,D] with InsertAfter(1,"D") gives [A,B,D,C].
            Dim NewOrder As New ArrayList
            For i As Integer = 0 To OrderDraw.Count - 1
                If Not OrderDraw.Item(i) = NomCalque Then
                    NewOrder.Add(OrderDraw.Item(i))
                End If
                If i = Index Then
                    NewOrder.Add(NomCalque)
                End If
            Next

            OrderDraw = NewOrder

        End Sub

        '*** Dessiner l'ensemble des bmpdalessur le controle spécifié
        Public Sub DrawGROS(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer)

            Dim B As MyBMPCalque
            For i As Integer = 0 To OrderDraw.Count - 1
                ' OrderDraw.Item returns Object, so this calls the Item(Object) overload, which
                ' takes the String branch. Names with no layer are skipped.
                B = CType(Me.Item(OrderDraw.Item(i)), MyBMPCalque)
                If Not B Is Nothing Then
                    B.Draw(g, NumFile, L, T)
                End If
            Next

        End Sub

        '*** Dessiner l'ensemble des bmpdalessur le controle spécifié
        Public Sub DrawGROSMovable(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer)

            Dim B As MyBMPCalque
            For i As Integer = 0 To OrderDraw.Count - 1
                B = CType(Me.Item(OrderDraw.Item(i)), MyBMPCalque)
                If Not B Is Nothing Then
                    ' Same pass as DrawGROS, but only layers whose IsMovable is set are drawn,
                    ' still in drawing order.
                    If B.IsMovable Then
                        B.Draw(g, NumFile, L, T)
                    End If
                End If
            Next

        End Sub

        '*** Dimension des bmpdalessur le controle spécifié
        Public Shared Function GetNbLignes(ByVal Width As Integer, ByVal Height As Integer, _
                                           ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer

            ' Gives the number of tiles across Width. CInt rounds to the nearest integer, and the
            ' check adds one when that falls short, so the result is the ceiling of Width/DalleX.
            ' Example: 1000/800 = 1.25 becomes 1, and 800 < 1000 makes it 2; 1300/800 rounds to 2,
            ' which already covers the width.
            Dim nbX As Integer = CInt(Width / DalleX)
            Dim nbY As Integer = CInt(Height / DalleY)
            If DalleX * nbX < Width Then nbX += 1

            Return nbX

        End Function
        Public Shared Function GetNbColonnes(ByVal Width As Integer, ByVal Height As Integer, _
                                           ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer

            ' Same rounding as GetNbLignes, applied to Height and DalleY, giving the number of
            ' tile rows.
            Dim nbX As Integer = CInt(Width / DalleX)
            Dim nbY As Integer = CInt(Height / DalleY)
            If DalleY * nbY < Height Then nbY += 1
            Return nbY

        End Function

        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer, _
                                       ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer

            ' Columns times rows. Example: 1000×700 with 800×600 tiles gives 2×2 = 4.
            Dim nbX As Integer = CInt(Width / DalleX)
            Dim nbY As Integer = CInt(Height / DalleY)
            If DalleX * nbX < Width Then nbX += 1
            If DalleY * nbY < Height Then nbY += 1

            Return nbX * nbY

        End Function

        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer, _
                                              ByVal DalleX As Integer, ByVal DalleY As Integer) As Rectangle
            'Calcul des dimensions
            Dim nbX As Integer = CInt(Width / DalleX)
            ' k is 1-based and counts row by row. The row y is the ceiling of k/nbX, and x is the
            ' 1-based column within that row. Tiles on the right and bottom edges are cut down to
            ' what is left of the area. Example: 1000×700 with 800×600 tiles: k=2 gives
            ' (800,0,200,600) and k=3 gives (0,600,800,100).
            Dim nbY As Integer = CInt(Height / DalleY)

            If DalleX * nbX < Width Then nbX += 1
            If DalleY * nbY < Height Then nbY += 1

            '*** Calcul des lignes et colonnes
            Dim y As Integer = CInt(k / nbX)
            If y < k / nbX Then y += 1
            Dim x As Integer = k - (y - 1) * nbX

            '*** Calcul de la taille de chaque dalles
            Dim w As Integer = DalleX
            Dim h As Integer = DalleY
            If Height - (y - 1) * DalleY < DalleY Then h = Height - (y - 1) * DalleY
            If Width - (x - 1) * DalleX < DalleX Then w = Width - (x - 1) * DalleX

            Return New Rectangle((x - 1) * DalleX, (y - 1) * DalleY, w, h)


        End Function

        '*** Dimension des bmpdalles sur le controle spécifié
        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer) As Integer

            ' Same calculation as the four-argument overload, using the shared TailleDalleX and
            ' TailleDalleY.
            Dim nbX As Integer = CInt(Width / TailleDalleX)
            Dim nbY As Integer = CInt(Height / TailleDalleY)
            If TailleDalleX * nbX < Width Then nbX += 1
            If TailleDalleY * nbY < Height Then nbY += 1

            Return nbX * nbY

        End Function

        ''' <summary>
        ''' Same as the five-argument overload, using the shared default tile size.
        ''' </summary>
        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer) As Rectangle
            'Calcul des dimensions
            Dim nbX As Integer = CInt(Width / TailleDalleX)
            Dim nbY As Integer = CInt(Height / TailleDalleY)

            If TailleDalleX * nbX < Width Then nbX += 1
            If TailleDalleY * nbY < Height Then nbY += 1

            '*** Calcul des lignes et colonnes
            Dim y As Integer = CInt(k / nbX)
            If y < k / nbX Then y += 1
            Dim x As Integer = k - (y - 1) * nbX

            '*** Calcul de la taille de chaque dalles
            Dim w As Integer = TailleDalleX
            Dim h As Integer = TailleDalleY
            If Height - (y - 1) * TailleDalleY < TailleDalleY Then h = Height - (y - 1) * TailleDalleY
            If Width - (x - 1) * TailleDalleX < TailleDalleX Then w = Width - (x - 1) * TailleDalleX

            Return New Rectangle((x - 1) * TailleDalleX, (y - 1) * TailleDalleY, w, h)


        End Function

        ''' <summary>
        ''' Tiles are tested from k = 1 upward. The value returned is the k given to GetBoundsImage,
        ''' or -1 if no tested tile contains the point.
        ''' </summary>
        Public Shared Function GetIndexBounds(ByVal x As Integer, ByVal y As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer

            ' Rectangle.Contains includes the left and top edges and excludes the right and bottom
            ' ones, so a point on a shared border belongs to the tile to its right or below.
            ' Example: (800,0) in a 1000×700 area returns 2.
            Dim NBCadres As Integer = GetNbImages(Width, Height)
            Dim bnds As Rectangle
            For i As Integer = 1 To NBCadres
                bnds = GetBoundsImage(i, Width, Height)
                If bnds.Contains(x, y) Then
                    Return i
                End If
            Next
            Return -1


        End Function

        ''' <summary>
        ''' The returned IDs are 0-based (k-1), unlike the 1-based index from GetIndexBounds.
        ''' Rectangles that only touch along an edge do not count as intersecting. Example: Bounds
        ''' (700,0,200,100) in a 1000×700 area touches tiles 1 and 2, giving IDs 0 and 1.
        ''' </summary>
        Public Shared Function GetFileIDs(ByVal Width As Integer, ByVal Height As Integer, ByVal Bounds As Rectangle) As MyRowIDArray

            Dim IDs As New MyRowIDArray
            Dim NBCadres As Integer = GetNbImages(Width, Height)
            Dim bnds As Rectangle
            For i As Integer = 0 To NBCadres - 1
                bnds = GetBoundsImage(i + 1, Width, Height)
                If bnds.IntersectsWith(Bounds) Then
                    IDs.Add(i)
                End If
            Next

            Return IDs

        End Function

        '*** Créer un clone du catalogue
        Public Function Clone() As Object Implements System.ICloneable.Clone

            ' Each layer is cloned and added through Add, which sets its Nom from the upper-cased
            ' key and appends to OrderDraw in dictionary order. That list is then replaced by a
            ' copy of the source order. SetParent runs last because the new instance has no parent
            ' while the layers are added.
            Dim Calques As New MyBMPCalques
            Dim item As DictionaryEntry
            Dim e As IDictionaryEnumerator = Me.GetEnumerator()
            While e.MoveNext
                item = CType(e.Current, DictionaryEntry)
                Calques.Add(CType(item.Key, String), CType(CType(item.Value, MyBMPCalque).Clone, SELRAZO.Utilities.Tableaux.IBmpCalque))
            End While
            Calques.OrderDraw = CType(OrderDraw.Clone(), ArrayList)
            Calques.SetParent(oC)

            Return Calques

        End Function

        '*** Créer un clone du catalogue
        Public Function CloneWithFiles() As Object

            ' Same steps as Clone, but each layer is copied with its CloneWithFiles method.
            Dim Calques As New MyBMPCalques
            Dim item As DictionaryEntry
            Dim e As IDictionaryEnumerator = Me.GetEnumerator()
            While e.MoveNext
                item = CType(e.Current, DictionaryEntry)
                Calques.Add(CType(item.Key, String), CType(item.Value, MyBMPCalque).CloneWithFiles)
            End While
            Calques.OrderDraw = CType(OrderDraw.Clone(), ArrayList)
            Calques.SetParent(oC)

            Return Calques

        End Function

        '*** Nettoyer fichiers temporaires
        Public Sub EffaceImageTemporaires()

            ' Delegates to every layer; OrderDraw is not involved, so layers missing from the
            ' order are cleaned up as well.
            Dim item As DictionaryEntry
            Dim e As IDictionaryEnumerator = Me.GetEnumerator()
            While e.MoveNext
                item = CType(e.Current, DictionaryEntry)
                CType(item.Value, MyBMPCalque).EffaceImageTemporaires()
            End While

        End Sub

        '*** Libérer la mémoires de tous les calques et des dalles
        Public Sub Dispose() Implements System.IDisposable.Dispose

            ' Disposing only clears the collection, so the instance stays usable and new layers
            ' can be added afterwards.
            Me.Clear()

        End Sub
        ''' <summary>
        ''' Private implementation of IBmpListe.Dispose, so callers through either interface reach
        ''' the same cleanup.
        ''' </summary>
        Private Sub Dispose1() Implements IBmpListe.Dispose
            Me.Dispose()
        End Sub

        '*** Effacer le catalogue
        Public Overloads Sub Clear()

            ' Each layer is disposed before the dictionary and OrderDraw are emptied; no
            ' RemoveCalque event is raised. Because the method is declared Overloads rather than
            ' Overrides, a call through a DictionaryBase reference runs the base Clear, which
            ' neither disposes the layers nor empties OrderDraw.
            Dim item As DictionaryEntry
            Dim e As IDictionaryEnumerator = Me.GetEnumerator()
            While e.MoveNext
                item = CType(e.Current, DictionaryEntry)
                CType(item.Value, MyBMPCalque).Dispose()
            End While

            MyBase.Clear()
            OrderDraw.Clear()

        End Sub

        Private Sub onAddCalque()
            RaiseEvent AddCalque()
        End Sub

        Private Sub onRemoveCalque()
            RaiseEvent RemoveCalque()
        End Sub

#Region "Constructeur de la classe"

        '*** Constructeur de la classe
        Public Sub New()
            MyBase.New()

        End Sub

#End Region

#Region "Serialisation"

        '*** Constructeur de de sérialisation
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)

            Me.New()
            ' Restores the fields through the shared MySerialiseur helper; GetObjectData passes
            ' the same type and flags to GetValues.
            SELRAZO.Carte.Serialisation.MySerialiseur.SetValues(Me, info, GetType(MyBMPCalque), False, True)

        End Sub

        '*** Procedure de sérialisation
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData

            SELRAZO.Carte.Serialisation.MySerialiseur.GetValues(Me, info, GetType(MyBMPCalque), False, True)

        End Sub

#End Region

    End Class

End Namespace
