' Handles mouse, wheel and keyboard input on the map picture box P, and turns the control's
' internal notifications into public events. Input is routed by the current mMode: zoom goes
' through a short-lived MyZoom, a hand drag ends with DeplacementMainFin, and each element-drag
' mode ends with its own ...Fin method. The shared state is mCarte, mMode, IsLockZoom,
' IsControlPressed and IsLockProgress. While IsLockZoom is set it blocks panel updates, wheel
' zooms and mouse-up handling, and ZoomFinished clears it. Pan and zoom changes save the visible
' extent as longitude/latitude to the configuration. The IBarreSymboleControl members forward to
' P, or hand events to the P_ handlers only when the pointer is over a symbol band item.
Imports SELRAZO.Parseur.GeoProjections

Imports System.ComponentModel

Imports SELRAZO.Config

Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Calques
Imports SELRAZO.Carte.Formes.Variables
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Carres
Imports SELRAZO.Carte.Couches.Graphes
Imports SELRAZO.Carte.Couches.Tableaux
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Traces.MyCarteGPS
Imports SELRAZO.Carte.Couches.Zoom
Imports SELRAZO.Carte.Couches.Encart
Imports SELRAZO.Carte.Editeur

Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Symboles
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Utilities.IO


Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits System.Windows.Forms.UserControl
    Implements SELRAZO.Carte.Base.Divers.ICarteControl

#Region " Propriétés diverses "

#End Region

#Region " Propriétés calques "


#End Region



    ''' <summary>
    ''' On double-click over a table cell, opens that cell's property editor. f is declared Object,
    ''' so f.x and f.y are late-bound, and the cursor is converted with the user control's own
    ''' PointToClient.
    ''' </summary>
    Private Sub P_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim pt As Point, f As Object
        pt = System.Windows.Forms.Cursor.Position
        f = Me.PointToClient(pt)

        If mCarte Is Nothing Then Exit Sub

        If mCarte.mTableaux.IsOnTableau(f.x, f.y) Then

            Dim t As MyTableau
            t = mCarte.mTableaux.GetTableau(f.x, f.y)
            If t.IsOnCellule(f.x, f.y) Then

                Dim c As MyCellule
                ' The editor works on a clone. Only when SetProprietes(True) returns True are the
                ' properties copied back into the real cell and the table redrawn, so a cancelled
                ' edit leaves the cell untouched.
                c = CType(t.GetCellule(f.X, f.Y).Clone, MyCellule)
                If c.SetProprietes(True) Then
                    t.GetCellule(f.X, f.Y).GetProprietesFrom(c, True)
                    t.ReDraw()
                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills status panels from a P pixel position. Panel 1 gets real map coordinates, with the
    ''' projection unit when one is set. Panel 3 gets the mode name. Panel 2 gets the pixel
    ''' position, preceded by longitude/latitude when a projection exists. For example, X =
    ''' 1234567.891 shows as "1 234 567.89", with the decimal mark depending on the culture.
    ''' </summary>
    Friend Sub AfficheDonnesPanel(ByVal Sender As ICarte, ByVal x As Integer, ByVal y As Integer) Implements SELRAZO.Carte.Base.Divers.ICarteControl.AfficheDonnesPanel
        If IsLockZoom Then Exit Sub
        ' Any exception from conversion or formatting is caught and ends the update there, so
        ' panels written before the failure keep their new text.
        Try
            Dim cc As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(x, y)
            If mCarte.mProjection Is Nothing = False Then

                Dim db As MyTriPoint = GetLongLat(cc)

                onAffichePanel(mCarte, 1, "X= " & Format(cc.X, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite) & " ; Y= " & Format(cc.Y, "# ### ##0.00") & " " & MyProjectionFactory.ToStringUnite(mCarte.mProjection.Unite), ModeDonneesPanel.Normal)
            Else
                onAffichePanel(mCarte, 1, "X= " & Format(cc.X, "# ### ##0.00") & " ; Y= " & Format(cc.Y, "# ### ##0.00"), ModeDonneesPanel.Normal)
            End If
            'Mode
            onAffichePanel(mCarte, 3, mMode.ToString, ModeDonneesPanel.Normal)

            If mCarte.mProjection Is Nothing Then
                Dim db As PointF = mCarte.GetPTPBoxFromReelCoordonnees(cc)
                onAffichePanel(mCarte, 2, "X= " & Format(x, "0") & " ; Y= " & Format(y, "0"), ModeDonneesPanel.Normal)
            Else
                Dim cl As MyTriPoint = GetLongLat(cc)
                onAffichePanel(mCarte, 2, "Long= " & Format(cl.X, "0.00000") & " ; Lat= " & Format(cl.Y, "0.00000") & "  /  X= " & Format(x, "0") & " ; Y= " & Format(y, "0"), ModeDonneesPanel.Normal)
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Attached to DessinFinished of the wheel zooms, so the wheel, panel updates and mouse-up
    ''' resume once the zoom drawing ends.
    ''' </summary>
    Public Sub ZoomFinished()
        IsLockZoom = False
    End Sub

    ''' <summary>
    ''' Only acts in Zoom mode. A positive Delta enlarges around the pointer, a negative one
    ''' reduces, and zero does nothing. Each notch builds its own MyZoom and disposes it right after
    ''' the call.
    ''' </summary>
    Private Sub P_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If IsLockZoom Then Exit Sub

        If mMode = Fonctions.ModificationMode.Zoom Then
            If e.Delta > 0 Then 'On avance
                Dim z As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
                ' The handler is attached before zooming so that DessinFinished clears IsLockZoom.
                ' The click zoom in P_MouseUp attaches no such handler.
                AddHandler z.DessinFinished, AddressOf Me.ZoomFinished
                z.ZoomReduireAgrandir(e.X, e.Y, Fonctions.ZoomSens.Agrandir, True)
                z.Dispose()
            ElseIf e.Delta < 0 Then 'On recule
                Dim z As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
                AddHandler z.DessinFinished, AddressOf Me.ZoomFinished
                z.ZoomReduireAgrandir(e.X, e.Y, Fonctions.ZoomSens.Reduire, True)
                z.Dispose()
            End If

        ElseIf mMode = Fonctions.ModificationMode.Main Then

            If e.Delta > 0 Then 'On avance
            ElseIf e.Delta < 0 Then 'On recule
            End If

        End If
    End Sub

    ''' <summary>
    ''' Moves focus into P when the pointer enters, so wheel and key events reach it. AfterFocused
    ''' carries the control's Y from Bounds captured before Focus is called.
    ''' </summary>
    Private Sub P_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        If P.Focused = False Then
            Dim t As Rectangle = MyBase.Bounds
            RaiseEvent BeforeFocused()
            P.Focus()
            RaiseEvent AfterFocused(t.Y)
        End If
    End Sub


    ''' <summary>
    ''' The guards run in order: no map, symbol bar handling, IsCCHandled false, zoom locked. Then
    ''' e.Clicks = 2 is skipped so a double-click is left to P_DoubleClick. Only the left button
    ''' ends an action.
    ''' </summary>
    Friend Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If mIsSymbolBarreHandle Then Exit Sub
        If IsCCHandled = False Then Exit Sub
        If IsLockZoom Then Exit Sub
        If e.Clicks = 2 Then Exit Sub

        If e.Button = MouseButtons.Left Then

            ' Hand mode ends the pan, restores the hand cursor and returns before the drag-mode
            ' dispatch below.
            If mMode = Fonctions.ModificationMode.Main Then
                Me.DeplacementMainFin()
                Me.P.Cursor = CURHand
                Exit Sub

            ElseIf mMode = Fonctions.ModificationMode.Zoom Then
                ' The wait cursor shows during the zoom. The cursor is then set from the global
                ' direction mSensZoom, so repeated clicks keep zooming the same way.
                Me.P.Cursor = System.Windows.Forms.Cursors.WaitCursor
                Dim z As New MyZoom(Me, MyZoom.ModeEnum.Zoom)
                z.ZoomReduireAgrandir(e.X, e.Y, Fonctions.mSensZoom, True)
                z.Dispose()

                Select Case Fonctions.mSensZoom
                    Case Fonctions.ZoomSens.Agrandir
                        Me.P.Cursor = CURZoomPlus
                    Case Fonctions.ZoomSens.Reduire
                        Me.P.Cursor = CURZoomMoins
                End Select
            End If

            ' Selection and modification variants of one element share the same ending method.
            ' Only TailleFenetre and DeplacementAnnotation need the release point.
            ' ModifieSymbolBand just returns to Normal.
            If mMode = Fonctions.ModificationMode.ModifieEncart Or mMode = Fonctions.ModificationMode.SelectionEncart Then
                Me.DefinitionDeplacementEncartFin()
            ElseIf mMode = Fonctions.ModificationMode.ModifieGraphGPS Or mMode = Fonctions.ModificationMode.SelectionGRAPHGPS Then
                Me.DefinitionDeplacementGraphGPSFin()
            ElseIf mMode = Fonctions.ModificationMode.ModifieInfosGPS Or mMode = Fonctions.ModificationMode.SelectionInfosGPS Then
                Me.DefinitionDeplacementInfosGPSFin()
            ElseIf mMode = Fonctions.ModificationMode.ModifieEchelle Or mMode = Fonctions.ModificationMode.SelectionEchelle Then
                Me.DefinitionDeplacementEchelleFin()
            ElseIf mMode = Fonctions.ModificationMode.ModifieTitre Or mMode = Fonctions.ModificationMode.SelectionTitre Then
                Me.DefinitionDeplacementTitreFin()
            ElseIf mMode = Fonctions.ModificationMode.SelectionRectangle Then
                Me.DefinitionSelectionRectangleFin()
            ElseIf mMode = Fonctions.ModificationMode.DeplacementFlecheNord Then
                Me.DefinitionDeplacementFlecheNordFin()
            ElseIf mMode = Fonctions.ModificationMode.ModifieCadreDessin Then
                Me.DefinitionDeplacementCadreDessinFin()
            ElseIf mMode = Fonctions.ModificationMode.TailleFenetre Then
                Me.DefinitionTailleFenetreFin(e.X, e.Y)
            ElseIf mMode = Fonctions.ModificationMode.DeplacementAnnotation Then
                Me.DefinitionDeplacementAnnotationFin(e.X, e.Y)
            ElseIf mMode = Fonctions.ModificationMode.DeplacementTableau Then
                Me.DefinitionDeplacementTableauFin()
            ElseIf mMode = Fonctions.ModificationMode.ModifieSymbolBand Then
                mMode = Fonctions.ModificationMode.Normal
            End If
        End If
    End Sub

    ''' <summary>
    ''' IsOnCoinCarte counts as normal as well as Normal itself.
    ''' </summary>
    Private Function IsModeNormal() As Boolean
        If mMode = Fonctions.ModificationMode.Normal Or mMode = Fonctions.ModificationMode.IsOnCoinCarte Then Return True
        Return False
    End Function


    ''' <summary>
    ''' The ratio is adjusted only while map handles are being moved. In any other mode the click is
    ''' ignored.
    ''' </summary>
    Private Sub IsAjuste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsAjuste.Click
        If mMode = Fonctions.ModificationMode.DeplacementPucesCarte Then
            mCarte.AjusterRapport()
            Me.P.Invalidate()
        End If
    End Sub

#Region " Impressions "

    ''' <summary>
    ''' Each print entry point passes the current map to mPrint and does nothing when no map is
    ''' loaded.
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


    ''' <summary>
    ''' Reset runs while mCarte still exists, then the map is disposed and cleared so later calls
    ''' see Nothing and exit.
    ''' </summary>
    Private Sub CartesControl_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        If mCarte Is Nothing Then Exit Sub
        Reset()
        mCarte.Dispose()
        mCarte = Nothing
    End Sub


#Region " Fenetres "

    ''' <summary>
    ''' Records the layer window's visibility once. The IsAlreadyHide guard keeps the first saved
    ''' value across repeated calls, so AfficheFenetres restores the original state.
    ''' </summary>
    Public Sub CacheFenetres()
        If IsAlreadyHide Then Exit Sub
        'On cache les fenêtres
        TCalqueVisible = TCalque.Visible
        IsAlreadyHide = True
    End Sub


    ''' <summary>
    ''' Restores the recorded visibility and rearms CacheFenetres.
    ''' </summary>
    Public Sub AfficheFenetres()
        'Remise à l'état d'origine
        TCalque.Visible = TCalqueVisible
        IsAlreadyHide = False
    End Sub

#End Region


    ''' <summary>
    ''' Opens the layer panel standalone in module mode, otherwise as a dialog tied to AppliForm.
    ''' </summary>
    Private Sub AfficherCalques()
        If IsModule Then
            Dim c As New CalquesPanel(Me)
            c.Show()
        Else
            Dim c As New CalquesPanelDialog(AppliForm, Me)
            c.Show()
        End If
    End Sub

    Public Sub onCalqueVisibleChanged() Implements SELRAZO.Carte.Base.Divers.ICarteControl.onCalqueVisibleChanged
        RaiseEvent CalqueVisibleChanged()
    End Sub

    Public Sub onProjectionChanged() Implements SELRAZO.Carte.Base.Divers.ICarteControl.onProjectionChanged
        RaiseEvent ProjectionChanged()
    End Sub

    ''' <summary>
    ''' Binds the layer control to this control only if it has none yet, then reinitialises it in
    ''' every case.
    ''' </summary>
    Public Sub onChangeCalque()
        If CalquesControl Is Nothing = False Then
            If CalquesControl.CC Is Nothing Then
                CalquesControl.SetCarteControl(Me)
            End If
            CalquesControl.Initialisation()
        End If
    End Sub


    ''' <summary>
    ''' Converts the corners (0,0) and (GetWidth, GetHeight) to real coordinates, then to
    ''' longitude/latitude through the projection with ID 1000, switched to cLongLat. Min and max
    ''' normalise the box whatever the axis direction. For example, corner latitudes 48.9 and 48.8
    ''' give Lat1 = 48.8 and Lat2 = 48.9. Nothing is saved without a projection.
    ''' </summary>
    Private Sub SavePosition()
        'Pour gérer les coordonnées puis le passage de fenetre en fenetre
        If mCarte Is Nothing Then Exit Sub
        If mCarte.mProjection Is Nothing Then Exit Sub
        Dim db1 As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(0, 0)
        Dim db2 As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(mCarte.GetWidth, mCarte.GetHeight)
        Dim PL As SELRAZO.Parseur.GeoProjections.IProjection
        PL = SELRAZO.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000)
        PL.TypeCoord = SELRAZO.Parseur.GeoProjections.IProjection.TypeCoordonnees.cLongLat
        db1 = db1.GetTransfromProjection(mCarte.mProjection, PL)
        db2 = db2.GetTransfromProjection(mCarte.mProjection, PL)

        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat1 = Math.Min(db1.Y, db2.Y)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lat2 = Math.Max(db1.Y, db2.Y)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon1 = Math.Min(db1.X, db2.X)
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.Lon2 = Math.Max(db1.X, db2.X)
        ClasseCONFIG.Save()
    End Sub

    ''' <summary>
    ''' Saves the extent before raising MainMoved, so handlers read the configuration already
    ''' updated.
    ''' </summary>
    Public Sub onMainMoved()
        SavePosition()
        RaiseEvent MainMoved()
    End Sub

    ''' <summary>
    ''' Updates the zoom slider first, then saves the extent and notifies.
    ''' </summary>
    Public Sub onZoomChanged() Implements SELRAZO.Carte.Base.Divers.ICarteControl.onZoomChanged
        SetZoomPotarValue()
        SavePosition()
        RaiseEvent ZoomChanged()
    End Sub

    Public Sub onSaveMIC(ByVal Path As String) Implements SELRAZO.Carte.Base.Divers.ICarteControl.onSaveMIC
        RaiseEvent SaveMIC(Path)
    End Sub

    Public Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    ''' <summary>
    ''' Passes all three flags through unchanged.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
    ''' <summary>
    ''' The two-argument form always compiles with Forced set to True.
    ''' </summary>
    Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean)
        RaiseEvent Compile(Code, Silent, True)
    End Sub

    Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

    ''' <summary>
    ''' The event always carries mCarte as sender, whatever Sender is passed in.
    ''' </summary>
    Public Sub onAffichePanel(ByVal Sender As ICarte, ByVal Panel As Short, ByVal Text As String, ByVal Mode As ModeDonneesPanel)
        RaiseEvent AffichePanel(mCarte, Panel, Text, Mode)
    End Sub


    ''' <summary>
    ''' Tracks whether Ctrl is held for the shortcuts in KeyUp. Every key is marked handled.
    ''' </summary>
    Private Sub CartesControl_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = True
        End If
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Releasing Ctrl clears the flag. Ctrl+A, Ctrl+C and Ctrl+V also clear it, and C and V focus
    ''' the control and bring it to front. Delete acts on the first match: the GPS graph, then GPS
    ''' info, then a mark under the pointer, then the scale in scale modes.
    ''' </summary>
    Private Sub CartesControl_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If mCarte Is Nothing Then Exit Sub
        If e.KeyCode = Keys.ControlKey Then
            IsControlPressed = False
        ElseIf IsControlPressed And e.KeyCode = 65 Then  'A
            IsControlPressed = False

        ElseIf IsControlPressed And e.KeyCode = 67 Then  'C
            IsControlPressed = False
            Me.Focus()
            Me.BringToFront()

        ElseIf IsControlPressed And e.KeyCode = 86 Then  'V
            IsControlPressed = False
            Me.Focus()
            Me.BringToFront()

        ElseIf e.KeyCode = 46 Then 'Suppr
            ' The pointer is taken relative to P, the same space used by the mark hit test.
            Dim pt As Point = Me.P.PointToClient(System.Windows.Forms.Cursor.Position)
            If onGraphGPS Is Nothing = False Then
                Me.MasquerGraphGPS()
            ElseIf onInfosGPS Is Nothing = False Then
                Me.MasquerInfoGPS()
            ElseIf mCarte.mTracesGPS.IsOnMark(pt.X, pt.Y) Then
                ' Removes the mark's parent from the mark list of its grandparent, then rebuilds
                ' the final bitmap, resets state and repaints.
                onMark = mCarte.mTracesGPS.GetMark(pt.X, pt.Y)
                Dim t As MyGroupeAnnotations
                t = onMark.oParent.oP.mListeMarks
                t.Remove(onMark.oParent)
                mCarte.RedrawBMPFinal()
                Me.Reset()
                Me.P.Invalidate()

            ElseIf mMode = Fonctions.ModificationMode.SelectionEchelle Or mMode = Fonctions.ModificationMode.ModifieEchelle Then
                Me.MasquerEchelle()

            End If

        End If
        e.Handled = True

    End Sub




#Region "Progress"

    ''' <summary>
    ''' Delegate signatures for the events raised by this control, including the progress and status
    ''' notifications below.
    ''' </summary>
    Public Delegate Sub AffichePanelEventHandler(ByVal Sender As SELRAZO.Carte.Base.Divers.ICarte, ByVal Panel As Short, ByVal Text As String, ByVal Mode As SELRAZO.Carte.Base.Divers.ModeDonneesPanel)
    Public Delegate Sub AffichePanelProgresseEventHandler(ByVal Panel As Short, ByVal Text As String, ByVal Mode As SELRAZO.Carte.Base.Divers.ModeDonneesPanel)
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
    Public Delegate Sub SaveMICEventHandler(ByVal Path As String)
    Public Delegate Sub ZoomChangedEventHandler()

    Private Enum ModeFonctionnement As Integer
        Complet = 0
        Evaluation = 1
        Expire = 2
        SansLicence = 3
    End Enum

    ''' <summary>
    ''' Delegate shapes for progress and info callbacks.
    ''' </summary>
    Public Delegate Sub SetInitialiseCallBack(ByVal max As Integer)
    Public Delegate Sub SetIncrementeCallBack(ByVal max As Integer)
    Public Delegate Sub SetFinProgressCallBack()
    Public Delegate Sub SetPerformStepCallBack()
    Public Delegate Sub SetInfoTextCallBack(ByVal Info As String)
    Public Delegate Sub RefreshCallBack()

#End Region

#Region "Progressbar"

    Private Sub SetInfoText(ByVal Value As String)

    End Sub


    Private Sub SetPerformStep()

    End Sub

    Private Sub SetIncremente(ByVal Value As Integer)

    End Sub

    Private Sub SetFinProgress()

    End Sub

    Public Sub SetInitialiseProgressBar(ByVal max As Integer)

    End Sub

    ''' <summary>
    ''' Every public progress method raises its event only while IsLockProgress is False.
    ''' PerformStep is an increment of 1.
    ''' </summary>
    Public Sub PerformStep()
        If Me.IsLockProgress = False Then
            RaiseEvent IncrementeProgresse(1)
        End If
    End Sub

    Public Sub InitialiseProgressBar(ByVal max As Integer)
        If Me.IsLockProgress = False Then
            RaiseEvent InitProgresse(max)
        End If
    End Sub

    Public Sub Incremente(ByVal Value As Integer)
        If Me.IsLockProgress = False Then
            RaiseEvent IncrementeProgresse(Value)
        End If
    End Sub

    ''' <summary>
    ''' Progress text goes to panel 1 in Progress mode, the same panel that AfficheDonnesPanel uses
    ''' for coordinates.
    ''' </summary>
    Public Sub ProgressInfoText(ByVal Texte As String)
        If Me.IsLockProgress = False Then
            RaiseEvent AffichePanelProgresse(1, Texte, ModeDonneesPanel.Progress)
        End If
    End Sub

#End Region

#Region "Progressbar de Tableau"

    ''' <summary>
    ''' Maps the map's end-of-drawing notification to FinProgress.
    ''' </summary>
    Public Sub onFinProgress() Implements SELRAZO.Carte.Base.Divers.ICarteControl.onFinProgress
        RaiseEvent FinProgress()
    End Sub

    ''' <summary>
    ''' Maps the start notification to the DemarreDessin event.
    ''' </summary>
    Public Sub onDemarreProgress() Implements SELRAZO.Carte.Base.Divers.ICarteControl.onDemarreProgress
        RaiseEvent DemarreDessin()
    End Sub

    Private Sub ShowProgress()

    End Sub

#End Region


    ''' <summary>
    ''' The symbol-bar properties read and write P's context menu, cursor and size. P_Font instead
    ''' uses the user control's own Font.
    ''' </summary>
    Public Overloads Property P_ContextMenu() As System.Windows.Forms.ContextMenu Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_ContextMenu
        Get
            Return P.ContextMenu
        End Get
        Set(ByVal Value As System.Windows.Forms.ContextMenu)
            P.ContextMenu = Value
        End Set
    End Property

    Public Overloads Property P_Cursor() As System.Windows.Forms.Cursor Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_Cursor
        Get
            Return P.Cursor
        End Get
        Set(ByVal Value As System.Windows.Forms.Cursor)
            P.Cursor = Value
        End Set
    End Property

    Public Overloads Property P_Font() As System.Drawing.Font Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_Font
        Get
            Return Me.Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            Me.Font = Value
        End Set
    End Property


#Region " Barres "


    ''' <summary>
    ''' Hands the press to P_MouseDown only when it lands on a symbol band item.
    ''' </summary>
    Public Sub IBarreP_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_MouseDown
        If mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            Call P_MouseDown(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' In ModifieSymbolBand mode every move is handed on, on or off an item. In any other mode,
    ''' only moves over an item are handed on.
    ''' </summary>
    Public Sub IBarreP_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_MouseMove
        If mMode = Fonctions.ModificationMode.ModifieSymbolBand And mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) = False Then
            Call P_MouseMove(sender, e)
        ElseIf mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            Call P_MouseMove(sender, e)
        End If
    End Sub
    ''' <summary>
    ''' Hands the release to P_MouseUp only over an item. P_MouseUp still exits while
    ''' IsSymbolBarreHandle is True.
    ''' </summary>
    Public Sub IBarreP_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_MouseUp
        If mSymbolesButtonBandXml.IsOnItem(e.X, e.Y) Then
            Call P_MouseUp(sender, e)
        End If
    End Sub

    Public Overloads Property P_Size() As System.Drawing.Size Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.P_Size
        Get
            Return P.Size
        End Get
        Set(ByVal Value As System.Drawing.Size)
            P.Size = Value
        End Set
    End Property

    ''' <summary>
    ''' Invalidate only queues a repaint of P.
    ''' </summary>
    Public Sub RefreshBarres() Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.RefreshBarres
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Hides the base Refresh, so callers get a queued repaint of P instead of the user control's
    ''' own refresh.
    ''' </summary>
    Public Overloads Sub Refresh()
        P.Invalidate()
    End Sub
#End Region


#Region " Interfaces "
    ''' <summary>
    ''' The band array is the one hit-tested by IsOnItem in the forwarding handlers above.
    ''' </summary>
    Public Property SymbolesButtonBandXml() As SELRAZO.Utilities.Symboles.MySymboleButtonBandArray Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.SymbolesButtonBandXml
        Get
            Return mSymbolesButtonBandXml
        End Get
        Set(ByVal value As SELRAZO.Utilities.Symboles.MySymboleButtonBandArray)
            mSymbolesButtonBandXml = value
        End Set
    End Property

    Public ReadOnly Property mPicture() As System.Windows.Forms.PictureBox Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.mPicture
        Get
            Return P
        End Get
    End Property

    ''' <summary>
    ''' While True, P_MouseUp returns at once, so no mode action ends on that release.
    ''' </summary>
    Public Property IsSymbolBarreHandle() As Boolean Implements SELRAZO.Utilities.Symboles.IBarreSymboleControl.IsSymbolBarreHandle
        Get
            Return mIsSymbolBarreHandle
        End Get
        Set(ByVal value As Boolean)
            mIsSymbolBarreHandle = value
        End Set
    End Property

#End Region

End Class
End Namespace
