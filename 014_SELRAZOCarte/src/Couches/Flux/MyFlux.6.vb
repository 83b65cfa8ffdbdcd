' Renders a flow layer's labels, interval and diagram legends, and statistical reports into tiled
' bitmap layers held by the parent map oC, and answers mouse hit-tests on items, labels and
' legends. For labels, RedrawEtiquettes first stores a per-label drawing order in LTE
' (GetTriArrayEtiquette), then builds a quad index of label rectangles in LQE (GetQuadEtiquette,
' which reads LTE). It then draws each tile through DrawEtiquettes, which queries LQE. The
' hit-test methods also read LQE, so they only find labels indexed by the last redraw. Most
' drawing and hit-testing is gated by IsDrawableZoom, and item access is bracketed by
' OpenPTS/ClosePTS pairs.
Imports System.Runtime.Serialization
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Data
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Flux.Fonctions
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Config
Imports SELRAZO.Parseur.GeoProjections
Namespace Couches.Flux
    Partial Public Class MyFlux
        Inherits CollectionBase
        Implements ICloneable, IDisposable, ISerializable, ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IRapportable, ICoucheMSH, IProjectable, IRequetable

#Region "Etiquettes"
#Region "Drawing"
        Friend Sub RedrawEtiquettes() Implements Base.Divers.IEtiquettable.RedrawEtiquettes

            ' Without a parent map there is no bitmap list or label table to work with, so nothing
            ' is redrawn.
            If oC Is Nothing Then Exit Sub

            oC.mFlux.SetParentCarte(oC)
            ' R is only filled when drawing is restricted to the intersection region; it is cloned
            ' for each tile and disposed once at the end of the method.
            Dim R As Drawing.Region = Nothing
            If oC.mFlux.IsDrawOnlyIntersect Then
                R = oC.GetRegion
            End If
            Dim NomUp As String = Me.NomCouche.ToUpper
            If Me.Count > 0 Then
                Dim c As DictionaryEntry
                For Each c In oC.mEtiquettes
                    Dim Et As MyEtiquette = c.Value
                    ' A flow label whose parent has the same layer name is rebound to this
                    ' instance, so the reference test below matches labels still pointing at
                    ' another object of the same layer.
                    If TypeOf Et Is MyFluxEtiquette AndAlso Et.ParentObjet.NomCouche = Me.NomCouche Then
                        Et.ParentObjet = Me
                    End If
                    Dim ParentObj As Base.Divers.IEtiquettable = Et.ParentObjet

                    If ParentObj Is Me Then
                        Dim IDBase As String = Et.ID
                        ' When the label has no macro text items, its bitmap layer is dropped from
                        ' ListeBMP instead of being drawn.
                        If HasMacroTexteItems(Et.ID) Then
                            oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID)
                            ' The bitmap layer is keyed by the label ID and created only once;
                            ' later redraws overwrite its tiles through SaveCalque.
                            If oC.ListeBMP.Contains(IDBase) = False Then
                                oC.ListeBMP.Add(IDBase, New MyBMPCalque(True, Et))
                            End If

                            ' LTE must be updated before GetQuadEtiquette runs, because that
                            ' function reads LTE.Item(ID) to pick the order in which label
                            ' rectangles are inserted.
                            Dim tri As List(Of Integer) = Me.GetTriArrayEtiquette(Et.ID)
                            If LTE.ContainsKey(Et.ID) = False Then
                                LTE.Add(Et.ID, tri)
                            Else
                                LTE.Item(Et.ID) = tri
                            End If

                            ' The quad index replaces any previous one for this label, so
                            ' DrawEtiquettes and the hit-tests work against the current layout.
                            Dim qti As MyQuadTripointIndex(Of IQuadObject) = Me.GetQuadEtiquette(Et.ID)
                            If LQE.ContainsKey(Et.ID) = False Then
                                LQE.Add(Et.ID, qti)
                            Else
                                LQE.Item(Et.ID) = qti
                            End If

                            ' The full map image is split into tiles; the loop is 1-based for
                            ' GetBoundsImage, while SaveCalque receives the 0-based tile index i -
                            ' 1.
                            Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)

                            For i As Integer = 1 To NbImages
                                oC.onPerformStep()
                                Dim Bounds As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                                Dim img As New Bitmap(Bounds.Width, Bounds.Height)
                                oC.onProgressInfoText("Dessin des étiquettes :" & Et.ID & " " & i.ToString)
                                img.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                                ' Export mode is switched on only while this tile is drawn and is
                                ' reset right after DrawEtiquettes returns.
                                Config.Déclarations.CONFIG.CARTE.ModeExport = True
                                Dim Gout As Graphics = Graphics.FromImage(img)
                                ' Translating by the tile's negative origin lets items be drawn in
                                ' full-image coordinates while only the tile's part lands in the
                                ' bitmap.
                                Gout.TranslateTransform(-Bounds.X, -Bounds.Y)
                                Gout.Clear(Color.Transparent)
                                Gout.SetClip(oC.mBackGround.GetRoundedRectPath)

                                If oC.mFlux.IsDrawOnlyIntersect Then
                                    ' The shared region is cloned so that intersecting it with the
                                    ' background path does not alter R for the following tiles.
                                    Dim RClip As Drawing.Region = R.Clone
                                    RClip.Intersect(oC.mBackGround.GetRoundedRectPath)
                                    Gout.SetClip(RClip, Drawing2D.CombineMode.Intersect)
                                    RClip.Dispose()
                                Else
                                    Gout.SetClip(oC.mBackGround.GetRoundedRectPath)
                                End If

                                ' After the translation, VisibleClipBounds gives the tile's
                                ' visible area in full-image coordinates; it is converted to real
                                ' map bounds for the label drawing.
                                Dim RealBounds As MyRectangleF = oC.GetReelBoundsFromPTPBox(Gout.VisibleClipBounds)
                                Me.DrawEtiquettes(Gout, Et.ID, RealBounds.ToRectangleF)
                                Config.Déclarations.CONFIG.CARTE.ModeExport = False
                                Gout.Dispose()
                                oC.SaveCalque(img, IDBase, i - 1)
                                img.Dispose()
                            Next
                        Else
                            oC.ListeBMP.Remove(IDBase)
                        End If
                    End If
                Next
            Else
                RemoveCalques()
            End If
            If R IsNot Nothing Then R.Dispose()
        End Sub


        ''' <summary>
        ''' Returns the item indices in label drawing order. With no valid sort variable, or when
        ''' the sort script produces no output file, it returns the identity order, e.g. Count = 3
        ''' gives [0, 1, 2].
        ''' </summary>
        Friend Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer)
            Dim t As New List(Of Integer)
            ' A sort applies only when TriIndex is not -1, the table exists and TriIndex is below
            ' the variable count; for example, TriIndex 4 with 3 variables falls back to the
            ' identity order.
            If Me.oC.mEtiquettes.Item(ID).TriIndex > -1 AndAlso Me.TableSELRAZO IsNot Nothing AndAlso Me.TableSELRAZO.mVariables.Count > Me.oC.mEtiquettes.Item(ID).TriIndex Then
                'Il y a une variable de Tri, il faut trier..

                Dim F As String = Config.Fonctions.GetFreeFile("TEMP", "_TriEtiquette", ".selrazo")
                Dim VTri As String = Me.TableSELRAZO.mVariables(Me.oC.mEtiquettes.Item(ID).TriIndex).Nom
                Dim s As String
                s = ""
                ' The script builds a temporary table from the layer's table, keeping the sort
                ' variable and a Tri column set to _N_ - 1. It then sorts that table by the sort
                ' variable, in descending order when the label is not ascending.
                s &= "Tab " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(F) & " ;" & vbCrLf
                s &= "  Ouvre " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.TableSELRAZO.Fichier) & " ;" & vbCrLf
                s &= "  Tri = _N_ - 1 ;" & vbCrLf
                s &= "  Keep " & VTri & " Tri ;" & vbCrLf
                s &= "Fintab ;"

                s &= "Proc TRI ;" & vbCrLf
                s &= "  Table " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(F) & " ;" & vbCrLf
                s &= "  By " & VTri & " ;" & vbCrLf
                If Me.oC.mEtiquettes.Item(ID).IsTriAscendant = False Then s &= "  Descendant ;" & vbCrLf
                s &= "Finproc ;"

                ' The script is compiled and run through the event raiser; the existence of the
                ' temporary file is the only success check made here.
                Utilities.Fonctions.EventRaiser.onCompile(s, True, True)
                If IO.File.Exists(F) Then
                    Dim mTB As New MyTable
                    mTB.Fichier = F
                    ' Vindex is the column position of TRI inside each text row; each row's value
                    ' is parsed as an integer and used later as an index into this collection.
                    Dim Vindex As Integer = mTB.VariablesAttributs.IndiceVariable("TRI")
                    For k As Integer = 1 To mTB.N
                        Dim t1() As String = mTB.RecupLigneTexte(k)
                        t.Add(Integer.Parse(t1(Vindex)))
                    Next
                    mTB.CloseTable()
                    ' The temporary table is closed and its file deleted before the sorted list is
                    ' returned.
                    mTB.EffaceFichier()
                    Return t
                End If

            End If

            For k As Integer = 0 To Me.Count - 1
                t.Add(k)
            Next
            Return t
        End Function

        ''' <summary>
        ''' Builds the spatial index of label rectangles for one label ID, visiting items in the LTE
        ''' order so that earlier items take priority when overlap is not allowed.
        ''' </summary>
        Friend Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject)
            Dim Ch As Boolean = Me.oC.mEtiquettes.Item(ID).IsChevauchement

            Dim qt As New Parseur.GeoProjections.MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)
            ' The small bitmap only supplies a Graphics object for computing and measuring label
            ' regions; nothing is drawn on it.
            Dim bmp As New Bitmap(100, 100)
            Dim Gout As Graphics = Graphics.FromImage(bmp)
            ' LTE.Item(ID) must already hold this label's order, and it must contain at least
            ' Count entries.
            Dim L As List(Of Integer) = LTE.Item(ID)
            For k As Integer = 0 To Me.Count - 1
                Dim f As MyFlu = Me.Item(L(k))
                f.OpenPTS()

                ' Each item's points are opened only while its label region is computed, and
                ' closed right after.
                Dim R1 As Region = f.GetRegionEtiquette(Gout, ID)
                ' Items whose label region is empty are never indexed, so DrawEtiquettes never
                ' draws them and the hit-tests never find them.
                If R1.IsEmpty(Gout) = False Then
                    Dim Rectangle As RectangleF = R1.GetBounds(Gout)
                    ' The stored row is IndexPostionDansFichier - 1; DrawEtiquettes and the
                    ' hit-tests pass it to Me.Item, so it is read as a 0-based collection index.
                    Dim obj As New Parseur.GeoProjections.MyRectangleF(New MyTriPoint(Rectangle.X, Rectangle.Y), New MyTriPoint(Rectangle.Right, Rectangle.Bottom), f.IndexPostionDansFichier - 1)
                    If Ch = False Then
                        ' Without overlap, a rectangle is inserted only if no rectangle already in
                        ' the index is returned by the query. For example, when the items sorted
                        ' first and second overlap, only the first one is labelled.
                        Dim lRes As List(Of Parseur.GeoProjections.IQuadObject) = qt.Query(obj)
                        If lRes.Count = 0 Then
                            qt.Insert(obj)
                        End If
                    Else
                        qt.Insert(obj)
                    End If
                End If

                f.ClosePTS()
            Next

            Gout.Dispose()
            bmp.Dispose()
            Return qt
        End Function
#End Region
#End Region

#Region "Legendes"

#Region "Legendes Intervalle"
        ''' <summary>
        ''' Object callback given to the dock manager for the interval legend and its histogram.
        ''' </summary>
        Private Function GetCalqueLegendeObject() As Object
            Return Me.mInterval.mLegends
        End Function

        Private Sub DrawLegendeCallBack(ByVal g As Graphics)
            ' Draw callback for the interval legend; nothing is drawn outside the layer's zoom
            ' range.
            If Me.IsDrawableZoom Then Me.mInterval.mLegends.Draw(g)
        End Sub

        Private Sub DrawLegendeHisto(ByVal g As Graphics)
            If Me.IsDrawableZoom AndAlso Me.mInterval.mGraphLegend.IsAffiche Then
                ' The graph legend is bound to the current interval before drawing, and this
                ' happens only when the histogram legend is shown.
                Me.mInterval.mGraphLegend.SetGraph(Me.mInterval)
                Me.mInterval.DrawGraph(g)
            End If
        End Sub


#End Region


#Region "Graphs"

        ''' <summary>
        ''' Draw callback for the diagram legend, gated by the zoom range.
        ''' </summary>
        Public Sub DrawLegende(ByVal g As System.Drawing.Graphics) Implements ICoucheMSH.DrawLegende
            If Me.IsDrawableZoom Then Me.mGraphs.DrawLegende(g)
        End Sub

        Public Sub DrawGraphLegende(ByVal g As System.Drawing.Graphics) Implements ICoucheMSH.DrawGraphLegende
            If Me.IsDrawableZoom Then Me.mGraphs.DrawGraphLegende(g)
        End Sub


        Private Function GetCalqueLegendeDiagrammeObject() As Object
            Return Me.mGraphs
        End Function

        ''' <summary>
        ''' Registers the diagram legend and its graph legend with the map's dock manager, under
        ''' names derived from the layer name. When the layer is empty or has no diagrams, it
        ''' removes those dock entries and the diagram bitmap layer instead.
        ''' </summary>
        Friend Sub RedrawLegendeDiagrammes() Implements Base.Divers.ILegendable.RedrawLegendeDiagrammes
            If oC Is Nothing Then Exit Sub
            Dim NomUp As String = Me.NomCouche.ToUpper
            Dim l As String = "LEGENDES DU CERCLES " & NomUp
            Dim l1 As String = "LEGENDES DU CERCLES GRAPH " & NomUp
            If Me.Count > 0 Then
                If Me.mGraphs.HasGraphs Then
                    ' In VB, comparing a string to Nothing is also true for an empty string; in
                    ' either case, stale dock entries under these names are removed before the
                    ' legend is re-added.
                    If Me.mGraphs.mLegend.Calque = Nothing Then
                        ' On rajoute si il n'.a pas le nom de la couche
                        oC.mDockManager.Remove(l)
                        oC.mDockManager.Remove(l1)
                    End If
                    Me.mGraphs.mLegend.Calque = l
                    Me.mGraphs.mGraphLegend.Calque = l1

                    ' The legend is reinitialised after its dock names are set and before it is
                    ' registered with the dock manager.
                    Me.mGraphs.ReinitialisationLegende()

                    oC.mDockManager.Add(Me.mGraphs.mLegend, AddressOf DrawLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    oC.mDockManager.Add(Me.mGraphs.mGraphLegend, AddressOf DrawGraphLegende, AddressOf GetCalqueLegendeDiagrammeObject)
                    ' When both legends share one non-floating anchor, only the main legend is
                    ' redrawn; otherwise each is redrawn separately.
                    If (Me.mGraphs.mLegend.Ancre = Me.mGraphs.mGraphLegend.Ancre) And (Me.mGraphs.mLegend.Ancre <> AncreEnum.Flottant) Then
                        oC.mDockManager.Redraw(oC, Me.mGraphs.mLegend)
                    Else
                        oC.mDockManager.Redraw(oC, Me.mGraphs.mLegend)
                        oC.mDockManager.Redraw(oC, Me.mGraphs.mGraphLegend)
                    End If


                    ' Leaving here keeps the dock entries; the removals below run only for an
                    ' empty layer or one without diagrams.
                    Exit Sub
                End If
            Else
                RemoveCalques()
            End If
            oC.ListeBMP.Remove("DIAGRAMMES DU CERCLES " & NomUp.ToUpper)
            oC.mDockManager.Remove(l)
            oC.mDockManager.Remove(l1)

        End Sub

        ''' <summary>
        ''' Same registration pattern as RedrawLegendeDiagrammes, applied to the interval legend and
        ''' its histogram. Both dock entries are removed when the layer or its interval is empty.
        ''' </summary>
        Friend Sub RedrawLegende() Implements Base.Divers.ILegendable.RedrawLegende

            If oC Is Nothing Then Exit Sub
            Dim NomUp As String = Me.NomCouche.ToUpper

            Dim FromInterVersion As String = "ANALYSE DES FLUX " & NomUp.ToUpper
            Dim FromHisto As String = "ANALYSE DES FLUX HISTO " & NomUp.ToUpper

            If Me.Count > 0 Then
                If Me.mInterval.Count > 0 Then
#Region "Calcul Inter"

                    ' A Nothing or empty layer name means earlier entries under these names are
                    ' removed before re-registering.
                    If Me.mInterval.mLegends.Calque = Nothing Then
                        ' On rajoute si il n'.a pas le nom de la couche
                        oC.mDockManager.Remove(FromInterVersion)
                        oC.mDockManager.Remove(FromHisto)
                    End If
                    Me.mInterval.mLegends.Calque = FromInterVersion
                    Me.mInterval.mGraphLegend.Calque = FromHisto

                    oC.mDockManager.Add(Me.mInterval.mLegends, AddressOf DrawLegendeCallBack, AddressOf GetCalqueLegendeObject)
                    oC.mDockManager.Add(Me.mInterval.mGraphLegend, AddressOf DrawLegendeHisto, AddressOf GetCalqueLegendeObject)
                    If (Me.mInterval.mLegends.Ancre = Me.mInterval.mGraphLegend.Ancre) And (Me.mInterval.mLegends.Ancre <> AncreEnum.Flottant) Then
                        oC.mDockManager.Redraw(oC, Me.mInterval.mLegends)
                    Else
                        oC.mDockManager.Redraw(oC, Me.mInterval.mLegends)
                        oC.mDockManager.Redraw(oC, Me.mInterval.mGraphLegend)
                    End If

                    Exit Sub
#End Region
                End If
            Else
                RemoveCalques()
            End If
            oC.mDockManager.Remove(FromInterVersion)
            oC.mDockManager.Remove(FromHisto)


        End Sub

#End Region
#End Region

        ''' <summary>
        ''' Draws every statistical report of the layer into one tiled bitmap layer named after the
        ''' layer, or removes that layer when there are no reports.
        ''' </summary>
        Friend Sub RedrawRapports() Implements Base.Divers.IRapportable.RedrawRapports

            If oC Is Nothing Then Exit Sub
            oC.mFlux.SetParentCarte(oC)
            ' The report collection is given the map and this layer before any report is drawn.
            Me.mRapportStat.SetParentCarte(oC, Me)

            Dim NomUp As String = Me.NomCouche.ToUpper

            If Me.mRapportStat.Count > 0 Then
                ' The report layer is created once with no parent label, unlike the label layers.
                If oC.ListeBMP.Contains("RAPPORT STAT DES FLUX".ToUpper & " " & NomUp) = False Then oC.ListeBMP.Add("RAPPORT STAT DES FLUX".ToUpper & " " & NomUp, New MyBMPCalque(False, Nothing))

                oC.onProgressInfoText("Dessin du rapport statistique des flux :" & NomUp)

                Dim NbImages As Integer = MyBMPCalques.GetNbImages(oC.mWidth, oC.mHeight)

                For i As Integer = 1 To NbImages
                    oC.onPerformStep()
                    Dim Bounds As Rectangle = MyBMPCalques.GetBoundsImage(i, oC.mWidth, oC.mHeight)
                    Dim img As New Bitmap(Bounds.Width, Bounds.Height)
                    oC.onProgressInfoText("Dessin du rapport statistique des flux :" & i.ToString)
                    img.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim Gout As Graphics = Graphics.FromImage(img)
                    ' Same tile translation as for labels; no background clip is applied here, so
                    ' the reports are drawn over the whole tile.
                    Gout.TranslateTransform(-Bounds.X, -Bounds.Y)
                    Gout.Clear(Color.Transparent)

                    Dim ID As String
                    For Each c As MyRapportStatistique In Me.mRapportStat

                        ID = c.ID.ToUpper
                        ' Each report is drawn only when the zoom is in range; otherwise the tile
                        ' stays transparent but is still saved.
                        If Me.IsDrawableZoom Then
                            c.Draw(Gout)
                        End If
                    Next
                    Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    Gout.Dispose()
                    oC.SaveCalque(img, "RAPPORT STAT DES FLUX".ToUpper & " " & NomUp, i - 1)
                    img.Dispose()
                Next
            Else
                oC.ListeBMP.Remove("RAPPORT STAT DES FLUX".ToUpper & " " & NomUp)
            End If
        End Sub

#Region "Accesseurs"

#Region "Accesseurs Dessins"
        ''' <summary>
        ''' Full redraw. Unlike the bounded overload, it recomputes statistics through CalculSTAT
        ''' before drawing each flow.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics) Implements ICoucheMSH.Draw
            If Me.IsDrawableZoom = False Then Exit Sub
            CalculSTAT()
            OpenPTS()
            For Each f As MyFlu In Me.List
                f.Draw(g)
            Next
            ClosePTS()
        End Sub

        ''' <summary>
        ''' Draws each flow against the given real screen bounds without recomputing statistics.
        ''' </summary>
        Public Overloads Sub Draw(ByVal g As System.Drawing.Graphics, ByVal RealScreenBounds As RectangleF) Implements ICoucheMSH.Draw
            If Me.IsDrawableZoom = False Then Exit Sub
            OpenPTS()
            For Each f As MyFlu In Me.List
                f.Draw(g, RealScreenBounds)
            Next
            ClosePTS()
        End Sub

        ''' <summary>
        ''' Draws one label for items whose indexed rectangles fall in the clip area. It needs the
        ''' LQE entry built by GetQuadEtiquette for this ID.
        ''' </summary>
        Public Sub DrawEtiquettes(ByVal g As System.Drawing.Graphics, ByVal ID As String, ByVal RealScreenBounds As System.Drawing.RectangleF) Implements ICoucheMSH.DrawEtiquettes
            ' Every item's flag for this label is cleared first, even when the zoom is out of
            ' range, so no item stays marked as labelled.
            For Each f As MyFlu In Me.List
                f.Item(ID) = False
            Next
            If Me.IsDrawableZoom = False Then Exit Sub
            OpenPTS()
            ' ClipBounds is in the graphics' transformed coordinates, which are the same
            ' coordinates the quad index was filled with.
            Dim RT As RectangleF = g.ClipBounds
            Dim l As List(Of Parseur.GeoProjections.IQuadObject) = Me.LQE.Item(ID).Query(New MyRectangleF(RT.X, RT.Y, RT.Width, RT.Height))
            For i As Integer = 0 To l.Count - 1
                Dim f As MyFlu = Me.Item(l(i).Row)
                ' Only items returned by the query are flagged and drawn.
                f.Item(ID) = True
                f.DrawEtiquette(g, ID, RealScreenBounds)
            Next

            ClosePTS()
        End Sub
#End Region

#Region "Accesseurs Fonctions"

        '''<summary>Renvoie vrai si l'objet est zoomable</summary>
        Private Function IsDrawableZoom() As Boolean
            ' Without a map there is no zoom factor to test, so the layer counts as drawable.
            If Me.oC Is Nothing Then Return True
            ' Both bounds are exclusive: ZoomFactor 1.5 gives 150, which is drawable for limits 0
            ' and 1000, while a value equal to either limit is not.
            If ((oC.ZoomFactor * 100) < Me.ZoomLimiteSup) And ((oC.ZoomFactor * 100) > Me.ZoomLimiteInf) Then
                Return True
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Opens the points of the origin parent: the map itself, the polygon layer or the network
        ''' layer named GRORI, or nothing for point origins. A missing layer key is skipped
        ''' silently.
        ''' </summary>
        Private Sub OpenPtsOri()
            Select Case Me.TypeDeFluORI
                Case Fonctions.TypeDeParent.Carte
                    oC.OpenPTS()
                Case Fonctions.TypeDeParent.Point
                    Exit Sub
                Case Fonctions.TypeDeParent.Polygone

                    If oC.mPolygones.CleExiste(GRORI) = False Then Exit Sub
                    oC.mPolygones.Item(GRORI).OpenPTS()
                Case Fonctions.TypeDeParent.Reseau
                    If oC.mReseaux.CleExiste(GRORI) = False Then Exit Sub
                    oC.mReseaux.Item(GRORI).OpenPTS()
            End Select
        End Sub


        ''' <summary>
        ''' Destination counterpart of OpenPtsOri, using GRDEST and TypeDeFluDEST.
        ''' </summary>
        Private Sub OpenPtsDest()
            Select Case Me.TypeDeFluDEST
                Case Fonctions.TypeDeParent.Carte
                    oC.OpenPTS()
                Case Fonctions.TypeDeParent.Point
                    Exit Sub
                Case Fonctions.TypeDeParent.Polygone

                    If oC.mPolygones.CleExiste(GRDEST) = False Then Exit Sub
                    oC.mPolygones.Item(GRDEST).OpenPTS()
                Case Fonctions.TypeDeParent.Reseau

                    If oC.mReseaux.CleExiste(GRDEST) = False Then Exit Sub
                    oC.mReseaux.Item(GRDEST).OpenPTS()
            End Select
        End Sub
        ''' <summary>
        ''' Mirrors OpenPtsOri; each open should be matched by this close on the same parent.
        ''' </summary>
        Private Sub ClosePtsOri()
            Select Case Me.TypeDeFluORI
                Case Fonctions.TypeDeParent.Carte
                    oC.ClosePTS()
                Case Fonctions.TypeDeParent.Point
                    Exit Sub
                Case Fonctions.TypeDeParent.Polygone
                    If oC.mPolygones.CleExiste(GRORI) = False Then Exit Sub
                    oC.mPolygones.Item(GRORI).ClosePTS()
                Case Fonctions.TypeDeParent.Reseau
                    If oC.mReseaux.CleExiste(GRORI) = False Then Exit Sub
                    oC.mReseaux.Item(GRORI).ClosePTS()
            End Select
        End Sub


        ''' <summary>
        ''' Mirrors OpenPtsDest for the destination parent.
        ''' </summary>
        Private Sub ClosePtsDest()
            Select Case Me.TypeDeFluDEST
                Case Fonctions.TypeDeParent.Carte
                    oC.ClosePTS()
                Case Fonctions.TypeDeParent.Point
                    Exit Sub
                Case Fonctions.TypeDeParent.Polygone
                    If oC.mPolygones.CleExiste(GRDEST) = False Then Exit Sub
                    oC.mPolygones.Item(GRDEST).ClosePTS()
                Case Fonctions.TypeDeParent.Reseau
                    If oC.mReseaux.CleExiste(GRDEST) = False Then Exit Sub
                    oC.mReseaux.Item(GRDEST).ClosePTS()
            End Select
        End Sub


        '''<summary>Renvoie vrai si la position des coordonnées en entrées sont sur un élément</summary>
        '''<param name="y">coordonnées en y</param>
        '''<param name="x">coordonnées en x</param>
        ''' <remarks></remarks>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnItem

            ' Exit Function returns the default False when the zoom is out of range.
            If Me.IsDrawableZoom = False Then Exit Function
            Dim i As Integer
            ' Linear scan that stops at the first item under the point.
            For i = 0 To Me.List.Count - 1
                If Me.Item(i).IsOnObject(x, y) Then
                    Return True
                End If
            Next
            Return False
        End Function


        '''<summary>Renvoie l'item se trouvant à la positions</summary>
        '''<param name="y">coordonnées en y</param>
        '''<param name="x">coordonnées en x</param>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ICoucheItemMSH Implements ICoucheMSH.GetItem
            ' Out of zoom range, Exit Function returns Nothing.
            If Me.IsDrawableZoom = False Then Exit Function

            Dim i As Integer
            For i = 0 To Me.List.Count - 1
                If Me.Item(i).IsOnObject(x, y) Then
                    Return Me.Item(i)
                End If
            Next
            Return Nothing
        End Function

        '''<summary>Renvoie l'indice de l'item se trouvant à la position</summary>
        '''<param name="y">coordonnées en y</param>
        '''<param name="x">coordonnées en x</param>
        Public Function GetItemIndice(ByVal x As Integer, ByVal y As Integer) As Integer
            ' Returns the index of the first item under the point, or -1 when none is found or the
            ' zoom is out of range.
            If Me.IsDrawableZoom Then
                Dim i As Integer
                Dim f As MyFlu
                For i = 0 To Me.Count - 1
                    f = Me.Item(i)
                    If f.IsOnObject(x, y) Then Return i
                Next

            End If
            Return -1
        End Function

        '''<summary>Renvoie l'index de l'objet en entrée</summary>
        '''<param name="R">Objet dont ont veut l'index</param>
        ''' <remarks></remarks>
        Public Overloads Function IndexOf(ByVal R As MyFlu) As Integer
            ' Matches by reference identity, not by equality, and returns -1 when the object is
            ' not in the collection.
            Dim i As Integer
            For i = 0 To Me.List.Count - 1
                If Me.Item(i) Is R Then
                    Return i
                End If
            Next
            Return -1
        End Function

        '''<summary>Renvoie vrai si la position des coordonnées en entrées sont sur une étiquette</summary>
        '''<param name="PositionSouris">Coordonnées de la souris</param>
        ''' <remarks></remarks>
        Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements ICoucheMSH.IsOnEtiquette, Base.Divers.IEtiquettable.IsOnEtiquette
            ' For each label ID in LQE, a 1×1 square centred on the mouse narrows the search to
            ' candidate items, which then get the exact test.
            If Me.IsDrawableZoom Then
                Dim c As DictionaryEntry
                For Each c In Me.LQE
                    Dim Id As String = c.Key
                    Dim l As List(Of IQuadObject) = Me.LQE.Item(Id).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                    For i As Integer = 0 To l.Count - 1
                        Dim f As MyFlu = Me.Item(l(i).Row)
                        If f.IsOnEtiquette(Id, PositionSouris) Then
                            Return True
                        End If
                    Next
                Next
            End If
            Return False
        End Function

        '''<summary>Renvoie vrai si la position des coordonnées en entrées sont sur une étiquette</summary>
        '''<param name="x">Coordonnées de la souris en x</param>
        '''<param name="y">Coordonnées de la souris en y</param>
        ''' <remarks></remarks>
        Public Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean Implements Base.Divers.IEtiquettable.IsOnEtiquette
            ' Same test as the Point overload, with the short coordinates turned into a Point for
            ' the exact check.
            If Me.IsDrawableZoom Then
                Dim c As DictionaryEntry
                For Each c In Me.LQE
                    Dim Id As String = c.Key
                    Dim l As List(Of IQuadObject) = Me.LQE.Item(Id).Query(New MyRectangleF(x - 0.5, y - 0.5, 1, 1))
                    For i As Integer = 0 To l.Count - 1
                        Dim f As MyFlu = Me.Item(l(i).Row)
                        If f.IsOnEtiquette(Id, New Point(x, y)) Then
                            Return True
                        End If
                    Next
                Next
            End If
            Return False
        End Function


        Public Function GetEtiquette(ByVal PositionSouris As Point) As IEtiquettes Implements ICoucheMSH.GetEtiquette, Base.Divers.IEtiquettable.GetEtiquette
            ' Returns the label of the first item whose label is under the mouse, scanning label
            ' IDs in LQE order; returns Nothing when nothing is hit.
            If Me.IsDrawableZoom Then
                Dim c As DictionaryEntry
                For Each c In Me.LQE
                    Dim Id As String = c.Key
                    Dim l As List(Of IQuadObject) = Me.LQE.Item(Id).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                    For i As Integer = 0 To l.Count - 1
                        Dim f As MyFlu = Me.Item(l(i).Row)
                        If f.IsOnEtiquette(Id, PositionSouris) Then
                            Return f.GetEtiquette(Id, PositionSouris)
                        End If
                    Next
                Next
            End If
            Return Nothing
        End Function

#Region "Legende"

        '''<summary>Renvoie vrai si la position des coordonnées en entrées sont sur la légende</summary>
        '''<param name="y">Coordonnées en y</param>
        '''<param name="x">Coordonnées en x</param>
        ''' <remarks></remarks>
        Public Function IsOnLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnLegend
            ' Tests only the diagram legend (mGraphs), not the interval legend.
            If Me.IsDrawableZoom Then
                Return Me.mGraphs.mLegend.IsOnObject(x, y)
            End If
            Return False
        End Function

        '''<summary>Renvoie vrai si la position des coordonnées en entrées sont sur le graphique de la légende</summary>
        '''<param name="y">Coordonnées en y</param>
        '''<param name="x">Coordonnées en x</param>
        ''' <remarks></remarks>
        Public Function IsOnGraphLegend(ByVal x As Integer, ByVal y As Integer) As Boolean Implements ICoucheMSH.IsOnGraphLegend
            ' Tests only the diagram graph legend, not the interval histogram.
            If Me.IsDrawableZoom Then
                Return Me.mGraphs.mGraphLegend.IsOnGraph(x, y)
            End If
            Return False
        End Function
#End Region

#End Region

#End Region

#Region "Attributs"

#Region "Viaire"
        ''' <summary>
        ''' Excluded from serialization, so it is Nothing after deserialization until set again;
        ''' every redraw method exits early in that case and IsDrawableZoom returns True.
        ''' </summary>
        <NonSerialized(), NonSerialisable()>
        Public oC As MyCartes 'La carte ou appartient la couche



#Region "Rapports"

#End Region
#End Region

#Region "Etiquette"
#End Region

#End Region


    End Class
End Namespace
