' Keeps a set of bitmap layers keyed by their upper-cased name, alongside OrderDraw, a list of the
' same keys that fixes the order in which the layers are painted, with the last entry painted on
' top. Add and Remove keep the hashtable and OrderDraw in step and then raise AddCalque or
' RemoveCalque, while the Insert methods only reorder OrderDraw. GetXML and SetXML save and
' restore each layer's visibility, label and position. The drawing methods walk OrderDraw and hand
' painting to each layer. Shared helpers split a Width by Height image into a grid of tiles, by
' default 800 by 600, numbered row by row, and map points or rectangles to tile numbers.
Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports Microsoft.VisualBasic

Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Carte.Serialisation

Namespace Couches.Traces

    ''' <summary>
    ''' 27/05/2009
    ''' Le fait de mettre la list des noms de calques dans ordedraw ne semble pas acceptable et serializable pour le moment!
    ''' (à voir si l'on ne pourrait pas reserializer l'instance de ordredraw en enregistrant éventuellement l'index de l'instance Items dans une variable)
    ''' pour le plus court, j'ai abandonné la possibilité d'inverser l'ordre de des calques
    ''' Actuellement ordredraw est à utiliser en lecture seulement (obligatoire pour être sérialisable)
    ''' et les modifications doivent s'effectuer sur la propriété item(NomCalque) pour activer le dessin d'overlay et la persistance de l'ordre de dessin (si dynamique) des calques
    ''' 27/11/2012
    ''' déprécier tout ce qui concerne la sérialisation!!!!
    ''' </summary>
    ''' <remarks></remarks>
    <System.Serializable()> Partial Public Class MyBMPCalques
        Inherits DictionaryBase
        Implements ICloneable, IDisposable, ISerializable, IBmpListe

        ''' <summary>
        ''' Default tile size used by the two-argument GetNbImages and GetBoundsImage and by the
        ''' helpers built on them; being shared and writable, a change here affects every later tile
        ''' computation in the process.
        ''' </summary>
        Public Shared TailleDalleX As Integer = 800
        Public Shared TailleDalleY As Integer = 600

        Public Sub New()
        End Sub

        ' -----------------------------------------------------------------
        '     Ajout de l'event AddCalqueEvent et RemoveCalqueEvent (version 3.0.31)
        '     (ajouts d'une réference croisée sur l'instance Overlay et Calques pour activer le Zoom total)
        ' -----------------------------------------------------------------
        Public Event AddCalque() Implements IBmpListe.AddCalque
        Public Event RemoveCalque() Implements IBmpListe.RemoveCalque

        ' -----------------------------------------------------------------
        '     OrderDraw, pour connaitre l'ordre de dessin
        ' -----------------------------------------------------------------
        Private mOrderDraw As New List(Of String)
        ''' <summary>
        ''' Map owner, kept out of serialization; Add copies it into each new layer and SetParent
        ''' pushes a new value to the layers already present, so the collection and its layers keep
        ''' the same owner.
        ''' </summary>
        <NonSerialized()> Public oC As MyCarteGPS
        ''' <summary>
        ''' Holds the same upper-cased keys as the hashtable, one per layer, in painting order.
        ''' Editing the list directly raises no event and leaves the hashtable untouched. The setter
        ''' swaps the whole list, which InsertBefore and InsertAfter rely on, so a reference taken
        ''' before such a call keeps seeing the old order.
        ''' </summary>
        Public Property OrderDraw() As List(Of String) Implements Selrazo.Utilities.Tableaux.IBmpListe.OrderDraw
            Get
                Return mOrderDraw
            End Get
            Set(ByVal value As List(Of String))
                mOrderDraw = value
            End Set
        End Property

        ' -----------------------------------------------------------------
        '     GetXML
        ' -----------------------------------------------------------------
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            ' Builds the text by concatenation: ss indents the Calques element by niveau tabs and
            ' sss indents each Calque one tab deeper. Only names in OrderDraw that still map to a
            ' layer are written, and Indice records the position in OrderDraw, so with order
            ' [ROUTES, VILLES] the second layer gets Indice 1.
            Dim s As String = ""
            Dim ss As String
            Dim sss As String
            ss = ""
            sss = ""
            For i As Integer = 1 To niveau
                ss &= vbTab
            Next
            sss = ss & vbTab

            If IsHeader Then
                s = "<?xml version='1.0' encoding='UTF-8'?>" & vbNewLine & vbNewLine
            End If
            s &= ss & "<Calques>" & vbNewLine

            Dim c As MyBMPCalque
            Dim ic As Integer
            Dim k As String
            For ic = 0 To Me.OrderDraw.Count - 1
                k = OrderDraw(ic)
                c = CType(Me(k), MyBMPCalque)
                If Not c Is Nothing Then
                    ' The stored Nom keeps the caller's casing; SetXML upper-cases it on read, so
                    ' that casing does not affect matching.
                    s &= sss & "<Calque Nom='" & System.Security.SecurityElement.Escape(c.Nom) & "'>" & vbNewLine
                    s &= sss & vbTab & "<Visible>" & c.IsVisible.ToString & "</Visible>" & vbNewLine
                    s &= sss & vbTab & "<Indice>" & ic.ToString & "</Indice>" & vbNewLine
                    s &= sss & vbTab & "<Label>" & MyXML.GetXMLString(c.Label) & "</Label>" & vbNewLine
                    s &= sss & "</Calque>" & vbNewLine
                End If
            Next

            s &= ss & "</Calques>" & vbNewLine

            Return s
        End Function

        ''' <summary>
        ''' Reads the Calque nodes written by GetXML; It must iterate those elements, since Nom is
        ''' read as their attribute and Label, Visible and Indice as child elements. Each value
        ''' found overwrites the layer's current one, and a missing child leaves it unchanged.
        ''' Visible and Indice go through Parse, so text that is not a Boolean or an integer raises
        ''' FormatException.
        ''' </summary>
        Public Sub SetXML(ByVal It As Xml.XPath.XPathNodeIterator)
            Dim NomCalque As String
            Dim Indice As Integer
            Dim c As MyBMPCalque
            Dim It1 As Xml.XPath.XPathNodeIterator
            While It.MoveNext
                NomCalque = It.Current.GetAttribute("Nom", "").ToUpper
                ' Unmatched names are skipped.
                If Me.Contains(NomCalque) Then
                    c = CType(Me(NomCalque), MyBMPCalque)
                    It1 = It.Current.Select("Label")
                    If It1.MoveNext Then
                        c.Label = It1.Current.Value
                    End If
                    It1 = It.Current.Select("Visible")
                    If It1.MoveNext Then
                        c.IsVisible = Boolean.Parse(It1.Current.Value)
                    End If
                    It1 = It.Current.Select("Indice")
                    If It1.MoveNext Then
                        Indice = Integer.Parse(It1.Current.Value)
                        ' Only slot Indice is overwritten; the name's earlier slot is left as it
                        ' was, and an Indice at or beyond the current count is ignored.
                        If Indice < Me.OrderDraw.Count Then
                            Me.OrderDraw(Indice) = NomCalque
                        End If
                    End If
                End If
            End While
        End Sub

        ' -----------------------------------------------------------------
        '     item(NomCalque) as IBmpCalque
        ' -----------------------------------------------------------------
        Default Public Property Item(ByVal NomCalque As String) As IBmpCalque Implements Selrazo.Utilities.Tableaux.IBmpListe.Item
            Get
                ' The key is upper-cased here, so lookups ignore the caller's casing; an unknown
                ' name yields Nothing rather than an exception.
                If Dictionary.Contains(NomCalque.ToUpper) Then
                    Return CType(Dictionary.Item(NomCalque.ToUpper), IBmpCalque)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IBmpCalque)
            End Set
        End Property

        ' -----------------------------------------------------------------
        '     item(Index) as IBmpCalque
        ' -----------------------------------------------------------------
        Default Public Property Item(ByVal Index As Integer) As IBmpCalque Implements Selrazo.Utilities.Tableaux.IBmpListe.Item
            Get
                ' Index is a position in OrderDraw, not in the hashtable, so Me(0) is the first
                ' layer painted. An Index outside OrderDraw raises ArgumentOutOfRangeException
                ' from the list, while a name with no layer yields Nothing.
                If Dictionary.Contains(OrderDraw.Item(Index)) Then
                    Return CType(Dictionary.Item(OrderDraw.Item(Index)), IBmpCalque)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As IBmpCalque)
            End Set
        End Property

        ' ------------------------------------------------------------------------------------------
        '     Item(ParentObject as Object)
        '
        ' pour obtenir la même fonctionalité que le DataGridView de VB2008 sans recoder toutes les boucles
        ' d'un objet BoundingSource attendant une collection de type IList(Of Types)
        '
        ' ------------------------------------------------------------------------------------------
        '     27/11/2012
        ' ------------------------------------------------------------------------------------------
        Default Public Property Item(ByVal ParentObject As Object) As IBmpCalque Implements Selrazo.Utilities.Tableaux.IBmpListe.Item
            Get
                ' Dispatches on the runtime type of ParentObject: a boxed Integer goes to the
                ' positional overload, a String to the name overload, and anything else, including
                ' Nothing, gives Nothing.
                If TypeOf ParentObject Is Integer Then
                    Return Me(CInt(ParentObject))
                ElseIf TypeOf ParentObject Is String Then
                    Return Me(CStr(ParentObject))
                End If
                Return Nothing
            End Get
            Set(ByVal Value As IBmpCalque)
                If TypeOf ParentObject Is Integer Then
                    Me(CInt(ParentObject)) = Value
                ElseIf TypeOf ParentObject Is String Then
                    Me(CStr(ParentObject)) = Value
                End If
            End Set
        End Property

        ' -----------------------------------------------------------------
        '     setParent
        ' -----------------------------------------------------------------
        Public Sub SetParent(ByVal Cs As Object) Implements IBmpListe.SetParent
            ' The cast needs Cs to be a MyCarteGPS or Nothing; the owner is then written into
            ' every layer currently held.
            oC = CType(Cs, MyCarteGPS)
            Dim NC As DictionaryEntry
            Dim C As MyBMPCalque
            Dim myEnum As IDictionaryEnumerator = Me.GetEnumerator()
            While myEnum.MoveNext
                NC = myEnum.Current
                C = CType(NC.Value, MyBMPCalque)
                C.oC = oC
            End While
        End Sub

        ' -----------------------------------------------------------------
        '     Add
        ' -----------------------------------------------------------------
        Public Sub Add(ByVal NomCalque As String, ByVal B As IBmpCalque) Implements IBmpListe.Add
            ' The key and the OrderDraw entry are upper-cased, while B.Nom keeps the caller's
            ' casing. An existing name is ignored without raising AddCalque.
            If Not Me.Contains(NomCalque.ToUpper) Then
                ' Appending to the end of OrderDraw makes a new layer paint above every earlier
                ' one.
                Me.OrderDraw.Add(NomCalque.ToUpper)
                B.Nom = NomCalque
                ' B must be a MyBMPCalque for this cast to succeed.
                CType(B, MyBMPCalque).oC = oC
                Dictionary.Add(NomCalque.ToUpper, B)
                ' Raised only once both the hashtable and OrderDraw hold the layer, so handlers
                ' can already reach it by name or by position.
                onAddCalque()
            End If
        End Sub

        ' -----------------------------------------------------------------
        '     Remove
        ' -----------------------------------------------------------------
        Public Sub Remove(ByVal NomCalque As String) Implements IBmpListe.Remove
            If Me.Contains(NomCalque.ToUpper) Then
                ' The OrderDraw slot and the hashtable entry are both gone before RemoveCalque is
                ' raised; the layer itself is not disposed here, unlike in Clear.
                Dim I As Integer = Me.GetIndiceOrder(NomCalque.ToUpper)
                If I > -1 Then
                    Me.OrderDraw.RemoveAt(I)
                End If
                Me.Dictionary.Remove(NomCalque.ToUpper)
                onRemoveCalque()
            End If
        End Sub

        ' -----------------------------------------------------------------
        '     Contains
        ' -----------------------------------------------------------------
        Public Function Contains(ByVal Key As String) As Boolean Implements Selrazo.Utilities.Tableaux.IBmpListe.Contains
            ' The key is passed unchanged to a case-sensitive hashtable, so callers must
            ' upper-case it themselves, as Add, Remove and SetXML do, or a stored layer will not
            ' be found.
            Return Me.Dictionary.Contains(Key)
        End Function

        ' -----------------------------------------------------------------
        '     GetIndiceOrder
        ' -----------------------------------------------------------------
        Public Function GetIndiceOrder(ByVal NomCalque As String) As Integer Implements Selrazo.Utilities.Tableaux.IBmpListe.GetIndiceOrder
            ' Linear scan comparing the name with each stored key; the keys are upper-cased, so
            ' the name must be too. Returns -1 when absent.
            For Indice As Integer = 0 To OrderDraw.Count - 1
                If NomCalque = OrderDraw(Indice) Then
                    Return Indice
                End If
            Next
            Return -1
        End Function

        ' -----------------------------------------------------------------
        '     Insert Order
        ' -----------------------------------------------------------------
        Public Sub InsertOrder(ByVal Index As Integer, ByVal NomCalque As String) Implements IBmpListe.InsertOrder
            ' NomCalque must already be in OrderDraw, otherwise indice is -1 and RemoveAt raises
            ' ArgumentOutOfRangeException. Index -1 moves the name to the front, an Index past the
            ' last slot moves it to the end, and an Index equal to its current slot changes
            ' nothing.
            Dim indice As Integer = GetIndiceOrder(NomCalque)
            If Index = -1 Then
                OrderDraw.RemoveAt(indice)
                OrderDraw.Insert(0, NomCalque)
            ElseIf Index > OrderDraw.Count - 1 Then
                OrderDraw.RemoveAt(indice)
                OrderDraw.Add(NomCalque)
            Else
                If indice > Index Then
                    OrderDraw.RemoveAt(indice)
                    OrderDraw.Insert(Index, NomCalque)
                ElseIf indice < Index Then
                    OrderDraw.RemoveAt(indice)
                    ' Removing first shifts every later name down one slot, so Index - 1 puts the
                    ' name just before the one that sat at Index. With [A, B, C, D], moving A to
                    ' Index 2 gives [B, C, D] after removal and [B, A, C, D] after insertion.
                    OrderDraw.Insert(Index - 1, NomCalque)
                End If
            End If
        End Sub

        ' -----------------------------------------------------------------
        '     InsertBefore
        ' -----------------------------------------------------------------
        Public Sub InsertBefore(ByVal Index As Integer, ByVal NomCalque As String) Implements IBmpListe.InsertBefore
            ' Rebuilds the order so NomCalque sits just before the name originally at Index,
            ' dropping its old slot on the way. With [A, B, C, D], InsertBefore(1, D) gives [A, D,
            ' B, C]. When Index lies outside the list the name is never re-added, so it leaves
            ' OrderDraw altogether.
            Dim liste As New List(Of String)
            For i As Integer = 0 To OrderDraw.Count - 1
                If i = Index Then
                    liste.Add(NomCalque)
                End If
                If Me.OrderDraw(i) <> NomCalque Then
                    liste.Add(OrderDraw(i))
                End If
            Next
            Me.OrderDraw = liste
        End Sub

        ' -----------------------------------------------------------------
        '     InsertAfter
        ' -----------------------------------------------------------------
        Public Sub InsertAfter(ByVal Index As Integer, ByVal NomCalque As String) Implements IBmpListe.InsertAfter
            ' Same rebuild as InsertBefore, but the name goes right after the entry originally at
            ' Index. With [A, B, C, D], InsertAfter(2, A) gives [B, C, A, D]; an Index outside the
            ' list again drops the name.
            Dim liste As New List(Of String)
            For i As Integer = 0 To OrderDraw.Count - 1
                If Me.OrderDraw(i) <> NomCalque Then
                    liste.Add(OrderDraw(i))
                End If
                If i = Index Then
                    liste.Add(NomCalque)
                End If
            Next
            Me.OrderDraw = liste
        End Sub

        ' -----------------------------------------------------------------
        '     Draw GROS
        ' -----------------------------------------------------------------
        Public Sub DrawGROS(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer) Implements IBmpListe.DrawGROS
            ' Walks OrderDraw from first to last and lets each layer paint onto g with the same
            ' NumFile, L and T, so later entries cover earlier ones; names whose layer is gone are
            ' skipped.
            Dim C As MyBMPCalque
            Dim i As Integer
            ' Les calques sont dessinés antéchronologiquement
            For i = 0 To OrderDraw.Count - 1
                C = CType(Me(OrderDraw(i)), MyBMPCalque)
                If Not C Is Nothing Then
                    C.Draw(g, NumFile, L, T)
                End If
            Next
        End Sub

        ' -----------------------------------------------------------------
        '     Draw GROS Movable
        ' -----------------------------------------------------------------
        Public Sub DrawGROSMovable(ByVal g As Graphics, ByVal NumFile As Integer, ByVal L As Integer, ByVal T As Integer) Implements IBmpListe.DrawGROSMovable
            ' Same walk as DrawGROS restricted to layers whose IsMovable is set, so movable layers
            ' keep their relative order.
            Dim C As MyBMPCalque
            Dim i As Integer
            ' Les calques sont dessinés antéchronologiquement
            For i = 0 To OrderDraw.Count - 1
                C = CType(Me(OrderDraw(i)), MyBMPCalque)
                If Not C Is Nothing Then
                    If C.IsMovable Then
                        C.Draw(g, NumFile, L, T)
                    End If
                End If
            Next
        End Sub

        ' -----------------------------------------------------------------
        '     GetXXX 
        ' -----------------------------------------------------------------
        Public Shared Function GetNbLignes(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            ' Counts tiles across Width. CInt rounds to the nearest integer, half to even, and the
            ' check below adds one only when the rounded count falls short of the width, so the
            ' result is the ceiling: 1000 / 800 = 1.25 rounds to 1 and 800 < 1000 makes it 2,
            ' while 1300 / 800 = 1.625 already rounds to 2.
            Dim NbL As Integer = CInt(Width / DalleX)
            Dim NbC As Integer = CInt(Height / DalleY)
            If DalleX * NbL < Width Then
                NbL += 1
            End If
            Return NbL
        End Function

        Public Shared Function GetNbColonnes(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            ' Counts tiles down Height with the same round-then-correct ceiling: 1300 / 600 = 2.17
            ' rounds to 2, and 1200 < 1300 makes it 3.
            Dim NbL As Integer = CInt(Width / DalleX)
            Dim NbC As Integer = CInt(Height / DalleY)
            If DalleY * NbC < Height Then
                NbC += 1
            End If
            Return NbC
        End Function

        ''' <summary>
        ''' Product of the two ceilings; a 2000 by 1300 image with 800 by 600 tiles gives 3 across
        ''' and 3 down, so 9 tiles.
        ''' </summary>
        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Integer
            Dim NbL As Integer = CInt(Width / DalleX)
            Dim NbC As Integer = CInt(Height / DalleY)
            If DalleX * NbL < Width Then
                NbL += 1
            End If
            If DalleY * NbC < Height Then
                NbC += 1
            End If
            Return NbL * NbC
        End Function

        ''' <summary>
        ''' k is 1-based and numbers tiles row by row, NbL per row; c is the 1-based row and l the
        ''' 1-based column within it. Tiles in the last row or column are cut to what remains of the
        ''' image. For 2000 by 1300 with 800 by 600 tiles, k = 6 gives c = 2, l = 3 and the
        ''' rectangle (1600, 600, 400, 600).
        ''' </summary>
        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer, ByVal DalleX As Integer, ByVal DalleY As Integer) As Rectangle
            Dim NbL As Integer = CInt(Width / DalleX)
            Dim NbC As Integer = CInt(Height / DalleY)
            If DalleX * NbL < Width Then
                NbL += 1
            End If
            If DalleY * NbC < Height Then
                NbC += 1
            End If
            ' CInt rounds, so c may already be the ceiling (5 / 3 rounds to 2) or one below it (4
            ' / 3 rounds to 1), which the comparison then raises to 2.
            Dim c As Integer = CInt(k / NbL)
            If c < k / NbL Then
                c += 1
            End If
            Dim l As Integer = k - (c - 1) * NbL
            Dim w_ As Integer = DalleX
            Dim h_ As Integer = DalleY
            If Height - (c - 1) * DalleY < DalleY Then
                h_ = Height - (c - 1) * DalleY
            End If
            If Width - (l - 1) * DalleX < DalleX Then
                w_ = Width - (l - 1) * DalleX
            End If
            Dim r As New Rectangle((l - 1) * DalleX, (c - 1) * DalleY, w_, h_)
            Return r
        End Function

        ''' <summary>
        ''' Same count as the four-argument overload, using the shared TailleDalleX and
        ''' TailleDalleY.
        ''' </summary>
        Public Shared Function GetNbImages(ByVal Width As Integer, ByVal Height As Integer) As Integer
            Dim NbL As Integer = CInt(Width / TailleDalleX)
            Dim NbC As Integer = CInt(Height / TailleDalleY)
            If TailleDalleX * NbL < Width Then
                NbL += 1
            End If
            If TailleDalleY * NbC < Height Then
                NbC += 1
            End If
            Return NbL * NbC
        End Function

        ''' <summary>
        ''' Same computation as the four-argument GetBoundsImage with the shared tile size;
        ''' GetIndexBounds and GetFileIDs call it with k = i + 1 and report the 0-based i.
        ''' </summary>
        Public Shared Function GetBoundsImage(ByVal k As Integer, ByVal Width As Integer, ByVal Height As Integer) As Rectangle
            Dim NbL As Integer = CInt(Width / TailleDalleX)
            Dim NbC As Integer = CInt(Height / TailleDalleY)
            If TailleDalleX * NbL < Width Then
                NbL += 1
            End If
            If TailleDalleY * NbC < Height Then
                NbC += 1
            End If
            Dim c As Integer = CInt(k / NbL)
            If c < k / NbL Then
                c += 1
            End If
            Dim l As Integer = k - (c - 1) * NbL
            Dim w_ As Integer = TailleDalleX
            Dim h_ As Integer = TailleDalleY
            If Height - (c - 1) * TailleDalleY < TailleDalleY Then
                h_ = Height - (c - 1) * TailleDalleY
            End If
            If Width - (l - 1) * TailleDalleX < TailleDalleX Then
                w_ = Width - (l - 1) * TailleDalleX
            End If
            Dim r As New Rectangle((l - 1) * TailleDalleX, (c - 1) * TailleDalleY, w_, h_)
            Return r
        End Function

        ''' <summary>
        ''' Returns the first 0-based i, as in GetFileIDs, whose tile i + 1 contains the point, or -1
        ''' when none does.
        ''' Rectangle.Contains excludes the right and bottom edges.
        ''' </summary>
        Public Shared Function GetIndexBounds(ByVal x As Integer, ByVal y As Integer, ByVal Width As Integer, ByVal Height As Integer) As Integer
            ' Rebuilds every tile rectangle, so the cost grows with the tile count; grid tiles do
            ' not overlap, so the first match is the only one.
            Dim NbImages As Integer = GetNbImages(Width, Height)
            Dim b As Rectangle
            For i As Integer = 0 To NbImages - 1
                b = GetBoundsImage(i + 1, Width, Height)
                If b.Contains(x, y) Then
                    Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Collects the 0-based number of each tile sharing area with Bounds, in row-by-row order;
        ''' Rectangle.IntersectsWith does not count a tile that only touches Bounds along an edge.
        ''' </summary>
        Public Shared Function GetFileIDs(ByVal Width As Integer, ByVal Height As Integer, ByVal Bounds As Rectangle) As MyRowIDArray
            Dim r As New MyRowIDArray
            Dim NB As Integer = GetNbImages(Width, Height)
            Dim b As Rectangle
            For i As Integer = 0 To NB - 1
                b = GetBoundsImage(i + 1, Width, Height)
                If b.IntersectsWith(Bounds) Then
                    r.Add(i)
                End If
            Next
            Return r
        End Function

        ' -----------------------------------------------------------------
        '     Clone
        ' -----------------------------------------------------------------
        Public Function Clone() As Object Implements System.ICloneable.Clone
            ' Each layer is cloned and passed to Add under its stored key, so the clone's Nom
            ' becomes the upper-cased key and names are appended in hashtable order. OrderDraw is
            ' then replaced by a copy of this collection's order, because hashtable enumeration
            ' order is arbitrary.
            Dim C As New MyBMPCalques
            Dim NC As DictionaryEntry
            Dim myEnum As IDictionaryEnumerator = Me.GetEnumerator()
            While myEnum.MoveNext
                NC = myEnum.Current
                C.Add(CType(NC.Key, String), CType(CType(NC.Value, MyBMPCalque).Clone(), IBmpCalque))
            End While
            C.OrderDraw = New List(Of String)
            For i As Integer = 0 To OrderDraw.Count - 1
                C.OrderDraw.Add(Me.OrderDraw(i))
            Next
            ' Add ran while the new collection had no owner, so SetParent gives the cloned layers
            ' this collection's owner.
            C.SetParent(oC)
            Return C
        End Function

        ' -----------------------------------------------------------------
        '     CloneWithFiles
        ' -----------------------------------------------------------------
        Public Function CloneWithFiles() As Object
            ' Same steps as Clone, but each layer is copied through its own CloneWithFiles instead
            ' of Clone.
            Dim C As New MyBMPCalques
            Dim NC As DictionaryEntry
            Dim myEnum As IDictionaryEnumerator = Me.GetEnumerator()
            While myEnum.MoveNext
                NC = myEnum.Current
                C.Add(CType(NC.Key, String), CType(NC.Value, MyBMPCalque).CloneWithFiles())
            End While
            C.OrderDraw = New List(Of String)
            For i As Integer = 0 To OrderDraw.Count - 1
                C.OrderDraw.Add(Me.OrderDraw(i))
            Next
            C.SetParent(oC)
            Return C
        End Function

        ' -----------------------------------------------------------------
        '     EffaceImageTemporaires
        ' -----------------------------------------------------------------
        Public Sub EffaceImageTemporaires()
            ' Delegates to each layer in hashtable order; OrderDraw is not consulted.
            Dim NC As DictionaryEntry
            Dim myEnum As IDictionaryEnumerator = Me.GetEnumerator()
            While myEnum.MoveNext
                NC = myEnum.Current
                CType(NC.Value, MyBMPCalque).EffaceImageTemporaires()
            End While
        End Sub

        ' -----------------------------------------------------------------
        '     Dispose 
        ' -----------------------------------------------------------------
        Public Overloads Sub Dispose() Implements IDisposable.Dispose, IBmpListe.Dispose
            ' Disposing empties the collection through Clear, so the instance stays usable but
            ' holds no layers.
            Me.Clear()
        End Sub

        ' -----------------------------------------------------------------
        '     Clear 
        ' -----------------------------------------------------------------
        Public Overloads Sub Clear()
            ' Each layer is disposed before the hashtable and OrderDraw are emptied, and no
            ' RemoveCalque is raised. This hides rather than overrides the non-virtual
            ' DictionaryBase.Clear, so a call through a DictionaryBase or IDictionary reference
            ' runs the base version, which neither disposes layers nor empties OrderDraw.
            Dim NV As DictionaryEntry
            Dim [eNum] As IDictionaryEnumerator = Me.GetEnumerator
            While [eNum].MoveNext
                NV = [eNum].Current
                CType(NV.Value, MyBMPCalque).Dispose()
            End While
            MyBase.Clear()
            Me.OrderDraw.Clear()
        End Sub

        ' ----------------------------------------------------------------------
        ' Paramètres des événements sur les calques (mise à jour geometrique automatique des overlay)
        ' ----------------------------------------------------------------------
        Private Sub onAddCalque()
            ' Both events carry no arguments, so handlers must read the collection itself to see
            ' what changed.
            RaiseEvent AddCalque()
        End Sub

        Private Sub onRemoveCalque()
            RaiseEvent RemoveCalque()
        End Sub

        ' -----------------------------------------------------------------
        '     Serialise
        ' -----------------------------------------------------------------
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Me.New() runs first so mOrderDraw exists before MySerialiseur fills the instance;
            ' the arguments passed here match those in GetObjectData, and both sides must change
            ' together.
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(MyBMPCalque), False, True)
        End Sub

        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(MyBMPCalque), False, True)
        End Sub

    End Class

End Namespace
