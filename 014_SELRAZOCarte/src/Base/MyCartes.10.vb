' Renders a map collection's labels, zone icons and grouped overlays (networks, polygons, circles,
' towns, flows, objects, GPS traces) into tiled transparent bitmap layers registered in ListeBMP
' and written through SaveCalque. Label layers follow a fixed order: GetTriArrayEtiquette computes
' a draw order stored in LTE, GetQuadEtiquette reads that order to build a spatial index of label
' rectangles stored in LQE, then each tile from MyBMPCalques is drawn by DrawEtiquettes, which
' queries LQE with the tile's clip. Tiles that miss RectangleEncart are saved as Nothing instead
' of drawn. The shared CONFIG.CARTE.ModeExport flag is set to True while a tile is drawn and reset
' to False before it is saved.
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Outils
Imports SELRAZO.Utilities.Tableaux
Imports System.Drawing.Imaging
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Xml.XmlSerialiser
Imports SELRAZO.Utilities.Fonctions
Imports SELRAZO.Stat.Fonctions.Lambert
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Base.Divers.MyLegendes
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Objets
Imports SELRAZO.Carte.Couches.Graphiques
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Data
Imports SELRAZO.Carte.Base.Discretisation.MyIntervals


Namespace Base

    Partial Public Class MyCartes
        Inherits CollectionBase
        Implements ICloneable, IDisposable, System.Runtime.Serialization.ISerializable
        Implements ICalque
        Implements IDiscretisable
        Implements IAttributable
        Implements ILegendable
        Implements IEtiquettable
        Implements IDrawable
        Implements IRapportable
        Implements IRequetable
        Implements ITableauAble
        Implements ICarte


        ''' <summary>
        ''' Key of the zone-icon layer in ListeBMP; the attributes keep it out of serialisation.
        ''' </summary>
        <NonSerialisable()>
        <NonSerialized()>
        Public Const Calque_INTERIEUR_ICONES As String = "ICONES DES ZONES"

        ''' <summary>
        ''' RedrawInterieurIcones copies LabelValeur into this object's legends before drawing
        ''' icons, but only when it holds at least one interval.
        ''' </summary>
        Public mInterval As MyIntervals


        ''' <summary>
        ''' Each group collection is a dictionary of named groups, walked by the matching Redraw
        ''' method below, which calls SetParentCarte(Me) on it first.
        ''' </summary>
        Public mReseaux As MyGroupesReseaux
        Public mVilles As MyGroupesVilles
        Public mPolygones As MyGroupesPolygones
        Public mFlux As MyGroupesFlux
        Public mCercles As MyGroupesCercles





        ''' <summary>
        ''' Per label ID, the quad index of the label rectangles that may be drawn; written by the
        ''' RedrawEtiquettes overloads and queried by DrawEtiquettes.
        ''' </summary>
        Private LQE As Hashtable
        ''' <summary>
        ''' Per label ID, the list of item indexes in draw order; written before LQE because
        ''' GetQuadEtiquette reads it.
        ''' </summary>
        Private LTE As Hashtable

        ''' <summary>
        ''' Redraws every label layer owned by this map across all tiles; a label with no macro text
        ''' items has its layer removed instead.
        ''' </summary>
        Friend Sub RedrawEtiquettes()

            'On associe le background de la carte à la nouvelle carte.
            mBackGround.Oc = Me
            'les étiquettes spéciales sont crées dans les cartes elles-mêmes

            mEtiquettes.SetParentCarte(Me)


            For Each DE As DictionaryEntry In mEtiquettes
                Dim Etiquette As MyEtiquette = DE.Value
                ' MyCarteEtiquette labels are attached to this map here, so the ownership test
                ' below always passes for them; any other label is drawn only if it already
                ' belongs to this map.
                If TypeOf Etiquette Is MyCarteEtiquette Then
                    Etiquette.ParentObjet = Me
                End If
                Dim ParentOBJET As IEtiquettable = Etiquette.ParentObjet
                If ParentOBJET Is Me Then
                    Etiquette.ParentObjet = Me ' sauf dans cas de re-affichage on remet les ParentObjets = ParentCarte
                    Dim ID As String = Etiquette.ID

                    If HasMacroTexteItems(Etiquette.ID) Then
                        onProgressInfoText("Dessin des étiquettes :" & Etiquette.ID)

                        ' The layer entry is created only once per ID; later redraws keep that
                        ' entry and overwrite its tiles through SaveCalque.
                        If Not ListeBMP.Contains(ID) Then ListeBMP.Add(ID, New MyBMPCalque(True, Etiquette))

                        ' This must come before GetQuadEtiquette, which reads LTE(ID) to choose
                        ' which overlapping label wins.
                        Dim TriArray As List(Of Integer) = GetTriArrayEtiquette(Etiquette.ID)
                        'La liste des index utilisée pour dessiner :
                        If Not LTE.ContainsKey(Etiquette.ID) Then
                            LTE.Add(Etiquette.ID, TriArray)
                        Else
                            LTE(Etiquette.ID) = TriArray
                        End If


                        'La liste des objets positionnés dont on a besoin pour les QuadTests
                        Dim QE As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(Etiquette.ID)
                        If Not LQE.ContainsKey(Etiquette.ID) Then
                            LQE.Add(Etiquette.ID, QE)
                        Else
                            LQE(Etiquette.ID) = QE
                        End If

                        ' Tiles are numbered from 1 here, while SaveCalque receives the 0-based
                        ' index i - 1, so tile 1 is stored at slot 0.
                        Dim nb As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)

                        For i = 1 To nb

                            onPerformStep()
                            Dim rectEmpty As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)

                            Dim Empty As Boolean = False
                            ' A tile lying fully outside the inset rectangle is stored as Nothing
                            ' and not drawn; with no RectangleEncart, every tile is drawn.
                            If Not RectangleEncart Is Nothing AndAlso Not rectEmpty.IntersectsWith(RectangleEncart.ToRectangle) Then
                                SaveCalque(Nothing, ID, i - 1)
                                Empty = True
                            End If

                            If Not Empty Then

                                ' A 32-bit ARGB surface keeps the transparent clear, so lower
                                ' layers show through wherever no label is drawn.
                                Dim BMP As New Bitmap(rectEmpty.Width, rectEmpty.Height, PixelFormat.Format32bppArgb)
                                onProgressInfoText("Dessin des étiquettes :" & Etiquette.ID & " " & i.ToString)
                                BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True 'on crèe l'image calque
                                Dim G As Graphics = Graphics.FromImage(BMP)
                                ' Shifts drawing so the tile's top-left map pixel lands at 0,0;
                                ' for a tile at X=2000, map column 2000 becomes bitmap column 0.
                                G.TranslateTransform(-rectEmpty.X, -rectEmpty.Y)
                                'Je créé le calque d'étiquette (pas d'anti-aliasing)
                                G.Clear(Color.Transparent)

                                ' Labels are clipped to the rounded frame of the map background,
                                ' so nothing is drawn past its corners.
                                G.SetClip(mBackGround.GetRoundedRectPath)

                                ' The visible clip is already in map pixel coordinates because of
                                ' the translation; it is converted to real-world bounds for the
                                ' label drawing.
                                Dim myBounds As MyRectangleF = GetReelBoundsFromPTPBox(G.VisibleClipBounds)
                                DrawEtiquettes(G, Etiquette.ID, myBounds.ToRectangleF)

                                G.Dispose()
                                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                                ' The Graphics is disposed before the bitmap is saved, and the
                                ' bitmap is disposed only after SaveCalque has used it.
                                SaveCalque(BMP, ID, i - 1)
                                BMP.Dispose()

                            End If

                        Next
                    Else
                        ' A label with no macro text produces no layer, so any earlier layer for
                        ' it is dropped.
                        ListeBMP.Remove(ID)
                    End If

                End If
            Next
        End Sub
        ''' <summary>
        ''' Interface entry point for the full label redraw.
        ''' </summary>
        Private Sub MyIETQRedrawEtiquettes() Implements IEtiquettable.RedrawEtiquettes
            RedrawEtiquettes()
        End Sub

        ''' <summary>
        ''' Redraws one tile, numbered from 1 by nImages, for one label. Unlike the other overloads,
        ''' it does not call SetParentCarte, check HasMacroTexteItems or register the layer in
        ''' ListeBMP. It rebuilds LTE and LQE only when the tile is not empty.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer)

            mBackGround.Oc = Me
            Dim Etiquette As MyEtiquette = mEtiquettes(ID)
            If TypeOf Etiquette Is MyCarteEtiquette Then
                Etiquette.ParentObjet = Me
            End If
            Dim ParentOBJET As IEtiquettable = Etiquette.ParentObjet
            If ParentOBJET Is Me Then
                Etiquette.ParentObjet = Me
                Dim IDE As String = Etiquette.ID


                onPerformStep()
                Dim rectEmpty As Rectangle = MyBMPCalques.GetBoundsImage(nImages, mWidth, mHeight)

                Dim Empty As Boolean = False
                ' The tile is saved as Nothing, and LTE and LQE are left as they were, when it
                ' falls outside the inset.
                If Not RectangleEncart Is Nothing AndAlso Not rectEmpty.IntersectsWith(RectangleEncart.ToRectangle) Then
                    SaveCalque(Nothing, IDE, nImages - 1)
                    Empty = True
                End If

                If Not Empty Then


                    ' The draw order and quad index are rebuilt on every call, so redrawing N
                    ' tiles one by one runs the sort N times.
                    Dim TriArray As List(Of Integer) = GetTriArrayEtiquette(Etiquette.ID)
                    'La liste des index utilisée pour dessiner :
                    If Not LTE.ContainsKey(Etiquette.ID) Then
                        LTE.Add(Etiquette.ID, TriArray)
                    Else
                        LTE(Etiquette.ID) = TriArray
                    End If


                    'La liste des objets positionnés dont on a besoin pour les QuadTests
                    Dim QE As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(Etiquette.ID)
                    If Not LQE.ContainsKey(Etiquette.ID) Then
                        LQE.Add(Etiquette.ID, QE)
                    Else
                        LQE(Etiquette.ID) = QE
                    End If


                    Dim BMP As New Bitmap(rectEmpty.Width, rectEmpty.Height, PixelFormat.Format32bppArgb)
                    onProgressInfoText("Dessin des étiquettes :" & Etiquette.ID & " " & nImages.ToString)
                    BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True 'on crèe l'image calque
                    Dim G As Graphics = Graphics.FromImage(BMP)
                    G.TranslateTransform(-rectEmpty.X, -rectEmpty.Y)
                    'Je créé le calque d'étiquette (pas d'anti-aliasing)
                    G.Clear(Color.Transparent)

                    G.SetClip(mBackGround.GetRoundedRectPath)

                    Dim myBounds As MyRectangleF = GetReelBoundsFromPTPBox(G.VisibleClipBounds)
                    DrawEtiquettes(G, Etiquette.ID, myBounds.ToRectangleF)

                    G.Dispose()
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    SaveCalque(BMP, IDE, nImages - 1)
                    BMP.Dispose()

                End If
            End If
        End Sub
        ''' <summary>
        ''' Interface entry point for the single-tile label redraw.
        ''' </summary>
        Private Sub MyIETQRedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer) Implements IEtiquettable.RedrawEtiquettes
            RedrawEtiquettes(ID, nImages)
        End Sub

        ''' <summary>
        ''' Same steps as the full RedrawEtiquettes, but for the single label ID, looked up directly
        ''' in mEtiquettes.
        ''' </summary>
        Friend Sub RedrawEtiquettes(ByVal ID As String)

            'On associe le background de la carte à la nouvelle carte.
            mBackGround.Oc = Me

            'les étiquettes spéciales sont crées dans les cartes elles-mêmes

            mEtiquettes.SetParentCarte(Me)


            Dim Etiquette As MyEtiquette = mEtiquettes(ID)
            If TypeOf Etiquette Is MyCarteEtiquette Then
                Etiquette.ParentObjet = Me
            End If
            Dim ParentOBJET As IEtiquettable = Etiquette.ParentObjet
            If ParentOBJET Is Me Then
                Etiquette.ParentObjet = Me ' sauf dans cas de re-affichage on remet les ParentObjets = ParentCarte
                Dim Identifiant As String = Etiquette.ID


                If HasMacroTexteItems(Etiquette.ID) Then
                    onProgressInfoText("Dessin des étiquettes :" & Etiquette.ID)

                    If Not ListeBMP.Contains(Identifiant) Then ListeBMP.Add(Identifiant, New MyBMPCalque(True, Etiquette))

                    Dim TriArray As List(Of Integer) = GetTriArrayEtiquette(Etiquette.ID)
                    'La liste des index utilisée pour dessiner :
                    If Not LTE.ContainsKey(Etiquette.ID) Then
                        LTE.Add(Etiquette.ID, TriArray)
                    Else
                        LTE(Etiquette.ID) = TriArray
                    End If


                    'La liste des objets positionnés dont on a besoin pour les QuadTests
                    Dim QE As MyQuadTripointIndex(Of IQuadObject) = GetQuadEtiquette(Etiquette.ID)
                    If Not LQE.ContainsKey(Etiquette.ID) Then
                        LQE.Add(Etiquette.ID, QE)
                    Else
                        LQE(Etiquette.ID) = QE
                    End If

                    Dim nb As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)


                    'La boucle de création et écriture des images 
                    For i As Integer = 1 To nb
                        onPerformStep()
                        Dim rectEmpty As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)

                        Dim Empty As Boolean = False
                        If Not RectangleEncart Is Nothing AndAlso Not rectEmpty.IntersectsWith(RectangleEncart.ToRectangle) Then
                            SaveCalque(Nothing, Identifiant, i - 1)
                            Empty = True
                        End If

                        If Not Empty Then

                            Dim BMP As New Bitmap(rectEmpty.Width, rectEmpty.Height, PixelFormat.Format32bppArgb)
                            onProgressInfoText("Dessin des étiquettes :" & Etiquette.ID & " " & i.ToString)
                            BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True 'on crèe l'image calque
                            Dim G As Graphics = Graphics.FromImage(BMP)
                            G.TranslateTransform(-rectEmpty.X, -rectEmpty.Y)
                            'Je créé le calque d'étiquette (pas d'anti-aliasing)
                            G.Clear(Color.Transparent)

                            G.SetClip(mBackGround.GetRoundedRectPath)

                            Dim myBounds As MyRectangleF = GetReelBoundsFromPTPBox(G.VisibleClipBounds)
                            DrawEtiquettes(G, Etiquette.ID, myBounds.ToRectangleF)

                            G.Dispose()
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            SaveCalque(BMP, Identifiant, i - 1)
                            BMP.Dispose()

                        End If
                    Next
                Else
                    ListeBMP.Remove(Identifiant)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Interface entry point for the single-label redraw.
        ''' </summary>
        Private Sub MyIETQRedrawEtiquettes(ByVal ID As String) Implements IEtiquettable.RedrawEtiquettes
            RedrawEtiquettes(ID)
        End Sub

        ''' <summary>
        ''' Resets the per-ID flag on every child map to False, then sets it to True only for the
        ''' maps whose label rectangle meets the graphics clip, and draws each of those labels.
        ''' </summary>
        Sub DrawEtiquettes(ByVal g As Graphics, ByVal ID As String, ByVal RealScreenBounds As RectangleF)

            For Each PC As MyCarte In List
                PC(ID) = False
            Next

            ' PTS is opened only if it was closed and is closed again at the end, so a caller's
            ' open state is kept; each child map follows the same pattern.
            Dim OpenPTS As Boolean = Me.IsOpenPTS

            If Not OpenPTS Then Me.OpenPTS()


            Dim clipBounds As RectangleF = g.ClipBounds

            ' LQE(ID) must already exist, as built by a RedrawEtiquettes overload. The Row of each
            ' hit is used as an index into this collection.
            Dim QE As List(Of IQuadObject) = LQE(ID).Query(New MyRectangleF(clipBounds.X, clipBounds.Y, clipBounds.Width, clipBounds.Height))
            For i As Integer = 0 To QE.Count - 1
                Dim PC As MyCarte = Me(QE(i).Row)
                Dim OpenPTSPC As Boolean = PC.IsOpenPTS
                If Not OpenPTSPC Then PC.OpenPTS()
                PC(ID) = True
                PC.DrawEtiquette(g, ID, RealScreenBounds)
                If Not OpenPTSPC Then PC.ClosePTS()
            Next

            If Not OpenPTS Then Me.ClosePTS()
        End Sub


        ''' <summary>
        ''' Returns the item indexes in the order given by the label's sort variable. The index list
        ''' is built by compiling a short script that saves each row's 0-based position as TRI, then
        ''' sorts the rows by that variable. For example, values 30, 10, 20 sorted ascending give 1,
        ''' 2, 0. Otherwise, the list is 0 to Count - 1.
        ''' </summary>
        Friend Function GetTriArrayEtiquette(ByVal ID As String) As List(Of Integer)


            Dim TriArray As List(Of Integer) = New List(Of Integer)

            ' Sorting needs a non-negative TriIndex that is smaller than the number of variables
            ' in the attached table.
            If mEtiquettes(ID).TriIndex > -1 AndAlso Not Me.TableSELRAZO Is Nothing AndAlso Me.TableSELRAZO.mVariables.Count > mEtiquettes(ID).TriIndex Then

                Dim TriEtiquette As String = GetFreeFile("TEMP", "_TriEtiquette", ".selrazo")
                Dim TriVariable As String = Me.TableSELRAZO.mVariables(mEtiquettes(ID).TriIndex).Nom
                Dim Source As String = ""
                Source &= "Tab " & Get_Librairie_Dot_Nom_FromFile(TriEtiquette) & " ;" & vbCrLf
                Source &= "  Ouvre " & Get_Librairie_Dot_Nom_FromFile(TableSELRAZO.Fichier) & " ;" & vbCrLf
                ' _N_ - 1 makes TRI 0-based, the same numbering as the fallback list below.
                Source &= "  Tri = _N_ - 1 ;" & vbCrLf
                Source &= "  Keep " & TriVariable & " Tri ;" & vbCrLf
                Source &= "Fintab ;"

                Source &= "Proc TRI ;" & vbCrLf
                Source &= "  Table " & Get_Librairie_Dot_Nom_FromFile(TriEtiquette) & " ;" & vbCrLf
                Source &= "  By " & TriVariable & " ;" & vbCrLf
                ' Ascending order is the default; the descending clause is added only when the
                ' label asks for it.
                If Not mEtiquettes(ID).IsTriAscendant Then Source &= "  Descendant ;" & vbCrLf
                Source &= "Finproc ;"

                EventRaiser.onCompile(Source, True, True)

                ' If the compile produced no output file, the code falls through to the unsorted
                ' list.
                If System.IO.File.Exists(TriEtiquette) Then
                    Dim t As New MyTable
                    t.Fichier = TriEtiquette
                    Dim iTri As Integer = t.VariablesAttributs.IndiceVariable("TRI")
                    ' Rows run from 1 to N; each TRI cell is parsed as an integer into the order
                    ' list.
                    For i As Integer = 1 To t.N
                        Dim ligne() As String = t.RecupLigneTexte(i)
                        TriArray.Add(Integer.Parse(ligne(iTri)))
                    Next

                    ' The temporary table is closed and its file deleted before the sorted list is
                    ' returned.
                    t.CloseTable()
                    t.EffaceFichier()
                    Return TriArray
                End If
            End If

            For i As Integer = 0 To Me.Count - 1
                TriArray.Add(i)
            Next
            Return TriArray
        End Function

        ''' <summary>
        ''' Builds a quad index of the screen rectangles of the child labels, visited in LTE order.
        ''' When overlap is not allowed, a rectangle is kept only if it meets none already kept. So
        ''' if labels A and B overlap and A comes first in the order, only A will be drawn.
        ''' </summary>
        Friend Function GetQuadEtiquette(ByVal ID As String) As MyQuadTripointIndex(Of IQuadObject)
            Dim AvecChevauchement As Boolean = mEtiquettes(ID).IsChevauchement
            ' The 100x100 bitmap only provides a Graphics for measuring regions; the index size is
            ' given by MyTriPoint(100, 100).
            Dim Q As New MyQuadTripointIndex(Of IQuadObject)(New MyTriPoint(100, 100), 0, True)

            Dim BMP As New Bitmap(100, 100)
            Dim G As Graphics = Graphics.FromImage(BMP)
            ' LTE(ID) must hold at least Count indexes, because TriArray.Item(j) is read for every
            ' j.
            Dim TriArray As List(Of Integer) = LTE(ID)
            Dim OpenPTS As Boolean = IsOpenPTS
            If Not OpenPTS Then Me.OpenPTS()
            For j As Integer = 0 To Count - 1
                Dim PC As MyCarte = Me.Item(TriArray.Item(j))
                Dim IsOpenPTSPC As Boolean = PC.IsOpenPTS
                If Not IsOpenPTSPC Then PC.OpenPTS()
                Dim Reg As Region = PC.GetRegionEtiquette(G, ID)

                ' Children whose label region is empty are never indexed, so DrawEtiquettes never
                ' draws them.
                If Not Reg.IsEmpty(G) Then
                    Dim rectF As RectangleF = Reg.GetBounds(G)
                    ' The third value, IndexPostionDansFichier - 1, is what DrawEtiquettes later
                    ' reads back as Row to find the child map.
                    Dim Q2 As New MyRectangleF(New MyTriPoint(rectF.X, rectF.Y), New MyTriPoint(rectF.Right, rectF.Bottom), PC.IndexPostionDansFichier - 1)
                    If Not AvecChevauchement Then
                        If Q.Query(Q2).Count = 0 Then 'Si rien de ce côté-là, alors j'insère
                            Q.Insert(Q2)
                        End If
                    Else
                        Q.Insert(Q2)
                    End If

                End If
                If Not IsOpenPTSPC Then PC.ClosePTS()
            Next
            If Not OpenPTS Then ClosePTS()
            G.Dispose()
            BMP.Dispose()
            Return Q
        End Function

        ''' <summary>
        ''' Draws every child map's icon into the zone-icon layer, tile by tile, and removes the
        ''' layer when there are no items or no icons.
        ''' </summary>
        Friend Sub RedrawInterieurIcones()

            'On associe le background de la carte à la nouvelle carte.
            mBackGround.Oc = Me

            'les étiquettes spéciales sont crées dans les cartes elles-mêmes
            Dim ID As String = Calque_INTERIEUR_ICONES
            ' The non-short-circuit And means HasIcones is called even when Count is 0.
            If Count > 0 And HasIcones() Then
                If Not ListeBMP.Contains(ID) Then ListeBMP.Add(ID, New MyBMPCalque(True, Nothing))

                onProgressInfoText("Dessin de l'intérieur des zones")
                onPerformStep()

                Dim nb As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)

                For i As Integer = 1 To nb
                    onPerformStep()
                    Dim rectEmpty As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)

                    Dim Empty As Boolean = False
                    If Not RectangleEncart Is Nothing AndAlso Not rectEmpty.IntersectsWith(RectangleEncart.ToRectangle) Then
                        SaveCalque(Nothing, ID, i - 1)
                        Empty = True
                    End If

                    If Not Empty Then

                        Dim BMP As New Bitmap(rectEmpty.Width, rectEmpty.Height)

                        onProgressInfoText("Dessin de l'intérieur des zones " & i.ToString)

                        BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True 'on crèe l'image calque

                        Dim G As Graphics = Graphics.FromImage(BMP)
                        G.TranslateTransform(-rectEmpty.X, -rectEmpty.Y)

                        'Je créé le calque d'étiquette (pas d'anti-aliasing)
                        G.Clear(Color.Transparent)

                        G.SetClip(mBackGround.GetRoundedRectPath)

                        If mInterval.Count > 0 Then mInterval.mLegends.LabelValeur = LabelValeur
                        ' All children are drawn on every tile; only the graphics clip limits what
                        ' lands in the tile.
                        For Each PC As MyCarte In List
                            PC.DrawIcone(G)
                        Next
                        G.Dispose()
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        SaveCalque(BMP, ID, i - 1)

                        BMP.Dispose()
                    End If
                Next
            Else
                ListeBMP.Remove(ID)
            End If
        End Sub

        ''' <summary>
        ''' A full attribute redraw does the interior, contours, labels, diagrams, legend and
        ''' diagram legend, in that order.
        ''' </summary>
        Private Sub MyIAttributableRedraw() Implements IAttributable.Redraw
            'Il faut redessiner entièrement
            RedrawInterieur()
            RedrawContours()
            RedrawEtiquettes()
            RedrawDiagrammes()
            RedrawLegende()
            RedrawLegendeDiagrammes()
        End Sub


        ''' <summary>
        ''' For each network group with items, redraws its networks, labels and diagrams; legends
        ''' and reports are also redrawn only when MovableOnly is False. An empty group has its
        ''' layers removed.
        ''' </summary>
        Friend Sub RedrawReseaux(ByVal MovableOnly As Boolean)


            'pour les grpes de réseaux
            mReseaux.SetParentCarte(Me)
            mEncart.SetParentCarte(Me)
            For Each DE As DictionaryEntry In mReseaux
                Dim Reseaux As MyReseaux = DE.Value
                Dim ID As String = CType(DE.Key, String).ToUpper
                If Reseaux.Count > 0 Then
                    Dim ok As Boolean = True
                    Reseaux.RedrawReseaux()
                    Reseaux.RedrawEtiquettes()
                    Reseaux.RedrawDiagrammes()

                    If Not MovableOnly Then
                        Reseaux.RedrawLegende()
                        Reseaux.RedrawLegendeDiagrammes()
                        Reseaux.RedrawRapports()
                    End If
                Else
                    Reseaux.RemoveCalques()
                End If
            Next

            ' The legend shared by all network groups is redrawn only on a full redraw.
            If Not MovableOnly Then mReseaux.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Each GPS trace redraws itself, receiving the same MovableOnly choice.
        ''' </summary>
        Friend Sub RedrawTracesGPS(ByVal MovableOnly As Boolean)

            'pour les grpes de traces
            mBackGround.Oc = Me

            mTracesGPS.SetParentCarte(Me, True, False)
            For Each TraceGPS As MyTraceGPS In mTracesGPS
                TraceGPS.Redraw(MovableOnly)
            Next

        End Sub
        Private Sub MyICarteRedrawTracesGPS(ByVal MovableOnly As Boolean) Implements Divers.ICarte.RedrawTracesGPS
            RedrawTracesGPS(MovableOnly)
        End Sub


        ''' <summary>
        ''' Same pattern as the network groups, with icons drawn after diagrams and before labels.
        ''' </summary>
        Friend Sub RedrawPolygones(ByVal MovableOnly As Boolean)

            'pour les grpes de polygones
            mPolygones.SetParentCarte(Me)
            mEncart.SetParentCarte(Me)
            For Each DE As DictionaryEntry In mPolygones
                Dim Polygones As MyPolygones = DE.Value
                Dim ID As String = CType(DE.Key, String).ToUpper
                If Polygones.Count > 0 Then
                    Polygones.RedrawPolygones()
                    Polygones.RedrawDiagrammes()
                    Polygones.RedrawIcones()
                    Polygones.RedrawEtiquettes()

                    If Not MovableOnly Then
                        Polygones.RedrawLegende()
                        Polygones.RedrawLegendeDiagrammes()
                        Polygones.RedrawRapports()
                    End If
                Else
                    Polygones.RemoveCalques()
                End If
            Next
            If Not MovableOnly Then mPolygones.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Same pattern for circle groups: circles, diagrams and labels, then legends and reports
        ''' when MovableOnly is False.
        ''' </summary>
        Friend Sub RedrawCercles(ByVal MovableOnly As Boolean)

            'pour les grpes de cercles
            mCercles.SetParentCarte(Me)
            mEncart.SetParentCarte(Me)
            For Each DE As DictionaryEntry In mCercles
                Dim Cercles As MyCercles = DE.Value
                Dim ID As String = CType(DE.Key, String).ToUpper
                If Cercles.Count > 0 Then
                    Cercles.RedrawCercles()
                    Cercles.RedrawDiagrammes()
                    Cercles.RedrawEtiquettes()

                    If Not MovableOnly Then
                        Cercles.RedrawLegende()
                        Cercles.RedrawLegendeDiagrammes()
                        Cercles.RedrawRapports()
                    End If
                Else
                    Cercles.RemoveCalques()
                End If
            Next
            If Not MovableOnly Then mCercles.RedrawLegende()
        End Sub


        ''' <summary>
        ''' Same pattern for town groups; empty groups remove their layers.
        ''' </summary>
        Friend Sub RedrawVilles(ByVal MovableOnly As Boolean)

            mVilles.SetParentCarte(Me)
            mEncart.SetParentCarte(Me)


            For Each DE As DictionaryEntry In mVilles
                Dim ID As String = DE.Key
                Dim Villes As MyVilles = DE.Value
                If Villes.Count > 0 Then
                    Villes.RedrawVilles()
                    Villes.RedrawEtiquettes()
                    Villes.RedrawDiagrammes()
                    If Not MovableOnly Then
                        Villes.RedrawLegende()
                        Villes.RedrawLegendeDiagrammes()
                        Villes.RedrawRapports()
                    End If
                Else
                    Villes.RemoveCalques()
                End If
            Next
            If Not MovableOnly Then mVilles.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Same pattern for flow groups; unlike the others, mEncart is not given this map as parent
        ''' here.
        ''' </summary>
        Friend Sub RedrawFlux(ByVal MovableOnly As Boolean)

            mFlux.SetParentCarte(Me)

            For Each DE As DictionaryEntry In mFlux
                Dim flux As MyFlux = DE.Value
                Dim ID As String = CType(DE.Key, String).ToUpper
                If flux.Count > 0 Then
                    flux.RedrawFlux()
                    flux.RedrawEtiquettes()
                    flux.RedrawDiagrammes()
                    If Not MovableOnly Then
                        flux.RedrawLegende()
                        flux.RedrawLegendeDiagrammes()
                        flux.RedrawRapports()
                    End If
                Else
                    flux.RemoveCalques()
                End If
            Next
            If Not MovableOnly Then mFlux.RedrawLegende()
        End Sub

        ''' <summary>
        ''' Each object group with items gets a layer keyed "OBJETS " plus its upper-case name.
        ''' Every tile is drawn, with no inset test and no rounded clip.
        ''' </summary>
        Friend Sub RedrawObjets()

            'pour les grpes d'objets
            mObjets.SetParentCarte(Me)
            For Each DE As DictionaryEntry In mObjets
                Dim Objets As MyObjets = DE.Value
                Dim ID As String = CType(DE.Key, String).ToUpper
                If Objets.Count > 0 Then
                    Dim ID2 As String = "OBJETS" & Space(1) & ID.ToUpper

                    If Not ListeBMP.Contains(ID2) Then ListeBMP.Add(ID2, New MyBMPCalque(False, Nothing))

                    onProgressInfoText("Dessin du groupe d'objets :" & ID)
                    onPerformStep()

                    Dim nb As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)

                    For i As Integer = 1 To nb
                        onPerformStep()
                        Dim rectEmpty As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)

                        Dim BMP As New Bitmap(rectEmpty.Width, rectEmpty.Height)

                        onProgressInfoText("Dessin du groupe d'objets :" & ID & " " & i.ToString)

                        BMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True 'on crèe l'image calque

                        Dim G As Graphics = Graphics.FromImage(BMP)
                        G.TranslateTransform(-rectEmpty.X, -rectEmpty.Y)

                        'Je créé le calque d'étiquette (pas d'anti-aliasing)
                        G.Clear(Color.Transparent)
                        Objets.Draw(G)
                        G.Dispose()
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        SaveCalque(BMP, ID2, i - 1)
                        BMP.Dispose()

                    Next
                Else
                    ' ID is already upper case, so this key matches the one added above.
                    Dim ID2 As String = "OBJETS" & Space(1) & ID
                    ListeBMP.Remove(ID2)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Redraws each graphic by passing its ID to the single-graphic overload.
        ''' </summary>
        Friend Sub RedrawGraphiques()
            mGraphiques.SetParentCarte(Me)
            For Each Graphique As MyGraphique In mGraphiques
                RedrawGraphiques(Graphique.ID)
            Next

        End Sub

    End Class
End Namespace
