' Hosts one map document window and the shared toolbar machinery that drives whichever map window
' is active. LoadFlow builds the main window's map toolbars once into a shared flow panel and
' sends every button, split button and layer list to TBAR_CARTE_STRIP. TBAR_CARTE_STRIP finds the
' active window through Champs.CC(Champs.CC.ActiveIndex) and calls into its CartesControl1. Each
' window instance owns one CartesControl1, created in the constructor, and relays its events to
' the main window's status bar, menus, data control and other windows. The strips can be torn off
' into floating host forms and docked back through shared drag state, and WndProc keeps the
' caption looking active while owned tool windows hold focus.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Formes.Tools
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers

Partial Public Class Cartes
    Implements Selrazo.Windows.Forms.IMyForm

    ''' <summary>
    ''' Win32 SendMessage, which runs the target window's handler before returning; WndProc uses it
    ''' to restore the active caption state at once.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto, entrypoint:="SendMessageW")> _
    Private Shared Function SendMessageW(ByVal hWnd As IntPtr, ByVal msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Win32 PostMessage, which only queues the message; WndProc relies on this so the posted
    ''' message is handled after ignoreNcActivate has been set.
    ''' </summary>
    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto, entrypoint:="PostMessageW")> _
    Private Shared Function PostMessageW(ByVal handle As IntPtr, ByVal msg As UInt32, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Boolean
    End Function
    ''' <summary>
    ''' Standard Windows message numbers compared with m.Msg in WndProc; the &amp;H86UI literal used
    ''' there has the same value as WM_NCACTIVATE.
    ''' </summary>
    Public Const WM_ACTIVATE As Integer = 6
    Public Const WM_ACTIVATEAPP As Integer = 28
    Public Const WM_NCACTIVATE As Integer = &H86

    ''' <summary>
    ''' Folder and file name of the map's file, always set together by PathEtFile; mFile also feeds
    ''' the window title.
    ''' </summary>
    Private mPath As String
    Private mFile As String
    Private IsPanelDonnees As Boolean = True
    Public IsPanelDonneesVisible As Boolean = True
    Public IsPanelEditeurVisible As Boolean = False
    Private mImageString As String
    Friend IsMis As Boolean = False

    ''' <summary>
    ''' Shared by every map window: the point inside the strip where its grip was pressed, the
    ''' origin from which tsMain_MouseMove measures the drag distance.
    ''' </summary>
    Private Shared m_StartPoint As Point
    ''' <summary>
    ''' The main window's map toolbar panel, assigned by LoadFlow; every shared toolbar routine
    ''' depends on it, and VisibilityChanged returns early while it is still Nothing.
    ''' </summary>
    Private Shared mFLOW As FlowLayoutPanel


    ''' <summary>
    ''' True from the first accepted DemarreDessin until the matching FinProgress, so repeated
    ''' drawing starts don't stack wait indicators.
    ''' </summary>
    Private IsDemarre As Boolean = False
    ''' <summary>
    ''' First sender of an AffichePanel event; assigned only while Nothing and never replaced
    ''' afterwards.
    ''' </summary>
    Private LastSender As Base.MyCartes
    ''' <summary>
    ''' Current status-bar mode, Normal or progress; the panel handlers compare against it so the
    ''' progress bar is moved only when the mode actually changes.
    ''' </summary>
    Dim mModeProgress As Divers.ModeDonneesPanel = Divers.ModeDonneesPanel.Normal
    ''' <summary>
    ''' Form scroll offsets saved by CartesControl1_BeforeFocused and restored by
    ''' CartesControl1_AfterFocused.
    ''' </summary>
    Dim OldYScrollValue, OldXScrollValue, DisplayScrollValue As Integer
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The map control is created here rather than by the designer; assigning the WithEvents
        ' field attaches every Handles CartesControl1 handler in this class to the new instance.
        CartesControl1 = New CartesControl
        Me.SuspendLayout()
        Me.CartesControl1.Location = New System.Drawing.Point(0, 0)
        Me.CartesControl1.Name = "CartesControl1"
        Me.CartesControl1.Size = New System.Drawing.Size(680, 557)
        Me.CartesControl1.TabIndex = 0
        ' Needed for the DragEnter and DragDrop handlers near the end of the class to receive
        ' drops at all.
        Me.CartesControl1.AllowDrop = True
        Me.Controls.Add(Me.CartesControl1)
        Me.ResumeLayout(False)
        ' Title used until a file is known; PathEtFile later replaces the bracketed part with the
        ' file name.
        Me.Text = LANGFORMS.GetStringByNumber("Carte") & "~" & "[" & LANGFORMS.GetStringByNumber("SansNom") & "]"

        ' Add any initialization after the InitializeComponent() call.
        If Not Champs.Maman Is Nothing Then
            ' Binds the map control to the main window's shared data panel and data control,
            ' registers a button for this window, then attaches the line editor, layers,
            ' projection and zoom controls. All of it is skipped when no main window exists.
            Me.CartesControl1.LoadControle(Champs.Maman, Champs.Maman.PanelDonnees, Champs.Maman.DC, True, False)
            Champs.Maman.ToolStripFenetre.AddButton(Me)

            Me.CartesControl1.AddEditeurLigneControl(Champs.Maman.PanelEditeurLigne, Champs.Maman.ED)
            Me.CartesControl1.AddCalqueControl(Champs.Maman.CalquesControl)
            Me.CartesControl1.AddProjectionZoomControl(Champs.Maman.ProjectionsControl, Champs.Maman.ZoomControl, Champs.Maman.SplitterCalque)

        End If
        ' Rebuilds the main menu for this window; it comes after the control is wired because
        ' every submenu setter is handed Me.CartesControl1.
        Me.CreeMenu()
    End Sub

    ''' <summary>
    ''' Shared drag flags. CanUndock is armed by a grip press and cleared by mouse-up or by the
    ''' undock itself; CanRedockToolbar stays False while a new floating host is shown and placed,
    ''' so its first Move events cannot dock it back immediately.
    ''' </summary>
    Private Shared CanUndock As Boolean = False
    Private Shared CanRedockToolbar As Boolean = True


    Private Shared Sub tsMain_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' A release ends any pending undock, so later movement without a new grip press cannot
        ' tear the strip off.
        CanUndock = False

        ' Restores the normal strip colour after the green or red drag feedback set by BeginDrag
        ' and EndDrag.
        DirectCast(sender, ToolStrip).BackColor = ProfessionalColors.ToolStripContentPanelGradientBegin
        DirectCast(sender, ToolStrip).Invalidate()
    End Sub
    ''' <summary>
    ''' Leaving the strip resets its colour but leaves CanUndock as it is.
    ''' </summary>
    Private Shared Sub tsMain_MouseLeave(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(sender, ToolStrip).BackColor = ProfessionalColors.ToolStripContentPanelGradientBegin
        DirectCast(sender, ToolStrip).Invalidate()
    End Sub
    Private Shared Sub tsMain_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
    End Sub
    ''' <summary>
    ''' A press on the strip's grip arms the undocking that tsMain_MouseMove performs.
    ''' </summary>
    Private Shared Sub tsMain_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Only a press inside the grip rectangle counts; a press on a button leaves CanUndock
        ' False.
        If DirectCast(sender, ToolStrip).GripRectangle.Contains(e.Location) Then
            m_StartPoint = e.Location
            CanUndock = True
        End If
    End Sub

    ''' <summary>
    ''' Drag colour feedback: green when the strip starts a drag, red when it ends; MouseUp and
    ''' MouseLeave put the normal colour back.
    ''' </summary>
    Private Shared Sub tsMain_BeginDrag(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(sender, ToolStrip).BackColor = Color.Green
        DirectCast(sender, ToolStrip).Invalidate()
    End Sub
    Private Shared Sub tsMain_EndDrag(ByVal sender As Object, ByVal e As EventArgs)
        DirectCast(sender, ToolStrip).BackColor = Color.Red
        DirectCast(sender, ToolStrip).Invalidate()
    End Sub
    ''' <summary>
    ''' Tears the strip off once the mouse has moved more than 5 pixels from the grip press,
    ''' measured as the rounded straight-line distance. From a press at (10,10), moving to (14,13)
    ''' gives sqrt(16+9) = 5, so nothing happens; moving to (14,14) gives sqrt(32) ≈ 5.66, rounded
    ''' to 6, and the strip undocks.
    ''' </summary>
    Private Shared Sub tsMain_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim TSE As ToolStrip = DirectCast(sender, ToolStrip)

        If CanUndock Then
            Dim deltaX As Integer
            Dim deltaY As Integer

            deltaY = m_StartPoint.Y - e.Location.Y
            deltaX = m_StartPoint.X - e.Location.X
            Dim hypoteneuse As Integer
            hypoteneuse = CInt(Math.Sqrt(deltaX * deltaX + deltaY * deltaY))

            If hypoteneuse > 5 Then
                ' Both flags drop before the host form appears: CanUndock so the same drag cannot
                ' undock twice, CanRedockToolbar so OnFormMove ignores the moves caused by showing
                ' and positioning the host.
                CanUndock = False
                CanRedockToolbar = False
                TSE.BackColor = ProfessionalColors.ToolStripContentPanelGradientBegin
                TSE.Invalidate()
                ' Host size is the strip width plus 30 and the strip height plus the main window's
                ' non-client height (outer height minus client height). A 200x34 strip under a
                ' main window 800 high with a client area 761 high gives a 230x73 host.
                Dim fh As New frmToolStripHost(TSE, mFLOW)
                fh.Size = New Size(TSE.Size.Width + 30, TSE.Size.Height + Champs.Maman.Size.Height - Champs.Maman.ClientSize.Height)
                ' The strip leaves the flow panel here; OnFormHostClosing is the path that puts it
                ' back.
                mFLOW.Controls.Remove(TSE)
                AddHandler fh.FormClosing, AddressOf OnFormHostClosing
                AddHandler fh.Move, AddressOf OnFormMove

                fh.Show()
                ' The host is placed at the cursor, close to where the strip just was; the Move
                ' this raises is ignored because CanRedockToolbar is still False.
                fh.Location = MousePosition
                ' From here on, moving the host over the toolbar area docks the strip back.
                CanRedockToolbar = True

            End If
        End If
    End Sub

    ''' <summary>
    ''' Docks a floating strip back: when its host is moved while the cursor lies inside the flow
    ''' panel's area, the host is closed and OnFormHostClosing returns the strip to the panel.
    ''' </summary>
    Private Shared Sub OnFormMove(ByVal sender As Object, ByVal e As EventArgs)
        If Not CanRedockToolbar Then Return

        Dim tsf As frmToolStripHost
        tsf = TryCast(sender, frmToolStripHost)
        If Not tsf Is Nothing Then
            If Not tsf.Handle.Equals(IntPtr.Zero) Then
                Dim s As New Size
                s = mFLOW.ClientRectangle.Size
                Dim r As Rectangle
                Dim p1 As Point
                ' Target area in main-window client coordinates: the flow panel's client origin,
                ' its full width and its height less 20. A panel 1000x74 whose origin maps to
                ' client (0,24) gives a rectangle from (0,24) to (1000,78); a cursor at (300,40)
                ' is inside, so the host closes.
                p1 = Champs.Maman.PointToClient(mFLOW.PointToScreen(mFLOW.ClientRectangle.Location))
                Dim t As Integer
                t = s.Width
                Dim rr As New Rectangle
                rr = mFLOW.ClientRectangle
                r = New Rectangle(p1, New Size(t, rr.Size.Height - 20))
                Dim p As Point

                p = Champs.Maman.PointToClient(MousePosition)
                If r.Contains(p) Then
                    tsf.Close()
                End If
            End If
        End If
    End Sub



    ''' <summary>
    ''' Closing the host, whatever caused it, returns its strip to the flow panel; the Move handler
    ''' is detached first so no further moves of the closing host are processed.
    ''' </summary>
    Private Shared Sub OnFormHostClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs)
        Dim tsf As frmToolStripHost
        tsf = TryCast(sender, frmToolStripHost)
        If Not tsf Is Nothing Then
            RemoveHandler tsf.Move, AddressOf OnFormMove
            Dim TS As ToolStrip = tsf.TS
            ' Added controls go to the end of the flow panel's list, so a strip that has floated
            ' comes back after the other strips.
            mFLOW.Controls.Add(TS)
            ' The removal runs only if the strip is still among the host's controls after being
            ' added to the flow panel.
            If tsf.Controls.Contains(TS) Then
                tsf.Controls.Remove(TS)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Maps a tool-window name, in any letter case, to the key of its toggle button; "Zoom" gives
    ''' C_TOOLS_ZOOM. A name outside the eight cases leaves the Select and the function returns
    ''' Nothing.
    ''' </summary>
    Private Shared Function GetToolStripToolKey(ByVal t As String) As String
        Select Case t.ToUpper
            Case "SELECTION"
                Return "C_TOOLS_SELECTION"
            Case "DIAGRAMME"
                Return "C_TOOLS_DIAGRAMMES"
            Case "RECHERCHEDONNEES"
                Return "C_TOOLS_RECHERCHE"
            Case "DISTANCE"
                Return "C_TOOLS_DISTANCE"
            Case "ZOOM"
                Return "C_TOOLS_ZOOM"
            Case "CALQUES"
                Return "C_TOOLS_CALQUES"
            Case "DONNEESPANEL"
                Return "C_TOOLS_DONNEES"
            Case "EDITEURLIGNE"
                Return "C_TOOLS_EDITEURLIGNE"
        End Select
    End Function
    ''' <summary>
    ''' Rebuilds the layer list combobox from the map held by the menu manager's CarteControl:
    ''' "Carte" first, then each layer key in list order. A map with a Count of 2 and layers Routes
    ''' and Villes gives Carte, Routes, Villes.
    ''' </summary>
    Public Shared Sub onChangeListeCouches()
        For Each ct As ToolStrip In mFLOW.Controls
            ' The colour strip carries no layer list and is skipped.
            If TypeOf ct Is Selrazo.Utilities.Dessin.Colors.MyToolStripColors Then Continue For
            Dim myToolBar As ToolStrip
            myToolBar = ct
            If myToolBar.Items.ContainsKey("C_LISTE_COUCHES") Then
                ' A map window whose map is not opened yet (its opening dialog cancelled) has no map: its list is left as is.
                If Not MenuCarte.MyMenuManager.CarteControl Is Nothing AndAlso MenuCarte.MyMenuManager.CarteControl.mCarte IsNot Nothing Then
                    Dim CB As Windows.Forms.ToolStripComboBox
                    Dim l As New List(Of String)
                    ' "Carte" is listed only for a map whose Count is above zero.
                    If MenuCarte.MyMenuManager.CarteControl.mCarte.Count > 0 Then
                        l.Add("Carte")
                    End If
                    For Each nomCouche As KeyValuePair(Of String, MyCoucheFactory) In MenuCarte.MyMenuManager.CarteControl.mCarte.mListeCouches
                        l.Add(nomCouche.Key)
                    Next
                    CB = CType(myToolBar.Items("C_LISTE_COUCHES"), Windows.Forms.ToolStripComboBox)
                    ' Detached while items are cleared, re-added and reselected, because those
                    ' changes raise SelectedIndexChanged, which would run TBAR_CARTE_STRIP and
                    ' activate a layer.
                    RemoveHandler CB.SelectedIndexChanged, AddressOf TBAR_CARTE_STRIP
                    CB.Items.Clear()
                    For i As Integer = 0 To l.Count - 1
                        CB.Items.Add(l(i))
                    Next

                    ' The entry matching the selected layer factory is chosen: the name of its
                    ' parent type when that is aucun, otherwise its layer name. With no selected
                    ' factory the cleared list keeps no selection.
                    Dim o As MyCoucheFactory = MenuCarte.MyMenuManager.CarteControl.GetCoucheFactorySelected
                    If Not o Is Nothing Then
                        If o.TypeParent = TypeDeParent.aucun Then
                            CB.SelectedItem = o.TypeParent.ToString
                        Else
                            CB.SelectedItem = o.NomCouche
                        End If
                    End If
                    AddHandler CB.SelectedIndexChanged, AddressOf TBAR_CARTE_STRIP
                    ' The size is reapplied after every rebuild, and the whole strip is repainted.
                    CB.Size = New Size(150, 32)
                    myToolBar.Invalidate(True)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Handler for ToolWindowFactory.VisibilityChanged, subscribed at the end of LoadFlow. It marks
    ''' the tool's toggle button Selected while its window is shown, which is the state
    ''' TBAR_CARTE_STRIP reads to choose between opening and closing that window.
    ''' </summary>
    Public Shared Sub VisibilityChanged(ByVal IsVisible As Boolean, ByVal t As String)
        If mFLOW Is Nothing Then Exit Sub
        Dim k As String
        k = GetToolStripToolKey(t)

        For Each ct As ToolStrip In mFLOW.Controls
            If TypeOf ct Is Selrazo.Utilities.Dessin.Colors.MyToolStripColors Then Continue For
            Dim myToolBar As ToolStrip
            myToolBar = ct
            If myToolBar.Items.ContainsKey(k) Then
                Dim CB As Selrazo.Windows.Forms.ToolStrip.MyToolStripButton
                CB = CType(myToolBar.Items(k), Selrazo.Windows.Forms.ToolStrip.MyToolStripButton)
                CB.Selected = IsVisible
                myToolBar.Invalidate(True)
            End If
        Next
        ' Focus goes back to the active map window once the buttons are updated.
        If Not Champs.CC(Champs.CC.ActiveIndex) Is Nothing Then
            Champs.CC(Champs.CC.ActiveIndex).Focus()
        End If
    End Sub
    ''' <summary>
    ''' Dispatches every toolbar command by the Tag of the item that raised it and acts on the
    ''' active map window. Each case has its own Try, so a failing command shows a warning and the
    ''' final repaint still runs.
    ''' </summary>
    Public Shared Sub TBAR_CARTE_STRIP(ByVal sender As Object, ByVal e As EventArgs)

        Dim My_ToolStripItem As ToolStripItem = DirectCast(sender, ToolStripItem)
        Dim KeyTag As String = My_ToolStripItem.Tag
        Dim t As Selrazo.Windows.Forms.ToolStrip.MyToolStripButton
        ' t is set only for plain toggle buttons; the C_TOOLS_ cases that read t.Selected depend
        ' on being raised by one.
        If TypeOf sender Is Selrazo.Windows.Forms.ToolStrip.MyToolStripButton Then
            t = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripButton)
        End If
        Dim o As MyCoucheFactory
        Dim MBTA As Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton

        ' A failure here is swallowed and leaves o Nothing; cases that use o then fail inside
        ' their own Try and show the warning.
        Try
            o = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetCoucheFactorySelected
        Catch ex As Exception

        End Try

        Select Case KeyTag
            Case "C_FONDCARTE" ' Ouverture d'une couche
                Try
                    ' For split buttons, a click on the drop-down arrow leaves the Try at once, so
                    ' only the menu opens and the main action doesn't run.
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If

                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.mCarte.mListeCouches.OuvreCouche()
                Catch ex As Exception
                    ' Two warning forms are used in this method: the resource text of Mother.2
                    ' followed by the exception message, or the key Mother.1 passed as it stands.
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_ANALYSES"   'Discrétiser une Variable
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If

                    o.ChangerDeVariableDAnalyse()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_DIAGRAMMES"
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If
                    o.SetDiagrammes(Couches.Diagrammes.MyGraphs.TypeDiagramme.Batons)
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try

            Case "C_VALEUR_SEL"
                Try
                    o.AffecterValeurSelection()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_SCHEMA_DIAG"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.SetSchema()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            ' This case is raised by the layer combobox's SelectedIndexChanged, not by a click.
            Case "C_LISTE_COUCHES"
                Try
                    Dim L As String
                    L = CType(sender, Windows.Forms.ToolStripComboBox).SelectedItem
                    ' "Carte", compared in upper case, stands for the map itself, activated
                    ' through its layer-factory role; any other entry is activated only while it
                    ' is still a key of the layer list.
                    If L.ToUpper = "CARTE" Then
                        DirectCast(Champs.CC(Champs.CC.ActiveIndex).CartesControl1.mCarte, MyCoucheFactory).ActiverCouche()
                    ElseIf Champs.CC(Champs.CC.ActiveIndex).CartesControl1.mCarte.mListeCouches.CleExiste(L) Then
                        ' The ChangeListeCouches subscription is dropped around the activation so
                        ' onChangeListeCouches doesn't rebuild this combobox while its own
                        ' selection event is still being handled.
                        RemoveHandler Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ChangeListeCouches, AddressOf onChangeListeCouches
                        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.mCarte.mListeCouches(L).ActiverCouche()
                        AddHandler Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ChangeListeCouches, AddressOf onChangeListeCouches
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_TOOLS_RECHERCHE"
                Try
                    ' Selected mirrors whether the tool window is showing, as kept by
                    ' VisibilityChanged: not selected opens it through the map control, selected
                    ' closes it through ToolWindowFactory.
                    If Not t.Selected Then

                        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.RechercheDonnees()

                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.RechercheDonnees)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try

            Case "C_TOOLS_CALQUES"
                Try
                    If Not t.Selected Then
                        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherMasquerCalques()
                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.Calques)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TOOLS_DONNEES"
                Try
                    If Not t.Selected Then
                        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherPanelDonnees()
                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.Donnees)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TOOLS_EDITEURLIGNE"
                Try
                    If Not t.Selected Then
                        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherEditeurLigne()
                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.EditeurLigne)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TOOLS_DISTANCE"
                Try
                    If Not t.Selected Then
                        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeDistanceLignes()
                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.Distance)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_TOOLS_LIBRAIRIES"

                ' Shows the library dialog modally; the method continues only after it closes.
                Dim f As New Selrazo.Windows.Forms.Library
                f.ShowDialog()

            Case "C_TOOLS_BARRESOUTILS"
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If


                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ProprietesBarreOutils()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TOOLS_SELECTION"
                Try
                    If Not t.Selected Then

                        ToolWindowFactory.AfficherToolsSelection(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)

                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.Selection)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TOOLS_DIAGRAMMES"
                Try
                    If Not t.Selected Then
                        ToolWindowFactory.AfficherToolsDiagrammes(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.Diagramme)
                    End If

                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TOOLS_MODES"
                Try
                    ' Shows the "Outils" toolbar band through the map control.
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherBarreOutils("Outils")
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("mother.1")
                End Try
            Case "C_TOOLS_ZOOM"
                Try
                    If Not t.Selected Then
                        ToolWindowFactory.AfficherToolsZoom(Champs.CC(Champs.CC.ActiveIndex).CartesControl1)
                    Else
                        ToolWindowFactory.CloseEvent(ToolWindowEnum.Zoom)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TOOLS_COUCHES"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GestionCouches()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try

            ' Also reached from the first Fichier menu entry, which CreeMenu tags C_NOUVEAU and
            ' wires to this method.
            Case "C_NOUVEAU"
                Try
                    Champs.Maman.NouvelleFENETRECarte(True)
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_OUVRIR"
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If

                    ' The menu manager acts on its shared CarteControl, so it is pointed at the
                    ' active map before each file command.
                    MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    MenuCarte.MyMenuManager.MenuOuvreCARTE()

                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_SAVE"
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If
                    MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    MenuCarte.MyMenuManager.MenuEnregistreCARTE()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")

                End Try
            Case "C_IMPORTER"
                Try
                    MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    MenuCarte.MyMenuManager.MenuOuvreMSHDirect()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")

                End Try

            Case "C_VALEUR"
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If
                    MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    MenuCarte.MyMenuManager.MenuImportDonneesCarte()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_IMPRIMER"
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ImprimerCARTE()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            ' Export runs the same save command as C_SAVE, without the split-button arrow check.
            Case "C_EXPORT"
                Try
                    MenuCarte.MyMenuManager.CarteControl = Champs.CC(Champs.CC.ActiveIndex).CartesControl1
                    MenuCarte.MyMenuManager.MenuEnregistreCARTE()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_UNDO"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Undo()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_REDO"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Redo()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_BULLES"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.AfficherMasquerInfosBulles()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_TEXTE"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Titres()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "C_ETIQUETTES"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Etiquettes()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_COUCHES"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GestionCouches()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_BORDURES"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Bordures()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_FONDZONES"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.InterieurZones()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_LEGENDE"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Legendes()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_ZOOMPLUS"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeZoom(ZoomSens.Agrandir)
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_ZOOMMOINS"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeZoom(ZoomSens.Reduire)
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_MAIN"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeMain()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_NORMAL"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeNormal()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_MEP"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.MiseEnPage()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try

            Case "C_RECT_SEL"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeSelectionRectangle()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_CERCLE_SEL"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeSelectionCercle()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_LASSO_SEL"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.PassageModeSelectionLasso()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_SUPPRIMER_SEL"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.ClearSelected(True)
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_INVERSER_SEL"
                Try
                    Champs.CC(Champs.CC.ActiveIndex).CartesControl1.InverserSelection()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_STATS_SEL"
                Try
                    ' Statistics, data view and export act only when the selected layer has
                    ' selected items; with none they do nothing.
                    If o.SelectedIDs.Count > 0 Then
                        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.VisualiserStatsSelection()
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_DONNEES_SEL"
                Try
                    MBTA = DirectCast(sender, Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                    If MBTA.DropDownButtonPressed Then
                        Exit Try
                    End If

                    If o.SelectedIDs.Count > 0 Then
                        o.VisualiserDonneesSelection()
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_EXPORT_SEL"

                Try
                    If o.SelectedIDs.Count > 0 Then
                        o.SauverMSHSelection()
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
            Case "C_ETIQUETTES_SEL"

                Try
                    If o.SelectedIDs.Count > 0 Then
                        ' Labels go on the selected items when there are any, otherwise on the
                        ' whole layer.
                        o.SetEtiquettesSelection(True)
                    Else
                        o.SetEtiquettes(True)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") & vbCrLf & ex.Message)
                End Try
        End Select
        Try
            ' Whatever the command, the active map's drawing surface is repainted; a failure here
            ' is ignored.
            Champs.CC(Champs.CC.ActiveIndex).CartesControl1.P.Invalidate()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Colour strip handler: the event's Interieur.Col1 becomes the selected layer's fill colour,
    ''' applied to its selected items or, with no selection, to all items. The layer is redrawn
    ''' first, then the map's final bitmap, then the picture is invalidated, so the screen shows the
    ''' newly composed image.
    ''' </summary>
    Public Shared Sub FondChanged(ByVal sender As Object, ByVal e As Selrazo.Utilities.Dessin.Colors.EditColorCancelEventArgs)
        If Champs.CC(Champs.CC.ActiveIndex).CartesControl1 Is Nothing Then Exit Sub
        Dim o As MyCoucheFactory
        o = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetCoucheFactorySelected
        If o Is Nothing Then Exit Sub
        o.BackInterieur.Col1 = e.Color.Interieur.Col1

        If o.SelectedIDs.Count > 0 Then
            o.ChangeProprietesItemsInterieur(o.SelectedIDs)
        Else
            o.ChangeProprietesItemsInterieur()
        End If
        o.ReDrawIABase()
        DirectCast(Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Carte, Selrazo.Utilities.Tableaux.ITableauAble).RedrawBMPFinal()
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Picture.Invalidate()
    End Sub

    ''' <summary>
    ''' Same path as FondChanged, but the colour goes to the layer's border colour and the border
    ''' properties of its items.
    ''' </summary>
    Public Shared Sub BordChanged(ByVal sender As Object, ByVal e As Selrazo.Utilities.Dessin.Colors.EditColorCancelEventArgs)
        If Champs.CC(Champs.CC.ActiveIndex).CartesControl1 Is Nothing Then Exit Sub
        Dim o As MyCoucheFactory

        o = Champs.CC(Champs.CC.ActiveIndex).CartesControl1.GetCoucheFactorySelected
        If o Is Nothing Then Exit Sub
        ' Borders also take the colour from the event's Interieur.Col1.
        o.Bord.Color1 = e.Color.Interieur.Col1
        If o.SelectedIDs.Count > 0 Then
            o.ChangeProprietesItemsBordures(o.SelectedIDs)
        Else
            o.ChangeProprietesItemsBordures()
        End If
        o.ReDrawIABase()

        DirectCast(Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Carte, Selrazo.Utilities.Tableaux.ITableauAble).RedrawBMPFinal()
        Champs.CC(Champs.CC.ActiveIndex).CartesControl1.Picture.Invalidate()

    End Sub
    ''' <summary>
    ''' Builds the map toolbars into the main window's ToolBarCarte panel and keeps it in mFLOW.
    ''' Strips are added in the order Ouvrir, Divers, Outils, Couches, the colour strip, Modes,
    ''' Selections, which is their layout order in the flow panel. Split buttons receive their
    ''' drop-down menus from the menu manager, and a final pass makes every strip detachable and
    ''' routes its items to TBAR_CARTE_STRIP.
    ''' </summary>
    Public Shared Sub LoadFlow(ByVal Maman As MyParent)
        mFLOW = Maman.ToolBarCarte
        Dim S1 As New Selrazo.Utilities.Dessin.Colors.MyToolStripColors

        S1.ButtonHeight = 32
        Dim ToolStrip1 As New ToolStrip
        Dim ToolStrip2 As New ToolStrip
        Dim ToolStrip3 As New ToolStrip
        ToolStrip3.Name = "mStrip4"
        Maman.SuspendLayout()
        mFLOW.SuspendLayout()
        ' Starts one strip row high at 34 pixels and may only grow as strips wrap onto further
        ' rows.
        mFLOW.Height = 34
        mFLOW.AutoSizeMode = AutoSizeMode.GrowOnly
        mFLOW.AutoSize = True
        S1.SuspendLayout()
        ToolStrip1.SuspendLayout()
        ToolStrip2.SuspendLayout()
        ToolStrip3.SuspendLayout()


        ' Item keys for each strip. The items are later looked up by names such as C_OUVRIR and
        ' C_SAVE, so these lists and the "C_" argument of GetToolBar must stay consistent with
        ' those lookups.
        Dim k1 As New List(Of String)
        k1.Add("C_NOUVEAU")
        k1.Add("C_IMPORTER")
        k1.Add("DDB_OUVRIR")
        k1.Add("DDB_SAVE")
        k1.Add("DDB_FONDCARTE")
        k1.Add("TB_TOOLS_LIBRAIRIES")
        k1.Add("DDB_VALEUR")
        k1.Add("DDB_IMPRIMER")
        k1.Add("C_UNDO")
        k1.Add("C_REDO")
        Dim k2 As New List(Of String)
        k2.Add("C_MEP")
        k2.Add("C_BULLES")
        k2.Add("C_TEXTE")
        k2.Add("C_LEGENDE")
        k2.Add("C_SCHEMA_DIAG")
        Dim k3 As New List(Of String)
        k3.Add("L_Couches")
        k3.Add("CB_LISTE_COUCHES")
        k3.Add("C_TOOLS_COUCHES")
        k3.Add("C_ETIQUETTES")
        k3.Add("C_BORDURES")
        k3.Add("C_FONDZONES")
        k3.Add("DDB_ANALYSES")
        k3.Add("DDB_DIAGRAMMES")
        Dim k4 As New List(Of String)
        k4.Add("TK_TOOLS_CALQUES")
        k4.Add("TK_TOOLS_DONNEES")
        k4.Add("TK_TOOLS_RECHERCHE")
        k4.Add("CK_TOOLS_EDITEURLIGNE")
        k4.Add("DDB_TOOLS_BARRESOUTILS")
        Dim k5 As New List(Of String)
        k5.Add("L_Modes")
        k5.Add("C_NORMAL")
        k5.Add("C_MAIN")
        k5.Add("CK_TOOLS_ZOOM")
        k5.Add("C_ZOOMPLUS")
        k5.Add("C_ZOOMMOINS")
        k5.Add("CK_TOOLS_DISTANCE")
        Dim k6 As New List(Of String)
        k6.Add("DD_MODES_SEL")
        k6.Add("C_RECT_SEL")
        k6.Add("C_CERCLE_SEL")
        k6.Add("C_LASSO_SEL")
        k6.Add("C_SUPPRIMER_SEL")
        k6.Add("C_INVERSER_SEL")
        k6.Add("TB_EXPORT_SEL")
        k6.Add("DD_DONNEES_SEL")
        k6.Add("TB_ETIQUETTES_SEL")
        k6.Add("TB_STATS_SEL")
        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Ouvrir", k1, "C_"))
        Dim DDB As Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton
        ' Each split button is found by strip name and item key; the lookups require both to
        ' exist, since DDB.DropDownItems is used straight away.
        DDB = CType(CType((CType(mFLOW.Controls(("Ouvrir")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_OUVRIR"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuFichierOuvrir(DDB.DropDownItems)


        DDB = CType(CType((CType(mFLOW.Controls(("Ouvrir")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_SAVE"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuFichierSave(DDB.DropDownItems)
        DDB = CType(CType((CType(mFLOW.Controls(("Ouvrir")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_IMPRIMER"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuFichierPrint(DDB.DropDownItems)

        DDB = CType(CType((CType(mFLOW.Controls(("Ouvrir")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_VALEUR"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuValeur(DDB.DropDownItems)

        DDB = CType(CType((CType(mFLOW.Controls(("Ouvrir")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_FONDCARTE"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuFichierFondCarte(DDB.DropDownItems)

        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Divers", k2, "C_"))
        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Outils", k4, "C_"))
        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Couches", k3, "C_"))
        DDB = CType(CType((CType(mFLOW.Controls(("Couches")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_ANALYSES"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuDiscretisation(DDB.DropDownItems)

        DDB = CType(CType((CType(mFLOW.Controls(("Couches")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_DIAGRAMMES"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuDiagrammes(DDB.DropDownItems)

        DDB = CType(CType((CType(mFLOW.Controls(("Outils")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_TOOLS_BARRESOUTILS"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
        Dim IT As System.EventHandler = AddressOf MenuCarte.MyMenuManager.MenuAffichageBarresOutils_Click
        Dim agh As Selrazo.Utilities.Symboles.MySymboleButtonBandArray
        agh = Selrazo.Carte.MenuCarte.MyMenuManager.GetBarreBoutonsXML
        ' One submenu entry per toolbar band except the Sample band. All entries share one click
        ' handler.
        For i As Integer = 0 To agh.Count - 1
            Dim kl As Selrazo.Utilities.Symboles.MySymboleButtonBand = agh(i)
            If Not kl.mType = Selrazo.Utilities.Symboles.MySymboleButtonBand.TypeBarres.Sample Then
                DDB.DropDownItems.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(kl.Text, IT, Keys.None))
            End If
        Next

        ' The colour strip sits between Couches and Modes; the later loops recognise it by its
        ' type.
        mFLOW.Controls.Add(S1)

        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Modes", k5, "C_"))

        mFLOW.Controls.Add(Selrazo.Windows.Forms.ToolStrip.MyToolStrip.GetToolBar("Selections", k6, "C_"))

        DDB = CType(CType((CType(mFLOW.Controls(("Selections")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_MODES_SEL"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        MenuCarte.MyMenuManager.SetMenuModeSelection(DDB.DropDownItems)

        DDB = CType(CType((CType(mFLOW.Controls(("Selections")), Selrazo.Windows.Forms.ToolStrip.MyToolStrip)), Windows.Forms.ToolStrip).Items("C_DONNEES_SEL"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)

        ' The selection-data split button is emptied, refilled with the selection data items, and
        ' stays disabled until CartesControl1_SelectionActivated enables it.
        DDB.DropDownItems.Clear()
        MenuCarte.MyMenuManager.SetItemsMenuSELECTIONDonnees(DDB.DropDownItems)
        DDB.Enabled = False
        ' Every control in the flow panel is treated as a ToolStrip here and in the other shared
        ' routines, so only strips may be placed in it.
        For Each ct As ToolStrip In mFLOW.Controls
            ' Strips are undocked, auto-sized and show a grip with a 5-pixel margin; the grip is
            ' the area tsMain_MouseDown tests before a tear-off.
            ct.Dock = DockStyle.None
            ct.ShowItemToolTips = True
            ct.AutoSize = True
            ct.GripStyle = ToolStripGripStyle.Visible
            ct.GripMargin = New Padding(5)

            AddHandler ct.MouseMove, AddressOf tsMain_MouseMove
            AddHandler ct.MouseUp, AddressOf tsMain_MouseUp
            AddHandler ct.MouseDown, AddressOf tsMain_MouseDown
            AddHandler ct.MouseEnter, AddressOf tsMain_MouseEnter
            AddHandler ct.MouseLeave, AddressOf tsMain_MouseLeave
            AddHandler ct.BeginDrag, AddressOf tsMain_BeginDrag
            AddHandler ct.EndDrag, AddressOf tsMain_EndDrag
            ' The colour strip reports colour edits rather than clicks; the other strips are
            ' MyToolStrips whose buttons and split buttons raise Click and whose layer list,
            ' tagged C_LISTE_COUCHES, raises SelectedIndexChanged.
            If TypeOf ct Is Selrazo.Utilities.Dessin.Colors.MyToolStripColors Then
                Dim btc As Selrazo.Utilities.Dessin.Colors.MyToolStripColors
                btc = CType(ct, Selrazo.Utilities.Dessin.Colors.MyToolStripColors)
                AddHandler btc.BordChanged, AddressOf BordChanged
                AddHandler btc.FondChanged, AddressOf FondChanged
            Else
                Dim btc As Selrazo.Windows.Forms.ToolStrip.MyToolStrip
                btc = CType(ct, Selrazo.Windows.Forms.ToolStrip.MyToolStrip)
                For Each b As ToolStripItem In ct.Items
                    If TypeOf b Is Selrazo.Windows.Forms.ToolStrip.MyToolStripButton Then
                        AddHandler b.Click, AddressOf TBAR_CARTE_STRIP
                    ElseIf TypeOf b Is Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton Then
                        AddHandler b.Click, AddressOf TBAR_CARTE_STRIP

                    ElseIf b.Tag = "C_LISTE_COUCHES" Then
                        AddHandler CType(b, ToolStripComboBox).SelectedIndexChanged, AddressOf TBAR_CARTE_STRIP

                    End If
                Next
            End If
        Next
        S1.ResumeLayout(False)

        ToolStrip1.ResumeLayout(False)
        ToolStrip2.ResumeLayout(False)
        ToolStrip3.ResumeLayout(False)
        mFLOW.ResumeLayout(False)
        Maman.ResumeLayout(False)

        ' The colour strip is initialised after all layouts have resumed.
        S1.Initialize()
        ' From here, tool windows opening or closing keep the toggle buttons in step.
        AddHandler ToolWindowFactory.VisibilityChanged, AddressOf VisibilityChanged
    End Sub

    ''' <summary>
    ''' Stops this map's control from rebuilding the shared layer list, then rebuilds that list once
    ''' more from the menu manager's current map.
    ''' </summary>
    Private Sub Cartes_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Me.CartesControl1 Is Nothing Then
            Try
                RemoveHandler Me.CartesControl1.ChangeListeCouches, AddressOf onChangeListeCouches
            Catch ex As Exception

            End Try
            onChangeListeCouches()
        End If
    End Sub



    ''' <summary>
    ''' IsInLoad spans the base asynchronous load, so CartesControl1_DemarreDessin ignores drawing
    ''' starts raised while the form loads.
    ''' </summary>
    Private Sub Cartes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.IsInLoad = True
        Me.IsLoadingCircle = False
        MyBase.OnLoadAsync(e)
        Me.IsInLoad = False
    End Sub

    ''' <summary>
    ''' Replaces the main menu with the map menus. Ten top-level items are added and then fetched
    ''' back by position, so the order of the Add calls decides which submenu each setter fills.
    ''' Item 6 receives no setter and is disabled, and the work runs between ClearParentMenu and
    ''' AddParentMenu with layout suspended.
    ''' </summary>
    Friend Sub CreeMenu()
        Champs.Maman.SuspendLayout()
        Champs.Maman.ClearParentMenu()
        Dim item1 As New System.Windows.Forms.ToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.1").ToString)
        Champs.Maman.MenuStrip1.Items.Add(item1)
        Champs.Maman.MenuStrip1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.2"), Nothing, Keys.None))
        Champs.Maman.MenuStrip1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.3"), Nothing, Keys.None))
        Champs.Maman.MenuStrip1.Items.Add(New System.Windows.Forms.ToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.4").ToString))
        Champs.Maman.MenuStrip1.Items.Add(New System.Windows.Forms.ToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.5").ToString))
        Champs.Maman.MenuStrip1.Items.Add(New System.Windows.Forms.ToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6").ToString))
        Champs.Maman.MenuStrip1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.6bis"), Nothing, Keys.None))
        Champs.Maman.MenuStrip1.Items.Add(New System.Windows.Forms.ToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.7").ToString))
        Champs.Maman.MenuStrip1.Items.Add(New System.Windows.Forms.ToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.8").ToString))
        Champs.Maman.MenuStrip1.Items.Add(New System.Windows.Forms.ToolStripMenuItem(Déclarations.NEWLANG.GetItemByNumber("Carte.9").ToString))

        ' Positions 0 to 9 assume ClearParentMenu left the strip empty, so the items just added
        ' start at index 0.
        Dim FICHIER As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(0)
        Dim VALEURS As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(1)
        Dim ATTRIBUTS As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(2)
        Dim ANALYSES As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(3)
        Dim CARTE As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(4)
        Dim Couches As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(5)
        Dim ZONES As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(7)
        Dim COORDONNEES As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(8)
        Dim OUTILS As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(9)

        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuFichier(FICHIER, Me.CartesControl1)
        ' Fichier > Nouvelle carte (Ctrl+N) does what the toolbar's new-map button does.
        FICHIER.DropDownItems(0).Tag = "C_NOUVEAU" : AddHandler FICHIER.DropDownItems(0).Click, AddressOf TBAR_CARTE_STRIP
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuValeur(VALEURS, Me.CartesControl1)
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuAttributs(ATTRIBUTS, Me.CartesControl1)
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuAnalyses(ANALYSES, Me.CartesControl1)
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuCarte(CARTE, Me.CartesControl1)
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuCouches(Couches, Me.CartesControl1)
        ' Refreshes the SELECTION menu and the selection buttons when a menu item of that name
        ' exists.
        CartesControl1_SelectionActivated()
        Champs.Maman.MenuStrip1.Items(6).Enabled = False
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuZones(ZONES, Me.CartesControl1)
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuCoordonnees(COORDONNEES, Me.CartesControl1)
        Selrazo.Carte.MenuCarte.MyMenuManager.SetMenuOutils(OUTILS, Me.CartesControl1)
        Champs.Maman.AddParentMenu()
        Champs.Maman.MenuStrip1.ResumeLayout(False)
        Champs.Maman.MenuStrip1.PerformLayout()
        Champs.Maman.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' Rebuilds the attributes menu when an item named TABLE_ATTRIBUTS is present; otherwise it
    ''' does nothing.
    ''' </summary>
    Friend Sub ReinitMenuAttributs()
        Dim ITEMMENU As ToolStripItem
        ITEMMENU = Champs.Maman.MenuStrip1.Items("TABLE_ATTRIBUTS")

        If Not ITEMMENU Is Nothing Then
            MenuCarte.MyMenuManager.ReinitMenuAttributs(DirectCast(ITEMMENU, ToolStripMenuItem))
        End If
    End Sub
    ''' <summary>
    ''' Lock and unlock only start and stop the base form's asynchronous indicator.
    ''' </summary>
    Public Sub LockCarte()
        Me.BeginAsyncIndication()
    End Sub
    Public Sub UnLockCarte()
        Me.EndAsyncIndication()
    End Sub
    ''' <summary>
    ''' Shows the wait indicator once per drawing run: only when no run is marked, the form isn't
    ''' loading and no global wait is pending. IsDemarre then blocks repeats until FinProgress, and
    ''' the wait screen is opened as belonging to a map, with the main window as its owner.
    ''' </summary>
    Friend Sub CartesControl1_DemarreDessin() Handles CartesControl1.DemarreDessin
        If Not Me.IsDemarre And Not Me.IsInLoad And Not Selrazo.Config.Déclarations.IsWaitingDemarre Then
            Me.IsDemarre = True
            Me.IsLoadingCircle = False
            Me.BeginAsyncIndication()
            If Not Selrazo.Config.Déclarations.IsWaitingDemarre Then
                Selrazo.Config.Déclarations.PleaseWait.ShowWaitScreen(LANGMESSAGES.GetStringByNumber("Data.1"), Selrazo.Config.MyWaitingDialog.ParentTraitement.mycarte, Champs.Maman)
            End If
        End If
    End Sub

    Friend Sub CartesControl1_FinProgress() Handles CartesControl1.FinProgress
        ' Ends the run begun by DemarreDessin, but only while the wait dialog belongs to a map or
        ' to NE. The indicator stops in that case; the wait screen closes only when a wait is
        ' flagged and it belongs to a map.
        If Me.IsDemarre And (Selrazo.Config.Déclarations.PleaseWait.mParentTraitement = Selrazo.Config.MyWaitingDialog.ParentTraitement.mycarte Or Selrazo.Config.Déclarations.PleaseWait.mParentTraitement = Selrazo.Config.MyWaitingDialog.ParentTraitement.NE) Then
            Me.IsDemarre = False

            Me.EndAsyncIndication()


            If Selrazo.Config.Déclarations.IsWaitingDemarre And Selrazo.Config.Déclarations.PleaseWait.mParentTraitement = Selrazo.Config.MyWaitingDialog.ParentTraitement.mycarte Then

                Selrazo.Config.Déclarations.PleaseWait.CloseWaitScreen(Selrazo.Config.MyWaitingDialog.ParentTraitement.mycarte)
            End If
        End If
        ' Runs on every call, whether or not a run ended, so pending paints and input are
        ' processed.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Enables the SELECTION menu, refilled from the map control, and the six selection buttons of
    ''' the Selections strip; nothing happens when the main menu has no SELECTION item.
    ''' </summary>
    Private Sub CartesControl1_SelectionActivated() Handles CartesControl1.SelectionActivate
        If Champs.Maman.MenuStrip1.Items.ContainsKey("SELECTION") Then
            Dim s As New List(Of String)
            s.Add("C_SUPPRIMER_SEL")
            s.Add("C_INVERSER_SEL")
            s.Add("C_EXPORT_SEL")
            s.Add("C_DONNEES_SEL")
            s.Add("C_ETIQUETTES_SEL")
            s.Add("C_STATS_SEL")
            Champs.Maman.SuspendLayout()
            Champs.Maman.MenuStrip1.SuspendLayout()
            Dim item As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items("SELECTION")
            ' MergeAction is Replace while the items are rebuilt and set to Insert afterwards.
            item.MergeAction = Windows.Forms.MergeAction.Replace
            item.DropDownItems.Clear()
            Me.CartesControl1.SetItemsMenuSELECTION(item.DropDownItems, False)
            item.Enabled = True
            item.MergeAction = MergeAction.Insert
            Dim s1 As ToolStrip
            s1 = CType(mFLOW.Controls("Selections"), ToolStrip)
            If Not s1 Is Nothing Then

                Dim i As Integer
                For i = 0 To s.Count - 1
                    ' Keys missing from the strip are skipped, but C_DONNEES_SEL is then fetched
                    ' directly and must exist.
                    If s1.Items.ContainsKey(s(i)) Then s1.Items(s(i)).Enabled = True
                Next
                Dim MytoolBarButton As Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton

                MytoolBarButton = CType(s1.Items("C_DONNEES_SEL"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                MytoolBarButton.Enabled = True
            End If

            Champs.Maman.MenuStrip1.ResumeLayout(False)
            Champs.Maman.ResumeLayout(False)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of SelectionActivated: disables the SELECTION menu, keeping its items, and the same
    ''' six buttons.
    ''' </summary>
    Private Sub CartesControl1_SelectionDeActivated() Handles CartesControl1.SelectionDeActivate
        If Champs.Maman.MenuStrip1.Items.ContainsKey("SELECTION") Then
            Dim s As New List(Of String)
            s.Add("C_SUPPRIMER_SEL")
            s.Add("C_INVERSER_SEL")
            s.Add("C_EXPORT_SEL")
            s.Add("C_DONNEES_SEL")
            s.Add("C_ETIQUETTES_SEL")
            s.Add("C_STATS_SEL")
            Champs.Maman.SuspendLayout()
            Champs.Maman.MenuStrip1.SuspendLayout()


            Dim item As System.Windows.Forms.ToolStripMenuItem = Champs.Maman.MenuStrip1.Items("SELECTION")
            item.Enabled = False

            Dim myToolBar As ToolStrip
            myToolBar = CType(mFLOW.Controls("Selections"), ToolStrip)
            If Not myToolBar Is Nothing Then
                For i As Integer = 0 To s.Count - 1
                    If myToolBar.Items.ContainsKey(s(i)) Then myToolBar.Items(s(i)).Enabled = False
                Next
                Dim MytoolBarButton As Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton

                MytoolBarButton = CType(myToolBar.Items("C_DONNEES_SEL"), Selrazo.Windows.Forms.ToolStrip.MyToolStripSplitButton)
                MytoolBarButton.Enabled = False
            End If

            Champs.Maman.MenuStrip1.ResumeLayout(False)
            Champs.Maman.ResumeLayout(False)
        End If
    End Sub

    ''' <summary>
    ''' Only TABLE_ATTRIBUTS is tested; VALEURS is then required to exist as well, and both are
    ''' enabled together.
    ''' </summary>
    Private Sub CartesControl1_AttributsActivated() Handles CartesControl1.AttributsActivate
        If Champs.Maman.MenuStrip1.Items.ContainsKey("TABLE_ATTRIBUTS") Then
            Champs.Maman.MenuStrip1.Items("TABLE_ATTRIBUTS").Enabled = True
            Champs.Maman.MenuStrip1.Items("VALEURS").Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' The two items are always switched together, disabled here.
    ''' </summary>
    Private Sub CartesControl1_AttributsDeActivated() Handles CartesControl1.AttributsDeActivate
        If Champs.Maman.MenuStrip1.Items.ContainsKey("TABLE_ATTRIBUTS") Then
            Champs.Maman.MenuStrip1.Items("TABLE_ATTRIBUTS").Enabled = False
            Champs.Maman.MenuStrip1.Items("VALEURS").Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Forwards a layer visibility change to the main window's TreeBDD handler with both flags
    ''' True.
    ''' </summary>
    Private Sub CartesControl1_CalqueVisibleChanged() Handles CartesControl1.CalqueVisibleChanged
        Champs.Maman.TreeBDD_CalqueVisibleChanged(True, True)
    End Sub

    ''' <summary>
    ''' Splits a full path into its folder and its file name. For example, C:\Cartes\monde.mic
    ''' gives file monde.mic and path C:\Cartes.
    ''' </summary>
    Public Sub PathEtFile(ByVal Chemin As String)
        mFile = IO.Path.GetFileName(Chemin)
        mPath = IO.Path.GetDirectoryName(Chemin)
        Me.Text = LANGFORMS.GetStringByNumber("Carte") & "~" & "[" & mFile & "]"
    End Sub

    ''' <summary>
    ''' Always returns the same image key; a value assigned to the property is ignored.
    ''' </summary>
    Public Property ImageString() As String Implements Selrazo.Windows.Forms.IMyForm.ImageString
        Get
            Return "CarteViergePays"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    ''' <summary>
    ''' Texte reads and writes the form's caption directly.
    ''' </summary>
    Public Property Texte() As String Implements Selrazo.Windows.Forms.IMyForm.Texte
        Get
            Texte = Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Always reports this window as a map window.
    ''' </summary>
    Public ReadOnly Property TypeFenetre As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre Implements Selrazo.Windows.Forms.IMyForm.TypeFenetre
        Get
            Return Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre.Carte
        End Get
    End Property
    ''' <summary>
    ''' After a save the title shows the saved file's name and the window is brought forward.
    ''' </summary>
    Friend Sub CartesControl1_SaveMIC(ByVal Path As String) Handles CartesControl1.SaveMIC
        Me.PathEtFile(Path)
        Me.BringToFront()
    End Sub
    ''' <summary>
    ''' The data file is opened and the map rebound only when the properties assistant returns True.
    ''' </summary>
    Friend Sub CartesControl1_ProprietesTable(ByVal Path As String) Handles CartesControl1.ProprietesTable
        If Champs.Maman.AssistantProprietes(Path) Then
            Champs.Maman.DC.OuvreDonnees(Path)
            Me.CartesControl1.DataBind(False)
        End If
    End Sub

    ''' <summary>
    ''' Compile requests are passed to the shared program text with their Silent and Forced flags.
    ''' </summary>
    Private Sub CartesControl1_Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean) Handles CartesControl1.Compile
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile(Code, Silent, Forced)

    End Sub
    ''' <summary>
    ''' Sets the language module's shared break flag.
    ''' </summary>
    Private Sub CartesControl1_Break() Handles CartesControl1.Break
        Selrazo.Langage.m_FonctionsDivers.IsBreak = True
    End Sub
    ''' <summary>
    ''' The table copy is delegated to the language module with the same three arguments.
    ''' </summary>
    Private Sub CartesControl1_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles CartesControl1.CopieFicSansDecomp
        Selrazo.Langage.m_FonctionsDivers.CopieFicSansDecomp(TabIn, TabOut, KeepVars)

    End Sub

    ''' <summary>
    ''' Appends the code to the active program window, creating one first when none exists, then
    ''' brings this map back to the front.
    ''' </summary>
    Private Sub CartesControl1_AffichePGM(ByVal Code As String) Handles CartesControl1.AffichePGM

        If Champs.PGM.Count = 0 Then
            Champs.Maman.NouvelleFENETREPGM()
        End If
        Champs.PGM(Champs.PGM.ActiveIndex).RT.AjoutePGMText(Code)
        Me.BringToFront()


    End Sub
    Private Sub CartesControl1_InfoLog(ByVal Info As String) Handles CartesControl1.InfoLog
        Fonctions.InfoLog(Info)
    End Sub
    ''' <summary>
    ''' The regroup variant carries a zone count that is dropped before sharing the AffichePanel
    ''' path.
    ''' </summary>
    Private Sub CartesControl1_AffichePanel(ByVal Sender As MyCartes, ByVal Panel As Short, ByVal Text As String, ByVal Mode As Divers.ModeDonneesPanel, ByVal NbZones As Integer) Handles CartesControl1.AfficheRegroupe
        CartesControl1_AffichePanel(Sender, Panel, Text, Mode)
    End Sub


    ''' <summary>
    ''' Writes Text into status panel number Panel. Unless the bar already has four panels it is
    ''' rebuilt as P1 to P4, with P1 and P3 in text style when the mode is Normal. A call with Panel
    ''' 2 and some text shows that text in P3.
    ''' </summary>
    Private Sub CartesControl1_AffichePanel(ByVal Sender As MyCartes, ByVal Panel As Short, ByVal Text As String, ByVal Mode As Divers.ModeDonneesPanel) Handles CartesControl1.AffichePanel
        If LastSender Is Nothing Then
            LastSender = Sender
        End If
        If Champs.Maman.St.Panels.Count <> 4 Then
            Champs.Maman.St.Panels.Clear()
            Champs.Maman.St.Panels.Add(Champs.Maman.P1)
            Champs.Maman.St.Panels.Add(Champs.Maman.P2)
            Champs.Maman.St.Panels.Add(Champs.Maman.P3)
            Champs.Maman.St.Panels.Add(Champs.Maman.P4)
            If Mode = Divers.ModeDonneesPanel.Normal Then
                Champs.Maman.P1.Style = StatusBarPanelStyle.Text
                Champs.Maman.P3.Style = StatusBarPanelStyle.Text
            End If
        End If
        ' Only a change of mode touches the progress bar: Normal sets setProgressBarPanel to -1
        ' and puts panel 0 back in text style, any other mode sets it to 0.
        If mModeProgress <> Mode Then
            mModeProgress = Mode
            If Mode = Divers.ModeDonneesPanel.Normal Then

                Champs.Maman.St.setProgressBarPanel = -1
                Champs.Maman.St.Panels(0).Style = StatusBarPanelStyle.Text
            Else
                Champs.Maman.St.setProgressBarPanel = 0
            End If
        End If
        ' After the check above there are always four panels, so indices 0 to 3 exist; all four
        ' share the width.
        Champs.Maman.St.Panels(0).AutoSize = StatusBarPanelAutoSize.Spring
        Champs.Maman.St.Panels(1).AutoSize = StatusBarPanelAutoSize.Spring
        Champs.Maman.St.Panels(2).AutoSize = StatusBarPanelAutoSize.Spring
        Champs.Maman.St.Panels(3).AutoSize = StatusBarPanelAutoSize.Spring

        Champs.Maman.St.Panels(Panel).Style = StatusBarPanelStyle.Text
        Champs.Maman.St.Panels(Panel).Text = Text

    End Sub

    ''' <summary>
    ''' Progress text from the map. A call made off the UI thread is dropped, not marshalled. In a
    ''' progress mode the bar uses the two-panel layout P3, P4, so Panel 0 then means P3 and Panel 1
    ''' means P4.
    ''' </summary>
    Private Sub CartesControl1_AffichePanelProgresse(ByVal Panel As Short, ByVal Text As String, ByVal Mode As Divers.ModeDonneesPanel) Handles CartesControl1.AffichePanelProgresse
        If Me.InvokeRequired Then
            Exit Sub

        End If
        If mModeProgress <> Mode Then

            mModeProgress = Mode
            If Mode = Divers.ModeDonneesPanel.Normal Then
                Champs.Maman.St.setProgressBarPanel = -1
                Champs.Maman.St.Panels(0).Style = StatusBarPanelStyle.Text
            Else

                If Not Champs.Maman.St.Panels.Count = 2 Then
                    Champs.Maman.St.Panels.Clear()
                    Champs.Maman.St.Panels.Add(Champs.Maman.P3)
                    Champs.Maman.St.Panels.Add(Champs.Maman.P4)
                End If
                Champs.Maman.St.setProgressBarPanel = 0
            End If
        End If

        Champs.Maman.St.Panels(Panel).Style = StatusBarPanelStyle.Text


        Champs.Maman.St.Panels(Panel).Text = Text


    End Sub
    ''' <summary>
    ''' Switches to the two-panel layout with fixed widths of 75% and 25% of the status bar: at 800
    ''' pixels wide, 600 and 200. The bar runs from 0 to Max, starts at 0, and mModeProgress becomes
    ''' Progress.
    ''' </summary>
    Private Sub CartesControl1_InitProgresse(ByVal Max As Integer) Handles CartesControl1.InitProgresse
        If Not Champs.Maman.St.Panels.Count = 2 Then
            Champs.Maman.St.Panels.Clear()
            Champs.Maman.St.Panels.Add(Champs.Maman.P3)
            Champs.Maman.St.Panels.Add(Champs.Maman.P4)
        End If
        Champs.Maman.St.Panels(0).AutoSize = StatusBarPanelAutoSize.None
        Champs.Maman.St.Panels(1).AutoSize = StatusBarPanelAutoSize.None
        Champs.Maman.St.Panels(0).Width = 0.75 * Champs.Maman.St.Width
        Champs.Maman.St.Panels(1).Width = 0.25 * Champs.Maman.St.Width
        mModeProgress = Divers.ModeDonneesPanel.Progress
        Champs.Maman.St.setProgressBarPanel = 0
        Champs.Maman.St.progressBar.Minimum = 0
        Champs.Maman.St.progressBar.Maximum = Max
        Champs.Maman.St.progressBar.Value = 0


    End Sub
    ''' <summary>
    ''' Each call adds one to the bar until it reaches Maximum; the call after that switches back to
    ''' the normal status. With Max 3, the first three calls bring the bar to 3 and the fourth
    ''' clears the progress display.
    ''' </summary>
    Private Sub CartesControl1_IncrementeProgresse(ByVal Value As Integer) Handles CartesControl1.IncrementeProgresse
        If Not Champs.Maman.St.Panels.Count = 2 Then
            Champs.Maman.St.Panels.Clear()
            Champs.Maman.St.Panels.Add(Champs.Maman.P3)
            Champs.Maman.St.Panels.Add(Champs.Maman.P4)
        End If
        If Champs.Maman.St.progressBar.Value < Champs.Maman.St.progressBar.Maximum Then
            mModeProgress = Divers.ModeDonneesPanel.Progress


            Champs.Maman.St.progressBar.Value = Champs.Maman.St.progressBar.Value + 1
        Else
            mModeProgress = Divers.ModeDonneesPanel.Normal
            Champs.Maman.St.setProgressBarPanel = -1
            Champs.Maman.St.Panels(0).Style = StatusBarPanelStyle.Text
        End If
    End Sub
    ''' <summary>
    ''' Saves the form's scroll offsets before the map control takes focus; AfterFocused writes them
    ''' back so the focus change leaves the view where it was.
    ''' </summary>
    Private Sub CartesControl1_BeforeFocused() Handles CartesControl1.BeforeFocused
        Me.OldYScrollValue = Me.VerticalScroll.Value
        Me.OldXScrollValue = Me.HorizontalScroll.Value
    End Sub
    Private Sub CartesControl1_AfterFocused(ByVal y As Integer) Handles CartesControl1.AfterFocused
        Me.VerticalScroll.Value = Me.OldYScrollValue
        Me.VerticalScroll.Value = Me.OldYScrollValue
        Me.HorizontalScroll.Value = Me.OldXScrollValue
        Me.HorizontalScroll.Value = Me.OldXScrollValue
    End Sub

    Private Sub CartesControl1_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles CartesControl1.Resize
        ' Repaints the drawing surface whenever the map control is resized.
        Me.CartesControl1.P.Invalidate()

    End Sub
    ''' <summary>
    ''' Shows the data file in the main window's data panel and opens it in the shared data control;
    ''' a path that doesn't exist is ignored.
    ''' </summary>
    Private Sub CartesControl1_AfficheDonnees(ByVal Sender As Object, ByVal Path As String) Handles CartesControl1.AfficheDonnees
        If System.IO.File.Exists(Path) Then

            Champs.Maman.PanelDonnees.Text = Path
            Champs.Maman.PanelDonnees.Invalidate()
            Champs.Maman.DC.OuvreDonnees(Path)

        End If
    End Sub
    ''' <summary>
    ''' Opens an existing file in the active data window, creating one when there are none, and
    ''' brings it forward.
    ''' </summary>
    Private Sub CartesControl1_OuvreDonnees(ByVal Path As String) Handles CartesControl1.OuvreDonnees

        If System.IO.File.Exists(Path) Then
            If Champs.DonC.Count = 0 Then
                Champs.Maman.NouvelleFENETREDonnees()
            End If
            Champs.DonC(Champs.DonC.ActiveIndex).OuvreDONNEES(Path)
            Champs.DonC(Champs.DonC.ActiveIndex).BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' This handler and the ones below pass map settings on to the main window's data control DC:
    ''' flags for flux, circles and networks, then the variable names for identifier, circle radius,
    ''' origin, destination and value.
    ''' </summary>
    Private Sub CartesControl1_IsFlux(ByVal b As Boolean) Handles CartesControl1.IsFlux
        Champs.Maman.DC.IsFlux = b
    End Sub

    Private Sub CartesControl1_IsCercle(ByVal b As Boolean) Handles CartesControl1.IsCercle
        Champs.Maman.DC.IsCercle = b
    End Sub


    Private Sub CartesControl1_IsReseaux(ByVal b As Boolean) Handles CartesControl1.IsReseaux
        Champs.Maman.DC.IsReseaux = b
    End Sub

    Private Sub CartesControl1_ChangeID(ByVal NomVar As String) Handles CartesControl1.ChangeID
        Champs.Maman.DC.SetID(NomVar)
    End Sub

    Private Sub CartesControl1_ChangeRayonCercleVar(ByVal NomVar As String) Handles CartesControl1.ChangeRayonCercleVar
        Champs.Maman.DC.SetRayonCercle(NomVar)
    End Sub

    Private Sub CartesControl1_ChangeIDORI(ByVal NomVar As String) Handles CartesControl1.ChangeIDORI
        Champs.Maman.DC.SetIDORI(NomVar)
    End Sub

    Private Sub CartesControl1_ChangeIDDEST(ByVal NomVar As String) Handles CartesControl1.ChangeIDDEST
        Champs.Maman.DC.SetIDDEST(NomVar)
    End Sub

    Private Sub CartesControl1_ChangeValeur(ByVal NomVar As String) Handles CartesControl1.ChangeValeur
        Champs.Maman.DC.SetValeur(NomVar)
    End Sub

    ''' <summary>
    ''' Relays the control's request to the instance method that rebuilds the attributes menu.
    ''' </summary>
    Private Sub CartesControl1_ReinitMenuAttributs() Handles CartesControl1.ReinitMenuAttributs
        ReinitMenuAttributs()
    End Sub
    ''' <summary>
    ''' Activation makes this the selected map, activates its control and opens the main window's
    ''' editor on the shared data control.
    ''' </summary>
    Private Sub Cartes_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated

        Champs.CC.SelectedCarte = Me
        CartesControl1.Activate()

        Champs.Maman.ED.Open(Champs.Maman.DC)

    End Sub

    ''' <summary>
    ''' Deactivation is passed on to the map control.
    ''' </summary>
    Private Sub Cartes_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
        CartesControl1.DeActivate()
    End Sub

    Private Sub Cartes_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Removes the entry at Champs.CC's active index and then this window's button from the
        ' window bar.
        Champs.CC.Remove(Champs.CC.ActiveIndex)
        Champs.Maman.ToolStripFenetre.RemoveButton(Me)


    End Sub

    Private Sub CartesControl1_NbCalqueChanged() Handles CartesControl1.NbCalqueChanged
        ' A change in the number of layers reinitialises the main window's layers control.
        Champs.Maman.CalquesControl.Initialisation()
    End Sub
    ''' <summary>
    ''' A Close request from the map control closes the whole main window, not just this map.
    ''' </summary>
    Private Sub CartesControl1_Close() Handles CartesControl1.Close
        If Not Champs.Maman Is Nothing Then
            Champs.Maman.Close()
        End If
    End Sub
    ''' <summary>
    ''' Drops are accepted as copies only when text data is offered; otherwise the effect stays at
    ''' its default and no drop takes place.
    ''' </summary>
    Private Sub CartesControl1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CartesControl1.DragEnter
        If e.Data.GetDataPresent("Text") Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' The dropped text is treated as a single path and dispatched by extension, in any letter
    ''' case. Data files (SELRAZO, XLS/XLSX, CSV, DBF) need an open map and show a warning without one.
    ''' A .MIGTITRE drop is accepted but does nothing, and any other extension is ignored.
    ''' </summary>
    Private Sub CartesControl1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles CartesControl1.DragDrop
        Dim Msg As String
        ' Reads the string form, with conversion allowed, as the path to dispatch.
        Msg = e.Data.GetData("System.String", True).ToString

        If Msg.ToUpper.EndsWith(".MIC") Then
            Me.CartesControl1.OuvreMIC(Msg, True, True)
        ElseIf Msg.ToUpper.EndsWith(".MMG") Then
            Me.CartesControl1.AjouteMMG(Msg)
        ElseIf Msg.ToUpper.EndsWith(".MIR") Then
            Me.CartesControl1.AjouteImageFond(Msg)
        ElseIf Msg.ToUpper.EndsWith(".MSH") Then
            Me.CartesControl1.AjouteMSH(Msg, "", True)
        ElseIf Msg.ToUpper.EndsWith(".SELRAZO") Then
            If Me.CartesControl1.mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Mother.5")
                Exit Sub
            End If
            Dim fg As New Selrazo.Carte.Formes.Variables.DonneesImport(Me.CartesControl1, Msg, False)
            fg.ShowDialog()
        ElseIf Msg.ToUpper.EndsWith(".XLS") Or Msg.ToUpper.EndsWith(".XLSX") Then
            If Me.CartesControl1.mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Mother.5")
                Exit Sub
            End If
            Dim fg As New Selrazo.Carte.Formes.Variables.DonneesImportExcel(Me.CartesControl1, Msg)
            fg.ShowDialog()
        ElseIf Msg.ToUpper.EndsWith(".CSV") Then
            If Me.CartesControl1.mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Mother.5")
                Exit Sub
            End If
            Dim fg As New Selrazo.Carte.Formes.Variables.DonneesImportCSV(Me.CartesControl1, Msg)
            fg.ShowDialog()
        ElseIf Msg.ToUpper.EndsWith(".DBF") Then
            If Me.CartesControl1.mCarte Is Nothing Then
                LANGMESSAGES.GetAvertissement("Mother.5")
                Exit Sub
            End If
            Dim fg As New Selrazo.Carte.Formes.Variables.DonneesImportDBF(Me.CartesControl1, Msg)
            fg.ShowDialog()
        ElseIf Msg.ToUpper.EndsWith(".RAPP") Then
            Me.CartesControl1.AjouteRAPP(Msg)
        ElseIf Msg.ToUpper.EndsWith(".MIGLGD") Then
            Me.CartesControl1.OuvreMIGLGD(Msg)
        ElseIf Msg.ToUpper.EndsWith(".MIGTITRE") Then
        End If

    End Sub
    ''' <summary>
    ''' Keeps the map's caption drawn active while focus sits in its owned tool windows, and lets it
    ''' go inactive only when the whole application loses activation. The base handler always runs
    ''' first.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)

        Select Case m.Msg
            Case WM_NCACTIVATE

                ' wParam 0 asks for an inactive caption: unless the one-shot skip is pending, an
                ' active-caption message is sent straight back, so moving focus to a tool window
                ' doesn't grey the map's title.
                If m.WParam = IntPtr.Zero Then
                    If ignoreNcActivate Then
                        ignoreNcActivate = False
                    Else
                        SendMessageW(Me.Handle, WM_NCACTIVATE, New IntPtr(1), IntPtr.Zero)
                    End If
                End If
            Case WM_ACTIVATEAPP
                ' When the application loses activation, an inactive-caption message is posted to
                ' this window and to each owned ToolWindowFactory, whose ForceActiveBar is
                ' cleared. Being queued, the message to this window is handled after
                ' ignoreNcActivate is set below, so the WM_NCACTIVATE case lets it through once
                ' and clears the flag.
                If m.WParam = IntPtr.Zero Then
                    'este processo esta perdendo o foco do programa
                    PostMessageW(Me.Handle, &H86UI, IntPtr.Zero, IntPtr.Zero)
                    For Each f As Form In Me.OwnedForms

                        If TypeOf f Is ToolWindowFactory Then
                            CType(f, ToolWindowFactory).ForceActiveBar = False
                            PostMessageW(f.Handle, &H86UI, IntPtr.Zero, IntPtr.Zero)
                        End If
                    Next
                    ' Consumed by the next inactive WM_NCACTIVATE this window handles.
                    ignoreNcActivate = True
                ElseIf m.WParam = New IntPtr(1) Then
                    'este processo esta ganhando o foco do programa
                    SendMessageW(Me.Handle, WM_NCACTIVATE, New IntPtr(1), IntPtr.Zero)
                    ' On regaining activation, this window and each owned tool window get an
                    ' active caption at once, with ForceActiveBar set on the tool windows.
                    For Each f As Form In Me.OwnedForms
                        If TypeOf f Is ToolWindowFactory Then
                            CType(f, ToolWindowFactory).ForceActiveBar = True
                            SendMessageW(f.Handle, WM_NCACTIVATE, New IntPtr(1), IntPtr.Zero)
                        End If
                    Next
                End If
        End Select
    End Sub
    ''' <summary>
    ''' One-shot flag set on application deactivation so that the posted inactive-caption message is
    ''' not immediately reversed.
    ''' </summary>
    Private ignoreNcActivate As Boolean = False
End Class
