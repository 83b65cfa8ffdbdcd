' Rebuilds the map's reference and decoration layers (fiches, globe, meridians, parallels, frame,
' background, 3D contours) as tiled transparent bitmaps, and refreshes the north arrow, the scale
' and the image, raster, isochrone and other sub-layer collections. Each tiled redraw follows one
' pattern: make sure the layer entry exists in ListeBMP, ask MyBMPCalques for the tile count and
' bounds for mWidth by mHeight, store Nothing for tiles outside RectangleEncart, otherwise render
' into a tile bitmap and hand it to SaveCalque under a zero-based index. The shared
' CONFIG.CARTE.ModeExport flag is raised while a tile is drawn and lowered after it. Most methods
' first point mBackGround.Oc at this map. RedrawCadreAP chains into RedrawCadre, and both then
' call RedrawContours3D.
Namespace Base
    Partial Public Class MyCartes
        Inherits Couches.MyCoucheFactory
        Implements Divers.ICalque, Divers.IDrawable, Utilities.Tableaux.ITableauAble, Selrazo.Carte.Base.Divers.ICarte

        ''' <summary>
        ''' Keeps the "FICHES" layer in step with mFiches: the layer is rendered while at least one
        ''' fiche exists and dropped from ListeBMP when the list is empty, so no stale fiche image
        ''' remains.
        ''' </summary>
        Friend Sub RedrawFiches()

            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)

            Const nomCalque As String = "FICHES"

            If (Me.mFiches.Count > 0) Then
                ' The layer entry is created only once; later calls reuse it and overwrite its
                ' tiles through SaveCalque.
                If Not (Me.ListeBMP.Contains(nomCalque)) Then Me.ListeBMP.Add(nomCalque, New Divers.MyBMPCalque(False, Me.mFiches))

                'Image des fiches
                Me.onProgressInfoText("Dessin des fiches")

                ' The tile count depends only on the map size; tiles are numbered from 1 here,
                ' while SaveCalque receives i - 1.
                Dim nbImage As Integer = Divers.MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                For i As Integer = 1 To nbImage
                    ' The progress step runs for every tile, skipped ones included, so the number
                    ' of steps always equals nbImage.
                    Me.onPerformStep()
                    Dim rectImage As Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                    Dim skip As Boolean = False

                    ' With an inset rectangle set, only tiles touching it are rendered. For
                    ' example, if the inset lies wholly inside tile 1, tiles 2 to nbImage are
                    ' saved as Nothing and never drawn.
                    If Not Me.RectangleEncart Is Nothing Then
                        If Not rectImage.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                            Me.SaveCalque(Nothing, nomCalque, i - 1)
                            skip = True
                        End If
                    End If

                    If Not skip Then
                        ' The bitmap has exactly the tile's size, and its resolution comes from
                        ' the map configuration so every tile of every layer shares one DPI.
                        Dim bmp As New Drawing.Bitmap(rectImage.Width, rectImage.Height)
                        Me.onProgressInfoText("Dessin des fiches " & i.ToString)
                        bmp.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)

                        ' Shifting by the tile origin lets objects draw in whole-map coordinates:
                        ' with a tile at X = 2000, a point at map x = 2050 lands at bitmap x = 50.
                        g.TranslateTransform(-rectImage.X, -rectImage.Y)

                        ' Transparent background so that everything outside the fiches lets lower
                        ' layers show through.
                        g.Clear(Drawing.Color.Transparent)
                        For j As Integer = 0 To Me.mFiches.Count - 1
                            ' Each fiche is marked as not on the bar and as in the list before
                            ' drawing, and these flags stay set after the call; every fiche is
                            ' drawn into every rendered tile.
                            Me.mFiches(j).mIsOnBarre = False
                            Me.mFiches(j).IsInListe = True
                            Me.mFiches(j).Draw(g, True)
                        Next
                        Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()

                        ' The tile's index is zero-based: tile i is stored at position i - 1.
                        Me.SaveCalque(bmp, nomCalque, i - 1)

                        ' Disposed as soon as SaveCalque returns; this method keeps no reference
                        ' to the tile.
                        bmp.Dispose()


                    End If

                Next
            Else
                Me.ListeBMP.Remove(nomCalque)

            End If
        End Sub

        ''' <summary>
        ''' Draw callback handed to mDockManager; it renders the arrow with this map passed as the
        ''' ICarte.
        ''' </summary>
        Friend Sub DrawFlecheNord(ByVal g As Drawing.Graphics)
            Me.mFlecheNord.Draw(g, CType(Me, Divers.ICarte))
        End Sub
        ''' <summary>
        ''' Accessor callback handed to mDockManager together with DrawFlecheNord.
        ''' </summary>
        Friend Function GetFlecheNordObject() As Object
            Return Me.mFlecheNord
        End Function
        ''' <summary>
        ''' The north arrow is not tiled like the other layers; it lives in mDockManager, which owns
        ''' its drawing and placement.
        ''' </summary>
        Friend Sub RedrawFlecheNord()

            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Me.mFlecheNord.oC = CType(Me, Divers.ICarte)

            Const nomCalque As String = "FLECHE NORD"
            ' For a String, "= Nothing" in VB is true for both Nothing and "", so an arrow with no
            ' layer name has any old "FLECHE NORD" dock entry removed before the name is assigned.
            If Me.mFlecheNord.Calque = Nothing Then Me.mDockManager.Remove(nomCalque)
            Me.mFlecheNord.Calque = nomCalque
            ' A shown arrow is registered with its two callbacks, refreshed and redrawn; a hidden
            ' one is removed from the dock manager.
            If Me.mFlecheNord.IsAffiche Then
                Me.mDockManager.Add(Me.mFlecheNord, AddressOf DrawFlecheNord, AddressOf GetFlecheNordObject)
                Me.mDockManager.RefreshObject(Me.mFlecheNord.Calque, Me.mFlecheNord)
                Me.mDockManager.Redraw(Me, mFlecheNord)
            Else
                Me.mDockManager.Remove(nomCalque)

            End If


        End Sub

        ''' <summary>
        ''' The globe is rendered only when it is shown and a projection exists; otherwise its
        ''' "GLOBE" layer is removed.
        ''' </summary>
        Friend Sub RedrawGlobe()
            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)

            Const nomCalque As String = "GLOBE"

            If Me.mGlobe.IsAffiche And Not Me.Projection Is Nothing Then
                If Not (Me.ListeBMP.Contains(nomCalque)) Then
                    Me.ListeBMP.Add(nomCalque, New Divers.MyBMPCalque(False, Me.mGlobe))
                    ' The order position is set only when the entry is first created, so later
                    ' redraws never move the globe in the layer order.
                    Me.ListeBMP.InsertOrder(1, nomCalque)
                End If


                'Image des globes
                Me.onProgressInfoText("Dessin des globes")
                Dim nbImage As Integer = Divers.MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                For i As Integer = 1 To nbImage
                    Me.onPerformStep()
                    Dim rectImage As Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                    Dim skip As Boolean = False

                    If Not Me.RectangleEncart Is Nothing Then
                        If Not rectImage.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                            Me.SaveCalque(Nothing, nomCalque, i - 1)
                            skip = True
                        End If
                    End If

                    If Not skip Then
                        Dim bmp As New Drawing.Bitmap(rectImage.Width, rectImage.Height)
                        Me.onProgressInfoText("Dessin des globes " & i.ToString)
                        bmp.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                        g.TranslateTransform(-rectImage.X, -rectImage.Y)

                        g.Clear(Drawing.Color.Transparent)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        ' Any exception from the globe drawing is swallowed; the tile is still
                        ' saved with whatever was drawn before the failure, possibly blank.
                        Try
                            Me.mGlobe.Draw(g, Me)
                        Catch ex As Exception
                        End Try

                        Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()

                        Me.SaveCalque(bmp, nomCalque, i - 1)

                        bmp.Dispose()

                    End If

                Next


            Else
                Me.ListeBMP.Remove(nomCalque)
            End If
        End Sub
        ''' <summary>
        ''' Same tiled pattern as RedrawGlobe for the "MERIDIENS" layer, gated on the meridians
        ''' being shown and a projection existing.
        ''' </summary>
        Friend Sub RedrawMeridiens()
            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Const nomCalque As String = "MERIDIENS"

            If Me.mMeridiens.IsAffiche And Not Me.Projection Is Nothing Then
                If Not (Me.ListeBMP.Contains(nomCalque)) Then
                    Me.ListeBMP.Add(nomCalque, New Divers.MyBMPCalque(False, Me.mMeridiens))
                End If

                'Image des Meridiens
                Me.onProgressInfoText("Dessin des méridiens")
                Dim nbImage As Integer = Divers.MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                For i As Integer = 1 To nbImage
                    Me.onPerformStep()
                    Dim rectImage As Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                    Dim skip As Boolean = False

                    If Not Me.RectangleEncart Is Nothing Then
                        If Not rectImage.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                            Me.SaveCalque(Nothing, nomCalque, i - 1)
                            skip = True
                        End If
                    End If


                    If Not skip Then
                        Dim bmp As New Drawing.Bitmap(rectImage.Width, rectImage.Height)
                        Me.onProgressInfoText("Dessin des méridiens " & i.ToString)
                        bmp.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                        g.TranslateTransform(-rectImage.X, -rectImage.Y)

                        g.Clear(Drawing.Color.Transparent)
                        Try
                            ' The meridians' extent is copied from the parallels' Min and Max on
                            ' each tile, inside the Try, so a failure there also leaves a cleared
                            ' tile.
                            Me.mMeridiens.mMinParallele = Me.mParalleles.Min
                            Me.mMeridiens.mMaxParallele = Me.mParalleles.Max
                            Me.mMeridiens.Draw(g, Me)
                        Catch ex As Exception
                        End Try
                        Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()

                        Me.SaveCalque(bmp, nomCalque, i - 1)

                        bmp.Dispose()

                    End If

                Next


            Else
                Me.ListeBMP.Remove(nomCalque)
            End If
        End Sub

        ''' <summary>
        ''' Same tiled pattern for the "PARALLELES" layer; meridians and parallels take their bounds
        ''' from each other.
        ''' </summary>
        Friend Sub RedrawParalleles()
            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)

            Const nomCalque As String = "PARALLELES"

            If Me.mParalleles.IsAffiche And Not Me.Projection Is Nothing Then
                If Not (Me.ListeBMP.Contains(nomCalque)) Then
                    Me.ListeBMP.Add(nomCalque, New Divers.MyBMPCalque(False, Me.mParalleles))
                End If

                'Image des parallèles
                Me.onProgressInfoText("Dessin des parallèles")
                Dim nbImage As Integer = Divers.MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                For i As Integer = 1 To nbImage
                    Me.onPerformStep()
                    Dim rectImage As Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                    Dim skip As Boolean = False

                    If Not Me.RectangleEncart Is Nothing Then
                        If Not rectImage.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                            Me.SaveCalque(Nothing, nomCalque, i - 1)
                            skip = True
                        End If
                    End If


                    If Not skip Then
                        Dim bmp As New Drawing.Bitmap(rectImage.Width, rectImage.Height)
                        Me.onProgressInfoText("Dessin des parallèles " & i.ToString)
                        bmp.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                        g.TranslateTransform(-rectImage.X, -rectImage.Y)

                        g.Clear(Drawing.Color.Transparent)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Try
                            ' The latitude range of the parallels is taken from the meridians' Min
                            ' and Max before each tile is drawn.
                            Me.mParalleles.mMinLatitude = Me.mMeridiens.Min
                            Me.mParalleles.mMaxLatitude = Me.mMeridiens.Max
                            Me.mParalleles.Draw(g, Me)
                        Catch ex As Exception
                        End Try
                        Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()

                        Me.SaveCalque(bmp, nomCalque, i - 1)

                        bmp.Dispose()
                    End If
                Next


            Else
                Me.ListeBMP.Remove(nomCalque)
            End If
        End Sub
        ''' <summary>
        ''' Draw callback handed to mDockManager for the scale bar.
        ''' </summary>
        Friend Sub DrawEchelle(ByVal g As Drawing.Graphics)
            Me.mEchelle.Draw(g)
        End Sub
        ''' <summary>
        ''' Accessor callback handed to mDockManager together with DrawEchelle.
        ''' </summary>
        Friend Function GetEchelleObject() As Object
            Return Me.mEchelle
        End Function

        ''' <summary>
        ''' Mirrors RedrawFlecheNord for the scale bar under the dock entry "ECHELLE".
        ''' </summary>
        Friend Sub RedrawEchelle()

            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Me.mEchelle.oC = CType(Me, Divers.ICarte)

            Const nomCalque As String = "ECHELLE"
            ' As with the arrow, an empty or Nothing layer name triggers removal of any earlier
            ' "ECHELLE" dock entry before the name is set.
            If Me.mEchelle.Calque = Nothing Then Me.mDockManager.Remove(nomCalque)
            Me.mEchelle.Calque = nomCalque
            If Me.mEchelle.IsAffiche Then
                Me.mDockManager.Add(Me.mEchelle, AddressOf DrawEchelle, AddressOf GetEchelleObject)
                Me.mDockManager.RefreshObject(Me.mEchelle.Calque, Me.mEchelle)
                Me.mDockManager.Redraw(Me, mEchelle)
            Else
                Me.mDockManager.Remove(nomCalque)

            End If


        End Sub

        ''' <summary>
        ''' Renders the full background through mBackGround.Draw into the "CADRE" layer, then
        ''' rebuilds the frame layer and the 3D contours. RedrawCadre itself ends with
        ''' RedrawContours3D, so one call here renders the contours twice.
        ''' </summary>
        Friend Sub RedrawCadreAP() Implements Divers.ICarte.RedrawCadreAP

            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Dim nbImage As Integer

            Const nomCalque As String = "CADRE"
            ' Unlike the optional layers, "CADRE" is never removed here; it is rendered on every
            ' call.
            If Not (Me.ListeBMP.Contains(nomCalque)) Then
                Me.ListeBMP.Add(nomCalque, New Divers.MyBMPCalque(False, Me.mBackGround))
            End If
            Me.onProgressInfoText("Dessin du cadre")


            'Images du cadre et de l'arrière plan
            nbImage = Divers.MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            For i As Integer = 1 To nbImage
                Me.onPerformStep()
                Dim rectImage As Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                Dim skip As Boolean = False

                If Not Me.RectangleEncart Is Nothing Then
                    If Not rectImage.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, nomCalque, i - 1)
                        skip = True
                    End If
                End If

                If Not skip Then
                    Dim bmp As New Drawing.Bitmap(rectImage.Width, rectImage.Height)

                    Me.onProgressInfoText("Dessin du cadre " & i.ToString)
                    bmp.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Config.Déclarations.CONFIG.CARTE.ModeExport = True

                    Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                    g.TranslateTransform(-rectImage.X, -rectImage.Y)

                    g.Clear(Drawing.Color.Transparent)
                    ' Draw paints the complete background, whereas RedrawCadre uses DrawCadre for
                    ' its own layer.
                    Me.mBackGround.Draw(g)
                    Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    g.Dispose()

                    Me.SaveCalque(bmp, nomCalque, i - 1)

                    bmp.Dispose()
                End If

            Next

            Me.RedrawCadre()
            Me.RedrawContours3D()
        End Sub

        ''' <summary>
        ''' Renders mBackGround.DrawCadre into the "CADRE ET ARRIERE-PLAN" layer with the same
        ''' tiling and inset skipping, then refreshes the 3D contours.
        ''' </summary>
        Friend Sub RedrawCadre()
            'Au 1er plan
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Dim nbImage As Integer

            Const nomCalque As String = "CADRE ET ARRIERE-PLAN"
            If Not (Me.ListeBMP.Contains(nomCalque)) Then
                Me.ListeBMP.Add(nomCalque, New Divers.MyBMPCalque(False, Me.mBackGround))
            End If
            Me.onProgressInfoText("Dessin de l'arrière plan")

            'Image pour l'arrière plan
            nbImage = Divers.MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
            For i As Integer = 1 To nbImage
                Me.onPerformStep()
                Dim rectImage As Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                Dim skip As Boolean = False

                If Not Me.RectangleEncart Is Nothing Then
                    If Not rectImage.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, nomCalque, i - 1)
                        skip = True
                    End If
                End If


                If Not skip Then
                    Dim bmp As New Drawing.Bitmap(rectImage.Width, rectImage.Height)
                    Me.onProgressInfoText("Dessin de l'arrière plan " & i.ToString)
                    bmp.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                    Config.Déclarations.CONFIG.CARTE.ModeExport = True

                    Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                    g.TranslateTransform(-rectImage.X, -rectImage.Y)

                    g.Clear(Drawing.Color.Transparent)
                    Me.mBackGround.DrawCadre(g)
                    Config.Déclarations.CONFIG.CARTE.ModeExport = False
                    g.Dispose()

                    Me.SaveCalque(bmp, nomCalque, i - 1)

                    bmp.Dispose()
                End If

            Next

            ' Called last so the contour layer matches the frame just drawn.
            Me.RedrawContours3D()
        End Sub

        ''' <summary>
        ''' Gives the image collection this map as parent, then lets each image redraw itself;
        ''' mBackGround.Oc is not set here.
        ''' </summary>
        Public Sub RedrawImage()
            Me.mImages.SetParentCarte(Me)
            For Each img As Couches.Images.MyImage In Me.mImages
                img.Redraw()
            Next
        End Sub

        ''' <summary>
        ''' Layer names returned to the base factory; callers must match them exactly, including the
        ''' trailing space in the histogram name.
        ''' </summary>
        Public Overrides Function GetCalqueLegendeAnalyse() As String
            Return "LEGENDES DES CLASSES"
        End Function

        Public Overrides Function GetCalqueLegendeAnalyseHisto() As String
            Return "LEGENDES DES CLASSES HISTO "
        End Function

        Public Overrides Function GetCalqueLegendeDiagramme() As String
            Return "LEGENDES DES DIAGRAMMES"
        End Function

        Public Overrides Function GetCalqueLegendeDiagrammeGraph() As String
            Return "LEGENDES DES DIAGRAMMES GRAPH"
        End Function

        ''' <summary>
        ''' Hands the OpenStreetMap layer this map as parent and lets it redraw; the overload below
        ''' passes a tile type to its Redraw.
        ''' </summary>
        Friend Sub RedrawOpenRaster()
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Me.mOpenRaster.SetParentCarte(Me)
            Me.mOpenRaster.Redraw()
        End Sub
        Friend Sub RedrawOpenRaster(ByVal T As Couches.Rasters.MyOpenStreetMap.TileTypeEnum)
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Me.mOpenRaster.SetParentCarte(Me)
            Me.mOpenRaster.Redraw(T)
        End Sub

        ''' <summary>
        ''' Walks the raster groups keyed by name: each non-empty group redraws under its
        ''' upper-cased key, and each empty group has its "RASTERS " layer removed.
        ''' </summary>
        Friend Sub RedrawRasters() Implements Divers.ICarte.RedrawRasters
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Me.mRasters.SetParentCarte(Me)

            Dim Region As Drawing.Region = Nothing
            If Me.mRasters.IsDrawOnlyIntersect Then Region = Me.GetRegion()

            Dim e As IDictionaryEnumerator = Me.mRasters.GetEnumerator()
            Dim y As DictionaryEntry
            Dim r As Couches.Rasters.MyRasters
            Dim K As String
            Do While e.MoveNext
                y = CType(e.Current, DictionaryEntry)
                r = CType(y.Value, Couches.Rasters.MyRasters)
                ' Upper-casing makes layer names consistent, for example key "Relief" gives the
                ' layer "RASTERS RELIEF".
                K = CType(y.Key, String).ToUpper
                If r.Count > 0 Then
                    r.Redraw(K)
                Else
                    Me.ListeBMP.Remove("RASTERS " & K)
                End If
            Loop
            If Region IsNot Nothing Then Region.Dispose()
        End Sub

        ''' <summary>
        ''' Contours depend on the zone interior layer: with no "INTERIEUR DES ZONES" entry in
        ''' ListeBMP the method returns without touching "CONTOURS 3D".
        ''' </summary>
        Friend Sub RedrawContours3D()
            If Me.ListeBMP.Item("INTERIEUR DES ZONES") Is Nothing Then Exit Sub

            Const nomCalque As String = "CONTOURS 3D"

            ' The layer is rendered only when the map holds at least one item and the background
            ' has its 3D effect on; otherwise any existing contour layer is removed.
            If Me.Count > 0 And Me.mBackGround.Is3DEffect Then
                If Not (Me.ListeBMP.Contains(nomCalque)) Then
                    ' Unlike the other layers, this entry is built with True and no source object.
                    Me.ListeBMP.Add(nomCalque, New Divers.MyBMPCalque(True, Nothing))
                End If


                'Image du 3D
                Me.onProgressInfoText("Dessin des contours")

                Dim nbImage As Integer = Divers.MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                For i As Integer = 1 To nbImage
                    Me.onPerformStep()
                    Dim rectImage As Drawing.Rectangle = Divers.MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)
                    Dim skip As Boolean = False

                    If Not Me.RectangleEncart Is Nothing Then
                        If Not rectImage.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                            Me.SaveCalque(Nothing, nomCalque, i - 1)
                            skip = True
                        End If
                    End If

                    If Not skip Then
                        Dim bmp As New Drawing.Bitmap(rectImage.Width, rectImage.Height)
                        Me.onProgressInfoText("Dessin des contours " & i.ToString)
                        bmp.SetResolution(Config.Déclarations.CONFIG.CARTE.ImageResolution, Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
                        g.TranslateTransform(-rectImage.X, -rectImage.Y)
                        g.Clear(Drawing.Color.Transparent)
                        ' Only the 3D effect of the background is drawn into the contour tiles.
                        Me.mBackGround.DrawEffet3D(g)
                        Config.Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()

                        Me.SaveCalque(bmp, nomCalque, i - 1)

                        bmp.Dispose()
                    End If

                Next

            Else
                Me.ListeBMP.Remove(nomCalque)
            End If
        End Sub

        ''' <summary>
        ''' Hands the 3D map layer this map as parent and lets it redraw itself.
        ''' </summary>
        Friend Sub RedrawCarte3D()
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Me.mCarte3D.SetParentCarte(Me)
            Me.mCarte3D.Redraw()
        End Sub

        ''' <summary>
        ''' Same delegation for the grid layer.
        ''' </summary>
        Friend Sub RedrawCarroyage()
            Me.mBackGround.Oc = CType(Me, Divers.ICarte)
            Me.mCarroyage.SetParentCarte(Me)
            Me.mCarroyage.Redraw()
        End Sub

        ''' <summary>
        ''' Redraws every isochrone through the ID overload, which looks each one up again in
        ''' mIsochrone.
        ''' </summary>
        Public Sub RedrawIsochrone()
            Me.mIsochrone.SetParentCarte(Me)
            For Each I As Couches.Isochrones.MyIsochrone In Me.mIsochrone
                RedrawIsochrone(I.ID)
            Next
        End Sub
        ''' <summary>
        ''' An ID with no matching isochrone is ignored; otherwise the isochrone gets this map as
        ''' parent before redrawing.
        ''' </summary>
        Public Sub RedrawIsochrone(ByVal ID As String)
            Dim iso As Couches.Isochrones.MyIsochrone = Me.mIsochrone(ID)
            If Not iso Is Nothing Then
                iso.SetParentCarte(Me)
                iso.Redraw()
            End If

        End Sub

    End Class
End Namespace
