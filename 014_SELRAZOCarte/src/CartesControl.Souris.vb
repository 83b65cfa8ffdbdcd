Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config.Index
Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Carte.Fonctions

''' <summary>
''' The map's own mouse handling: what a press, a move and a double click do in each mode. The
''' release is in CartesControl.Evenements.vb (P_MouseUp); each drag started here is ended there by the
''' matching ...Fin member.
''' </summary>
Partial Public Class CartesControl

#Region "Souris : appui"

    ''' <summary>
    ''' A left press records the anchor point (mPoint) and starts the drag of the current mode;
    ''' in normal mode it picks what lies under the cursor (label, report, table, legend, title,
    ''' scale, inset, image, chart, object, GPS item) in that order and, when nothing is hit,
    ''' starts a selection shape. A right press only chooses the context menu shown on release.
    ''' The second press of a double click is left to P_DoubleClick.
    ''' </summary>
    Friend Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If mIsSymbolBarreHandle Then Exit Sub
        If Not IsCCHandled Then Exit Sub
        If IsLockZoom Then Exit Sub
        If IsDessinEnCours Then Exit Sub

        mPoint = e.Location
        mPointDock = e.Location

        If e.Button = MouseButtons.Right Then
            ChoixMenuContextuel(e.X, e.Y)
            Exit Sub
        End If
        If e.Button <> MouseButtons.Left Then Exit Sub
        If e.Clicks = 2 Then Exit Sub

        Select Case mMode
            Case ModificationMode.Main
                mTranslateItems = Point.Empty
                P.Cursor = CURHandGrip
                Exit Sub
            Case ModificationMode.Zoom, ModificationMode.SelectionAuClick, ModificationMode.DessinVilles
                ' These act on release.
                Exit Sub
            Case ModificationMode.DistanceLignes
                If mDistancePts Is Nothing Then mDistancePts = New MyTriPointArray
                mDistancePts.Add(mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y))
                P.Invalidate()
                Exit Sub
            Case ModificationMode.DessinObjets
                If mSelObjet IsNot Nothing Then
                    Select Case mSelObjet.mType
                        Case MyObjet.TypeObjet.Rectangle, MyObjet.TypeObjet.Ellipse
                            mSelObjet.Rect = New Rectangle(e.X, e.Y, 0, 0)
                    End Select
                End If
                Exit Sub
            Case ModificationMode.DeplacementSelection
                mTranslateItems = Point.Empty
                P.Cursor = Cursors.SizeAll
                Exit Sub
            Case ModificationMode.DeplacementPucesCarte, ModificationMode.ModifieCadreDessin
                If IsOnCoinCarte(e.X, e.Y) Then
                    mMode = ModificationMode.TailleFenetre
                    Exit Sub
                End If
                Dim Bord As TypeDeBordObjet = IsOnCoinCadreDessin(e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeCADREDESSIN = CType(Bord, ModeDeplacement)
                    mMode = ModificationMode.ModifieCadreDessin
                    Exit Sub
                End If
                If mMode = ModificationMode.ModifieCadreDessin Then
                    ' A press away from the frame ends its adjustment.
                    mModeCADREDESSIN = ModeDeplacement.Normal
                    mMode = ModificationMode.Normal
                    P.Invalidate()
                End If
                Exit Sub
            Case ModificationMode.ModifieTitre, ModificationMode.SelectionTitre
                Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(onTitre, e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeTITRE = CType(Bord, ModeDeplacementObjets)
                    Exit Sub
                End If
                TermineDeplacementTitre()
            Case ModificationMode.ModifieEchelle, ModificationMode.SelectionEchelle
                Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(mCarte.mEchelle, e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeECHELLE = CType(Bord, ModeDeplacementObjets)
                    Exit Sub
                End If
                TermineDeplacementEchelle()
            Case ModificationMode.ModifieGraphLegende, ModificationMode.SelectionGraphLegende
                Dim CF As MyCoucheFactory = GetCoucheFactorySelected()
                If CF IsNot Nothing AndAlso CF.Intervals IsNot Nothing Then
                    Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(CF.Intervals.mGraphLegend, e.X, e.Y)
                    If Bord <> TypeDeBordObjet.NullePart Then
                        mModeGRAPHLEGENDE = CType(Bord, ModeDeplacementObjets)
                        Exit Sub
                    End If
                End If
                TermineDeplacementGraphLegende()
            Case ModificationMode.ModifieObjets, ModificationMode.SelectionObjet
                Dim Bord As TypeDeBordObjet = IsOnBorderOBJET(e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeOBJET = CType(Bord, ModeDeplacementObjets)
                    Exit Sub
                End If
                TermineDeplacementOBJET()
            Case ModificationMode.ModifieGraphique, ModificationMode.SelectionGraphique
                Dim Bord As TypeDeBordObjet = IsOnBorderGRAPHIQUE(e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeGRAPHIQUE = CType(Bord, ModeDeplacementObjets)
                    Exit Sub
                End If
                TermineDeplacementGRAPHIQUE()
            Case ModificationMode.ModifieEncart, ModificationMode.SelectionEncart
                Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(mSelEncart, e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeENCART = CType(Bord, ModeDeplacementDupliquees)
                    Exit Sub
                End If
                TermineDeplacementEncart()
            Case ModificationMode.ModifieImage, ModificationMode.SelectionImage
                Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(onImage, e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeIMAGE = CType(Bord, ModeDeplacementImage)
                    Exit Sub
                End If
                TermineDeplacementImage()
            Case ModificationMode.ModifieGraphGPS, ModificationMode.SelectionGRAPHGPS
                Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(onGraphGPS, e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeGRPAPHGPS = CType(Bord, ModeDeplacementDupliquees)
                    Exit Sub
                End If
                TermineDeplacementGraphGPS()
            Case ModificationMode.ModifieInfosGPS, ModificationMode.SelectionInfosGPS
                Dim Bord As TypeDeBordObjet = IsOnBorderInfosGPS(e.X, e.Y)
                If Bord <> TypeDeBordObjet.NullePart Then
                    mModeGRPAPHGPS = CType(Bord, ModeDeplacementDupliquees)
                    Exit Sub
                End If
                TermineDeplacementInfosGPS()
            Case ModificationMode.Normal, ModificationMode.IsOnCoinCarte
            Case Else
                Exit Sub
        End Select

        ' Normal mode, or a press that left the item being adjusted.
        DebutModeNormal(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Picks the item under (x, y) and enters the mode that moves it; with nothing hit, a
    ''' selection shape (rectangle, circle or lasso, after Fonctions.mSelectionMode) starts at the
    ''' point.
    ''' </summary>
    Private Sub DebutModeNormal(ByVal x As Integer, ByVal y As Integer)
        Dim CF As MyCoucheFactory = GetCoucheFactorySelected()

        ' The information cards handle their own presses.
        If mCarte.IsOnFiche(x, y) Then Exit Sub
        If mCarte.onFiche IsNot Nothing AndAlso mCarte.onFiche.IsOnToolBar(x, y) Then Exit Sub

        If IsOnEtiquette(x, y) Then
            mPointEtiquette = New Point(x, y)
            DefinitionDeplacementEtiquetteDebut(CShort(x), CShort(y))
            Exit Sub
        End If

        If mCarte.IsOnRapport(x, y) Then
            mSelRapp = mCarte.GetRapport(x, y)
            If mSelRapp IsNot Nothing Then
                mMode = ModificationMode.DeplacementRapport
                Exit Sub
            End If
        End If

        If mCarte.mTableaux IsNot Nothing AndAlso mCarte.mTableaux.IsOnTableau(x, y) Then
            mSelTableau = mCarte.mTableaux.GetTableau(x, y)
            If mSelTableau IsNot Nothing Then
                mMode = ModificationMode.DeplacementTableau
                Exit Sub
            End If
        End If

        If mCarte.mTracesGPS IsNot Nothing Then
            If mCarte.mTracesGPS.IsOnMark(x, y) Then
                onMark = mCarte.mTracesGPS.GetMark(x, y)
                If onMark IsNot Nothing Then
                    mMode = ModificationMode.DeplacementAnnotation
                    Exit Sub
                End If
            End If
            If mCarte.mTracesGPS.IsOnInfos(x, y) Then
                onInfosGPS = mCarte.mTracesGPS.GetInfos(x, y)
                If onInfosGPS IsNot Nothing Then
                    mModeGRPAPHGPS = ModeDeplacementDupliquees.Milieu
                    mMode = ModificationMode.SelectionInfosGPS
                    P.Invalidate()
                    Exit Sub
                End If
            End If
            If mCarte.mTracesGPS.IsOnGraph(x, y) Then
                onGraphGPS = mCarte.mTracesGPS.GetGraph(x, y)
                If onGraphGPS IsNot Nothing Then
                    mModeGRPAPHGPS = ModeDeplacementDupliquees.Milieu
                    mMode = ModificationMode.SelectionGRAPHGPS
                    P.Invalidate()
                    Exit Sub
                End If
            End If
        End If

        If CF IsNot Nothing Then
            If mCarte.IsOnLegendeAnalyse(CF, x, y) Then
                onLegende = CType(CF.Intervals.mLegends.Clone, Legendes.MyLegends)
                mRectIsOn = onLegende.Bounds
                mMode = ModificationMode.DeplacementLegende
                Exit Sub
            End If
            If mCarte.IsOnLegendeGraph(CF, x, y) Then
                mModeGRAPHLEGENDE = ModeDeplacementObjets.Milieu
                mMode = ModificationMode.SelectionGraphLegende
                P.Invalidate()
                Exit Sub
            End If
            If mCarte.IsOnLegendeGraphDiagramme(CF, x, y) Then
                onGraphDiag = CType(CF.Graphs.GraphLegend.Clone, Couches.Diagrammes.MyGraphDiagrammeLegend)
                mMode = ModificationMode.DeplacementGraphDiagramme
                Exit Sub
            End If
            If mCarte.IsOnLegendeDiagrammes(CF, x, y) Then
                onLegende = CType(CF.Graphs.Legend.Clone, Legendes.MyLegends)
                mRectIsOn = onLegende.Bounds
                mMode = ModificationMode.DeplacementLegendeDiagrammes
                Exit Sub
            End If
            If mCarte.IsOnLegendeCouches(CF, x, y) Then
                onLegende = CType(mCarte.mListeCouches.Legende.Clone, Legendes.MyLegends)
                mRectIsOn = onLegende.Bounds
                mMode = ModificationMode.DeplacementLegendePolygones
                Exit Sub
            End If
        End If
        If mCarte.IsOnLegendeIcones(x, y) Then
            onLegende = CType(mCarte.mIcones.mLegend.Clone, Legendes.MyLegends)
            mMode = ModificationMode.DeplacementLegendeIcones
            Exit Sub
        End If

        If IsOnDockable(mCarte.mFlecheNord, x, y) Then
            mMode = ModificationMode.DeplacementFlecheNord
            Exit Sub
        End If

        If mCarte.mTitre2 IsNot Nothing Then
            onTitre = mCarte.mTitre2.GetTitre(x, y)
            If onTitre IsNot Nothing Then
                mModeTITRE = ModeDeplacementObjets.Milieu
                mMode = ModificationMode.SelectionTitre
                P.Invalidate()
                Exit Sub
            End If
        End If

        If IsOnDockable(mCarte.mEchelle, x, y) Then
            mModeECHELLE = ModeDeplacementObjets.Milieu
            mMode = ModificationMode.SelectionEchelle
            P.Invalidate()
            Exit Sub
        End If

        If IsOnENCART(x, y) Then
            mSelEncart = mCarte.mEncart.GetEncart(x, y)
            If mSelEncart IsNot Nothing Then
                mModeENCART = ModeDeplacementDupliquees.Milieu
                mMode = ModificationMode.SelectionEncart
                P.Invalidate()
                Exit Sub
            End If
        End If

        If IsOnIMAGE(x, y) Then
            onImage = mCarte.mImages.GetImage(x, y)
            If onImage IsNot Nothing Then
                mModeIMAGE = ModeDeplacementImage.Milieu
                mMode = ModificationMode.SelectionImage
                P.Invalidate()
                Exit Sub
            End If
        End If

        If mCarte.mGraphiques IsNot Nothing AndAlso mCarte.mGraphiques.IsOnGraph(x, y) Then
            mSelGraphique = mCarte.mGraphiques.GetGraph(x, y)
            If mSelGraphique IsNot Nothing Then
                mModeGRAPHIQUE = ModeDeplacementObjets.Milieu
                mMode = ModificationMode.SelectionGraphique
                P.Invalidate()
                Exit Sub
            End If
        End If

        Dim Obj As MyObjet = GetObjetSurvole(x, y)
        If Obj IsNot Nothing Then
            mSelObjet = Obj
            mModeOBJET = ModeDeplacementObjets.Milieu
            mMode = ModificationMode.SelectionObjet
            P.Invalidate()
            Exit Sub
        End If

        ' Nothing under the cursor: a selection shape starts on the selected layer.
        If CF IsNot Nothing Then
            DefinitionSelectionDebut()
            mTempRectSelection = New RectangleF(x, y, 0, 0)
            If mSelectionMode = SelectionMode.Lasso Then
                If mLassoPath IsNot Nothing Then mLassoPath.Dispose()
                mLassoPath = New GraphicsPath
                mLassoLastPoint = New Point(x, y)
            End If
            mMode = ModificationMode.SelectionShape
        End If
    End Sub

    ''' <summary>
    ''' The first object, in any group, whose outline is near (x, y); Nothing when none.
    ''' </summary>
    Private Function GetObjetSurvole(ByVal x As Integer, ByVal y As Integer) As MyObjet
        If mCarte.mObjets Is Nothing Then Return Nothing
        For Each kvp As DictionaryEntry In mCarte.mObjets
            Dim LObj As MyObjets = DirectCast(kvp.Value, MyObjets)
            For i As Integer = 0 To LObj.Count - 1
                If LObj(i).IsOnObject(x, y) Then Return LObj(i)
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' True when the element is shown and (x, y) lies in its bounds.
    ''' </summary>
    Private Function IsOnDockable(ByVal ID As IDockable, ByVal x As Integer, ByVal y As Integer) As Boolean
        If ID Is Nothing Then Return False
        Try
            If Not ID.IsAffiche Then Return False
            Return ID.Bounds.Contains(x, y)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Chooses the context menu for a right press at (x, y): the item under the cursor has its
    ''' own menu; otherwise the zoom menu in the zoom and hand modes, the selection menu when the
    ''' layer has a selection, and the map menu.
    ''' </summary>
    Private Sub ChoixMenuContextuel(ByVal x As Integer, ByVal y As Integer)
        Dim CF As MyCoucheFactory = GetCoucheFactorySelected()

        ' The information cards show their own menu.
        If mCarte.IsOnFiche(x, y) Then Exit Sub
        If mCarte.onFiche IsNot Nothing AndAlso mCarte.onFiche.IsOnToolBar(x, y) Then Exit Sub

        If mMode = ModificationMode.Zoom Or mMode = ModificationMode.Main Then
            ContexteMenuZOOM()
            Exit Sub
        End If
        If IsOnEtiquette(x, y) Then
            mPointEtiquette = New Point(x, y)
            ContexteMenuETIQUETTES(x, y)
            Exit Sub
        End If
        If mCarte.mTableaux IsNot Nothing AndAlso mCarte.mTableaux.IsOnTableau(x, y) Then
            ContexteMenuTableau()
            Exit Sub
        End If
        If mCarte.IsOnRapport(x, y) Then
            ContexteMenuRapport()
            Exit Sub
        End If
        If mCarte.mTracesGPS IsNot Nothing Then
            If mCarte.mTracesGPS.IsOnMark(x, y) Then
                onMark = mCarte.mTracesGPS.GetMark(x, y)
                ContexteMenuAnnotationGPS()
                Exit Sub
            End If
            If mCarte.mTracesGPS.IsOnInfos(x, y) Then
                onInfosGPS = mCarte.mTracesGPS.GetInfos(x, y)
                ContexteMenuInfosGPS()
                Exit Sub
            End If
            If mCarte.mTracesGPS.IsOnGraph(x, y) Then
                onGraphGPS = mCarte.mTracesGPS.GetGraph(x, y)
                ContexteMenuGRAPHGPS()
                Exit Sub
            End If
        End If
        If CF IsNot Nothing Then
            If mCarte.IsOnLegendeAnalyse(CF, x, y) Or mCarte.IsOnLegendeGraph(CF, x, y) Then
                ContexteMenuGraph()
                Exit Sub
            End If
            If mCarte.IsOnLegendeDiagrammes(CF, x, y) Or mCarte.IsOnLegendeGraphDiagramme(CF, x, y) Then
                ContexteMenuGraphIA()
                Exit Sub
            End If
            If mCarte.IsOnLegendeCouches(CF, x, y) Then
                ContexteMenuLegendeIA()
                Exit Sub
            End If
        End If
        If IsOnDockable(mCarte.mFlecheNord, x, y) Then
            ContexteMenuFlecheNord()
            Exit Sub
        End If
        If mCarte.mTitre2 IsNot Nothing AndAlso mCarte.mTitre2.GetTitre(x, y) IsNot Nothing Then
            ContexteMenuTitre()
            Exit Sub
        End If
        If IsOnDockable(mCarte.mEchelle, x, y) Then
            ContexteMenuEchelle()
            Exit Sub
        End If
        If IsOnENCART(x, y) Then
            ContexteMenuENCART()
            Exit Sub
        End If
        If IsOnIMAGE(x, y) Then
            onImage = mCarte.mImages.GetImage(x, y)
            ContexteMenuIMAGE()
            Exit Sub
        End If
        If mCarte.mGraphiques IsNot Nothing AndAlso mCarte.mGraphiques.IsOnGraph(x, y) Then
            mSelGraphique = mCarte.mGraphiques.GetGraph(x, y)
            ContexteMenuGRAPHIQUE()
            Exit Sub
        End If
        If CF IsNot Nothing AndAlso CF.SelectedIDs.Count > 0 Then
            ContexteMenuSELECTION()
            Exit Sub
        End If
        ContexteMenuCarte()
    End Sub

#End Region

#Region "Souris : déplacement"

    ''' <summary>
    ''' Without a button the move only updates the status panel, the hovered item, the cards and
    ''' the cursor; with the left button held it carries on the drag started by P_MouseDown.
    ''' </summary>
    Friend Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If mIsSymbolBarreHandle Then Exit Sub
        If Not IsCCHandled Then Exit Sub
        If IsLockZoom Then Exit Sub
        If IsDessinEnCours Then Exit Sub

        mPointDock = e.Location
        AfficheDonnesPanel(mCarte, e.X, e.Y)

        If mMode = ModificationMode.DessinVilles AndAlso mSelVille IsNot Nothing Then
            DessinVillesEnCours(e.X, e.Y)
        End If

        If e.Button = MouseButtons.None Then
            SurvolSansBouton(e.X, e.Y)
            Exit Sub
        End If
        If e.Button <> MouseButtons.Left Then Exit Sub

        Dim x As Integer = e.X, y As Integer = e.Y
        Select Case mMode
            Case ModificationMode.Main, ModificationMode.DeplacementSelection
                mTranslateItems = New Point(x - mPoint.X, y - mPoint.Y)
                P.Invalidate()
            Case ModificationMode.SelectionShape
                DefinitionSelectionEnCours(x, y)
            Case ModificationMode.DessinObjets
                If mSelObjet IsNot Nothing Then
                    Select Case mSelObjet.mType
                        Case MyObjet.TypeObjet.Rectangle, MyObjet.TypeObjet.Ellipse
                            mSelObjet.Rect = Rectangle.FromLTRB(Math.Min(x, mPoint.X), Math.Min(y, mPoint.Y), Math.Max(x, mPoint.X), Math.Max(y, mPoint.Y))
                            P.Invalidate()
                    End Select
                End If
            Case ModificationMode.DeplacementEtiquette
                DefinitionDeplacementEtiquetteEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementRapport
                If mSelRapp IsNot Nothing Then DefinitionDeplacementRapportEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementTableau
                If mSelTableau IsNot Nothing Then DefinitionDeplacementTableauEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementLegende
                DefinitionDeplacementLegendeEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementLegendeDiagrammes
                DefinitionDeplacementLegendeDiagrammesEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementGraphDiagramme
                If onGraphDiag IsNot Nothing Then DefinitionDeplacementDiagrammeGraphEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementLegendePolygones
                DefinitionDeplacementLegendeCouchesEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementLegendeIcones
                If onLegende IsNot Nothing Then DefinitionDeplacementLegendeIconesEnCours(CShort(x), CShort(y))
            Case ModificationMode.DeplacementFlecheNord
                DeplacementIDockableEnCours(mCarte.mFlecheNord, ModeDeplacementObjet.Milieu, x, y)
            Case ModificationMode.DeplacementAnnotation
                If onMark IsNot Nothing Then
                    ' The annotation stays tied to its point on the trace; only its offset follows
                    ' the cursor, as for a label.
                    onMark.mPositionRelative = New Point(x - onMark.mPositionTemporaire.X, y - onMark.mPositionTemporaire.Y)
                    P.Invalidate()
                End If
            Case ModificationMode.ModifieTitre, ModificationMode.SelectionTitre
                If onTitre IsNot Nothing Then DeplacementCoinTitreEnCours(x, y)
            Case ModificationMode.ModifieEchelle, ModificationMode.SelectionEchelle
                DeplacementIDockableEnCours(mCarte.mEchelle, CType(mModeECHELLE, ModeDeplacementObjet), x, y)
            Case ModificationMode.ModifieGraphLegende, ModificationMode.SelectionGraphLegende
                Dim CF As MyCoucheFactory = GetCoucheFactorySelected()
                If CF IsNot Nothing AndAlso CF.Intervals IsNot Nothing Then
                    DeplacementIDockableEnCours(CF.Intervals.mGraphLegend, CType(mModeGRAPHLEGENDE, ModeDeplacementObjet), x, y)
                End If
            Case ModificationMode.ModifieObjets, ModificationMode.SelectionObjet
                If mSelObjet IsNot Nothing Then DeplacementCoinObjetEnCours(x, y)
            Case ModificationMode.ModifieGraphique, ModificationMode.SelectionGraphique
                If mSelGraphique IsNot Nothing Then DeplacementCoinGraphiqueEnCours(x, y)
            Case ModificationMode.ModifieEncart, ModificationMode.SelectionEncart
                If mSelEncart IsNot Nothing Then DeplacementCoinEncartEnCours(x, y)
            Case ModificationMode.ModifieImage, ModificationMode.SelectionImage
                If onImage IsNot Nothing Then DeplacementCoinImageEnCours(x, y)
            Case ModificationMode.ModifieGraphGPS, ModificationMode.SelectionGRAPHGPS
                If onGraphGPS IsNot Nothing Then DeplacementCoinGraphGPSEnCours(x, y)
            Case ModificationMode.ModifieInfosGPS, ModificationMode.SelectionInfosGPS
                If onInfosGPS IsNot Nothing Then DeplacementCoinInfosGPSEnCours(x, y)
            Case ModificationMode.ModifieCadreDessin
                DeplacementCoinCadreDessinEnCours(x, y)
            Case ModificationMode.TailleFenetre
                DefinitionTailleFenetreEnCours(Math.Max(x, 50), Math.Max(y, 50))
        End Select
    End Sub

    ''' <summary>
    ''' Hover: the item under the cursor is highlighted when the highlight is on, the cards follow
    ''' the items, and the cursor tells what a press would grab.
    ''' </summary>
    Private Sub SurvolSansBouton(ByVal x As Integer, ByVal y As Integer)
        Dim CF As MyCoucheFactory = GetCoucheFactorySelected()

        If IsDrawOnSurvol AndAlso IsModeNormal() AndAlso CF IsNot Nothing Then
            Dim OldIndice As Integer = mSelectedIndice
            ' -1 off every item; unlike IsOnItem it also answers for a layer without spatial index
            ' (a map of web tiles alone has no zone).
            mSelectedIndice = CF.GetItemIndice(x, y)
            If OldIndice <> mSelectedIndice Then P.Invalidate()
        End If

        If IsModeNormal() Then onMoveOnToolTip(x, y)

        Select Case mMode
            Case ModificationMode.DeplacementPucesCarte, ModificationMode.ModifieCadreDessin
                If IsOnCoinCarte(x, y) Then
                    P.Cursor = Cursors.SizeNWSE
                ElseIf IsOnCoinCadreDessin(x, y) <> TypeDeBordObjet.NullePart Then
                    P.Cursor = Cursors.SizeAll
                Else
                    P.Cursor = Cursors.Default
                End If
            Case ModificationMode.Normal, ModificationMode.IsOnCoinCarte
                If IsOnEtiquette(x, y) Then
                    P.Cursor = Cursors.SizeAll
                ElseIf Fonctions.mSelectionMode = Fonctions.SelectionMode.Lasso Or Fonctions.mSelectionMode = Fonctions.SelectionMode.Cercle Then
                    P.Cursor = Cursors.Cross
                Else
                    P.Cursor = Cursors.Default
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Moves or resizes a placed element (scale bar, north arrow, chart legend) while its handle
    ''' is dragged: a docked element only leaves its anchor past 100 pixels, as the other
    ''' elements do, and then shows the docking targets.
    ''' </summary>
    Private Sub DeplacementIDockableEnCours(ByVal ID As IDockable, ByVal Mode As ModeDeplacementObjet, ByVal x As Integer, ByVal y As Integer)
        If ID Is Nothing Then Exit Sub
        Dim R As Rectangle = GetRectangleIDockableEnCours(ID, Mode, x, y)
        If R <> ID.Bounds Then
            ID.Bounds = R
        End If
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Resizes or moves the drawing frame by the handle grabbed (mModeCADREDESSIN); the map is
    ''' redrawn in the new frame on release.
    ''' </summary>
    Private Sub DeplacementCoinCadreDessinEnCours(ByVal x As Integer, ByVal y As Integer)
        Dim R As Rectangle = mCarte.mCadreDessin
        Select Case mModeCADREDESSIN
            Case ModeDeplacement.CoinBasDroit
                R = Rectangle.FromLTRB(R.Left, R.Top, x, y)
            Case ModeDeplacement.CoinBasGauche
                R = Rectangle.FromLTRB(x, R.Top, R.Right, y)
            Case ModeDeplacement.CoinHautDroit
                R = Rectangle.FromLTRB(R.Left, y, x, R.Bottom)
            Case ModeDeplacement.CoinHautGauche
                R = Rectangle.FromLTRB(x, y, R.Right, R.Bottom)
            Case ModeDeplacement.MilieuBas
                R = Rectangle.FromLTRB(R.Left, R.Top, R.Right, y)
            Case ModeDeplacement.MilieuHaut
                R = Rectangle.FromLTRB(R.Left, y, R.Right, R.Bottom)
            Case ModeDeplacement.MilieuGauche
                R = Rectangle.FromLTRB(x, R.Top, R.Right, R.Bottom)
            Case ModeDeplacement.MilieuDroit
                R = Rectangle.FromLTRB(R.Left, R.Top, x, R.Bottom)
            Case ModeDeplacement.Milieu
                R.X = CInt(x - R.Width / 2)
                R.Y = CInt(y - R.Height / 2)
            Case Else
                Exit Sub
        End Select
        ' A frame never turns inside out.
        If R.Width < 10 Or R.Height < 10 Then Exit Sub
        mCarte.SetCadreDessin(R)
        P.Invalidate()
    End Sub

#End Region

#Region "Souris : fins de déplacement"

    ''' <summary>
    ''' End of a hand drag: the map is moved by the distance dragged and redrawn there.
    ''' </summary>
    Private Sub DeplacementMainFin()
        Dim Delta As Point = mTranslateItems
        mTranslateItems = Point.Empty
        If Delta.X = 0 And Delta.Y = 0 Then
            P.Invalidate()
            Exit Sub
        End If
        mCarte.Translate(Delta.X, Delta.Y)
        If mCarte.mOpenRaster IsNot Nothing AndAlso mCarte.mOpenRaster.IsActive Then
            mCarte.mOpenRaster.Redraw()
            mCarte.RedrawBMPFinal()
        End If
        P.Invalidate()
        onMainMoved()
    End Sub

    ''' <summary>
    ''' Release in the object drawing mode: a rectangle or an ellipse takes the box dragged from
    ''' the press; the other shapes get the release point as their next vertex. The object is
    ''' stored by the drawing window (DessinObjets).
    ''' </summary>
    Private Sub DessinObjetRectangleFin(ByVal x As Integer, ByVal y As Integer)
        If mSelObjet Is Nothing Then Exit Sub
        Select Case mSelObjet.mType
            Case MyObjet.TypeObjet.Rectangle, MyObjet.TypeObjet.Ellipse
                mSelObjet.Rect = Rectangle.FromLTRB(Math.Min(x, mPoint.X), Math.Min(y, mPoint.Y), Math.Max(x, mPoint.X), Math.Max(y, mPoint.Y))
            Case Else
                mSelObjet.AddPoint(CShort(x), CShort(y))
        End Select
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' End of the resize of the map window by its corner: the map is laid out again at the new
    ''' size and the handles mode goes on.
    ''' </summary>
    Private Sub DefinitionTailleFenetreFin(ByVal x As Integer, ByVal y As Integer)
        DefinitionTailleFenetreEnCours(Math.Max(x, 50), Math.Max(y, 50))
        mCarte.SetSize(Me.Width, Me.Height)
        mCarte.ReDraw(Me.Width, Me.Height)
        GenereSyntaxeTAILLECADRE(P.Width, P.Height)
        mMode = ModificationMode.DeplacementPucesCarte
        P.Cursor = Cursors.Default
        P.Invalidate()
    End Sub

#End Region

#Region "Sélection en cours"

    ''' <summary>
    ''' The rectangle runs from the press point to (x, y) in any direction.
    ''' </summary>
    Public Sub DefinitionSelectionRectangleEnCours(ByVal x As Integer, ByVal y As Integer)
        mTempRectSelection = RectangleF.FromLTRB(Math.Min(x, mPoint.X), Math.Min(y, mPoint.Y), Math.Max(x, mPoint.X), Math.Max(y, mPoint.Y))
        AfficheDistancePanel()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The circle is centred on the press point (mPoint) and passes through (x, y);
    ''' mTempRectSelection is its bounding square.
    ''' </summary>
    Public Sub DefinitionSelectionCercleEnCours(ByVal x As Integer, ByVal y As Integer)
        Dim Rayon As Single = CSng(Math.Sqrt((x - mPoint.X) ^ 2 + (y - mPoint.Y) ^ 2))
        mTempRectSelection = New RectangleF(mPoint.X - Rayon, mPoint.Y - Rayon, 2 * Rayon, 2 * Rayon)
        AfficheDistancePanel()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Each move adds the segment from the last point to (x, y); mTempRectSelection follows the
    ''' bounds of the lasso so far.
    ''' </summary>
    Public Sub DefinitionSelectionLassoEnCours(ByVal x As Integer, ByVal y As Integer)
        If mLassoPath Is Nothing Then
            mLassoPath = New GraphicsPath
            mLassoLastPoint = mPoint
        End If
        If mLassoLastPoint.X = x And mLassoLastPoint.Y = y Then Exit Sub
        mLassoPath.AddLine(mLassoLastPoint, New Point(x, y))
        mLassoLastPoint = New Point(x, y)
        mTempRectSelection = mLassoPath.GetBounds()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The candidates of the lasso's bounding box are kept when they fall in the closed lasso,
    ''' by the same rules as the circle (position for points and flows, else after
    ''' mIntersection).
    ''' </summary>
    Public Sub DefinitionSelectionLassoFin()
        Dim IA As MyCoucheFactory = GetCoucheFactorySelected()
        If IA Is Nothing Then Exit Sub
        Try
            If mLassoPath IsNot Nothing AndAlso mLassoPath.PointCount > 2 Then
                If Me.IsOpenPtsGroupeSelected Then
                    Dim Reel As MyRectangleF = mCarte.GetReelBoundsFromPTPBox(mTempRectSelection)
                    Dim L As New List(Of MyRectangleF)
                    L.Add(Reel)
                    Dim Idx As MyRowIDArray = IA.SelectRegion(L, mIntersection)
                    Dim NewIdx As New MyRowIDArray
                    Dim Gp As New GraphicsPath
                    Gp.AddClosedCurve(mLassoPath.PathPoints)
                    Dim myRegion As New Region(Gp)
                    For i As Integer = 0 To Idx.Count - 1
                        Dim ICF As MyCoucheItemFactory = IA(Idx(i))
                        If ICF Is Nothing Then Continue For
                        Dim Garde As Boolean
                        If IA.TypeParent = TypeDeParent.Point Or IA.TypeParent = TypeDeParent.Flux Or mIntersection = TypeIntersection.Centroid Then
                            Garde = myRegion.IsVisible(ICF.GetPositionCarte)
                        Else
                            Garde = myRegion.IsVisible(ICF.GetCarteBounds.ToRectangleF)
                        End If
                        If Garde Then NewIdx.Add(Idx(i))
                    Next
                    myRegion.Dispose()
                    Gp.Dispose()
                    Me.AddIDToSelection(NewIdx)
                    If Me.IsControlPressed And Me.onArrayIDBeforeDoubleClick.Count > 0 Then Me.SetOldIDToSelection()
                Else
                    If LANGMESSAGES.GetOuiNon("Carte.16") = System.Windows.Forms.DialogResult.Yes Then
                        Me.OpenLoadPoints()
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        mMode = ModificationMode.Normal
        If mLassoPath IsNot Nothing Then mLassoPath.Dispose()
        mLassoPath = Nothing
        mTempRectSelection = New RectangleF
        mPoint = New Point
        P.Invalidate()
        onSelectionActivated()
    End Sub

#End Region

#Region "Double clic"

    ''' <summary>
    ''' A double click edits the table cell under the cursor, opens the label's properties, or
    ''' shows the data of the item under the cursor (the selection is left as it was before the
    ''' first click).
    ''' </summary>
    Private Sub P_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        If mCarte Is Nothing Then Exit Sub
        If Not IsCCHandled Then Exit Sub
        Dim Pt As Point = P.PointToClient(Cursor.Position)

        If mCarte.mTableaux IsNot Nothing AndAlso mCarte.mTableaux.IsOnTableau(Pt.X, Pt.Y) Then
            Dim T As Utilities.Tableaux.MyTableau = mCarte.mTableaux.GetTableau(Pt.X, Pt.Y)
            If T IsNot Nothing AndAlso T.IsOnCellule(Pt.X, Pt.Y) Then
                Dim C As Utilities.Tableaux.MyCellule = CType(T.GetCellule(Pt.X, Pt.Y).Clone, Utilities.Tableaux.MyCellule)
                If C.SetProprietes(True) Then
                    T.GetCellule(Pt.X, Pt.Y).GetProprietesFrom(C, True)
                    T.ReDraw()
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            End If
            mMode = ModificationMode.Normal
            Exit Sub
        End If

        If Not (IsModeNormal() Or mMode = ModificationMode.SelectionShape) Then Exit Sub
        Dim IA As MyCoucheFactory = GetCoucheFactorySelected()
        If IA Is Nothing Then Exit Sub
        mMode = ModificationMode.Normal
        mTempRectSelection = New RectangleF
        mSelectedIndice = IA.GetItemIndice(Pt.X, Pt.Y)
        AddToSelectionDoubleClick()
    End Sub

#End Region

#Region "Modes"

    ''' <summary>
    ''' The hand mode: a drag moves the map.
    ''' </summary>
    Public Sub PassageModeMain()
        mMode = ModificationMode.Main
        mTranslateItems = Point.Empty
        P.Cursor = CURHand
    End Sub

    ''' <summary>
    ''' The handles mode: the drawing frame shows its handles and the control its resize corner;
    ''' dragging them resizes the frame or the window.
    ''' </summary>
    Public Sub PassageModeDeplacementPucesCarte()
        mMode = ModificationMode.DeplacementPucesCarte
        P.Cursor = Cursors.Default
        P.Invalidate()
    End Sub

#End Region

#Region "Infos bulles"

    ''' <summary>
    ''' With the cards on, the card of the item under (x, y) in the selected layer is shown next
    ''' to the cursor, filled from that item's row; it goes when the cursor leaves the item.
    ''' </summary>
    Public Sub onMoveOnToolTip(ByVal x As Integer, ByVal y As Integer)
        If mCarte Is Nothing OrElse Not IsCCHandled Then Exit Sub
        Dim F As Couches.Divers.MyFiche = mCarte.onFiche
        If F Is Nothing OrElse Not F.IsActive Then Exit Sub
        If F.IsOnToolBar(x, y) Then Exit Sub
        Dim CF As MyCoucheFactory = GetCoucheFactorySelected()
        Dim Indice As Integer = -1
        If CF IsNot Nothing Then Indice = CF.GetItemIndice(x, y)
        If Indice >= 0 Then
            If F.IsAffiche AndAlso F.mIA Is CF AndAlso F.mIndexPosition = Indice Then Exit Sub
            Dim Item As MyCoucheItemFactory = CF(Indice)
            If Item Is Nothing Then Exit Sub
            F.mCC = Me
            F.mIA = CF
            F.mIndexPosition = Indice
            F.mOriginePosition = CF.GetPosition(Indice)
            F.mTexte.TaSELRAZO = CF.TableSELRAZO
            F.mTexte.IndexPositionDansFichier = Item.IndexPostionDansFichier
            ' The card opens below right of the cursor and stays inside the control.
            Dim Px As Integer = Math.Max(0, Math.Min(x + 16, P.Width - F.mSize.Width - 2))
            Dim Py As Integer = Math.Max(15, Math.Min(y + 16, P.Height - F.mSize.Height - 2))
            F.mPosition = New Point(Px, Py)
            F.IsAffiche = True
            F.CacheInfosBulle()
            F.ShowToolTip()
            P.Invalidate()
        ElseIf F.IsAffiche AndAlso Not F.IsFixed Then
            F.IsAffiche = False
            F.CacheInfosBulle()
        End If
    End Sub

#End Region

End Class
