' Runs a project window inside the MDI parent: each MyProjet wraps MyOrganControl1 and routes
' toolbar buttons, menu items and form events to it. LoadFlow builds one toolbar in the parent's
' ToolbarPROJET panel. Its Shared handler TBAR_PROJ sends each click to whichever MyProjet in
' ProjetC is the active MDI child. On Load each window rebuilds the parent's menu bar, whose click
' handlers dispatch by item position. Opening or saving splits the chosen file into mPath and
' mFile, which Enregistrer reuses to save without a dialog, and Executer passes the control's
' syntax text to TextPRG.Compile.
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.ToolStrip
Imports Selrazo.Stat
Imports Selrazo.Config
Imports Selrazo.Editeur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms.Librairies
Imports System.IO
Imports Selrazo.Langage

Namespace Formes

    ''' <summary>
    ''' Several instances can be open at once, and each is kept in ProjetC; the Shared toolbar
    ''' handler relies on that collection to find the window a click is meant for.
    ''' </summary>
    Public Class MyProjet : Inherits MyForme

        ''' <summary>
        ''' Folder of the last opened or saved file. It stays Nothing until PathEtFile first runs,
        ''' which makes Enregistrer fall back to the save dialog.
        ''' </summary>
        Private mPath As String
        ''' <summary>
        ''' File-name part of the same path; only PathEtFile sets it, together with mPath.
        ''' </summary>
        Private mFile As String

        ''' <summary>
        ''' Shared by all project windows: LoadFlow stores the parent's ToolbarPROJET panel here, so
        ''' a single toolbar serves every instance.
        ''' </summary>
        Private Shared mFLOW As FlowLayoutPanel

        Public Sub New()

            ' Cet appel est requis par le concepteur.
            InitializeComponent()

            ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().

        End Sub

        ''' <summary>
        ''' Shared because the one toolbar serves every project window, so the target instance has
        ''' to be looked up at click time rather than bound when the handler is attached.
        ''' </summary>
        Public Shared Sub TBAR_PROJ(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim iButton As ToolStripItem = DirectCast(sender, ToolStripItem)

            ' A button whose Tag is Nothing would throw here. The Case strings must match the
            ' names LoadFlow passes to AddBoutonBand, which LoadFlow also reads back through Tag
            ' for tooltips.
            Select Case iButton.Tag.ToString

                Case "PROJ_OPEN"
                    ' Each branch scans ProjetC for the instance that is the parent's active MDI
                    ' child and stops at the first match. When the active child is not a project
                    ' window, or no child is active, the click does nothing.
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.OuvrePROJET()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_NEW"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.Nouveau()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_SAVE"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.Enregistrer()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_PRINT"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.MyOrganControl1.ImprimerPORJET()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_CODE"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.MyOrganControl1.VisualiserSyntaxe()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_VALIDE"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.MyOrganControl1.Valider()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_SUBMIT"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.Executer()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_ICONES"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.SetTailleIcones()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_POLICE"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.SetPolice()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_GRILLE"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.MyOrganControl1.SetGrille()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_PARAMS"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.MyOrganControl1.SetParametres()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_ZOOMPLUS"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.MyOrganControl1.ZoomPlus()
                            Exit Sub
                        End If
                    Next
                Case "PROJ_ZOOMMOINS"
                    For Each io As MyProjet In ProjetC
                        If Champs.Maman.ActiveMdiChild Is io Then
                            io.MyOrganControl1.ZoomMoins()
                            Exit Sub
                        End If
                    Next

            End Select

        End Sub

        Public Shared Sub LoadFlow(ByVal Maman As MyParent)

            mFLOW = Maman.ToolbarPROJET


            'Btn
            Dim kstrip As New System.Windows.Forms.ToolStrip
            kstrip.Name = "mStrip"
            ' Layout is suspended on the parent, the panel and the new strip before items are
            ' added, and resumed in reverse order at the end, so adding items does not trigger a
            ' layout pass for each one. ResumeLayout(False) then lifts the suspension without
            ' forcing an immediate layout.
            Maman.SuspendLayout()
            mFLOW.SuspendLayout()
            mFLOW.Height = 32
            kstrip.SuspendLayout()


            ' The order of this list is the order of the buttons on the strip.
            Dim Bt As New List(Of String) From {"PROJ_OPEN",
                                              "PROJ_NEW",
                                              "PROJ_SAVE",
                                              "PROJ_PRINT",
                                              "PROJ_CODE",
                                              "PROJ_VALIDE",
                                              "PROJ_SUBMIT",
                                              "PROJ_ICONES",
                                              "PROJ_POLICE",
                                              "PROJ_GRILLE",
                                              "PROJ_PARAMS",
                                              "PROJ_ZOOMPLUS",
                                              "PROJ_ZOOMMOINS"}
            For i As Integer = 0 To Bt.Count - 1
                ' Every entry here starts with PROJ_ and takes the first branch. An empty string
                ' would add a separator, a CK_ name would become a PGM_ check button, and an L_
                ' name would become a 60-wide label showing the text after the prefix.
                If Bt(i).StartsWith("PROJ_") Then
                    MyToolStrip.AddBoutonBand(kstrip, Bt(i))
                ElseIf Bt(i) = "" Then
                    MyToolStrip.AddSeparateur(kstrip)
                ElseIf Bt(i).StartsWith("CK_") Then
                    MyToolStrip.AddBoutonBand(kstrip, Bt(i).Replace("CK_", "PGM_"), ButtonType.Check)
                ElseIf Bt(i).StartsWith("L_") Then
                    MyToolStrip.AddLabel(kstrip, Bt(i).Substring(2), 60)
                End If
            Next


            mFLOW.Controls.Add(kstrip)

            ' Walks every strip in the panel, not just kstrip. Each control must be a ToolStrip or
            ' the For Each cast throws, and a strip already present would get TBAR_PROJ attached a
            ' second time, so one click would run it twice.
            For Each odynatrip As System.Windows.Forms.ToolStrip In mFLOW.Controls
                odynatrip.Dock = DockStyle.None
                odynatrip.ShowItemToolTips = True
                odynatrip.AutoSize = True
                odynatrip.GripStyle = ToolStripGripStyle.Visible
                odynatrip.GripMargin = New Padding(2)
                For Each oitem As ToolStripItem In odynatrip.Items
                    ' Only MyToolStripButton items are wired to the handler; other item types are
                    ' left alone.
                    If TypeOf (oitem) Is MyToolStripButton Then
                        AddHandler oitem.Click, AddressOf TBAR_PROJ
                        Dim iButtonAsker As MyLangueItem

                        ' The button's Tag is the lookup key. When the tooltip table has no entry
                        ' for it, the button gets neither tooltip text nor an ImageString from
                        ' this table.
                        iButtonAsker = LANGTOOLTIPS.GetItemByNumber(CStr(oitem.Tag))
                        If iButtonAsker IsNot Nothing Then
                            oitem.ToolTipText = iButtonAsker.ToString
                            DirectCast(oitem, MyToolStripButton).ImageString = iButtonAsker.ImageString
                        End If
                    End If
                Next
            Next

            kstrip.ResumeLayout(False)
            mFLOW.ResumeLayout(False)

            Maman.ResumeLayout(False)

        End Sub

        Private Sub Projet_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' Placeholder title until a file is opened or saved.
            Me.Text = "PROJET~[Sans Nom]"
            ' Registers the window in the parent's window strip only when a parent form is set.
            If Champs.Maman IsNot Nothing Then Champs.Maman.ToolStripFenetre.AddButton(Me)
            CreeMenu()
        End Sub

        ''' <summary>
        ''' Replaces the parent's menu bar with this window's two menus: ClearParentMenu runs first,
        ''' then the project menus are added, then AddParentMenu is called. Load calls this, so
        ''' every new project window rebuilds the bar.
        ''' </summary>
        Friend Sub CreeMenu()
            Champs.Maman.SuspendLayout()
            Champs.Maman.MenuStrip1.SuspendLayout()
            Champs.Maman.ClearParentMenu()

            Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("PROJET.1")))
            Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("PROJET.2")))

            ' Items(0) and Items(1) are taken to be the two menus just added, which holds only if
            ' the strip is empty after ClearParentMenu.
            Dim MenuStonFile As ToolStripMenuItem = CType(Champs.Maman.MenuStrip1.Items(0), ToolStripMenuItem)
            Dim MenuStonOutil As ToolStripMenuItem = CType(Champs.Maman.MenuStrip1.Items(1), ToolStripMenuItem)

            ' MenuFichier_Click switches on each item's position in this list: 0 to 3, a separator
            ' at 4, then 5 to 7, a separator at 8, then 9 and 10. Inserting an item shifts every
            ' later case.
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.1"), New EventHandler(AddressOf MenuFichier_Click), Keys.Control + Keys.O))
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.2"), New EventHandler(AddressOf MenuFichier_Click), Keys.Control + Keys.N))
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.3"), New EventHandler(AddressOf MenuFichier_Click), Keys.Control + Keys.S))
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.4"), New EventHandler(AddressOf MenuFichier_Click), Keys.None))
            MenuStonFile.DropDownItems.Add(New ToolStripSeparator)
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.5"), New EventHandler(AddressOf MenuFichier_Click), Keys.None))
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.6"), New EventHandler(AddressOf MenuFichier_Click), Keys.None))
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.7"), New EventHandler(AddressOf MenuFichier_Click), Keys.Control + Keys.P))
            MenuStonFile.DropDownItems.Add(New ToolStripSeparator)
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.8"), New EventHandler(AddressOf MenuFichier_Click), Keys.None))
            MenuStonFile.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.1.9"), New EventHandler(AddressOf MenuFichier_Click), Keys.None))

            ' MenuOutil_Click uses the same positional scheme: 0 to 2, a separator at 3, then 4 to
            ' 6, a separator at 7, then 8 and 9.
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.1"), New EventHandler(AddressOf MenuOutil_Click), Keys.F8))
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.2"), New EventHandler(AddressOf MenuOutil_Click), Keys.F9))
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.3"), New EventHandler(AddressOf MenuOutil_Click), Keys.F10))

            MenuStonOutil.DropDownItems.Add(New ToolStripSeparator)
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.4"), New EventHandler(AddressOf MenuOutil_Click), Keys.None))
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.5"), New EventHandler(AddressOf MenuOutil_Click), Keys.None))
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.6"), New EventHandler(AddressOf MenuOutil_Click), Keys.None))

            MenuStonOutil.DropDownItems.Add(New ToolStripSeparator)
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.7"), New EventHandler(AddressOf MenuOutil_Click), Keys.None))
            MenuStonOutil.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("PROJET.2.8"), New EventHandler(AddressOf MenuOutil_Click), Keys.None))

            ' Index 9 is the PROJET.2.8 item added above. Its sub-items take positions 0 to 7 in
            ' this order, and MenuZoom_Click maps those positions to the percentages.
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("400 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("200 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("150 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("125 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("100 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("75 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("50 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))
            CType(MenuStonOutil.DropDownItems(9), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("25 %", New EventHandler(AddressOf MenuZoom_Click), Keys.None))

            Champs.Maman.AddParentMenu()
            Champs.Maman.MenuStrip1.ResumeLayout(False)
            Champs.Maman.MenuStrip1.PerformLayout()

            Champs.Maman.ResumeLayout(False)
        End Sub

        ''' <summary>
        ''' Dispatches on the clicked item's index within its own drop-down, so the cases follow the
        ''' layout built in CreeMenu. Indices 4 and 8 are separators and have no case.
        ''' </summary>
        Private Sub MenuFichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim iTSMI As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

            Select Case iTSMI.GetCurrentParent.Items.IndexOf(iTSMI)

                Case 0
                    Me.OuvrePROJET()
                Case 1
                    Nouveau()
                Case 2
                    Enregistrer()
                Case 3
                    EnregistrerSous()
                Case 5
                    Me.MyOrganControl1.ConfigImprimerPORJET()
                Case 6
                    Me.MyOrganControl1.ApercuImprimerPORJET()
                Case 7
                    Me.MyOrganControl1.ImprimerPORJET()
                Case 9
                    Me.Close()
                Case 10
                    ' Closes the whole parent form, not just this window.
                    Champs.Maman.Close()

            End Select
        End Sub

        ''' <summary>
        ''' Index 9 is the parent of the zoom sub-menu and has no case here; its children are
        ''' handled by MenuZoom_Click.
        ''' </summary>
        Private Sub MenuOutil_Click(ByVal sender As Object, ByVal e As System.EventArgs)

            Dim iTSMI As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

            Select Case iTSMI.GetCurrentParent.Items.IndexOf(iTSMI)

                Case 0
                    Executer()
                Case 1
                    Me.MyOrganControl1.Valider()
                Case 2
                    Me.MyOrganControl1.VisualiserSyntaxe()
                Case 4
                    SetTailleIcones()
                Case 5
                    SetPolice()
                Case 6
                    Me.MyOrganControl1.SetGrille()
                Case 8
                    Me.MyOrganControl1.SetParametres()

            End Select
        End Sub

        ''' <summary>
        ''' Each case passes the ratio of the chosen percentage to the current mZoom, not the
        ''' percentage itself. With mZoom at 200, choosing 50 % passes 50 / 200 = 0.25, and choosing
        ''' 400 % passes 2.
        ''' </summary>
        Private Sub MenuZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Dim iTSMI As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)

            Select Case iTSMI.GetCurrentParent.Items.IndexOf(iTSMI)

                Case 0
                    ' The / operator in VB always yields a Double, so with mZoom at 100 a choice
                    ' of 75 % passes 0.75 rather than an integer-truncated 0.
                    Me.MyOrganControl1.mOutils.Zoom(400 / Me.MyOrganControl1.mOutils.mZoom)
                Case 1
                    Me.MyOrganControl1.mOutils.Zoom(200 / Me.MyOrganControl1.mOutils.mZoom)
                Case 2
                    Me.MyOrganControl1.mOutils.Zoom(150 / Me.MyOrganControl1.mOutils.mZoom)
                Case 3
                    Me.MyOrganControl1.mOutils.Zoom(125 / Me.MyOrganControl1.mOutils.mZoom)
                Case 4
                    Me.MyOrganControl1.mOutils.Zoom(100 / Me.MyOrganControl1.mOutils.mZoom)
                Case 5
                    Me.MyOrganControl1.mOutils.Zoom(75 / Me.MyOrganControl1.mOutils.mZoom)
                Case 6
                    Me.MyOrganControl1.mOutils.Zoom(50 / Me.MyOrganControl1.mOutils.mZoom)
                Case 7
                    Me.MyOrganControl1.mOutils.Zoom(25 / Me.MyOrganControl1.mOutils.mZoom)
            End Select
        End Sub

        Friend Sub Executer()

            If Me.MyOrganControl1.HasSyntaxe Then
                Dim iss As String = Me.MyOrganControl1.GetSyntaxe
                ' An empty syntax string skips compiling without any message, unlike the
                ' HasSyntaxe False branch below.
                If iss <> "" Then
                    ' When CC holds no window, one is created first with
                    ' NouvelleFENETRECarte(True), so CC has an active entry to redraw after
                    ' compiling.
                    If CC.Count = 0 Then
                        Champs.Maman.NouvelleFENETRECarte(True)
                    End If

                    ' Silent is always False on this path, whereas the Compile event handler
                    ' passes on the flags it receives.
                    TextPRG.Compile(iss, False)

                    If CC.Count > 0 Then
                        If CC.Item(CC.ActiveIndex).CartesControl1.mCarte IsNot Nothing Then CC.Item(CC.ActiveIndex).CartesControl1.mCarte.ReDraw()
                    End If
                    ' Brings this project window back to the front, since a new window may have
                    ' been opened over it.
                    Me.BringToFront()
                End If
            Else
                ' GetMessage supplies the text explaining why HasSyntaxe returned False.
                MsgBox(Me.MyOrganControl1.GetMessage, MsgBoxStyle.Information, "Problème de conception")
            End If

        End Sub

        Friend Sub SetTailleIcones()
            Me.MyOrganControl1.SetTailleIcones()
        End Sub

        Friend Sub SetPolice()
            Me.MyOrganControl1.SetPolice()
        End Sub

        ''' <summary>
        ''' Opens a separate empty project window rather than clearing this one. Item(Count - 1) is
        ''' the instance just added, and it is made an MDI child of the parent before Show so it
        ''' opens inside the parent.
        ''' </summary>
        Public Sub Nouveau()
            Dim io As New MyProjet
            ProjetC.Add(io)
            ProjetC.Item(ProjetC.Count - 1).MdiParent = Champs.Maman
            ProjetC.Item(ProjetC.Count - 1).Show()
        End Sub

        ''' <summary>
        ''' The dialog is disposed whether or not a file was chosen; cancelling leaves this window
        ''' unchanged.
        ''' </summary>
        Public Sub OuvrePROJET()
            Dim iBox As Librairies.OpenFile = New Librairies.OpenFile
            iBox.Filter = LANGMESSAGES.GetStringByNumber("Filtre.9")
            If iBox.ShowDialog = DialogResult.OK Then OuvrePROJET(iBox.FileName)
            iBox.Dispose()
        End Sub

        ''' <summary>
        ''' Any exception from Ouvrir shows the Projet.1 warning and returns before PathEtFile. In
        ''' that case mPath, mFile and the title keep their previous values.
        ''' </summary>
        Public Sub OuvrePROJET(ByVal Path As String)
            Try
                Me.MyOrganControl1.Ouvrir(Path)
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement("Projet.1")
                Return
            End Try
            PathEtFile(Path)
            GestionDuBouton()
        End Sub

        ''' <summary>
        ''' Saves in place only when the stored path names an existing file. Before any open or
        ''' save, mPath and mFile are Nothing, so the test checks just "\", which is a directory and
        ''' not a file, and the Save As dialog appears instead. The same happens if the file has
        ''' been deleted since it was last saved.
        ''' </summary>
        Public Sub Enregistrer()
            If File.Exists(mPath & "\" & mFile) Then
                Me.MyOrganControl1.EnregistrerSous(mPath & "\" & mFile)
                GestionDuBouton()
            Else
                Me.EnregistrerSous()
            End If
        End Sub

        ''' <summary>
        ''' The file is written, and the stored path and title updated, only when the dialog returns
        ''' OK.
        ''' </summary>
        Public Sub EnregistrerSous()
            Dim iBox As Librairies.SaveFile = New Librairies.SaveFile
            iBox.Filter = LANGMESSAGES.GetStringByNumber("Filtre.9")
            If iBox.ShowDialog = DialogResult.OK Then
                Me.MyOrganControl1.EnregistrerSous(iBox.FileName)
                PathEtFile(iBox.FileName)
                GestionDuBouton()
            End If
        End Sub

        ''' <summary>
        ''' This splits the folder from the file name: "C:\proj\a.prj" gives mFile "a.prj" and mPath
        ''' "C:\proj".
        ''' </summary>
        Private Sub PathEtFile(ByVal Chemin As String)
            ' GetFileName and GetDirectoryName do the split. A bare name with no folder, such as
            ' "a.prj", leaves mPath as an empty string.
            mFile = IO.Path.GetFileName(Chemin)
            mPath = IO.Path.GetDirectoryName(Chemin)
            ' Both callers run GestionDuBouton right after this, and it replaces the title set
            ' here.
            Me.Text = LANGMESSAGES.GetStringByNumber("Projet.2") & "~[" & mFile & "]"
            If Me.MyOrganControl1.HasChanges Then Me.Text += " *"
        End Sub

        ''' <summary>
        ''' Whatever PathExist returns for mPath, the title becomes the bare file name, with " *"
        ''' appended when MyOrganControl1 reports unsaved changes.
        ''' </summary>
        Private Sub GestionDuBouton()
            If CONFIG.GENERAL.Libs.PathExist(mPath) Then
                Me.Text = mFile
            Else
                Me.Text = mFile
            End If
            If Me.MyOrganControl1.HasChanges Then Me.Text += " *"
        End Sub

        ''' <summary>
        ''' This keeps ProjetC.SelectProjet pointing at whichever project window was activated last,
        ''' and the tool palette adding its tools to that window's flowchart.
        ''' </summary>
        Private Sub MyProjet_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
            ProjetC.SelectProjet = Me
            Champs.Maman.OutilsProjetControl.SetOrganigrammeControl(Me.MyOrganControl1)
        End Sub

        Private Sub MyProjet_Deactivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Deactivate
        End Sub

        ''' <summary>
        ''' Removes the ProjetC entry at ActiveIndex and this window's button in the parent's
        ''' ToolStripFenetre.
        ''' </summary>
        Private Sub MyProjet_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
            ProjetC.Remove(ProjetC.ActiveIndex)
            Champs.Maman.ToolStripFenetre.RemoveButton(Me)
        End Sub

        ''' <summary>
        ''' Forwards the control's own compile requests with their Silent and Forced flags. Unlike
        ''' Executer, this path creates no window when CC is empty.
        ''' </summary>
        Private Sub MyOrganControl1_Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean) Handles MyOrganControl1.Compile
            TextPRG.Compile(Code, Silent, Forced)
        End Sub

        ''' <summary>
        ''' Redraws the active entry of CC, guarded against an empty collection and against mCarte
        ''' being Nothing.
        ''' </summary>
        Private Sub MyOrganControl1_Redraw() Handles MyOrganControl1.Redraw
            If CC.Count > 0 Then
                If CC.Item(CC.ActiveIndex).CartesControl1.mCarte IsNot Nothing Then CC.Item(CC.ActiveIndex).CartesControl1.mCarte.ReDraw()
            End If
        End Sub

        ''' <summary>
        ''' Always returns "Grille"; any value assigned is discarded.
        ''' </summary>
        Public Overrides Property ImageString As String
            Get
                Return "Grille"
            End Get
            Set(ByVal value As String)

            End Set
        End Property


        ''' <summary>
        ''' Reports this form's window kind as Projet.
        ''' </summary>
        Public Overrides ReadOnly Property TypeFenetre As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre
            Get
                Return Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre.Projet
            End Get
        End Property
    End Class
End Namespace
