' Redraws the map's own layers (zone interiors, 3D contour effect, symbols, contours, and the
' raster, tile-map, 3D, grid and isochrone sub-layers) and keeps its class and diagram legends
' registered with mDockManager. The bitmap-based layers share one pattern: the map pixel area
' (mWidth x mHeight) is split into tiles by MyBMPCalques, each tile is drawn into its own Bitmap
' and stored with SaveCalque under the layer name at a zero-based slot. Tiles outside
' RectangleEncart get a Nothing slot instead of being drawn. Zone geometry is gathered once per
' redraw, optionally filtered through mTreeQuad, reused for every tile and disposed at the end.
' RedrawInterieur and RedrawSymboles finish by calling RedrawContours3D, which needs the interior
' layer to exist.
Imports System.Drawing
Imports System.Xml.XPath
Imports SELRAZO.Utilities
Imports System.Drawing.Drawing2D
Imports System.Runtime.Serialization

Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Graph
Imports SELRAZO.Config
Imports SELRAZO.Geocodage
Imports SELRAZO.Stat
Imports SELRAZO.Utilities.Arrays
Imports SELRAZO.Carte.Base.Projections
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Couches.Isochrones
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Couches.Contours
Imports SELRAZO.Parseur.KMLDeclarations
Imports SELRAZO.Parseur.GeoProjections
Imports System.IO
Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Carte.Couches.Carte3D
Imports System.Web
Imports SELRAZO.Utilities.Tableaux




Namespace Base


    Partial Public Class MyCartes
        Inherits CollectionBase
        Implements ICloneable, IDisposable
        Implements ISerializable
        Implements SELRAZO.Carte.Base.Divers.ICalque
        Implements SELRAZO.Carte.Base.Divers.IDiscretisable
        Implements SELRAZO.Carte.Base.Divers.IAttributable
        Implements SELRAZO.Carte.Base.Divers.ILegendable
        Implements SELRAZO.Carte.Base.Divers.IEtiquettable
        Implements SELRAZO.Carte.Base.Divers.IDrawable
        Implements SELRAZO.Carte.Base.Divers.IRapportable
        Implements SELRAZO.Carte.Base.Divers.IRequetable
        Implements ITableauAble
        Implements ICarte

        '****************************************
        'la carte n'a pas de variable, elle est strucuturée comme une collection de cartes
        'page en créant un collectionBase, il est possible de futurs modifications
        'apportable aux cartes contenu dans la collection

        '****************************************


        <NonSerialized()> <NonSerialisable()> Public Const Calque_CONTOURS3D As String = "CONTOURS 3D"
        ''' <summary>
        ''' Layer names are the keys used in ListeBMP and mDockManager, so the same string must be
        ''' used to add, save and remove a layer; RedrawContours3D looks up Calque_INTERIEUR by this
        ''' key.
        ''' </summary>
        <NonSerialized()> <NonSerialisable()> Public Const Calque_INTERIEUR As String = "INTERIEUR DES ZONES"
        <NonSerialized()> <NonSerialisable()> Public Const Calque_SYMBOLE As String = "SYMBOLES"
        <NonSerialized()> <NonSerialisable()> Public Const Calque_CONTOURS As String = "CONTOURS DES ZONES"
        <NonSerialized()> <NonSerialisable()> Public Const Calque_DIAGRAMMES As String = "DIAGRAMMES"
        <NonSerialized()> <NonSerialisable()> Public Const Calque_LEGENDESDIAGRAMMES As String = "LEGENDES DES DIAGRAMMES"
        <NonSerialized()> <NonSerialisable()> Public Const Calque_LEGENDES As String = "LEGENDES DES CLASSES"

        ''' <summary>
        ''' Rebuilds the two class legends (the class list and its histogram) when the map has zones
        ''' and at least one class, and otherwise removes both from the dock manager.
        ''' </summary>
        Friend Sub RedrawLegende()


            Dim CalqueLegendeClasse As String = Calque_LEGENDES
            ' The trailing space is part of the key, so removal only matches an entry registered
            ' with exactly this string.
            Dim CalqueGraphHisto As String = "LEGENDES DES CLASSES HISTO "


            If Count > 0 AndAlso mInterval.Count > 0 Then
                ' In VB a String compared with = Nothing is true for both Nothing and "", so a
                ' legend with no layer name yet first clears any stale dock entries under these
                ' names before it is re-added.
                If mInterval.mLegends.Calque = Nothing Then
                    mDockManager.Remove(CalqueLegendeClasse)
                    mDockManager.Remove(CalqueGraphHisto)
                End If

                mInterval.mLegends.Calque = CalqueLegendeClasse
                mInterval.mGraphLegend.Calque = CalqueGraphHisto
                mDockManager.Add(mInterval.mLegends, AddressOf DrawLegende, AddressOf GetCalqueLegendeObject)
                mDockManager.Add(mInterval.mGraphLegend, AddressOf DrawLegendeHisto, AddressOf GetCalqueLegendeObject)

                ' `And` evaluates both sides. When both legends share the same docked anchor, only
                ' the class legend is redrawn explicitly here; otherwise each one is redrawn on
                ' its own.
                If mInterval.mLegends.Ancre = mInterval.mGraphLegend.Ancre And
                        mInterval.mLegends.Ancre <> AncreEnum.Flottant Then
                    mDockManager.Redraw(Me, mInterval.mLegends)
                Else
                    mDockManager.Redraw(Me, mInterval.mLegends)
                    mDockManager.Redraw(Me, mInterval.mGraphLegend)
                End If

            Else
                mDockManager.Remove(CalqueLegendeClasse)
                mDockManager.Remove(CalqueGraphHisto)
            End If


        End Sub
        ''' <summary>
        ''' Interface entry point that only forwards to the Friend method.
        ''' </summary>
        Private Sub ILegendable_RedrawLegende() Implements ILegendable.RedrawLegende
            RedrawLegende()
        End Sub

        ''' <summary>
        ''' Same flow as RedrawLegende but for the diagram legends, with the graph collection
        ''' attached to this map before any test is made.
        ''' </summary>
        Friend Sub RedrawLegendeDiagrammes()

            mGraphs.SetParentCarte(Me, Me)

            Dim CalqueLegendeDiagramme As String = Calque_LEGENDESDIAGRAMMES
            Dim CalqueDiagramme As String = "LEGENDES DES DIAGRAMMES GRAPH"

            ' Legends are kept only when there are diagrams and zones. Otherwise the diagram
            ' bitmap layer is dropped as well as both dock entries.
            If mGraphs.HasGraphs AndAlso Count > 0 Then
                If mGraphs.mLegend.Calque = Nothing Then
                    mDockManager.Remove(CalqueLegendeDiagramme)
                    mDockManager.Remove(CalqueDiagramme)
                End If
                mGraphs.mLegend.Calque = CalqueLegendeDiagramme
                mGraphs.mGraphLegend.Calque = CalqueDiagramme
                ' Legend content is rebuilt after the layer names are set and before the legends
                ' are handed to the dock manager with their draw callbacks.
                mGraphs.ReinitialisationLegende()

                mDockManager.Add(mGraphs.mLegend, AddressOf DrawLegendeDiagramme, AddressOf GetCalqueLegendeDiagrammeObject)
                mDockManager.Add(mGraphs.mGraphLegend, AddressOf DrawLegendeDiagrammeGraph, AddressOf GetCalqueLegendeDiagrammeObject)

                If mGraphs.mLegend.Ancre = mGraphs.mGraphLegend.Ancre And
                        mGraphs.mLegend.Ancre <> AncreEnum.Flottant Then
                    mDockManager.Redraw(Me, mGraphs.mLegend)
                Else
                    mDockManager.Redraw(Me, mGraphs.mLegend)
                    mDockManager.Redraw(Me, mGraphs.mGraphLegend)
                End If

            Else
                Me.ListeBMP.Remove(Calque_DIAGRAMMES)
                mDockManager.Remove(CalqueLegendeDiagramme)
                mDockManager.Remove(CalqueDiagramme)

            End If
        End Sub
        Private Sub ILegendable_RedrawLegendeDiagrammes() Implements ILegendable.RedrawLegendeDiagrammes
            RedrawLegendeDiagrammes()
        End Sub

        ''' <summary>
        ''' Attaches the background and the tile-map layer to this map before redrawing. The
        ''' overload below passes a specific tile type.
        ''' </summary>
        Friend Sub RedrawOpenRaster()
            mBackGround.Oc = Me

            mOpenRaster.SetParentCarte(Me)
            mOpenRaster.Redraw()

        End Sub

        Friend Sub RedrawOpenRaster(ByVal T As MyOpenStreetMap.TileTypeEnum)
            mBackGround.Oc = Me

            mOpenRaster.SetParentCarte(Me)
            mOpenRaster.Redraw(T)

        End Sub

        ''' <summary>
        ''' Each raster group is stored under a key; its layer name is "RASTERS " plus the
        ''' upper-cased key. A group with items is redrawn with the upper-cased key, while an empty
        ''' group has its bitmap layer removed.
        ''' </summary>
        Friend Sub RedrawRasters()
            mBackGround.Oc = Me
            mRasters.SetParentCarte(Me)

            Dim scalque, ss As String
            Dim Raster As MyRasters
            Dim c As DictionaryEntry

            Dim mask As Region = Nothing
            If mRasters.IsDrawOnlyIntersect Then mask = GetRegion()

            For Each c In mRasters
                Raster = c.Value
                ss = CStr(c.Key).ToUpper
                scalque = "RASTERS " & ss
                If (Raster.Count > 0) Then
                    Raster.Redraw(ss)
                Else
                    Me.ListeBMP.Remove(scalque)
                End If
            Next
            If Not mask Is Nothing Then mask.Dispose()

        End Sub
        Private Sub ICarte_RedrawRasters() Implements ICarte.RedrawRasters
            RedrawRasters()
        End Sub

        ''' <summary>
        ''' Draws the 3D relief effect of the background as a tiled layer. It exits at once if the
        ''' interior layer is absent from ListeBMP, which is why the interior and symbol redraws
        ''' call it last.
        ''' </summary>
        Friend Sub RedrawContours3D()

            If ListeBMP.Item(Calque_INTERIEUR) Is Nothing Then
                Exit Sub
            End If

            Dim scalque As String = Calque_CONTOURS3D
            ' `And` evaluates both operands. With no zones or no 3D effect the layer is removed
            ' instead.
            If Count > 0 And mBackGround.Is3DEffect Then
                If Not ListeBMP.Contains(scalque) Then ListeBMP.Add(scalque, New MyBMPCalque(True, Nothing))

                onProgressInfoText("Dessin des contours")
                ' Tiles are numbered 1..n but stored at slot i-1. With n = 4, tile 1 goes to slot
                ' 0 and tile 4 to slot 3.
                Dim n As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                For i As Integer = 1 To n
                    onPerformStep()
                    Dim mRect As Rectangle = MyBMPCalques.GetBoundsImage(i, Me.mWidth, Me.mHeight)

                    Dim SkipDraw As Boolean = False
                    ' A tile that does not touch the inset rectangle gets an empty slot, so the
                    ' slot count still matches the tile count.
                    If Not RectangleEncart Is Nothing AndAlso Not mRect.IntersectsWith(RectangleEncart.ToRectangle) Then
                        SaveCalque(Nothing, scalque, i - 1)
                        SkipDraw = True
                    End If

                    If Not SkipDraw Then
                        Dim Bmp As New Bitmap(mRect.Width, mRect.Height)
                        onProgressInfoText("Dessin des contours " & i.ToString)
                        Bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        ' Sets the global export flag for everything drawn afterwards; nothing in
                        ' this code resets it.
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As System.Drawing.Graphics = Graphics.FromImage(Bmp)
                        ' Shifting by the tile origin lets drawing use whole-map pixel
                        ' coordinates. For a tile at X=1000, Y=0, a point at (1200, 50) lands at
                        ' (200, 50) in the tile bitmap.
                        g.TranslateTransform(0 - mRect.X, 0 - mRect.Y)
                        g.Clear(Color.Transparent)
                        mBackGround.DrawEffet3D(g)

                        g.Dispose()

                        SaveCalque(Bmp, scalque, i - 1)
                        Bmp.Dispose()
                    End If
                Next
            Else
                Me.ListeBMP.Remove(scalque)
            End If


        End Sub
        Friend Sub RedrawCarte3D()
            mBackGround.Oc = Me
            mCarte3D.SetParentCarte(Me)
            mCarte3D.Redraw()

        End Sub

        Friend Sub RedrawCarroyage()
            mBackGround.Oc = Me
            mCarroyage.SetParentCarte(Me)
            mCarroyage.Redraw()

        End Sub

        ''' <summary>
        ''' Attaches the isochrone collection to this map, then redraws each isochrone through the
        ''' ID overload.
        ''' </summary>
        Public Sub RedrawIsochrone()
            mIsochrone.SetParentCarte(Me)
            For Each Iso As MyIsochrone In mIsochrone
                RedrawIsochrone(Iso.ID)
            Next
        End Sub

        Public Sub RedrawIsochrone(ByVal ID As String)
            Dim Iso As MyIsochrone
            ' An ID not found in the collection yields Nothing and is silently skipped.
            Iso = mIsochrone(ID)
            If Not Iso Is Nothing Then
                Iso.SetParentCarte(Me)
                Iso.Redraw()
            End If

        End Sub

        ''' <summary>
        ''' Draws the fill of every zone as a tiled layer, keeping holes unpainted while still
        ''' filling zones that sit inside a hole. It then refreshes the icons and the 3D contours.
        ''' </summary>
        Friend Sub RedrawInterieur()
            mBackGround.Oc = Me
            Dim scalque As String = Calque_INTERIEUR
            If Count > 0 Then
                If Not ListeBMP.Contains(scalque) Then ListeBMP.Add(scalque, New MyBMPCalque(True, Me))

                Dim bb As New ArrayList
                Dim listPath As New ArrayList
                Dim listExcludePath As New ArrayList
                Dim myPoly As IQuadObject
                Dim myCarte As MyCarte

                Dim imax As Integer
                Dim i As Integer
                Dim b As New MyRectangleF(0, 0, mWidth, mHeight)
                ' br is the whole visible pixel area converted back to map coordinates; it serves
                ' as the quadtree query box.
                Dim br As MyRectangleF = GetReelBoundsFromPTPBox(b.ToRectangleF)

                OpenPTS()

                Dim ll As List(Of IQuadObject)


                ' bb, listPath and listExcludePath are parallel to ll. Entry k holds the bounds,
                ' fill paths and hole paths of ll(k), built once and reused for every tile.
                If Not Me.mTreeQuad Is Nothing Then
                    ll = mTreeQuad.Query(br)
                    For i = 0 To ll.Count - 1
                        myPoly = ll.Item(i)
                        myCarte = myPoly
                        myCarte.OpenPTS()
                        Dim bbb As MyRectangleF = myCarte.mPts.GetBounds()
                        bb.Add(bbb)
                        listPath.Add(myCarte.GetPath)
                        listExcludePath.Add(myCarte.GetExcludePath)
                    Next
                Else
                    ' Without a quadtree every zone is taken, in collection order.
                    ll = New List(Of IQuadObject)
                    For i = 0 To Count - 1
                        myCarte = Me.Item(i)
                        ll.Add(myCarte)
                        Dim bbb As MyRectangleF = myCarte.mPts.GetBounds
                        bb.Add(bbb)
                        listPath.Add(myCarte.GetPath)
                        listExcludePath.Add(myCarte.GetExcludePath)
                    Next
                End If


                onProgressInfoText("Dessin de l'intérieur des zones")
                ' The tile loop below mirrors RedrawContours3D: same numbering, the same skipping
                ' of tiles outside the inset, and slot i-1.
                imax = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i = 1 To imax
                    onPerformStep()
                    Dim mRect As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    Dim mReelBounds As MyRectangleF = GetReelBoundsFromPTPBox(mRect)

                    Dim SkipDraw As Boolean = False
                    If Not RectangleEncart Is Nothing AndAlso Not mRect.IntersectsWith(RectangleEncart.ToRectangle) Then
                        SaveCalque(Nothing, scalque, i - 1)
                        SkipDraw = True
                    End If

                    If Not SkipDraw Then
                        Dim Bmp As New Bitmap(mRect.Width, mRect.Height)
                        onProgressInfoText("Dessin de l'intérieur des zones " & i.ToString)
                        Bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As System.Drawing.Graphics = Graphics.FromImage(Bmp)


                        Dim state As GraphicsState = g.Save

                        ' The map's own world-to-pixel matrix is applied first. The tile offset is
                        ' appended so that it acts after it, in pixel space.
                        Dim m As Drawing2D.Matrix = Me.GetTransformMatrix
                        m.Translate(0 - mRect.X, 0 - mRect.Y, MatrixOrder.Append)
                        g.Transform = m
                        g.Clear(Color.Transparent)


                        ' Fills are clipped to the background's rounded rectangle.
                        g.SetClip(mBackGround.GetRoundedReelRect)

                        ' reg gathers the hole paths of the zones touching this tile, then has
                        ' zones cut back out of it. Excluding it from the clip leaves holes
                        ' unpainted but keeps zones nested inside a hole.
                        Dim reg As New Region
                        reg.MakeEmpty()
                        Dim cc As Integer = 0
                        Dim cc2 As Integer = 0

                        For ii = 0 To ll.Count - 1
                            If mRect.IntersectsWith(CType(bb.Item(ii), MyRectangleF).ToRectangle) Then
                                Dim paths() As GraphicsPath = listExcludePath.Item(ii)
                                For Each ppaths In paths
                                    Dim path As GraphicsPath = ppaths
                                    reg.Union(path)
                                    cc += 1
                                    For jj = 0 To ll.Count - 1
                                    Dim ppath() As GraphicsPath = listPath.Item(jj)
                                    If ppath Is Nothing Then Continue For
                                    For iii = 0 To ppath.Length - 1
                                        Dim pppath As GraphicsPath = ppath(iii)
                                        Dim bbb1 As RectangleF = pppath.GetBounds
                                        Dim bbb2 As RectangleF = path.GetBounds

                                        ' A zone path is cut back out of the hole region only when
                                        ' the hole's bounding box fully contains the zone's
                                        ' bounding box with positive area. With a hole bounded by
                                        ' (0,0,100,100) and a zone at (20,20,10,10) the zone stays
                                        ' drawable, while a zone at (90,90,20,20) stays clipped.
                                        If bbb2.Contains(bbb1) Then
                                            Dim Inter As RectangleF = bbb2
                                            Inter.Intersect(bbb1)
                                            If Inter.Width > 0 And Inter.Height > 0 Then
                                                If Inter.Width = bbb1.Width And Inter.Height = bbb1.Height Then
                                                    Dim res As Boolean = False
                                                    res = True
                                                    If res Then
                                                        cc2 += 1
                                                        reg.Exclude(ppath(iii))
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                    Next
                                Next

                            End If
                        Next
                        ' A failure while excluding the region is ignored and the tile is drawn
                        ' without the hole mask.
                        Try
                            g.ExcludeClip(reg)
                        Catch ex As Exception
                        End Try
                        reg.Dispose()

                        ' Pushes the map's value label to the class legend before zones are drawn.
                        If mInterval.Count > 0 Then mInterval.mLegends.LabelValeur = LabelValeur

                        ' With a quadtree, only zones found in this tile's map-coordinate bounds
                        ' are drawn. Their position in ll gives the index of their cached paths in
                        ' listPath.
                        If Not Me.mTreeQuad Is Nothing Then
                            Dim llVisible As List(Of IQuadObject)
                            llVisible = mTreeQuad.Query(mReelBounds)
                            For iii = 0 To llVisible.Count - 1
                                myCarte = CType(llVisible.Item(iii), MyCarte)
                                Dim idx As Integer = ll.IndexOf(llVisible.Item(iii))
                                myCarte.DrawInterieur(g, listPath.Item(idx))
                            Next
                        Else
                            For iii = 0 To ll.Count - 1
                                myCarte = CType(ll.Item(iii), MyCarte)
                                If mRect.IntersectsWith(CType(bb.Item(iii), MyRectangleF).ToRectangle) Then
                                    myCarte.DrawInterieur(g, listPath.Item(iii))
                                End If
                            Next
                        End If

                        ' The saved graphics state is restored before disposal, and the tile is
                        ' stored even when no zone touched it.
                        g.Restore(state)
                        g.Dispose()
                        SaveCalque(Bmp, scalque, i - 1)
                        Bmp.Dispose()
                    End If

                Next

                ' Disposes every cached fill and hole path and empties the parallel lists from the
                ' end, so that RemoveAt does not shift entries still to be visited.
                For iiii = ll.Count - 1 To 0 Step -1
                    Dim p1 As GraphicsPath() = listPath.Item(iiii)
                    If Not p1 Is Nothing Then
                        For iii = 0 To p1.Length - 1
                            p1(iii).Dispose()
                        Next
                    End If
                    Dim p2 As GraphicsPath() = CType(listExcludePath.Item(iiii), GraphicsPath())
                    If Not p2 Is Nothing Then
                        For iii = 0 To p2.Length - 1
                            p2(iii).Dispose()
                        Next
                    End If

                    listPath.RemoveAt(iiii)
                    listExcludePath.RemoveAt(iiii)
                    bb.RemoveAt(iiii)
                Next

            Else
                Me.ListeBMP.Remove(scalque)
            End If

            ' Runs whether or not the layer was built. When it was removed, RedrawContours3D
            ' returns early if the interior key is no longer in ListeBMP.
            RedrawInterieurIcones()
            RedrawContours3D()
        End Sub

        ''' <summary>
        ''' Draws the bullet symbols of the zones as a tiled layer, only when HasSymboles reports at
        ''' least one, then refreshes icons and 3D contours like RedrawInterieur.
        ''' </summary>
        Friend Sub RedrawSymboles()
            mBackGround.Oc = Me
            Dim scalque As String = Calque_SYMBOLE
            If HasSymboles() And Count > 0 Then
                If Not ListeBMP.Contains(scalque) Then ListeBMP.Add(scalque, New MyBMPCalque(True, Me))

                ' Bounds are gathered once for every zone. No quadtree filtering is done here, and
                ' each tile tests every zone.
                Dim bb As New ArrayList
                For ii = 0 To Count - 1
                    Dim poly As MyCarte = Me.Item(ii)
                    Dim bbb As MyRectangleF = poly.mPts.GetBounds()
                    bb.Add(bbb)
                Next

                onProgressInfoText("Dessin des symboles des zones")
                Dim imax As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i As Integer = 1 To imax

                    onPerformStep()
                    Dim mRect As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    Dim SkipDraw As Boolean = False
                    If Not RectangleEncart Is Nothing AndAlso Not mRect.IntersectsWith(RectangleEncart.ToRectangle) Then
                        SaveCalque(Nothing, scalque, i - 1)
                        SkipDraw = True
                    End If

                    If Not SkipDraw Then
                        Dim Bmp As New Bitmap(mRect.Width, mRect.Height)
                        onProgressInfoText("Dessin des symboles des zones " & i.ToString)
                        Bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As System.Drawing.Graphics = Graphics.FromImage(Bmp)
                        ' Only the tile offset is applied, not the map transform matrix used for
                        ' fills and contours.
                        g.TranslateTransform(0 - mRect.X, 0 - mRect.Y)


                        g.Clear(Color.Transparent)

                        ' Symbols are clipped to the background's rounded rectangle path, whereas
                        ' fills use GetRoundedReelRect.
                        g.SetClip(mBackGround.GetRoundedRectPath)

                        If mInterval.Count > 0 Then mInterval.mLegends.LabelValeur = LabelValeur


                        For ii = 0 To Count - 1
                            Dim myPoly As MyCarte = Me.Item(ii)
                            If mRect.IntersectsWith(CType(bb.Item(ii), MyRectangleF).ToRectangle) Then myPoly.DrawSymbole(g)
                        Next
                        g.Dispose()
                        SaveCalque(Bmp, scalque, i - 1)
                        Bmp.Dispose()

                    End If
                Next

            Else
                Me.ListeBMP.Remove(scalque)
            End If
            RedrawInterieurIcones()
            RedrawContours3D()
        End Sub

        ''' <summary>
        ''' Draws zone outlines as a tiled layer. It uses the same gathering, tile loop and cleanup
        ''' as RedrawInterieur, but with no clip and no hole region.
        ''' </summary>
        Friend Sub RedrawContours()
            mBackGround.Oc = Me
            Dim scalque As String = Calque_CONTOURS

            If Count > 0 Then
                If Not ListeBMP.Contains(scalque) Then ListeBMP.Add(scalque, New MyBMPCalque(True, Me))

                Dim bb As New ArrayList
                Dim listPath As New ArrayList
                Dim ll As List(Of IQuadObject)
                Dim myPoly As IQuadObject
                Dim imax As Integer
                Dim i As Integer
                Dim b As New MyRectangleF(0, 0, mWidth, mHeight)
                Dim br As MyRectangleF = GetReelBoundsFromPTPBox(b.ToRectangleF)

                OpenPTS()


                If Not Me.mTreeQuad Is Nothing Then
                    ll = mTreeQuad.Query(br)
                    For i = 0 To ll.Count - 1
                        Dim myCarte As MyCarte = CType(ll.Item(i), MyCarte)
                        myCarte.OpenPTS()
                        Dim bbb As MyRectangleF = myCarte.mPts.GetBounds()
                        bb.Add(bbb)
                        ' Each zone supplies a single path array that already combines its outline
                        ' and hole paths for the pixel rectangle b.
                        listPath.Add(myCarte.GetPathAndExcludePath(b))
                    Next
                Else
                    ll = New List(Of IQuadObject)
                    For i = 0 To Count - 1
                        Dim myCarte As MyCarte = Me.Item(i)
                        ll.Add(myCarte)
                        Dim bbb As MyRectangleF = myCarte.mPts.GetBounds
                        bb.Add(bbb)
                        listPath.Add(myCarte.GetPathAndExcludePath(b))
                    Next
                End If

                onProgressInfoText("Dessin des contours")
                imax = MyBMPCalques.GetNbImages(mWidth, mHeight)

                For i = 1 To imax
                    onPerformStep()
                    Dim mRect As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    Dim mReelBounds As MyRectangleF = GetReelBoundsFromPTPBox(mRect)

                    Dim SkipDraw As Boolean = False
                    If Not RectangleEncart Is Nothing AndAlso Not mRect.IntersectsWith(RectangleEncart.ToRectangle) Then
                        SaveCalque(Nothing, scalque, i - 1)
                        SkipDraw = True
                    End If

                    If Not SkipDraw Then
                        Dim Bmp As New Bitmap(mRect.Width, mRect.Height)
                        onProgressInfoText("Dessin des contours " & i.ToString)
                        Bmp.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As System.Drawing.Graphics = Graphics.FromImage(Bmp)
                        ' Same transform order as the interior fills: map matrix first, then the
                        ' appended tile offset.
                        Dim m As Drawing2D.Matrix = Me.GetTransformMatrix
                        m.Translate(0 - mRect.X, 0 - mRect.Y, MatrixOrder.Append)
                        g.Transform = m

                        g.Clear(Color.Transparent)


                        ' Zones found in the tile's map bounds are matched to their cached paths
                        ' through their position in ll.
                        If Not Me.mTreeQuad Is Nothing Then
                            Dim llVisible As List(Of IQuadObject)
                            llVisible = mTreeQuad.Query(mReelBounds)
                            For iii = 0 To llVisible.Count - 1
                                Dim myCarte As MyCarte = CType(llVisible.Item(iii), MyCarte)
                                Dim idx As Integer = ll.IndexOf(llVisible.Item(iii))
                                myCarte.DrawContour(g, listPath.Item(idx))
                            Next
                        Else
                            For iii = 0 To ll.Count - 1
                                myPoly = ll.Item(iii)
                                If mRect.IntersectsWith(CType(bb.Item(iii), MyRectangleF).ToRectangle) Then
                                    CType(myPoly, MyCarte).DrawContour(g, listPath.Item(iii))
                                End If
                            Next
                        End If
                        g.Dispose()
                        SaveCalque(Bmp, scalque, i - 1)
                        Bmp.Dispose()

                    End If

                Next
                ' Releases the cached outline paths and empties the lists from the end.
                For iiii = ll.Count - 1 To 0 Step -1
                    Dim p1 As GraphicsPath() = listPath.Item(iiii)
                    For ii = 0 To p1.Length - 1
                        p1(ii).Dispose()
                    Next
                    listPath.RemoveAt(iiii)
                    bb.RemoveAt(iiii)
                Next


            Else
                Me.ListeBMP.Remove(scalque)
            End If

        End Sub


        ''' <summary>
        ''' Returns True only for the bullet schema type when at least one zone has a bullet schema
        ''' set. An empty collection or any other schema type returns False.
        ''' </summary>
        Public Function HasSymboles() As Boolean
            If Me.mTypeDeSchema = TypeDeSchemaEnum.Puces Then
                For i As Integer = 0 To List.Count - 1
                    Dim myCarte As MyCarte = Item(i)
                    If Not myCarte.mPuceSchema Is Nothing Then Return True
                Next
            End If
            Return False
        End Function

        ''' <summary>
        ''' Returns True as soon as one zone has a label with this ID that is shown and has macro
        ''' text, and returns False for an empty collection.
        ''' </summary>
        Public Function HasMacroTexteItems(ByVal ID As String) As Boolean Implements IEtiquettable.HasMacroTexteItems
            For i As Integer = 0 To List.Count - 1
                Dim myCarte As MyCarte = Item(i)
                If myCarte.mEtiquettes.CleExiste(ID) Then
                    If myCarte.mEtiquettes.Item(ID).IsAffiche Then
                        ' In VB a Nothing string equals "", so a missing macro text counts as
                        ' empty.
                        If myCarte.mEtiquettes.Item(ID).MacroTexte <> "" Then

                            Return True
                        End If
                    End If
                End If
            Next
            Return False
        End Function

    End Class
End Namespace
