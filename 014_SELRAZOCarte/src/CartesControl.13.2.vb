' Paints the map control and saves its current layout as the default map settings. P_Paint records
' the clip rectangle, refreshes the operating mode, then takes one of two paths. In Main mode it
' renders the map, shifted by mTranslateItems, into an off-screen bitmap and returns. Otherwise it
' draws the map straight onto the panel, then a fixed series of overlays that each check mMode or
' a selected on* object, then the frame, the temporary selection and the button band.
' SaveParametresParDefaut copies the same mCarte state into CONFIG.CARTE and persists it.
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Legendes
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Etiquettes
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Divers
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Divers
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Geocodage
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Symboles
Imports System.Windows.Forms
Imports SELRAZO.Carte.Couches.Rasters
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Config
Imports SELRAZO.Windows.Forms.AXFileChooser
Imports SELRAZO.Config.Symboles

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "VARIABLES PUBLIQUES"

#End Region

#Region "VARIABLES PRIVEES"
    ' ___________________________________________________________________________
#End Region

#Region "VARIABLES INTERNES"
#End Region

#Region "SUB ET FUNCTIONS DIVERSES"

    ''' <summary>
    ''' Copies the live map's frame, banner, scale bar, legend, report, title, flux and network
    ''' styles into CONFIG.CARTE so later maps start from them. Persists them with CONFIG.Save at
    ''' the end. With no map loaded it returns at once and nothing is written or saved.
    ''' </summary>
    Function SaveParametresParDefaut()
        If mCarte Is Nothing Then Exit Function
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreHeight = Me.Height
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CadreWidth = Me.Width
        ' CInt rounds to the nearest integer with ties to even, so a bound of 10.5 is stored as 10
        ' and 11.5 as 12.
        Dim InitialRect As MyRectangleF = mCarte.Bounds
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteLeft = CInt(InitialRect.Left)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteTop = CInt(InitialRect.Top)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteWidth = CInt(InitialRect.Width)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.CarteHeight = CInt(InitialRect.Height)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IGNAligne = mCarte.OrientationBandeau
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IGNIsOK = mCarte.IsBandeauIGN
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IGNColor = mCarte.CouleurBandeauIGN
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IGNTexte = mCarte.TexteBandeauIGN
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.IGNPolice = mCarte.PoliceBandeauIGN

        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.mAPTEXTManquant = mCarte.mInterval.TEXTManquant

        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ECHEpaisseur = mCarte.mEchelle.Epaisseur
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ECHIsAffiche = mCarte.mEchelle.IsAffiche
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ECHPosX = mCarte.mEchelle.Center.X
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ECHPosY = mCarte.mEchelle.Center.Y
        ' The unit is stored by its enum name text, not its numeric value.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ECHUnite = mCarte.mEchelle.Unit.ToString
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ECHVFinal = mCarte.mEchelle.VFinal
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ECHVFormat = mCarte.mEchelle.VFormat

        ' Legend settings are written only when the interval holds at least one class; otherwise
        ' the previously saved values stay. Only the first legend's macro texts are kept.
        If Not mCarte.mInterval Is Nothing AndAlso mCarte.mInterval.Count > 0 Then
            Dim Lgds As MyLegends = mCarte.mInterval.mLegends
            Dim _leg As MyLegend = Lgds.Item(0)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegIsGraphVisible = mCarte.mInterval.mGraphLegend.IsAffiche
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegOrientation = Lgds.Orientation
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegMacroTexte = _leg.MacroTexte
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegFirstMacroTexte = _leg.FirstMacroTexte
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegLastMacroTexte = _leg.LastMacroTexte

            ' The graph legend is stored by its top-left corner, computed from its centre minus
            ' half its size: centre (200,150) with size 80x40 gives left 160 and top 130.
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegGraphLeft = CInt(mCarte.mInterval.mGraphLegend.CenterGraph.X - mCarte.mInterval.mGraphLegend.SizeGraph.Width / 2)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegGraphTop = CInt(mCarte.mInterval.mGraphLegend.CenterGraph.Y - mCarte.mInterval.mGraphLegend.SizeGraph.Height / 2)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegGraphWidth = mCarte.mInterval.mGraphLegend.SizeGraph.Width
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.LegGraphHeight = mCarte.mInterval.mGraphLegend.SizeGraph.Height
        End If

        ' Only the first statistical report supplies the report and graph defaults; with no report
        ' they are left as they were.
        If mCarte.mRapportStat.Count > 0 Then
            Dim RAP As MyRapportStatistique = mCarte.mRapportStat.Item(0)
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappPosition = RAP.Position
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappSize = RAP.Size
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappIsRepart = RAP.IsRepart
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappIsHisto = RAP.IsHisto
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.RappIsMoustache = RAP.IsMoustache

            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRF = RAP.mGraphs.mParams.F
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRCouleurPolice = RAP.mGraphs.mParams.CouleurPolice
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRFormatValeur = RAP.mGraphs.mParams.FormatValeur
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsBordCadre = RAP.mGraphs.mParams.IsBordCadre
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsText = RAP.mGraphs.mParams.IsText
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsVerticaleBox = RAP.mGraphs.mParams.IsVerticaleBox
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsDensite = RAP.mGraphs.mParams.IsDensite
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRLoi = RAP.mGraphs.mParams.Loi
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRParamLoi1 = RAP.mGraphs.mParams.ParamLoi1
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRParamLoi2 = RAP.mGraphs.mParams.ParamLoi2
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRNbClasses = RAP.mGraphs.mParams.NbClasses
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRCouleurTransparent = RAP.mGraphs.mParams.CouleurTransparent
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRIsCouleurTransparent = RAP.mGraphs.mParams.IsCouleurTransparent
            Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.GRListeHRef = RAP.mGraphs.mParams.ListeHRef
        End If

        If mCarte.mTitre2.Count > 0 Then
            Dim Titre2 As MyTitre2 = mCarte.mTitre2.Item(0)
            ' An empty title name leaves the saved default title untouched rather than blanking
            ' it.
            If Titre2.mT.Nom <> "" Then Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.TexteTitre = Titre2.mT.Nom
        End If

        If mCarte.mFlux.Count > 0 Then
            ' Exit For makes this read only the first entry the dictionary enumerates, so with
            ' several flux layers only that one's style becomes the default.
            For Each de As DictionaryEntry In mCarte.mFlux
                Dim F As MyFlux = de.Value
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaCouleurDefautFlux = F.mSchemaCouleur
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXCouleur = F.mBack.Back.Col1
                ' DWidth1 is saved as the maximum flux width and DWidth2 as the minimum, each
                ' rounded by CInt.
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXLargeurMax = CInt(F.mBack.Bord.DWidth1)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXLargeurMin = CInt(F.mBack.Bord.DWidth2)
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXEndCap = F.EndCap
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXStartCap = F.StartCap
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLUXTypeDeLigne = F.TypeDeLigne
                Exit For
            Next
        End If
        ' These lines run whether or not any flux layer exists, so the flux legend object is read
        ' in both cases.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLegOrientation = mCarte.mFlux.mLegend.Orientation
        ' The legend offset is divided by the map size and the ratio rounded by CInt. For example,
        ' X 100, legend X 50 and width 400 give 50/400 = 0.125, which is stored as 0.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLegX = CInt((InitialRect.X - mCarte.mFlux.mLegend.mLeg.mPosition.X) / InitialRect.Width)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.FLegY = CInt((InitialRect.Y - mCarte.mFlux.mLegend.mLeg.mPosition.Y) / InitialRect.Height)

        If mCarte.mReseaux.Count > 0 Then
            ' As with flux, only the first network entry enumerated sets the default colour
            ' scheme.
            For Each de As DictionaryEntry In mCarte.mReseaux
                Dim R As MyReseaux = de.Value
                Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SchemaCouleurDefautReseaux = R.mSchemaCouleur
                Exit For
            Next
        End If

        ' Saving comes after every assignment, so one call writes one consistent snapshot.
        Global.SELRAZO.Config.Déclarations.CONFIG.Save()
    End Function

    ''' <summary>
    ''' Shows the default options dialog modally; ShowDialog blocks until it closes, and the form is
    ''' disposed afterwards.
    ''' </summary>
    Function OptionsParDefaut()
        Dim frmOptions As New ConfigOPTIONS
        frmOptions.ShowDialog()
        frmOptions.Dispose()
    End Function

    ''' <summary>
    ''' Redraws the map and button band without overlays, using the clip rectangle stored by the
    ''' last P_Paint. It exits if that rectangle is under one pixel wide or high.
    ''' </summary>
    Friend Sub DrawLight(g As Graphics)
        If mCarte Is Nothing Then Exit Sub
        If mClipRectangle.Height < 1 Or mClipRectangle.Width < 1 Then Exit Sub
        ' The bitmap reaches from the control origin to the clip's far corner, so it can be drawn
        ' at (0,0) and stay aligned. A clip at (50,20) sized 100x80 gives a 150x100 bitmap.
        Dim bmp As Bitmap = New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
        Dim GrBmp As Graphics = Graphics.FromImage(bmp)
        mCarte.Draw(GrBmp)
        DrawButtonBand(GrBmp)
        g.DrawImage(bmp, 0, 0)
        GrBmp.Dispose()
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Interface entry point that forwards to DrawLight.
    ''' </summary>
    Private Sub IBarreSymboleControl_DrawLight(g As System.Drawing.Graphics) Implements Symboles.IBarreSymboleControl.DrawLight
        DrawLight(g)
    End Sub

    ''' <summary>
    ''' Stores the paint clip rectangle for later DrawLight calls and calls SetFonctionnement before
    ''' anything is drawn, so mMode is current for the checks below.
    ''' </summary>
    Friend Sub P_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs)
        If mCarte Is Nothing Then Exit Sub
        mClipRectangle = e.ClipRectangle
        SetFonctionnement()

        Try
            ' Main mode is used while the map is dragged: drawing goes to a bitmap that is then
            ' copied to the panel in one call.
            If mMode = Fonctions.ModificationMode.Main Then
                Dim bmp As Bitmap = New Bitmap(mClipRectangle.Width + mClipRectangle.X, mClipRectangle.Height + mClipRectangle.Y)
                Dim GrBmp As Graphics = Graphics.FromImage(bmp)
                Try

                ' Clipping to the rounded background path keeps shifted content from being painted
                ' outside the map frame.
                GrBmp.SetClip(mCarte.mBackGround.GetRoundedRectPath)

                ' With an active OpenStreetMap raster and a non-zero drag offset, only the first
                ' active raster is drawn at the offset instead of the whole map. And/Or here
                ' evaluate every operand.
                If mCarte.mOpenRaster.IsActive And (mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0) Then
                    Dim OSMRaster As MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster()
                    OSMRaster.Draw(GrBmp, mTranslateItems.X, mTranslateItems.Y)
                Else
                    ' The translation is applied before drawing and undone after it. This lets
                    ' DrawButtonBand below draw the band at its fixed, unshifted place.
                    If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                        GrBmp.TranslateTransform(mTranslateItems.X, mTranslateItems.Y)
                    End If
                    mCarte.Draw(GrBmp)
                    If mTranslateItems.X <> 0 Or mTranslateItems.Y <> 0 Then
                        GrBmp.TranslateTransform(-mTranslateItems.X, -mTranslateItems.Y)
                    End If
                End If

                DrawButtonBand(GrBmp)

                e.Graphics.DrawImage(bmp, 0, 0)
                Finally
                GrBmp.Dispose()
                bmp.Dispose()
                End Try
                ' The Finally block still disposes the bitmap and its Graphics. In Main mode the
                ' overlays, the frame and the temporary selection are not drawn.
                Exit Sub
            End If

            ' Later calls paint over earlier ones, so handles (Poignees) and temporary markers end
            ' up above the selection highlights and the map.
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
        Catch ex As Exception ' Non => rajouté pour gérer le cas du Rename du dossier rasters
        End Try

        ' Any exception in the map or overlay drawing is caught and ignored. The overlays after
        ' the failing call are skipped, but the frame, temporary selection, smoothing radius and
        ' button band below are still drawn.
        DrawCadre(e.Graphics)

        DessinRectangleSelectionTemporaire(e.Graphics)
        DrawRayonLissage(e.Graphics)
        DrawButtonBand(e.Graphics)
    End Sub
    ''' <summary>
    ''' Draws a leader line from the annotation's temporary position to that position plus its
    ''' relative offset. For example, (100,50) with offset (30,-20) ends at (130,30). The annotation
    ''' is then drawn with delegates that convert between screen and real coordinates through
    ''' mCarte.
    ''' </summary>
    Private Sub DrawSelectedAnnotationGPS(g As Graphics)
        If Not onMark Is Nothing Then
            Dim ptStart As Point = onMark.mPositionTemporaire
            Dim ptEnd As Point = New Point(onMark.mPositionTemporaire.X + onMark.mPositionRelative.X, _
                                           onMark.mPositionTemporaire.Y + onMark.mPositionRelative.Y)
            Dim _p As New Pen(Color.Black, 1)
            g.DrawLine(_p, ptStart, ptEnd)
            _p.Dispose()

            onMark.Draw(g, mCarte.Projection, New MyAnnotation.GetReelCoordonneesFromPTPBox(AddressOf mCarte.GetReelCoordonneesFromPTPBox), New MyAnnotation.GetPTPBoxFromReelCoordonnees(AddressOf mCarte.GetPTPBoxFromReelCoordonnees))
        End If
    End Sub
    ''' <summary>
    ''' Drawn only in the two InfosGPS modes and only when a GPS info box is selected.
    ''' </summary>
    Private Sub DrawSelectedInfosGPS(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieInfosGPS And _
            mMode <> Fonctions.ModificationMode.SelectionInfosGPS Then Exit Sub
        If Not onInfosGPS Is Nothing Then
            onInfosGPS.Draw(g)
        End If
    End Sub
    ''' <summary>
    ''' Outlines the selected GPS info box in blue. It puts diagonal resize arrows on the corners
    ''' (NW-SE on top-left and bottom-right, NE-SW on the other two), a move cross at the centre,
    ''' and a small blue marker on each of these five points.
    ''' </summary>
    Private Sub DrawPoigneesInfosGPS(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieInfosGPS And _
            mMode <> Fonctions.ModificationMode.SelectionInfosGPS Then Exit Sub
        If onInfosGPS Is Nothing Then Exit Sub

        Dim B As Rectangle = onInfosGPS.mBounds
        Dim _bord As New MyBordReseau("Bleu")
        _bord.DrawRectangle(g, B)

        Dim ptNO As New Point(B.Left, B.Top)
        Dim ptNE As New Point(B.Left + B.Width, B.Top)
        Dim ptSO As New Point(B.Left, B.Top + B.Height)
        Dim ptSE As New Point(B.Left + B.Width, B.Top + B.Height)

        DrawPanNWSE(g, ptNO.X, ptNO.Y)
        DrawPanNESW(g, ptNE.X, ptNE.Y)
        DrawPanNESW(g, ptSO.X, ptSO.Y)
        DrawPanNWSE(g, ptSE.X, ptSE.Y)

        ' The halves are Doubles converted implicitly to Integer with ties to even: Left 10 and
        ' Width 5 give 12.5, stored as 12.
        Dim ptC As New Point(B.Left + B.Width / 2, B.Top + B.Height / 2)
        DrawPanALL(g, ptC.X, ptC.Y)

        DrawCoin(g, RectFromCoin(ptNO, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptNE, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptSO, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptSE, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptC, 3), Color.Blue)
    End Sub
    ''' <summary>
    ''' Only the cached graph bitmap is drawn, stretched to Bounds. Nothing appears until that
    ''' bitmap exists.
    ''' </summary>
    Private Sub DrawSelectedGraphGPS(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieGraphGPS And _
            mMode <> Fonctions.ModificationMode.SelectionGRAPHGPS Then Exit Sub
        If Not onGraphGPS Is Nothing AndAlso Not onGraphGPS.mBMPGraph Is Nothing Then
            g.DrawImage(onGraphGPS.mBMPGraph, onGraphGPS.Bounds)
        End If
    End Sub
    ''' <summary>
    ''' Same handle layout as the GPS info box, placed around the GPS graph's Bounds.
    ''' </summary>
    Private Sub DrawPoigneesGraphGPS(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieGraphGPS And _
            mMode <> Fonctions.ModificationMode.SelectionGRAPHGPS Then Exit Sub
        If onGraphGPS Is Nothing Then Exit Sub

        Dim B As Rectangle = onGraphGPS.Bounds
        Dim _bord As New MyBordReseau("Bleu")
        _bord.DrawRectangle(g, B)

        Dim ptNO As New Point(B.Left, B.Top)
        Dim ptNE As New Point(B.Left + B.Width, B.Top)
        Dim ptSO As New Point(B.Left, B.Top + B.Height)
        Dim ptSE As New Point(B.Left + B.Width, B.Top + B.Height)

        DrawPanNWSE(g, ptNO.X, ptNO.Y)
        DrawPanNESW(g, ptNE.X, ptNE.Y)
        DrawPanNESW(g, ptSO.X, ptSO.Y)
        DrawPanNWSE(g, ptSE.X, ptSE.Y)

        Dim ptC As New Point(B.Left + B.Width / 2, B.Top + B.Height / 2)
        DrawPanALL(g, ptC.X, ptC.Y)

        DrawCoin(g, RectFromCoin(ptNO, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptNE, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptSO, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptSE, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(ptC, 3), Color.Blue)
    End Sub
    ''' <summary>
    ''' mSelCenter and mSelRadius are parallel lists read by the same index, so each centre needs a
    ''' radius at the same position. Centre (100,100) with radius 20 gives the disk rectangle
    ''' (80,80,40,40), filled and then outlined with the Legende style.
    ''' </summary>
    Private Sub DrawSelectedCartogramEnCours(g As Graphics)
        Dim BackColor As New MyPathBackground("Legende")
        If Not mSelCenter Is Nothing Then
            For i = 0 To mSelCenter.Count - 1
                Dim pt As MyTriPoint = mSelCenter.Item(i)
                Dim rayon As Double = mSelRadius.Item(i)
                Dim B As New Rectangle(pt.X - rayon, pt.Y - rayon, 2 * rayon, 2 * rayon)
                BackColor.Back.DrawDisque(g, B)
                BackColor.Bord.DrawDisque(g, B)
            Next
        End If
    End Sub
    Private Sub DrawSelectedFiche(g As Graphics)
        If Not onFiche Is Nothing Then onFiche.Draw(g, True)
    End Sub
    ''' <summary>
    ''' Draws every button-band symbol except those of type Doigt1. Both paint paths and DrawLight
    ''' call it last, so the band sits above the map.
    ''' </summary>
    Sub DrawButtonBand(g As Graphics)
        For i = 0 To mSymbolesButtonBandXml.Count - 1
            If mSymbolesButtonBandXml.Item(i).mType = MySymboleButtonBand.TypeBarres.Doigt1 Then Continue For
            mSymbolesButtonBandXml.Item(i).Draw(g)
        Next
    End Sub
    Private Sub DrawDistanceLignes(g As Graphics)
        ' Measured distances are shown only in the DistanceLignes, Zoom and Main modes.
        If mMode = Fonctions.ModificationMode.DistanceLignes Or _
           mMode = Fonctions.ModificationMode.Zoom Or _
           mMode = Fonctions.ModificationMode.Main Then

            ' Points are held in real coordinates and projected on every paint, so the path
            ' follows zoom and pan. One point gives no segment, only its dot; n points give n-1
            ' segments.
            If Not mDistancePts Is Nothing AndAlso mDistancePts.Count > 0 Then
                For i = 1 To mDistancePts.Count - 1
                    Dim pt1 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts.Item(i - 1))
                    Dim pt2 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts.Item(i))
                    Dim _p As New Pen(Color.Black, 1)
                    g.DrawLine(_p, pt1, pt2)
                    _p.Dispose()
                Next
                For i = 0 To mDistancePts.Count - 1
                    Dim pt As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts.Item(i))
                    ' Each vertex is a 4x4 red dot centred on the projected point.
                    Dim B As New Rectangle(pt.X - 2, pt.Y - 2, 4, 4)
                    g.FillEllipse(Brushes.Red, B)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each address's longitude and latitude go through FromLongLat into map coordinates, then
    ''' through GetPTPBoxFromReelCoordonnees onto the screen, and a marker is drawn there.
    ''' </summary>
    Private Sub DrawAdresses(g As Graphics)
        If mAdresses.Count > 0 Then
            For i = 0 To mAdresses.Count - 1
                Dim pt As MyTriPoint = FromLongLat(New PointF(mAdresses.Item(i).Longitude, mAdresses.Item(i).Latitude))
                Dim ptP As PointF = mCarte.GetPTPBoxFromReelCoordonnees(pt)
                If mAdresses.Item(i).Rayon > 0 Then
                    ' The radius is in map units. A point offset by Rayon along Y is projected,
                    ' and the screen distance gives the pixel radius, so the circle scales with
                    ' zoom. For example, ptP (200,200) and ptR (200,170) give radius 30 and the
                    ' rectangle (170,170,60,60).
                    Dim ptR As PointF = mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(pt.X, pt.Y + mAdresses.Item(i).Rayon))
                    Dim rayon As Double = Math.Sqrt((ptP.X - ptR.X) ^ 2 + (ptP.Y - ptR.Y) ^ 2)
                    Dim B As New Rectangle(ptP.X - rayon, ptP.Y - rayon, 2 * rayon, 2 * rayon)
                    Dim BackColor As New MyPathBackground("Legende")
                    BackColor.Back.DrawDisque(g, B)
                    BackColor.Bord.DrawDisque(g, B)
                End If
                ' The marker is a 10x10 square centred on the address, drawn in the configured
                ' hover marker style.
                Dim Rect As New Rectangle(ptP.X - 5, ptP.Y - 5, 10, 10)
                Dim _Puce As New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolPuce)
                _Puce.DrawPuce(g, Rect)
            Next
        End If
    End Sub
    Private Sub DrawCadre(g As Graphics)
        ' Width-1 and Height-1 keep the outline's right and bottom edges inside the panel: a
        ' 300x200 panel is outlined from (0,0) to (299,199).
        g.DrawRectangle(Pens.Black, New Rectangle(0, 0, Me.P.Width - 1, Me.P.Height - 1))
    End Sub
    Private Sub DrawLegendeGraphVilles(g As Graphics)
        If Not onGraph Is Nothing Then
            onGraph.Draw(g)
        End If
        If Not onGraphDiag Is Nothing Then
            onGraphDiag.Draw(g)
        End If
    End Sub
    Private Sub DrawOnFleche(g As Graphics)
        ' The north arrow is redrawn here only while it is being moved.
        If mMode = Fonctions.ModificationMode.DeplacementFlecheNord Then
            mCarte.mFlecheNord.Draw(g, mCarte)
        End If
    End Sub
    Private Sub DrawRayonLissage(g As Graphics)
        ' A radius of zero or less hides the preview. Otherwise a red dash-dot square with side
        ' mRayonLissage is centred on the control. For example, a 400x300 control with 50 gives
        ' (175,125,50,50).
        If mRayonLissage <= 0 Then Exit Sub
        Dim B As New Rectangle(Me.Width / 2 - mRayonLissage / 2, Me.Height / 2 - mRayonLissage / 2, mRayonLissage, mRayonLissage)
        Dim _p As New Pen(Color.Red, 1)
        _p.DashStyle = Drawing2D.DashStyle.DashDotDot
        g.DrawRectangle(_p, B)
        _p.Dispose()
    End Sub
    ''' <summary>
    ''' Needs both dimensions positive. The area is filled with white at alpha 102 (40% opaque),
    ''' outlined in solid black, then overlaid with white 2-on/2-off dashes.
    ''' </summary>
    Friend Sub DessinRectangleSelectionTemporaire(g As Graphics)
        If mTempRectSelection.Width > 0 And mTempRectSelection.Height > 0 Then
            Dim _Brush As New SolidBrush(Color.FromArgb(102, Color.White))
            Dim p As New Pen(Color.Black, 2)
            Dim p2 As New Pen(Color.White, 2)
            p2.DashStyle = Drawing2D.DashStyle.Custom
            ' Timer counts seconds since midnight. When its whole-second part is even, the dashes
            ' shift by 2, so repaints in alternating seconds move the dash pattern. For example,
            ' 37.8 floors to 37 (odd, no shift) and 38.2 floors to 38 (shifted).
            Dim T As Double = Microsoft.VisualBasic.DateAndTime.Timer
            Dim dashvalues As Single() = {2, 2}
            p2.DashPattern = dashvalues
            Dim iT As Integer = Math.Floor(T)
            If (Not ((iT / 2) <> Int(iT / 2))) Then
                p2.DashOffset = 2
            End If

            ' An ellipse is drawn in circle selection mode and a rectangle in every other mode.
            ' Outlines use the rectangle rounded to whole pixels.
            If mMode = Fonctions.ModificationMode.SelectionCercle Then
                g.FillEllipse(_Brush, mTempRectSelection)
                g.DrawEllipse(p, Rectangle.Round(mTempRectSelection))
                g.DrawEllipse(p2, Rectangle.Round(mTempRectSelection))
            Else
                g.FillRectangle(_Brush, mTempRectSelection)
                g.DrawRectangle(p, Rectangle.Round(mTempRectSelection))
                g.DrawRectangle(p2, Rectangle.Round(mTempRectSelection))
            End If

            _Brush.Dispose()
            p.Dispose()
            p2.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Skipped when either dimension is zero or negative. Otherwise the hovered rectangle gets a
    ''' red outline, a move cross and a red marker at its centre.
    ''' </summary>
    Private Sub DessinRectangleIsOn(g As Graphics)
        If mRectIsOn.Width <= 0 Or mRectIsOn.Height <= 0 Then Exit Sub
        Dim p As New Pen(Color.Red, 2)
        p.DashStyle = Drawing2D.DashStyle.Solid
        g.DrawRectangle(p, mRectIsOn)
        Dim ptC As New Point(mRectIsOn.X + mRectIsOn.Width / 2, mRectIsOn.Y + mRectIsOn.Height / 2)
        DrawPanALL(g, ptC.X, ptC.Y)
        DrawCoin(g, RectFromCoin(ptC, 3), Color.Red)
        p.Dispose()
    End Sub
    'indique que la carte est en cours de chargement
    Friend Sub DrawChargementPointsEnCours(g As Graphics)
        ' The loading indicator is drawn only while IsChargementPointsEnCours is set.
        If Not IsChargementPointsEnCours Then Exit Sub

        ' The symbol is opened again on every paint while loading.
        Dim _symbol As SELRAZO.Config.Symboles.MySymbole = SELRAZO.Config.Symboles.MySymbole.Open("CarteVierge", True)

        ' The 100x100 symbol is centred in the visible clip bounds. Bounds of (0,0,600,400) put
        ' its centre at (300,200) and its target at (250,150,100,100).
        Dim wh = 100
        Dim RectSource As System.Drawing.RectangleF = g.VisibleClipBounds
        Dim Center As New PointF(RectSource.X + RectSource.Width / 2, RectSource.Y + RectSource.Height / 2)
        Dim RectDest As New RectangleF(Center.X - wh / 2, Center.Y - wh / 2, wh, wh)
        _symbol.Draw(g, RectDest)
    End Sub

#End Region

End Class
