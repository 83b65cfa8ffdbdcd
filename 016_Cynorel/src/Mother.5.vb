' Sets up and coordinates the main MDI window. Load registers a window message, lists the
' databases, applies the saved panel layout, builds the menu, opens the configured child windows
' and queues command-line arguments. Only then does it clear IsLoad and run the activation handler
' by hand. The activation handler resets toolbars, side panels and TabControl3 pages, then shows
' the set that fits the active child's type, with painting switched off through WM_SETREDRAW
' meanwhile. The CC, GPSC, PGM and BDD window collections, Graph.GR and the IsLoad and
' LockActivateChild flags are shared between these steps. The bottom-bar, close and import members
' serve the child windows.
#Region " Imports "
Imports SELRAZO.Config.Fonctions
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Utilities.Fonctions
Imports SELRAZO.Utilities.Déclarations
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Windows.Forms.Déclarations
Imports SELRAZO.Windows.Forms.Fonctions
Imports SELRAZO.Carte.Déclarations
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Parseur.Déclarations
Imports System.Text
Imports SELRAZO.Data.Database
Imports SELRAZO.Data.Declarations
Imports Cynorel.ONE_INSTANCE_APP

#End Region
Partial Public Class Mother
    Inherits Form

#Region " Code "

#Region " Chargement de la forme "

    Private Sub Maman_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' RegisterWindowMessage returns the same system-wide message number to every process that
        ' registers the same string, and the result is kept in _wmUserId.
        _wmUserId = MyStart.RegisterWindowMessage(New StringBuilder("WM_CYNOREL"))

        ' Each DataBases entry is cast with DirectCast, so an entry whose value is not a
        ' MyDatabase throws here and stops the load.
        For Each entry As DictionaryEntry In DataBases
            Dim DB As MyDatabase = DirectCast(entry.Value, MyDatabase)
            HGButton70.AddListeItem(DB.DatabaseName)
        Next

        'Rechargement des options
        RT.ReInitOptions()

        ' PanelDonnees is pinned here but hidden again a few lines below; after that only the map
        ' branch of the activation handler can show it.
        PanelDonnees.Epingle = True

        'Gestion des couleurs de fonds
        DC.IsFond = True

        'Configuration des volets
        PanelJournal.DimensionMax = CONFIG.GENERAL.JournalHeight
        ' Panel sizes, pin states and visibility come from CONFIG.GENERAL. Only PanelDonnees
        ' starts hidden whatever the settings say.
        PanelJournal.Epingle = CONFIG.GENERAL.IsJournalEpingle
        PanelExplo.DimensionMax = CONFIG.GENERAL.ExplorateurWidth
        PanelExplo.Epingle = CONFIG.GENERAL.IsExplorateurEpingle
        PanelDonnees.Visible = False
        PanelJournal.Visible = CONFIG.GENERAL.IsJournalVisible
        PanelExplo.Visible = CONFIG.GENERAL.IsExplorateurVisible

        'Création du menu
        CreeMenu()

        'Création des cartes si besoin
        If CONFIG.GENERAL.IsCarteVisible Then NouvelleFENETRECarte()

        'Création du graphique
        NouvelleFENETREGraphique()

        'Création de l'éditeur si besoin
        If CONFIG.GENERAL.IsPGMVisible Then NouvelleFENETREPGM()

        'Création des données si besoin
        If CONFIG.GENERAL.IsDonneesVisible Then NouvelleFENETREDonnees()

        'Traitement de la ligne de commande, s'il y a un fichier de carte par exemple
        LigneDeCommande()

        'Début : Besoin de redéfinir des intercontrôles après l'avoir créée !
        If CC.Count > 0 Then
            ' The activation handler returns at once while IsLoad is set, so the windows created
            ' above were never wired to the side controls. This block does it once. The Count
            ' check keeps CC(CC.ActiveIndex) from being read on an empty collection, and when no
            ' map exists the graph controls wait until a Graphique child is activated.
            CalquesControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)
            CC(CC.ActiveIndex).CartesControl1.AddCalqueControl(CalquesControl)
            ZoomControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)
            ProjectionsControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)
            ClipBoardControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)
            GraphToolControl.SetGraphControl(CType(Graph.GR, SELRAZO.Graph.Graphes.IGRControl))
            GraphCalqueControl.SetGraphControl(CType(Graph.GR, SELRAZO.Graph.Graphes.IGRControl))
        End If
        'Fin : Besoin de redéfinir des intercontrôles après l'avoir créée !

        InfoLog(LANG.GetString("Mother.Info1") & Now.ToLongDateString & " " & Now.ToLongTimeString)
        InfoLog("")

        ' From here on the activation handler and CreeMenu stop skipping their work, including the
        ' WM_SETREDRAW calls.
        IsLoad = False

        If CC.Count > 0 Then
            ' Raises the active map window above the graph, editor and data windows created after
            ' it.
            CType(CC(CC.ActiveIndex), Form).BringToFront()
        End If

        'Affichage de la fenetre Mother
        Visible = True
        Activate()

        'Vérification des mises à jour 
        If CONFIG.GENERAL.IsMessageMAJ Then
            MyStart.CheckForMiseAjour(False)
        End If

        ' and now, we can activate the first child window:
        Mother_MdiChildActivate(Nothing, Nothing)

    End Sub

    ''' <summary>
    ''' Clears the external argument list, queues every entry of GetCommandLineArgs, including
    ''' element 0, which .NET fills with the program path, and then lets TraiteLigneDeCommande
    ''' handle the queue. Clearing first stops a second call from queueing arguments twice.
    ''' </summary>
    Private Sub LigneDeCommande()
        Dim LigneCommande As String
        LigneCommande = Environment.CommandLine.ToString
        ArrayCommandLineExterne.Clear()
        Dim i As Integer
        For i = 0 To Environment.GetCommandLineArgs.Length - 1
            'Add to the Array to Check at the End of loading
            AddCommandLineExterne(Environment.GetCommandLineArgs(i))
        Next

        TraiteLigneDeCommande()

    End Sub

#End Region

    ''' <summary>
    ''' Runs for every change of active MDI child. The steps are: freeze drawing, reset toolbars,
    ''' pass the child to each window collection, strip all context tabs and panels, rebuild the set
    ''' for the child's type, then unfreeze and repaint. A TestChart child leaves the layout exactly
    ''' as it was.
    ''' </summary>
    Private Sub Mother_MdiChildActivate(sender As Object, e As System.EventArgs) Handles Me.MdiChildActivate

        If IsLoad Then Exit Sub
        If LockActivateChild Then Exit Sub
        If TypeOf ActiveMdiChild Is TestChart Then Exit Sub

        ' Locks graph drawing during the rebuild. Within this handler only the Graphique branch
        ' unlocks it again.
        If Not Graph Is Nothing Then Graph.GR.IsLockRedraw = True

        ' Sending WM_SETREDRAW with 0 stops the form from painting until the matching call with 1
        ' near the end. No return lies between the two, so any early exit added in between must
        ' restore painting first.
        If Not IsLoad Then SendMessage(Handle, WM_SETREDRAW, CType(0, IntPtr), New System.IntPtr(0))

        ReInitBoutonsDeLaToolBar()

        ' Each collection gets the new active child before its own AfficheFenetres runs in the
        ' matching branch below.
        CC.CacheFenetres(ActiveMdiChild)
        GPSC.CacheFenetres(ActiveMdiChild)
        PGM.CacheFenetres(ActiveMdiChild)

        ZoomControl.LockRedraw = True
        TabControl3.SuspendLayout()
        ' All seven context pages are removed so each branch below can add only its own subset;
        ' the order of the Add calls sets the tab order. ResumeLayout(False) skips a layout pass
        ' because the pages come back at once.
        TabControl3.Controls.Remove(TabPage20)
        TabControl3.Controls.Remove(TabPage22)
        TabControl3.Controls.Remove(TabPage23)
        TabControl3.Controls.Remove(TabPage24)
        TabControl3.Controls.Remove(TabPage25)
        TabControl3.Controls.Remove(TabPage26)
        TabControl3.Controls.Remove(TabPage27)
        TabControl3.ResumeLayout(False)
        ZoomControl.LockRedraw = False

        ' Default panel state for all child types; the branches below override only what differs.
        PanelDonnees.Visible = False
        PanelEditeurLigne.Visible = False
        PanelProperties.Visible = False
        PanelBDD.Visible = False
        PanelJournal.Visible = CONFIG.GENERAL.IsJournalVisible
        PanelExplo.Visible = True
        PanelCalque.Visible = False

        ' Map branch: the side controls are bound to CC(CC.ActiveIndex), so the collection's
        ' active index must already point to this child. Pages 20, 22 and 23 are shown.
        If TypeOf ActiveMdiChild Is Cartes Then
            PanelJournal.Visible = False
            PanelCalque.Visible = True

            ' Restores the per-map visibility that PanelDonnees_VisibleChange saved on the child.
            PanelEditeurLigne.Visible = CType(ActiveMdiChild, Cartes).IsPanelEditeurVisible

            CC.AfficheFenetres()

            CalquesControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)
            CC(CC.ActiveIndex).CartesControl1.AddCalqueControl(CalquesControl)
            ZoomControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)
            ProjectionsControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)
            ClipBoardControl.SetCarteControl(CC(CC.ActiveIndex).CartesControl1)

            CalquesControl.Visible = True
            PanelCalque.Visible = True
            ProjectionsControl.Visible = True
            ZoomControl.Visible = True
            ClipBoardControl.Visible = True

            CalquesControl.Invalidate()

            ZoomControl.LockRedraw = True
            TabControl3.SuspendLayout()
            TabControl3.Controls.Add(TabPage20)
            TabControl3.Controls.Add(TabPage22)
            TabControl3.Controls.Add(TabPage23)
            TabControl3.ResumeLayout(True)
            ZoomControl.LockRedraw = False
            ' While LockDonneesVisible is set the data panel keeps the hidden default; otherwise
            ' it takes the map's saved flag.
            If Not LockDonneesVisible Then PanelDonnees.Visible = CType(ActiveMdiChild, Cartes).IsPanelDonneesVisible

        ElseIf TypeOf ActiveMdiChild Is GPS Then
            PanelJournal.Visible = False
            PanelCalque.Visible = True

            GPSC.AfficheFenetres()

            CalquesControl.SetCarteControl(GPSC(GPSC.ActiveIndex).CartesControl1)
            GPSC(GPSC.ActiveIndex).CartesControl1.AddCalqueControl(CalquesControl)
            ZoomControl.SetCarteControl(GPSC(GPSC.ActiveIndex).CartesControl1)
            ProjectionsControl.SetCarteControl(GPSC(GPSC.ActiveIndex).CartesControl1)
            TraceInfoControl.SetCarteControl(GPSC(GPSC.ActiveIndex).CartesControl1)

            CalquesControl.Visible = True
            PanelCalque.Visible = True
            ProjectionsControl.Visible = True
            ZoomControl.Visible = True
            TraceInfoControl.Visible = True

            CalquesControl.Invalidate()

            ZoomControl.LockRedraw = True
            TabControl3.SuspendLayout()

            TabControl3.Controls.Add(TabPage20)
            TabControl3.Controls.Add(TabPage22)
            TabControl3.Controls.Add(TabPage26)
            TabControl3.ResumeLayout(True)
            ZoomControl.LockRedraw = False

        ElseIf TypeOf ActiveMdiChild Is Donnees Then

            ZoomControl.LockRedraw = True
            TabControl3.SuspendLayout()
            TabControl3.Controls.Add(TabPage20)
            TabControl3.ResumeLayout(True)
            ZoomControl.LockRedraw = False

        ElseIf TypeOf ActiveMdiChild Is Graphique Then
            PanelJournal.Visible = False
            PanelProperties.Visible = True

            ZoomControl.LockRedraw = True
            TabControl3.SuspendLayout()
            GraphToolControl.SetGraphControl(CType(Graph.GR, SELRAZO.Graph.Graphes.IGRControl))
            GraphCalqueControl.SetGraphControl(CType(Graph.GR, SELRAZO.Graph.Graphes.IGRControl))
            TabControl3.Controls.Add(TabPage24)
            TabControl3.Controls.Add(TabPage25)
            TabControl3.Controls.Add(TabPage20)
            TabControl3.ResumeLayout(True)
            Graph.GR.IsLockRedraw = False
            ZoomControl.LockRedraw = False

            Graph.GR.RefreshGraph()

        ElseIf TypeOf ActiveMdiChild Is PgmEdit Then

            ' Program editor: PGM redisplays its windows, and only page 20 returns.
            PGM.AfficheFenetres()

            ZoomControl.LockRedraw = True
            TabControl3.SuspendLayout()
            TabControl3.Controls.Add(TabPage20)
            TabControl3.ResumeLayout(True)
            ZoomControl.LockRedraw = False

        ElseIf TypeOf ActiveMdiChild Is Formes.MyProjet Then

            ' Projects show page 27 before page 20.
            ZoomControl.LockRedraw = True
            TabControl3.SuspendLayout()
            TabControl3.Controls.Add(TabPage27)
            TabControl3.Controls.Add(TabPage20)
            TabControl3.ResumeLayout(True)
            ZoomControl.LockRedraw = False


        ElseIf TypeOf ActiveMdiChild Is BaseDeDonnees Then
            PanelExplo.Visible = False
            PanelBDD.Visible = True
            BDD.AfficheFenetres()
        End If

        If Not IsLoad Then
            ' WM_SETREDRAW alone does not repaint what was hidden, so the Refresh and Invalidate
            ' that follow force a full redraw.
            SendMessage(Handle, WM_SETREDRAW, CType(1, IntPtr), New System.IntPtr(0))
        End If

        If Not IsLoad Then
            Refresh()
            Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Handles both panels' VisibleChange and stores the new state on the active map, so activating
    ''' that map later restores it. Changes made while another child type is active are not
    ''' recorded.
    ''' </summary>
    Private Sub PanelDonnees_VisibleChange(ByVal Sender As System.Object, ByVal Visible As Boolean) Handles PanelEditeurLigne.VisibleChange, PanelDonnees.VisibleChange
        If TypeOf ActiveMdiChild Is Cartes Then
            If Sender Is PanelEditeurLigne Then
                CType(ActiveMdiChild, Cartes).IsPanelEditeurVisible = Visible
            End If
            If Sender Is PanelDonnees Then
                CType(ActiveMdiChild, Cartes).IsPanelDonneesVisible = Visible
            End If
        End If
    End Sub

    ''' <summary>
    ''' All seven toolbars are hidden, then only the one matching the active child's type is shown;
    ''' any other type leaves none visible.
    ''' </summary>
    Private Sub ReInitBoutonsDeLaToolBar()

        ToolBarXP1.Visible = False
        ToolBarXP2.Visible = False
        ToolBarXP5.Visible = False
        ToolBarXP6.Visible = False
        ToolbarXP7.Visible = False
        ToolbarXP8.Visible = False
        ToolbarXP9.Visible = False

        If TypeOf ActiveMdiChild Is Cartes Then
            ToolBarXP1.Visible = True
        ElseIf TypeOf ActiveMdiChild Is GPS Then
            ToolbarXP9.Visible = True
        ElseIf TypeOf ActiveMdiChild Is Donnees Then
            ToolBarXP5.Visible = True
        ElseIf TypeOf ActiveMdiChild Is PgmEdit Then
            ToolBarXP2.Visible = True
        ElseIf TypeOf ActiveMdiChild Is Formes.MyProjet Then
            ToolBarXP6.Visible = True
        ElseIf TypeOf ActiveMdiChild Is BaseDeDonnees Then
            ToolbarXP7.Visible = True
        ElseIf TypeOf ActiveMdiChild Is Graphique Then
            ToolbarXP8.Visible = True
        End If

    End Sub

#Region " Menu "

    ''' <summary>
    ''' Rebuilds the main menu from scratch: clearing first makes repeated calls replace the items
    ''' instead of appending. Painting is suspended only after loading; during Load the suspend and
    ''' resume pair is skipped as a whole.
    ''' </summary>
    Friend Sub CreeMenu()

        If Not IsLoad Then SendMessage(Handle, WM_SETREDRAW, CType(0, IntPtr), New System.IntPtr(0))
        MainMenu1.MenuItems.Clear()
        MainMenu1.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu1"), "", Nothing, Nothing))
        MainMenu1.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu2"), "", Nothing, Nothing))
        MainMenu1.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu3"), "", Nothing, Nothing))

        ' MergeOrder 10, 11 and 12 set where these top menus sit when Windows Forms merges them
        ' with MDI child menus.
        MainMenu1.MenuItems(0).MergeOrder = 10
        MainMenu1.MenuItems(1).MergeOrder = 11
        MainMenu1.MenuItems(2).MergeOrder = 12

        'Fenetres
        Dim Liste1 As MenuItem = MainMenu1.MenuItems(0)
        Dim Liste2 As MenuItem = MainMenu1.MenuItems(1)
        Dim Liste4 As MenuItem = MainMenu1.MenuItems(2)

        ' Every window entry shares one handler, which dispatches on the item's Index. Adding,
        ' removing or reordering entries in Liste2, separators included, changes which action each
        ' entry runs.
        Dim Clicked As New EventHandler(AddressOf MenuFenetre_Click)

        Dim ClickedAide As New EventHandler(AddressOf MenuAide_Click)

        ' Partie Fichier
        SELRAZO.Carte.MenuCarte.MyMenuManager.SetMenuDonnees(Liste1)

        'Fenetre 

        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu11"), "CarteViergePays", Clicked, Shortcut.F3))
        Liste2.MenuItems.Add(New MyMenuItem("Trace GPS", "Reseau", Clicked, Nothing))
        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu12"), "TableAttributs", Clicked, Shortcut.F4))
        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu14"), "Mat", Clicked, Shortcut.F5))
        Liste2.MenuItems.Add(New MyMenuItem("Bases de données", "Databases", Clicked, Nothing))
        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu15"), "Histogramme", Clicked, Nothing))
        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu30"), "Grille", Clicked, Nothing))
        Liste2.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu16"), "Journal", Clicked, Shortcut.F6))
        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu17"), "Dossier", Clicked, Shortcut.F7))
        Liste2.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        Liste2.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu19"), "Librairies", Clicked, Nothing))

        'Aide
        Liste4.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu21"), New Bitmap(IL16.Images(25)), ClickedAide, Shortcut.CtrlH))
        Liste4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Clone, LANG.GetString("Mother.Menu23"), ClickedAide, Nothing))
        Liste4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        Liste4.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu26"), "Identifiants", ClickedAide, Nothing))
        Liste4.MenuItems.Add(New MyMenuItem(LANG.GetString("Mother.Menu27"), "Licence", ClickedAide, Nothing))
        Liste4.MenuItems.Add(New MyMenuItem("Mises à jour ...", "Download", ClickedAide, Nothing))
        Liste4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        Liste4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Personalise, LANG.GetString("Mother.Menu28"), ClickedAide, Nothing))
        Liste4.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Personalise, LANG.GetString("Mother.Menu29"), ClickedAide, Nothing))

        If Not IsLoad Then SendMessage(Handle, WM_SETREDRAW, CType(1, IntPtr), New System.IntPtr(0))

        If Not IsLoad Then Refresh()

    End Sub


#End Region

#Region " Bande bas "

    ''' <summary>
    ''' Builds a bottom-bar option button for a child window and hands it to HBBandBas.AddButton.
    ''' The button HBBandBas returns is the one selected and returned, and it is what RemoveFenetre
    ''' later expects. F must be a Form, or DirectCast throws, and its Text is copied only once, at
    ''' creation.
    ''' </summary>
    Public Function AddFenetre(ByVal FType As HoverGradientButtonDeroulant.TypeDeFenetre, ByVal F As IMyForm, ByVal ImageString As String) As HoverGradientButton

        Dim FC As New HoverGradientButtonDeroulant(Me)
        With FC
            .BackColor1 = Color.White
            .BackColor2 = SystemColors.Control
            .SelectedColor1 = Color.LightBlue
            .SelectedColor2 = Color.RoyalBlue
            .Font = New Font(.Font.FontFamily, 7, FontStyle.Regular)
            .BorderHover = True
            .BorderHoverColor = Color.Red
            .BorderNormal = True
            .HoverForeColor = Color.Empty
            .ImageAlign = ContentAlignment.MiddleLeft
            .Location = New Point(20, 4)
            .Size = New Size(140, 24)
            .TabIndex = 0
            .ButtonType = HoverGradientButton.HoverButtonType.OptionButton
            .Text = DirectCast(F, Form).Text
            .TextAlign = ContentAlignment.MiddleLeft
            .OptionGroup = 1
            .ImageString = ImageString
            .mFenetre = FType
            .mForm = DirectCast(F, Form)

            .mToolTip.AddItem(F)

        End With

        ' The returned instance, not FC, is used from here on.
        Dim ReturnValue As HoverGradientButtonDeroulant = HBBandBas.AddButton(FC)

        ReturnValue.Selected = True
        HBBandBas.Invalidate(True)

        Return ReturnValue

    End Function

    ''' <summary>
    ''' Counterpart of AddFenetre: callers pass back the button AddFenetre returned.
    ''' </summary>
    Public Sub RemoveFenetre(ByVal Button As HoverGradientButtonDeroulant)
        HBBandBas.RemoveButton(Button)
    End Sub

#End Region

#Region "Crétion de la fenetre principale "

    ''' <summary>
    ''' Every MDI child is closed first, and the temporary files are deleted only after that.
    ''' </summary>
    Private Sub Mother_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Dim ff As Form
        For Each ff In MdiChildren
            ff.Close()
        Next

        DestructionFichiersTemporaires()

    End Sub

#End Region

#Region " Structure par défault "

    ''' <summary>
    ''' Opens the table at Path, then shows the database structure dialog for database-backed tables
    ''' or the variable table dialog otherwise. Returns True only when the user confirms with OK,
    ''' and False on cancel.
    ''' </summary>
    Friend Function AssistantProprietes(ByVal Path As String) As Boolean

        Dim MTT As New SELRAZO.Data.MyTable
        MTT.Fichier = Path
        If MTT.IsDataBaseTable Then
            Dim StructureTableForm As New SELRAZO.Data.Formes.Database.CreateStructure(MTT.DataBaseTable.DataBase, MTT.DataBaseTable)
            If StructureTableForm.ShowDialog = Windows.Forms.DialogResult.OK Then
                Return True
            End If
        Else
            Dim TableF As New SELRAZO.Data.Formes.Variables.StructureTable(MTT)
            If TableF.ShowDialog = Windows.Forms.DialogResult.OK Then
                Return True
            End If
        End If
        Return False

    End Function

    ''' <summary>
    ''' Starts browsing in the last visited folder; the filter offers xls and xlsx as separate
    ''' choices. A cancelled dialog does nothing.
    ''' </summary>
    Friend Sub AssistantImportExcelDirect()

        Dim O As New SELRAZO.Windows.Forms.Librairies.OpenFile
        O.InitialDirectory = SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        O.Filter = "Fichier Excel (*.xls)|*.xls|" & "Fichier Excel (*.xlsx)|*.xlsx"
        If O.ShowDialog = Windows.Forms.DialogResult.OK Then
            AssistantImportExcelDirect(O.FileName)
        End If

    End Sub

    ''' <summary>
    ''' A path to a file that does not exist is ignored without a message. With a map active, the
    ''' import dialog is bound to that map's CartesControl1; otherwise a standalone data import
    ''' opens.
    ''' </summary>
    Friend Sub AssistantImportExcelDirect(ByVal Path As String)
        If IO.File.Exists(Path) Then
            If TypeOf ActiveMdiChild Is Cartes Then
                Dim DI_Excel As New SELRAZO.Carte.Formes.Variables.DonneesImportExcel(CType(ActiveMdiChild, Cartes).CartesControl1, Path)
                DI_Excel.ShowDialog()
            Else
                Dim DI_Excel As New SELRAZO.Data.Formes.Variables.DonneesImportExcel(Path)
                DI_Excel.ShowDialog()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the Excel import: missing files are ignored, and the dialog is bound to the
    ''' map only when a map is active.
    ''' </summary>
    Friend Sub AssistantImportDBFDirect(ByVal Path As String)
        If IO.File.Exists(Path) Then
            If TypeOf ActiveMdiChild Is Cartes Then
                Dim DI_DBF As New SELRAZO.Carte.Formes.Variables.DonneesImportDBF(CType(ActiveMdiChild, Cartes).CartesControl1, Path)
                DI_DBF.ShowDialog()
            Else
                Dim DI_DBF As New SELRAZO.Data.Formes.Variables.DonneesImportDBF(Path)
                DI_DBF.ShowDialog()
            End If
        End If
    End Sub

#End Region

#Region " Menu "

    ''' <summary>
    ''' Index follows Liste2's order in CreeMenu. Items 0 to 6 open windows, 8 and 9 toggle the
    ''' journal and explorer panels, and 11 opens the library dialog. The separators at 7 and 10
    ''' match no case and do nothing.
    ''' </summary>
    Private Sub MenuFenetre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case CType(sender, MenuItem).Index
            Case 0 : AfficheCarte()
            Case 1 : AfficheGPS()
            Case 2 : AfficheDonnees()
            Case 3 : AffichePGM()
            Case 4 : AfficheBDD()
            Case 5 : AfficheGraphique()
            Case 6 : AfficheProjet()
            Case 8 : PanelJournal.Visible = Not PanelJournal.Visible
            Case 9 : PanelExplo.Visible = Not PanelExplo.Visible
            Case 11
                ' The library dialog is modal and needs no cleanup here.
                Dim LibraryF As New Library
                LibraryF.ShowDialog()
        End Select
    End Sub


#End Region

#End Region
End Class
