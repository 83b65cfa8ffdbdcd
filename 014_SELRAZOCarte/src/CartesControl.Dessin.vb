' Paints the map control for each paint event, taking one of two paths depending on the current
' mode. In Main mode the map, or only its first active raster while a drag offset is set, is
' composed in an off-screen bitmap together with the address, path and isoline overlays and the
' toolbar bands. That bitmap is shifted by mTranslateItems, clipped to the rounded map background
' and then copied to the screen. In every other mode the map and a long fixed sequence of
' selection highlights, handles and temporary shapes are drawn straight onto the event's Graphics,
' finishing with the frame, the temporary selection shape, the smoothing square and the toolbar
' bands. The helpers share the control's state (mMode, mCarte, the selected layer and index,
' temporary points and rectangles), and each one returns early when its mode or object does not
' apply. Map coordinates are turned into screen points through
' mCarte.GetPTPBoxFromReelCoordonnees.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Définitions
Imports Selrazo.Utilities.PTP
Imports Selrazo.Utilities.Dialogues
Imports Selrazo.Utilities.Formes
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities.SVG
Imports Selrazo.Utilities.Enumérateurs

Imports Selrazo.Config
Imports Selrazo.Config.Couleurs
Imports Selrazo.Config.Polices

Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.Constantes
Imports Selrazo.Parseur.Enumérateurs

Imports Selrazo.Geocodage
Imports Selrazo.Geocodage.MyItineraireGeocodable

Imports Selrazo.Stat
Imports Selrazo.Stat.Constantes

Imports Selrazo.Editeur

Imports Selrazo.Graph
Imports Selrazo.Graph.Enumérateurs

Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.MakeLasso

Imports Selrazo.Carte.Enumérateurs
Imports Selrazo.Carte.Couches

Partial Public Class CartesControl
    Inherits UserControl

#Region "Variables diverses"

#End Region

#Region "Déclaration des graphs et des diagrammes"

#End Region

    'Rayon de lissage associé au clic avec SHIFT pressé

#Region "Dessin principal"

    ''' <summary>
    ''' Paint handler; with no map loaded it returns before anything is drawn, not even the tiled
    ''' background.
    ''' </summary>
    Friend Sub P_Paint(ByVal sender As System.Object, ByVal e As PaintEventArgs)

        If mCarte Is Nothing Then
            Exit Sub
        End If

        ' The clip rectangle is stored in a field because the Main mode bitmap below is sized from
        ' it.
        mClipRectangle = e.ClipRectangle

        SetFonctionnement()

        ' The tiled background goes down first so that every later drawing covers it.
        DrawVide(e)

        Dim bmp As Bitmap = Nothing
        Dim g As Graphics = Nothing

        Try

            If mMode = Fonctions.ModificationMode.Main Then

                ' The bitmap spans from the origin to the far corner of the clip area, so its
                ' pixels line up with control coordinates when it is drawn at (0,0); a clip at
                ' (100,50) of size 200x100 gives a 300x150 bitmap.
                bmp = New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
                g = Graphics.FromImage(bmp)

                ' Limits everything drawn into the bitmap to the rounded rectangle of the map
                ' background.
                g.SetClip(mCarte.mBackGround.GetRoundedRectPath)

                ' While a raster layer is active and the view is offset, only the first active
                ' raster and three overlays are drawn, all shifted by the drag offset; the full
                ' map draw is used otherwise.
                If mCarte.mOpenRaster.IsActive And (mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0) Then

                    Dim mOpenRaster = mCarte.mOpenRaster.GetFirstActiveRaster
                    g.TranslateTransform(mTranslateItems.X, mTranslateItems.Y)
                    mOpenRaster.Draw(g, 0, 0)
                    DrawAdresses(g)
                    DrawSelectedCheminFromLonLat(g)
                    DrawSelectedIsoline(g)
                    ' The shift is undone here so that the button bands drawn afterwards stay
                    ' fixed while the map moves.
                    g.TranslateTransform(-mTranslateItems.X, -mTranslateItems.Y)

                Else

                    ' With a zero offset no transform is applied, so the map draws in place.
                    If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                        g.TranslateTransform(mTranslateItems.X, mTranslateItems.Y)
                    End If

                    mCarte.Draw(g)
                    DrawSelectedCartes(g)
                    DrawAdresses(g)
                    DrawSelectedCheminFromLonLat(g)
                    DrawSelectedIsoline(g)

                    If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                        g.TranslateTransform(-mTranslateItems.X, -mTranslateItems.Y)
                    End If

                End If

                DrawButtonBand(g)

                ' The composed bitmap is copied onto the screen in one call.
                e.Graphics.DrawImage(bmp, 0, 0)

                g.Dispose()
                bmp.Dispose()

                ' Main mode ends here, so the frame, selection shape and smoothing square below
                ' are not drawn in it; the bands are already in the bitmap.
                Exit Sub

            End If

            ' Non-Main path. Each helper checks its own mode or null condition, so the call order
            ' only decides stacking: highlights over the map, handles over highlights, addresses
            ' on top.
            mCarte.Draw(e.Graphics)

            DrawChargementPointsEnCours(e.Graphics)

            DrawSelectedCartogramEnCours(e.Graphics)

            DrawSelectedCarte(e.Graphics)

            DrawSelectedTitre(e.Graphics)
            DrawSelectedEchelle(e.Graphics)
            DrawSelectedEtiquette(e.Graphics)
            DrawSelectedLegende(e.Graphics)
            DrawSelectedRapport(e.Graphics)
            DrawSelectedTableau(e.Graphics)
            DrawSelectedGraphLegende(e.Graphics)
            DrawSelectedGraphique(e.Graphics)
            DrawSelectedEdgesVoronoi(e.Graphics)
            DrawSelectedInfosGPS(e.Graphics)
            DrawSelectedGraphGPS(e.Graphics)
            DrawSelectedAnnotationGPS(e.Graphics)
            DrawSelectedEncart(e.Graphics)
            DrawSelectedReseau(e.Graphics)
            DrawSelectedVille(e.Graphics)
            DrawSelectedObjet(e.Graphics)
            DrawSelectedPolygones(e.Graphics)
            DrawSelectedCercles(e.Graphics)
            DrawSelectedPointsDecoupe(e.Graphics)
            DrawSommets(e.Graphics)
            DrawSelectedChemin(e.Graphics)
            DrawSelectedCheminFromLonLat(e.Graphics)
            DrawSelectedIsoline(e.Graphics)
            DrawSelectedFlux(e.Graphics)
            DrawPoigneesEncart(e.Graphics)
            DrawPoigneesGraphGPS(e.Graphics)
            DrawPoigneesInfosGPS(e.Graphics)
            DrawPoigneesCADREDESSIN(e.Graphics)
            DrawPoigneesOBJETS(e.Graphics)
            DrawPoigneesGRAPHLEGENDE(e.Graphics)
            DrawPoigneesECHELLE(e.Graphics)
            DrawPoigneesTITRE(e.Graphics)
            DrawLegendeGraphVilles(e.Graphics)
            DrawOnFleche(e.Graphics)
            DrawCSTOADD(e.Graphics)
            DessinRectangleIsOn(e.Graphics)
            DrawPanDock(e.Graphics)
            DrawDistanceLignes(e.Graphics)
            DrawSelectedImage(e.Graphics)
            DrawPoigneesIMAGE(e.Graphics)
            DrawPuceCARTECTRL(e.Graphics)
            DrawSelectedCartes(e.Graphics)
            mCarte.onFiche.DrawTemp(e.Graphics)
            DrawSelectedFiche(e.Graphics)
            DrawAdresses(e.Graphics)

        Catch ex As Exception

            ' A Main mode draw that threw leaves its bitmap and graphics undisposed above.
            If g IsNot Nothing Then g.Dispose()
            If bmp IsNot Nothing Then bmp.Dispose()

        End Try

        ' These calls sit outside the Try, so they still run after an exception in either path;
        ' the bands come last so they cover everything else.
        DrawCadre(e.Graphics)
        DessinRectangleSelectionTemporaire(e.Graphics)
        DrawRayonLissage(e.Graphics)
        DrawButtonBand(e.Graphics)

    End Sub

#End Region

    ''' <summary>
    ''' Draws a 1-pixel black leader from the mark's temporary position to that position plus its
    ''' relative offset, then the mark itself. Temporary (100,50) with relative (20,-10) ends the
    ''' line at (120,40); the map projection and both coordinate converters are passed so the mark
    ''' can place itself.
    ''' </summary>
    Private Sub DrawSelectedAnnotationGPS(ByVal g As Graphics)

        If onMark Is Nothing Then Exit Sub

        Dim pt As Point = onMark.mPositionTemporaire
        Dim pt2 As Point = New Point(onMark.mPositionTemporaire.X + onMark.mPositionRelative.X, onMark.mPositionTemporaire.Y + onMark.mPositionRelative.Y)
        Dim p As Pen = New Pen(Color.Black, 1)
        g.DrawLine(p, pt, pt2)
        p.Dispose()

        onMark.Draw(g, mCarte.Projection, AddressOf mCarte.GetReelCoordonneesFromPTPBox, AddressOf mCarte.GetPTPBoxFromReelCoordonnees)

    End Sub

    ''' <summary>
    ''' Shown only in the two InfosGPS modes and only when an item is being edited.
    ''' </summary>
    Private Sub DrawSelectedInfosGPS(ByVal g As Graphics)

        If mMode <> Fonctions.ModificationMode.ModifieInfosGPS And mMode <> Fonctions.ModificationMode.SelectionInfosGPS Then Exit Sub

        If onInfosGPS Is Nothing Then Exit Sub

        onInfosGPS.Draw(g)


    End Sub

    ''' <summary>
    ''' Edit frame for the InfosGPS item: a blue border, the NWSE symbol at the top-left and
    ''' bottom-right corners, NESW at the other two, DrawPanALL at the centre, and a 3-pixel blue
    ''' marker on each of those five points.
    ''' </summary>
    Private Sub DrawPoigneesInfosGPS(ByVal g As Graphics)

        If mMode <> Fonctions.ModificationMode.ModifieInfosGPS And mMode <> Fonctions.ModificationMode.SelectionInfosGPS Then Exit Sub

        If onInfosGPS Is Nothing Then Exit Sub

        Dim mRectangle As Rectangle = onInfosGPS.mBounds
        Dim mBord As MyBord = New MyBord("Bleu")
        mBord.DrawRectangle(g, mRectangle)

        Dim ptHG = New Point(mRectangle.Left, mRectangle.Top)
        Dim ptHD = New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top)
        Dim ptBG = New Point(mRectangle.Left, mRectangle.Top + mRectangle.Height)
        Dim ptBD = New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top + mRectangle.Height)

        DrawPanNWSE(g, ptHG.X, ptHG.Y)
        DrawPanNESW(g, ptHD.X, ptHD.Y)
        DrawPanNESW(g, ptBG.X, ptBG.Y)
        DrawPanNWSE(g, ptBD.X, ptBD.Y)

        ' Width / 2 is a floating-point division that is rounded when the Point is built; Left 10
        ' and Width 25 give 22.5, which VB rounds to the even value 22.
        Dim MidrectangleX As Point = New Point(mRectangle.Left + mRectangle.Width / 2, mRectangle.Top + mRectangle.Height / 2)
        DrawPanALL(g, MidrectangleX.X, MidrectangleX.Y)

        DrawCoin(g, RectFromCoin(ptHG, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptHD, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptBG, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptBD, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(MidrectangleX, 3), Color.Blue)

    End Sub

    ''' <summary>
    ''' The graph is shown from its cached bitmap stretched into Bounds; nothing is drawn while that
    ''' bitmap has not been made.
    ''' </summary>
    Private Sub DrawSelectedGraphGPS(ByVal g As Graphics)

        If mMode <> Fonctions.ModificationMode.ModifieGraphGPS And mMode <> Fonctions.ModificationMode.SelectionGRAPHGPS Then Exit Sub

        If onGraphGPS Is Nothing Then Exit Sub

        If onGraphGPS.mBMPGraph Is Nothing Then Exit Sub

        g.DrawImage(onGraphGPS.mBMPGraph, onGraphGPS.Bounds)

    End Sub


    ''' <summary>
    ''' Same handle layout as the InfosGPS frame, built around the graph's Bounds.
    ''' </summary>
    Private Sub DrawPoigneesGraphGPS(ByVal g As Graphics)

        If mMode <> Fonctions.ModificationMode.ModifieGraphGPS And mMode <> Fonctions.ModificationMode.SelectionGRAPHGPS Then Exit Sub

        If onGraphGPS Is Nothing Then Exit Sub

        Dim mRectangle As Rectangle = onGraphGPS.Bounds
        Dim mBord As MyBord = New MyBord("Bleu")
        mBord.DrawRectangle(g, mRectangle)

        Dim ptHG = New Point(mRectangle.Left, mRectangle.Top)
        Dim ptHD = New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top)
        Dim ptBG = New Point(mRectangle.Left, mRectangle.Top + mRectangle.Height)
        Dim ptBD = New Point(mRectangle.Left + mRectangle.Width, mRectangle.Top + mRectangle.Height)

        DrawPanNWSE(g, ptHG.X, ptHG.Y)
        DrawPanNESW(g, ptHD.X, ptHD.Y)
        DrawPanNESW(g, ptBG.X, ptBG.Y)
        DrawPanNWSE(g, ptBD.X, ptBD.Y)

        Dim MidrectangleX As Point = New Point(mRectangle.Left + mRectangle.Width / 2, mRectangle.Top + mRectangle.Height / 2)
        DrawPanALL(g, MidrectangleX.X, MidrectangleX.Y)

        DrawCoin(g, RectFromCoin(ptHG, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptHD, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptBG, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptBD, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(MidrectangleX, 3), Color.Blue)

    End Sub


    ''' <summary>
    ''' mSelCenter and mSelRadius are read with the same index, so the radius list needs at least as
    ''' many entries as the centres. A radius of 40 with a trait ratio of 2 gives 20 pixels and a
    ''' 40x40 square around the screen point; the fill is drawn before the border so the outline
    ''' stays visible.
    ''' </summary>
    Private Sub DrawSelectedCartogramEnCours(ByVal g As Graphics)

        Dim mBG As MyBackground = New MyBackground("Legende")

        If Not mSelCenter Is Nothing Then

            Dim i As Integer

            For i = 0 To mSelCenter.Count - 1

                ' The centres and radii are in map units, as the zones they stand for.
                Dim pt = mCarte.GetPTPBoxFromReelCoordonnees(mSelCenter(i))
                Dim R As Double = mSelRadius(i) / mCarte.GetTransformRapportTrait()
                Dim rect As Rectangle = New Rectangle(pt.X - R, pt.Y - R, 2 * R, 2 * R)

                mBG.Interieur.DrawDisque(g, rect)
                mBG.Bord.DrawDisque(g, rect)

            Next

        End If

    End Sub

    Private Sub DrawSelectedFiche(ByVal g As Graphics)

        If onFiche IsNot Nothing Then

            onFiche.Draw(g, True)

        End If

    End Sub

    ''' <summary>
    ''' Called twice in Main mode's sequence only once, into the bitmap; in other modes it is drawn
    ''' on screen last, over every other overlay.
    ''' </summary>
    Sub DrawButtonBand(ByVal g As Graphics) Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.DrawButtonBand

        Dim i As Integer

        For i = 0 To mSymbolesButtonBandXml.Count - 1

            ' Menu bands (XML) are shown as menus, and the Sample band is the button catalogue of
            ' the toolbar editor; neither is drawn on the map.
            If mSymbolesButtonBandXml(i).mType <> MySymboleButtonBand.TypeBarres.XML _
            And mSymbolesButtonBandXml(i).mType <> MySymboleButtonBand.TypeBarres.Sample Then

                mSymbolesButtonBandXml(i).Draw(g)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Tiles the resource image over the clip rectangle. A TextureBrush tiles from the world
    ''' origin, so tiles repainted in separate clip regions still line up.
    ''' </summary>
    Sub DrawVide(ByVal e As PaintEventArgs)

        Dim r As Rectangle = e.ClipRectangle

        Dim b As Bitmap = My.Resources.Resources.cellbackground

        Dim br As Brush = New TextureBrush(b, System.Drawing.Drawing2D.WrapMode.Tile)
        e.Graphics.FillRectangle(br, r)
        br.Dispose()

    End Sub

    ''' <summary>
    ''' Joins consecutive measured points with black lines, then puts a 4-pixel red dot on every
    ''' point, so the dots cover the line ends. With a single point the first loop runs zero times
    ''' and only its dot appears.
    ''' </summary>
    Private Sub DrawDistanceLignes(ByVal g As Graphics)

        If mMode = Fonctions.ModificationMode.DistanceLignes _
        Or mMode = Fonctions.ModificationMode.Zoom _
        Or mMode = Fonctions.ModificationMode.Main Then

            If Not mDistancePts Is Nothing AndAlso mDistancePts.Count > 0 Then

                Dim i As Integer

                For i = 1 To mDistancePts.Count - 1

                    Dim pt1 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i - 1))
                    Dim pt2 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i))

                    Dim p As Pen = New Pen(Color.Black, 1)
                    g.DrawLine(p, pt1, pt2)
                    p.Dispose()

                Next

                For i = 0 To mDistancePts.Count - 1

                    Dim pt As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i))

                    ' The PointF coordinates are converted to integers when the Rectangle is
                    ' built, which centres the 4x4 dot within a pixel.
                    Dim r As Rectangle = New Rectangle(pt.X - 2, pt.Y - 2, 4, 4)
                    g.FillEllipse(Brushes.Red, r)

                Next

            End If

        End If

    End Sub

    ''' <summary>
    ''' Each address is turned from longitude and latitude into map coordinates with FromLongLat and
    ''' then into screen coordinates. mAdresses has to exist, since its Count is read without a null
    ''' check.
    ''' </summary>
    Private Sub DrawAdresses(ByVal g As Graphics)

        If mAdresses.Count > 0 Then

            Dim i As Integer

            For i = 0 To mAdresses.Count - 1

                Dim pt = FromLongLat(New PointF(mAdresses(i).Longitude, mAdresses(i).Latitude))
                Dim r As PointF = mCarte.GetPTPBoxFromReelCoordonnees(pt)

                ' The screen radius is the distance between the projected centre and a point Rayon
                ' map units above it, so it follows the current zoom. A centre at (200,100) with
                ' the offset point at (200,70) gives 30, and the disc rectangle is (170,70,60,60).
                If mAdresses(i).Rayon > 0 Then

                    Dim pt2 = New MyTriPoint(pt.X, pt.Y + mAdresses(i).Rayon)
                    Dim r2 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(pt2)
                    Dim rayon As Double = Math.Sqrt((r.X - r2.X) ^ 2 + (r.Y - r2.Y) ^ 2)

                    Dim rect = New Rectangle(r.X - rayon, r.Y - rayon, 2 * rayon, 2 * rayon)

                    Dim mBG As New MyBackground("Legende")
                    mBG.Interieur.DrawDisque(g, rect)
                    mBG.Bord.DrawDisque(g, rect)

                End If

                ' A 10x10 hover marker is centred on every address, whether or not it has a
                ' radius.
                Dim RectPuce As Rectangle = New Rectangle(r.X - 5, r.Y - 5, 10, 10)
                Dim Puce As New Utilities.Dessin.MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolPuce)
                Puce.DrawPuce(g, RectPuce)

            Next

        End If

    End Sub

    ''' <summary>
    ''' One is taken from P's width and height because DrawRectangle covers width+1 pixels; without
    ''' it the right and bottom edges would fall outside.
    ''' </summary>
    Private Sub DrawCadre(ByVal g As Graphics)

        Dim pCadre As Pen = New Pen(Color.Black)
        g.DrawRectangle(pCadre, New Rectangle(0, 0, P.Width - 1, P.Height - 1))
        pCadre.Dispose()

    End Sub

    ''' <summary>
    ''' Either graph, or both, is drawn when set, independently of the mode.
    ''' </summary>
    Private Sub DrawLegendeGraphVilles(ByVal g As Graphics)

        If Not onGraph Is Nothing Then
            onGraph.Draw(g)
        End If

        If Not onGraphDiag Is Nothing Then
            onGraphDiag.Draw(g)
        End If

    End Sub

    ''' <summary>
    ''' The north arrow is drawn here only while it is being moved.
    ''' </summary>
    Private Sub DrawOnFleche(ByVal g As Graphics)

        If mMode = Fonctions.ModificationMode.DeplacementFlecheNord Then

            mCarte.mFlecheNord.Draw(g, mCarte)

        End If

    End Sub

    ''' <summary>
    ''' Red dash-dot-dot square centred on the control with a side of mRayonLissage; on a 400x300
    ''' control a value of 60 gives (170,120,60,60). Zero or less draws nothing.
    ''' </summary>
    Private Sub DrawRayonLissage(ByVal g As Graphics)

        If mRayonLissage > 0 Then

            Dim r As Rectangle = New Rectangle(Me.Width / 2 - mRayonLissage / 2, Me.Height / 2 - mRayonLissage / 2, mRayonLissage, mRayonLissage)

            Dim p As Pen
            p = New Pen(Color.Red, 1)
            p.DashStyle = Drawing2D.DashStyle.DashDotDot

            g.DrawRectangle(p, r)

            p.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' The shape in progress gets a white fill at alpha 102 of 255, a solid black outline, and a
    ''' white 4-on-4 dash pattern over that outline, so the border alternates black and white.
    ''' </summary>
    Friend Sub DessinRectangleSelectionTemporaire(ByVal g As Graphics)

        If Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle Or Fonctions.mSelectionMode = Fonctions.SelectionMode.Rectangle Or Fonctions.mSelectionMode = Fonctions.SelectionMode.Lasso Then

            Dim Bord As Brush = New SolidBrush(Color.FromArgb(102, Color.White))

            Dim pCentre As Pen = New Pen(Color.Black, 1)
            Dim pCentre2 As Pen = New Pen(Color.White, 1)
            pCentre2.DashStyle = Drawing2D.DashStyle.Custom
            Dim DashIntervals(1) As Single
            DashIntervals(0) = 4 'dash length
            DashIntervals(1) = 4 'space length
            pCentre2.DashPattern = DashIntervals
            ' Timer counts seconds since midnight; on even seconds the dashes shift by 2 pixels,
            ' so repaints in successive seconds make the border appear to march.
            Dim t As Integer = CInt(Math.Floor(DateAndTime.Timer))
            If t / 2 = Int(t / 2) Then
                pCentre2.DashOffset = 2
            End If

            ' The circle and rectangle are drawn only when both sides are positive, so a click
            ' with no drag shows nothing.
            If Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle And mTempRectSelection.Width > 0 And mTempRectSelection.Height > 0 Then
                g.FillEllipse(Bord, mTempRectSelection)
                g.DrawEllipse(pCentre, Rectangle.Round(mTempRectSelection))
                g.DrawEllipse(pCentre2, Rectangle.Round(mTempRectSelection))
            ElseIf Fonctions.mSelectionMode = Fonctions.SelectionMode.Rectangle And mTempRectSelection.Width > 0 And mTempRectSelection.Height > 0 Then
                g.FillRectangle(Bord, mTempRectSelection)
                g.DrawRectangle(pCentre, Rectangle.Round(mTempRectSelection))
                g.DrawRectangle(pCentre2, Rectangle.Round(mTempRectSelection))
            ElseIf Fonctions.mSelectionMode = Fonctions.SelectionMode.Lasso And Not mLassoPath Is Nothing Then
                Try
                    ' A closed curve needs more than two points; AddClosedCurve draws a smooth
                    ' spline through the lasso points, and any failure while drawing is swallowed
                    ' so the rest of the paint continues.
                    If mLassoPath.PathPoints.Length > 2 Then

                        Dim path As New Drawing2D.GraphicsPath
                        path.AddClosedCurve(mLassoPath.PathPoints)

                        g.FillPath(Bord, path)
                        g.DrawPath(pCentre, path)
                        g.DrawPath(pCentre2, path)

                        path.Dispose()

                    End If
                Catch ex As Exception

                End Try
            End If

            Bord.Dispose()
            pCentre.Dispose()
            pCentre2.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' A rectangle with positive size gets a 2-pixel red outline with the DrawPanALL symbol and a
    ''' red 3-pixel marker at its centre.
    ''' </summary>
    Private Sub DessinRectangleIsOn(ByVal g As Graphics)

        If mRectIsOn.Width > 0 And mRectIsOn.Height > 0 Then

            Dim p As Pen = New Pen(Color.Red, 2)
            p.DashStyle = Drawing2D.DashStyle.Solid

            g.DrawRectangle(p, mRectIsOn)

            Dim MidrectangleX As Point = New Point(mRectIsOn.X + mRectIsOn.Width / 2, mRectIsOn.Y + mRectIsOn.Height / 2)
            DrawPanALL(g, MidrectangleX.X, MidrectangleX.Y)
            DrawCoin(g, RectFromCoin(MidrectangleX, 3), Color.Red)

            p.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' While points are loading, the CarteVierge symbol is drawn 100 pixels square in the middle of
    ''' the visible area; a visible area of (0,0,800,600) puts it at (350,250,100,100).
    ''' </summary>
    Friend Sub DrawChargementPointsEnCours(ByVal g As Graphics)

        If Not IsChargementPointsEnCours Then Exit Sub

        Dim s As Selrazo.Config.Symboles.MySymbole = Selrazo.Config.Symboles.MySymbole.Open("CarteVierge", True)

        Dim w As Integer = 100

        Dim r As RectangleF = g.VisibleClipBounds
        Dim c As PointF = New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)
        Dim rect As RectangleF = New RectangleF(c.X - w / 2, c.Y - w / 2, w, w)

        s.Draw(g, rect)

    End Sub

    ''' <summary>
    ''' Hover highlight of item mSelectedIndice in the selected layer. It is drawn in map
    ''' coordinates under the map's transform matrix, and the graphics state is saved first so it
    ''' can be restored at the end.
    ''' </summary>
    Friend Sub DrawSelectedCarte(ByVal g As Graphics)

        If Not IsDrawOnSurvol Then Exit Sub

        If mSelectedIndice = -1 Then Exit Sub

        Dim c = GetCoucheFactorySelected()

        If c Is Nothing Then Exit Sub

        Dim Back = New MyBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolBack)

        Dim mZClip As Single = mCarte.GetTransformRapportTrait()

        Back.Bord.Inflate(mZClip)

        Dim old As Drawing2D.GraphicsState = g.Save()
        g.Transform = mCarte.GetTransformMatrix

        ' The layer's points, and later the item's, are opened only when they are not open yet and
        ' closed only when opened here, so both are left in the state they were found in.
        Dim fut As Boolean = c.IsOpenPTS

        If Not fut Then c.OpenPTS()

        Dim it As MyCoucheItemFactory = c(mSelectedIndice)

        If it IsNot Nothing Then

            Dim futi As Boolean = it.IsOpenPTS

            If Not futi Then it.OpenPTS()

            ' Area types are filled with their path, networks are stroked with the border pen, and
            ' points get the scaled hover marker. Circles and flows are drawn with their own style
            ' temporarily swapped out. Any other parent type draws nothing.
            Select Case c.TypeParent
                Case Fonctions.TypeDeParent.Carte
                    Back.Interieur.Draw(g, it.ToCarte.GetPath)
                Case Fonctions.TypeDeParent.Polygone
                    Back.Interieur.Draw(g, it.ToPolygone.GetPath)
                Case Fonctions.TypeDeParent.Reseau
                    it.ToReseau.Draw(g, Back.Bord)
                Case Fonctions.TypeDeParent.Point

                    Dim mPuce As Utilities.Dessin.MyPuce = New Utilities.Dessin.MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolPuce)

                    ' The marker bounds are multiplied by the ratio so that after the transform
                    ' the marker keeps its configured screen size; with a ratio of 2, a 10x10
                    ' marker becomes 20x20 in map space.
                    mPuce.Bounds = New Rectangle(mPuce.Bounds.X * mZClip, mPuce.Bounds.Y * mZClip, mPuce.Bounds.Width * mZClip, mPuce.Bounds.Height * mZClip)

                    it.ToVille.DrawPuce(g, mPuce)

                Case Fonctions.TypeDeParent.Cercle

                    ' A clone of the item's own background is kept so it can be put back after
                    ' drawing with the hover background.
                    Dim mBackTemp = it.Back.Clone
                    it.Back = Back
                    it.ToCercle.Draw(g)
                    it.Back = mBackTemp

                Case Fonctions.TypeDeParent.Flux

                    Dim FleTmp = New MyFleche("Survol")

                    FleTmp.Inflate(mZClip)

                    ' The arrow is replaced on both the item and its layer, and both originals are
                    ' cloned first so each gets its own arrow back after the draw.
                    Dim fleche = it.Fleche.Clone
                    Dim fleche2 = c.Fleche.Clone
                    c.Fleche = FleTmp
                    it.Fleche = FleTmp
                    it.ToFlu.Draw(g)
                    it.Fleche = fleche
                    c.Fleche = fleche2

            End Select

            If Not futi Then it.ClosePTS()

        End If

        If Not fut Then c.ClosePTS()
        Back.Bord.Inflate(1 / mZClip)

        g.Restore(old)

    End Sub

    ''' <summary>
    ''' Outlines the selected IDs only in Normal, DeplacementSelection or Main mode, and only when
    ''' the selected layer has at least one; the layer is passed to the two-argument overload.
    ''' </summary>
    Private Sub DrawSelectedCartes(ByVal g As Graphics)

        If mMode = Fonctions.ModificationMode.Normal Or mMode = Fonctions.ModificationMode.DeplacementSelection Or mMode = Fonctions.ModificationMode.Main Then

            Dim c = GetCoucheFactorySelected()

            If c Is Nothing Then Exit Sub

            If c.SelectedIDs.Count > 0 Then

                DrawSelectedCartes(g, c)

            End If

        End If

    End Sub

End Class
