' Redraws this layer's chart diagrams into the map's tiled bitmap layers, and applies named arrow,
' border, symbol and colour schemes to the entries of the layer's legend intervals.
' RedrawDiagrammes first collects the items to draw. With a spatial index it queries only the
' visible area, or only the strips a pending translation uncovers; otherwise it takes every item.
' It then renders one bitmap per screen tile and stores each tile through Carte.SaveCalque. Each
' scheme method looks the scheme up by name in a singleton collection and copies its entries onto
' the legend entries by position, either directly or reversed. If the name is unknown it falls
' back to the index overload with index 0. It then reapplies the intervals or categories and, on
' request, redraws the layer and the final map bitmap behind a progress bar. Global state is
' shared through Déclarations.CONFIG.CARTE, and ModeExport is switched on only while a tile is
' being drawn.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Diagrammes
Imports System.Xml.Serialization
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Config


Namespace Couches

    Partial Public MustInherit Class MyCoucheFactory
        Inherits List(Of MyCoucheItemFactory)
        Implements Base.Divers.IEtiquettable
        Implements Base.Divers.IAttributable
        Implements Base.Divers.IRequetable
        Implements ICoucheMSH '19/05/2010

#Region "Graphes"



        ''' <summary>
        ''' Does nothing until the layer is attached to a map. The graphs' parent is set before any
        ''' other step, so that later drawing and legend calls work against this layer.
        ''' </summary>
        Public Sub RedrawDiagrammes() Implements IDiscretisable.RedrawDiagrammes
            If Me.Carte Is Nothing Then Exit Sub
            Graphs.SetParentCarte(Me)

            Dim bCalqueOK As Boolean
            Dim r As Region
            ' The region is fetched only in draw-only-intersect mode. The dispose further down is
            ' guarded by the same test, so the two conditions must change together.
            If Carte.mListeCouches.IsDrawOnlyIntersect Then r = Carte.GetRegion()

            '**************************************************
            Dim Calque As String
            Dim NomCalque As String


            Dim mi As Integer
            '**********************************************************
            'RAZ de la liste des ID des fichiers contenant des images PTS
            '**********************************************************
            NomCalque = Me.NomCouche.ToUpper

            ' An empty layer takes the final branch, where its layers are removed through
            ' RemoveCalques instead of being drawn.
            If Me.Count > 0 Then
                bCalqueOK = True
                Calque = GetCalqueDiagrammes()

                ' When the graphs are label based (IsGarphEtiquette), they are rendered through
                ' the label layer. The label with the graphs' ID is redrawn, and the diagram
                ' bitmap layer and both docked legends are removed so that no stale diagram tiles
                ' or legends stay on screen.
                If Graphs.HasGraphs And Graphs.IsGarphEtiquette Then
                    If Etiquettes.CleExiste(Graphs.EtiquetteID) Then RedrawEtiquettes(Graphs.EtiquetteID)

                    Carte.ListeBMP.Remove(Calque)
                    Carte.mDockManager.Remove(Graphs.Legend.Calque)
                    Carte.mDockManager.Remove(Graphs.GraphLegend.Calque)
                ElseIf Graphs.HasGraphs Then
                    ' The layer's point data is opened before any item is queried or drawn.
                    OpenPTS()
                    Dim oList As List(Of IQuadObject)
                    Dim Bmps As List(Of Bitmap)
                    Dim NbImages As Integer
                    Dim RectF As MyRectangleF
                    Dim RectCarteReel As MyRectangleF
                    Dim RectC1, RectC2, RectC, RectC4 As MyRectangleF

                    Dim oListS As List(Of IQuadObject)

                    Dim i As Integer
                    Dim c As MyCoucheItemFactory
                    Dim mk As Integer
                    Dim Rect As Rectangle
                    ' The spatial index, when present, limits the collection to items whose bounds
                    ' meet the requested screen areas converted to real map coordinates.
                    If TreeQuadIndex IsNot Nothing Then
                        '*********************************************
                        'Détermination des items visibles dans l'écran
                        '*********************************************
                        If Carte.TranslateDeplacement Is Nothing Then
                            ' With no pending translation, the whole screen rectangle from (0,0)
                            ' to width × height is queried in one call.
                            RectF = New MyRectangleF(0, 0, Carte.mWidth, Carte.mHeight)
                            RectCarteReel = Carte.GetReelBoundsFromPTPBox(RectF.ToRectangleF)
                            oList = TreeQuadIndex.Query(RectCarteReel)
                        Else
                            ' During a translation, only the two strips uncovered by the shift
                            ' need fresh items. For an 800 × 600 screen shifted by X=100, Y=-50,
                            ' RectC1 is (0,0,100,600), the left strip. RectC2 is (100,550,700,50),
                            ' the bottom strip without the corner that RectC1 already covers.
                            If Carte.TranslateDeplacement.X > 0 Then
                                RectC1 = New MyRectangleF(0, 0, Carte.TranslateDeplacement.X, Carte.mHeight)
                                If Carte.TranslateDeplacement.Y > 0 Then
                                    RectC2 = New MyRectangleF(Carte.TranslateDeplacement.X, 0, Carte.mWidth - Carte.TranslateDeplacement.X, Carte.TranslateDeplacement.Y)
                                Else
                                    RectC2 = New MyRectangleF(Carte.TranslateDeplacement.X, Carte.mHeight + Carte.TranslateDeplacement.Y, Carte.mWidth - Carte.TranslateDeplacement.X, -Carte.TranslateDeplacement.Y)
                                End If
                            Else
                                ' X of zero or less uncovers a strip on the right. For X=-100 on
                                ' an 800-wide screen, RectC1 is (700,0,100,600). X exactly 0 also
                                ' lands here and gives a zero-width strip at the right edge.
                                RectC1 = New MyRectangleF(Carte.mWidth + Carte.TranslateDeplacement.X, 0, -Carte.TranslateDeplacement.X, Carte.mHeight)
                                If Carte.TranslateDeplacement.Y > 0 Then
                                    RectC2 = New MyRectangleF(0, 0, Carte.mWidth + Carte.TranslateDeplacement.X, Carte.TranslateDeplacement.Y)
                                Else
                                    RectC2 = New MyRectangleF(0, Carte.mHeight + Carte.TranslateDeplacement.Y, Carte.mWidth + Carte.TranslateDeplacement.X, -Carte.TranslateDeplacement.Y)
                                End If
                            End If
                            ' Both screen strips are converted to real coordinates before
                            ' querying, because the index is built in map units and not in pixels.
                            RectC = Carte.GetReelBoundsFromPTPBox(RectC1.ToRectangleF)
                            RectC4 = Carte.GetReelBoundsFromPTPBox(RectC2.ToRectangleF)
                            ' The results of the two strip queries are merged into one list, and
                            ' that list is what Graphs.Draw receives.
                            oList = TreeQuadIndex.Query(RectC)
                            oListS = TreeQuadIndex.Query(RectC4)

                            'Ajout des résultats du deuxième
                            For n As Integer = 0 To oListS.Count - 1
                                oList.Add(oListS.Item(n))
                            Next
                        End If
                    Else
                        ' Without a spatial index, the item data is opened and every item of the
                        ' layer is drawn, whatever its position.
                        OpenPTSItems()
                        oList = New List(Of IQuadObject)
                        For i = 0 To Me.Count - 1
                            c = Me.Item(i)
                            oList.Add(c)
                        Next
                    End If
                    '*************************************************************
                    'La collection ne contient que les entités dans la zone visible
                    '*************************************************************

                    If Not Carte.ListeBMP.Contains(Calque) Then Carte.ListeBMP.Add(Calque, New MyBMPCalque(True, Graphs))
                    ' The layer name is upper-cased once and reused in every progress message.
                    Carte.onProgressInfoText("Dessin des diagrammes de la couche : " & NomCalque)
                    Dim RectT As MyRectangleF
                    If Not Carte.TranslateDeplacement Is Nothing Then
                        ' RectT is the previous screen image moved by the translation. Any part of
                        ' a tile inside it can be copied instead of redrawn.
                        RectT = New MyRectangleF(Carte.TranslateDeplacement.X, Carte.TranslateDeplacement.Y, Carte.mWidth, Carte.mHeight)
                    End If
                    ' The screen is split into NbImages tiles. GetBoundsImage counts tiles from 1,
                    ' while SaveCalque and MyBMPCalque.Draw use index i-1.
                    NbImages = Base.Divers.MyBMPCalques.GetNbImages(Carte.mWidth, Carte.mHeight)

                    Bmps = New List(Of Bitmap)

                    For i = 1 To NbImages
                        ' The progress bar advances once per tile, including tiles skipped because
                        ' they lie outside the inset.
                        Carte.onPerformStep()

                        '*************************************************
                        'Rectangle de l'image découpée dans PTP Screen
                        '*************************************************
                        Rect = Base.Divers.MyBMPCalques.GetBoundsImage(i, Carte.mWidth, Carte.mHeight)

                        '*********************************************
                        'Vide le calque ptp si pas l'encart
                        '*********************************************
                        Dim bSortie As Boolean = False
                        ' When an inset rectangle exists, each tile outside it is saved as Nothing
                        ' (emptied) and gets no bitmap. No entry is added to Bmps for such a tile.
                        If Carte.RectangleEncart IsNot Nothing AndAlso Not Rect.IntersectsWith(Carte.RectangleEncart.ToRectangle) Then
                            Carte.SaveCalque(Nothing, Calque, i - 1)
                            bSortie = True
                        End If
                        If bSortie = False Then


                            ' Each tile gets its own bitmap of the tile's size. It is kept in Bmps
                            ' until the second pass saves and disposes it.
                            Dim BMP As New Bitmap(Rect.Width, Rect.Height)
                            Carte.onProgressInfoText("Dessin des diagrammes de la couche : " & NomCalque & " " & i.ToString)

                            ' The configured image resolution is applied to the tile. ModeExport
                            ' is a global flag that stays on only while this tile is drawn and is
                            ' switched off again before the next tile.
                            BMP.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                            Déclarations.CONFIG.CARTE.ModeExport = True

                            Dim gg As Graphics = Graphics.FromImage(BMP)
                            ' The tile starts transparent, so the diagrams can be layered over
                            ' other map layers.
                            gg.Clear(Color.Transparent)
                            ' After a translation, every previous tile of this layer is moved by
                            ' the shift and copied into the new tile where they overlap. The
                            ' offsets are relative to the tile's origin. With a shift of X=100 and
                            ' the tile at x=0, an old tile is drawn 100 pixels to the right.
                            If Not Carte.TranslateDeplacement Is Nothing Then
                                '*************************************
                                'Dessin du clipImage décalé du déplacement
                                '*************************************
                                For mi = 1 To NbImages
                                    If RectT.IntersectWith(Rect) Then
                                        Dim RectD As Rectangle = Base.Divers.MyBMPCalques.GetBoundsImage(mi, Carte.mWidth, Carte.mHeight)
                                        RectD.Offset(Carte.TranslateDeplacement.X, Carte.TranslateDeplacement.Y)
                                        If RectD.IntersectsWith(Rect) Then
                                            CType(Carte.ListeBMP(Calque), MyBMPCalque).Draw(gg, mi - 1, Carte.TranslateDeplacement.X - Rect.X, Carte.TranslateDeplacement.Y - Rect.Y)
                                        End If
                                    End If
                                Next
                            End If

                            '*************************************
                            'Dessin par dessus
                            '*************************************

                            Dim bDraw As Boolean = True
                            ' A tile lying wholly inside the shifted previous image is already
                            ' complete from the copy, so no diagram is drawn on it.
                            If Not Carte.TranslateDeplacement Is Nothing AndAlso RectT.Contains(Rect) Then
                                bDraw = False
                            End If
                            If bDraw Then

                                ' The origin is moved to the tile's top-left corner. Diagrams are
                                ' positioned in screen coordinates, so they land at the right
                                ' place inside this tile's bitmap.
                                gg.TranslateTransform(-Rect.X, -Rect.Y)
                                ' Diagrams are drawn only when the current zoom allows it.
                                ' Otherwise the tile keeps just the copied part, or stays
                                ' transparent.
                                If IsDrawableZoom() Then

                                    If Carte.mListeCouches.IsDrawOnlyIntersect Then r.Dispose()

                                    If Not Carte.TranslateDeplacement Is Nothing Then
                                        ' The area already covered by the copied image is excluded
                                        ' from clipping. New drawing therefore touches only the
                                        ' uncovered strips, the same ones the index was queried
                                        ' for.
                                        gg.ExcludeClip(RectT.ToRectangle)
                                    End If
                                    If IsDrawableZoom() Then Graphs.Draw(gg, Me, oList)
                                End If

                            End If
                            Déclarations.CONFIG.CARTE.ModeExport = False
                            gg.Dispose()
                            Bmps.Add(BMP)
                        End If
                    Next

                    ' Second pass. mk walks Bmps, which holds only the tiles that were drawn. The
                    ' inset test here must match the first pass exactly, or the bitmaps would be
                    ' saved under the wrong tile index.
                    mk = 0
                    For i = 1 To NbImages
                        Rect = Base.Divers.MyBMPCalques.GetBoundsImage(i, Carte.mWidth, Carte.mHeight)
                        RectCarteReel = Carte.GetReelBoundsFromPTPBox(Rect)


                        'Test de superposition avec l'encart
                        Dim bSortie As Boolean = False
                        If Carte.RectangleEncart IsNot Nothing AndAlso Not Rect.IntersectsWith(Carte.RectangleEncart.ToRectangle) Then
                            Carte.SaveCalque(Nothing, Calque, i - 1)
                            bSortie = True
                        End If
                        If bSortie = False Then
                            ' Each drawn tile is handed to the map's layer store under index i-1
                            ' and then disposed, so Bmps ends up holding only disposed bitmaps.
                            Carte.SaveCalque(Bmps(mk), Calque, i - 1)
                            Bmps(mk).Dispose()
                            mk = mk + 1

                        End If
                    Next

                Else
                    ' With no graphs to show, the diagram layer and both legends are removed from
                    ' the map.
                    Carte.ListeBMP.Remove(Calque)
                    Carte.mDockManager.Remove(Graphs.Legend.Calque)
                    Carte.mDockManager.Remove(Graphs.GraphLegend.Calque)
                End If
            Else
                RemoveCalques()
            End If
            '******************************************************

        End Sub

        ''' <summary>
        ''' Empties the supplementary variables and points the graphs at the now-empty list. When
        ''' Redessine is true, the layer, the final map bitmap and the control are refreshed.
        ''' </summary>
        Public Sub ClearDiagrammes(Redessine As Boolean)
            Variables.ClearVarsSup()
            Graphs.Vars = Variables.GetVarsSup
            If Redessine Then
                ReDrawIA()
                Carte.RedrawBMPFinal()
                Carte.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Sets the diagram type and opens the diagram dialog. It stops with a warning when the
        ''' layer has no variables, no candidate supplementary variables, or no graphs object.
        ''' </summary>
        Public Sub SetDiagrammes(T As MyGraphs.TypeDiagramme)
            If Variables Is Nothing Then
                Déclarations.LANGMESSAGES.GetAvertissement("Carte.64")
                Exit Sub
            End If
            If Not Graphs Is Nothing Then
                Dim varsup As Base.Variables.MyVariables = Variables.GetVarsSupPotentielles
                If varsup.Count = 0 Then
                    Déclarations.LANGMESSAGES.GetAvertissement("Carte.67")
                    Exit Sub
                End If
                ' The type is stored before the flux test. A flux layer therefore keeps the new
                ' type but never shows the dialog or redraws.
                Graphs.TypeGraph = T
                If TypeParent = Fonctions.TypeDeParent.Flux Then Exit Sub
                Dim maForm As New Selrazo.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP(Carte, Me)
                ' Only a confirmed dialog triggers the statistics, diagram and legend redraws. The
                ' form is closed whatever its result.
                If maForm.ShowDialog() = DialogResult.OK Then
                    CalculeSTATS()
                    RedrawDiagrammes()
                    RedrawLegendeDiagrammes()
                    ' Labels under the previous label ID are redrawn when the dialog changed the
                    ' ID. They are also redrawn when the type moves away from the label colour or
                    ' label size types while keeping the same ID.
                    If Not Graphs.EtiquetteID = maForm.oldEtiquette Then
                        If Etiquettes.CleExiste(maForm.oldEtiquette) Then RedrawEtiquettes(maForm.oldEtiquette)
                    End If
                    If maForm.oldType = MyGraphs.TypeDiagramme.CouleurEtiquettes Or maForm.oldType = MyGraphs.TypeDiagramme.TailleEtiquettes Then
                        If Not (Graphs.TypeGraph = MyGraphs.TypeDiagramme.CouleurEtiquettes Or
                                               Graphs.TypeGraph = MyGraphs.TypeDiagramme.TailleEtiquettes) Then

                            If Graphs.EtiquetteID = maForm.oldEtiquette Then
                                If Etiquettes.CleExiste(maForm.oldEtiquette) Then RedrawEtiquettes(maForm.oldEtiquette)
                            End If
                        End If
                    End If

                    Carte.RedrawBMPFinal()
                    Carte.Invalidate()
                End If
                maForm.Close()
            Else
                Déclarations.LANGMESSAGES.GetAvertissement("Carte.74")
                Exit Sub
            End If
        End Sub


#End Region

#Region "COULEURS"
        ''' <summary>
        ''' Edits the legend of the interval classification. It returns early when there is no
        ''' table, and warns when there are no intervals.
        ''' </summary>
        Public Sub SetLegendeProprietes()
            If TableSELRAZO Is Nothing Then Exit Sub
            If Intervals.Count = 0 Then
                Déclarations.LANGMESSAGES.GetAvertissement("Carte.10")
                Exit Sub
            End If
            ' A copy of the legends is kept to detect a change of the missing-value entry and to
            ' restore positions if the edit is cancelled.
            Dim OldLegendes As Legendes.MyLegends = CType(Intervals.mLegends.Clone, Legendes.MyLegends)

            ' The map's list of bounds is reset and filled with the current legend bounds before
            ' the edit.
            Carte.FilesID.Clear()
            Carte.AddFilesID(Intervals.mGraphLegend.GetBounds)
            Carte.AddFilesID(Intervals.mLegends.mLeg.GetBounds)
            ' SetLegende decides whether the edit is kept. When it is, the classification is
            ' reapplied as intervals for numeric values or as categories for categorical values,
            ' without redrawing.
            If Intervals.SetLegende() Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()

                End If


                'Redessiner les images si nouveau Manquant
                Dim bNeedRedrawImagesCalque As Boolean = False
                ' A full redraw is needed only when the missing-value entry was added or removed,
                ' or when its background differs from before. Any other change redraws just the
                ' legend and part of the final bitmap.
                If OldLegendes.IsManquant <> Intervals.mLegends.IsManquant Then bNeedRedrawImagesCalque = True
                If OldLegendes.IsManquant Then
                    Dim OldManquant, NewManquant As Legendes.MyLegend
                    OldManquant = OldLegendes.GetManquant
                    NewManquant = Intervals.mLegends.GetManquant
                    If Not OldManquant.BackManquant.Egale(NewManquant.BackManquant) Then
                        bNeedRedrawImagesCalque = True
                    End If

                End If

                If bNeedRedrawImagesCalque Then
                    ' Full redraw with a four-step progress bar.
                    Carte.onInitialiseProgressBar(4)
                    CarteControl.onDemarreProgress()
                    ReDrawIA()
                    Carte.RedrawBMPFinal()
                    CarteControl.onFinProgress()
                Else
                    ' The new legend bounds are added, so the partial redraw also covers where the
                    ' legend now sits.
                    Carte.AddFilesID(Intervals.mGraphLegend.GetBounds)
                    Carte.AddFilesID(Intervals.mLegends.GetBounds)
                    RedrawLegende()
                    Carte.RedrawBMPFinalPartiel()
                End If
                ' The point data is reopened if the redraw left it closed.
                If Not Me.IsOpenPTS Then
                    OpenPTS()
                    OpenPTSItems()
                End If
            Else
                'On revient à la valeur actuelle
                Intervals.mLegends.GetPositionsFrom(OldLegendes)
            End If
            ' The map is invalidated in every case, whether the edit was kept or cancelled.
            OldLegendes = Nothing
            Carte.Invalidate()
        End Sub

        ''' <summary>
        ''' The index is always stored on the layer. It is pushed down to each item only when it is
        ''' zero or more.
        ''' </summary>
        Public Sub SetIDIndex(Index As Integer) Implements IAttributable.SetIDIndex
            Dim c As MyCoucheItemFactory
            IDIndex = Index
            If Index >= 0 Then
                For Each c In Me
                    c.SetIDIndex(Index)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Applies a named arrow scheme to the legend entries. Each entry is cloned, so the legend
        ''' never shares arrow objects with the scheme.
        ''' </summary>
        Public Sub OuvreSchemaFleche(NomSchema As String, Redessine As Boolean, Inverse As Boolean) Implements IDiscretisable.OuvreSchemaFleche
            'Permet d'ouvrir un schéma de flèches a partir d'un fichier qui l'a exporte
            If MySchemaFleches.Instance.ContainsKey(NomSchema) Then
                Dim S As MySchemaFleche = MySchemaFleches.Instance(NomSchema)
                If S IsNot Nothing Then
                    Intervals.IsSymbole = False

                    TypeDeSchema = TypeDeSchemaEnum.Fleches
                    Dim i, j As Integer
                    ' Direct order gives entry i to legend i. Inverse gives entry i to legend
                    ' S.Count-1-i, keeping only targets below Intervals.Count. With 5 scheme
                    ' entries and 3 intervals, entries 0 and 1 are dropped, and entries 2, 3 and 4
                    ' go to legends 2, 1 and 0.
                    For i = 0 To S.Count - 1
                        If Inverse Then
                            If S.Count - 1 - i < Intervals.Count Then
                                Me.Intervals.mLegends.Item(S.Count - 1 - i).mLeg.Fleche = CType(S.Item(i).Clone, MyFleche)
                                Intervals.mLegends(S.Count - 1 - i).IsSymbole = False
                            End If
                        Else
                            If Intervals.mLegends.Count > i Then
                                Me.Intervals.mLegends.Item(i).mLeg.Fleche = CType(S.Item(i).Clone, MyFleche)
                                Intervals.mLegends(i).IsSymbole = False

                            End If
                        End If
                    Next
                    ' The first unused scheme entry becomes the missing-value arrow. In the
                    ' example above, Inverse uses S(5-3-1)=S(1) and direct order uses S(3). When
                    ' the counts are equal, the missing arrow is left unchanged.
                    If S.Count > Intervals.Count Then
                        If Inverse Then
                            Intervals.FlecheManquant = CType(S.Item(S.Count - Intervals.Count - 1).Clone, MyFleche)
                        Else
                            Intervals.FlecheManquant = CType(S.Item(Intervals.Count).Clone, MyFleche)
                        End If


                    Else
                        'la légende contient plus de bords que le schéma
                        For j = S.Count To Intervals.Count - 1
                            If Inverse Then
                                Intervals.mLegends.Item(j).mLeg.Fleche = CType(Fleche.Clone, MyFleche)
                            Else
                                Intervals.mLegends.Item(j).mLeg.Fleche = CType(Fleche.Clone, MyFleche)
                            End If
                        Next
                    End If
                    SchemaDeFleches = S.Nom
                End If
            Else
                ' An unknown name falls back to the first scheme in the collection's list order.
                OuvreSchemaFleche(0)
            End If
            ' The classification is reapplied only when there are intervals, by value type. Any
            ' other value type is left untouched.
            If Intervals.Count > 0 Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()
                End If
            End If
            If Redessine Then
                ' Full redraw with a two-step progress bar, only on request.
                Carte.onInitialiseProgressBar(2)
                Carte.onDemarreProgress()
                ReDrawIA()
                Carte.RedrawBMPFinal()
                Carte.onFinProgress()
                Carte.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Applies a scheme chosen by its position in the list. This overload has no reversal,
        ''' gives nothing to surplus legend entries, and does not reapply or redraw, so the caller
        ''' must do that. An index outside the list leaves everything unchanged.
        ''' </summary>
        Public Sub OuvreSchemaFleche(Index As Short) Implements IDiscretisable.OuvreSchemaFleche
            Dim f As New List(Of String)
            f = MySchemaFleches.Instance.ToStrings()
            If Index >= 0 And Index < f.Count Then
                Dim S As MySchemaFleche = MySchemaFleches.Instance.Item(f.Item(Index))
                If S Is Nothing Then Exit Sub
                Intervals.IsSymbole = False
                TypeDeSchema = TypeDeSchemaEnum.Fleches
                Dim i As Integer
                For i = 0 To S.Count - 1
                    If Intervals.mLegends.Count > i Then
                        Me.Intervals.mLegends.Item(i).mLeg.Fleche = CType(S.Item(i).Clone, MyFleche)
                        Intervals.mLegends(i).IsSymbole = False
                    End If
                Next
                If S.Count > Intervals.Count Then
                    ' The scheme entry at position Intervals.Count, the first one past the legend,
                    ' feeds the interior of the missing-value arrow.
                    Intervals.FlecheManquant.Interieur = CType(S.Item(Intervals.Count).Clone, MyInterieur)
                End If
                ' The applied scheme's name is recorded. It is not recorded when the index was out
                ' of range.
                SchemaDeFleches = S.Nom
            End If
        End Sub
#End Region

#Region "Bords"

        ''' <summary>
        ''' Applies a named border scheme to the background border of each legend entry, using the
        ''' same direct or reversed mapping as arrows. It also switches the schema type to borders.
        ''' </summary>
        Public Sub OuvreSchemaBordure(NomSchema As String, Redessine As Boolean, Inverse As Boolean) Implements IDiscretisable.OuvreSchemaBordure
            'Permet d'ouvrir un schéma de bordures a partir d'un fichier qui l'a exporte
            If MySchemaBords.Instance.ContainsKey(NomSchema) Then
                Dim S As MySchemaBord = MySchemaBords.Instance(NomSchema)
                If S IsNot Nothing Then
                    Intervals.IsSymbole = False
                    TypeDeSchema = TypeDeSchemaEnum.Bordures
                    Dim i, j As Integer
                    For i = 0 To S.Count - 1
                        If Inverse Then
                            If S.Count - 1 - i < Intervals.Count Then
                                Me.Intervals.mLegends.Item(S.Count - 1 - i).mLeg.Back.Bord = CType(S.Item(i).Clone, MyBord)
                                Intervals.mLegends(S.Count - 1 - i).IsSymbole = False
                            End If
                        Else
                            If Intervals.mLegends.Count > i Then
                                Me.Intervals.mLegends.Item(i).mLeg.Back.Bord = CType(S.Item(i).Clone, MyBord)
                                Intervals.mLegends(i).IsSymbole = False
                            End If
                        End If
                    Next
                    ' The first unused border goes to the missing-value background. Inverse picks
                    ' S(S.Count-Intervals.Count-1); for example, 6 borders and 4 intervals give
                    ' S(1).
                    If S.Count > Intervals.Count Then
                        If Inverse Then
                            Intervals.BackManquant.Bord = CType(S.Item(S.Count - Intervals.Count - 1).Clone, MyBord)
                        Else
                            Intervals.BackManquant.Bord = CType(S.Item(Intervals.Count).Clone, MyBord)
                        End If
                    Else
                        'la légende contient plus de bords que le schéma
                        For j = S.Count To Intervals.Count - 1
                            If Inverse Then
                                Intervals.mLegends.Item(j).mLeg.Back.Bord = CType(Bord.Clone, MyBord)
                            Else
                                Intervals.mLegends.Item(j).mLeg.Back.Bord = CType(Bord.Clone, MyBord)
                            End If
                        Next
                    End If
                    SchemaDeBordures = S.Nom
                End If
            Else
                ' An unknown name falls back to the first border scheme in list order.
                OuvreSchemaBordure(0)
            End If
            ' The classification is reapplied so that the new borders reach the items. The redraw
            ' below then happens only on request.
            If Intervals.Count > 0 Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()

                End If
            End If

            If Redessine Then
                Carte.onInitialiseProgressBar(2)
                Carte.onDemarreProgress()
                ReDrawIA()
                Carte.RedrawBMPFinal()
                Carte.onFinProgress()
                Carte.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Index overload for borders. It works like the arrow version and does not reapply or
        ''' redraw.
        ''' </summary>
        Public Sub OuvreSchemaBordure(Index As Short) Implements IDiscretisable.OuvreSchemaBordure
            Dim f As New List(Of String)
            f = MySchemaBords.Instance.ToStrings()
            If Index >= 0 And Index < f.Count Then
                Dim S As MySchemaBord = MySchemaBords.Instance.Item(f.Item(Index))
                If S Is Nothing Then Exit Sub
                Intervals.IsSymbole = False
                TypeDeSchema = TypeDeSchemaEnum.Bordures
                Dim i As Integer
                For i = 0 To S.Count - 1
                    If Intervals.mLegends.Count > i Then
                        Me.Intervals.mLegends.Item(i).mLeg.Back.Bord = CType(S.Item(i).Clone, MyBord)
                        Intervals.mLegends(i).IsSymbole = False
                    End If
                Next
                If S.Count > Intervals.Count Then
                    ' The border at position Intervals.Count becomes the missing-value border when
                    ' the scheme is longer than the legend.
                    Intervals.BackManquant.Bord = CType(S.Item(Intervals.Count).Clone, MyBord)
                End If
                SchemaDeBordures = S.Nom
            End If
        End Sub
#End Region


#Region "Symboles"
        ''' <summary>
        ''' Applies a named symbol scheme. Legend entries are switched to symbol mode, whereas the
        ''' other schemes switch them off.
        ''' </summary>
        Public Sub OuvreSchemaPuce(NomSchema As String, Redessine As Boolean, Inverse As Boolean) Implements IDiscretisable.OuvreSchemaPuce
            'Permet d'ouvrir un schéma de puces a partir d'un fichier qui l'a exporte
            If MySchemaPuces.Instance.ContainsKey(NomSchema) Then
                Dim S As MySchemaPuce = MySchemaPuces.Instance(NomSchema)
                If S IsNot Nothing Then
                    ' The fallback symbol is the layer's current symbol, or a new default symbol
                    ' when the layer has none. It is cloned for each legend entry the scheme does
                    ' not reach.
                    Dim R As New Utilities.Dessin.MyPuce
                    If Puce IsNot Nothing Then R = Puce.mPuce

                    Intervals.IsSymbole = True
                    TypeDeSchema = TypeDeSchemaEnum.Puces

                    Dim i, j As Integer
                    For i = 0 To S.Count - 1
                        If Inverse Then
                            If S.Count - 1 - i < Intervals.Count Then
                                ' A null scheme entry is skipped, so that legend entry keeps its
                                ' current symbol and mode.
                                If Not S(i) Is Nothing Then
                                    Me.Intervals.mLegends.Item(S.Count - 1 - i).mSymbole = CType(S.Item(i).Clone, Utilities.Dessin.MyPuce)
                                    Intervals.mLegends(S.Count - 1 - i).IsSymbole = True
                                End If
                            End If
                        Else
                            If Intervals.mLegends.Count > i Then
                                If Not S(i) Is Nothing Then
                                    Me.Intervals.mLegends.Item(i).mSymbole = CType(S.Item(i).Clone, Utilities.Dessin.MyPuce)
                                    Intervals.mLegends(i).IsSymbole = True
                                End If
                            End If
                        End If
                    Next
                    If S.Count > Intervals.Count Then
                        If Inverse Then
                            ' The missing-value symbol copies the properties of the first unused
                            ' scheme entry rather than taking a clone.
                            Intervals.SymboleSchemaManquant.GetProprietesFromPuce(S.Item(S.Count - Intervals.Count - 1))
                        Else
                            Intervals.SymboleSchemaManquant.GetProprietesFromPuce(S.Item(Intervals.Count))
                        End If

                    Else
                        'la légende contient plus de bords que le schéma
                        For j = S.Count To Intervals.Count - 1
                            If Inverse Then
                                Intervals.mLegends.Item(j).mSymbole = CType(R.Clone, Utilities.Dessin.MyPuce)
                                Intervals.mLegends(j).IsSymbole = True

                            Else
                                Intervals.mLegends.Item(j).mSymbole = CType(R.Clone, Utilities.Dessin.MyPuce)
                                Intervals.mLegends(j).IsSymbole = True
                            End If
                        Next
                    End If
                    ' The applied symbol scheme's name is recorded.
                    SchemaDePuces = S.Nom
                End If
            Else
                OuvreSchemaPuce(0)
            End If
            If Intervals.Count > 0 Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()
                End If
            End If
            If Redessine Then
                Carte.onInitialiseProgressBar(2)
                Carte.onDemarreProgress()
                ReDrawIA()
                Carte.RedrawBMPFinal()
                Carte.onFinProgress()
                Carte.Invalidate()
            End If

        End Sub

        ''' <summary>
        ''' Index overload for symbols. It has no reversal and no reapply or redraw, but, unlike the
        ''' arrow and border versions, it does fill surplus legend entries with the fallback symbol.
        ''' </summary>
        Public Sub OuvreSchemaPuce(Index As Short) Implements IDiscretisable.OuvreSchemaPuce
            Dim f As New List(Of String)
            f = MySchemaPuces.Instance.ToStrings()
            If Index >= 0 And Index < f.Count Then
                Dim S As MySchemaPuce = MySchemaPuces.Instance.Item(f.Item(Index))
                If S Is Nothing Then Exit Sub
                Dim R As New Utilities.Dessin.MyPuce
                If Puce IsNot Nothing Then R = Puce.mPuce

                Intervals.IsSymbole = True
                TypeDeSchema = TypeDeSchemaEnum.Puces
                Dim i As Integer
                For i = 0 To S.Count - 1
                    If Intervals.mLegends.Count > i Then
                        If Not S(i) Is Nothing Then
                            Me.Intervals.mLegends.Item(i).mSymbole = CType(S.Item(i).Clone, Utilities.Dessin.MyPuce)
                            Intervals.mLegends(i).IsSymbole = True
                        End If
                    End If
                Next
                If S.Count > Intervals.Count Then
                    ' When the scheme is longer than the legend, the entry at position
                    ' Intervals.Count supplies the missing-value symbol.
                    Intervals.SymboleSchemaManquant.GetProprietesFromPuce(S.Item(Intervals.Count))

                Else
                    'la légende contient plus de bords que le schéma
                    Dim j As Integer
                    For j = S.Count To Intervals.Count - 1
                        Intervals.mLegends.Item(j).mSymbole = CType(R.Clone, Utilities.Dessin.MyPuce)
                        Intervals.mLegends(j).IsSymbole = True

                    Next
                End If
                SchemaDePuces = S.Nom

            End If
        End Sub

#End Region

#Region "Couleurs"
        ''' <summary>
        ''' Applies a named colour scheme by delegating the colour assignment to the intervals, with
        ''' the Inverse flag and the layer's background.
        ''' </summary>
        Public Sub OuvreSchemaCouleur(NomSchema As String, Redessine As Boolean, Inverse As Boolean) Implements IDiscretisable.OuvreSchemaCouleur
            'Permet d'ouvrir un schéma de couleur a partir d'un fichier qui l'a exporte

            If MySchemaCouleurs.Instance.ContainsKey(NomSchema) Then
                Dim S As MySchemaCouleur = MySchemaCouleurs.Instance(NomSchema)
                If S IsNot Nothing Then
                    Intervals.IsSymbole = False

                    Intervals.OuvreSchemaCouleur(S.Nom, Inverse, Back)
                    ' A schema type of label background or label text is kept, so label colouring
                    ' stays active. Any other type becomes Couleurs.
                    If Not (TypeDeSchema = TypeDeSchemaEnum.FondEtiquettes Or TypeDeSchema = TypeDeSchemaEnum.TexteEtiquettes) Then
                        TypeDeSchema = TypeDeSchemaEnum.Couleurs
                    End If
                    SchemaDeCouleurs = S.Nom
                End If
            Else
                'Si le schéma n'existe pas sur le PC car absent, on ouvre le premier
                OuvreSchemaCouleur(0)
            End If
            ' The classification is reapplied so that the new colours reach the items, by value
            ' type.
            If Intervals.Count > 0 Then
                If ValueType = Fonctions.TypeValeur.Numerique Then
                    AppliquerIntervallesSansRedraw()
                ElseIf ValueType = Fonctions.TypeValeur.Categorielle Then
                    AppliquerCategoriesSansRedraw()

                End If
            End If
            ' Full redraw with a two-step progress bar, only when Redessine is true.
            If Redessine Then
                Carte.onInitialiseProgressBar(2)
                Carte.onDemarreProgress()
                ReDrawIA()
                Carte.RedrawBMPFinal()
                Carte.onFinProgress()
                Carte.Invalidate()
            End If
        End Sub
#End Region

    End Class

End Namespace
