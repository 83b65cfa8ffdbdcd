' Keeps the dockable items drawn over a map, found case-insensitively by layer name, and lays them
' out and renders them into the map's tiled bitmap layers. Alongside the base list run parallel
' lists (draw-order value, draw callback, before and after actions, layer-object factory), which
' must stay aligned by storage position with the items. Placement comes from RecalculAncrage
' reassigning each item's Bounds, while GetCadreDock, GetBoundsDisponibles and GetBoundsAncre
' measure free room by walking items in draw order, so reordering changes layout. Redraw(index)
' paints one item into its own layer; with mGroupByDock, RedrawByBlock paints all items of an
' anchor into one "ANCRE <NAME>" layer, and each path removes the other's layers. GetXML and
' SetXML persist the settings and the order values.
Imports System.Xml
Imports Selrazo.Utilities
Imports Selrazo.Config
Imports Selrazo.Config.Index
Imports Selrazo.Graph
Imports System.Drawing.Drawing2D

Namespace Base.Divers
    Public Class MyDockManager
        Inherits List(Of IDockable)
        Implements ICloneable
        ''' <summary>
        ''' Group legend style: RedrawByBlock paints its Back.Interieur under each block and its
        ''' Back.Bord over it, and GetXML/SetXML nest its XML inside the group's.
        ''' </summary>
        Public mLeg As MyLegend
#Region "Properties"
        Private mGroupeType As LegendeGroupeType
        ''' <summary>
        ''' Map that holds the item layers in BmpListe; Clear, RedrawByBlock and Redraw(index) use
        ''' it with no Nothing check, while GetCadreDock falls back to 800x600 if reading its size
        ''' throws.
        ''' </summary>
        Public oC As ICarte
        Public mAncre As AncreEnum
        Public mAlign As AlignementEnum
        ''' <summary>
        ''' Inset from the map edges before any docking: X is taken off both left and right, Y off
        ''' both top and bottom.
        ''' </summary>
        Public mMarge As Point
        ''' <summary>
        ''' When True, every non-floating item is drawn into its anchor's shared block layer rather
        ''' than into a layer of its own.
        ''' </summary>
        Public mGroupByDock As Boolean
        ''' <summary>
        ''' mOrderDraw(i) is the order value of the item at storage position i; Add, Remove,
        ''' BringTofront and SendToBack keep the values a permutation of 0 to Count-1, and SetXML
        ''' writes loaded values as they are.
        ''' </summary>
        Public mOrderDraw As MyRowIDArray
        ''' <summary>
        ''' This and the next three lists are indexed by storage position like the base list: Add
        ''' appends to all of them, Remove drops the same index from all, and Clear empties all.
        ''' </summary>
        Public mListeDrawDelegate As List(Of DrawCallbackDelegate)
        Public mListeActionBefore As List(Of ActionDelegate)
        Public mListeActionAfter As List(Of ActionDelegate)
        Public mListeObject As List(Of GetCalqueObject)
        ''' <summary>
        ''' When True, RedrawAll, both Redraw overloads and RedrawByBlock return at once, so layers
        ''' keep their last content.
        ''' </summary>
        Public LockRedraw As Boolean
        ''' <summary>
        ''' Case-insensitive lookup; the getter returns the first match or Nothing, and the setter
        ''' replaces every match and adds nothing when the name is absent.
        ''' </summary>
        Public Default Overloads Property Item(ByVal Calque As String) As IDockable
            Get
                For i = 0 To Me.Count - 1
                    If MyBase.Item(i).Calque.ToUpper = Calque.ToUpper Then
                        Return MyBase.Item(i)
                    End If
                Next
                Return Nothing
            End Get
            Set(value As IDockable)
                For i = 0 To Me.Count - 1
                    If MyBase.Item(i).Calque.ToUpper = Calque.ToUpper Then
                        MyBase.Item(i) = value
                    End If
                Next
            End Set
        End Property
        ''' <summary>
        ''' The index is a draw-order value, not a storage position: the getter returns the stored
        ''' item whose mOrderDraw value equals it. With orders [2,0,1], Me(0) is storage item 1.
        ''' Loops over Me(i) therefore run in draw order, while MyBase.Item and GetOrder work by
        ''' storage position.
        ''' </summary>
        Public Default Overloads Property Item(ByVal index As Integer) As IDockable
            Get
                If index > -1 And index < Count Then
                    For i = 0 To mOrderDraw.Count - 1
                        If mOrderDraw(i) = index Then
                            Return MyBase.Item(i)
                        End If
                    Next
                End If

                Return Nothing
            End Get
            Set(value As IDockable)
                If index > -1 And index < Count Then
                    For i = 0 To mOrderDraw.Count - 1
                        If mOrderDraw(i) = index Then
                            MyBase.Item(i) = value
                        End If
                    Next
                End If
            End Set
        End Property
        Public Property GroupeType As LegendeGroupeType
            Get
                Return mGroupeType
            End Get
            Set(value As LegendeGroupeType)
                mGroupeType = value
            End Set
        End Property
        Public Property Ancre As AncreEnum
            Get

                Return mAncre
            End Get

            Set(value As AncreEnum)
                mAncre = value
            End Set

        End Property

        ''' <summary>
        ''' Builds the group's XML with niveau tabs of indentation, prefixing the XML declaration
        ''' only when IsHeader is set.
        ''' </summary>
        Public Function GetXML(ByVal IsHeader As Boolean, ByVal niveau As Integer) As String
            Dim Str As New System.Text.StringBuilder
            Dim tab, tab2 As String
            tab = ""
            tab2 = ""
            For i = 1 To niveau
                tab += vbTab
            Next
            tab2 = tab & vbTab

            If IsHeader Then
                Str.Append("<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf & vbCrLf)

            End If
            MyXML.SetBaliseOuvre(Str, niveau, "Legendes")
            MyXML.SetBalise(Str, niveau + 1, "Ancre", Ancre.ToString)
            Str.Append(mLeg.GetXML(False, niveau + 1))

            MyXML.SetBalise(Str, niveau + 1, "GroupByDock", mGroupByDock.ToString)
            MyXML.SetBalise(Str, niveau + 1, "Marge", MyXML.GetXMLPoint(mMarge))
            Dim D As IDockable
            ' Items are written in storage order, each with its order value, and SetXML puts the
            ' values back by the same position.
            For i = 0 To Me.Count - 1
                D = MyBase.Item(i)
                ' The layer name is escaped so quotes or angle brackets cannot break the
                ' attribute.
                Str.Append(tab2 & "<Item Nom='" & System.Security.SecurityElement.Escape(D.Calque) & "'>" & vbCrLf)
                Str.Append(tab2 & vbTab & "<Indice>" & mOrderDraw.Item(i).ToString & "</Indice>" & vbCrLf)
                Str.Append(tab2 & "</Item>" & vbCrLf)
            Next
            MyXML.SetBaliseFerme(Str, niveau, "Legendes")
            Return Str.ToString

        End Function
        ''' <summary>
        ''' Reads the children of the iterator's current node; a missing element leaves its field as
        ''' it was, and a present but unparsable Ancre or GroupByDock leaves the field at its type's
        ''' default, since TryParse sets its out argument on failure.
        ''' </summary>
        Public Sub SetXML(ByVal It As System.Xml.XPath.XPathNodeIterator)
            Dim NodeXpath As XPath.XPathNodeIterator
            NodeXpath = It.Current.Select("Ancre")
            If NodeXpath.MoveNext Then
                [Enum].TryParse(Of AncreEnum)(NodeXpath.Current.Value, True, mAncre)
            End If
            NodeXpath = It.Current.Select("Legende")
            If NodeXpath.MoveNext Then
                mLeg.SetXML(NodeXpath)
            End If
            NodeXpath = It.Current.Select("GroupByDock")
            If NodeXpath.MoveNext Then
                Boolean.TryParse(NodeXpath.Current.Value, mGroupByDock)
            End If
            NodeXpath = It.Current.Select("Marge")
            If NodeXpath.MoveNext Then
                mMarge = MyXML.GetPointFromXML(NodeXpath.Current.Value)
            End If

            ' i counts every saved Item element, including those whose layer no longer exists, so
            ' order slot i takes the i-th saved value whenever both the value and i are below the
            ' item count.
            NodeXpath = It.Current.Select("Item")
            Dim i As Integer = 0
            While NodeXpath.MoveNext
                Dim nom As String
                nom = NodeXpath.Current.GetAttribute("Nom", "")
                If CalqueExist(nom) Then
                    Dim o As IDockable = Me.Item(nom)

                    Dim Node2 As XPath.XPathNodeIterator
                    Node2 = NodeXpath.Current.Select("Indice")
                    If Node2.MoveNext Then
                        Dim v As Integer
                        ' The Item element's value is the concatenated text of its children, which
                        ' here is the Indice text; Integer.Parse throws on anything non-numeric.
                        v = Integer.Parse(NodeXpath.Current.Value)
                        If v < mOrderDraw.Count AndAlso i < mOrderDraw.Count Then
                            mOrderDraw.Item(i) = v
                        End If
                    End If

                End If
                i += 1
            End While

        End Sub
#End Region
        ''' <summary>
        ''' All parallel lists start empty; oC is not set here and has to be assigned, or passed to
        ''' Redraw(Cs, L), before anything is drawn.
        ''' </summary>
        Public Sub New()
            ' The group's legend style, the map's default one as its other legends take it.
            mLeg = New MyLegend(Déclarations.CONFIG.CARTE.Legende)
            mOrderDraw = New MyRowIDArray
            mListeDrawDelegate = New List(Of DrawCallbackDelegate)
            mListeActionAfter = New List(Of ActionDelegate)
            mListeActionBefore = New List(Of ActionDelegate)
            mListeObject = New List(Of GetCalqueObject)
        End Sub

        ''' <summary>
        ''' A name already present is ignored silently. The new item gets order value Count-1, so it
        ''' comes last in draw order and in placement, and it has no before or after action.
        ''' </summary>
        Public Sub Add(ByVal item As IDockable, ByVal drawNormal As DrawCallbackDelegate, ByVal getObejct As GetCalqueObject)
            If Me.CalqueExist(item.Calque) = False Then
                item.Carte = Me.oC
                item.DockManager = Me
                MyBase.Add(item)
                mOrderDraw.Add(Me.Count - 1)
                mListeDrawDelegate.Add(drawNormal)
                mListeActionBefore.Add(Nothing)
                mListeActionAfter.Add(Nothing)
                mListeObject.Add(getObejct)
            End If
        End Sub
        ''' <summary>
        ''' Same as the other Add, but also stores the actions RedrawByBlock and Redraw(index) run
        ''' around drawing.
        ''' </summary>
        Public Sub Add(ByVal item As IDockable, ByVal drawNormal As DrawCallbackDelegate, ByVal drawBefore As ActionDelegate, ByVal drawAfter As ActionDelegate, ByVal getObejct As GetCalqueObject)
            If Me.CalqueExist(item.Calque) = False Then
                item.Carte = Me.oC
                item.DockManager = Me
                MyBase.Add(item)
                mOrderDraw.Add(Me.Count - 1)
                mListeDrawDelegate.Add(drawNormal)
                mListeActionBefore.Add(drawBefore)
                mListeActionAfter.Add(drawAfter)

                mListeObject.Add(getObejct)
            End If
        End Sub
        ''' <summary>
        ''' A Nothing name is treated as empty so ToUpper cannot fail, and Nothing entries in the
        ''' list are skipped.
        ''' </summary>
        Public Function CalqueExist(ByVal Calque As String) As Boolean
            If Calque = Nothing Then Calque = ""
            For i = 0 To Me.Count - 1
                If MyBase.Item(i) IsNot Nothing Then
                    If MyBase.Item(i).Calque.ToUpper = Calque.ToUpper Then Return True
                End If
            Next

            Return False
        End Function
        ''' <summary>
        ''' Removing storage item k lowers every order value above k's value by one, so the rest
        ''' stay a permutation: orders [2,0,1] with storage 1 (value 0) removed become [1,0].
        ''' </summary>
        Public Overloads Sub Remove(ByVal Calque As String)
            If Calque = Nothing Then Exit Sub

            If CalqueExist(Calque) Then
                Dim o As IDockable = Me.Item(Calque)
                Dim indice As Integer = Me.IndexOf(o)
                ' The order values must be shifted before RemoveAt, while indice still points at
                ' the removed item's value.
                For i = 0 To Me.mOrderDraw.Count - 1
                    If mOrderDraw.Item(i) > mOrderDraw.Item(indice) Then
                        Me.mOrderDraw.Item(i) -= 1
                    End If
                Next
                mOrderDraw.RemoveAt(indice)
                mListeDrawDelegate.RemoveAt(indice)
                mListeActionAfter.RemoveAt(indice)
                mListeActionBefore.RemoveAt(indice)
                mListeObject.RemoveAt(indice)
                ' The item's own layer is dropped from the map too, so no stale bitmap of it stays
                ' drawn.
                If oC IsNot Nothing Then
                    If oC.BmpListe.Contains(Calque) Then
                        oC.BmpListe.Remove(Calque)
                    End If
                End If
                MyBase.Remove(o)

            End If
        End Sub
        ''' <summary>
        ''' Drops every item layer and every possible "ANCRE &lt;NAME&gt;" block layer from the map,
        ''' then empties the items and all parallel lists; oC must be set.
        ''' </summary>
        Public Overloads Sub Clear()
            For i = 0 To Me.Count - 1
                If MyBase.Item(i) IsNot Nothing Then
                    If oC.BmpListe.Contains(MyBase.Item(i).Calque) Then oC.BmpListe.Remove(MyBase.Item(i).Calque)
                End If
            Next
            For Each e As AncreEnum In [Enum].GetValues(GetType(AncreEnum))
                Dim cq As String = "ANCRE " & e.ToString.ToUpper
                If oC.BmpListe.Contains(cq) Then
                    oC.BmpListe.Remove(cq)
                End If
            Next
            mOrderDraw.Clear()
            mListeDrawDelegate.Clear()
            mListeActionBefore.Clear()
            mListeActionAfter.Clear()
            mListeObject.Clear()
            MyBase.Clear()
        End Sub

        ''' <summary>
        ''' Returns the storage position (not the order value) of the item with the same layer name,
        ''' or -1 if absent; callers use it to index the parallel lists.
        ''' </summary>
        Public Function GetOrder(ByVal g As IDockable) As Integer
            For i As Integer = 0 To Me.Count - 1
                Dim go As IDockable = MyBase.Item(i)
                If g.Calque.ToUpper = go.Calque.ToUpper Then Return i
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Bounds are captured before RecalculAncrage so that, in ungrouped mode, only items that
        ''' moved or have no layer yet get redrawn.
        ''' </summary>
        Public Sub RedrawAll()
            If LockRedraw Then Exit Sub
            Dim Lb As New List(Of Rectangle)
            For i = 0 To Me.Count - 1
                Lb.Add(Me.Item(i).Bounds)
            Next
            RecalculAncrage()
            ' Grouped: every anchor is redrawn as a block, and empty anchors lose their block
            ' layer inside RedrawByBlock.
            If mGroupByDock Then
                For Each e As AncreEnum In [Enum].GetValues(GetType(AncreEnum))
                    RedrawByBlock(e)
                Next
            Else
                For i As Integer = 0 To Me.Count - 1
                    ' As in Redraw(Cs, L): an item that moved, or one with no layer yet (a title
                    ' just added).
                    If Me(i).Bounds.Equals(Lb(i)) = False Or Not oC.BmpListe.Contains(Me(i).Calque) Then
                        Redraw(GetOrder(Me(i)))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Redraws after item L changed: a floating L affects nothing else, so only it is redrawn;
        ''' otherwise the layout is recomputed and the items it may have shifted are redrawn.
        ''' </summary>
        Public Sub Redraw(ByVal Cs As ICarte, ByVal L As IDockable)
            oC = Cs
            If LockRedraw Then Exit Sub
            If L.Ancre = AncreEnum.Flottant Then
                Redraw(GetOrder(L))
            Else

                Dim LastBounds As New List(Of Rectangle)
                For i = 0 To Me.Count - 1
                    LastBounds.Add(Me.Item(i).Bounds)
                Next

                RecalculAncrage()
                If mGroupByDock Then
                    For Each e As AncreEnum In [Enum].GetValues(GetType(AncreEnum))
                        ' Only blocks sharing an edge with L's anchor are repainted; an unaffected
                        ' anchor left with no items just loses its block layer.
                        If IsAncrageAffecte(L.Ancre, e) Then
                            RedrawByBlock(e)
                        Else
                            Dim cq As String = "ANCRE " & e.ToString.ToUpper
                            Dim Lis As List(Of IDockable) = GetListByDock(e)
                            If Lis.Count = 0 Then
                                oC.BmpListe.Remove(cq)
                            End If
                        End If
                    Next
                Else
                    For i = 0 To Me.Count - 1
                        ' Ungrouped: an item is redrawn if it moved, if it is L itself, or if it
                        ' has no layer yet.
                        If Me(i).Bounds.Equals(LastBounds(i)) = False Or Me(i).Calque.ToUpper = L.Calque.ToUpper Or Not oC.BmpListe.Contains(Me(i).Calque) Then
                            Redraw(GetOrder(Me(i)))
                        End If
                    Next

                End If
            End If
        End Sub
        ''' <summary>
        ''' True if R1 overlaps any rectangle of LR; RedrawByBlock uses it to skip tiles no item of
        ''' the block touches.
        ''' </summary>
        Private Function IntersectMultiRectangle(ByVal R1 As Rectangle, ByVal LR As List(Of Rectangle)) As Boolean
            For i = 0 To LR.Count - 1
                If R1.IntersectsWith(LR(i)) Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Draws all items of one anchor into a single "ANCRE &lt;NAME&gt;" layer. Floating items
        ''' never share a layer and are drawn one by one, as are the items of an anchor when the
        ''' group does not group by dock (placed again first: one of them may have left it).
        ''' </summary>
        Public Sub RedrawByBlock(ByVal d As AncreEnum)
            If LockRedraw Then Exit Sub
            ' Ungrouped, the anchor's items are placed again before being drawn one by one;
            ' floating items keep their own place.
            If Not mGroupByDock And d <> AncreEnum.Flottant Then RecalculAncrage()
            Dim Lis As List(Of IDockable) = GetListByDock(d)
            If d = AncreEnum.Flottant Or Not mGroupByDock Then
                For i = 0 To Lis.Count - 1
                    Redraw(GetOrder(Lis(i)))
                Next
                Exit Sub
            End If
            Dim cq As String = "ANCRE " & d.ToString.ToUpper
            If Lis.Count > 0 Then

                For i = 0 To Lis.Count - 1
                    ' Per-item layers are removed because the block layer now carries these items.
                    oC.BmpListe.Remove(Lis(i).Calque)
                Next
                Dim BoundsTotal As Rectangle = GetBoundsByDock(Lis)
                ' The layer class depends on the map type, and a map of any other type gets no
                ' layer created here.
                If oC.BmpListe.Contains(cq) = False Then
                    If TypeOf oC Is MyCartes Then
                        oC.BmpListe.Add(cq, New MyBMPCalque(False, Me))
                    ElseIf TypeOf oC Is Couches.Traces.MyCarteGPS Then
                        oC.BmpListe.Add(cq, New Couches.Traces.MyBMPCalque(False, Me))
                    End If

                End If
                oC.onProgressInfoText("Dessin des objets " & d.ToString)
                Dim nbi As Integer
                Dim ListeBounds As New List(Of Rectangle)
                ' Besides the block's union, an inset's source rectangle on screen also marks
                ' tiles to repaint, so what it shows is refreshed there too.
                ListeBounds.Add(BoundsTotal)

                For i = 0 To Lis.Count - 1
                    Dim indice As Integer = GetOrder(Lis(i))
                    If mListeActionBefore(indice) IsNot Nothing Then mListeActionBefore(indice).Invoke()
                    If TypeOf Lis(i) Is Couches.Duplication.MyEncart Then
                        ListeBounds.Add(DirectCast(Lis(i), Couches.Duplication.MyEncart).OrigineScreenBounds)
                    End If
                Next
                ' The map is cut into nbi tiles, numbered from 1, while SaveCalque takes the
                ' 0-based tile index.
                nbi = MyBMPCalques.GetNbImages(oC.GetWidth, oC.GetHeight)
                For j = 1 To nbi
                    oC.onPerformStep()
                    Dim b As Rectangle = MyBMPCalques.GetBoundsImage(j, oC.GetWidth, oC.GetHeight)
                    If IntersectMultiRectangle(b, ListeBounds) = False Then
                        ' A tile that no rectangle touches is saved as Nothing, emptying it in the
                        ' layer.
                        oC.SaveCalque(Nothing, cq, j - 1)
                    Else


                        Dim bm As New Bitmap(b.Width, b.Height)
                        oC.onProgressInfoText("Dessin des objets " & d.ToString & " : " & j.ToString)
                        bm.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        ' ModeExport is set only for the drawing calls and reset before the tile
                        ' is saved.
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim gr As Graphics = Graphics.FromImage(bm)
                        ' Shifting by the tile's origin lets callbacks draw in map coordinates
                        ' into a tile-sized bitmap.
                        gr.TranslateTransform(0 - b.X, 0 - b.Y)
                        gr.Clear(Color.Transparent)
                        mLeg.Back.Interieur.DrawRectangle(gr, BoundsTotal)
                        Dim dec As Integer
                        Dim indise As Integer
                        For i = 0 To Lis.Count - 1
                            If Lis(i).IsAffiche Then
                                ' IsCadre is turned off only while the item is drawn inside the
                                ' block and restored right after.
                                Lis(i).IsCadre = False
                                Dim r As Rectangle = Lis(i).Bounds
                                ' Each item is shifted horizontally to line up inside the block.
                                ' With block X=10 W=200 and item X=60 W=100: Gauche gives -50,
                                ' Centre 10+100-(60+50)=0, Droite 210-160=50; Centre's Double
                                ' result is rounded on assignment to the Integer.
                                Select Case mAlign
                                    Case AlignementEnum.Gauche
                                        dec = BoundsTotal.X - r.X
                                    Case AlignementEnum.Centre
                                        dec = BoundsTotal.X + BoundsTotal.Width / 2 - (r.X + r.Width / 2)
                                    Case AlignementEnum.Droite
                                        dec = BoundsTotal.X + BoundsTotal.Width - (r.X + r.Width)
                                End Select
                                gr.TranslateTransform(dec, 0)
                                indise = GetOrder(Lis(i))
                                mListeDrawDelegate(indise).Invoke(gr)

                                gr.TranslateTransform(0 - dec, 0)
                                Lis(i).IsCadre = True
                            End If
                        Next
                        mLeg.Back.Bord.DrawRectangle(gr, BoundsTotal)

                        Déclarations.CONFIG.CARTE.ModeExport = False
                        gr.Dispose()
                        oC.SaveCalque(bm, cq, j - 1)
                        bm.Dispose()
                    End If

                Next
                ' After-actions run once per item, after all tiles, in the same order as the
                ' before-actions.
                For i = 0 To Lis.Count - 1
                    Dim indice As Integer = GetOrder(Lis(i))
                    If mListeActionAfter(indice) IsNot Nothing Then mListeActionAfter(indice).Invoke()

                Next
            Else
                ' No items with this anchor remain, so the block layer is dropped.
                oC.BmpListe.Remove(cq)
            End If

        End Sub

        ''' <summary>
        ''' Union of the bounds of displayed items only; if none are displayed it returns an empty
        ''' Rectangle at 0,0.
        ''' </summary>
        Public Function GetBoundsByDock(ByVal L As List(Of IDockable)) As Rectangle
            Dim firstBound As Boolean = False
            Dim Bounds As Rectangle
            For j = 0 To L.Count - 1
                If L(j).IsAffiche Then
                    If firstBound Then
                        Bounds = Rectangle.Union(Bounds, L(j).Bounds)
                    Else
                        Bounds = L(j).Bounds
                        firstBound = True
                    End If
                End If
            Next
            Return Bounds
        End Function
        ''' <summary>
        ''' Items with anchor d, in draw order, because Me(i) indexes by order value.
        ''' </summary>
        Public Function GetListByDock(ByVal d As AncreEnum) As List(Of IDockable)
            Dim Lis As New List(Of IDockable)
            For i = 0 To Me.Count - 1
                If Me(i).Ancre = d Then
                    Lis.Add(Me(i))
                End If
            Next
            Return Lis
        End Function
        ''' <summary>
        ''' index is a storage position as GetOrder returns; -1 and items with no draw callback are
        ''' ignored. Grouped and not floating, the item is painted through its anchor's block
        ''' instead.
        ''' </summary>
        Public Sub Redraw(ByVal index As Integer)
            If LockRedraw Then Exit Sub
            If index = -1 Then Exit Sub
            If mListeDrawDelegate(index) Is Nothing Then Exit Sub
            Dim obj As Object = Nothing
            ' The factory result is passed only to a layer created here, so it is called even when
            ' the layer already exists.
            If mListeObject(index) IsNot Nothing Then obj = mListeObject(index).Invoke
            Dim o As IDockable = MyBase.Item(index)
            If mGroupByDock = True And o.Ancre <> AncreEnum.Flottant Then
                RedrawByBlock(o.Ancre)
                Exit Sub
            End If

            ' Drawn on its own now, so any block layer for its anchor would show it twice and is
            ' removed.
            If oC.BmpListe.Contains("ANCRE " & o.Ancre.ToString.ToUpper) Then
                oC.BmpListe.Remove("ANCRE " & o.Ancre.ToString.ToUpper)
            End If

            Dim cq As String = o.Calque
            If oC.BmpListe.Contains(cq) = False Then
                If TypeOf oC Is MyCartes Then
                    oC.BmpListe.Add(cq, New MyBMPCalque(False, obj))
                ElseIf TypeOf oC Is Couches.Traces.MyCarteGPS Then
                    oC.BmpListe.Add(cq, New Couches.Traces.MyBMPCalque(False, obj))
                End If
            End If
            oC.onProgressInfoText("Dessin des ancres")

            Dim Bor As Rectangle = o.Bounds
            Dim BorigineEncart As New Rectangle()


            ' For any other item BorigineEncart stays an empty rectangle, which IntersectsWith
            ' never reports as overlapping a tile.
            If TypeOf o Is Couches.Duplication.MyEncart Then
                BorigineEncart = DirectCast(o, Couches.Duplication.MyEncart).OrigineScreenBounds

            End If

            If mListeActionBefore(index) IsNot Nothing Then mListeActionBefore(index).Invoke()
            Dim nbi As Integer
            nbi = MyBMPCalques.GetNbImages(oC.GetWidth, oC.GetHeight)
            For j = 1 To nbi
                oC.onPerformStep()

                Dim b As Rectangle = MyBMPCalques.GetBoundsImage(j, oC.GetWidth, oC.GetHeight)
                If b.IntersectsWith(Bor) = False And b.IntersectsWith(BorigineEncart) = False Then
                    oC.SaveCalque(Nothing, cq, j - 1)
                Else
                    Dim bm As New Bitmap(b.Width, b.Height)
                    oC.onProgressInfoText("Dessin des ancres: " & j.ToString)
                    bm.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim gr As Graphics = Graphics.FromImage(bm)
                    gr.TranslateTransform(0 - b.X, 0 - b.Y)
                    gr.Clear(Color.Transparent)

                    mListeDrawDelegate(index).Invoke(gr)
                    Déclarations.CONFIG.CARTE.ModeExport = False
                    gr.Dispose()
                    oC.SaveCalque(bm, cq, j - 1)
                    bm.Dispose()
                End If
            Next
            If mListeActionAfter(index) IsNot Nothing Then mListeActionAfter(index).Invoke()

        End Sub
        ''' <summary>
        ''' Replaces the stored item with that layer name; the parallel lists and order keep their
        ''' slots.
        ''' </summary>
        Public Sub RefreshObject(ByVal Calque As String, ByVal ob As IDockable)
            If CalqueExist(Calque) Then
                Me.Item(Calque) = ob
            End If
        End Sub
        ''' <summary>
        ''' Opens the properties dialog on this group; on OK its settings are copied back,
        ''' everything is redrawn and the map is recomposed and invalidated, and the result says
        ''' whether OK was chosen.
        ''' </summary>
        Public Function SetProprietes() As Boolean
            Dim lf As New Formes.Proprietes.DockManagerProprietes(Me)
            If lf.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                GetProprietesFrom(lf.mGroup)
                RedrawAll()
                oC.RedrawBMPFinal()
                oC.Invalidate()

                Return True

            End If
            Return False
        End Function
        ''' <summary>
        ''' Copies margin, grouping, anchor, alignment and legend from g; GroupeType, items and
        ''' order are left alone, and as a Function with no Return it yields Nothing.
        ''' </summary>
        Public Function GetProprietesFrom(ByVal g As MyDockManager)
            mMarge = g.mMarge
            mGroupByDock = g.mGroupByDock
            mAncre = g.mAncre
            mAlign = g.mAlign
            mLeg = g.mLeg
        End Function
        ''' <summary>
        ''' Every item takes the group's properties before any Bounds is reassigned, so each setter
        ''' run sees the others already updated.
        ''' </summary>
        Public Sub SetProprietesToAllObjects()
            For i As Integer = 0 To Me.Count - 1
                Dim ob As IDockable = Me(i)
                ob.GetProprietesFromGroupe(Me)
            Next
            For i As Integer = 0 To Me.Count - 1
                Dim ob As IDockable = Me(i)
                ob.Bounds = ob.Bounds
            Next
        End Sub
        ''' <summary>
        ''' Same as the overload above, limited to items anchored at d.
        ''' </summary>
        Public Sub SetProprietesToAllObjects(ByVal d As AncreEnum)
            For i As Integer = 0 To Me.Count - 1
                Dim ob As IDockable = Me(i)
                If ob.Ancre = d Then ob.GetProprietesFromGroupe(Me)
            Next
            For i As Integer = 0 To Me.Count - 1
                Dim ob As IDockable = Me(i)
                If ob.Ancre = d Then ob.Bounds = ob.Bounds
            Next

        End Sub
        ''' <summary>
        ''' g takes order value 0 and every value that was below its old one moves up one. Orders
        ''' [2,0,1] with storage 0 brought front become [0,1,2]. Order 0 is visited first when
        ''' measuring room, so g gets the place nearest the edge.
        ''' </summary>
        Public Sub BringTofront(ByVal g As IDockable)

            Dim indexOrder As Integer = GetOrder(g)
            Dim indexVal As Integer = mOrderDraw(indexOrder)
            For i = 0 To Me.mOrderDraw.Count - 1
                If indexOrder <> i AndAlso mOrderDraw.Item(i) < indexVal Then
                    Me.mOrderDraw.Item(i) += 1
                End If
            Next
            Me.mOrderDraw.Item(indexOrder) = 0
            Me.RecalculAncrage()
        End Sub
        ''' <summary>
        ''' g takes the last value, Count-1, and values above its old one drop by one; orders
        ''' [0,1,2] sending storage 0 back become [2,0,1].
        ''' </summary>
        Public Sub SendToBack(ByVal g As IDockable)

            Dim indexOrder As Integer = GetOrder(g)
            Dim indexVal As Integer = Me.mOrderDraw.Item(indexOrder)
            For i = 0 To Me.mOrderDraw.Count - 1
                If indexOrder <> i AndAlso mOrderDraw.Item(i) > indexVal Then
                    Me.mOrderDraw.Item(i) -= 1
                End If
            Next
            Me.mOrderDraw.Item(indexOrder) = Me.Count - 1
            Me.RecalculAncrage()
        End Sub
        ''' <summary>
        ''' Bounds in draw order; HasBoundsChanged compares against such a list, so no item may be
        ''' added, removed or reordered in between.
        ''' </summary>
        Public Function GetListeBounds() As List(Of Rectangle)
            Dim LB As New List(Of Rectangle)
            For i = 0 To Me.Count - 1
                LB.Add(Me.Item(i).Bounds)
            Next
            Return LB
        End Function
        ''' <summary>
        ''' True if any item anchored at A has bounds other than its snapshot entry at the same draw
        ''' position.
        ''' </summary>
        Public Function HasBoundsChanged(ByVal A As AncreEnum, ByVal ABounds As List(Of Rectangle)) As Boolean
            For i = 0 To Me.Count - 1
                If Me.Item(i).Ancre = A Then
                    If (Me.Item(i).Bounds.Equals(ABounds(i))) = False Then Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Moves L to anchor A and redraws what that change disturbs, comparing item counts and
        ''' bounds from before the change.
        ''' </summary>
        Public Sub SetAncrage(ByVal L As IDockable, ByVal A As AncreEnum)
            Dim Lb As List(Of Rectangle) = GetListeBounds()
            ' Holds the item count for every anchor, not only the floating one, taken before L
            ' moves.
            Dim NbFlottant As New Hashtable
            For Each e As AncreEnum In [Enum].GetValues(GetType(AncreEnum))
                Dim Ls As List(Of IDockable) = GetListByDock(e)
                NbFlottant.Add(e, Ls.Count)

            Next

            If Me.Item(L.Calque) Is Nothing Then Exit Sub
            Me.Item(L.Calque).SetAncrage(A)

            If mGroupByDock Then
                For Each e As AncreEnum In [Enum].GetValues(GetType(AncreEnum))
                    If e <> AncreEnum.Flottant Then
                        Dim Lis As List(Of IDockable) = GetListByDock(e)
                        ' A block is repainted if its count changed and it still has items, or if
                        ' A is a side that this corner lies on; a block left empty loses its
                        ' layer.
                        If NbFlottant(e) <> Lis.Count And Lis.Count > 0 Then
                            RedrawByBlock(e)
                        ElseIf A = AncreEnum.Haut And (e = AncreEnum.HautDroite Or e = AncreEnum.HautGauche) Then
                            RedrawByBlock(e)
                        ElseIf A = AncreEnum.Bas And (e = AncreEnum.BasDroite Or e = AncreEnum.BasGauche) Then
                            RedrawByBlock(e)
                        ElseIf A = AncreEnum.Gauche And (e = AncreEnum.BasGauche Or e = AncreEnum.HautGauche) Then
                            RedrawByBlock(e)
                        ElseIf A = AncreEnum.Droite And (e = AncreEnum.BasDroite Or e = AncreEnum.HautDroite) Then
                            RedrawByBlock(e)
                        ElseIf Lis.Count = 0 Then
                            Dim cq As String = "ANCRE " & e.ToString.ToUpper
                            oC.BmpListe.Remove(cq)
                        End If
                    Else
                        ' On the floating pass L is redrawn; grouped and non-floating, this goes
                        ' to its anchor's block through Redraw(index).
                        Redraw(GetOrder(L))
                    End If
                Next
            Else

                ' Ungrouped: as in Redraw(Cs, L), redraw items that moved, L itself, and items
                ' with no layer yet.
                For i = 0 To Me.Count - 1
                    If (Me.Item(i).Bounds.Equals(Lb(i))) = False Or Me.Item(i).Calque.ToUpper = L.Calque.ToUpper Or Not oC.BmpListe.Contains(Me.Item(i).Calque) Then
                        Redraw(GetOrder(Item(i)))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' True only for the four sides; corners and Flottant are not docks.
        ''' </summary>
        Function IsDock(ByVal A As AncreEnum) As Boolean
            If A = AncreEnum.Bas Or A = AncreEnum.Droite Or A = AncreEnum.Gauche Or A = AncreEnum.Haut Then Return True Else Return False
        End Function
        ''' <summary>
        ''' True when a1 and a2 share an edge: equal anchors, a side and either corner on it, or a
        ''' corner and either of its sides. Two different corners never match, so HautDroite affects
        ''' Haut and Droite but not HautGauche.
        ''' </summary>
        Function IsAncrageAffecte(ByVal a1 As AncreEnum, a2 As AncreEnum) As Boolean
            If a1 = a2 Then Return True
            If a1 = AncreEnum.Haut AndAlso (a2 = AncreEnum.Haut Or a2 = AncreEnum.HautDroite Or a2 = AncreEnum.HautGauche) Then Return True
            If a1 = AncreEnum.Bas AndAlso (a2 = AncreEnum.Bas Or a2 = AncreEnum.BasDroite Or a2 = AncreEnum.BasGauche) Then Return True
            If a1 = AncreEnum.Gauche AndAlso (a2 = AncreEnum.Gauche Or a2 = AncreEnum.BasGauche Or a2 = AncreEnum.HautGauche) Then Return True
            If a1 = AncreEnum.Droite AndAlso (a2 = AncreEnum.Droite Or a2 = AncreEnum.BasDroite Or a2 = AncreEnum.HautDroite) Then Return True

            If a1 = AncreEnum.HautDroite AndAlso (a2 = AncreEnum.Haut Or a2 = AncreEnum.Droite) Then Return True
            If a1 = AncreEnum.BasDroite AndAlso (a2 = AncreEnum.Bas Or a2 = AncreEnum.Droite) Then Return True
            If a1 = AncreEnum.HautGauche AndAlso (a2 = AncreEnum.Haut Or a2 = AncreEnum.Gauche) Then Return True
            If a1 = AncreEnum.BasGauche AndAlso (a2 = AncreEnum.Bas Or a2 = AncreEnum.Gauche) Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Room left for it once the side-docked items before it in draw order have taken theirs.
        ''' Map 1000x800, margin 10,10 gives (10,10,980,780); a Haut item 50 high leaves
        ''' (10,60,980,730); then a Gauche item 100 wide leaves (110,60,880,730).
        ''' </summary>
        Public Function GetCadreDock(ByVal it As IDockable) As Rectangle
            Dim B As Rectangle
            Try
                B = New Rectangle(0, 0, oC.GetWidth, oC.GetHeight)
            Catch ex As Exception
                B = New Rectangle(0, 0, 800, 600)
            End Try
            B = New Rectangle(Me.mMarge.X, mMarge.Y, B.Width - 2 * Me.mMarge.X, B.Height - 2 * Me.mMarge.Y)

            For i = 0 To Me.Count - 1
                Dim o As IDockable = Me.Item(i)
                ' The walk stops at it only when it is side-docked itself; any other item gets the
                ' room left by all side-docked items.
                If o.Calque.ToUpper = it.Calque.ToUpper AndAlso IsDock(it.Ancre) Then

                    Exit For
                End If
                ' Each displayed side item records the room it was placed in as CadreDispo before
                ' its strip is cut off.
                If o.IsAffiche AndAlso IsDock(o.Ancre) Then
                    o.CadreDispo = B
                    Select Case o.Ancre
                        Case AncreEnum.Haut
                            Dim bo As Rectangle = o.Bounds
                            B = New Rectangle(B.X, B.Y + bo.Height, B.Width, B.Height - o.Bounds.Height)
                        Case AncreEnum.Bas
                            Dim bo As Rectangle = o.Bounds
                            B = New Rectangle(B.X, B.Y, B.Width, B.Height - bo.Height)
                        Case AncreEnum.Gauche
                            Dim bo As Rectangle = o.Bounds
                            B = New Rectangle(B.X + bo.Width, B.Y, B.Width - o.Bounds.Width, B.Height)
                        Case AncreEnum.Droite
                            Dim bo As Rectangle = o.Bounds
                            B = New Rectangle(B.X, B.Y, B.Width - bo.Width, B.Height)
                    End Select
                End If

            Next

            ' Widths and heights are clamped at 0 when docked items take more than the map.
            B = New Rectangle(B.X, B.Y, Math.Max(0, B.Width), Math.Max(0, B.Height))
            Return B

        End Function


        ''' <summary>
        ''' Side-docked items get their dock room directly; other anchored items also lose the space
        ''' taken by earlier displayed items at the same corner.
        ''' </summary>
        Public Function GetBoundsDisponibles(ByVal It As IDockable, ByVal A As AncreEnum) As Rectangle
            Dim B As Rectangle
            Try
                B = New Rectangle(0, 0, oC.GetWidth, oC.GetHeight)
            Catch ex As Exception
                B = New Rectangle(0, 0, 800, 600)
            End Try
            B = GetCadreDock(It)
            If IsDock(It.Ancre) Then Return B

            For i = 0 To Me.Count - 1
                Dim o As IDockable = Me.Item(i)
                If o.Calque.ToUpper = It.Calque.ToUpper Then Exit For
                ' Every item before It, displayed or not, has CadreDispo set to the room as it
                ' stands at its turn.
                o.CadreDispo = B
                If o.IsAffiche AndAlso Not IsDock(o.Ancre) Then
                    Dim bo As Rectangle = o.Bounds

                    ' Only equal corners pass here, so items stack within one corner: bottom
                    ' corners give up room at the bottom, top corners push the top down by the
                    ' earlier item's height.
                    If IsAncrageAffecte(It.Ancre, o.Ancre) Then
                        Select Case o.Ancre

                            Case AncreEnum.BasDroite
                                B = New Rectangle(B.X, B.Y, B.Width, B.Height - bo.Height)
                            Case AncreEnum.BasGauche
                                B = New Rectangle(B.X, B.Y, B.Width, B.Height - bo.Height)
                            Case AncreEnum.HautDroite
                                B = New Rectangle(B.X, B.Y + bo.Height, B.Width, B.Height - bo.Height)
                            Case AncreEnum.HautGauche
                                B = New Rectangle(B.X, B.Y + bo.Height, B.Width, B.Height - bo.Height)
                        End Select
                    End If
                End If
            Next
            B = New Rectangle(B.X, B.Y, Math.Max(0, B.Width), Math.Max(0, B.Height))
            Return B
        End Function
        ''' <summary>
        ''' The place of an anchored item of size S in the room GetBoundsDisponibles leaves it:
        ''' against its anchor's corner or edge, centred along an edge.
        ''' </summary>
        Public Function GetBoundsAncre(ByVal It As IDockable, ByVal S As Size) As Rectangle
            ' With room (10,60,880,730) and S of 200x100: HautDroite gives X=10+880-200=690, Y=60;
            ' Haut gives X=10+(880-200)\2=350, Y=60; Flottant is centred on both axes.
            Dim B As Rectangle = GetBoundsDisponibles(It, It.Ancre)
            Dim X As Integer = B.X + (B.Width - S.Width) \ 2
            Dim Y As Integer = B.Y + (B.Height - S.Height) \ 2
            Select Case It.Ancre
                Case AncreEnum.HautGauche, AncreEnum.Gauche, AncreEnum.BasGauche
                    X = B.X
                Case AncreEnum.HautDroite, AncreEnum.Droite, AncreEnum.BasDroite
                    X = B.Right - S.Width
            End Select
            Select Case It.Ancre
                Case AncreEnum.HautGauche, AncreEnum.Haut, AncreEnum.HautDroite
                    Y = B.Y
                Case AncreEnum.BasGauche, AncreEnum.Bas, AncreEnum.BasDroite
                    Y = B.Bottom - S.Height
            End Select
            Return New Rectangle(X, Y, S.Width, S.Height)
        End Function
        ''' <summary>
        ''' A Function with no Return, so it yields Nothing; items are visited in draw order.
        ''' </summary>
        Public Function RecalculAncrage()
            'recalcul la position et le positionnement des objets Dockable
            'apres suppression / ajout /affichage etc... ou tout autre changement de parametre fonctionnel


            For i = 0 To Me.Count - 1
                Dim o As IDockable = Me.Item(i)

                ' Reassigning Bounds to itself runs each item's setter, which recomputes its
                ' placement from the current room.
                o.Bounds = o.Bounds

            Next
        End Function
        ''' <summary>
        ''' Copies the settings and the map, but no items, order values or callbacks, so the copy
        ''' starts empty.
        ''' </summary>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim T As New MyDockManager
            T.GroupeType = Me.mGroupeType
            T.mGroupByDock = Me.mGroupByDock
            T.Ancre = mAncre
            T.mLeg = mLeg
            T.mMarge = Me.mMarge
            T.mAlign = mAlign
            T.oC = oC
            Return T
        End Function


        ''' <summary>
        ''' Draws one item into a Graphics already shifted so map coordinates land in the current
        ''' tile.
        ''' </summary>
        Public Delegate Sub DrawCallbackDelegate(ByVal g As Graphics)

        ''' <summary>
        ''' Run once before and once after an item is drawn, with no arguments.
        ''' </summary>
        Public Delegate Sub ActionDelegate()

        ''' <summary>
        ''' Supplies the object handed to a new bitmap layer when Redraw(index) creates one.
        ''' </summary>
        Public Delegate Function GetCalqueObject() As Object
    End Class


End Namespace
