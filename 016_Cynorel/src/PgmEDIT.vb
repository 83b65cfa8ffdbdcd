' Hosts an editor window for program text inside the parent window (Maman), and routes menu and
' toolbar commands to it for opening, saving, printing, recoloring and running that text. Toolbar
' clicks arrive in one shared handler that finds the target window through either
' Maman.ActiveMdiChild or PGM.ActiveIndex. Menu clicks are dispatched by each item's position
' within its drop-down. mPath and mFile hold the current file, and the window title doubles as the
' unsaved-changes flag: a trailing asterisk marks edits, and a successful open or save replaces
' the title with the file name. A run wraps TextPRG.Compile between onDemarreProgramme and
' onFinProgramme, and IsDemarre makes the wait screen and async indication start and stop once per
' run.
Imports Cynorel.Champs
Imports Cynorel.Libraires.Outils
Imports Selrazo.Windows.Forms
Imports Cynorel.Stat
Imports System.ComponentModel
Imports Selrazo.Windows.Forms.ToolStrip
Imports Selrazo.Config.AsyncDialog
Imports Selrazo.Config
Imports Selrazo.Langage

''' <summary>
''' Implementing IMyForm lets the parent's window toolbar add and remove a button for this form, and
''' TypeFenetre reports it as a PGM window.
''' </summary>
Public Class PgmEdit
    Inherits AsyncBaseDialog
    Implements IMyForm
    ''' <summary>
    ''' Editor font read from the configuration each time the form loads.
    ''' </summary>
    Private mFont As Font
    ''' <summary>
    ''' Folder and file name of the open document, copied from RT after opening or Save As.
    ''' EnregistrerUnPGM joins them with a backslash to decide between a direct save and Save As.
    ''' </summary>
    Private mPath As String
    Private mFile As String
    Private mImageString As String

    ''' <summary>
    ''' Builds the title from the localized "PGM" and "SansNom" strings joined by "~" and brackets,
    ''' then registers the window button and rebuilds the parent's menus.
    ''' </summary>
    Sub New()
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        Me.Text = Selrazo.Config.Déclarations.LANGFORMS.GetStringByNumber("PGM") & "~" & "[" & Selrazo.Config.Déclarations.LANGFORMS.GetStringByNumber("SansNom") & "]"
        ' The button is added only when a parent exists; PgmEdit_Closed removes it again.
        If Maman IsNot Nothing Then
            Maman.ToolStripFenetre.AddButton(Me)
        End If
        ' Must follow InitializeComponent because CreeMenu also assigns RT's context menu.
        CreeMenu()
        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    ''' <summary>
    ''' Shared handler for every toolbar button wired by LoadFlow, chosen by the button's Tag
    ''' string, which must be set. File and print commands look in PGM for the window that is
    ''' Maman's active MDI child, so they do nothing when another kind of window is active. Editing
    ''' and run commands use PGM.ActiveIndex instead.
    ''' </summary>
    Public Shared Sub TBAR_PGM(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim sb_tbar As ToolStripItem = CType(sender, ToolStripItem)
        Select Case sb_tbar.Tag.ToString
            Case "PGM_OUVRIR"
                For Each p As PgmEdit In PGM
                    If Maman.ActiveMdiChild Is p Then
                        p.OuvrePGM()
                        Exit For
                    End If
                Next
            Case "PGM_NOUVEAU"
                For Each p As PgmEdit In PGM
                    If Maman.ActiveMdiChild Is p Then
                        p.NouveauPGMEditor()
                        Exit For
                    End If
                Next
            Case "PGM_SAUVER"
                For Each p As PgmEdit In PGM
                    If Maman.ActiveMdiChild Is p Then
                        p.EnregistrerUnPGM()
                        Exit For
                    End If
                Next
            Case "PGM_IMPRIMER"
                For Each p As PgmEdit In PGM
                    If Maman.ActiveMdiChild Is p Then
                        p.ApercuImprimerPGM()
                        Exit For
                    End If
                Next
            Case "PGM_EXECUTER"
                ' Runs the PGM entry at ActiveIndex, not necessarily the active MDI child.
                PGM.Item(PGM.ActiveIndex).DemarreExecution()
            Case "PGM_INTERROMPRE"
                ' Only raises the shared IsBreak flag; nothing is stopped in this handler.
                IsBreak = True
            Case "PGM_OUVRIRTABLE"
                DonC(DonC.ActiveIndex).OuvreDONNEES()
            Case "PGM_ANNULER"
                PGM.Item(PGM.ActiveIndex).RT.Undo()
            Case "PGM_REFAIRE"
                PGM.Item(PGM.ActiveIndex).RT.Redo()
            Case "PGM_COUPER"
                PGM.Item(PGM.ActiveIndex).RT.Cut()
            Case "PGM_COPIER"
                PGM.Item(PGM.ActiveIndex).RT.Copy()
            Case "PGM_COLLER"
                PGM.Item(PGM.ActiveIndex).RT.Paste()
            Case "PGM_COLORIER"
                PGM.Item(PGM.ActiveIndex).RecolorierTout()
            Case "PGM_OPTIONS"
                Maman.OuvreOPTIONS()
            Case "PGM_ABBREVIATIONS"
                Dim fAbb As New Abbrev
                fAbb.ShowDialog()
            Case "PGM_MACROS"
                Dim fMac As New MacrosEditeur
                fMac.ShowDialog()
            ' After toggling, Selected mirrors the new IsActive value, and the image name and
            ' tooltip key switch between two pairs so the button shows the current state.
            Case "PGM_ACTIVER"
                PGM.Item(PGM.ActiveIndex).ActiverDesactiverColorisation()
                CType(sb_tbar, MyToolStripButton).Selected = PGM.Item(PGM.ActiveIndex).IsActive
                If PGM.Item(PGM.ActiveIndex).IsActive Then
                    CType(CType(sender, MyToolStripButton), MyToolStripButton).ImageString = "Valider"
                    sb_tbar.ToolTipText = LANGTOOLTIPS.GetStringByNumber("PGM_ACTIVER2")
                Else
                    CType(CType(sender, MyToolStripButton), MyToolStripButton).ImageString = "ValiderVert"
                    sb_tbar.ToolTipText = LANGTOOLTIPS.GetStringByNumber("PGM_ACTIVER")
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Fills the parent's ToolbarPGM panel with four toolbars and keeps the panel in the shared
    ''' mFLOW. Each call appends four more toolbars and wires handlers again, so it runs once per
    ''' parent. Layout is suspended on both the parent and the panel while the toolbars are added,
    ''' and it is resumed without forcing a layout pass.
    ''' </summary>
    Public Shared Sub LoadFlow(ByVal Maman As MyParent)
        mFLOW = Maman.ToolbarPGM
        Maman.SuspendLayout()
        mFLOW.SuspendLayout()
        ' The panel starts 34 pixels high, and GrowOnly lets it get taller but never shorter as
        ' the toolbars are added.
        mFLOW.Height = 34
        mFLOW.AutoSizeMode = AutoSizeMode.GrowOnly
        Dim l_list As List(Of String)
        l_list = New List(Of String)
        ' Every list is handed to MyToolStrip.GetToolBar with the "PGM_" prefix. The editing,
        ' execution and tools lists begin with an "L_" entry, and the file list does not.
        l_list.Add("TB_NOUVEAU")
        l_list.Add("TB_OUVRIR")
        l_list.Add("TB_SAUVER")
        l_list.Add("PGM_IMPRIMER")
        l_list.Add("PGM_OUVRIRTABLE")
        Dim l_editer As List(Of String)
        l_editer = New List(Of String)
        l_editer.Add("L_Edition")
        l_editer.Add("PGM_ANNULER")
        l_editer.Add("PGM_REFAIRE")
        l_editer.Add("PGM_COUPER")
        l_editer.Add("PGM_COPIER")
        l_editer.Add("PGM_COLLER")
        l_editer.Add("PGM_OPTIONS")
        l_editer.Add("TB_COLORIER")
        l_editer.Add("TK_ACTIVER")
        Dim l_executer As List(Of String)
        l_executer = New List(Of String)
        l_executer.Add("L_Exécution")
        l_executer.Add("TB_EXECUTER")
        l_executer.Add("TB_INTERROMPRE")
        Dim l_outils As List(Of String)
        l_outils = New List(Of String)
        l_outils.Add("L_Outils")
        l_outils.Add("TB_ABBREVIATIONS")
        l_outils.Add("TB_MACROS")

        mFLOW.Controls.Add(MyToolStrip.GetToolBar("Ouvrir", l_list, "PGM_"))
        mFLOW.Controls.Add(MyToolStrip.GetToolBar("Edition", l_editer, "PGM_"))
        mFLOW.Controls.Add(MyToolStrip.GetToolBar("Execution", l_executer, "PGM_"))
        mFLOW.Controls.Add(MyToolStrip.GetToolBar("Outils", l_outils, "PGM_"))
        ' Every control in the panel is cast to ToolStrip, so adding any other control type would
        ' make this loop throw InvalidCastException.
        For Each tb As System.Windows.Forms.ToolStrip In mFLOW.Controls
            tb.Dock = DockStyle.None
            tb.ShowItemToolTips = True
            tb.AutoSize = True
            tb.GripStyle = ToolStripGripStyle.Visible
            tb.GripMargin = New Padding(2)
            For Each i As ToolStripItem In tb.Items
                ' Only MyToolStripButton items get TBAR_PGM, which is why its cast to
                ' MyToolStripButton in the toggle case holds.
                If TypeOf (i) Is MyToolStripButton Then
                    AddHandler i.Click, AddressOf TBAR_PGM
                End If
            Next
        Next
        mFLOW.ResumeLayout(False)
        Maman.ResumeLayout(False)
    End Sub
    ''' <summary>
    ''' IsInLoad brackets the load work. The selection is recolored and the font is captured before
    ''' the loading circle is turned off and the base async load runs.
    ''' </summary>
    Private Sub PgmEdit_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.IsInLoad = True
        Me.RT.RecolorierSelection()
        mFont = Selrazo.Config.Déclarations.CONFIG.EDITEUR.Font
        Me.IsLoadingCircle = False
        MyBase.OnLoadAsync(e)
        Me.IsInLoad = False
    End Sub

    ''' <summary>
    ''' Replaces the parent's menu bar with four localized top-level menus and gives RT a context
    ''' menu. The click handlers choose actions by item index, and separators take up indexes too,
    ''' so inserting or moving an item shifts every later case in MenuFichier_Click,
    ''' MenuEdition_Click, MenuOutil_Click and Assistant_Click.
    ''' </summary>
    Friend Sub CreeMenu()
        Maman.SuspendLayout()
        Maman.ClearParentMenu()
        Maman.MenuStrip1.SuspendLayout()
        'Traduction Menu Principal
        Maman.MenuStrip1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1"), Nothing, Keys.None))
        Maman.MenuStrip1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2"), Nothing, Keys.None))
        Maman.MenuStrip1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.3"), Nothing, Keys.None))
        Maman.MenuStrip1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.4"), Nothing, Keys.None))
        Dim EvClick As EventHandler = AddressOf MenuFichier_Click
        Dim EvClickEdit As EventHandler = AddressOf MenuEdition_Click
        Dim EvClickOutil As EventHandler = AddressOf MenuOutil_Click
        Dim EvClickAide As EventHandler = AddressOf Assistant_Click
        ' File menu positions run 0 to 3, a separator at 4, 5 to 7, a separator at 8, then 9 and
        ' 10, which are exactly the cases MenuFichier_Click handles.
        With CType(Maman.MenuStrip1.Items(0), ToolStripMenuItem)
            'Traduction Menu Fichier
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.1"), EvClick, Keys.Control Or Keys.N))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.2"), EvClick, Keys.Control Or Keys.O))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.3"), EvClick, Keys.Control Or Keys.S))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.4"), EvClick, Keys.None))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.5"), EvClick, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.6"), EvClick, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.7"), EvClick, Keys.Control Or Keys.P))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.8"), EvClick, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.1.9"), EvClick, Keys.None))
        End With
        ' Edition positions are 0 and 1, a separator at 2, 3 to 6, a separator at 7, then 8 to 10.
        ' The coloring toggle at index 10 is the item ActiverDesactiverColorisation relabels.
        With CType(Maman.MenuStrip1.Items(1), ToolStripMenuItem)
            'Traduction Menu Edition
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.1"), EvClickEdit, Keys.Control Or Keys.U))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.2"), EvClickEdit, Keys.Control Or Keys.R))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.3"), EvClickEdit, Keys.Control Or Keys.X))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.4"), EvClickEdit, Keys.Control Or Keys.C))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.5"), EvClickEdit, Keys.Control Or Keys.V))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.6"), EvClickEdit, Keys.None))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.7"), EvClickEdit, Keys.Control Or Keys.Shift Or Keys.P))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.8"), EvClickEdit, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.9"), EvClickEdit, Keys.None))
        End With
        'Traduction Menu Outil
        With CType(Maman.MenuStrip1.Items(2), ToolStripMenuItem)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.3.1"), EvClickOutil, Keys.F8))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.3.2"), EvClickOutil, Keys.None))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.3.3"), EvClickOutil, Keys.F10))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.3.4"), EvClickOutil, Keys.None))
        End With
        With CType(Maman.MenuStrip1.Items(3), ToolStripMenuItem)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.4.1"), EvClickAide, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.4.2"), EvClickAide, Keys.None))
            .DropDownItems.Add(New ToolStripSeparator)
            'Aide
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.4.3"), EvClickAide, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.4.4"), EvClickAide, Keys.None))
        End With
        Maman.AddParentMenu()
        Maman.MenuStrip1.ResumeLayout(False)
        Maman.MenuStrip1.PerformLayout()
        Maman.ResumeLayout(False)
        ' Invalidate(True) repaints the parent together with its child controls after the menu
        ' rebuild.
        Maman.Invalidate(True)
        ' The context menu repeats the first ten Edition positions without the toggle, so the same
        ' MenuEdition_Click indexes 0 to 9 work for both menus. For example, the last entry sits
        ' at index 9 and runs RecolorierSelection.
        Dim ItemEdit As New ContextMenuStrip
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.1"), EvClickEdit, Keys.Control Or Keys.U))
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.2"), EvClickEdit, Keys.Control Or Keys.R))
        ItemEdit.Items.Add(New ToolStripSeparator)
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.3"), EvClickEdit, Keys.Control Or Keys.X))
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.4"), EvClickEdit, Keys.Control Or Keys.C))
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.5"), EvClickEdit, Keys.Control Or Keys.V))
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.6"), EvClickEdit, Keys.None))
        ItemEdit.Items.Add(New ToolStripSeparator)
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.7"), EvClickEdit, Keys.Control Or Keys.Shift Or Keys.P))
        ItemEdit.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PGM.2.8"), EvClickEdit, Keys.None))
        Me.RT.ContextMenuStrip = ItemEdit
    End Sub

    ''' <summary>
    ''' Removes the PGM entry at ActiveIndex rather than this instance, so the closing window must
    ''' be the active entry.
    ''' </summary>
    Private Sub PgmEdit_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        PGM.Remove(PGM.ActiveIndex)
        Maman.ToolStripFenetre.RemoveButton(Me)
    End Sub
    Friend IsMis As Boolean = False

    ''' <summary>
    ''' The submit event runs the program the same way as the toolbar and F8 do.
    ''' </summary>
    Private Sub RT_Submit() Handles RT.submit
        Me.DemarreExecution()
    End Sub
    Private Shared mFLOW As FlowLayoutPanel

    ''' <summary>
    ''' Each activation records this window as PGM.SelectPgm.
    ''' </summary>
    Private Sub PgmEdit_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        PGM.SelectPgm = Me
    End Sub

    ''' <summary>
    ''' Finds the clicked item's index within its own drop-down. The separators at 4 and 8 raise no
    ''' clicks, and index 10 disposes the whole parent window rather than closing this editor. For
    ''' example, the fourth item has index 3 and opens Save As.
    ''' </summary>
    Private Sub MenuFichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mni As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim index As Integer = mni.GetCurrentParent.Items.IndexOf(mni)
        Select Case index
            Case 0
                Me.NouveauPGMEditor()
            Case 1
                Me.OuvrePGM()
            Case 2
                Me.EnregistrerUnPGM()
            Case 3
                Me.EnregistrerUnPGMSous()
            Case 5
                Me.ConfigImprimerPGM()
            Case 6
                Me.ApercuImprimerPGM()
            Case 7
                Me.ImprimerPGM()
            Case 9
                Me.Close()
            Case 10
                Maman.Dispose()
        End Select
    End Sub
    ''' <summary>
    ''' Serves both the Edition menu and the context menu because their item positions match.
    ''' Indexes 2 and 7 are separators.
    ''' </summary>
    Private Sub MenuEdition_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mni As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim index As Integer = mni.GetCurrentParent.Items.IndexOf(mni)
        Select Case index
            Case 0
                Me.RT.Undo()
            Case 1
                Me.RT.Redo()
            Case 3
                Me.RT.Cut()
            Case 4
                Me.RT.Copy()
            Case 5
                Me.RT.Paste()
            Case 6
                Me.EffacerTout()
            Case 8
                Me.RecolorierTout()
            Case 9
                Me.RecolorierSelection()
            Case 10
                Me.ActiverDesactiverColorisation()
        End Select
    End Sub

    ''' <summary>
    ''' Index 2 is a separator, so it has no case.
    ''' </summary>
    Private Sub MenuOutil_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mni As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim index As Integer = mni.GetCurrentParent.Items.IndexOf(mni)
        Select Case index
            Case 0
                Me.DemarreExecution()
            Case 1
                IsBreak = True
            Case 3
                Maman.OuvreOPTIONS()
            Case 4
                Me.RT.ShowObjets()
        End Select
    End Sub

    ''' <summary>
    ''' The editor's fourth menu, as in the database window: abbreviations at position 0, macros at
    ''' position 1.
    ''' </summary>
    Private Sub Assistant_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Select Case Menu.GetCurrentParent.Items.IndexOf(Menu)
            Case 0
                Dim Ab As New Abbrev
                Ab.ShowDialog()
            Case 1
                Dim Mac As New MacrosEditeur
                Mac.ShowDialog()
        End Select
    End Sub

    Private Sub Executer()
        DemarreExecution()
    End Sub
    ''' <summary>
    ''' Closes the wait screen only when IsWaitingDemarre is set and the screen's owner is Modeles
    ''' or Projet; otherwise nothing happens.
    ''' </summary>
    Private Sub Interrompre()
        If IsWaitingDemarre And PleaseWait.mParentTraitement = MyWaitingDialog.ParentTraitement.Modeles Then
            PleaseWait.CloseWaitScreen(MyWaitingDialog.ParentTraitement.Modeles)
        ElseIf IsWaitingDemarre And PleaseWait.mParentTraitement = MyWaitingDialog.ParentTraitement.Projet Then
            PleaseWait.CloseWaitScreen(MyWaitingDialog.ParentTraitement.Projet)
        End If

    End Sub
#Region "Recolorier"

    ''' <summary>
    ''' Forces coloring on for the duration of the recolor and then restores the previous flag. For
    ''' example, if coloring is off, IsAct is False, the flag goes True for ReColorieTout, and it
    ''' returns to False afterwards.
    ''' </summary>
    Public Sub RecolorierTout()
        Dim IsAct As Boolean = RT.mClasseEditeur.IsActive
        RT.mClasseEditeur.IsActive = True
        RT.ReColorieTout()
        RT.mClasseEditeur.IsActive = IsAct
    End Sub

    ''' <summary>
    ''' Same save, force and restore sequence as RecolorierTout, but limited to RT's selection.
    ''' </summary>
    Private Sub RecolorierSelection()
        Dim IsAct As Boolean = RT.mClasseEditeur.IsActive
        RT.mClasseEditeur.IsActive = True
        RT.RecolorierSelection()
        RT.mClasseEditeur.IsActive = IsAct
    End Sub

    Public ReadOnly Property IsActive() As Boolean
        Get
            Return RT.mClasseEditeur.IsActive
        End Get
    End Property

    ''' <summary>
    ''' After toggling, relabels the item at index 10 of the menu found under the key "EDITION",
    ''' choosing "PGM.2.9.2" while coloring is active and "PGM.2.9" otherwise.
    ''' </summary>
    Public Sub ActiverDesactiverColorisation()
        RT.ActiverDesactiverColorisation()
        With CType(Maman.MenuStrip1.Items("EDITION"), ToolStripMenuItem)
            If RT.mClasseEditeur.IsActive Then
                .DropDownItems(10).Text = NEWLANG.GetStringByNumber("PGM.2.9.2")
            Else
                .DropDownItems(10).Text = NEWLANG.GetStringByNumber("PGM.2.9")
            End If
        End With
    End Sub

#End Region

    ''' <summary>
    ''' Resets the title to a fixed, non-localized string with no asterisk. Clearing both names
    ''' makes the next EnregistrerUnPGM test the path "\", which is not an existing file, so the
    ''' save goes through Save As.
    ''' </summary>
    Private Sub EffacerTout()
        RT.EffacerTout()
        Me.Text = "PROGRAM~[Sans Nom]"
        mFile = ""
        mPath = ""
    End Sub

    ''' <summary>
    ''' LockPGM and UnLockPGM must be called in pairs around the base async indication.
    ''' </summary>
    Public Sub LockPGM()
        BeginAsyncIndication()
    End Sub
    Public Sub UnLockPGM()
        EndAsyncIndication()
    End Sub
    ''' <summary>
    ''' True between onDemarreProgramme and onFinProgramme, so repeated start or finish calls do
    ''' nothing.
    ''' </summary>
    Private IsDemarre As Boolean = False
    ''' <summary>
    ''' Only RT's selected text becomes TextPRG.Prog, so an empty selection compiles an empty
    ''' program. The FinProgramme handler is attached just for the Compile call, so a finish raised
    ''' during Compile reaches this window, and removing it afterwards stops later finishes from
    ''' reaching this window.
    ''' </summary>
    Public Sub DemarreExecution()
        Me.onDemarreProgramme()
        TextPRG.Prog = Me.RT.SelectedText
        AddHandler TextPRG.FinProgramme, AddressOf Me.onFinProgramme
        Me.RT.Cursor = Cursors.WaitCursor
        TextPRG.Compile()
        Me.RT.Cursor = Cursors.Default
        RemoveHandler TextPRG.FinProgramme, AddressOf Me.onFinProgramme
    End Sub
    Public Sub onDemarreProgramme()
        If Not IsDemarre Then
            IsDemarre = True
            Me.IsLoadingCircle = False
            Me.BeginAsyncIndication()
            ' A new wait screen is shown only if none is already waiting. DoEvents lets it paint
            ' before Compile holds the UI thread.
            If Not IsWaitingDemarre Then
                PleaseWait.ShowWaitScreen("Un traitement est en cours, patientez ...", MyWaitingDialog.ParentTraitement.Modeles, Maman)
                System.Windows.Forms.Application.DoEvents()
            End If

            ' When CC is non-empty, only its first element is notified.
            If CC.Count > 0 Then
                CC(0).CartesControl1_DemarreDessin()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Undoes what onDemarreProgramme set up, but closes the wait screen only when it belongs to
    ''' Modeles. The two log lines are written on every call, even when no run was in progress.
    ''' </summary>
    Public Sub onFinProgramme()
        If IsDemarre Then
            IsDemarre = False
            If IsWaitingDemarre And PleaseWait.mParentTraitement = MyWaitingDialog.ParentTraitement.Modeles Then
                PleaseWait.CloseWaitScreen(MyWaitingDialog.ParentTraitement.Modeles)
            End If
            If CC.Count > 0 Then
                CC(0).CartesControl1_FinProgress()
            End If
            Me.EndAsyncIndication()
        End If
        InfoLog("")
        InfoLog("NOTE:" & Chr(9) & "Fin de l'exécution")
    End Sub

    ''' <summary>
    ''' Copies the folder and file name back from RT after loading, retitles the window without the
    ''' asterisk, and raises TextChanged explicitly before bringing the window forward.
    ''' </summary>
    Public Sub OuvrePGM(ByVal Path As String)
        RT.OuvrePGM(Path)
        mPath = RT.Path
        mFile = RT.File
        Me.GestionDuBouton()
        MyBase.OnTextChanged(New EventArgs)
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Both branches set the title to mFile, so the result does not depend on PathExist. Dropping
    ''' the trailing asterisk is what clears the unsaved mark that EnregistreModifs checks.
    ''' </summary>
    Private Sub GestionDuBouton()
        If Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.PathExist(mPath) Then
            Me.Text = mFile
        Else
            Me.Text = mFile
        End If
    End Sub
    ''' <summary>
    ''' Starts in the "PGM" library folder with the localized "Filtre.10" filter. Cancelling leaves
    ''' the document unchanged.
    ''' </summary>
    Public Sub OuvrePGM()
        Dim OpenDialog As New Selrazo.Windows.Forms.Librairies.OpenFile
        OpenDialog.InitialDirectory = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Item("PGM")
        OpenDialog.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.10")
        If OpenDialog.ShowDialog = DialogResult.OK Then
            OuvrePGM(OpenDialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Opens an extra editor window. The constructor has already rebuilt the menus, and the entry
    ''' at Count - 1 is the window just added to PGM.
    ''' </summary>
    Public Sub NouveauPGMEditor()
        Dim fPGM As New PgmEdit
        PGM.Add(fPGM)
        PGM.Item(PGM.Count - 1).MdiParent = Maman
        PGM.Item(PGM.Count - 1).Show()
    End Sub

    ''' <summary>
    ''' Saves directly only when the joined path names an existing file. For example, folder Progs
    ''' and file a.txt give "Progs\a.txt"; otherwise Save As is offered.
    ''' </summary>
    Public Sub EnregistrerUnPGM()
        If IO.File.Exists(mPath & "\" & mFile) Then
            RT.SaveFile(mPath & "\" & mFile)
            Me.GestionDuBouton()
        Else
            EnregistrerUnPGMSous()
        End If
    End Sub

    ''' <summary>
    ''' After saving, the folder and file name are re-read from RT, and the retitle removes the
    ''' asterisk. Cancelling leaves both the names and the asterisk as they were.
    ''' </summary>
    Public Sub EnregistrerUnPGMSous()
        Dim Savefiletext As New Selrazo.Windows.Forms.Librairies.SaveFile
        Savefiletext.InitialDirectory = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Item("PGM")
        Savefiletext.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.10")
        If Savefiletext.ShowDialog = DialogResult.OK Then
            RT.SaveFile(Savefiletext.FileName)
            mPath = RT.Path
            mFile = RT.File
            Me.GestionDuBouton()
        End If
    End Sub


    Public Sub ApercuImprimerPGM()
        RT.ApercuImprimerPGM()
    End Sub
    Public Sub ImprimerPGM()
        RT.ImprimerPGM()
    End Sub

    Public Sub ConfigImprimerPGM()
        RT.ConfigImprimerPGM()
    End Sub

    ''' <summary>
    ''' A right-button release shows RT's context menu at the mouse position, given in RT's own
    ''' coordinates.
    ''' </summary>
    Private Sub MyMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RT.MyMouseUp
        If e.Button = MouseButtons.Right Then
            Me.RT.ContextMenuStrip.Show(RT, New System.Drawing.Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' The asterisk is appended at most once, however many edits follow.
    ''' </summary>
    Private Sub RT_MyTextChanged() Handles RT.MyTextChanged
        If Not Me.Text.EndsWith("*") Then
            Me.Text = Me.Text & "*"
        End If
    End Sub

    ''' <summary>
    ''' Answering Cancel to the prompt closes without saving. Cancelling Save As cancels the close,
    ''' so the unsaved changes are kept.
    ''' </summary>
    Private Sub PgmEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        EnregistreModifs(e)
    End Sub
    ''' <summary>
    ''' Prompts only when the title carries the asterisk. After EnregistrerUnPGM, the close is
    ''' cancelled exactly when the asterisk is still there, which happens when Save As was
    ''' dismissed.
    ''' </summary>
    Private Sub EnregistreModifs(ByVal e As System.ComponentModel.CancelEventArgs)
        If Me.Text.EndsWith("*") Then
            If Selrazo.Config.Déclarations.LANGMESSAGES.GetOkCancel("Mother.4", "FICHIER", mPath & "\" & mFile) = DialogResult.OK Then
                EnregistrerUnPGM()
                e.Cancel = Me.Text.EndsWith("*")
            End If
        End If
    End Sub

    ''' <summary>
    ''' The getter always returns "Mat", and the setter discards any value assigned.
    ''' </summary>
    Public Property [ImageString]() As String Implements Selrazo.Windows.Forms.IMyForm.ImageString
        Get
            Return "Mat"
        End Get
        Set(value As String)
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the window title, so setting Texte also changes the unsaved-changes marker.
    ''' </summary>
    Public Property Texte() As String Implements Selrazo.Windows.Forms.IMyForm.Texte
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    Public ReadOnly Property TypeFenetre() As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre Implements Selrazo.Windows.Forms.IMyForm.TypeFenetre
        Get
            Return Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre.PGM
        End Get
    End Property
End Class
