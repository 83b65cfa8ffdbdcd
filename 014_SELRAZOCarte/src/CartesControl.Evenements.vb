' Completes the map control's mouse and panel handling. It ends mouse gestures according to the
' current editing mode, turns selection, layer and variable changes into the control's public
' events, and hides or restores the floating tool windows when the control is deactivated or
' activated. It also opens and closes the stored point data of the selected layer and keeps the
' data panel in step with that layer. Almost every method first resolves the selected layer with
' GetCoucheFactorySelected and exits quietly when there is no map or no layer. mMode, mCarte and
' the data panel mPanelDC are the state these methods share.
Imports System.IO
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Graph
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Symbols
Imports Selrazo.Carte.Formes.Tools
Imports Selrazo.Varia
Imports Selrazo.Parseur
Imports System.Drawing
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Config.ConfigApp
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Data.Database
Imports Selrazo.Data.Index
Imports Selrazo.Windows.Forms

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl
#Region "Appuie souris horloge"
    ''' <summary>
    ''' Ends the current mouse gesture on button release. The guard chain drops the release when
    ''' there is no map, the symbol bar owns the mouse, the control is not handling input, zoom is
    ''' locked, a redraw is running, or the release belongs to a double click. Only the left button
    ''' is acted on.
    ''' </summary>
    Friend Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If mIsSymbolBarreHandle Then Exit Sub
        If Not IsCCHandled Then Exit Sub
        If IsLockZoom Then Exit Sub
        If IsDessinEnCours Then Exit Sub
        If e.Clicks = 2 Then Exit Sub
        If e.Button = MouseButtons.Left Then
            ' Object drawing, hand panning and click selection finish their gesture and return at
            ' once, so they never reach the element-move chain below.
            If (mMode = Fonctions.ModificationMode.DessinObjets) Then
                DessinObjetRectangleFin(e.X, e.Y)
                Exit Sub
            ElseIf (mMode = Fonctions.ModificationMode.Main) Then
                DeplacementMainFin()
                P.Cursor = CURHand
                Exit Sub
            ElseIf (mMode = Fonctions.ModificationMode.SelectionAuClick) Then
                AddToSelection(e.X, e.Y)
                mMode = Fonctions.ModificationMode.SelectionAuClick
                P.Cursor = Cursors.Cross
                Exit Sub
            ElseIf (mMode = Fonctions.ModificationMode.Zoom) Then
                ' The wait cursor is shown while the zoom runs. The shared direction in
                ' Fonctions.mSensZoom then decides whether the map zooms in or out around the
                ' click point, and the matching zoom cursor is set again afterwards.
                P.Cursor = Cursors.WaitCursor
                Select Case Fonctions.mSensZoom
                    Case Fonctions.ZoomSens.Agrandir
                        mCarte.ZoomAgrandir(e.X, e.Y)
                        P.Cursor = CURZoomPlus
                    Case Fonctions.ZoomSens.Reduire
                        mCarte.ZoomReduire(e.X, e.Y)
                        P.Cursor = CURZoomMoins
                End Select
            ElseIf (mMode = Fonctions.ModificationMode.DessinVilles) Then
                ' Zoom and city drawing do not return here, so they also run through the mode
                ' chain below, where neither mode has a branch.
                Call DessinVillesFin(e.X, e.Y)
            End If
            Dim TypeCadre As Fonctions.TypeDeBordObjet
            TypeCadre = IsOnCoinCadreDessin(e.X, e.Y)
            ' Each Modifie/Selection pair ends the drag or resize of one kind of page element,
            ' such as an inset, image, GPS graph, title or scale bar, so the element's new
            ' position is fixed on release.
            If (mMode = Fonctions.ModificationMode.ModifieEncart) Or (mMode = Fonctions.ModificationMode.SelectionEncart) Then
                Call DefinitionDeplacementEncartFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieImage) Or (mMode = Fonctions.ModificationMode.SelectionImage) Then
                Call DefinitionDeplacementImageFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieGraphGPS) Or (mMode = Fonctions.ModificationMode.SelectionGRAPHGPS) Then
                Call DefinitionDeplacementGraphGPSFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieInfosGPS) Or (mMode = Fonctions.ModificationMode.SelectionInfosGPS) Then
                Call DefinitionDeplacementInfosGPSFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieCadreDessin) Then
                Call DefinitionDeplacementCadreDessinFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieObjets) Or (mMode = Fonctions.ModificationMode.SelectionObjet) Then
                Call DefinitionDeplacementOBJETFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieGraphique) Or (mMode = Fonctions.ModificationMode.SelectionGraphique) Then
                Call DefinitionDeplacementGRAPHIQUEFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieGraphLegende) Or (mMode = Fonctions.ModificationMode.SelectionGraphLegende) Then
                Call DefinitionDeplacementGraphLegendeFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieEchelle) Or (mMode = Fonctions.ModificationMode.SelectionEchelle) Then
                Call DefinitionDeplacementEchelleFin()
            ElseIf (mMode = Fonctions.ModificationMode.ModifieTitre) Or (mMode = Fonctions.ModificationMode.SelectionTitre) Then
                Call DefinitionDeplacementTitreFin()
            ElseIf (mMode = Fonctions.ModificationMode.SelectionShape) Then
                'Fin de définition
                DefinitionSelectionFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementSelection) Then
                ' Selection, label and annotation moves need the release point to place the item.
                ' The other Fin handlers take no coordinates.
                DefinitionDeplacementSelectionFin(e.X, e.Y)
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementEtiquette) Then
                DefinitionDeplacementEtiquetteFin(e.X, e.Y)
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementRapport) Then
                DefinitionDeplacementRapportFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementTableau) Then
                DefinitionDeplacementTableauFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementAnnotation) Then
                DefinitionDeplacementAnnotationFin(e.X, e.Y)
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementLegende) Then
                DefinitionDeplacementLegendeFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementGraphDiagramme) Then
                DefinitionDeplacementDiagrammeGraphFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementLegendeDiagrammes) Then
                DefinitionDeplacementLegendeDiagrammesFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementFlecheNord) Then
                DefinitionDeplacementFlecheNordFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementLegendePolygones) Then
                DefinitionDeplacementLegendeCouchesFin()
            ElseIf (mMode = Fonctions.ModificationMode.DeplacementLegendeIcones) Then
                DefinitionDeplacementLegendeIconesFin()
            ElseIf (mMode = Fonctions.ModificationMode.SelectionObjet) Then
                SelectionneObjet(e.X, e.Y)
            ElseIf (mMode = Fonctions.ModificationMode.SelectionGraphique) Then
                ' A chart is only stored as the selection when the click point lies on one.
                If mCarte.mGraphiques.IsOnGraph(e.X, e.Y) Then
                    mSelGraphique = mCarte.mGraphiques.GetGraph(e.X, e.Y)
                End If
            ElseIf mMode = Fonctions.ModificationMode.TailleFenetre Then
                DefinitionTailleFenetreFin(e.X, e.Y)
            ElseIf mMode = Fonctions.ModificationMode.ModifieSymbolBand Then
                ' Releasing the mouse after a symbol band change always returns the control to
                ' Normal mode.
                mMode = Fonctions.ModificationMode.Normal
            End If
        End If
    End Sub
    ''' <summary>
    ''' IsOnCoinCarte counts as normal, so hovering over a map corner does not stop selection events
    ''' from being raised.
    ''' </summary>
    Private Function IsModeNormal() As Boolean
        Return (mMode = Fonctions.ModificationMode.Normal Or mMode = Fonctions.ModificationMode.IsOnCoinCarte)
    End Function


#End Region
    ''' <summary>
    ''' Re-fits the report to the map, but only while the map's handles are being moved. Clicks in
    ''' any other mode are ignored.
    ''' </summary>
    Private Sub IsAjuste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsAjuste.Click
        If mMode = Fonctions.ModificationMode.DeplacementPucesCarte Then
            mCarte.AjusterRapport()
            P.Invalidate()
        End If
    End Sub
#Region "Mise en page, Imprimer et Config"
    ''' <summary>
    ''' Each print entry point does nothing without a loaded map and passes the current map to the
    ''' shared mPrint helper.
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

#End Region
#Region "Disposed"
    ''' <summary>
    ''' Reset runs while mCarte is still set. Clearing the field afterwards makes every later guard
    ''' on mCarte Nothing exit instead of touching a disposed map.
    ''' </summary>
    Private Sub CartesControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
        If mCarte Is Nothing Then Exit Sub
        Reset()
        mCarte.Dispose()
        mCarte = Nothing
    End Sub

#End Region
#Region "Selection change event"
#Region "Events"
    ''' <summary>
    ''' Reports whether the selected layer has at least one selected ID. When throwEvents is True,
    ''' the selection-changed refresh runs only in that non-empty case, so an empty selection raises
    ''' nothing.
    ''' </summary>
    Friend Function HasSelection(ByVal throwEvents As Boolean) As Boolean
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            If nCF.SelectedIDs.Count > 0 Then
                If throwEvents Then
                    onSelectionChanged()
                End If

                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' SelectionActivate is raised only in a normal mode with a non-empty selection. Any other case
    ''' goes through the deactivation path instead, and the tool windows are refreshed afterwards in
    ''' both cases.
    ''' </summary>
    Public Sub onSelectionActivated()
        If IsModeNormal() And HasSelection(False) Then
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
    ''' Refreshes only the tool windows that exist and are visible. The data window is closed when
    ''' the selected layer reports that it could not show its selection data.
    ''' </summary>
    Public Sub onSelectionChanged()
        If Not ToolWindowFactory.DToolsStats Is Nothing Then
            If ToolWindowFactory.DToolsStats.Visible Then
                VisualiserStatsSelection()
            End If
        End If
        If Not ToolWindowFactory.DToolsDonnees Is Nothing Then
            If ToolWindowFactory.DToolsDonnees.Visible Then
                Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
                If Not (nCF Is Nothing) Then
                    Dim nB As Boolean = nCF.VisualiserDonneesSelection()
                    If Not nB Then
                        ToolWindowFactory.DToolsDonnees.Close()
                    End If

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Both attribute handlers first pass the selected layer to the layers panel, which may be
    ''' Nothing, and only then raise the event.
    ''' </summary>
    Public Sub onAttributsDeActivate()
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        mCalquesControl.ActivateIA(nCF)
        RaiseEvent AttributsDeActivate()
    End Sub
    Public Sub onAttributsActivate()
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        mCalquesControl.ActivateIA(nCF)
        RaiseEvent AttributsActivate()
    End Sub
    Public Sub onProjectionChanged() Implements ICarteControl.onProjectionChanged
        RaiseEvent ProjectionChanged()
    End Sub
    Public Sub onChangeCalque()
        RaiseEvent NbCalqueChanged()
    End Sub
    Public Sub onMainMoved()
        RaiseEvent MainMoved()
    End Sub
    Public Sub onZoomChanged() Implements ICarteControl.onZoomChanged
        ' Updates the zoom dial before raising ZoomChanged, so listeners already see the new
        ' value.
        SetZoomPotarValue()
        RaiseEvent ZoomChanged()
    End Sub
    Public Sub onExporterTable(ByVal Path As String)
        MyMenuManager.AssistantExporter(Path)
    End Sub
    Public Sub onSaveMIC(ByVal Path As String) Implements ICarteControl.onSaveMIC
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
    ''' The shorter overload always compiles with Forced set to True.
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
    ''' The Sender argument is not used: the event always carries this control's map. Nothing is
    ''' raised while a redraw is in progress.
    ''' </summary>
    Public Sub onAffichePanel(ByVal Sender As MyCartes, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
        If IsDessinEnCours Then Exit Sub
        RaiseEvent AffichePanel(mCarte, Panel, Text, Mode)
    End Sub
    Public Sub onAfficheRegroupe(ByVal Sender As MyCartes, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel, ByVal NbZones As Integer)
        If IsDessinEnCours Then Exit Sub
        RaiseEvent AfficheRegroupe(mCarte, Panel, Text, Mode, NbZones)
    End Sub

#End Region
#End Region
#Region "Mise a jour des fenetres flottantes"
    ''' <summary>
    ''' IsAlreadyHide stops a second call from overwriting the saved visibility with False. The
    ''' layer window's visibility is recorded here but left as it is, and AfficheFenetres restores
    ''' both saved values.
    ''' </summary>
    Public Sub CacheFenetres()
        'Stocker type de visibilité
        If IsAlreadyHide Then Exit Sub
        ToolWindowFactory.DeActivateTools()
        If Not DAdresses Is Nothing Then DAdresses.Visible = False
        If Not DDistanceAdresses Is Nothing Then DDistanceAdresses.Visible = False
        TObjVisible = TObj.Visible
        TCalqueVisible = TCalque.Visible
        TObj.Visible = False
        IsAlreadyHide = True
    End Sub
    ''' <summary>
    ''' The address windows are restored from their own mIsVisible flags rather than from saved
    ''' state. Clearing IsAlreadyHide lets the next CacheFenetres save visibility again.
    ''' </summary>
    Public Sub AfficheFenetres()
        ToolWindowFactory.ActivateTools(Me)
        If Not DAdresses Is Nothing Then DAdresses.Visible = mIsVisibleAdresses
        If Not DDistanceAdresses Is Nothing Then DDistanceAdresses.Visible = mIsVisibleDistanceAdresses
        TObj.Visible = TObjVisible
        TCalque.Visible = TCalqueVisible
        IsAlreadyHide = False
    End Sub
    ''' <summary>
    ''' When no layer is selected, the map itself is used if it holds items, otherwise the first
    ''' layer in its list. The data panel is then synced without loading points: by type for the
    ''' map, by layer name for other layers.
    ''' </summary>
    Public Sub Activate()
        AfficheFenetres()
        SetHandlersPanel()
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If nCF Is Nothing AndAlso mCarte IsNot Nothing Then
            If mCarte.Count > 0 Then
                nCF = mCarte
            Else
                nCF = mCarte.mListeCouches.FirstOrNothing
            End If
        End If
        If Not nCF Is Nothing Then
            nCF.ActiverCouche()
            If nCF.TypeParent = Fonctions.TypeDeParent.Carte Then
                mPanelDC_GroupeChanged(nCF.TypeParent.ToString, False)
            Else
                mPanelDC_NomGroupeChanged(nCF.NomCouche, False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Undoes Activate in the opposite order: hides the windows, closes the data view, detaches the
    ''' panel handlers and reports that attributes are no longer active.
    ''' </summary>
    Public Sub DeActivate()
        CacheFenetres()
        mDC.Close()
        RemoveHandlersPanel()
        onAttributsDeActivate()
    End Sub

#End Region
#Region "Ouverture Fermeture du stockage de la carte de point"
    ''' <summary>
    ''' Closes paths, points and point items on the map, then points and point items on every layer
    ''' in mCarte.mListeCouches.
    ''' </summary>
    Private Sub CloseAllPts()
        mCarte.ClosePaths()
        mCarte.ClosePTS()
        mCarte.ClosePTSItems()
        For Each pair As KeyValuePair(Of String, MyCoucheFactory) In mCarte.mListeCouches
            pair.Value.ClosePTS()
            pair.Value.ClosePTSItems()
        Next
    End Sub
    ''' <summary>
    ''' A progress display is shown only above 50 rows. A layer without a table gives -1, so it
    ''' never shows one. The one-second pause keeps the display visible briefly before it ends.
    ''' </summary>
    Public Sub OpenLoadPoints()
        Dim nCount As Integer = CountRowsPtsGroupeSelected()
        If nCount > 50 Then
            onDemarreProgress()
        End If
        OpenPtsGroupeSelected()
        If nCount > 50 Then
            System.Threading.Thread.Sleep(1000)
            onFinProgress()
        End If
    End Sub
    ''' <summary>
    ''' Returns the row count N of the selected layer's table, or -1 when there is no selected layer
    ''' or it has no table.
    ''' </summary>
    Public Function CountRowsPtsGroupeSelected() As Integer
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            If Not (nCF.TableSELRAZO Is Nothing) Then
                Return nCF.TableSELRAZO.N
            Else : Return -1
            End If
        End If
        Return -1
    End Function
    Public Function IsOpenPtsGroupeSelected() As Boolean
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        ' With no selected layer there is nothing to open, so it reports True.
        If nCF Is Nothing Then Return True
        Return nCF.IsOpenPTS
    End Function
    ''' <summary>
    ''' IsChargementPointsEnCours is set before the invalidate, so a repaint during the load can see
    ''' that points are loading. Points, items and paths are opened only when the layer's points are
    ''' not already open.
    ''' </summary>
    Public Sub OpenPtsGroupeSelected()
        IsChargementPointsEnCours = True
        P.Invalidate()
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not nCF Is Nothing Then
            If Not nCF.IsOpenPTS Then
                nCF.OpenPTS()
                nCF.OpenPTSItems()
                nCF.OpenPaths()
            End If
        End If
        IsChargementPointsEnCours = False
    End Sub
#End Region
#Region "Mgnt Panel données, calque, editeur ligne"
    Private Sub mPanelCalque_FenetreFlottante() Handles mPanelCalque.FenetreFlottante
        AfficherCalques()
    End Sub
    Private Sub mPanelEditeurLigne_FenetreFlottante() Handles mPanelEditeurLigne.FenetreFlottante
        AfficherEditeurLigne()
    End Sub
    Private Sub mPanelDC_FenetreFlottante() Handles mPanelDC.FenetreFlottante
        AfficherPanelDonnees()
    End Sub
    Private Sub mPanelDC_VisibleChange(ByVal Sender As Object, ByVal Visible As Boolean) Handles mPanelDC.VisibleChange
        If Not Visible Then Me.Focus()
    End Sub

    ''' <summary>
    ''' Switches the data panel to the layer named in the panel. The selection is cleared without
    ''' raising an event and the old data is closed before anything else happens.
    ''' </summary>
    Friend Sub mPanelDC_NomGroupeChanged(ByVal NomGroupe As String, ByVal LoadPoints As Boolean)
        If mCarte Is Nothing Then Exit Sub

        ClearSelected(False) 'False pour ne pas envoyer deselect event
        mDC.Close()
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not nCF Is Nothing Then
            ' Records the layer-activation command using the name currently shown in the panel's
            ' name box, not the NomGroupe argument.
            GenereSyntaxeACTIVERCOUCHE(nCF.TypeParent, mPanelDC.NomGroupe.Text)
            If Not (nCF.TableSELRAZO Is Nothing) Then
                ' Data is opened only when the table's file exists on disk. A missing table or
                ' file deactivates attributes instead. Points are loaded only if the caller asked
                ' for it and they are not open yet.
                If System.IO.File.Exists(nCF.TableSELRAZO.Fichier) Then
                    If Not nCF.IsOpenPTS And LoadPoints Then
                        nCF.OpenPTS()
                        nCF.OpenPTSItems()
                        nCF.OpenPaths()
                    End If
                    mDC.OuvreDonnees(nCF.TableSELRAZO.Fichier)
                    mPanelDC.Text = nCF.TableSELRAZO.Fichier
                    DCBind()
                    onAttributsActivate()
                Else : onAttributsDeActivate()
                End If
            Else : onAttributsDeActivate()
            End If
            If nCF.TypeParent = Fonctions.TypeDeParent.Carte Then
                mPanelDC.PanelNomGroupe.Visible = False
            End If
            SetMenuSelection(nCF)
        End If
        P.Invalidate()
        ' Every call ends with a repaint and a menu reset, whether or not a layer was found.
        RaiseEvent ReinitMenuAttributs()
    End Sub
    Public Sub BindNomGroupes()
        If mCarte Is Nothing Then Exit Sub
        ' Enum.Parse reads the group type from the panel text without regard to case. It throws if
        ' the text names no TypeDeParent member.
        Dim nTP As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text, True)

        mPanelDC.NomGroupe.Items.Clear()
        ' The map type has no named layers, so the name list stays empty for it. For other types,
        ' the first name is selected whenever there is at least one.
        If nTP <> Fonctions.TypeDeParent.Carte Then
            Dim nList As List(Of MyCoucheFactory) = mCarte.mListeCouches.ToList(nTP)
            For i As Integer = 0 To nList.Count - 1
                mPanelDC.NomGroupe.Items.Add(nList(i).NomCouche)
            Next
        End If
        If mPanelDC.NomGroupe.Items.Count > 0 Then
            mPanelDC.NomGroupe.Text = mPanelDC.NomGroupe.Items.Item(0)
        End If
        RaiseEvent ChangeListeCouches()
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Runs when the panel's group type changes. It rebuilds the name list first, so the layer that
    ''' is resolved next matches the new group.
    ''' </summary>
    Friend Sub mPanelDC_GroupeChanged(ByVal Gr As String, ByVal loadPoints As Boolean)
        If mCarte Is Nothing Then Exit Sub

        ClearSelected(False)
        BindNomGroupes()

        mDC.Close()
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not nCF Is Nothing Then
            ' The map is activated with an empty name and hides the name row. Other types use the
            ' name selected by BindNomGroupes.
            If nCF.TypeParent = Fonctions.TypeDeParent.Carte Then
                GenereSyntaxeACTIVERCOUCHE(nCF.TypeParent, "")
                mPanelDC.PanelNomGroupe.Visible = False
            Else
                GenereSyntaxeACTIVERCOUCHE(nCF.TypeParent, mPanelDC.NomGroupe.Text)
                mPanelDC.PanelNomGroupe.Visible = True
            End If

            If Not (nCF.TableSELRAZO Is Nothing) Then
                If System.IO.File.Exists(nCF.TableSELRAZO.Fichier) Then
                    If Not nCF.IsOpenPTS And loadPoints Then
                        nCF.OpenPTS()
                        nCF.OpenPTSItems()
                        nCF.OpenPaths()
                    End If
                    mDC.OuvreDonnees(nCF.TableSELRAZO.Fichier)
                    mPanelDC.Text = nCF.TableSELRAZO.Fichier
                    DCBind()
                    onAttributsActivate()
                Else : onAttributsDeActivate()
                End If
            Else : onAttributsDeActivate()
            End If
            If nCF.TypeParent = Fonctions.TypeDeParent.Carte Then
                mPanelDC.PanelNomGroupe.Visible = False
            Else
                mPanelDC.PanelNomGroupe.Visible = True
            End If
            SetMenuSelection(nCF)
            ' At most one of the flux, network and circle flags is True, matching the layer's
            ' type. For the map type all three are False.
            onIsFlux(nCF.TypeParent = Fonctions.TypeDeParent.Flux)
            onIsReseaux(nCF.TypeParent = Fonctions.TypeDeParent.Reseau)
            onIsCercle(nCF.TypeParent = Fonctions.TypeDeParent.Cercle)
        Else
            ' With no layer to show, the panel falls back to the map group and every type flag is
            ' cleared.
            mPanelDC.PanelNomGroupe.Visible = False
            mPanelDC.SetGroupe(Fonctions.TypeDeParent.Carte.ToString)
            onIsFlux(False)
            onIsReseaux(False)
            onIsCercle(False)
        End If
        P.Invalidate()
        RaiseEvent ReinitMenuAttributs()
        Me.Focus()
    End Sub

    ''' <summary>
    ''' Passes the redraw flag to the selected layer, then returns focus to the control.
    ''' </summary>
    Public Sub DataBind(ByVal Redessine As Boolean)
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            nCF.DataBind(Redessine)
        End If
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Sends the names of the selected layer's ID and value variables to listeners. An index of -1
    ''' means the role is not set, so no event is raised for it.
    ''' </summary>
    Public Sub DCBind()
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory
        Dim nTP As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        Dim s As String
        nCF = GetCoucheFactorySelected()

        If Not (nCF Is Nothing) Then
            If nCF.IDIndex > -1 Then
                If Not (nCF.Variables Is Nothing) Then
                    Dim nVar As Base.Variables.MyVariable = nCF.Variables(nCF.IDIndex)
                    If Not nVar Is Nothing Then
                        s = nVar.Nom
                        onChangeID(s)
                    End If
                End If
            End If
            'On met à bind Valeur.
            If nCF.ValeurIndex > -1 Then
                If Not (nCF.Variables Is Nothing) Then
                    Dim nVar As Base.Variables.MyVariable = nCF.Variables(nCF.ValeurIndex)
                    If Not nVar Is Nothing Then
                        Dim nV As String = nVar.Nom
                        s = nV
                        onChangeValeur(s)
                    End If
                End If
            End If
            ' The casts rely on TypeParent matching the layer's concrete class. Flux layers report
            ' origin and destination IDs.
            Select Case nCF.TypeParent
                Case Fonctions.TypeDeParent.Flux
                    Dim nCFF As MyFlux = CType(nCF, MyFlux)
                    If nCFF.mIDOriIndex > -1 Then
                        If Not (nCFF.Variables Is Nothing) Then
                            Dim nVar As Base.Variables.MyVariable = nCFF.Variables(nCFF.mIDOriIndex)
                            If Not nVar Is Nothing Then
                                Dim nV As String = nVar.Nom
                                s = nV
                                onChangeIDORI(s)
                            End If
                        End If
                    End If
                    If nCFF.mIDDestIndex > -1 Then
                        If Not (nCFF.Variables Is Nothing) Then
                            Dim nVar As Base.Variables.MyVariable = nCFF.Variables(nCFF.mIDDestIndex)
                            If Not nVar Is Nothing Then
                                Dim nV As String = nVar.Nom
                                s = nV
                                onChangeIDDEST(s)
                            End If
                        End If
                    End If
                Case Fonctions.TypeDeParent.Cercle
                    Dim nCFF As MyCercles = CType(nCF, MyCercles)
                    If nCFF.mRayonIndex > -1 Then
                        If Not (nCFF.Variables Is Nothing) Then
                            Dim nVar As Base.Variables.MyVariable = nCFF.Variables(nCFF.ValeurIndex)
                            If Not nVar Is Nothing Then
                                Dim nV As String = nVar.Nom
                                s = nV
                                onChangeRayonCercleVar(s)
                            End If
                        End If
                    End If
                ' Network nodes reuse the IDORI and IDDEST events, so listeners treat node origin
                ' and destination the same way as flux endpoints.
                Case Fonctions.TypeDeParent.Reseau
                    Dim nCFF As MyReseaux = CType(nCF, MyReseaux)
                    If nCFF.mNoeudOriIndex > -1 Then
                        If Not (nCFF.Variables Is Nothing) Then
                            Dim nVar As Base.Variables.MyVariable = nCFF.Variables(nCFF.mNoeudOriIndex)
                            If Not nVar Is Nothing Then
                                Dim nV As String = nVar.Nom
                                s = nV
                                onChangeIDORI(s)
                            End If
                        End If
                    End If
                    If nCFF.mNoeudDestIndex > -1 Then
                        If Not (nCFF.Variables Is Nothing) Then
                            Dim nVar As Base.Variables.MyVariable = nCFF.Variables(nCFF.mNoeudDestIndex)
                            If Not nVar Is Nothing Then
                                Dim nV As String = nVar.Nom
                                s = nV
                                onChangeIDDEST(s)
                            End If
                        End If
                    End If
            End Select
        End If

        Me.Focus()
    End Sub

#End Region
#Region "Gestion sélection depuis panel données"
    ''' <summary>
    ''' Index is a one-based position within the current selection. For example, Index 3 highlights
    ''' the row ID stored in SelectedIDs(2).
    ''' </summary>
    Public Sub SelectLigneSelection(ByVal Index As Integer)
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            mSelectedIndice = nCF.SelectedIDs(Index - 1)
            P.Invalidate()
        End If
    End Sub
    Public Sub SelectLigne(ByVal Index As Integer)
        If mCarte Is Nothing Then Exit Sub
        ' Turns a one-based panel row into the zero-based row index, so row 1 becomes 0.
        mSelectedIndice = Index - 1
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Replaces the layer's selection with the given rows and shifts each ID down by one. For
    ''' example, IDs 5 and 9 become selected rows 4 and 8.
    ''' </summary>
    Public Sub SelectLignes(ByVal IDValues As Selrazo.Data.Database.Index.MyRowIDArray)
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            nCF.SelectedIDs.Clear()
            For i As Integer = 0 To IDValues.Count - 1
                nCF.SelectedIDs.Add(IDValues(i) - 1)
            Next
            P.Invalidate()
        End If
    End Sub
    Public Sub SetResultatRechercheMultiple(ByVal A As Selrazo.Config.Index.MyRowIDArray)
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory = GetCoucheFactorySelected()
        If Not nCF Is Nothing Then
            ' The search result array becomes the selection object as given, with no one-based
            ' shift. Data is shown only when the result is not empty.
            nCF.SelectedIDs = A
            If A.Count > 0 Then
                nCF.VisualiserDonneesSelection()
            End If
            P.Invalidate()
        End If
    End Sub
#End Region
#Region "Gestion sélection depuis carte"
    ''' <summary>
    ''' The panel's type box is set for every type, but only non-map types also set the layer name.
    ''' The activation command is recorded either way.
    ''' </summary>
    Friend Sub SetPanelObjet(ByVal TP As Fonctions.TypeDeParent, ByVal NomGroupe As String)
        Select Case TP
            Case Fonctions.TypeDeParent.Carte
                mPanelDC.ListeGroupe.Text = TP.ToString
            Case Else
                mPanelDC.ListeGroupe.Text = TP.ToString
                mPanelDC.NomGroupe.Text = NomGroupe
        End Select
        GenereSyntaxeACTIVERCOUCHE(TP, NomGroupe)
    End Sub
#End Region
#Region "Modification de la source de donnée"
    Public Sub SetIDVar(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory
        Dim nTP As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        nCF = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            ' The SETID command is recorded before the layer's ID variable is changed.
            GenereSyntaxeSETID(NomVar)
            nCF.SetIDVar(NomVar)
        End If
    End Sub
    ''' <summary>
    ''' The rename is handed to the selected layer unchanged, and no command is recorded for it.
    ''' </summary>
    Public Sub ChangeNomVariable(ByVal OldVar As String, ByVal NewVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory
        Dim nTP As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text, True)
        nCF = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            nCF.ChangeNomVariable(OldVar, NewVar)
        End If
    End Sub

    ''' <summary>
    ''' Passes the variable name to the selected layer's edit routine. Without a map or a selected
    ''' layer nothing happens.
    ''' </summary>
    Public Sub ModifieVariable(ByVal NomVar As String)
        If mCarte Is Nothing Then Exit Sub
        Dim nCF As MyCoucheFactory
        Dim nTP As Fonctions.TypeDeParent = System.Enum.Parse(GetType(Fonctions.TypeDeParent), mPanelDC.ListeGroupe.Text, True)

        nCF = GetCoucheFactorySelected()
        If Not (nCF Is Nothing) Then
            nCF.ModifieVariable(NomVar)
        End If
    End Sub
#End Region
End Class
