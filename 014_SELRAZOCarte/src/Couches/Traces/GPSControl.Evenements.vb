' Handles user interaction for the map control: mouse, wheel, keyboard and double-click input is
' turned into calls on the map object mCarte, cursor positions are shown in status panels, and map
' notifications are relayed as events. The shared field mMode holds the current editing mode.
' Mouse-up uses it to pick the matching "Fin" routine that finishes a drag or selection, and some
' of those routines put it back to Normal. While IsLockZoom is set, the wheel, mouse-up and the
' coordinate readout do nothing; ZoomFinished clears it. Progress calls become events unless
' IsLockProgress is set, and the symbol-bar interface members read and write the picture box P and
' its mouse handlers.
Imports System.Threading
Imports Selrazo.Config.Configuration
Imports System.ComponentModel
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Formes.Tools
Imports Selrazo.Carte.Formes.Variables
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur.GeoProjections.Declarations

Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits UserControl
    Implements ICarteControl
    Implements IBarreSymboleControl

#Region "Déclaration des mcCarte"
#Region "Curseurs"
#End Region
#Region "Module"
#End Region
#End Region
#Region " GPSControl "

#Region "Events"
#End Region

#Region "Périmetre 100%"
    ''' <summary>
    ''' Vérifie si c'est sur le bord du cadre de dessin
    ''' </summary>
    Private Function IsOnBorderCadreDessin(ByVal x As Integer, ByVal y As Integer) As Boolean
        ' Builds the four corners of mCadreDessin and tests the point against each edge. Traced
        ' with R = (10, 20, 100, 50), the points are TL = (10,20), TR = (10,70), BR = (110,70) and
        ' BL = (110,20), so the four segments are the left, bottom, right and top edges and
        ' together cover the whole outline.
        Dim R As Rectangle = mCarte.mCadreDessin
        Dim TL As New Point(R.X, R.Y)
        Dim TR As New Point(R.X, R.Y + R.Height)
        Dim BR As New Point(R.X + R.Width, R.Y + R.Height)
        Dim BL As New Point(R.X + R.Width, R.Y)

        Dim C As New Point(x, y)
        If Base.MyIntersection.IsOnLine(C, TL, TR) Then Return True
        If Base.MyIntersection.IsOnLine(C, TR, BR) Then Return True
        If Base.MyIntersection.IsOnLine(C, BR, BL) Then Return True
        If Base.MyIntersection.IsOnLine(C, BL, TL) Then Return True
        ' A point that is on none of the edges still counts when it is near the centre handle.
        ' That handle comes from GetBoundsAt100Pct rather than mCadreDessin, and only the Milieu
        ' result qualifies here; the other eight handles do not.
        If IsOnCoinCadreDessin(C.X, C.Y) = TypeDeBordObjet.Milieu Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Vérifie si c'est sur les coins du cadre de dessin
    ''' </summary>
    Private Function IsOnCoinCadreDessin(ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet
        ' Hit-tests nine handles of the 100% bounds, passing IsOnCoin the same tolerance of 8 each
        ' time. The order is the four corners, the centre, then the four edge midpoints, and the
        ' first match wins, so on a very small rectangle where handles overlap, a corner takes
        ' priority over a midpoint.
        Dim R As Rectangle = mCarte.GetBoundsAt100Pct
        Dim TL As New Point(R.Left, R.Top)
        Dim TR As New Point(R.Left + R.Width, R.Top)
        Dim BR As New Point(R.Left + R.Width, R.Top + R.Height)
        Dim BL As New Point(R.Left, R.Top + R.Height)
        Dim C As New Point(x, y)

        ' R.Width / 2 is a floating division, and the implicit conversion to Integer rounds half
        ' to even. For example, Left = 10 and Width = 101 give 60.5, and the centre X becomes 60.
        Dim CC As New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)
        Dim CB As New Point(R.Left + R.Width / 2, R.Top + R.Height)
        Dim CH As New Point(R.Left + R.Width / 2, R.Top)
        Dim CG As New Point(R.Left, R.Top + R.Height / 2)
        Dim CD As New Point(R.Left + R.Width, R.Top + R.Height / 2)

        If IsOnCoin(TL, C, 8) Then Return TypeDeBordObjet.CoinHautGauche
        If IsOnCoin(TR, C, 8) Then Return TypeDeBordObjet.CoinHautDroit
        If IsOnCoin(BL, C, 8) Then Return TypeDeBordObjet.CoinBasGauche
        If IsOnCoin(BR, C, 8) Then Return TypeDeBordObjet.CoinBasDroit
        If IsOnCoin(CC, C, 8) Then Return TypeDeBordObjet.Milieu
        If IsOnCoin(CB, C, 8) Then Return TypeDeBordObjet.MilieuBas
        If IsOnCoin(CH, C, 8) Then Return TypeDeBordObjet.MilieuHaut
        If IsOnCoin(CG, C, 8) Then Return TypeDeBordObjet.MilieuGauche
        If IsOnCoin(CD, C, 8) Then Return TypeDeBordObjet.MilieuDroit
        ' NullePart is returned when the point is near none of the nine handles.
        Return TypeDeBordObjet.NullePart
    End Function
#End Region
    ''' <summary>
    ''' Works as a toggle. When called in ModifieCadreDessin mode, it redraws the map at the
    ''' control's current size, returns to Normal and repaints P. In any other mode it enters
    ''' ModifieCadreDessin. The Object result is never assigned, so the function returns Nothing.
    ''' </summary>
    Public Function DefinitionDeplacementCadreDessinFin() As Object
        If mMode = ModificationMode.ModifieCadreDessin Then
            mCarte.ReDraw(Me.Width, Me.Height)
            mMode = ModificationMode.Normal
            P.Invalidate()
        Else
            mMode = ModificationMode.ModifieCadreDessin
        End If
    End Function
#End Region
#Region "Double Click"
    ''' <summary>
    ''' Edits a table cell under the cursor. The screen position is converted with the control's own
    ''' PointToClient. The cell is cloned, and the clone is passed to SetProprietes, so the stored
    ''' cell changes only when that call returns True.
    ''' </summary>
    Private Sub P_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim P As Point = Cursor.Position
        Dim pP = PointToClient(P)
        If mCarte Is Nothing Then Exit Sub
        ' Two nested hit tests: first a table at the point, then a cell within it. GetCellule is
        ' called again with the same coordinates to reach the cell the clone came from, so the
        ' clone's properties are copied back into the cell they were taken from.
        If mCarte.mTableaux.IsOnTableau(pP.x, pP.y) Then
            Dim mC As Selrazo.Utilities.Tableaux.MyCellule
            Dim mTableau As Selrazo.Utilities.Tableaux.MyTableau = mCarte.mTableaux.GetTableau(pP.x, pP.y)
            If mTableau.IsOnCellule(pP.x, pP.y) Then
                mC = mTableau.GetCellule(pP.X, pP.Y).Clone()
                If mC.SetProprietes(True) Then
                    mTableau.GetCellule(pP.X, pP.Y).GetProprietesFrom(mC, True)
                    mTableau.ReDraw()
                End If
            End If
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Fills three status panels as the cursor moves. Panel 1 shows real-world coordinates, panel 2
    ''' shows pixel coordinates (plus longitude and latitude when a projection exists), and panel 3
    ''' shows the mode name. Nothing is shown while a zoom is locked.
    ''' </summary>
    Friend Sub AfficheDonnesPanel(ByVal Sender As ICarte, ByVal x As Integer, ByVal y As Integer) Implements ICarteControl.AfficheDonnesPanel
        If IsLockZoom Then Exit Sub
        ' Any exception raised during the conversions or panel updates is caught and ignored, so
        ' the panels keep their previous text for that move.
        Try
            Dim P As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(x, y)
            If mCarte.mProjection IsNot Nothing Then
                Dim P2 As MyTriPoint = GetLongLat(P)
                ' With the "# ### ##0.00" pattern, 1234567.891 is shown as "1 234 567.89", using
                ' the culture's decimal separator. The projection's unit text is appended after
                ' both X and Y.
                onAffichePanel(mCarte, 1, "X= " & Format(P.X, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite) & " ; Y= " & Format(P.Y, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite), ModeDonneesPanel.Normal)
                onAffichePanel(mCarte, 3, mMode.ToString(), ModeDonneesPanel.Normal)
            Else
                onAffichePanel(mCarte, 1, "X= " & Format(P.X, "# ### ##0.00") & " ; Y= " & Format(P.Y, "# ### ##0.00"), ModeDonneesPanel.Normal)
                onAffichePanel(mCarte, 3, mMode.ToString, ModeDonneesPanel.Normal)
            End If
            ' Panel 2 always shows the raw x and y received, formatted as whole numbers. When a
            ' projection exists, longitude and latitude are added in front with five decimals.
            If mCarte.mProjection Is Nothing Then
                Dim Pt As PointF = mCarte.GetPTPBoxFromReelCoordonnees(P)
                onAffichePanel(mCarte, 2, "X= " & Format(x, "0") & " ; Y= " & Format(y, "0"), ModeDonneesPanel.Normal)
            Else
                Dim TrP As MyTriPoint = GetLongLat(P)
                onAffichePanel(mCarte, 2, "Long= " & Format(TrP.X, "0.00000") & " ; Lat= " & Format(TrP.Y, "0.00000") & "  /  X= " & Format(x, "0") & " ; Y= " & Format(y, "0"), ModeDonneesPanel.Normal)
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Ends the zoom lock. Until this runs, the wheel, mouse-up and the coordinate panels ignore
    ''' input.
    ''' </summary>
    Sub ZoomFinished()
        ''fin du thread zoom de la carte
        IsLockZoom = False
    End Sub
    ''' <summary>
    ''' The wheel zooms only in Zoom mode and only when no zoom is locked. A positive delta zooms in
    ''' around the cursor, a negative one zooms out, and zero does nothing.
    ''' </summary>
    Private Sub P_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If IsLockZoom Then Exit Sub
        If mMode = ModificationMode.Zoom Then
            If e.Delta > 0 Then
                mCarte.ZoomAgrandir(e.X, e.Y)
            ElseIf e.Delta < 0 Then
                mCarte.ZoomReduire(e.X, e.Y)
            End If
        ElseIf mMode = ModificationMode.Main Then
            'Verify if positive
            If e.Delta > 0 Then
            End If
        End If
    End Sub
    ''' <summary>
    ''' Gives P the focus on entry so it receives wheel and key input. Bounds is captured before
    ''' BeforeFocused is raised, and its earlier Y is passed to AfterFocused after the focus change.
    ''' </summary>
    Private Sub P_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not P.Focused Then
            Dim LastSplit As Rectangle = Me.Bounds
            RaiseEvent BeforeFocused()
            P.Focus()
            RaiseEvent AfterFocused(LastSplit.Y)
        End If
    End Sub
    ''' <summary>
    ''' A chain of guards drops the release when there is no map, when the symbol bar is handling
    ''' input, when IsCCHandled is False, when a zoom is locked, or on a second click (double-clicks
    ''' are handled separately). Only the left button is acted on.
    ''' </summary>
    Friend Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Si modification Symbole
        If mCarte Is Nothing Then Exit Sub
        If mIsSymbolBarreHandle Then Exit Sub
        If Not IsCCHandled Then Exit Sub
        ''Si Zoom déjà en cours
        If IsLockZoom Then Exit Sub
        If e.Clicks = 2 Then Exit Sub
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If e.Button = MouseButtons.Left Then
            ' Selon le mode de fonctionnement
            If mMode = ModificationMode.Main Then
                ' In Main mode the pan is finished and the hand cursor restored. The method exits
                ' before the mode dispatch below.
                DeplacementMainFin()
                P.Cursor = CURHand
                Exit Sub
            ElseIf mMode = ModificationMode.Zoom Then
                ' The wait cursor is shown during the zoom call, then replaced by the cursor for
                ' the current zoom direction.
                P.Cursor = Cursors.WaitCursor
                Select Case mSensZoom
                    Case ZoomSens.Agrandir
                        mCarte.ZoomAgrandir(e.X, e.Y)
                        P.Cursor = CURZoomPlus
                    Case ZoomSens.Reduire
                        mCarte.ZoomReduire(e.X, e.Y)
                        P.Cursor = CURZoomMoins
                End Select
            End If
            ' Each edit mode and its selection mode map to the same finishing routine.
            ' TailleFenetre and DeplacementAnnotation also receive the release point.
            ' ModifieSymbolBand simply returns to Normal. Zoom mode reaches this chain but matches
            ' no branch.
            If mMode = ModificationMode.ModifieEncart Or mMode = ModificationMode.SelectionEncart Then
                DefinitionDeplacementEncartFin()
            ElseIf mMode = ModificationMode.ModifieGraphGPS Or mMode = ModificationMode.SelectionGRAPHGPS Then
                DefinitionDeplacementGraphGPSFin()
            ElseIf mMode = ModificationMode.ModifieInfosGPS Or mMode = ModificationMode.SelectionInfosGPS Then
                DefinitionDeplacementInfosGPSFin()
            ElseIf mMode = ModificationMode.ModifieEchelle Or mMode = ModificationMode.SelectionEchelle Then
                DefinitionDeplacementEchelleFin()
            ElseIf mMode = ModificationMode.ModifieTitre Or mMode = ModificationMode.SelectionTitre Then
                DefinitionDeplacementTitreFin()
            ElseIf mMode = ModificationMode.SelectionRectangle Then
                DefinitionSelectionRectangleFin()
            ElseIf mMode = ModificationMode.DeplacementFlecheNord Then
                DefinitionDeplacementFlecheNordFin()
            ElseIf mMode = ModificationMode.ModifieCadreDessin Then
                ' Because of the toggle, releasing in ModifieCadreDessin commits the frame and
                ' returns to Normal.
                DefinitionDeplacementCadreDessinFin()
            ElseIf mMode = ModificationMode.TailleFenetre Then
                DefinitionTailleFenetreFin(e.X, e.Y)
            ElseIf mMode = ModificationMode.DeplacementAnnotation Then
                DefinitionDeplacementAnnotationFin(e.X, e.Y)
            ElseIf mMode = ModificationMode.DeplacementTableau Then
                DefinitionDeplacementTableauFin()
            ElseIf mMode = ModificationMode.ModifieSymbolBand Then
                mMode = ModificationMode.Normal
            End If
        End If
    End Sub

#Region "Ouvertüre Image"
    ''' <summary>
    ''' IsOnCoinCarte is treated as a normal mode too. Or does not short-circuit, but both
    ''' comparisons have no side effects.
    ''' </summary>
    Private Function IsModeNormal() As Boolean
        Return mMode = ModificationMode.Normal Or mMode = ModificationMode.IsOnCoinCarte
    End Function
    ''' <summary>
    ''' The adjust button acts only while the map's bullets are being moved (DeplacementPucesCarte);
    ''' it then fits the ratio and repaints.
    ''' </summary>
    Private Sub IsAjuste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsAjuste.Click
        If mMode = ModificationMode.DeplacementPucesCarte Then
            mCarte.AjusterRapport()
            P.Invalidate()
        End If
    End Sub
#End Region
#Region "Imprimer"
    ''' <summary>
    ''' Each printing entry point does nothing when there is no map. Otherwise it passes mCarte to
    ''' the matching mPrint routine.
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
#Region "NewCarte"

    ''' <summary>
    ''' Reset runs while the map still exists, then the map is disposed and the field is cleared, so
    ''' later map-dependent guards exit early.
    ''' </summary>
    Private Sub CartesControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If mCarte Is Nothing Then Exit Sub
        Reset()
        mCarte.Dispose()
        mCarte = Nothing
    End Sub
#End Region
    ''' <summary>
    ''' TCalque's visibility is saved before the tools are deactivated. IsAlreadyHide stops a
    ''' repeated call from overwriting the saved value.
    ''' </summary>
    Public Sub CacheFenetres()
        If IsAlreadyHide Then Exit Sub
        ToolWindowFactory.DeActivateTools()
        TCalqueVisible = TCalque.Visible
        IsAlreadyHide = True
    End Sub
    ''' <summary>
    ''' Restores the tools and the saved TCalque visibility, then clears the hidden flag so the next
    ''' CacheFenetres call saves again.
    ''' </summary>
    Public Sub AfficheFenetres()
        ToolWindowFactory.ActivateTools(Me)
        TCalque.Visible = TCalqueVisible
        IsAlreadyHide = False
    End Sub
    ''' <summary>
    ''' In module mode the layers open in a standalone CalquesPanel. Otherwise they are shown
    ''' through the tool window factory.
    ''' </summary>
    Private Sub AfficherCalques()
        If IsModule Then
            Dim F As New CalquesPanel(Me)
            F.Show()
        Else
            ToolWindowFactory.AfficherToolsCalques(Me)
        End If
    End Sub
    Public Sub onCalqueVisibleChanged() Implements ICarteControl.onCalqueVisibleChanged
        RaiseEvent CalqueVisibleChanged()
    End Sub
    Public Sub onProjectionChanged() Implements ICarteControl.onProjectionChanged
        RaiseEvent ProjectionChanged()
    End Sub
    ''' <summary>
    ''' The layer control is linked to this control the first time, when its CC is Nothing, and is
    ''' then reinitialised.
    ''' </summary>
    Public Sub onChangeCalque()

        If CalquesControl IsNot Nothing Then
            If CalquesControl.CC Is Nothing Then
                CalquesControl.SetCarteControl(Me)
            End If
            CalquesControl.Initialisation()
        End If
    End Sub

    'GPS
    Private Sub SavePosition()
        ' Saves the map centre as longitude and latitude. The centre pixel (half of GetWidth and
        ' GetHeight) is converted to real coordinates, transformed into the projection fetched by
        ' a fixed identifier, and stored in the configuration, which is then saved. Nothing is
        ' saved when there is no map or no projection.
        If mCarte Is Nothing OrElse mCarte.mProjection Is Nothing Then Exit Sub
        Dim pPos As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(mCarte.GetWidth / 2, mCarte.GetHeight / 2)
        Dim mProj As IProjection = Projections.ProjByID(1019)
        ' Setting TypeCoord makes the transformed point's X the longitude and its Y the latitude,
        ' matching the Lon1 and Lat1 assignments below.
        mProj.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        pPos = pPos.GetTransfromProjection(mCarte.mProjection, mProj)
        Selrazo.Config.Déclarations.CONFIG.CARTE.Lat1 = pPos.Y
        Selrazo.Config.Déclarations.CONFIG.CARTE.Lon1 = pPos.X
        MyCONFIG.Save()
    End Sub
    ''' <summary>
    ''' The position is saved before the MainMoved event is raised, so listeners already see the new
    ''' centre in the configuration.
    ''' </summary>
    Public Sub onMainMoved()
        Call SavePosition()
        RaiseEvent MainMoved()
    End Sub
    ''' <summary>
    ''' The zoom slider is updated first, then the centre is saved, then listeners are notified.
    ''' </summary>
    Public Sub onZoomChanged() Implements ICarteControl.onZoomChanged
        SetZoomPotarValue()
        SavePosition()
        RaiseEvent ZoomChanged()
    End Sub
    Public Sub onSaveMIC(ByVal Path As String) Implements ICarteControl.onSaveMIC
        RaiseEvent SaveMIC(Path)
    End Sub
    Public Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
    ''' <summary>
    ''' The two-argument overload always raises Compile with Forced set to True.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean)
        RaiseEvent Compile(Code, Silent, True)
    End Sub
    Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub
    ''' <summary>
    ''' The Sender argument is not used; the event always carries mCarte.
    ''' </summary>
    Public Sub onAffichePanel(ByVal Sender As ICarte, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
        RaiseEvent AffichePanel(mCarte, Panel, Text, Mode)
    End Sub
    ''' <summary>
    ''' Tracks the Ctrl key for the KeyUp shortcuts and marks every key press as handled.
    ''' </summary>
    Private Sub CartesControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = True
        End If
        e.Handled = True
    End Sub
    ''' <summary>
    ''' Ctrl combinations clear the Ctrl flag; Ctrl+C and Ctrl+V also focus the control and bring it
    ''' to the front. Delete removes one item in priority order: the GPS graph, then the GPS infos,
    ''' then a mark under the cursor, then the scale when a scale mode is active.
    ''' </summary>
    Private Sub CartesControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.A Then
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = Keys.C Then
            IsControlPressed = False
            Me.Focus()
            Me.BringToFront()

        ElseIf IsControlPressed And e.KeyCode = Keys.V Then
            IsControlPressed = False
            Me.Focus()
            Me.BringToFront()
        ElseIf e.KeyCode = Keys.Delete Then
            ' Unlike the double-click handler, the cursor position here is converted with P's
            ' PointToClient.
            Dim pC As Point = P.PointToClient(Cursor.Position)
            If onGraphGPS IsNot Nothing Then
                MasquerGraphGPS()
            ElseIf onInfosGPS IsNot Nothing Then
                MasquerInfoGPS()
            ElseIf mCarte.mTracesGPS.IsOnMark(pC.X, pC.Y) Then
                ' The mark's parent annotation is removed from its group's mark list. The final
                ' bitmap is then rebuilt, the interaction state reset and P repainted.
                Me.onMark = mCarte.mTracesGPS.GetMark(pC.X, pC.Y)
                Dim mGroupe As MyGroupeAnnotations = onMark.oParent.oP.mListeMarks
                mGroupe.Remove(Me.onMark.oParent)
                mCarte.RedrawBMPFinal()
                Reset()
                Me.P.Invalidate()
            ElseIf mMode = ModificationMode.SelectionEchelle Or mMode = ModificationMode.ModifieEchelle Then
                MasquerEchelle()
            End If
        End If
        e.Handled = True
    End Sub

#Region "Progress"
    Public Sub SetInitialiseProgressBar(ByVal max As Integer)
    End Sub

    Private Sub SetInfoText(ByVal Value As String)
    End Sub
    Private Sub SetPerformStep()
    End Sub
    Private Sub SetIncremente(ByVal Value As Integer)
    End Sub

    Private Sub SetFinProgress()
    End Sub
    ''' <summary>
    ''' PerformStep is an increment of 1. All four progress calls here are dropped while
    ''' IsLockProgress is set.
    ''' </summary>
    Public Sub PerformStep() Implements Selrazo.Carte.Base.Divers.ICarteControl.PerformStep
        If Not IsLockProgress Then RaiseEvent IncrementeProgresse(1)
    End Sub
    Public Sub InitialiseProgressBar(ByVal max As Integer) Implements Selrazo.Carte.Base.Divers.ICarteControl.InitialiseProgressBar
        If Not IsLockProgress Then RaiseEvent InitProgresse(max)
    End Sub
    Public Sub Incremente(ByVal Value As Integer) Implements Selrazo.Carte.Base.Divers.ICarteControl.Incremente
        If Not IsLockProgress Then RaiseEvent IncrementeProgresse(Value)
    End Sub
    Public Sub ProgressInfoText(ByVal Texte As String) Implements Selrazo.Carte.Base.Divers.ICarteControl.ProgressInfoText
        ' Progress text always goes to panel 1 in Progress mode.
        If Not IsLockProgress Then RaiseEvent AffichePanelProgresse(1, Texte, ModeDonneesPanel.Progress)
    End Sub
    ''' <summary>
    ''' The end and start notifications are not gated by IsLockProgress; the start call raises
    ''' DemarreDessin.
    ''' </summary>
    Public Sub onFinProgress() Implements ICarteControl.onFinProgress
        RaiseEvent FinProgress()
    End Sub
    Public Sub onDemarreProgress() Implements ICarteControl.onDemarreProgress
        RaiseEvent DemarreDessin()
    End Sub

    Private Sub ShowProgress()
    End Sub
#End Region

#Region "Barre des Symboles"
    ''' <summary>
    ''' The symbol-bar properties read and write P directly, except P_Font, which uses the control's
    ''' own Font.
    ''' </summary>
    Public Property P_ContextMenu As System.Windows.Forms.ContextMenuStrip Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.P_ContextMenu
        Get
            Return P.ContextMenuStrip
        End Get
        Set(value As System.Windows.Forms.ContextMenuStrip)
            P.ContextMenuStrip = value
        End Set
    End Property
    Public Overloads Property P_Cursor As Cursor Implements IBarreSymboleControl.P_Cursor
        Get
            Return P.Cursor
        End Get
        Set(value As Cursor)
            P.Cursor = value
        End Set
    End Property
    Public Overloads Property P_Font As System.Drawing.Font Implements IBarreSymboleControl.P_Font
        Get
            Return Font
        End Get
        Set(value As System.Drawing.Font)
            Font = value
        End Set
    End Property
    ''' <summary>
    ''' Symbol-bar presses and releases reach the main handlers only when they fall on a band item.
    ''' </summary>
    Public Overloads Sub IBarreP_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseDown
        If mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseDown(sender, e)
        End If
    End Sub
    Public Overloads Sub IBarreP_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseMove
        ' Both branches forward the move, so moves are passed on whenever the mode is
        ' ModifieSymbolBand or the cursor is over an item. This lets a band drag keep updating
        ' after the cursor leaves the item.
        If mMode = ModificationMode.ModifieSymbolBand And Not mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseMove(sender, e)
        ElseIf mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseMove(sender, e)
        End If
    End Sub
    Public Overloads Sub IBarreP_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements IBarreSymboleControl.P_MouseUp
        If mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            P_MouseUp(sender, e)
        End If
    End Sub
    Public Overloads Property P_Size As Size Implements IBarreSymboleControl.P_Size
        Get
            Return P.Size
        End Get
        Set(value As Size)
            P.Size = value
        End Set
    End Property
    ''' <summary>
    ''' Each of these three refresh entry points only invalidates P, so repainting happens on the
    ''' next paint cycle.
    ''' </summary>
    Public Sub RefreshBarres() Implements IBarreSymboleControl.RefreshBarres
        P.Invalidate()
    End Sub
    Public Sub BarresChanged() Implements IBarreSymboleControl.BarresChanged
        P.Invalidate()
    End Sub
    Public Sub Refresh() Implements ICarteControl.Refresh
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The array held here is queried by the item hit tests in the symbol-bar mouse forwarders
    ''' above.
    ''' </summary>
    Public Property SymbolesButtonBandXml As MySymboleButtonBandArray Implements IBarreSymboleControl.SymbolesButtonBandXml
        Get
            Return mSymbolesButtonBandXml
        End Get
        Set(value As MySymboleButtonBandArray)
            mSymbolesButtonBandXml = value
        End Set
    End Property
    Public Overloads ReadOnly Property mPicture As System.Windows.Forms.PictureBox Implements IBarreSymboleControl.mPicture
        Get
            Return P
        End Get
    End Property
    ''' <summary>
    ''' While this flag is True, P_MouseUp returns before doing anything.
    ''' </summary>
    Public Property IsSymbolBarreHandle As Boolean Implements IBarreSymboleControl.IsSymbolBarreHandle
        Get
            Return mIsSymbolBarreHandle
        End Get
        Set(value As Boolean)
            mIsSymbolBarreHandle = value
        End Set
    End Property
#End Region

#Region "Délégués"
    ''' <summary>
    ''' These delegate signatures match the arguments passed in the RaiseEvent calls above, for
    ''' example AffichePanel with the map, panel number, text and mode.
    ''' </summary>
    Public Delegate Sub AffichePanelEventHandler(ByVal Sender As ICarte, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
    Public Delegate Sub AffichePanelProgresseEventHandler(ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
    Public Delegate Sub AfterFocusedEventHandler(ByVal y As Integer)
    Public Delegate Sub BeforeFocusedEventHandler()
    Public Delegate Sub CalqueVisibleChangedEventHandler()
    Public Delegate Sub CloseEventHandler()
    Public Delegate Sub CompileEventHandler(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Delegate Sub CopieFicSansDecompEventHandler(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Delegate Sub DemarreDessinEventHandler()
    Public Delegate Sub FinProgressEventHandler()
    Public Delegate Sub IncrementeProgresseEventHandler(ByVal Value As Integer)
    Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
    Public Delegate Sub InitProgresseEventHandler(ByVal Max As Integer)
    Private Enum ModeFonctionnement As Integer
        Complet = 0
        Evaluation = 1
        Expire = 2
        SansLicence = 3
    End Enum
    Public Delegate Sub RefreshCallBack()
    Public Delegate Sub SaveMICEventHandler(ByVal Path As String)
    Public Delegate Sub SetFinProgressCallBack()
    Public Delegate Sub SetIncrementeCallBack(ByVal max As Integer)
    Public Delegate Sub SetInfoTextCallBack(ByVal Info As String)
    Public Delegate Sub SetInitialiseCallBack(ByVal max As Integer)
    Public Delegate Sub SetPerformStepCallBack()
    Public Delegate Sub ZoomChangedEventHandler()
#End Region

End Class
End Namespace
