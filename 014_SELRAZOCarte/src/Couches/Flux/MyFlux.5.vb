Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Parseur.GeoProjections
Imports System.Runtime.Serialization
Imports System.Drawing.Drawing2D

Namespace Couches.Flux

Partial Public Class MyFlux
    Inherits CollectionBase
    Implements ICloneable, IDisposable, ISerializable, ICalque, IDiscretisable, IAttributable, ILegendable, IEtiquettable, IRapportable, ICoucheMSH, IProjectable, IRequetable

#Region "Déclarations"
    <NonSerialized()> <NonSerialisable()> Public oC As MyCartes

#End Region


#Region "ICALQUE,IDISCRETISABLE,ILEGENDABLE,IRAPPORTABLE,IETIQUETTABLE,IPROJECTABLE"

#Region ""
    ''' <summary>
    ''' Rebuilds every tile layer of this flux layer: the flux lines, its labels, the legends, the
    ''' diagrams, the classification legend and the statistical reports. Each part uses the same
    ''' tiling, and the tile set of a part that has nothing to draw is removed from ListeBMP.
    ''' </summary>
    Friend Sub Redraw() Implements IAttributable.Redraw
        ' oC is not serialized, so it is Nothing after deserialization until a map is attached
        ' again; nothing is drawn until then.
        If Me.oC Is Nothing Then Exit Sub
        Me.oC.mFlux.SetParentCarte(Me.oC)
        Dim b_DrawAll As Boolean
        Dim clipRegion As Region
        ' clipRegion is only assigned when IsDrawOnlyIntersect is set, and every later Clone of it
        ' is guarded by the same flag.
        If Me.oC.mFlux.IsDrawOnlyIntersect = True Then clipRegion = Me.oC.GetRegion()
        Dim __nom As String = Me.NomCouche.ToUpper
        Dim nomBMP As String
        If Me.Count > 0 Then
            b_DrawAll = True
            ' Tile sets are keyed by part and upper-cased layer name, so two layers whose names
            ' differ only in case share the key "FLUX <NAME>".
            If Not Me.oC.ListeBMP.Contains("FLUX".ToUpper & " " & __nom) Then
                Me.oC.ListeBMP.Add("FLUX".ToUpper & " " & __nom, New MyBMPCalque(True, Me))
            End If
            Me.oC.onProgressInfoText("Dessin du flux :" & __nom)

            ' Tiles are numbered from 1 to _nbImages, but SaveCalque takes a 0-based index. Tile 1
            ' is saved at index 0.
            Dim _nbImages As Integer = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)

            'Dessin du flux-->
            For _imageCourante As Integer = 1 To _nbImages
                Me.oC.onPerformStep()
                ' The tile's bounds in map pixels. The translation below shifts them to the bitmap
                ' origin, so a tile starting at (1024, 512) draws a map point at (1030, 520) at
                ' (6, 8) in its bitmap.
                Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(_imageCourante, Me.oC.mWidth, Me.oC.mHeight)
                Dim bmpTMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                Me.oC.onProgressInfoText("Dessin du flux :" & __nom & " " & _imageCourante.ToString)
                'Resolution de l'image reglée dans la config
                bmpTMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                'Passage en mode exportation
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                'Déclaration du graphics qui va dessiner les objets dans l'image
                Dim _graphTMP As Graphics = Graphics.FromImage(bmpTMP)
                'Dessin du flux dans l'image-->
                _graphTMP.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
                'Clear le graphics pour le rendre transparent
                _graphTMP.Clear(Global.System.Drawing.Color.Transparent)

                ' The clip is either the chosen region intersected with the rounded background
                ' frame, or just the frame. The Clone keeps clipRegion intact so it can be reused
                ' for every tile.
                If Me.oC.mFlux.IsDrawOnlyIntersect = True Then
                    Dim clipImage As Region = clipRegion.Clone()
                    clipImage.Intersect(Me.oC.mBackGround.GetRoundedRectPath())
                    _graphTMP.SetClip(clipImage, CombineMode.Intersect)
                    clipImage.Dispose()
                Else
                    _graphTMP.SetClip(Me.oC.mBackGround.GetRoundedRectPath())
                End If

                ' The flux is drawn while ModeExport is True; the setting is global and is
                ' switched back to False once the tile is drawn.
                Me.Draw(_graphTMP)
                'Fin du Dessin du flux dans l'image<--
                'Passage en mode normal
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                'Libère le graphics
                _graphTMP.Dispose()
                'Sauvegarde l'image
                Me.oC.SaveCalque(bmpTMP, "FLUX".ToUpper & " " & __nom, _imageCourante - 1)
                'Libère l'image
                bmpTMP.Dispose()
            Next
            'Dessin du flux<--

            'Dessin des étiquettes-->
            Dim enumEtiquettes As IDictionaryEnumerator = Me.oC.mEtiquettes.GetEnumerator()
            ' Labels are kept for the whole map, so only those whose parent is this layer are
            ' drawn here.
            While enumEtiquettes.MoveNext()
                Dim de As DictionaryEntry = CType(enumEtiquettes.Current, DictionaryEntry)

                Dim mEtiquette As MyEtiquette = CType(de.Value, MyEtiquette)

                ' A flux label whose parent carries this layer's name is re-attached to this
                ' instance, so the identity test below matches it even when its parent was another
                ' object with the same name.
                If TypeOf mEtiquette Is MyFluxEtiquette Then
                    If mEtiquette.ParentObjet.NomCouche = Me.NomCouche Then mEtiquette.ParentObjet = Me
                End If
                Dim p As IEtiquettable = mEtiquette.ParentObjet
                If CType(p, Object) Is Me Then

                    nomBMP = mEtiquette.ID
                    ' A label's tiles are built only if at least one flux shows that label with a
                    ' non-empty macro text. Otherwise its tile set is dropped.
                    If Me.HasMacroTexteItems(mEtiquette.ID) Then
                        Me.oC.onProgressInfoText("Dessin des étiquettes :" & mEtiquette.ID)
                        'Ajout de l'étiquette à la liste des images-->
                        If Not Me.oC.ListeBMP.Contains(nomBMP) Then
                            Me.oC.ListeBMP.Add(nomBMP, New MyBMPCalque(True, mEtiquette))
                        End If
                        '<--

                        For indexImage As Integer = 1 To _nbImages
                            Me.oC.onPerformStep()
                            Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(indexImage, Me.oC.mWidth, Me.oC.mHeight)
                            Dim bmpTMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                            Me.oC.onProgressInfoText("Dessin des étiquettes :" & mEtiquette.ID & " " & indexImage.ToString)
                            'Resolution de l'image reglée dans la config
                            bmpTMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                            'Passage en mode exportation
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                            'Déclaration du graphics qui va dessiner les objets dans l'image
                            Dim _graphTMP As Graphics = Graphics.FromImage(bmpTMP)
                            _graphTMP.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)

                            'Clear le graphics pour le rendre transparent
                            _graphTMP.Clear(Global.System.Drawing.Color.Transparent)
                            ' When IsDrawOnlyIntersect is set, the Intersect mode below combines
                            ' with this clip. Otherwise the SetClip below replaces it with the
                            ' same frame.
                            _graphTMP.SetClip(Me.oC.mBackGround.GetRoundedRectPath())

                            If Me.oC.mFlux.IsDrawOnlyIntersect = True Then
                                Dim clipImage As Region = clipRegion.Clone()
                                clipImage.Intersect(Me.oC.mBackGround.GetRoundedRectPath())
                                _graphTMP.SetClip(clipImage, CombineMode.Intersect)
                                clipImage.Dispose()
                            Else
                                _graphTMP.SetClip(Me.oC.mBackGround.GetRoundedRectPath())
                            End If

                            ' VisibleClipBounds is in the translated map-pixel space. It is
                            ' converted to real coordinates, so only labels inside this tile's
                            ' clip are passed to DrawEtiquettes.
                            Dim _reelBounds As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(_graphTMP.VisibleClipBounds)
                            Me.DrawEtiquettes(_graphTMP, mEtiquette.ID, _reelBounds.ToRectangleF)


                            'Passage en mode normal
                            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                            'Libère le graphics
                            _graphTMP.Dispose()
                            'Sauvegarde l'image
                            Me.oC.SaveCalque(bmpTMP, nomBMP, indexImage - 1)
                            'Libère l'image
                            bmpTMP.Dispose()
                        Next


                    Else
                        Me.oC.ListeBMP.Remove(nomBMP)
                    End If

                End If
            End While

            'Dessin des étiquettes<--

            'Dessin des Légendes du flux-->
            nomBMP = "LEGENDES DU FLUX " & __nom
            ' Legends are drawn with no clip, so they are not cut by the background frame or the
            ' region.
            If Me.mGraphs.HasGraphs = True Then 'Legendes

                If Not Me.oC.ListeBMP.Contains(nomBMP) Then
                    Me.oC.ListeBMP.Add(nomBMP, New MyBMPCalque(False, mGraphs))
                End If

                Me.oC.onProgressInfoText("Dessin des Legendes du groupe de flux: " & __nom)
                For indexImage As Integer = 1 To _nbImages
                    Me.oC.onPerformStep()
                    Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(indexImage, Me.oC.mWidth, Me.oC.mHeight)
                    Dim bmpTMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                    Me.oC.onProgressInfoText("Dessin des Legendes du groupe de flux: " & __nom & " " & indexImage.ToString)
                    'Resolution de l'image reglée dans la config
                    bmpTMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    'Passage en mode exportation
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    'Déclaration du graphics qui va dessiner les objets dans l'image
                    Dim _graphTMP As Graphics = Graphics.FromImage(bmpTMP)
                    _graphTMP.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
                    'Clear le graphics pour le rendre transparent
                    _graphTMP.Clear(Global.System.Drawing.Color.Transparent)

                    ' The graph legend is drawn before the legend, so the legend is painted on top
                    ' where the two overlap.
                    Me.DrawGraphLegende(_graphTMP)

                    Me.DrawLegende(_graphTMP)

                    'Passage en mode normal
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    'Libère le graphics
                    _graphTMP.Dispose()
                    'Sauvegarde l'image
                    Me.oC.SaveCalque(bmpTMP, nomBMP, indexImage - 1)
                    'Libère l'image
                    bmpTMP.Dispose()

                Next

            Else
                Me.oC.ListeBMP.Remove(nomBMP)
            End If

            'Dessin des Légendes du flux<--



            'Dessin des diagrammes du flux-->
            nomBMP = "DIAGRAMMES DU FLUX " & __nom
            ' Uses the same HasGraphs test as the legends, so legends and diagrams are always
            ' present or absent together.
            If Me.mGraphs.HasGraphs = True Then 'Diagramme

                If Not Me.oC.ListeBMP.Contains(nomBMP) Then
                    Me.oC.ListeBMP.Add(nomBMP, New MyBMPCalque(True, mGraphs))
                End If

                Me.oC.onProgressInfoText("Dessin des diagrammes du groupe de flux: " & __nom)
                'Dessin des diagrammes du flux-->
                For indexImage As Integer = 1 To _nbImages
                    Me.oC.onPerformStep()
                    Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(indexImage, Me.oC.mWidth, Me.oC.mHeight)
                    Dim bmpTMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                    Me.oC.onProgressInfoText("Dessin des diagrammes du groupe de flux: " & __nom & " " & indexImage.ToString)
                    'Resolution de l'image reglée dans la config
                    bmpTMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    'Passage en mode exportation
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    'Déclaration du graphics qui va dessiner les objets dans l'image
                    Dim _graphTMP As Graphics = Graphics.FromImage(bmpTMP)
                    _graphTMP.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
                    'Clear le graphics pour le rendre transparent
                    _graphTMP.Clear(Global.System.Drawing.Color.Transparent)

                    If Me.oC.mFlux.IsDrawOnlyIntersect = True Then
                        Dim clipImage As Region = clipRegion.Clone()
                        clipImage.Intersect(Me.oC.mBackGround.GetRoundedRectPath())
                        _graphTMP.SetClip(clipImage, CombineMode.Intersect)
                        clipImage.Dispose()
                    Else
                        _graphTMP.SetClip(Me.oC.mBackGround.GetRoundedRectPath())
                    End If

                    'Draw Diagramme
                    If Me.IsDrawableZoom() Then Me.mGraphs.DrawFlux(_graphTMP)


                    'Fin Draw Diagramme
                    'Passage en mode normal
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    'Libère le graphics
                    _graphTMP.Dispose()
                    'Sauvegarde l'image
                    Me.oC.SaveCalque(bmpTMP, nomBMP, indexImage - 1)
                    'Libère l'image
                    bmpTMP.Dispose()
                Next
            Else
                Me.oC.ListeBMP.Remove(nomBMP)
            End If
            'Dessin des diagrammes du flux<--

            'Dessin de l'analyse du flux-->
            nomBMP = "ANALYSE DES FLUX " & __nom
            ' The classification legend exists only once the flux is discretized, which means
            ' mInterval has at least one class.
            If Me.mInterval.Count > 0 Then 'Si le flux est discrétisé

                If Not Me.oC.ListeBMP.Contains(nomBMP) Then
                    Me.oC.ListeBMP.Add(nomBMP, New MyBMPCalque(False, mInterval))
                End If

                Me.oC.onProgressInfoText("Dessin de la légende")
                'Dessin de l'analyse du flux-->
                For indexImage As Integer = 1 To _nbImages
                    Me.oC.onPerformStep()
                    Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(indexImage, Me.oC.mWidth, Me.oC.mHeight)
                    Dim bmpTMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                    Me.oC.onProgressInfoText("Dessin de la légende " & indexImage.ToString)
                    'Resolution de l'image reglée dans la config
                    bmpTMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    'Passage en mode exportation
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    'Déclaration du graphics qui va dessiner les objets dans l'image
                    Dim _graphTMP As Graphics = Graphics.FromImage(bmpTMP)
                    _graphTMP.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
                    'Clear le graphics pour le rendre transparent
                    _graphTMP.Clear(Global.System.Drawing.Color.Transparent)

                    If Me.IsDrawableZoom() Then
                        ' The legends get their map and layer before Draw is called.
                        Me.mInterval.mLegends.SetParent(Me.oC, Me)
                        Me.mInterval.mLegends.Draw(_graphTMP)
                        If Me.mInterval.mGraphLegend.IsAffiche = True Then 'dessin du graph legend si demander et activé
                            ' The graph legend is bound to the current classes before DrawGraph,
                            ' so it reflects the latest discretization.
                            Me.mInterval.mGraphLegend.SetGraph(Me.mInterval)
                            Me.mInterval.DrawGraph(_graphTMP)
                        End If
                    End If


                    'Passage en mode normal
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    'Libère le graphics
                    _graphTMP.Dispose()
                    'Sauvegarde l'image
                    Me.oC.SaveCalque(bmpTMP, nomBMP, indexImage - 1)
                    'Libère l'image
                    bmpTMP.Dispose()
                Next
            Else
                Me.oC.ListeBMP.Remove(nomBMP)
            End If
            'Dessin de la discrétisation<--

            'Dessin du rapport statistique du flux
            nomBMP = "RAPPORT STAT DES FLUX " & __nom
            ' One tile set holds all the statistical reports of the layer; each report is drawn
            ' into the same tile in collection order.
            If Me.mRapportStat.Count > 0 Then

                If Not Me.oC.ListeBMP.Contains(nomBMP) Then
                    ' This tile set has no owning object, unlike the others, which pass their
                    ' graph, class or label object.
                    Me.oC.ListeBMP.Add(nomBMP, New MyBMPCalque(False, Nothing))
                End If


                Me.oC.onProgressInfoText("Dessin du rapport statistique des flux :" & __nom)
                For indexImage As Integer = 1 To _nbImages
                    Me.oC.onPerformStep()
                    Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(indexImage, Me.oC.mWidth, Me.oC.mHeight)
                    Dim bmpTMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                    Me.oC.onProgressInfoText("Dessin du rapport statistique des flux :" & __nom & " " & indexImage.ToString)
                    'Resolution de l'image reglée dans la config
                    bmpTMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    'Passage en mode exportation
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    'Déclaration du graphics qui va dessiner les objets dans l'image
                    Dim _graphTMP As Graphics = Graphics.FromImage(bmpTMP)
                    _graphTMP.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
                    'Clear le graphics pour le rendre transparent
                    _graphTMP.Clear(Global.System.Drawing.Color.Transparent)

                    Dim rapportStat As MyRapportStatistique
                    Dim __IDRapportStat As String

                    For Each rapportStat In Me.mRapportStat

                        __IDRapportStat = rapportStat.ID.ToUpper
                        If Me.IsDrawableZoom() Then
                            rapportStat.Draw(_graphTMP)
                        End If

                    Next
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    'Libère le graphics
                    _graphTMP.Dispose()
                    'Sauvegarde l'image
                    Me.oC.SaveCalque(bmpTMP, nomBMP, indexImage - 1)
                    'Libère l'image
                    bmpTMP.Dispose()
                Next
            Else
                Me.oC.ListeBMP.Remove(nomBMP)
            End If


        Else
            ' An empty layer keeps no tile layers at all.
            Me.RemoveCalques()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds only the diagram tiles, with the same clipping as the diagrams in Redraw.
    ''' </summary>
    Friend Sub RedrawDiagrammes() Implements IDiscretisable.RedrawDiagrammes
        If Me.oC Is Nothing Then Exit Sub
        Me.oC.mFlux.SetParentCarte(Me.oC)
        Dim b_DrawAll As Boolean
        Dim clipRegion As Region
        If Me.oC.mFlux.IsDrawOnlyIntersect = True Then clipRegion = Me.oC.GetRegion()
        Dim __nom As String = Me.NomCouche.ToUpper
        If Me.Count > 0 Then
            b_DrawAll = True

            'Dessin des diagrammes du flux-->
            Dim nomBMP As String = "DIAGRAMMES DU FLUX " & __nom
            If Me.mGraphs.HasGraphs = True Then 'Diagramme

                If Not Me.oC.ListeBMP.Contains(nomBMP) Then
                    Me.oC.ListeBMP.Add(nomBMP, New MyBMPCalque(True, mGraphs))
                End If

                Me.oC.onProgressInfoText("Dessin des diagrammes du groupe de flux: " & __nom)
                'Dessin des diagrammes du flux-->

                Dim _nbImages As Integer = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)

                For imageCourrante As Integer = 1 To _nbImages
                    Me.oC.onPerformStep()
                    Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(imageCourrante, Me.oC.mWidth, Me.oC.mHeight)
                    Dim bmpTMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                    Me.oC.onProgressInfoText("Dessin des diagrammes du groupe de flux :" & __nom & " " & imageCourrante.ToString)
                    'Resolution de l'image reglée dans la config
                    bmpTMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    'Passage en mode exportation
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                    'Déclaration du graphics qui va dessiner les objets dans l'image
                    Dim _graphTMP As Graphics = Graphics.FromImage(bmpTMP)
                    _graphTMP.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
                    'Clear le graphics pour le rendre transparent
                    _graphTMP.Clear(Global.System.Drawing.Color.Transparent)

                    If Me.oC.mFlux.IsDrawOnlyIntersect = True Then
                        Dim clipImage As Region = clipRegion.Clone()
                        clipImage.Intersect(Me.oC.mBackGround.GetRoundedRectPath())
                        _graphTMP.SetClip(clipImage, CombineMode.Intersect)
                        clipImage.Dispose()
                    Else
                        _graphTMP.SetClip(Me.oC.mBackGround.GetRoundedRectPath())
                    End If

                    'Draw Diagramme
                    If Me.IsDrawableZoom() Then Me.mGraphs.DrawFlux(_graphTMP)


                    'Fin Draw Diagramme
                    'Passage en mode normal
                    Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    'Libère le graphics
                    _graphTMP.Dispose()
                    'Sauvegarde l'image
                    Me.oC.SaveCalque(bmpTMP, nomBMP, imageCourrante - 1)
                    'Libère l'image
                    bmpTMP.Dispose()
                Next
            Else
                Me.oC.ListeBMP.Remove(nomBMP)
                ' Without graphs, the docked legend and graph legend panels are also removed from
                ' the dock manager, not just the tile set.
                Me.oC.mDockManager.Remove(Me.mGraphs.mLegend.Calque)
                Me.oC.mDockManager.Remove(Me.mGraphs.mGraphLegend.Calque)
            End If
            'Dessin des diagrammes du flux<--

        Else
            Me.RemoveCalques()
        End If


    End Sub


    ''' <summary>
    ''' Rebuilds only the flux-line tiles. When a quadtree exists, it draws the fluxes inside each
    ''' tile's real-coordinate bounds instead of every flux.
    ''' </summary>
    Friend Sub RedrawFlux()
        If Me.oC Is Nothing Then Exit Sub
        Me.oC.mFlux.SetParentCarte(Me.oC)
        Dim clipRegion As Region
        If Me.oC.mFlux.IsDrawOnlyIntersect = True Then clipRegion = Me.oC.GetRegion()
        Dim __nom As String = Me.NomCouche.ToUpper
        If Me.Count > 0 Then
            If Not Me.oC.ListeBMP.Contains("FLUX".ToUpper & " " & __nom) Then
                Me.oC.ListeBMP.Add("FLUX".ToUpper & " " & __nom, New MyBMPCalque(True, Me))
            End If

            Dim bounds As New ArrayList
            Dim fluxs As List(Of IQuadObject)
            Dim _reelBounds As MyRectangleF
            Dim _bIm As MyRectangleF
            Dim f As MyFlu

            ' The whole map area in pixels, converted below to real coordinates to query the
            ' quadtree once for every visible flux.
            Dim clientBounds As New MyRectangleF(0, 0, Me.oC.mWidth, Me.oC.mHeight)


            Dim clientReelBounds As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(clientBounds.ToRectangleF)

            'Récuperer tous les bounds des objets et les stocker
            '------------------------------------------------------------------------
            'Si il y a un quadtree alors :
            '------------------------------------------------------------------------
            OpenPTS()
            ' Without a quadtree, every flux's points are opened and every flux is tested against
            ' every tile.
            If Not Me.mTreeQuad Is Nothing Then
                'Trouvé les flux a dessiner à l'aide du quadtree
                fluxs = Me.mTreeQuad.Query(clientReelBounds)

                'Pour chaque flux trouvé récupère et défini toutes les coordonnées nécessaires

                For imageCourante As Integer = 0 To fluxs.Count - 1

                    'Convertion d'IQuadObjet en MyFlu
                    f = CType(fluxs(imageCourante), MyFlu)
                    'Ouverture des tableau de points (Spécifique à GeoPoint)
                    f.OpenPTS()
                    'Récupération de la primitive la plus grande du flux 
                    _bIm = f.GetTriPointArray.Bounds
                    'Stockage des bounds du FLU Courrant
                    bounds.Add(_bIm)

                Next
                'Sinon
            Else
                Me.OpenPTSItems()
                fluxs = New List(Of IQuadObject)
                'Pour chaque flux de la couche
                For imageCourante As Integer = 0 To Count - 1
                    'Convertion d'IQuadObjet en MyFlu
                    f = Me.Item(imageCourante)
                    'Stockage de la reference FLU courrant
                    fluxs.Add(CType(f, IQuadObject))
                    'Récupération de la primitive la plus grande du flux 
                    _bIm = f.GetTriPointArray.Bounds
                    'Stockage des bounds du FLU Courrant
                    bounds.Add(_bIm)

                Next

            End If

            Me.oC.onProgressInfoText("Dessin du flux :" & __nom)

            'Dessin du flux-->
            Dim _nbImages As Integer = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
            For imageCourante As Integer = 1 To _nbImages
                Me.oC.onPerformStep()

                Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(imageCourante, Me.oC.mWidth, Me.oC.mHeight)

                ' The tile's bounds in real coordinates, used to query the quadtree for this tile
                ' only.
                _reelBounds = Me.oC.GetReelBoundsFromPTPBox(_bImage)
                Dim cardBMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                Me.oC.onProgressInfoText("Dessin du flux :" & __nom & " " & imageCourante.ToString)
                'Resolution de l'image reglée dans la config
                cardBMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                'Passage en mode exportation
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                'Déclaration du graphics qui va dessiner les objets dans l'image
                Dim cardGraphics As Graphics = Graphics.FromImage(cardBMP)
                'Dessin du flux dans l'image-->

                'Translation du traceur selon les bounds de l'image
                Dim mat As Matrix = Me.oC.GetTransformMatrix
                ' Append applies the tile offset after the map transform, in pixels. With Prepend
                ' the offset would be applied to the untransformed coordinates instead.
                mat.Translate(0 - _bImage.X, 0 - _bImage.Y, MatrixOrder.Append)
                cardGraphics.Transform = mat

                'Clear le graphics pour le rendre transparent
                cardGraphics.Clear(Global.System.Drawing.Color.Transparent)

                If Me.oC.mFlux.IsDrawOnlyIntersect = True Then
                    Dim clipImage As Region = clipRegion.Clone()
                    ' Because the graphics now maps real coordinates, the frame is taken as the
                    ' real-coordinate rounded rectangle, not the pixel path used by the other
                    ' parts.
                    clipImage.Intersect(Me.oC.mBackGround.GetRoundedReelRect())
                    cardGraphics.SetClip(clipImage, CombineMode.Intersect)
                    clipImage.Dispose()
                Else
                    cardGraphics.SetClip(Me.oC.mBackGround.GetRoundedReelRect())
                End If

                Dim dc As Integer


                'si il y a un quadtree
                If Not Me.mTreeQuad Is Nothing Then
                    'Trouver les flux dans la zone de l'image courrante
                    Dim _quads As List(Of IQuadObject) = Me.mTreeQuad.Query(_reelBounds)
                    'Pour tous les flux trouvés
                    For c As Integer = 0 To _quads.Count - 1
                        'Conversion en MyFlu
                        f = CType(_quads(c), MyFlu)
                        'Trouver l'indice de ce flux
                        dc = fluxs.IndexOf(_quads(c))
                        f.Draw(cardGraphics)
                    Next

                Else
                    For c As Integer = 0 To fluxs.Count - 1

                        f = CType(fluxs(c), MyFlu)

                        ' A flux is drawn into a tile only when its stored bounds intersect the
                        ' tile's real-coordinate bounds. bounds(c) matches fluxs(c) because both
                        ' lists were filled in the same order.
                        If _reelBounds.ToRectangleF.IntersectsWith(CType(bounds(c), MyRectangleF).ToRectangleF) Then
                            f.Draw(cardGraphics)
                        End If
                    Next
                End If
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                'Libère le graphics
                cardGraphics.Dispose()
                'Sauvegarde l'image
                Me.oC.SaveCalque(cardBMP, "FLUX".ToUpper & " " & __nom, imageCourante - 1)
                'Libère l'image
                cardBMP.Dispose()
            Next

        Else
            Me.RemoveCalques()
        End If
        ' The legend is redrawn after the flux tiles, and also when the layer is empty and its
        ' tile layers were removed.
        Me.oC.mFlux.RedrawLegende()
    End Sub


    ''' <summary>
    ''' Returns True at the first flux that has label ID shown with a non-empty macro text. An empty
    ''' layer, or a layer where no flux has the key ID, gives False.
    ''' </summary>
    Public Function HasMacroTexteItems(ByVal ID As String) As Boolean Implements IEtiquettable.HasMacroTexteItems
        For indexFlux As Integer = 0 To Me.List.Count - 1
            Dim mFlux As MyFlu = Me.Item(indexFlux)
            If mFlux.mEtiquettes.CleExiste(ID) = True Then
                If mFlux.mEtiquettes.Item(ID).IsAffiche = True AndAlso mFlux.mEtiquettes.Item(ID).MacroTexte <> "" Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Redraws a single label tile. nImages is the 1-based tile number, not a count, and is saved
    ''' at index nImages - 1. This requires oC to be set and ID to exist in the map's labels.
    ''' </summary>
    Friend Sub RedrawEtiquettes(ByVal ID As String, ByVal nImages As Integer) Implements IEtiquettable.RedrawEtiquettes
        Dim mEtiquette As MyEtiquette = CType(Me.oC.mEtiquettes.Item(ID), MyEtiquette)
        Dim bEx As Boolean
        Dim nomBMP As String = mEtiquette.ID
        Me.oC.onPerformStep()
        Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(nImages, Me.oC.mWidth, Me.oC.mHeight)
        bEx = False
        ' With an inset rectangle, a tile lying outside it is saved as Nothing and not drawn, so
        ' that tile is left empty.
        If Me.oC.RectangleEncart IsNot Nothing Then
            If Not _bImage.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                Me.oC.SaveCalque(Nothing, nomBMP, nImages - 1)
                bEx = True
            End If
        End If

        If Not bEx Then

            ' The triangle list and quad index of this label ID are rebuilt and stored in LTE and
            ' LQE. Any earlier entry is replaced, so each ID keeps exactly one entry.
            Dim listTableTriangle As List(Of Integer) = Me.GetTriArrayEtiquette(mEtiquette.ID)

            If Not LTE.ContainsKey(mEtiquette.ID) Then
                LTE.Add(mEtiquette.ID, listTableTriangle)
            Else
                LTE.Item(mEtiquette.ID) = listTableTriangle
            End If

            Dim li As MyQuadTripointIndex(Of IQuadObject) = Me.GetQuadEtiquette(mEtiquette.ID)
            If Not LQE.ContainsKey(mEtiquette.ID) Then
                LQE.Add(mEtiquette.ID, li)
            Else
                LQE.Item(mEtiquette.ID) = li
            End If

            Dim cardBMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
            Me.oC.onProgressInfoText("Dessin des étiquettes :" & mEtiquette.ID & " " & nImages.ToString)
            'Resolution de l'image reglée dans la config
            cardBMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
            'Passage en mode exportation
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
            'Déclaration du graphics qui va dessiner les objets dans l'image
            Dim cardGraphics As Graphics = Graphics.FromImage(cardBMP)
            cardGraphics.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
            'Clear le graphics pour le rendre transparent
            cardGraphics.Clear(Global.System.Drawing.Color.Transparent)
            ' Label tiles are clipped only to the background frame. The chosen region does not
            ' apply here, unlike the clip in Redraw.
            cardGraphics.SetClip(Me.oC.mBackGround.GetRoundedRectPath())
            Dim _reelBounds As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(cardGraphics.VisibleClipBounds)
            Me.DrawEtiquettes(cardGraphics, mEtiquette.ID, _reelBounds.ToRectangleF)
            'Libère le graphics
            cardGraphics.Dispose()
            'Passage en mode normal
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
            'Sauvegarde l'image
            Me.oC.SaveCalque(cardBMP, nomBMP, nImages - 1)
            'Libère l'image
            cardBMP.Dispose()

        End If
    End Sub


    ''' <summary>
    ''' Rebuilds every tile of label ID for this layer. Tiles outside the inset rectangle are saved
    ''' empty, and the tile set is dropped when no flux shows the label.
    ''' </summary>
    Friend Sub RedrawEtiquettes(ByVal ID As String) Implements IEtiquettable.RedrawEtiquettes
        If Me.oC Is Nothing Then Exit Sub
        Dim mEtiquette As MyEtiquette = CType(Me.oC.mEtiquettes.Item(ID), MyEtiquette)
        ' A map label is always attached to this layer before the ownership test, so it always
        ' passes that test and is drawn here.
        If TypeOf mEtiquette Is MyCarteEtiquette Then
            mEtiquette.ParentObjet = Me
        End If
        Dim p As IEtiquettable = mEtiquette.ParentObjet
        If CType(p, Object) Is Me Then
            mEtiquette.ParentObjet = Me
            Dim nomBMP As String = mEtiquette.ID
            If Me.HasMacroTexteItems(mEtiquette.ID) Then
                Me.oC.onProgressInfoText("Dessin des étiquettes :" & mEtiquette.ID)
                If Not Me.oC.ListeBMP.Contains(nomBMP) Then
                    Me.oC.ListeBMP.Add(nomBMP, New MyBMPCalque(True, mEtiquette))
                End If

                ' The label indexes are rebuilt once for all tiles, before the tile loop.
                Dim listTableTriangle As List(Of Integer) = Me.GetTriArrayEtiquette(mEtiquette.ID)

                If Not LTE.ContainsKey(mEtiquette.ID) Then
                    LTE.Add(mEtiquette.ID, listTableTriangle)
                Else
                    LTE.Item(mEtiquette.ID) = listTableTriangle
                End If


                Dim li As MyQuadTripointIndex(Of IQuadObject) = Me.GetQuadEtiquette(mEtiquette.ID)

                If Not LQE.ContainsKey(mEtiquette.ID) Then
                    LQE.Add(mEtiquette.ID, li)
                Else
                    LQE.Item(mEtiquette.ID) = li
                End If

                Dim _nbImages As Integer = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetNbImages(Me.oC.mWidth, Me.oC.mHeight)
                For imageCourante As Integer = 1 To _nbImages
                    Me.oC.onPerformStep()
                    Dim _bImage As Rectangle = Global.SELRAZO.Carte.Base.Divers.MyBMPCalques.GetBoundsImage(imageCourante, Me.oC.mWidth, Me.oC.mHeight)
                    ' bEx is reset for each tile, so the inset test is made per tile.
                    Dim bEx As Boolean = False
                    If Me.oC.RectangleEncart IsNot Nothing Then
                        If Not _bImage.IntersectsWith(Me.oC.RectangleEncart.ToRectangle) Then
                            Me.oC.SaveCalque(Nothing, nomBMP, imageCourante - 1)
                            bEx = True
                        End If
                    End If
                    If Not bEx Then

                        Dim cardBMP As New Bitmap(_bImage.Width, _bImage.Height) 'Image qui sera dessinée dans la carte
                        Me.oC.onProgressInfoText("Dessin des étiquettes :" & mEtiquette.ID & " " & imageCourante.ToString)
                        'Resolution de l'image reglée dans la config
                        cardBMP.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        'Passage en mode exportation
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        'Déclaration du graphics qui va dessiner les objets dans l'image
                        Dim cardGraphics As Graphics = Graphics.FromImage(cardBMP)
                        cardGraphics.TranslateTransform(0 - _bImage.X, 0 - _bImage.Y)
                        'Clear le graphics pour le rendre transparent
                        cardGraphics.Clear(Global.System.Drawing.Color.Transparent)
                        cardGraphics.SetClip(Me.oC.mBackGround.GetRoundedRectPath())

                        Dim _reelBounds As MyRectangleF = Me.oC.GetReelBoundsFromPTPBox(cardGraphics.VisibleClipBounds)
                        Me.DrawEtiquettes(cardGraphics, mEtiquette.ID, _reelBounds.ToRectangleF)

                        'Libère le graphics
                        cardGraphics.Dispose()
                        'Passage en mode normal
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        'Sauvegarde l'image
                        Me.oC.SaveCalque(cardBMP, nomBMP, imageCourante - 1)
                        'Libère l'image
                        cardBMP.Dispose()

                    End If
                Next
            Else
                ' When no flux shows this label, its tile set is removed. The cached entries in
                ' LTE and LQE are kept.
                Me.oC.ListeBMP.Remove(nomBMP)
            End If

        End If
    End Sub

#End Region


#End Region


End Class
End Namespace
