' Handles mouse work on the drawing panel P and passes the control's notifications on to its host.
' Mouse-up dispatches on the shared mMode field: drawing, pan, selection and zoom tools are
' finished first, then any pending move or resize of a map element is ended. Mouse position is
' turned into real, projected and pixel coordinates for the status panels. Print commands go to
' mPrint, and tool windows can be hidden and restored. Point data of the group named in
' mPanelDC.ListeGroupe and NomGroupe can be opened or closed. Most public "on" methods only raise
' the matching event.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.MenuCarte
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Fenetres

Partial Public Class CartesControl
    Inherits UserControl
    Implements Base.Divers.ICarteControl

    ''' <summary>
    ''' Finds which of nine grab handles of the frame at 100% bounds is under (x, y): four corners,
    ''' the centre and the four edge midpoints, each tested by IsOnCoin with the same tolerance. The
    ''' first match wins, and NullePart is returned when none matches. For Left 0, Top 0, Width 200,
    ''' Height 100 the handles are (0,0), (200,0), (0,100), (200,100), the centre (100,50), then
    ''' (100,100), (100,0), (0,50) and (200,50).
    ''' </summary>
    Private Function IsOnCoinCadreDessin(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        Dim Ovale As Integer = 8
        Dim Rect As Rectangle
        Dim HG, HD, BG, BD, p, Pmilieu, Pmilieubas, Pmilieuhaut, Pmilieugauche, Pmilieudroit As Point

        Rect = mCarte.GetBoundsAt100Pct()
        p = New Point(x, y)
        HG = New Point(Rect.Left, Rect.Top)
        HD = New Point(Rect.Left + Rect.Width, Rect.Top)
        BG = New Point(Rect.Left, Rect.Top + Rect.Height)
        BD = New Point(Rect.Left + Rect.Width, Rect.Top + Rect.Height)
        ' Width / 2 is a Double division, and Option Strict Off rounds it to Integer when the
        ' Point is built. For Width 201 that gives 100.5, which rounds to 100 because halves go to
        ' the even number.
        Pmilieu = New Point(Rect.Left + Rect.Width / 2, Rect.Top + Rect.Height / 2)
        Pmilieubas = New Point(Rect.Left + Rect.Width / 2, Rect.Top + Rect.Height)
        Pmilieuhaut = New Point(Rect.Left + Rect.Width / 2, Rect.Top)
        Pmilieugauche = New Point(Rect.Left, Rect.Top + Rect.Height / 2)
        Pmilieudroit = New Point(Rect.Left + Rect.Width, Rect.Top + Rect.Height / 2)
        ' The order of the tests decides overlaps: on a frame small enough that handles fall
        ' within the tolerance of each other, corners win over the centre and the centre wins over
        ' edge midpoints.
        If IsOnCoin(HG, p, Ovale) Then
            Return TypeDeBordObjet.CoinHautGauche
        ElseIf IsOnCoin(HD, p, Ovale) Then
            Return TypeDeBordObjet.CoinHautDroit
        ElseIf IsOnCoin(BG, p, Ovale) Then
            Return TypeDeBordObjet.CoinBasGauche
        ElseIf IsOnCoin(BD, p, Ovale) Then
            Return TypeDeBordObjet.CoinBasDroit
        ElseIf IsOnCoin(Pmilieu, p, Ovale) Then
            Return TypeDeBordObjet.Milieu
        ElseIf IsOnCoin(Pmilieubas, p, Ovale) Then
            Return TypeDeBordObjet.MilieuBas
        ElseIf IsOnCoin(Pmilieuhaut, p, Ovale) Then
            Return TypeDeBordObjet.MilieuHaut
        ElseIf IsOnCoin(Pmilieugauche, p, Ovale) Then
            Return TypeDeBordObjet.MilieuGauche
        ElseIf IsOnCoin(Pmilieudroit, p, Ovale) Then
            Return TypeDeBordObjet.MilieuDroit
        End If
        Return TypeDeBordObjet.NullePart
    End Function

    ''' <summary>
    ''' Toggles the frame-edit mode. A first call enters ModifieCadreDessin. A call while already in
    ''' it commits: the map is redrawn at the control's size, the TAILLECADRE syntax is generated
    ''' from the panel's size, the mode returns to Normal and the panel is repainted.
    ''' </summary>
    Public Function DefinitionDeplacementCadreDessinFin()
        If mMode = ModificationMode.ModifieCadreDessin Then
            mCarte.ReDraw(Width, Height)
            GenereSyntaxeTAILLECADRE(P.Width, P.Height)
            mMode = ModificationMode.Normal
            P.Invalidate()
        Else
            mMode = ModificationMode.ModifieCadreDessin
        End If
    End Function

    ''' <summary>
    ''' Writes the cursor position to the status panels. Panel 1 shows real coordinates, with the
    ''' projection unit when a projection exists and the altitude from the elevation model when one
    ''' is loaded. Panel 3 shows the current mode name. Panel 2 shows pixel coordinates, preceded by
    ''' longitude and latitude when projected. Any exception ends the update silently, so later
    ''' panels keep their old text.
    ''' </summary>
    Friend Sub AfficheDonnesPanel(ByVal Sender As Base.Divers.ICarte, ByVal x As Integer, ByVal y As Integer) Implements Divers.ICarteControl.AfficheDonnesPanel
        ' While the zoom is locked the panels are left as they are.
        If IsLockZoom Then Exit Sub
        Dim points, p3 As Parseur.GeoProjections.MyTriPoint
        Dim p2 As System.Drawing.PointF
        Try
            points = mCarte.GetReelCoordonneesFromPTPBox(x, y)
            If Not mCarte.mProjection Is Nothing Then
                ' Longitude and latitude are needed here only to look up the altitude.
                p3 = GetLongLat(points)
                If Not mCarte.mDem Is Nothing Then
                    Dim Z As Short = 0
                    Z = mCarte.mDem.GetAltitude(p3)
                    ' The spaces in the Format patterns are literal characters placed between
                    ' digit placeholders, which group the digits of large values.
                    onAffichePanel(mCarte, 1, "Z= " & Format(Z, "# ##0") & " ; X= " & Format(points.X, "# ### ##0.00") & " " & Parseur.GeoProjections.MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite) & " ; Y= " & Format(points.Y, "# ### ##0.00") & " " & Parseur.GeoProjections.MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite))
                Else
                    onAffichePanel(mCarte, 1, "X= " & Format(points.X, "# ### ##0.00") & " " & Parseur.GeoProjections.MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite) & " ; Y= " & Format(points.Y, "# ### ##0.00") & " " & Parseur.GeoProjections.MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite))
                End If
            Else
                onAffichePanel(mCarte, 1, "X= " & Format(points.X, "# ### ##0.00") & " ; Y= " & Format(points.Y, "# ### ##0.00"))
            End If
            ' The mode name is shown whatever the projection, unless an earlier step threw.
            onAffichePanel(mCarte, 3, mMode.ToString)
            If mCarte.mProjection Is Nothing Then
                p2 = mCarte.GetPTPBoxFromReelCoordonnees(points)
                ' Raised directly with the Normal mode, which is the same as going through
                ' onAffichePanel with its default.
                RaiseEvent AffichePanel(mCarte, 2, "X= " & Format(x, "0") & " ; Y= " & Format(y, "0"), Base.Divers.ModeDonneesPanel.Normal)
            Else
                p3 = GetLongLat(points)
                RaiseEvent AffichePanel(mCarte, 2, "Long= " & Format(p3.X, "0.00000") & " ; Lat= " & Format(p3.Y, "0.00000") & "  /  X= " & Format(x, "0") & " ; Y= " & Format(y, "0"), Base.Divers.ModeDonneesPanel.Normal)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The wheel zooms only in Zoom mode, centred on the cursor. A positive delta enlarges, a
    ''' negative one reduces and zero does nothing. Each notch builds its own MyZoom, wires
    ''' DessinFinished to ZoomFinished, runs it and disposes it.
    ''' </summary>
    Private Sub P_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If IsLockZoom Then Exit Sub
        If mMode = ModificationMode.Zoom Then
            If e.Delta > 0 Then
                Dim Zr As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                AddHandler Zr.DessinFinished, AddressOf ZoomFinished
                Zr.ZoomReduireAgrandir(e.X, e.Y, Fonctions.ZoomSens.Agrandir, True)
                Zr.Dispose()
            ElseIf e.Delta < 0 Then
                Dim Zr As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                AddHandler Zr.DessinFinished, AddressOf ZoomFinished
                Zr.ZoomReduireAgrandir(e.X, e.Y, Fonctions.ZoomSens.Reduire, True)
                Zr.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Gives the panel keyboard focus when the mouse enters it, since WinForms sends wheel messages
    ''' to the focused control. BeforeFocused and AfterFocused bracket the Focus call, and the
    ''' control's Bounds.Y is captured before focusing.
    ''' </summary>
    Private Sub P_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Rect As Rectangle
        If Not P.Focused Then
            Rect = Me.Bounds
            RaiseEvent BeforeFocused()
            P.Focus()
            RaiseEvent AfterFocused(Rect.Y)
        End If
    End Sub

    ''' <summary>
    ''' Ends a left-button gesture according to mMode. It exits early with no map, while the symbol
    ''' bar is being handled, when the control is not handling input, when the zoom is locked, or on
    ''' the second click of a double-click. DessinObjets, Main and Selection finish and return. Zoom
    ''' and DessinVilles fall through to the second chain, which ends any pending move or resize.
    ''' </summary>
    Friend Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If mIsSymbolBarreHandle Then Exit Sub
        If Not IsCCHandled Then Exit Sub
        If IsLockZoom Then Exit Sub
        If e.Clicks = 2 Then Exit Sub
        If e.Button = MouseButtons.Left Then
            If mMode = ModificationMode.DessinObjets Then
                DessinObjetRectangleFin(e.X, e.Y)
                Exit Sub
            ElseIf mMode = ModificationMode.Main Then
                DeplacementMainFin()
                P.Cursor = CURHand
                Exit Sub
            ElseIf mMode = ModificationMode.Selection Then
                AddToSelection(e.X, e.Y)
                ' The mode is set back to Selection after AddToSelection, so the next click is
                ' handled as a selection again whatever that call did to mMode.
                mMode = ModificationMode.Selection
                P.Cursor = Cursors.Cross
                Exit Sub
            ElseIf mMode = ModificationMode.Zoom Then
                P.Cursor = Cursors.WaitCursor
                Dim Zr As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                ' A click zooms in the direction held globally in Fonctions.mSensZoom. Unlike the
                ' wheel path, no DessinFinished handler is attached here.
                Zr.ZoomReduireAgrandir(e.X, e.Y, Fonctions.mSensZoom, True)
                Zr.Dispose()

                ' The cursor is restored to the zoom-plus or zoom-minus shape so it reflects the
                ' active direction again after the wait cursor.
                If Fonctions.mSensZoom = Fonctions.ZoomSens.Agrandir Then
                    P.Cursor = CURZoomPlus
                ElseIf Fonctions.mSensZoom = Fonctions.ZoomSens.Reduire Then
                    P.Cursor = CURZoomMoins
                End If
            ElseIf mMode = ModificationMode.DessinVilles Then
                DessinVillesFin(e.X, e.Y)
            End If
            Dim PCoin As Fonctions.TypeDeBordObjet
            PCoin = IsOnCoinCadreDessin(e.X, e.Y)

            ' Second chain: for each element type the Modifie and Selection modes end the same
            ' move through its "Fin" routine, and only the first matching branch runs.
            If mMode = ModificationMode.ModifieEncart Or mMode = ModificationMode.SelectionEncart Then
                DefinitionDeplacementEncartFin()
            ElseIf mMode = ModificationMode.ModifieImage Or mMode = ModificationMode.SelectionImage Then
                DefinitionDeplacementImageFin()
            ElseIf mMode = ModificationMode.ModifieGraphGPS Or mMode = ModificationMode.SelectionGRAPHGPS Then
                DefinitionDeplacementGraphGPSFin()
            ElseIf mMode = ModificationMode.ModifieInfosGPS Or mMode = ModificationMode.SelectionInfosGPS Then
                DefinitionDeplacementInfosGPSFin()
            ElseIf mMode = ModificationMode.ModifieCadreDessin Then
                DefinitionDeplacementCadreDessinFin()
            ElseIf mMode = ModificationMode.ModifieObjets Or mMode = ModificationMode.SelectionObjet Then
                DefinitionDeplacementOBJETFin()
            ElseIf mMode = ModificationMode.ModifieGraphique Or mMode = ModificationMode.SelectionGraphique Then
                DefinitionDeplacementGRAPHIQUEFin()
            ElseIf mMode = ModificationMode.ModifieGraphLegende Or mMode = ModificationMode.SelectionGraphLegende Then
                DefinitionDeplacementGraphLegendeFin()
            ElseIf mMode = ModificationMode.ModifieEchelle Or mMode = ModificationMode.SelectionEchelle Then
                DefinitionDeplacementEchelleFin()
            ElseIf mMode = ModificationMode.ModifieTitre Or mMode = ModificationMode.SelectionTitre Then
                DefinitionDeplacementTitreFin()
            ElseIf mMode = ModificationMode.SelectionCercle Then
                DefinitionSelectionCercleFin()
            ElseIf mMode = ModificationMode.SelectionRectangle2 Then
                DefinitionSelectionRectangle2Fin()
            ElseIf mMode = ModificationMode.SelectionRectangle Then
                DefinitionSelectionRectangleFin()
            ElseIf mMode = ModificationMode.DeplacementSelection Then
                DefinitionDeplacementSelectionFin(e.X, e.Y)
            ElseIf mMode = ModificationMode.DeplacementEtiquette Then
                DefinitionDeplacementEtiquetteFin(e.X, e.Y)
            ElseIf mMode = ModificationMode.DeplacementRapport Then
                DefinitionDeplacementRapportFin()
            ElseIf mMode = ModificationMode.DeplacementTableau Then
                DefinitionDeplacementTableauFin()
            ElseIf mMode = ModificationMode.DeplacementAnnotation Then
                DefinitionDeplacementAnnotationFin(e.X, e.Y)
            ElseIf mMode = ModificationMode.DeplacementLegende Then
                DefinitionDeplacementLegendeFin()
            ElseIf mMode = ModificationMode.DeplacementGraphDiagramme Then
                DefinitionDeplacementDiagrammeGraphFin()
            ElseIf mMode = ModificationMode.DeplacementLegendeDiagrammes Then
                DefinitionDeplacementLegendeDiagrammesFin()
            ElseIf mMode = ModificationMode.DeplacementFlecheNord Then
                DefinitionDeplacementFlecheNordFin()
            ElseIf mMode = ModificationMode.DeplacementLegendeVilles Then
                DefinitionDeplacementLegendeVillesFin()
            ElseIf mMode = ModificationMode.DeplacementLegendeFlux Then
                DefinitionDeplacementLegendeFluxFin()
            ElseIf mMode = ModificationMode.DeplacementLegendeReseaux Then
                DefinitionDeplacementLegendeReseauxFin()
            ElseIf mMode = ModificationMode.DeplacementLegendePolygones Then
                DefinitionDeplacementLegendePolygonesFin()
            ElseIf mMode = ModificationMode.DeplacementLegendeCercles Then
                DefinitionDeplacementLegendecerclesFin()
            ElseIf mMode = ModificationMode.DeplacementLegendeIcones Then
                DefinitionDeplacementLegendeIconesFin()
            ElseIf mMode = ModificationMode.SelectionObjet Then
                SelectionneObjet(e.X, e.Y)
            ElseIf mMode = ModificationMode.SelectionGraphique Then
                If mCarte.mGraphiques.IsOnGraph(e.X, e.Y) = True Then
                    mSelGraphique = mCarte.mGraphiques.GetGraph(e.X, e.Y)
                End If
            ElseIf mMode = ModificationMode.TailleFenetre Then
                DefinitionTailleFenetreFin(e.X, e.Y)
            ElseIf mMode = ModificationMode.ModifieSymbolBand Then
                mMode = ModificationMode.Normal
            End If
        End If
    End Sub

    ''' <summary>
    ''' Normal and IsOnCoinCarte both count as idle for callers such as onSelectionActivated.
    ''' </summary>
    Private Function IsModeNormal() As Boolean
        If mMode = ModificationMode.Normal Or mMode = ModificationMode.IsOnCoinCarte Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The adjust button acts only while the map's handles are being moved: it adjusts the ratio
    ''' and repaints.
    ''' </summary>
    Private Sub IsAjuste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsAjuste.Click
        If mMode = ModificationMode.DeplacementPucesCarte Then
            mCarte.AjusterRapport()
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' This and the three print commands below do nothing without a map, otherwise they hand the
    ''' map to mPrint.
    ''' </summary>
    Public Sub MiseEnPage()
        If mCarte Is Nothing Then Exit Sub
        mPrint.MiseEnPage(mCarte)
    End Sub

    Public Sub ApercuImprimerCARTE()
        If mCarte Is Nothing Then Exit Sub
        mPrint.ApercuImprimerCARTE(mCarte)
    End Sub

    Public Sub ImprimerCARTE()
        If mCarte Is Nothing Then Exit Sub
        mPrint.ImprimerCARTE(mCarte)
    End Sub

    Public Sub ConfigImprimerCARTE()
        If mCarte Is Nothing Then Exit Sub
        mPrint.ConfigImprimerCARTE(mCarte)
    End Sub

    ''' <summary>
    ''' Reset runs before the map is disposed, and the field is then cleared so every "mCarte Is
    ''' Nothing" guard in the class sees the map as gone.
    ''' </summary>
    Private Sub CartesControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If mCarte Is Nothing Then Exit Sub
        Reset()
        mCarte.Dispose()
        mCarte = Nothing
    End Sub

    ''' <summary>
    ''' Saves the visibility of TObj and TCalque, then hides only TObj. The IsAlreadyHide flag stops
    ''' a second call from overwriting the saved state with the hidden one.
    ''' </summary>
    Public Sub CacheFenetres()
        If IsAlreadyHide Then
            Exit Sub
        End If
        TObjVisible = TObj.Visible
        TCalqueVisible = TCalque.Visible
        TObj.Visible = False
        IsAlreadyHide = True
    End Sub

    ''' <summary>
    ''' Restores both saved visibilities and clears the flag. Without a prior CacheFenetres, it
    ''' reapplies whatever values were saved last.
    ''' </summary>
    Public Sub AfficheFenetres()
        TObj.Visible = TObjVisible
        TCalque.Visible = TCalqueVisible
        IsAlreadyHide = False
    End Sub

    ''' <summary>
    ''' Returns whether any IDs are selected, and if so records the group type and refreshes the
    ''' statistics. The group list text is parsed case-insensitively, so text that is not a
    ''' TypeDeParent name throws before the count is checked.
    ''' </summary>
    Friend Function HasSelection() As Boolean
        Dim Parent As TypeDeParent

        Parent = TypeDeParent.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)


        If mSelectedIDs.Count > 0 Then
            mSelectionActive = Parent
            onSelectionChanged()
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Raises SelectionActivate in an idle or Selected* mode, otherwise deactivates. On the
    ''' deactivate path, onSelectionChanged runs twice: once inside onSelectionDeActivated and once
    ''' here.
    ''' </summary>
    Public Sub onSelectionActivated()
        If (IsModeNormal() Or mMode = ModificationMode.SelectedPolygones Or mMode = ModificationMode.SelectedReseaux Or mMode = ModificationMode.SelectedVilles Or mMode = ModificationMode.SelectedFlux Or mMode = ModificationMode.SelectedCercles) Then
            RaiseEvent SelectionActivate()
        Else
            onSelectionDeActivated()
        End If
        onSelectionChanged()
    End Sub

    Public Sub onCalqueVisibleChanged() Implements Divers.ICarteControl.onCalqueVisibleChanged
        RaiseEvent CalqueVisibleChanged()
    End Sub

    Public Sub onSelectionDeActivated()
        RaiseEvent SelectionDeActivate()
        onSelectionChanged()
    End Sub

    ''' <summary>
    ''' Statistics are recomputed only when their window exists and is visible.
    ''' </summary>
    Public Sub onSelectionChanged()
        If Not DStatSelection Is Nothing AndAlso DStatSelection.Visible Then
            VisualiserStatsSelection()
        End If
    End Sub

    Public Sub onAttributsDeActivate()
        RaiseEvent AttributsDeActivate()
    End Sub

    Public Sub onAttributsActivate()
        RaiseEvent AttributsActivate()
    End Sub

    Public Sub onProjectionChanged() Implements Divers.ICarteControl.onProjectionChanged
        RaiseEvent ProjectionChanged()
    End Sub

    Public Sub onChangeCalque()
        RaiseEvent NbCalqueChanged()
    End Sub

    Public Sub onMainMoved()
        RaiseEvent MainMoved()
    End Sub

    ''' <summary>
    ''' The zoom slider value is updated before ZoomChanged is raised.
    ''' </summary>
    Public Sub onZoomChanged() Implements Divers.ICarteControl.onZoomChanged
        SetZoomPotarValue()
        RaiseEvent ZoomChanged()
    End Sub

    Public Sub onRechercher()
        RaiseEvent Rechercher()
    End Sub

    ''' <summary>
    ''' Unlike its neighbours, this raises no event and opens the export assistant directly.
    ''' </summary>
    Public Sub onExporterTable(ByVal Path As String)
        MyMenuManager.AssistantExporter(Path)
    End Sub

    Public Sub onSaveMIC(ByVal Path As String) Implements Divers.ICarteControl.onSaveMIC
        RaiseEvent SaveMIC(Path)
    End Sub

    Public Sub onProprietesTable(ByVal Path As String)
        RaiseEvent ProprietesTable(Path)
    End Sub

    Public Sub onAffichePGM(ByVal Code As String)
        RaiseEvent AffichePGM(Code)
    End Sub

    Public Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub

    ''' <summary>
    ''' Overload that always passes Forced as True.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean)
        RaiseEvent Compile(Code, Silent, True)
    End Sub

    Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

    Public Sub onIsFlux(ByVal b As Boolean)
        RaiseEvent IsFlux(b)
    End Sub

    Public Sub onIsCercle(ByVal b As Boolean)
        RaiseEvent IsCercle(b)
    End Sub

    Public Sub onIsReseaux(ByVal b As Boolean)
        RaiseEvent IsReseaux(b)
    End Sub

    Public Sub onChangeID(ByVal NomVar As String)
        RaiseEvent ChangeID(NomVar)
    End Sub

    Public Sub onChangeRayonCercleVar(ByVal NomVar As String)
        RaiseEvent ChangeRayonCercleVar(NomVar)
    End Sub

    Public Sub onChangeIDORI(ByVal NomVar As String)
        RaiseEvent ChangeIDORI(NomVar)
    End Sub

    Public Sub onChangeIDDEST(ByVal NomVar As String)
        RaiseEvent ChangeIDDEST(NomVar)
    End Sub

    Public Sub onChangeValeur(ByVal NomVar As String)
        RaiseEvent ChangeValeur(NomVar)
    End Sub

    Public Sub onAfficheDonnees(ByVal Sender As Object, ByVal Path As String)
        RaiseEvent AfficheDonnees(Sender, Path)
    End Sub

    Public Sub onOuvreDonnees(ByVal Path As String)
        RaiseEvent OuvreDonnees(Path)
    End Sub

    ''' <summary>
    ''' The Sender argument is ignored, and the event always carries mCarte.
    ''' </summary>
    Public Sub onAffichePanel(ByVal Sender As Base.MyCartes, ByVal Panel As Short, ByVal Text As String, Optional ByVal Mode As Base.Divers.ModeDonneesPanel = Base.Divers.ModeDonneesPanel.Normal)
        RaiseEvent AffichePanel(mCarte, Panel, Text, Mode)
    End Sub

    ''' <summary>
    ''' Attaches the panel handlers and shows the Carte group. When the list already shows Carte,
    ''' the group-changed handler is called directly and IsLoadPoints is cleared. Otherwise only the
    ''' list text is set to Carte.
    ''' </summary>
    Public Sub Activate()
        SetHandlersPanel()
        If mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString Then
            mPanelDC_GroupeChanged(Fonctions.TypeDeParent.Carte.ToString, False)
            mPanelDC.IsLoadPoints = False
        Else
            mPanelDC.ListeGroupe.Text = Fonctions.TypeDeParent.Carte.ToString
        End If
    End Sub

    ''' <summary>
    ''' Closes mDC, detaches the panel handlers and raises AttributsDeActivate, in that order.
    ''' </summary>
    Public Sub DeActivate()
        mDC.Close()
        RemoveHandlersPanel()
        onAttributsDeActivate()
    End Sub

    ''' <summary>
    ''' Closes the map's paths, points and point items. Each network is closed only if its points
    ''' are open, while every polygon layer is closed unconditionally. Both collections are walked
    ''' as DictionaryEntry pairs whose Value is the layer.
    ''' </summary>
    Private Sub CloseAllPts()
        mCarte.ClosePaths()
        mCarte.ClosePTS()
        mCarte.ClosePTSItems()
        Dim cbase As DictionaryEntry
        Dim rbase As Reseaux.MyReseaux
        For Each cbase In mCarte.mReseaux
            rbase = cbase.Value
            If rbase.IsOpenPTS Then
                rbase.ClosePTS()
                rbase.ClosePTSItems()
            End If
        Next
        Dim pbase As DictionaryEntry
        Dim poly As Polygones.MyPolygones
        For Each pbase In mCarte.mPolygones
            poly = pbase.Value
            poly.ClosePTS()
            poly.ClosePTSItems()
        Next
    End Sub

    ''' <summary>
    ''' Returns the polygon or network layer named by NomGroupe for the group type chosen in the
    ''' list. For Carte, or when the name is not found, the function reaches its end and returns
    ''' Nothing.
    ''' </summary>
    Public Function GetICoucheMSHSelected() As ICoucheMSH
        Dim Parent = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True), TypeDeParent)
        Select Case Parent
            Case TypeDeParent.Carte
            Case TypeDeParent.Polygone
                Dim poly As Polygones.MyPolygones = mCarte.mPolygones.Item(mPanelDC.NomGroupe.Text)
                If Not poly Is Nothing Then
                    Return poly
                End If
            Case TypeDeParent.Reseau
                Dim res As Reseaux.MyReseaux = mCarte.mReseaux.Item(mPanelDC.NomGroupe.Text)
                If Not res Is Nothing Then
                    Return res
                End If
        End Select
    End Function

    ''' <summary>
    ''' A progress indicator brackets the load only above 50 rows. With no table the count is -1, so
    ''' no progress is shown.
    ''' </summary>
    Public Sub OpenLoadPoints()
        Dim rows As Integer
        rows = CountRowsPtsGroupeSelected()
        If rows > 50 Then onDemarreProgress()
        OpenPtsGroupeSelected()
        If rows > 50 Then onFinProgress()
    End Sub

    ''' <summary>
    ''' Returns the row count N of the selected attribute table, or -1 when there is no selection or
    ''' no table.
    ''' </summary>
    Public Function CountRowsPtsGroupeSelected() As Integer
        If Not GetIAttributableSelected() Is Nothing AndAlso Not GetIAttributableSelected.TableSELRAZO Is Nothing Then
            Return GetIAttributableSelected.TableSELRAZO.N
        End If
        Return -1
    End Function

    ''' <summary>
    ''' Reports whether the selected group's points are loaded. The map's own flag is used for Carte
    ''' and the layer's flag otherwise. With nothing selected, or a layer not found, it returns
    ''' True, so callers treat the points as already open.
    ''' </summary>
    Public Function IsOpenPtsGroupeSelected() As Boolean
        Dim Selected As ICoucheMSH
        Dim Parent As TypeDeParent
        If Not GetIAttributableSelected() Is Nothing Then
            Parent = GetIAttributableSelected.TypeParent
            Select Case Parent
                Case TypeDeParent.Carte
                    Return mCarte.IsOpenPTS
                Case Else
                    Selected = GetICoucheMSHSelected()
                    If Not Selected Is Nothing Then
                        Return Selected.IsOpenPTS
                    End If
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' Loads points, point items and paths for the selected group only when they are not already
    ''' open. IsChargementPointsEnCours is raised and a repaint queued before loading, then the flag
    ''' is lowered at the end.
    ''' </summary>
    Public Sub OpenPtsGroupeSelected()
        Dim Selected As ICoucheMSH
        Dim Parent As TypeDeParent
        IsChargementPointsEnCours = True
        P.Invalidate()
        If Not GetIAttributableSelected() Is Nothing Then
            Parent = GetIAttributableSelected.TypeParent
            Select Case Parent
                Case TypeDeParent.Carte
                    If Not mCarte.IsOpenPTS Then
                        mCarte.OpenPTS()
                        mCarte.OpenPTSItems()
                        mCarte.OpenPaths()
                    End If
                Case Else
                    Selected = GetICoucheMSHSelected()
                    If Not Selected Is Nothing Then
                        If Not Selected.IsOpenPTS Then
                            Selected.OpenPTS()
                            Selected.OpenPTSItems()
                            Selected.OpenPaths()
                        End If
                    End If
            End Select
        End If
        IsChargementPointsEnCours = False
    End Sub

    ''' <summary>
    ''' When the layer panel is floated, the layers window is shown again.
    ''' </summary>
    Private Sub mPanelCalque_FenetreFlottante() Handles mPanelCalque.FenetreFlottante
        AfficherCalques()
    End Sub
    ''' <summary>
    ''' When the data panel is floated, the data window is shown again.
    ''' </summary>
    Private Sub mPanelDC_FenetreFlottante() Handles mPanelDC.FenetreFlottante
        AfficherPanelDonnees()
    End Sub
    ''' <summary>
    ''' When the data panel is hidden, focus returns to this control.
    ''' </summary>
    Private Sub mPanelDC_VisibleChange(Sender As Object, Visible As Boolean) Handles mPanelDC.VisibleChange
        If Visible = False Then
            Me.Focus()
        End If
    End Sub
End Class
