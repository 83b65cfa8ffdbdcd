' Keeps a set of bitmap layers keyed by upper-cased name, plus a separate OrderDraw list of those
' names that sets the order in which they are drawn, and offers shared helpers that cut a Width by
' Height image into a grid of tiles. Add and Remove keep the dictionary and OrderDraw in step and
' raise AddCalque or RemoveCalque afterwards, while the Insert methods only reorder OrderDraw.
' GetXML writes each layer's name, visibility, draw index and label, and SetXML reads those
' elements back onto layers that already exist. Drawing, cloning, clearing and SetParent each walk
' the layers and apply one step to every layer.
Imports System.Xml.XPath
Imports System.Xml
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.Serialization
Imports SELRAZO.Utilities
Imports SELRAZO.Config
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Carte.Serialisation

Namespace Couches.Traces

    ''' -----------------------------------------------------------------------------
    ''' Project	 : SELRAZO.Carte
    ''' Class	 : Couches.Traces.MyBMPCalques
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Classe fille de DictionaryBase - gère des couches
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    ''' -----------------------------------------------------------------------------
    <Serializable()> _
     Public Class MyBMPCalques
        Inherits DictionaryBase
        Implements ICloneable
        Implements IDisposable
        Implements ISerializable
        Implements IBmpListe

        ''' <summary>
        ''' Default tile width used by the overloads of GetNbImages and GetBoundsImage that take no
        ''' tile size; being public and shared, a change here applies to every caller in the
        ''' process.
        ''' </summary>
        Public Shared TailleDalleX As Integer = 800
        ''' <summary>
        ''' Default tile height, paired with TailleDalleX; for example a 1900 by 1300 image with 800
        ''' by 600 tiles gives a 3 by 3 grid.
        ''' </summary>
        Public Shared TailleDalleY As Integer = 600


        Public Sub New()
        End Sub

#Region " IBmpListe "

        Public Event AddCalque() Implements IBmpListe.AddCalque
        Public Event RemoveCalque() Implements IBmpListe.RemoveCalque
        ''' <summary>
        ''' Builds the XML by string concatenation, indenting the Calques element by niveau tabs and
        ''' its children by one more. Dictionary enumeration order is not draw order, so each
        ''' layer's draw position is written explicitly in Indice.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim s As String = ""
            Dim tabs As String = ""
            Dim tabsplus As String = ""
            For i As Integer = 1 To niveau
                tabs &= vbTab
            Next
            tabsplus = tabs & vbTab
            ' The declaration is written only when the fragment is the start of a document, so the
            ' output can also be embedded in a larger XML string.
            If IsHeader Then s = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf
            s &= tabs & "<Calques>" & vbCrLf
            Dim c As MyBMPCalque
            Dim de As DictionaryEntry
            Dim IndexOrder As Integer
            For Each de In Me
                c = CType(de.Value, MyBMPCalque)
                ' The key is already upper-cased, which is the form stored in OrderDraw, so the
                ' lookup matches; a layer missing from OrderDraw is written with Indice -1.
                IndexOrder = GetIndiceOrder(CStr(de.Key))
                ' The name goes into an attribute, so it is escaped; SetXML upper-cases this
                ' attribute to find the layer again.
                s &= tabsplus & "<Calque Nom='" & System.Security.SecurityElement.Escape(c.Nom) & "'>" & vbCrLf
                s &= tabsplus & vbTab & "<Visible>" & c.IsVisible.ToString & "</Visible>" & vbCrLf
                s &= tabsplus & vbTab & "<Indice>" & IndexOrder.ToString & "</Indice>" & vbCrLf
                s &= tabsplus & vbTab & "<Label>" & MyXML.GetXMLString(c.Label) & "</Label>" & vbCrLf
                s &= tabsplus & "</Calque>" & vbCrLf
            Next
            s &= tabs & "</Calques>" & vbCrLf
            Return s
        End Function
        ''' <summary>
        ''' Expects an iterator over Calque elements as written by GetXML. Names that match no
        ''' existing layer are skipped, so this never adds layers. Boolean.Parse and Integer.Parse
        ''' throw on text they cannot read.
        ''' </summary>
        Public Sub SetXML(ByVal It As XPathNodeIterator)
            Dim Nom As String
            Dim c As MyBMPCalque
            Dim It2 As XPathNodeIterator
            Dim n As XPathNavigator
            While It.MoveNext
                n = It.Current
                Nom = n.GetAttribute("Nom", "").ToUpper()
                If Me.Contains(Nom) Then
                    c = CType(Me(Nom), MyBMPCalque)
                    It2 = n.Select("Label")
                    If It2.MoveNext Then
                        c.Label = It2.Current.Value
                    End If
                    It2 = n.Select("Visible")
                    If It2.MoveNext Then
                        c.IsVisible = Boolean.Parse(It2.Current.Value)
                    End If
                    It2 = n.Select("Indice")
                    If It2.MoveNext Then
                        Dim Index As Integer = Integer.Parse(It2.Current.Value)
                        ' The slot is overwritten in place, without moving the name from its
                        ' previous slot; a full set of Indice values, as GetXML writes them,
                        ' rebuilds the whole order.
                        If Index < Me.OrderDraw.Count Then
                            Me.OrderDraw(Index) = Nom
                        End If
                    End If
                End If
            End While
        End Sub
#End Region

        'Properties 
        ''' <summary>
        ''' Stocke l'ordre de dessin des calques
        ''' </summary>
        ''' <remarks>Stocke les NomCalque de façon à pouvoir
        ''' retrouver l'indice
        ''' </remarks>
        <NonSerialized()> Private mOrderDraw As New ArrayList
        ''' <summary>
        ''' Holds upper-cased layer names; position 0 is drawn first, so later names are painted
        ''' over it. The indexer by Integer and all drawing go through this list.
        ''' </summary>
        Public Property OrderDraw() As ArrayList
            Get
                Return mOrderDraw
            End Get
            Set(ByVal Value As ArrayList)
                mOrderDraw = Value
            End Set
        End Property

        ''' <summary>
        ''' Upper-cases the name to match the stored keys and returns Nothing instead of throwing
        ''' when no layer has that name.
        ''' </summary>
        Default Public Property Item(ByVal NomCalque As String) As IBmpCalque Implements IBmpListe.Item
            Get
                If Me.Dictionary.Contains(NomCalque.ToUpper) Then
                    Return CType(Me.Dictionary(NomCalque.ToUpper), IBmpCalque)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IBmpCalque)

            End Set
        End Property

        ''' <summary>
        ''' Index is a position in draw order, not in the dictionary; the name found at that
        ''' position is then used as the key.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As IBmpCalque Implements IBmpListe.Item
            Get
                If Me.Dictionary.Contains(OrderDraw(Index)) Then
                    Return CType(Me.Dictionary(OrderDraw(Index)), IBmpCalque)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IBmpCalque)

            End Set
        End Property

        ''' <summary>
        ''' Dispatches on the runtime type, so a boxed Integer is treated as a draw position and a
        ''' String as a name; any other type gives Nothing.
        ''' </summary>
        Default Public Property Item(ByVal ParentObject As Object) As IBmpCalque Implements IBmpListe.Item
            Get
                If TypeOf ParentObject Is Integer Then
                    Return Item(CInt(ParentObject))
                ElseIf TypeOf ParentObject Is String Then
                    Return Item(CStr(ParentObject))
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IBmpCalque)
                If TypeOf ParentObject Is Integer Then
                    Me.Item(CInt(ParentObject)) = Value
                ElseIf TypeOf ParentObject Is String Then
                    Me.Item(CStr(ParentObject)) = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Stores the owner and copies it to every layer present now; Add gives the same owner to
        ''' layers added later, so the owner should be set before or after filling, with the same
        ''' result.
        ''' </summary>
        Public Sub SetParent(ByVal Cs As Object)
            oC = CType(Cs, MyCarteGPS)
            Dim c As MyBMPCalque
            Dim de As DictionaryEntry
            For Each de In Me
                c = CType(de.Value, MyBMPCalque)
                c.oC = oC
            Next
        End Sub

        'Methods 
        ''' <summary>
        ''' Ajouter un calque
        ''' </summary>
        ''' <param name="NomCalque"></param>
        ''' <param name="B"></param>
        ''' <remarks></remarks>
        Public Sub Add(ByVal NomCalque As String, ByVal B As IBmpCalque) Implements IBmpListe.Add
            ' A name already present as a key, compared without regard to case, is ignored and
            ' AddCalque is not raised.
            If Not Contains(NomCalque) Then
                ' Appending puts the new layer last in draw order, so it is drawn above all
                ' existing layers.
                OrderDraw.Add(NomCalque.ToUpper())
                ' The layer keeps the name as passed, while the key and the OrderDraw entry are
                ' upper-cased.
                B.Nom = NomCalque
                ' The cast means B must be a MyBMPCalque, otherwise an InvalidCastException is
                ' thrown before anything is added to the dictionary.
                CType(B, MyBMPCalque).oC = oC
                Me.Dictionary.Add(NomCalque.ToUpper, B)
                Me.onAddCalque()
            End If
        End Sub

        ''' <summary>
        ''' Enlever un calque
        ''' </summary>
        ''' <param name="NomCalque"></param>
        ''' <remarks></remarks>
        Public Sub Remove(ByVal NomCalque As String) Implements IBmpListe.Remove
            If Me.Contains(NomCalque) Then
                ' OrderDraw holds upper-cased names, so the upper-cased form is needed for
                ' GetIndiceOrder to find it.
                Dim i As Integer = GetIndiceOrder(NomCalque.ToUpper())
                If i > -1 Then OrderDraw.RemoveAt(i)
                Me.Dictionary.Remove(NomCalque.ToUpper())
                ' The event is raised only after the layer has left both the order and the
                ' dictionary.
                Me.onRemoveCalque()
            End If
        End Sub

        ''' <summary>
        ''' Vérifie si le nom du calque existe
        ''' </summary>
        ''' <param name="Key"></param>
        ''' <remarks></remarks>
        Public Function Contains(ByVal Key As String) As Boolean Implements IBmpListe.Contains
            ' Stored keys are upper-cased, so the key is upper-cased before the lookup.
            Return Me.Dictionary.Contains(Key.ToUpper())
        End Function

        ''' <summary>
        ''' Retourne l'indice de dessin
        ''' </summary>
        ''' <remarks></remarks>
        Public Function GetIndiceOrder(ByVal NomCalque As String) As Integer
            ' Linear scan returning the first match; callers pass the upper-cased name, since that
            ' is the form stored in OrderDraw.
            For Index As Integer = 0 To OrderDraw.Count - 1
                If NomCalque = OrderDraw(Index) Then Return Index
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Moves an existing name so it sits just before the entry currently at Index; -1 moves it
        ''' to the front and any Index past the end moves it to the end. With [A,B,C,D], moving A to
        ''' 2 gives [B,A,C,D], because removing A shifts C down, hence the Index - 1. Moving D to 1
        ''' gives [A,D,B,C]. The name must already be in OrderDraw, since RemoveAt(-1) throws.
        ''' </summary>
        Public Sub InsertOrder(ByVal Index As Integer, ByVal NomCalque As String)
            Dim IndiceOrder As Integer = GetIndiceOrder(NomCalque)
            If Index = -1 Then
                OrderDraw.RemoveAt(IndiceOrder)
                OrderDraw.Insert(0, NomCalque)
            ElseIf Index > OrderDraw.Count - 1 Then
                OrderDraw.RemoveAt(IndiceOrder)
                OrderDraw.Add(NomCalque)
            ElseIf IndiceOrder > Index Then
                OrderDraw.RemoveAt(IndiceOrder)
                OrderDraw.Insert(Index, NomCalque)
            ElseIf IndiceOrder < Index Then
                OrderDraw.RemoveAt(IndiceOrder)
                OrderDraw.Insert(Index - 1, NomCalque)
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the list, putting the name before the entry originally at Index and dropping
        ''' its old position. With [A,B,C,D], InsertBefore(1, "D") gives [A,D,B,C]. If Index is not
        ''' within 0 to Count - 1, the name is dropped and not added back.
        ''' </summary>
        Public Sub InsertBefore(ByVal Index As Integer, ByVal NomCalque As String)
            Dim _OrderDraw As New ArrayList
            For i As Integer = 0 To OrderDraw.Count - 1
                If i = Index Then
                    _OrderDraw.Add(NomCalque)
                End If
                If Not OrderDraw(i) = NomCalque Then _OrderDraw.Add(OrderDraw(i))
            Next
            OrderDraw = _OrderDraw
        End Sub

        ''' <summary>
        ''' Same rebuild as InsertBefore, but the name goes after the entry originally at Index.
        ''' With [A,B,C,D], InsertAfter(2, "A") gives [B,C,A,D]. Both methods assign a new list, so
        ''' a reference to the old OrderDraw taken earlier no longer sees the order.
        ''' </summary>
        Public Sub InsertAfter(ByVal Index As Integer, ByVal NomCalque As String)
            Dim _OrderDraw As New ArrayList
            For i As Integer = 0 To OrderDraw.Count - 1
                If Not OrderDraw(i) = NomCalque Then _OrderDraw.Add(OrderDraw(i))
                If i = Index Then
                    _OrderDraw.Add(NomCalque)
                End If
            Next
            OrderDraw = _OrderDraw
        End Sub

        ''' <summary>
        ''' Dessiner les images
        ''' </summary>
        ''' <param name="g"></param>
        ''' <remarks>Dessine les calques dans l'ordre de dessin</remarks>
        Public Sub DrawGROS(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer)
            ' Draws in OrderDraw order so that later layers cover earlier ones; names with no
            ' matching layer are skipped. NumFile, L and T are passed unchanged to each layer.
            Dim c As MyBMPCalque
            For i As Integer = 0 To OrderDraw.Count - 1
                c = CType(Me(OrderDraw(i)), MyBMPCalque)
                If Not c Is Nothing Then
                    c.Draw(g, NumFile, L, T)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Same pass as DrawGROS, limited to layers flagged IsMovable.
        ''' </summary>
        Public Sub DrawGROSMovable(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer)
            Dim c As MyBMPCalque
            For i As Integer = 0 To OrderDraw.Count - 1
                c = CType(Me(OrderDraw(i)), MyBMPCalque)
                If Not c Is Nothing Then
                    If c.IsMovable Then
                        c.Draw(g, NumFile, L, T)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Recupère le nombre de lignes
        ''' </summary>
        ''' <param name="Width"></param>
        ''' <param name="Height"></param>
        ''' <param name="DalleX"></param>
        ''' <param name="DalleY"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetNbLignes(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            ' Returns the count of tiles across Width. CInt rounds to the nearest value, so the
            ' check below adds one tile whenever rounding left part of Width uncovered. For Width
            ' 1900 and DalleX 800, 2.375 rounds to 2 and 1600 < 1900 gives 3; for 2100, 2.625
            ' rounds to 3 and no tile is added.
            Dim nbC As Integer = CInt(Width / DalleX)
            Dim nbL As Integer = CInt(Height / DalleY)
            If DalleX * nbC < Width Then nbC += 1
            Return nbC
        End Function

        ''' <summary>
        ''' Recupère le nombre de colonnes
        ''' </summary>
        ''' <param name="Width"></param>
        ''' <param name="Height"></param>
        ''' <param name="DalleX"></param>
        ''' <param name="DalleY"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetNbColonnes(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            ' Returns the count of tiles down Height, by the same rounding correction: Height 1300
            ' with DalleY 600 rounds 2.17 to 2, and 1200 < 1300 gives 3.
            Dim nbC As Integer = CInt(Width / DalleX)
            Dim nbL As Integer = CInt(Height / DalleY)
            If DalleY * nbL < Height Then nbL += 1
            Return nbL
        End Function

        ''' <summary>
        ''' Tile count across times tile count down; 1900 by 1300 with 800 by 600 tiles gives 3
        ''' times 3 = 9.
        ''' </summary>
        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            Dim nbC As Integer = CInt(Width / DalleX)
            Dim nbL As Integer = CInt(Height / DalleY)
            If DalleX * nbC < Width Then nbC += 1
            If DalleY * nbL < Height Then nbL += 1
            Return nbC * nbL
        End Function

        ''' <summary>
        ''' k is 1-based and runs row by row. j becomes the 1-based row, as the ceiling of k / nbC,
        ''' and i the 1-based column; tiles in the last row or column are cut to what remains of the
        ''' image. For 1900 by 1300 with 800 by 600 tiles and k = 6: nbC = 3, j = 2, i = 3, giving
        ''' the rectangle (1600, 600, 300, 600).
        ''' </summary>
        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Rectangle
            'Renvoie les dimensions de l'image d'indice k
            Dim i As Integer
            Dim j As Integer
            Dim nbC As Integer = CInt(Width / DalleX)
            Dim nbL As Integer = CInt(Height / DalleY)
            If DalleX * nbC < Width Then nbC += 1
            If DalleY * nbL < Height Then nbL += 1
            ' CInt may round either way, so the test below raises j when it rounded down; for k =
            ' 10 and nbC = 4, 2.5 rounds to 2 and is raised to 3.
            j = CInt(k / nbC)
            If j < k / nbC Then
                j += 1
            End If
            i = k - (j - 1) * nbC
            Dim DX As Integer = DalleX
            Dim DY As Integer = DalleY

            If Height - (j - 1) * DalleY < DalleY Then DY = Height - (j - 1) * DalleY
            If Width - (i - 1) * DalleX < DalleX Then DX = Width - (i - 1) * DalleX

            Return New Rectangle((i - 1) * DalleX, (j - 1) * DalleY, DX, DY)

        End Function

        ''' <summary>
        ''' Same as the four-argument GetNbImages, using the shared TailleDalleX and TailleDalleY.
        ''' </summary>
        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer) As Integer
            Dim nbC As Integer = CInt(Width / TailleDalleX)
            Dim nbL As Integer = CInt(Height / TailleDalleY)
            If MyBMPCalques.TailleDalleX * nbC < Width Then nbC += 1
            If MyBMPCalques.TailleDalleY * nbL < Height Then nbL += 1
            Return nbC * nbL
        End Function

        ''' <summary>
        ''' Same as the five-argument GetBoundsImage, using the shared tile size; k is still
        ''' 1-based.
        ''' </summary>
        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer) As Rectangle
            'Renvoie les dimensions de l'image d'indice k
            Dim i As Integer
            Dim j As Integer
            Dim nbC As Integer = CInt(Width / MyBMPCalques.TailleDalleX)
            Dim nbL As Integer = CInt(Height / MyBMPCalques.TailleDalleY)
            If MyBMPCalques.TailleDalleX * nbC < Width Then nbC += 1
            If MyBMPCalques.TailleDalleY * nbL < Height Then nbL += 1
            j = CInt(k / nbC)
            If j < k / nbC Then
                j += 1
            End If
            i = k - (j - 1) * nbC
            Dim DX As Integer = MyBMPCalques.TailleDalleX
            Dim DY As Integer = MyBMPCalques.TailleDalleY

            If Height - (j - 1) * MyBMPCalques.TailleDalleY < MyBMPCalques.TailleDalleY Then DY = Height - (j - 1) * MyBMPCalques.TailleDalleY
            If Width - (i - 1) * MyBMPCalques.TailleDalleX < MyBMPCalques.TailleDalleX Then DX = Width - (i - 1) * MyBMPCalques.TailleDalleX

            Return New Rectangle((i - 1) * MyBMPCalques.TailleDalleX, (j - 1) * MyBMPCalques.TailleDalleY, DX, DY)

        End Function

        ''' <summary>
        ''' Returns the 0-based index of the tile holding the point, or -1 when the point lies
        ''' outside the image. GetBoundsImage is 1-based, hence i + 1. Rectangle.Contains excludes
        ''' the right and bottom edges, so a point on a shared edge belongs to the next tile.
        ''' </summary>
        Public Shared Function GetIndexBounds(ByVal x As Integer, ByVal y As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
            Dim nb As Integer = GetNbImages(Width, Height)
            Dim R As Rectangle
            For i As Integer = 0 To nb - 1
                R = GetBoundsImage(i + 1, Width, Height)
                If R.Contains(x, y) Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Collects the 0-based indices of the tiles that overlap Bounds, scanning every tile.
        ''' Rectangle.IntersectsWith uses strict comparisons, so a tile that only touches Bounds
        ''' along an edge is not included.
        ''' </summary>
        Public Shared Function GetFileIDs(ByVal Width As Integer, ByVal Height As Integer, ByVal Bounds As Rectangle) As Index.MyRowIDArray
            'Renvoie les indices des images intersectant Bounds
            Dim R As Rectangle
            Dim ArrayIDs As New Index.MyRowIDArray
            Dim Nb As Integer
            Nb = GetNbImages(Width, Height)
            For i As Integer = 0 To Nb - 1
                R = GetBoundsImage(i + 1, Width, Height)
                If R.IntersectsWith(Bounds) Then
                    ArrayIDs.Add(i)
                End If
            Next
            Return ArrayIDs
        End Function


        ''' <summary>
        ''' Clone d'un object
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Utilisé intensivement dans les traces</remarks>
        Public Function Clone() As Object Implements ICloneable.Clone
            ' Each layer is cloned and added through Add, which appends to OrderDraw in dictionary
            ' order; that order is then replaced by a copy of this instance's OrderDraw.
            Dim c As New MyBMPCalques
            Dim de As DictionaryEntry
            For Each de In Me
                c.Add(CStr(de.Key), CType(CType(de.Value, MyBMPCalque).Clone(), IBmpCalque))
            Next
            c.OrderDraw = CType(OrderDraw.Clone(), ArrayList)
            ' Gives the clone and each of its cloned layers the same owner as this instance.
            c.SetParent(oC)
            Return c
        End Function

        ''' <summary>
        ''' Mirrors Clone, but copies each layer with its CloneWithFiles method instead of Clone.
        ''' </summary>
        Public Function CloneWithFiles() As Object
            Dim c As New MyBMPCalques
            Dim de As DictionaryEntry
            For Each de In Me
                c.Add(CStr(de.Key), CType(de.Value, MyBMPCalque).CloneWithFiles())
            Next
            c.OrderDraw = CType(OrderDraw.Clone(), ArrayList)
            c.SetParent(oC)
            Return c
        End Function

        ''' <summary>
        ''' Delegates to every layer; the collection itself keeps no temporary images.
        ''' </summary>
        Public Sub EffaceImageTemporaires()
            Dim de As DictionaryEntry
            For Each de In Me
                CType(de.Value, MyBMPCalque).EffaceImageTemporaires()
            Next
        End Sub

        ''' <summary>
        ''' Disposer les images
        ''' </summary>
        ''' <remarks>Obligatoire quand plus utilisé</remarks>
        Public Sub Dispose() Implements IDisposable.Dispose, IBmpListe.Dispose
            ' Clear disposes every layer, so a layer still held elsewhere must not be used after
            ' Dispose.
            Me.Clear()
        End Sub

        ''' <summary>
        ''' Shadows rather than overrides, so this version runs only through a MyBMPCalques
        ''' reference; calling Clear through a DictionaryBase reference skips disposing the layers
        ''' and leaves OrderDraw unchanged.
        ''' </summary>
        Public Shadows Sub Clear()
            Dim de As DictionaryEntry
            For Each de In Me
                ' Layers are disposed while still enumerated, before the dictionary is emptied,
                ' because the base Clear drops the references.
                CType(de.Value, MyBMPCalque).Dispose()
            Next
            MyBase.Clear()
            ' OrderDraw is emptied too, so it never names layers that are gone.
            OrderDraw.Clear()
        End Sub

#Region " Custum Ev "

        ''' <summary>
        ''' Raised with no arguments, after the layer is in both the dictionary and OrderDraw.
        ''' </summary>
        Private Sub onAddCalque()
            RaiseEvent AddCalque()
        End Sub

        Private Sub onRemoveCalque()
            RaiseEvent RemoveCalque()
        End Sub

#End Region

#Region " Serialisation "
        ''' <summary>
        ''' Deserialization constructor called by the formatter. Default construction runs first so
        ''' OrderDraw exists before the helper fills the instance.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyBMPCalque), False, True)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, _
        ByVal context As StreamingContext) _
        Implements ISerializable.GetObjectData
            ' Must use the same type and flags as the deserialization constructor so that the
            ' stored values can be read back.
            MySerialiseur.GetValues(Me, info, GetType(MyBMPCalque), False, True)
        End Sub
#End Region

    End Class

End Namespace
