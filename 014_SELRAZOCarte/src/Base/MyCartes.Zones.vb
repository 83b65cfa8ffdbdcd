' Rebuilds the zone layers of a map collection as tiled bitmaps stored by name in ListeBMP: zone
' interiors, outlines, point symbols and icons. Each redraw makes sure its layer exists, then
' splits the view into tiles with MyBMPCalques.GetNbImages/GetBoundsImage. A tile outside
' RectangleEncart is saved as Nothing; every other tile is drawn on a transparent bitmap and saved
' with SaveCalque. The interior and outline redraws pick candidate zones through TreeQuadIndex
' when one exists. While mTranslateDeplacement is set, they copy the previous layer shifted by
' that offset and only redraw the strips it leaves uncovered. ReDrawIA runs the interior and
' outline redraws first, then labels, diagrams and, unless only movable parts are wanted, the
' legends.
#Region "Imports"

Imports Selrazo.Utilities
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Divers
Imports Selrazo.Carte.Symboles
Imports Selrazo.Parseur.GeoProjections
Imports System.Drawing.Drawing2D
Imports Selrazo.Carte.Exports
Imports Selrazo.Config.Déclarations
Imports Selrazo.Utilities.MyNumberFormats
Imports Selrazo.Data
Imports Selrazo.Graph
Imports Selrazo.Windows.Forms

#End Region

Namespace Base
    Partial Public Class MyCartes
        'Cartes es une collection de Cartes MyCarte

        Inherits MyCoucheFactory
        Implements ICarte

#Region "Methodes"

#Region "Divers"

#Region "ReDraw"

        ''' <summary>
        ''' Rebuilds the "INTERIEUR DES ZONES" layer. It first gathers every candidate zone's
        ''' bounds, paths, excluded paths and Row into parallel lists. It then draws all tiles into
        ''' the bmps list and saves them in a second pass. During a translation each tile is
        ''' composed from the layer's previous tiles, so saving a tile before the others are drawn
        ''' would overwrite content they still read.
        ''' </summary>
        Friend Sub RedrawInterieur()

            ' Points the shared background back at this collection before its GetRoundedReelRect
            ' is used as the clip in the tile loop.
            mBackGround.Oc = Me

            Dim BMPName As String
            BMPName = "INTERIEUR DES ZONES"

            ' With no zones the layer is removed rather than drawn, but the icon and 3D contour
            ' layers are still refreshed at the end.
            If Me.Count > 0 Then

                If Not Me.ListeBMP.Contains(BMPName) Then
                    ' The layer is created once with the collection's opacity and then reused,
                    ' which the shifted redraw depends on because it reads the previous tiles back
                    ' from it.
                    Me.ListeBMP.Add(BMPName, New MyBMPCalque(True, Me, mOpacite))
                End If

                ' mRectangles, mPaths, mExcludedPaths and mRows stay index-aligned with
                ' ListQuadObjet, and mRows lets a zone found by a later per-tile query be located
                ' in the other three.
                Dim mRectangles As New List(Of MyRectangleF)
                Dim mPaths As New List(Of GraphicsPath())
                Dim mExcludedPaths As New List(Of GraphicsPath())
                Dim mRows As New List(Of Integer)

                mRectangles = New List(Of MyRectangleF)
                mPaths = New List(Of GraphicsPath())
                mExcludedPaths = New List(Of GraphicsPath())


                ' Opens the collection's point data before each zone's own OpenPTS is checked
                ' below.
                Me.OpenPTS()

                Dim ListQuadObjet As List(Of IQuadObject)

                ' With a spatial index, only zones whose real-world bounds meet the visible area
                ' are kept; while panning, only those meeting the newly exposed strips are kept.
                If Not Me.TreeQuadIndex Is Nothing Then
                    If Me.mTranslateDeplacement Is Nothing Then
                        Dim screenrect As New MyRectangleF(0, 0, mWidth, mHeight)
                        Dim ReelRectangle As MyRectangleF = GetReelBoundsFromPTPBox(screenrect.ToRectangleF)
                        ListQuadObjet = Me.TreeQuadIndex.Query(ReelRectangle)
                    Else
                        ' Worked example with width 800, height 600 and translation (100, -50):
                        ' RectangleMove = (0, 0, 100, 600), the left strip, and RectangleComplet =
                        ' (100, 550, 700, 50), the bottom strip beside it. Together they cover
                        ' what the shifted old image (x 100..900, y -50..550) leaves empty. A Y of
                        ' exactly 0 takes the Else branch and gives a zero-height strip.
                        Dim RectangleComplet As MyRectangleF
                        Dim RectangleMove As MyRectangleF
                        If Me.mTranslateDeplacement.X > 0 Then
                            RectangleMove = New MyRectangleF(0, 0, Me.mTranslateDeplacement.X, Me.mHeight)
                            If Me.mTranslateDeplacement.Y > 0 Then
                                RectangleComplet = New MyRectangleF(Me.mTranslateDeplacement.X, 0, Me.mWidth - Me.mTranslateDeplacement.X, Me.mTranslateDeplacement.Y)
                            Else
                                RectangleComplet = New MyRectangleF(Me.mTranslateDeplacement.X, Me.mHeight + Me.mTranslateDeplacement.Y, Me.mWidth - Me.mTranslateDeplacement.X, -Me.mTranslateDeplacement.Y)
                            End If
                        Else
                            RectangleMove = New MyRectangleF(Me.mWidth + Me.mTranslateDeplacement.X, 0, -Me.mTranslateDeplacement.X, Me.mHeight)
                            If Me.mTranslateDeplacement.Y > 0 Then
                                RectangleComplet = New MyRectangleF(0, 0, Me.mWidth + Me.mTranslateDeplacement.X, Me.mTranslateDeplacement.Y)
                            Else
                                RectangleComplet = New MyRectangleF(0, Me.mHeight + Me.mTranslateDeplacement.Y, Me.mWidth + Me.mTranslateDeplacement.X, -Me.mTranslateDeplacement.Y)
                            End If
                        End If

                        ' Both strips are in screen pixels and are converted to real-world
                        ' rectangles, because the index is queried in map coordinates.
                        Dim ReelRectangleMove As MyRectangleF = GetReelBoundsFromPTPBox(RectangleMove.ToRectangleF)
                        Dim ReelRectangleComplet As MyRectangleF = GetReelBoundsFromPTPBox(RectangleComplet.ToRectangleF)

                        ListQuadObjet = Me.TreeQuadIndex.Query(ReelRectangleMove)
                        Dim ListQuadObjetComplet As List(Of IQuadObject) = Me.TreeQuadIndex.Query(ReelRectangleComplet)
                        ' Merges the two query results so that a zone touching both strips appears
                        ' once, which keeps the parallel lists one entry per zone.
                        For Idx As Integer = 0 To ListQuadObjetComplet.Count - 1
                            If Not ListQuadObjet.Contains(ListQuadObjetComplet(Idx)) Then ListQuadObjet.Add(ListQuadObjetComplet(Idx))
                        Next
                    End If
                    For Idx As Integer = 0 To ListQuadObjet.Count - 1
                        ' Index entries are cast to MyCarte, so the index must hold only zones of
                        ' this collection, or the cast throws.
                        Dim mCarte As MyCarte = CType(ListQuadObjet.Item(Idx), MyCarte)
                        If Not mCarte.IsOpenPTS Then mCarte.OpenPTS()
                        mRectangles.Add(mCarte.Bounds)
                        mPaths.Add(mCarte.GetPath)
                        mExcludedPaths.Add(mCarte.GetExcludePath)
                        mRows.Add(mCarte.Row)
                    Next
                Else
                    ' Without an index, every zone is a candidate in collection order, and the
                    ' per-tile bounds test further down does the filtering.
                    ListQuadObjet = New List(Of IQuadObject)

                    For Index As Integer = 0 To Me.Count - 1
                        Dim Cartes As MyCarte = CType(Me.Item(Index), MyCarte)
                        ListQuadObjet.Add(CType(Cartes, IQuadObject))

                        If Not Cartes.IsOpenPTS Then Cartes.OpenPTS()
                        mRectangles.Add(Cartes.Bounds)
                        mPaths.Add(Cartes.GetPath)
                        mExcludedPaths.Add(Cartes.GetExcludePath)
                        mRows.Add(Cartes.Row)
                    Next
                End If

                onProgressInfoText("Dessin de l'intérieur des zones")

                ' RectangleDraw is the screen area already covered by the shifted previous image.
                ' It is only assigned while translating and is only read under the same condition.
                Dim RectangleDraw As MyRectangleF
                If Not mTranslateDeplacement Is Nothing Then
                    RectangleDraw = New MyRectangleF(mTranslateDeplacement.X, mTranslateDeplacement.Y, CType(mWidth, Single), CType(mHeight, Single))
                End If

                ' Tile indices run from 1 to NbImages, while SaveCalque and MyBMPCalque.Draw take
                ' the zero-based index, hence the Index - 1 used throughout.
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

                Dim bmps As New List(Of Bitmap)

                For Index As Integer = 1 To NbImages
                    onPerformStep()

                    Dim mBounds As Rectangle = MyBMPCalques.GetBoundsImage(Index, Me.mWidth, Me.mHeight)

                    Dim ReelBounds As MyRectangleF = GetReelBoundsFromPTPBox(mBounds)
                    Dim SkipImage As Boolean = False
                    ' A tile outside the inset rectangle is stored as Nothing and gets no entry in
                    ' bmps. The second pass repeats this same test to stay aligned.
                    If Not Me.RectangleEncart Is Nothing AndAlso Not mBounds.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, BMPName, Index - 1)
                        SkipImage = True
                    End If

                    If Not SkipImage Then

                        Dim imginter As New Bitmap(mBounds.Width, mBounds.Height)
                        onProgressInfoText("Dessin de l'intérieur des zones " & Index.ToString)

                        imginter.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        ' Sets the global export flag before drawing, for every tile of every
                        ' layer redrawn here.
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim G As Graphics = Graphics.FromImage(imginter)

                        G.Clear(Color.Transparent)

                        ' Copies each old tile that, once shifted by the translation, overlaps
                        ' this tile. It is drawn at the translation minus this tile's origin; for
                        ' example, with translation (100, -50) and this tile at (256, 0), the
                        ' offset passed is (-156, -50).
                        If Not Me.mTranslateDeplacement Is Nothing Then
                            For Index2 As Integer = 1 To NbImages
                                If RectangleDraw.IntersectWith(mBounds) Then
                                    Dim mBoundsMove As Rectangle = MyBMPCalques.GetBoundsImage(Index2, Me.mWidth, Me.mHeight)
                                    mBoundsMove.Offset(CType(Me.mTranslateDeplacement.X, Integer), CType(Me.mTranslateDeplacement.Y, Integer))
                                    If mBoundsMove.IntersectsWith(mBounds) Then
                                        CType(Me.ListeBMP(BMPName), MyBMPCalque).Draw(G, Index2 - 1, CType(Me.mTranslateDeplacement.X - mBounds.X, Integer), CType(Me.mTranslateDeplacement.Y - mBounds.Y, Integer))
                                    End If
                                End If
                            Next
                        End If

                        ' When the shifted old image covers the whole tile, the copy is the
                        ' complete result and no zone is redrawn into it.
                        Dim DessineBase As Boolean = True
                        If Not Me.TranslateDeplacement Is Nothing Then
                            If RectangleDraw.Contains(mBounds) Then
                                DessineBase = False
                            End If
                        End If

                        If DessineBase Then
                            Dim tmp As GraphicsState = G.Save
                            ' The map-to-screen matrix gets a translation by minus the tile origin
                            ' appended, so screen coordinates land inside this tile's bitmap.
                            Dim mMatrix As Matrix = GetTransformMatrix()
                            mMatrix.Translate(-mBounds.X, -mBounds.Y, MatrixOrder.Append)
                            G.Transform = mMatrix

                            G.SetClip(Me.mBackGround.GetRoundedReelRect)

                            ' Pushes the current value label into the legends before zones draw,
                            ' and only when intervals exist.
                            If Me.Intervals.Count > 0 Then Me.Intervals.mLegends.LabelValeur = Me.LabelValeur

                            ' Per-tile index queries are used only when not translating. Otherwise
                            ' the screen-wide candidate list is walked, with a bounds test per
                            ' zone.
                            If Not Me.TreeQuadIndex Is Nothing And Me.mTranslateDeplacement Is Nothing Then
                                Dim ListQuadObjetImage As List(Of IQuadObject) = Me.TreeQuadIndex.Query(ReelBounds)
                                For Index2 As Integer = 0 To ListQuadObjetImage.Count - 1
                                    Dim mCarte As MyCarte = CType(ListQuadObjetImage(Index2), MyCarte)
                                    ' Zones whose interior style is named "Vierge" draw nothing on
                                    ' this layer.
                                    If Not CType(mCarte.Back.Interieur, MyXMLObjectFactory).Nom = "Vierge" Then
                                        ' This assumes Row values are distinct and that each zone
                                        ' found for this tile was also found by the screen-wide
                                        ' query. Otherwise IndexOf yields -1 and the list access
                                        ' throws.
                                        Dim IndexNum As Integer = mRows.IndexOf(mCarte.Row)
                                        ' The clip state is saved per zone so that the holes
                                        ' excluded for one zone do not remove area from the next
                                        ' one.
                                        Dim tmp4 As GraphicsState = G.Save
                                        Dim Region As Drawing2D.GraphicsPath() = mExcludedPaths(IndexNum)
                                        For Index3 As Integer = 0 To Region.Length - 1
                                            Dim PathGraph As Drawing2D.GraphicsPath = Region(Index3)
                                            ' Each excluded path becomes a clip exclusion, so the
                                            ' interior fill leaves those holes transparent.
                                            Dim Reg As New System.Drawing.Region(Region(Index3))
                                            G.ExcludeClip(Reg)
                                            Reg.Dispose()
                                        Next
                                        mCarte.DrawInterieur(G, mPaths(IndexNum))
                                        G.Restore(tmp4)
                                    End If
                                Next
                            Else
                                ' The area filled by the shifted copy is excluded from the clip,
                                ' so zones only paint the exposed strips.
                                If Not mTranslateDeplacement Is Nothing Then
                                    G.ExcludeClip(RectangleDraw.ToRectangle)
                                End If
                                For Index2 As Integer = 0 To ListQuadObjet.Count - 1
                                    Dim tmp4 As GraphicsState = G.Save
                                    ' In this branch the exclusions are applied before the style
                                    ' and bounds test, and the state is restored in every case.
                                    Dim Region As Drawing2D.GraphicsPath() = mExcludedPaths(Index2)
                                    For Index3 As Integer = 0 To Region.Length - 1
                                        Dim PathGraph As Drawing2D.GraphicsPath = Region(Index3)
                                        Dim Reg As New System.Drawing.Region(Region(Index3))
                                        G.ExcludeClip(Reg)
                                        Reg.Dispose()
                                    Next
                                    Dim mCarte As MyCarte = CType(ListQuadObjet(Index2), MyCarte)
                                    ' The test is made in real-world coordinates: the tile's real
                                    ' bounds against the zone's stored bounds.
                                    If Not CType(mCarte.Back.Interieur, MyXMLObjectFactory).Nom = "Vierge" AndAlso ReelBounds.IntersectWith(mRectangles.Item(Index2)) Then
                                        mCarte.DrawInterieur(G, mPaths.Item(Index2))
                                    End If
                                    G.Restore(tmp4)
                                Next
                            End If
                            G.Restore(tmp)
                        End If
                        G.Dispose()
                        bmps.Add(imginter)
                    End If
                Next

                ' Second pass that repeats the same skip test, so tmpi advances through bmps in
                ' the order the bitmaps were added. Each bitmap is disposed once it is saved.
                Dim tmpi As Integer = 0
                For Index As Integer = 1 To NbImages
                    Dim mBounds As Rectangle = MyBMPCalques.GetBoundsImage(Index, Me.mWidth, Me.mHeight)
                    Dim ReelBounds As MyRectangleF = GetReelBoundsFromPTPBox(mBounds)
                    Dim SkipImage As Boolean = False
                    If Not Me.RectangleEncart Is Nothing AndAlso Not mBounds.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, BMPName, Index - 1)
                        SkipImage = True
                    End If
                    If Not SkipImage Then
                        Me.SaveCalque(bmps(tmpi), BMPName, Index - 1)
                        bmps(tmpi).Dispose()
                        tmpi += 1
                    End If
                Next

                ' Walks backwards so that RemoveAt keeps the remaining indices valid while each
                ' zone's path arrays are disposed. Null arrays are tolerated here.
                For IndexObjet As Integer = ListQuadObjet.Count - 1 To 0 Step -1
                    Dim Paths As GraphicsPath() = mPaths.Item(IndexObjet)
                    If Not Paths Is Nothing Then
                        For Index2 As Integer = 0 To Paths.Length - 1
                            Paths(Index2).Dispose()
                        Next
                    End If
                    Dim ExcludedPath As GraphicsPath() = mExcludedPaths.Item(IndexObjet)
                    If Not ExcludedPath Is Nothing Then
                        For Index2 As Integer = 0 To ExcludedPath.Length - 1
                            ExcludedPath(Index2).Dispose()
                        Next
                    End If
                    mPaths.RemoveAt(IndexObjet)
                    mExcludedPaths.RemoveAt(IndexObjet)
                    mRectangles.RemoveAt(IndexObjet)
                Next
            Else
                Me.ListeBMP.Remove(BMPName)
            End If

            ' Interior redraws are always followed by icon and 3D contour refreshes, whether or
            ' not there were zones.
            Me.RedrawInterieurIcones()
            Me.RedrawContours3D()

        End Sub

        ''' <summary>
        ''' Rebuilds the "SYMBOLES" layer when the collection has symbols. Each tile gets only a
        ''' shift to its origin, not GetTransformMatrix, and is saved as soon as it is drawn. No
        ''' translated copy of the previous tiles is made.
        ''' </summary>
        Friend Sub RedrawSymboles()

            mBackGround.Oc = Me

            Dim BMPName As String
            BMPName = "SYMBOLES"

            ' The operator is And, so HasSymboles runs even when the collection is empty; an empty
            ' collection still leads to the layer being removed.
            If Me.HasSymboles And Me.Count > 0 Then

                If Not Me.ListeBMP.Contains(BMPName) Then
                    ' Unlike the interior and outline layers, this layer is created without the
                    ' opacity argument.
                    Me.ListeBMP.Add(BMPName, New MyBMPCalque(True, Me))
                End If

                Dim screenrect As New MyRectangleF(0, 0, mWidth, mHeight)
                Dim ReelRectangle As MyRectangleF = GetReelBoundsFromPTPBox(screenrect.ToRectangleF)

                ' The bounds come from each zone's point set and stay index-aligned with Me.Item
                ' for the loop below.
                Dim mRectangles As New ArrayList

                For Index As Integer = 0 To Me.Count - 1
                    Dim Cartes As MyCarte = CType(Me.Item(Index), MyCarte)
                    Dim Bounds As MyRectangleF = Cartes.mPts.GetBounds
                    mRectangles.Add(Bounds)
                Next

                onProgressInfoText("Dessin des symboles des zones")

                Dim NbImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

                For Index As Integer = 1 To NbImages
                    onPerformStep()

                    Dim mBounds As Rectangle = MyBMPCalques.GetBoundsImage(Index, Me.mWidth, Me.mHeight)

                    Dim SkipImage As Boolean = False

                    If Not Me.RectangleEncart Is Nothing AndAlso Not mBounds.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, BMPName, Index - 1)
                        SkipImage = True
                    End If

                    If Not SkipImage Then

                        Dim imginter As New Bitmap(mBounds.Width, mBounds.Height)

                        onProgressInfoText("Dessin des symboles des zones " & Index.ToString)

                        imginter.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(imginter)

                        g.TranslateTransform(-mBounds.X, -mBounds.Y)

                        g.Clear(Color.Transparent)

                        If Me.Intervals.Count > 0 Then Me.Intervals.mLegends.LabelValeur = Me.LabelValeur

                        For Index2 As Integer = 0 To Me.Count - 1
                            Dim Cartes As MyCarte = CType(Me.Item(Index2), MyCarte)
                            ' The test is against the whole screen rectangle and is the same for
                            ' every tile, so each tile asks every visible zone to draw and the
                            ' bitmap edges crop the rest.
                            If ReelRectangle.IntersectWith(CType(mRectangles(Index2), MyRectangleF)) Then
                                Cartes.DrawSymbole(g)
                            End If
                        Next
                        g.Dispose()
                        SaveCalque(imginter, BMPName, Index - 1)
                        imginter.Dispose()

                    End If

                Next
            Else
                Me.ListeBMP.Remove(BMPName)
            End If

            ' Like the interior redraw, this is followed by the icon and 3D contour refreshes.
            Me.RedrawInterieurIcones()
            Me.RedrawContours3D()

        End Sub

        ''' <summary>
        ''' Rebuilds the "CONTOURS DES ZONES" layer on the same two-pass tile scheme as the
        ''' interior. It uses each zone's Bord style and has no excluded paths. Zone outlines are
        ''' drawn even on tiles fully covered by the shifted copy, with clipping limiting them to
        ''' the exposed area.
        ''' </summary>
        Friend Sub RedrawContours()

            mBackGround.Oc = Me

            Dim BMPName As String
            BMPName = "CONTOURS DES ZONES"

            If Me.Count > 0 Then

                If Not Me.ListeBMP.Contains(BMPName) Then
                    Me.ListeBMP.Add(BMPName, New MyBMPCalque(True, Me, mOpacite))
                End If

                Dim mRectangles As New List(Of MyRectangleF)
                Dim mPaths As New List(Of GraphicsPath())
                Dim mRows As New List(Of Integer)

                mRectangles = New List(Of MyRectangleF)

                mPaths = New List(Of GraphicsPath())

                OpenPTS()

                Dim ListQuadObjet As List(Of IQuadObject)

                ' Selects candidates exactly as the interior redraw does, including the
                ' exposed-strip queries while translating.
                If Not Me.TreeQuadIndex Is Nothing Then
                    ' Envoie la requête
                    If Me.mTranslateDeplacement Is Nothing Then
                        Dim screenrect As New MyRectangleF(0, 0, mWidth, mHeight)
                        Dim ReelRectangle As MyRectangleF = GetReelBoundsFromPTPBox(screenrect.ToRectangleF)
                        ListQuadObjet = Me.TreeQuadIndex.Query(ReelRectangle)
                    Else
                        Dim RectangleComplet As MyRectangleF
                        Dim RectangleMove As MyRectangleF
                        If Me.mTranslateDeplacement.X > 0 Then
                            RectangleMove = New MyRectangleF(0, 0, Me.mTranslateDeplacement.X, Me.mHeight)
                            If Me.mTranslateDeplacement.Y > 0 Then
                                RectangleComplet = New MyRectangleF(Me.mTranslateDeplacement.X, 0, Me.mWidth - Me.mTranslateDeplacement.X, Me.mTranslateDeplacement.Y)
                            Else
                                RectangleComplet = New MyRectangleF(Me.mTranslateDeplacement.X, Me.mHeight + Me.mTranslateDeplacement.Y, Me.mWidth - Me.mTranslateDeplacement.X, -Me.mTranslateDeplacement.Y)
                            End If
                        Else
                            RectangleMove = New MyRectangleF(Me.mWidth + Me.mTranslateDeplacement.X, 0, -Me.mTranslateDeplacement.X, Me.mHeight)
                            If Me.mTranslateDeplacement.Y > 0 Then
                                RectangleComplet = New MyRectangleF(0, 0, Me.mWidth + Me.mTranslateDeplacement.X, Me.mTranslateDeplacement.Y)
                            Else
                                RectangleComplet = New MyRectangleF(0, Me.mHeight + Me.mTranslateDeplacement.Y, Me.mWidth + Me.mTranslateDeplacement.X, -Me.mTranslateDeplacement.Y)
                            End If
                        End If

                        Dim ReelRectangleMove As MyRectangleF = GetReelBoundsFromPTPBox(RectangleMove.ToRectangleF)
                        Dim ReelRectangleComplet As MyRectangleF = GetReelBoundsFromPTPBox(RectangleComplet.ToRectangleF)

                        ListQuadObjet = Me.TreeQuadIndex.Query(ReelRectangleMove)
                        Dim ListQuadObjetComplet As List(Of IQuadObject) = Me.TreeQuadIndex.Query(ReelRectangleComplet)
                        For Idx As Integer = 0 To ListQuadObjetComplet.Count - 1
                            If Not ListQuadObjet.Contains(ListQuadObjetComplet(Idx)) Then ListQuadObjet.Add(ListQuadObjetComplet(Idx))
                        Next
                    End If
                    For Idx As Integer = 0 To ListQuadObjet.Count - 1
                        Dim mCarte As MyCarte = CType(ListQuadObjet.Item(Idx), MyCarte)
                        If Not mCarte.IsOpenPTS Then mCarte.OpenPTS()
                        mRectangles.Add(mCarte.Bounds)
                        mPaths.Add(mCarte.GetPath)
                        mRows.Add(mCarte.Row)
                    Next
                Else
                    ' mRows is not filled in this branch; it is read only in the indexed,
                    ' non-translating branch below.
                    ListQuadObjet = New List(Of IQuadObject)

                    For Index As Integer = 0 To Me.Count - 1
                        Dim Cartes As MyCarte = CType(Me.Item(Index), MyCarte)
                        ListQuadObjet.Add(CType(Cartes, IQuadObject))

                        If Not Cartes.IsOpenPTS Then Cartes.OpenPTS()
                        mRectangles.Add(Cartes.Bounds)
                        mPaths.Add(Cartes.GetPath)
                    Next
                End If

                onProgressInfoText("Dessin des contours")

                Dim RectangleDraw As MyRectangleF
                If Not mTranslateDeplacement Is Nothing Then
                    RectangleDraw = New MyRectangleF(mTranslateDeplacement.X, mTranslateDeplacement.Y, CType(mWidth, Single), CType(mHeight, Single))
                End If

                Dim NbImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)
                Dim bmps As New List(Of Bitmap)

                For Index As Integer = 1 To NbImages
                    onPerformStep()

                    Dim mBounds As Rectangle = MyBMPCalques.GetBoundsImage(Index, Me.mWidth, Me.mHeight)
                    Dim ReelBounds As MyRectangleF = GetReelBoundsFromPTPBox(mBounds)
                    Dim SkipImage As Boolean = False

                    If Not Me.RectangleEncart Is Nothing AndAlso Not mBounds.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, BMPName, Index - 1)
                        SkipImage = True
                    End If

                    If Not SkipImage Then

                        Dim imginter As New Bitmap(mBounds.Width, mBounds.Height)

                        onProgressInfoText("Dessin des contours " & Index.ToString)

                        imginter.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim g As Graphics = Graphics.FromImage(imginter)

                        g.Clear(Color.Transparent)

                        If Not Me.mTranslateDeplacement Is Nothing Then
                            For Index2 As Integer = 1 To NbImages
                                ' As in the interior redraw, old tiles overlapping this one after
                                ' the shift are copied in at the translation minus this tile's
                                ' origin.
                                If RectangleDraw.IntersectWith(mBounds) Then
                                    Dim mBoundsMove As Rectangle = MyBMPCalques.GetBoundsImage(Index2, Me.mWidth, Me.mHeight)
                                    mBoundsMove.Offset(CType(Me.mTranslateDeplacement.X, Integer), CType(Me.mTranslateDeplacement.Y, Integer))
                                    If mBoundsMove.IntersectsWith(mBounds) Then
                                        CType(Me.ListeBMP(BMPName), MyBMPCalque).Draw(g, Index2 - 1, CType(Me.mTranslateDeplacement.X - mBounds.X, Integer), CType(Me.mTranslateDeplacement.Y - mBounds.Y, Integer))
                                    End If
                                End If
                            Next
                        End If

                        ' The transform and clip are set without saving the state, because this
                        ' Graphics object serves a single tile and is disposed afterwards.
                        Dim mMatrix As Matrix = GetTransformMatrix()
                        mMatrix.Translate(-mBounds.X, -mBounds.Y, MatrixOrder.Append)
                        g.Transform = mMatrix

                        g.SetClip(Me.mBackGround.GetRoundedReelRect)

                        If Not Me.TreeQuadIndex Is Nothing And Me.mTranslateDeplacement Is Nothing Then
                            Dim ListQuadObjetImage As List(Of IQuadObject) = Me.TreeQuadIndex.Query(ReelBounds)
                            For Index2 As Integer = 0 To ListQuadObjetImage.Count - 1
                                Dim mCarte As MyCarte = CType(ListQuadObjetImage(Index2), MyCarte)
                                ' Zones whose border style is named "Vierge" get no outline; the
                                ' others are found in the parallel lists through their Row.
                                If Not CType(mCarte.Back.Bord, MyXMLObjectFactory).Nom = "Vierge" Then
                                    Dim IndexNum As Integer = mRows.IndexOf(mCarte.Row)
                                    mCarte.DrawContour(g, mPaths(IndexNum))
                                End If
                            Next
                        Else
                            ' While translating, the area filled by the shifted copy is excluded,
                            ' so outlines are painted only in the newly exposed strips.
                            If Not mTranslateDeplacement Is Nothing Then
                                g.ExcludeClip(RectangleDraw.ToRectangle)
                            End If

                            For Index2 As Integer = 0 To ListQuadObjet.Count - 1
                                Dim mCarte As MyCarte = CType(ListQuadObjet(Index2), MyCarte)
                                If Not CType(mCarte.Back.Bord, MyXMLObjectFactory).Nom = "Vierge" AndAlso ReelBounds.IntersectWith(mRectangles.Item(Index2)) Then
                                    mCarte.DrawContour(g, mPaths.Item(Index2))
                                End If
                            Next
                        End If
                        g.Dispose()
                        bmps.Add(imginter)

                    End If

                Next

                ' Saves the buffered tiles only after all of them are composed, repeating the skip
                ' test so tmpi stays aligned with bmps.
                Dim tmpi As Integer = 0
                For Index As Integer = 1 To NbImages
                    Dim mBounds As Rectangle = MyBMPCalques.GetBoundsImage(Index, Me.mWidth, Me.mHeight)
                    Dim ReelBounds As MyRectangleF = GetReelBoundsFromPTPBox(mBounds)
                    Dim SkipImage As Boolean = False
                    If Not Me.RectangleEncart Is Nothing AndAlso Not mBounds.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, BMPName, Index - 1)
                        SkipImage = True
                    End If
                    If Not SkipImage Then
                        Me.SaveCalque(bmps(tmpi), BMPName, Index - 1)
                        bmps(tmpi).Dispose()
                        tmpi += 1
                    End If
                Next


                ' Disposes each candidate's outline paths and trims the parallel lists from the
                ' end.
                For IndexObjet As Integer = ListQuadObjet.Count - 1 To 0 Step -1
                    Dim Path As GraphicsPath() = mPaths.Item(IndexObjet)
                    For Index21 As Integer = 0 To Path.Length - 1
                        Path(Index21).Dispose()
                    Next
                    mPaths.RemoveAt(IndexObjet)
                    mRectangles.RemoveAt(IndexObjet)
                Next
            Else
                Me.ListeBMP.Remove(BMPName)
            End If

        End Sub

        ''' <summary>
        ''' Returns True only for the Puces schema type and only if at least one zone has a
        ''' PuceSchema. It stops at the first such zone and returns False for an empty collection.
        ''' </summary>
        Public Function HasSymboles() As Boolean

            If Me.TypeDeSchema = Divers.TypeDeSchemaEnum.Puces Then
                For Idx As Integer = 0 To Me.Count - 1
                    Dim cc As MyCarte = CType(Me.Item(Idx), MyCarte)
                    If Not cc.PuceSchema Is Nothing Then
                        Return True
                    End If
                Next
            End If

            Return False

        End Function

        ''' <summary>
        ''' Rebuilds the "ICONES DES ZONES" layer when there are zones and HasIcones is True, and
        ''' removes the layer otherwise. Every zone's icon is drawn into every non-skipped tile,
        ''' with only a shift to the tile origin applied.
        ''' </summary>
        Friend Sub RedrawInterieurIcones()

            Dim ddl As MyCartes = Me

            mBackGround.Oc = Me

            Dim BMPName As String
            BMPName = "ICONES DES ZONES"

            If Me.Count > 0 And Me.HasIcones Then

                If Not Me.ListeBMP.Contains(BMPName) Then
                    ' The layer is created with Nothing instead of the collection and without
                    ' opacity.
                    Me.ListeBMP.Add(BMPName, New MyBMPCalque(True, Nothing))
                End If


                onProgressInfoText("Dessin de l'intérieur des zones")

                ' This extra step makes the progress bar advance NbImages + 1 times for this
                ' layer.
                onPerformStep()

                Dim NbImages As Integer = MyBMPCalques.GetNbImages(Me.mWidth, Me.mHeight)

                For Index As Integer = 1 To NbImages
                    onPerformStep()

                    Dim mBounds As Rectangle = MyBMPCalques.GetBoundsImage(Index, Me.mWidth, Me.mHeight)

                    Dim SkipImage As Boolean = False
                    If Not Me.RectangleEncart Is Nothing AndAlso Not mBounds.IntersectsWith(Me.RectangleEncart.ToRectangle) Then
                        Me.SaveCalque(Nothing, BMPName, Index - 1)
                        SkipImage = True
                    End If

                    If Not SkipImage Then

                        Dim imginter As New Bitmap(mBounds.Width, mBounds.Height)

                        onProgressInfoText("Dessin de l'intérieur des zones " & Index.ToString)

                        imginter.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)

                        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ModeExport = True
                        Dim G As Graphics = Graphics.FromImage(imginter)

                        G.TranslateTransform(-mBounds.X, -mBounds.Y)

                        G.Clear(Color.Transparent)

                        If Me.Intervals.Count > 0 Then Me.Intervals.mLegends.LabelValeur = Me.LabelValeur

                        ' Enumerates the collection itself, so every element must be a MyCarte or
                        ' the loop's conversion throws.
                        For Each mCarte As MyCarte In ddl
                            mCarte.DrawIcone(G)
                        Next

                        G.Dispose()

                        SaveCalque(imginter, BMPName, Index - 1)
                        imginter.Dispose()

                    End If

                Next
            Else
                Me.ListeBMP.Remove(BMPName)
            End If

        End Sub

#End Region

#End Region

#End Region

#Region "Fonctions Redefinies"

#Region "Divers"

        ''' <summary>
        ''' Base redraw: interiors first, then outlines. RedrawInterieur itself also refreshes the
        ''' icon and 3D contour layers.
        ''' </summary>
        Public Overrides Sub RedrawIABase()
            Me.RedrawInterieur()
            Me.RedrawContours()
        End Sub

        ''' <summary>
        ''' With no argument the redraw is a full one, legends included.
        ''' </summary>
        Friend Overrides Sub ReDrawIA()
            Me.ReDrawIA(False)
        End Sub

        ''' <summary>
        ''' Labels and diagrams are always redrawn; MovableOnly = True skips only the two legend
        ''' layers.
        ''' </summary>
        Friend Overrides Sub ReDrawIA(MovableOnly As Boolean)

            Me.RedrawIABase()

            Me.RedrawEtiquettes()
            Me.RedrawDiagrammes()

            If Not MovableOnly Then
                Me.RedrawLegende()
                Me.RedrawLegendeDiagrammes()
            End If

        End Sub

#End Region

#End Region

    End Class

End Namespace
