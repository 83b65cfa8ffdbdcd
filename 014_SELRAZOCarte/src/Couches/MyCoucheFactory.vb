' A map layer that is itself a list of map items (MyCoucheItemFactory). It carries the layer's
' analysis settings (intervals, schemes, selected rows, statistics) and manages the layer's
' labels. Label definitions live in the map's shared collection (Carte.mEtiquettes) and belong to
' this layer through their ParentObjet, while each item holds its own per-label copy. Redrawing a
' label rebuilds three caches keyed by label ID, for that label and the labels fused into it: LTE
' holds the sort lists, and LQEDraw and LQE hold the quad indexes. The label is then drawn tile by
' tile into bitmaps handed to Carte.SaveCalque. DrawEtiquettes queries LQEDraw, so
' RedrawEtiquettes must build a label's index before that label is drawn. Derived layer types
' supply the map link, geometry drawing, spatial indexes and saving through the abstract members.
Imports Selrazo.Graph.Base
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Index
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.CopySetting
Imports Selrazo.Carte.Formes.Dessin.Etiquettes

Namespace Couches

    Partial Public MustInherit Class MyCoucheFactory
        Inherits System.Collections.Generic.List(Of MyCoucheItemFactory)
        Implements ICoucheMSH
        Implements Base.Divers.IEtiquettable
        Implements Base.Divers.IAttributable
        Implements Base.Divers.IRequetable

        ''' <summary>
        ''' Row indexes into this list of the selected items. The selection-only label edits
        ''' (SetEtiquettes with IsSelectedOnly, and SetEtiquettesSelection) apply to these rows
        ''' only.
        ''' </summary>
        Public mSelectedIDs As MyRowIDArray
        Public mInterval As Base.Discretisation.MyIntervals
        Public mValeurIndex As Integer
        Public mProjection As IProjection
        Public Stat As Base.Variables.MyStat
        Private mLengendable As Boolean
        Private mMaxWidthObjects, mMinWidthObjects As Single
        ''' <summary>
        ''' Per-label caches keyed by label ID, filled by the RedrawEtiquettes overloads. LTE holds
        ''' the list returned by GetTriArrayEtiquette, LQEDraw the quad index from
        ''' GetQuadEtiquetteDraw, and LQE the one from GetQuadEtiquette. Within this file only
        ''' LQEDraw is read, by DrawEtiquettes.
        ''' </summary>
        Private mLQE, mLQEDraw, mLTE As Hashtable
        Private mEtiquetteInterval As String
        Private mGraphs As Diagrammes.MyGraphs
        Public mIDIndex As Integer
        Private mIDIndexIndex As MyIndex
        Private mTaSELRAZO As Selrazo.Data.MyTable
        Private mLibTaSELRAZO, mNomFicTaSELRAZO, mPathTaSELRAZO As String
        Private mRapportStat As Rapports.MyRapportStatistiques
        Private mSchemaBordure, mSchemaCouleur, mSchemaFleche, mSchemaPuce As String
        Private mTreeQuad As MyQuadTripointIndex(Of IQuadObject)
        Private mTypeDeSchema As Base.Divers.TypeDeSchemaEnum
        Private mValueType As Fonctions.TypeValeur
        Private mVars As Base.Variables.MyVariables
        Private mDV As Selrazo.Data.Formes.Database.DatabaseDonneeView

        ''' <summary>
        ''' Sets the defaults: visible and legendable, full opacity, object widths between 5 and 15,
        ''' a colour discretisation of numeric values, and -1 for IDIndex and ValeurIndex, meaning
        ''' no column chosen. ChangeProprietesItemsEtiquettes treats a ValeurIndex of -1 as no
        ''' active analysis.
        ''' </summary>
        Public Sub New()
            mSelectedIDs = New MyRowIDArray
            mLengendable = True
            mTypeAnalyse = TypeAnalyseEnum.Discretisation
            mIsCoucheVisible = True
            Variables = New Base.Variables.MyVariables
            mOpacite = 100
            mMaxWidthObjects = 15.0F
            mMinWidthObjects = 5.0F
            IDIndex = -1
            ValeurIndex = -1
            ValueType = Fonctions.TypeValeur.Numerique
            ' The colour, bullet and border schemes come from the global map configuration, while
            ' the arrow scheme is fixed to "Defaut".
            SchemaDeCouleurs = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaCouleurDefaut
            SchemaDePuces = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaPuceDefaut
            SchemaDeBordures = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaBordureDefaut
            SchemaDeFleches = "Defaut"
            TypeDeSchema = Base.Divers.TypeDeSchemaEnum.Couleurs
            Graphs = New Diagrammes.MyGraphs
            RapportStatistiques = New Rapports.MyRapportStatistiques
            Intervals = New Base.Discretisation.MyIntervals
            Me.Stat = New Base.Variables.MyStat
            ' The caches start empty rather than Nothing, so RedrawEtiquettes can call ContainsKey
            ' on them before the first label is ever drawn.
            LQEDraw = New Hashtable
            LQE = New Hashtable
            LTE = New Hashtable
        End Sub

        ''' <summary>
        ''' Labels are not stored on the layer. The property reads and writes the map's shared label
        ''' collection, so with no map attached the getter returns Nothing and the setter does
        ''' nothing.
        ''' </summary>
        Public Property Etiquettes() As MyEtiquettes Implements Base.Divers.IEtiquettable.Etiquettes
            Get
                If Not Carte Is Nothing Then
                    Return Carte.mEtiquettes
                End If
            End Get
            Set(ByVal Value As MyEtiquettes)
                If Not Carte Is Nothing Then
                    Carte.mEtiquettes = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Gives the assembly access to the cache. DrawEtiquettes casts each LQEDraw entry to a
        ''' MyQuadTripointIndex, so only such indexes should be stored here.
        ''' </summary>
        Friend Shadows Property LQEDraw() As Hashtable
            Get
                Return mLQEDraw
            End Get
            Set(ByVal Value As Hashtable)
                mLQEDraw = Value
            End Set
        End Property
        Friend Shadows Property LQE() As Hashtable
            Get
                Return mLQE
            End Get
            Set(ByVal Value As Hashtable)
                mLQE = Value
            End Set
        End Property
        Friend Shadows Property LTE() As Hashtable
            Get
                Return mLTE
            End Get
            Set(ByVal Value As Hashtable)
                mLTE = Value
            End Set
        End Property
#Region "Etiquette"

#Region "ICategory"
        ''' <summary>
        ''' Index is a position in this item list and ID is a label key. An Index at or beyond Count
        ''' makes the getter return Nothing and the setter do nothing.
        ''' </summary>
        Public Property ItemEtiquette(ByVal ID As String, ByVal Index As Integer) As IEtiquettes Implements Base.Divers.IEtiquettable.ItemEtiquette
            Get
                If Me.Count > Index Then
                    Return (DirectCast(Me.Item(Index), Base.Divers.IItemDiscretisable)).Etiquettes(ID)
                End If
            End Get
            Set(ByVal Value As IEtiquettes)
                If Me.Count > Index Then
                    DirectCast(Me.Item(Index), Base.Divers.IItemDiscretisable).Etiquettes(ID) = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Counts the layer's items, not its labels, so this is the number of per-item label
        ''' holders.
        ''' </summary>
        Public ReadOnly Property CountEtiquette() As Integer Implements Base.Divers.IEtiquettable.CountEtiquette
            Get
                Return Me.Count
            End Get
        End Property
        ''' <summary>
        ''' Walks the whole map label collection and keeps the IDs whose ParentObjet is this very
        ''' instance, so labels of other layers are left out.
        ''' </summary>
        Public ReadOnly Property ListeEtiquettes() As System.Collections.Generic.List(Of String) Implements Base.Divers.IEtiquettable.ListeEtiquettes
            Get
                Dim l As New System.Collections.Generic.List(Of String)
                For Each entr As DictionaryEntry In Me.Etiquettes
                    Dim eti As IEtiquettes = entr.Value
                    If eti.ParentObjet Is Me Then
                        l.Add(eti.ID)
                    End If
                Next
                Return l
            End Get
        End Property
        ''' <summary>
        ''' The setter only replaces an entry that already holds a label; it never adds a new ID to
        ''' the shared collection.
        ''' </summary>
        Public Property Etiquette(ByVal ID As String) As IEtiquettes Implements Base.Divers.IEtiquettable.Etiquette
            Get
                Return Me.Etiquettes.Item(ID)
            End Get
            Set(ByVal Value As IEtiquettes)
                If Not Me.Etiquettes.Item(ID) Is Nothing Then
                    Me.Etiquettes.Item(ID) = Value
                End If
            End Set
        End Property
#End Region


        ''' <summary>
        ''' Compares the map's label named Nom with the given one. A difference in properties or in
        ''' relative position counts as a change, and a name the map does not know is reported as
        ''' unchanged.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Nom As String, ByVal Et As MyEtiquette) As Boolean
            Dim myEt As MyEtiquette = Carte.mEtiquettes.Item(Nom)
            If Not myEt Is Nothing Then
                If myEt.Egale(Et) = False Then Return True
                If myEt.PositionRelative.Equals(Et.PositionRelative) = False Then Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Returns True as soon as any label held by the item differs from the map's label under
        ''' the same key.
        ''' </summary>
        Public Function HasEtiquetteChanged(ByVal Ob As MyCoucheItemFactory) As Boolean
            For Each entr As DictionaryEntry In Ob.Etiquettes
                If HasEtiquetteChanged(entr.Key, entr.Value) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' First hides label ID on every item. It then marks as visible, and draws, only the items
        ''' whose label boxes the LQEDraw index returns inside BoundsImage, so after each tile the
        ''' visibility flags describe that tile. The LQEDraw entry for ID must exist, which
        ''' RedrawEtiquettes ensures. Point data opened here is closed only if it was not already
        ''' open on entry, so the caller's state is left as it was.
        ''' </summary>
        Public Overridable Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As System.Drawing.RectangleF, ByVal BoundsImage As Rectangle) Implements Base.Divers.IEtiquettable.DrawEtiquettes
            Dim i As Integer
            For Each obj As MyCoucheItemFactory In Me
                obj.Etiquettes.IsGrapheVisible(ID) = False
            Next
            Dim AlreadyOpen As Boolean = Me.IsOpenPTS
            If AlreadyOpen = False Then OpenPTS()
            Dim oldClipBounds As RectangleF = g.ClipBounds
            ' BoundsImage is in map pixel coordinates, and each hit's Row is an index into this
            ' item list.
            Dim arrayIndex As List(Of IQuadObject) = CType(Me.LQEDraw.Item(ID), MyQuadTripointIndex(Of IQuadObject)).Query(New MyRectangleF(BoundsImage.X, BoundsImage.Y, BoundsImage.Width, BoundsImage.Height))
            For i = 0 To arrayIndex.Count - 1
                Dim obj As MyCoucheItemFactory = Me.Item(arrayIndex(i).Row)
                Dim AlreadyOpen2 As Boolean = obj.IsOpenPTS
                If AlreadyOpen2 = False Then obj.OpenPTS()

                obj.Etiquettes.IsGrapheVisible(ID) = True
                ' When the layer's diagrams are set to stand in for this label ID, the item's
                ' diagram is drawn in place of its text label.
                If Me.Graphs.IsGarphEtiquette And Me.Graphs.EtiquetteID = ID Then
                    Me.Graphs.Draw(g, obj, Me)
                Else
                    obj.DrawEtiquette(g, ID, RealScreenBounds)
                End If
                If AlreadyOpen2 = False Then obj.ClosePTS()
            Next
            If AlreadyOpen = False Then ClosePTS()

        End Sub

        ''' <summary>
        ''' Returns True when the layer has items and at least one map label has this instance as
        ''' its parent. Otherwise the function reaches its end and returns the Boolean default,
        ''' False.
        ''' </summary>
        Public Function HasEtiquettes() As Boolean
            If Me.Count > 0 Then
                For Each entr As DictionaryEntry In Me.Carte.mEtiquettes
                    Dim myEti As MyEtiquette = entr.Value
                    If myEti.ParentObjet Is Me Then Return True
                Next
            End If
        End Function

        ''' <summary>
        ''' Redraws every label of this layer. A label whose parent has the same layer name and
        ''' parent type is first rebound to this instance, so labels left attached to another object
        ''' describing the same layer are taken over. Labels with macro text items that are not
        ''' fused into another label are redrawn on all tiles; the rest lose their bitmap layer.
        ''' With no items, RemoveCalques clears the layer's bitmap layers.
        ''' </summary>
        Friend Overridable Sub RedrawEtiquettes() Implements Base.Divers.IEtiquettable.RedrawEtiquettes
            If Carte Is Nothing Then Exit Sub

            Carte.mListeCouches.SetParentCarte(Carte)
            If Carte.mListeCouches.IsDrawOnlyIntersect Then Dim BoundBackUp As Region = Carte.GetRegion
            Dim curKey As String = Me.NomCouche.ToUpper
            If Me.Count > 0 Then
                For Each entre As DictionaryEntry In Carte.mEtiquettes
                    Dim myEt As MyEtiquette = entre.Value
                    If myEt.ParentObjet.NomCouche = Me.NomCouche And myEt.ParentObjet.TypeParent = Me.TypeParent Then
                        myEt.ParentObjet = Me
                    End If
                    Dim obImage As Base.Divers.IEtiquettable = myEt.ParentObjet
                    If obImage Is Me Then
                        Dim EtiquetteID As String = myEt.ID
                        ' A fused label is drawn as part of its fusion parent, so it keeps no
                        ' bitmap of its own.
                        If HasMacroTexteItems(EtiquetteID) And Carte.mEtiquettes.IsFusionned(EtiquetteID) = False Then
                            RedrawEtiquettes(myEt.ID)
                        Else
                            Carte.ListeBMP.Remove(EtiquetteID)
                        End If
                    End If
                Next
            Else
                RemoveCalques()
            End If
        End Sub

        ''' <summary>
        ''' Redraws label ID on the single tile numbered nImages. Tiles are numbered from 1, while
        ''' SaveCalque takes the zero-based slot nImages - 1. A fused label only has its bitmap
        ''' removed.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer) Implements Base.Divers.IEtiquettable.RedrawEtiquettes
            Dim myEti As MyEtiquette = Carte.Etiquettes.Item(ID)
            Dim IDCurImage As String = myEti.ID
            If Etiquettes.IsFusionned(ID) Then
                Carte.ListeBMP.Remove(IDCurImage)
                Exit Sub
            End If
            Carte.onPerformStep()
            ' The tile's rectangle in map pixels is derived from its number and the map's width
            ' and height.
            Dim BoundsImage As Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(nImages, Carte.mWidth, Carte.mHeight)
            Dim OutRectangle As Boolean = False
            ' When an inset rectangle is set and the tile lies wholly outside it, Nothing is saved
            ' for the tile's slot and no drawing happens.
            If Not Carte.RectangleEncart Is Nothing Then
                If BoundsImage.IntersectsWith(Carte.RectangleEncart.ToRectangle) = False Then
                    Carte.SaveCalque(Nothing, IDCurImage, nImages - 1)
                    OutRectangle = True
                End If
            End If
            If OutRectangle = False Then
                ' The caches are rebuilt before drawing because DrawEtiquettes queries LQEDraw.
                ' Adding or replacing keeps exactly one entry per label ID.
                Dim tri As List(Of Integer) = GetTriArrayEtiquette(myEti.ID)
                If Me.LTE.ContainsKey(myEti.ID) = False Then
                    Me.LTE.Add(myEti.ID, tri)
                Else
                    Me.LTE.Item(myEti.ID) = tri
                End If
                Dim qtid As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquetteDraw(myEti.ID)
                If Me.LQEDraw.ContainsKey(myEti.ID) = False Then
                    Me.LQEDraw.Add(myEti.ID, qtid)
                Else
                    Me.LQEDraw.Item(myEti.ID) = qtid
                End If

                Dim qti As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(myEti.ID)
                If Me.LQE.ContainsKey(myEti.ID) = False Then
                    Me.LQE.Add(myEti.ID, qti)
                Else
                    Me.LQE.Item(myEti.ID) = qti
                End If
                ' Labels fused into this one are drawn on the same bitmap, so their sort lists and
                ' quad indexes are rebuilt as well.
                Dim arrayIDChilds As List(Of String) = Carte.Etiquettes.GetListeFusionnedChilds(ID)
                For i As Integer = 0 To arrayIDChilds.Count - 1
                    tri = GetTriArrayEtiquette(arrayIDChilds.Item(i))
                    If Me.LTE.ContainsKey(arrayIDChilds.Item(i)) = False Then
                        Me.LTE.Add(arrayIDChilds.Item(i), tri)
                    Else
                        Me.LTE.Item(arrayIDChilds.Item(i)) = tri
                    End If
                    qtid = GetQuadEtiquetteDraw(arrayIDChilds.Item(i))
                    If Me.LQEDraw.ContainsKey(arrayIDChilds.Item(i)) = False Then
                        Me.LQEDraw.Add(arrayIDChilds.Item(i), qtid)
                    Else
                        Me.LQEDraw.Item(arrayIDChilds.Item(i)) = qtid
                    End If

                    qti = GetQuadEtiquette(arrayIDChilds.Item(i))
                    If Me.LQE.ContainsKey(arrayIDChilds.Item(i)) = False Then
                        Me.LQE.Add(arrayIDChilds.Item(i), qti)
                    Else
                        Me.LQE.Item(arrayIDChilds.Item(i)) = qti
                    End If

                Next
                ' The bitmap has the tile's size. The translation by -X, -Y maps map pixels onto
                ' it, so for a tile starting at (1000, 500), map point (1000, 500) lands at the
                ' bitmap's (0, 0). The transparent clear lets the tile overlay other layers.
                Dim CarteImage As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                Carte.onProgressInfoText("Dessin des étiquettes :" & myEti.ID & " " & nImages.ToString)

                CarteImage.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                ' The global export flag is raised only around this tile's drawing and lowered
                ' right after, before the bitmap is saved.
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                Dim g As Graphics = Graphics.FromImage(CarteImage)
                g.TranslateTransform(-BoundsImage.X, -BoundsImage.Y)
                g.Clear(Color.Transparent)
                ' After the translation, VisibleClipBounds is the tile's rectangle in map pixels.
                ' It is converted to real-world bounds, which are passed on to each item's label
                ' drawing.
                Dim RealBounds As MyRectangleF = Carte.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                DrawEtiquettes(g, myEti.ID, RealBounds.ToRectangleF, BoundsImage)
                g.Dispose()
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                Carte.SaveCalque(CarteImage, IDCurImage, nImages - 1)
                CarteImage.Dispose()
            End If
            ' The labels read their rows through the layer's table, kept open while they are drawn; closed
            ' once drawn, as the table's other readers close it, so that its file can be rewritten.
            If TableSELRAZO IsNot Nothing Then TableSELRAZO.CloseTable()
        End Sub
        ''' <summary>
        ''' Redraws label ID on every tile of the map. An unknown ID or a fused label only has its
        ''' bitmap layer removed. Drawing happens only when the label's parent is this instance and
        ''' the label has macro text items; otherwise its bitmap layer is dropped.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String) Implements Base.Divers.IEtiquettable.RedrawEtiquettes
            If Carte Is Nothing Then Exit Sub

            Carte.Etiquettes.SetParentCarte(Carte)

            Dim myEti As MyEtiquette = Etiquettes.Item(ID)
            If myEti Is Nothing Then
                Carte.ListeBMP.Remove(ID)
                Exit Sub
            Else
                ' Here the label is rebound when its parent has the same layer name and type.
                If myEti.ParentObjet.NomCouche = Me.NomCouche And myEti.ParentObjet.TypeParent = Me.TypeParent Then myEti.ParentObjet = Me
            End If
            If Etiquettes.IsFusionned(ID) Then
                Carte.ListeBMP.Remove(ID)
                Exit Sub
            End If
            Dim obImage As Base.Divers.IEtiquettable = myEti.ParentObjet
            If obImage Is Me Then
                myEti.ParentObjet = Me
                Dim EtiquetteID As String = myEti.ID
                If HasMacroTexteItems(myEti.ID) Then

                    Carte.onProgressInfoText("Dessin des étiquettes :" & myEti.ID)
                    ' Registers a bitmap layer for the label the first time it is drawn, so
                    ' SaveCalque has an entry to fill for each tile.
                    If Carte.ListeBMP.Contains(EtiquetteID) = False Then Carte.ListeBMP.Add(EtiquetteID, New Base.Divers.MyBMPCalque(True, myEti))

                    Dim tri As List(Of Integer) = GetTriArrayEtiquette(myEti.ID)
                    If Me.LTE.ContainsKey(myEti.ID) = False Then
                        Me.LTE.Add(myEti.ID, tri)
                    Else
                        Me.LTE.Item(myEti.ID) = tri
                    End If
                    Dim qtid As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquetteDraw(myEti.ID)
                    If Me.LQEDraw.ContainsKey(myEti.ID) = False Then
                        Me.LQEDraw.Add(myEti.ID, qtid)
                    Else
                        Me.LQEDraw.Item(myEti.ID) = qtid
                    End If

                    Dim qti As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(myEti.ID)
                    If Me.LQE.ContainsKey(myEti.ID) = False Then
                        Me.LQE.Add(myEti.ID, qti)
                    Else
                        Me.LQE.Item(myEti.ID) = qti
                    End If
                    Dim arrayIDChilds As List(Of String) = Carte.Etiquettes.GetListeFusionnedChilds(ID)
                    For i As Integer = 0 To arrayIDChilds.Count - 1
                        tri = GetTriArrayEtiquette(arrayIDChilds.Item(i))
                        If Me.LTE.ContainsKey(arrayIDChilds.Item(i)) = False Then
                            Me.LTE.Add(arrayIDChilds.Item(i), tri)
                        Else
                            Me.LTE.Item(arrayIDChilds.Item(i)) = tri
                        End If
                        qtid = GetQuadEtiquetteDraw(arrayIDChilds.Item(i))
                        If Me.LQEDraw.ContainsKey(arrayIDChilds.Item(i)) = False Then
                            Me.LQEDraw.Add(arrayIDChilds.Item(i), qtid)
                        Else
                            Me.LQEDraw.Item(arrayIDChilds.Item(i)) = qtid
                        End If

                        qti = GetQuadEtiquette(arrayIDChilds.Item(i))
                        If Me.LQE.ContainsKey(arrayIDChilds.Item(i)) = False Then
                            Me.LQE.Add(arrayIDChilds.Item(i), qti)
                        Else
                            Me.LQE.Item(arrayIDChilds.Item(i)) = qti
                        End If

                    Next
                    ' The map is cut into GetNbImages tiles numbered from 1. Tile i is saved at
                    ' slot i - 1, so with 4 tiles the slots are 0 to 3.
                    Dim nbimages As Integer = Base.Divers.MyBMPCalques.GetNbImages(Carte.mWidth, Carte.mHeight)
                    For i As Integer = 1 To nbimages
                        Carte.onPerformStep()
                        Dim BoundsImage As Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(i, Carte.mWidth, Carte.mHeight)
                        Dim OutRectangle As Boolean = False
                        If Not Carte.RectangleEncart Is Nothing Then
                            If BoundsImage.IntersectsWith(Carte.RectangleEncart.ToRectangle) = False Then
                                Carte.SaveCalque(Nothing, EtiquetteID, i - 1)
                                OutRectangle = True
                            End If
                        End If
                        If OutRectangle = False Then
                            Dim CarteImage As New Bitmap(BoundsImage.Width, BoundsImage.Height)
                            Carte.onProgressInfoText("Dessin des étiquettes :" & myEti.ID & " " & i.ToString)

                            CarteImage.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim g As Graphics = Graphics.FromImage(CarteImage)
                            g.TranslateTransform(-BoundsImage.X, -BoundsImage.Y)
                            g.Clear(Color.Transparent)
                            Dim RealBounds As MyRectangleF = Carte.GetReelBoundsFromPTPBox(g.VisibleClipBounds)
                            DrawEtiquettes(g, myEti.ID, RealBounds.ToRectangleF, BoundsImage)
                            g.Dispose()
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            Carte.SaveCalque(CarteImage, EtiquetteID, i - 1)
                            CarteImage.Dispose()
                        End If
                    Next
                    ' As in the single-tile overload: the table the labels read is closed once they are drawn.
                    If TableSELRAZO IsNot Nothing Then TableSELRAZO.CloseTable()
                Else
                    Carte.ListeBMP.Remove(EtiquetteID)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Needs the layer's table: the new label is built from its variables. If SetEtiquette
        ''' returns False, nothing is added and Nothing is returned. The label is stored under a
        ''' free map ID. When Redraw is set, its fusion parent is also redrawn, so the merged bitmap
        ''' includes it, before the final map bitmap is recomposed.
        ''' </summary>
        Public Function AddNewEtiquette(ByVal Redraw As Boolean) As MyEtiquette
            If Not Me.TableSELRAZO Is Nothing Then
                Dim myEti As MyEtiquette = MyEtiquettes.GetNewEtiquettes(Me)
                myEti.ParentObjet = Me
                If myEti.SetEtiquette(Me.TableSELRAZO.mVariables) = True Then
                    Me.Carte.Etiquettes.Add(Me.Carte.Etiquettes.GetFreeID, myEti)
                    If Redraw Then
                        RedrawEtiquettes(myEti.ID)
                        If Me.Carte.Etiquettes.IsFusionned(myEti.ID) Then
                            Dim parent As MyEtiquette = Me.Carte.Etiquettes.GetFusionnedParent(myEti.ID)
                            If Not parent Is Nothing Then RedrawEtiquettes(parent.ID)
                        End If
                        Me.Carte.RedrawBMPFinal()
                        Me.Carte.Invalidate()
                    End If
                    Return myEti
                End If
            End If
        End Function
        ''' <summary>
        ''' Opens the property dialog for label ID and works on a clone, so cancelling changes
        ''' nothing. The dialog starts from the first selected item's copy, or from item 0's copy
        ''' when all items are edited, if that item holds the label. It returns False when there are
        ''' no items, the ID is unknown or the label belongs to another layer, and False on cancel,
        ''' since that path reaches the end.
        ''' </summary>
        Public Function SetEtiquettes(ByVal ID As String, ByVal Redraw As Boolean, ByVal IsSelectedOnly As Boolean) As Boolean
            If Me.Count = 0 Then Return False
            If Me.Carte.Etiquettes.CleExiste(ID) = False Then Return False
            Dim myEti As MyEtiquette = Me.Carte.Etiquettes.Item(ID).Clone()
            If Not myEti.ParentObjet Is Me Then Return False
            Dim TableVars As MyVariables = Nothing
            If Not myEti.ParentObjet.TableSELRAZO Is Nothing Then TableVars = myEti.ParentObjet.TableSELRAZO.mVariables
            ' The fusion parent is remembered so that, if the edit moves the label under a
            ' different parent, the old parent is redrawn without it.
            Dim OldFusionID As String = myEti.FusionID
            If IsSelectedOnly Then
                If mSelectedIDs.Count > 0 Then
                    If Me.Item(mSelectedIDs.Item(0)).Etiquettes.CleExiste(ID) Then
                        myEti = Me.Item(mSelectedIDs.Item(0)).Etiquettes.Item(ID).Clone
                    End If
                End If
            Else

                If Me.Count > 0 Then
                    If Me.Item(0).Etiquettes.CleExiste(ID) Then
                        myEti = Me.Item(0).Etiquettes.Item(ID).Clone
                    End If
                End If
            End If
            ' This untouched copy of the dialog's starting values is what the relative position is
            ' compared against once the dialog closes.
            Dim backup As MyEtiquette = myEti.Clone()
            Dim EtiquettesModify As New DessinEtiquettesProprietes(myEti, TableVars)
            If EtiquettesModify.ShowDialog = DialogResult.OK Then
                myEti = CType(EtiquettesModify.mEtiquette, MyEtiquette)
                Dim HasPositionRelativeChanged As Boolean = False
                If Not myEti.PositionRelative.Equals(backup.PositionRelative) Then
                    HasPositionRelativeChanged = True
                End If
                If IsSelectedOnly Then
                    For i As Integer = 0 To mSelectedIDs.Count - 1
                        ' Every property except the text is copied onto each selected item's
                        ' label. Relative positions are overwritten only when the dialog changed
                        ' them, so per-item placements otherwise survive.
                        Me.ItemEtiquette(ID, mSelectedIDs.Item(i)).GetProprietesFromSansTexte(myEti)
                        If HasPositionRelativeChanged Then
                            Me.ItemEtiquette(ID, mSelectedIDs.Item(i)).PositionRelative = myEti.PositionRelative
                        End If
                    Next
                Else

                    For i As Integer = 0 To Me.Count - 1
                        Me.Item(i).Etiquettes.Item(ID).GetProprietesFromSansTexte(myEti)
                        If HasPositionRelativeChanged Then
                            Me.Item(i).Etiquettes.Item(ID).PositionRelative = myEti.PositionRelative
                        End If
                    Next
                    ' In the all-items case the label text is written to item 0 only.
                    Me.Item(0).Etiquettes.Item(ID).Label = myEti.Label
                End If
                If Redraw Then
                    RedrawEtiquettes(ID)
                    ' The fusion parent's bitmap contains this label, so it is redrawn after the
                    ' label itself.
                    Dim parent As MyEtiquette = Carte.mEtiquettes.GetFusionnedParent(ID)
                    If Not parent Is Nothing Then RedrawEtiquettes(parent.ID)
                    If OldFusionID <> myEti.FusionID And Me.Carte.mEtiquettes.CleExiste(OldFusionID) Then
                        Dim parentBis As MyEtiquette = Me.Carte.mEtiquettes.Item(OldFusionID)
                        If Not parentBis Is Nothing Then RedrawEtiquettes(OldFusionID)
                    End If
                    Me.Carte.RedrawBMPFinal()
                    Me.Carte.CarteControl.P.Invalidate()
                End If
                Return True
            End If
        End Function
        ''' <summary>
        ''' Before opening the multi-label dialog for the layer, copies the text of each map label
        ''' onto item 0's matching label, so the dialog shows the current text. The dialog is given
        ''' an empty row array. Returns True only when the dialog is confirmed.
        ''' </summary>
        Public Function SetEtiquettes(ByVal Redraw As Boolean) As Boolean
            If Me.Count = 0 Then Return False
            Dim IsMix As Boolean = False
            Dim e As MyEtiquettes = Me.Item(0).Etiquettes
            For Each entr As DictionaryEntry In e
                Dim c As MyEtiquette = entr.Value
                c.Label = Me.Carte.Etiquettes.Item(entr.Key).Label
            Next

            If Not e Is Nothing Then
                Dim EtiquettesModify As New DessinEtiquettesModify(Me, New MyRowIDArray, Redraw)
                If EtiquettesModify.ShowDialog = DialogResult.OK Then
                    Return True
                End If
            End If
        End Function
        ''' <summary>
        ''' Like SetEtiquettes(Redraw), but the dialog gets the selected rows. On OK, each label the
        ''' dialog reports as modified is added to the map under a free ID if missing. Its
        ''' properties, and its position only when the dialog's position box is checked, go to every
        ''' selected item. Its text goes to the map label, and the label is redrawn. The final
        ''' bitmap is recomposed once at the end.
        ''' </summary>
        Public Function SetEtiquettesSelection(ByVal Redraw As Boolean) As Object
            If Me.Count = 0 Then Return False
            Dim Retour As Object
            Dim VarTemp As MyVariables
            If Not Me.TableSELRAZO Is Nothing Then
                VarTemp = Me.TableSELRAZO.VariablesAttributs
            End If
            Dim e As MyEtiquettes = Me.Item(0).Etiquettes
            For Each entr As DictionaryEntry In e
                Dim c As MyEtiquette = entr.Value
                c.Label = Me.Carte.Etiquettes.Item(entr.Key).Label
            Next

            If Not e Is Nothing Then
                Dim EtiquettesModify As New DessinEtiquettesModify(Me, mSelectedIDs, Redraw)
                If EtiquettesModify.ShowDialog = DialogResult.OK Then
                    For i As Integer = 0 To EtiquettesModify.ArrayModified.Count - 1
                        Dim EtiID As String = EtiquettesModify.ArrayModified.Item(i)
                        If Me.Etiquettes.CleExiste(EtiID) = False Then
                            Me.Carte.Etiquettes.Add(Me.Carte.Etiquettes.GetFreeID, EtiquettesModify.mEtiquettes.Item(EtiID))
                        End If

                        For x As Integer = 0 To mSelectedIDs.Count - 1
                            Me.ItemEtiquette(EtiID, mSelectedIDs.Item(x)).GetProprietesFromSansTexte(EtiquettesModify.mEtiquettes.Item(EtiID))
                            If EtiquettesModify.IsPosition.Checked Then
                                Me.ItemEtiquette(EtiID, mSelectedIDs.Item(x)).PositionRelative = EtiquettesModify.mEtiquettes.Item(EtiID).PositionRelative
                            End If
                        Next

                        Me.Carte.Etiquettes.Item(EtiID).Label = EtiquettesModify.mEtiquettes.Item(EtiID).Label
                        RedrawEtiquettes(EtiID)
                    Next
                    Me.Carte.RedrawBMPFinal()
                    Me.Carte.CarteControl.P.Invalidate()
                End If
            End If
            Return Retour
        End Function

#Region "IAttributable"

        ''' <summary>
        ''' Pushes map label ID onto the listed items, cloning it with each item's own relative
        ''' position. Row indexes at or beyond Count are skipped, and nothing happens if the label
        ''' is unknown or belongs to another layer.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String, ByVal mSelectedIDs As MyRowIDArray)
            If Me.Etiquettes.CleExiste(ID) = False Then Exit Sub
            Dim et As IEtiquettes = Me.Etiquettes.Item(ID)
            If Not et.ParentObjet Is Me Then Exit Sub
            For i As Integer = 0 To mSelectedIDs.Count - 1
                If mSelectedIDs.Item(i) < Me.Count Then
                    Dim [oF] As MyCoucheItemFactory = Me.Item(mSelectedIDs.Item(i))
                    [oF].Etiquettes.Item(ID) = et.CloneAvecPositionsRelative([oF].Etiquettes.Item(ID))
                End If
            Next

        End Sub
        ''' <summary>
        ''' Pushes map label ID onto every item while keeping each item's relative position. With an
        ''' active analysis (intervals present and ValeurIndex chosen) and a scheme that colours
        ''' label backgrounds or text backgrounds, the per-item background carries the analysis
        ''' colour. That background is saved before the copy and restored after it.
        ''' </summary>
        Public Sub ChangeProprietesItemsEtiquettes(ByVal ID As String) Implements Base.Divers.IEtiquettable.ChangeProprietesItemsEtiquettes
            Dim IsFondEtiquette As Boolean = False
            Dim IsFondTexteEtiquette As Boolean = False
            If Me.Intervals.Count > 0 And Me.ValeurIndex > -1 Then

                If Me.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.FondEtiquettes Then
                    IsFondEtiquette = True
                ElseIf Me.TypeDeSchema = Base.Divers.TypeDeSchemaEnum.TexteEtiquettes Then
                    IsFondTexteEtiquette = True
                End If
            End If
            If Me.Etiquettes.CleExiste(ID) = False Then Exit Sub
            Dim et As IEtiquettes = Me.Etiquettes.Item(ID)
            If Not et.ParentObjet Is Me Then Exit Sub
            For Each c As ICoucheItemMSH In Me
                If IsFondEtiquette = False And IsFondTexteEtiquette = False Then
                    c.Etiquettes.Item(ID) = et.CloneAvecPositionsRelative(c.Etiquettes.Item(ID))
                ElseIf IsFondEtiquette = True Then
                    ' For example, under FondEtiquettes an item whose label background got the
                    ' colour of its class keeps that colour, while its other label properties come
                    ' from the map label.
                    Dim b As Selrazo.Utilities.Dessin.MyBackground = CType(c.Etiquettes.Item(ID).Back.Clone, Selrazo.Utilities.Dessin.MyBackground)
                    c.Etiquettes.Item(ID) = et.CloneAvecPositionsRelative(c.Etiquettes.Item(ID))
                    c.Etiquettes.Item(ID).Back.GetProprietesFromBackground(b)
                ElseIf IsFondTexteEtiquette = True Then
                    Dim b As Selrazo.Utilities.Dessin.MyBackground = CType(c.Etiquettes.Item(ID).BackTexte.Clone, Selrazo.Utilities.Dessin.MyBackground)
                    c.Etiquettes.Item(ID) = et.CloneAvecPositionsRelative(c.Etiquettes.Item(ID))
                    c.Etiquettes.Item(ID).BackTexte.GetProprietesFromBackground(b)
                End If
            Next
        End Sub

#End Region
#End Region

        ''' <summary>
        ''' The kind of analysis the layer displays. Discretisation is the default set by the
        ''' constructor.
        ''' </summary>
        Public Enum TypeAnalyseEnum
            Discretisation
            Proportionnelle
            Discret_et_Proportionnelle
        End Enum

#Region "Membres de chaque type de couche"
        ' Each layer type (zones, points, networks, circles, flows) and the map itself override these.
        Public MustOverride Function HasBackgroundChanged(ByVal Ob As MyCoucheItemFactory) As Boolean
        ''' <summary>
        ''' The map this layer belongs to. The label members in this file reach the shared label
        ''' collection, the bitmap layers, the progress events and SaveCalque through it.
        ''' </summary>
        Public MustOverride Property Carte() As Base.MyCartes
        Public MustOverride Property CarteControl() As CartesControl Implements Base.Divers.IAttributable.CarteControl
        Public MustOverride Function GetPosition(ByVal Index As Integer) As MyTriPoint Implements Base.Divers.IAttributable.GetPosition
        Public MustOverride Property CarteBounds() As MyRectangleF Implements Base.Divers.IEtiquettable.CarteBounds
        Public MustOverride ReadOnly Property TypeParent() As Fonctions.TypeDeParent Implements Base.Divers.ILegendable.TypeParent
        ''' <summary>
        ''' The map link used by the label code. RedrawEtiquettes calls the map's own label
        ''' collection's SetParentCarte before working with labels.
        ''' </summary>
        Public MustOverride Sub SetParentCarte(ByVal Cs As Base.MyCartes)
        Public MustOverride Sub SetProprietesTo(ByRef R As MyCoucheItemFactory)
        Public MustOverride Function SetProprietes() As Boolean
        Public MustOverride Sub ReBuildSpatialIndex() Implements Base.Divers.IAttributable.ReBuildSpatialIndex
        Public MustOverride Sub LoadAsyncSpatialIndex() Implements Base.Divers.IAttributable.LoadAsyncSpatialIndex
        Public MustOverride Sub ReBuildSpatialIndex(ByVal Cs As Base.Divers.ICarte, ByVal VisibleReelBounds As MyRectangleF, ByVal IsAsync As Boolean) Implements Base.Divers.IAttributable.ReBuildSpatialIndex
        Public MustOverride Sub GetTreeQuadIndex(ByVal Cs As Base.MyCartes)
        Public MustOverride Sub OrienteClockWise() Implements Base.Divers.IAttributable.OrienteClockWise
        Public MustOverride Function GetListeCalques() As Config.MyStringArray Implements Base.Divers.IAttributable.GetListeCalques
        Public MustOverride Function GetCarteBounds() As MyRectangleF Implements Base.Divers.IAttributable.GetCarteBounds
        Public MustOverride Function GetReelBounds() As MyRectangleF Implements Base.Divers.IAttributable.GetReelBounds
        Public MustOverride Function SetZoomProprietes() As Boolean Implements Base.Divers.IAttributable.SetZoomProprietes
        Public MustOverride Property ZoomLimiteSup() As Double Implements Base.Divers.IAttributable.ZoomLimiteSup
        Public MustOverride Property ZoomLimiteInf() As Double Implements Base.Divers.IAttributable.ZoomLimiteInf
        ''' <summary>
        ''' OpenPaths and ClosePaths bracket access to the layer's geometry, in the same
        ''' open-then-close pattern DrawEtiquettes uses for point data.
        ''' </summary>
        Public MustOverride Sub OpenPaths() Implements ICoucheMSH.OpenPaths
        Public MustOverride Sub ClosePaths() Implements ICoucheMSH.ClosePaths
        Public MustOverride Function SelectRegion(ByVal RFList As List(Of MyRectangleF), ByVal Inter As Fonctions.TypeIntersection) As MyRowIDArray Implements Base.Divers.IAttributable.SelectRegion
        Public MustOverride Function RecreerTableSELRAZO(ByVal Path As String) As Boolean Implements ICoucheMSH.RecreerTableSELRAZO
        Public MustOverride Sub SaveAs(ByVal NomGR As String, ByVal ParentCarte As Base.MyCartes, ByVal IsOpenPTS As Boolean, ByVal IsReInitialise As Boolean)
        Public MustOverride Sub SauverMSH(ByVal Path As String) Implements Base.Divers.IAttributable.SauverMSH
        Public MustOverride Sub SauverMSHSelection(ByVal Pref As String, ByVal ArrayIndexSelection As MyRowIDArray) Implements Base.Divers.IAttributable.SauverMSHSelection
        Public MustOverride Sub RedrawIABase() Implements Base.Divers.IAttributable.RedrawIABase
        Friend MustOverride Sub ReDrawIA(ByVal MovableOnly As Boolean) Implements Base.Divers.IAttributable.RedrawIA
        Friend MustOverride Sub ReDrawIA() Implements Base.Divers.IAttributable.RedrawIA
        Public MustOverride Function GetCalquesBase() As List(Of String)
        Public MustOverride Function GetCalqueLegendeAnalyse() As String
        Public MustOverride Function GetCalqueLegendeAnalyseHisto() As String
        Public MustOverride Function GetCalqueLegendeDiagramme() As String
        Public MustOverride Function GetCalqueLegendeDiagrammeGraph() As String
        Public MustOverride Sub RedrawRapports() Implements Base.Divers.IRapportable.RedrawRapports
        ''' <summary>
        ''' The label bitmaps are built separately by RedrawEtiquettes; these overrides draw the
        ''' layer's own geometry, either whole or limited to the given real-world bounds.
        ''' </summary>
        Public MustOverride Sub Draw(ByVal g As Graphics) Implements ICoucheMSH.Draw
        Public MustOverride Sub Draw(ByVal g As Graphics, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.Draw
        Public MustOverride Function IsDrawableZoom() As Boolean
        Public MustOverride Sub Dispose() Implements ICoucheMSH.Dispose
#End Region

    End Class
End Namespace
