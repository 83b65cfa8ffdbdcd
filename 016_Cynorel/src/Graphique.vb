' Hosts a graph-editing window as a child of the main application window. It builds the shared
' graph toolbar and rebuilds the main window's menu, then forwards each command either to the
' graph control GR or to a file dialog. A vertical scrollbar, VS, picks which graph of
' GR.GraphCollec is shown; moving it swaps GR.Graph, reinitialises the layer control and redraws.
' Events raised by GR are relayed to controls on the main window through Champs.Maman. Menu
' handlers choose their action from the clicked item's position in its parent, so the order in
' which CreeMenu adds items, separators included, must match the Select Case numbers in each
' handler.
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.IO
Imports Selrazo.Graph
Imports Selrazo.Graph.Formes
Imports Selrazo.Graph.Formes.GraphToolControl
Imports Selrazo.Config
Imports MyToolStripMenuItem = Selrazo.Windows.Forms.MyToolStripMenuItem

''' <summary>
''' Each instance reads and writes controls owned by Champs.Maman, so that window must exist before
''' Load runs.
''' </summary>
Public Class Graphique
    Inherits Selrazo.Windows.Forms.MyForme
    ''' <summary>
    ''' Windows resize message. WndProc matches it but takes no action, and every message still goes
    ''' to the base class.
    ''' </summary>
    Private Const WM_SIZE As Integer = &H5
    ''' <summary>
    ''' Stays True until Load has finished its setup. Until then VS_ValueChanged ignores the value
    ''' changes that setting the scrollbar range can fire.
    ''' </summary>
    Private IsLock As Boolean = True
    ''' <summary>
    ''' The main window's graph toolbar panel, stored by LoadFlow. It is Shared because LoadFlow and
    ''' TBAR_GRAPH run without a form instance.
    ''' </summary>
    Private Shared mFLOW As FlowLayoutPanel

    ''' <summary>
    ''' Shared click handler for the toolbar buttons. It matches the button's Tag against the same
    ''' names LoadFlow uses to create the buttons, and acts on the window held in Champs.Graph
    ''' rather than on any particular sender form. A Tag that matches no case does nothing. Export
    ''' from the toolbar always produces BMP at the graph's own size.
    ''' </summary>
    Public Shared Sub TBAR_GRAPH(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bt As ToolStripItem
        bt = sender
        Select Case bt.Tag.ToString
            Case "GRAPH_OUVRIR" : Champs.Graph.LoadATTRIBUTS()
            Case "GRAPH_SAVE" : Champs.Graph.SaveATTRIBUTS()
            Case "GRAPH_SUPERPOSE" : Champs.Graph.SuperposeATTRIBUTS()
            Case "GRAPH_EXPORTER" : Champs.Graph.ExporterGRAPH("BMP")
            Case "GRAPH_UNDO" : Champs.Graph.GR.Undo()
            Case "GRAPH_REDO" : Champs.Graph.GR.Redo()
            Case "GRAPH_IMPRIMER" : Champs.Graph.ImprimerGRAPH()
            Case "GRAPH_PROPRIETES" : Champs.Graph.GR.ProprietesObjetSelectionne()
            Case "GRAPH_SOURCE" : Champs.Graph.GR.SourceDeDonneesObjetSelectionne()
            Case "GRAPH_DECONNECTER" : Champs.Graph.GR.DeconnecterSourceDeDonneesObjetSelectionne()
            Case "GRAPH_AJUSTER" : Champs.Graph.GR.AjusterCadreObjetSelectionne()
        End Select
    End Sub
    ''' <summary>
    ''' Builds one ToolStrip from a list of names and adds it to the toolbar panel. It then walks
    ''' every strip in that panel to set docking, the grip and tooltips, and to attach TBAR_GRAPH.
    ''' Layout is suspended on the main window, the panel and the strip while items are added, so
    ''' the controls are not re-laid out after each addition.
    ''' </summary>
    Public Shared Sub LoadFlow(ByVal Maman As MyParent)
        mFLOW = Maman.ToolbarGRAPH

        Dim mStrip As New ToolStrip
        mStrip.Name = "mStrip"

        Dim i As Integer

        Dim t As ToolStrip
        Maman.SuspendLayout()
        mFLOW.SuspendLayout()
        ' Fixed height of 32 pixels, enough for one row of buttons.
        mFLOW.Height = 32
        mStrip.SuspendLayout()
        Dim Tx As List(Of String) = New List(Of String)
        Tx.Add("GRAPH_OUVRIR")
        Tx.Add("GRAPH_SAVE")
        Tx.Add("GRAPH_SUPERPOSE")
        Tx.Add("GRAPH_EXPORTER")
        Tx.Add("GRAPH_UNDO")
        Tx.Add("GRAPH_REDO")
        Tx.Add("GRAPH_IMPRIMER")
        Tx.Add("GRAPH_PROPRIETES")
        Tx.Add("GRAPH_SOURCE")
        Tx.Add("GRAPH_DECONNECTER")
        Tx.Add("GRAPH_AJUSTER")
        ' Tx2 refers to the same list object as Tx, not a copy.
        Dim Tx2 As List(Of String) = Tx
        For i = 0 To Tx2.Count - 1
            ' The prefix decides the kind of item. "GRAPH_" gives a button, an empty string gives
            ' a separator, "CK_" gives a check button renamed with "PGM_", and "L_" gives a
            ' 60-pixel label with the prefix removed, so "L_Zoom" would show "Zoom". Other names
            ' are skipped. Every name in this list starts with "GRAPH_", so only buttons are
            ' created here.
            If Tx2.Item(i).StartsWith("GRAPH_") = True Then
                Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(mStrip, Tx2.Item(i))
            ElseIf Tx2.Item(i) = "" Then
                Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddSeparateur(mStrip)
            ElseIf Tx2.Item(i).StartsWith("CK_") = True Then
                Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddBoutonBand(mStrip, Tx2.Item(i).Replace("CK_", "PGM_"), Selrazo.Windows.Forms.ToolStrip.ButtonType.Check)
            ElseIf Tx2.Item(i).StartsWith("L_") = True Then
                Selrazo.Windows.Forms.ToolStrip.MyToolStrip.AddLabel(mStrip, Tx2.Item(i).Substring(2), 60)
            End If
        Next i
        mFLOW.Controls.Add(mStrip)

        Dim ts As ToolStripItem
        ' The loop variable is typed ToolStrip, so every control in the panel is converted to
        ' ToolStrip. It covers every strip already in the panel, not only the one just added.
        For Each t In mFLOW.Controls
            t.Dock = DockStyle.None
            t.ShowItemToolTips = True
            t.AutoSize = True
            t.GripStyle = ToolStripGripStyle.Visible
            t.GripMargin = New Padding(2)
            For Each ts In t.Items
                ' Only MyToolStripButton items get the click handler, tooltip and image;
                ' separators and labels are left unchanged.
                If TypeOf ts Is Selrazo.Windows.Forms.ToolStrip.MyToolStripButton Then
                    AddHandler ts.Click, AddressOf TBAR_GRAPH
                    ' The button's Tag is the lookup key into LANGTOOLTIPS. When no entry is
                    ' found, the button keeps no tooltip and its existing image.
                    Dim Att As MyLangueItem = LANGTOOLTIPS.GetItemByNumber(ts.Tag)
                    If Att IsNot Nothing Then
                        ts.ToolTipText = Att.ToString
                        DirectCast(ts, Selrazo.Windows.Forms.ToolStrip.MyToolStripButton).ImageString = Att.ImageString
                    End If
                End If
            Next ts
        Next t

        ' Layout resumes in the reverse order of suspension. False defers the pending layout
        ' rather than forcing it immediately.
        mStrip.ResumeLayout(False)
        mFLOW.ResumeLayout(False)
        Maman.ResumeLayout(False)


    End Sub

    ''' <summary>
    ''' The scrollbar range is sized to the current graph collection: three graphs give 0..2, and an
    ''' empty collection gives a Maximum of -1. The menu, window title and window-bar button are set
    ''' up, and main-window events are subscribed. Both locks are released last, so none of these
    ''' steps can switch graphs or trigger redraws part-way through.
    ''' </summary>
    Private Sub Graphique_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        VS.Minimum = 0
        VS.Maximum = (GR.GraphCollec.Count - 1)
        CreeMenu()
        Me.Text = LANGFORMS.GetStringByNumber("Graphiques")
        If Champs.Maman IsNot Nothing Then Champs.Maman.ToolStripFenetre.AddButton(Me)
        ' The reduce and enlarge events of all three side panels go to AfterReduit, so the graph
        ' is redrawn after any panel changes size.
        AddHandler Champs.Maman.GraphToolControl.XPGraphClick, AddressOf GR_XPGraphClick
        AddHandler Champs.Maman.PanelExplo.AfterReduit, AddressOf AfterReduit
        AddHandler Champs.Maman.PanelProperties.AfterReduit, AddressOf AfterReduit
        AddHandler Champs.Maman.PanelJournal.AfterReduit, AddressOf AfterReduit
        AddHandler Champs.Maman.PanelExplo.AfterAgrandit, AddressOf AfterReduit
        AddHandler Champs.Maman.PanelProperties.AfterAgrandit, AddressOf AfterReduit
        AddHandler Champs.Maman.PanelJournal.AfterAgrandit, AddressOf AfterReduit
        ' SelectGraphItem has two handlers: this one updates the object menu's enabled state, and
        ' GR_SelectGraphItem, through Handles, feeds the property grid.
        AddHandler GR.SelectGraphItem, AddressOf onSelectObjet
        IsLock = False
        GR.IsLock = False

    End Sub
    ''' <summary>
    ''' Items(3) is the object menu built by CreeMenu. Its indices are 0 copy, 1 paste, 2 delete, 8
    ''' properties, 9 data source, 10 disconnect and 11 fit frame, matching MenuObjet_Click.
    ''' </summary>
    Private Sub onSelectObjet(ByVal ob As Selrazo.Graph.IGraphItem)
        Dim mm As ToolStripMenuItem
        mm = Champs.Maman.MenuStrip1.Items(3)
        ' With nothing selected, copy, paste, delete and the four selected-object commands are
        ' disabled. An object that is not a MyGraphItemSerie loses only the items at 9, 10 and 11.
        ' These items are enabled first, so each selection starts from a fully enabled menu.
        For Each i As Integer In New Integer() {0, 1, 2, 8, 9, 10, 11}
            mm.DropDownItems(i).Enabled = True
        Next
        If ob Is Nothing Then
            mm.DropDownItems(0).Enabled = False
            mm.DropDownItems(1).Enabled = False
            mm.DropDownItems(2).Enabled = False
            mm.DropDownItems(8).Enabled = False
            mm.DropDownItems(9).Enabled = False
            mm.DropDownItems(10).Enabled = False
            mm.DropDownItems(11).Enabled = False
        ElseIf Not (TypeOf ob Is MyGraphItemSerie) Then
            mm.DropDownItems(9).Enabled = False
            mm.DropDownItems(10).Enabled = False
            mm.DropDownItems(11).Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Replaces the main window's menu with the graph menus. The existing menu is cleared, five
    ''' top-level menus are added and filled, and then the parent's own menu is re-added. One
    ''' handler serves each menu, and that handler works out the action from the item's index, where
    ''' separators also take up an index.
    ''' </summary>
    Friend Sub CreeMenu()

        Champs.Maman.SuspendLayout()
        Champs.Maman.MenuStrip1.SuspendLayout()
        Champs.Maman.ClearParentMenu()
        ' These five top-level items are read back by position 0..4 as the file, edit, creation,
        ' object and tools menus, so their order must stay as added.
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GRAPH.1")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GRAPH.2")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GRAPH.3")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GRAPH.4")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("GRAPH.5")))

        Dim MenuFic, MenuEdit, MenuCreat, MenuObj, MenuTool As ToolStripMenuItem
        MenuFic = Champs.Maman.MenuStrip1.Items(0)
        MenuEdit = Champs.Maman.MenuStrip1.Items(1)
        MenuCreat = Champs.Maman.MenuStrip1.Items(2)
        MenuObj = Champs.Maman.MenuStrip1.Items(3)
        MenuTool = Champs.Maman.MenuStrip1.Items(4)
        Dim aMenuFicHandler As EventHandler = AddressOf MenuFichier_Click
        Dim aSubMenu1FicHandler As EventHandler = AddressOf SubMenu1Fichier_Click
        Dim aSubMenu2FicHandler As EventHandler = AddressOf SubMenu2Fichier_Click
        Dim aMenuEditHandler As EventHandler = AddressOf MenuEdition_Click
        Dim aMenuObjHandler As EventHandler = AddressOf MenuObjet_Click
        Dim aMenuToolHandler As EventHandler = AddressOf MenuOutil_Click
        Dim aMenuCreatHandler As EventHandler = AddressOf MenuCreation_Click
        ' The file menu ends with indices 0..4 as commands, 5 a separator, 6 and 7 the export
        ' parents, 8 a separator, 9..11 the print commands, 12 a separator, and 13 and 14 close
        ' and quit. MenuFichier_Click switches on exactly these numbers.
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.1"), aMenuFicHandler, Keys.None))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.2"), aMenuFicHandler, Keys.Control Or Keys.O))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.3"), aMenuFicHandler, Keys.None))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.4"), aMenuFicHandler, Keys.Control Or Keys.S))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.5"), aMenuFicHandler, Keys.None))
        MenuFic.DropDownItems.Add(New ToolStripSeparator)
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.6"), aMenuFicHandler, Keys.Control Or Keys.N))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.7"), aMenuFicHandler, Keys.None))
        MenuFic.DropDownItems.Add(New ToolStripSeparator)
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.8"), aMenuFicHandler, Keys.None))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.9"), aMenuFicHandler, Keys.None))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.10"), aMenuFicHandler, Keys.Control Or Keys.P))
        MenuFic.DropDownItems.Add(New ToolStripSeparator)
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.11"), aMenuFicHandler, Keys.None))
        MenuFic.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.1.12"), aMenuFicHandler, Keys.None))

        ' Under item 6, export at the graph's own size; under item 7, export at a size typed by
        ' the user. Both submenus list BMP, JPG, TIFF, PNG and ICO at 0..4, matching
        ' SubMenu1Fichier_Click and SubMenu2Fichier_Click.
        DirectCast(MenuFic.DropDownItems(6), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format BMP", "Bitmap", aSubMenu1FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(6), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format JPG", aSubMenu1FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(6), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format TIFF", aSubMenu1FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(6), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format PNG", aSubMenu1FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(6), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format ICO", aSubMenu1FicHandler, Keys.None))

        DirectCast(MenuFic.DropDownItems(7), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format BMP", "Bitmap", aSubMenu2FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(7), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format JPG", aSubMenu2FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(7), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format TIFF", aSubMenu2FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(7), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format PNG", aSubMenu2FicHandler, Keys.None))
        DirectCast(MenuFic.DropDownItems(7), ToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem("Format ICO", aSubMenu2FicHandler, Keys.None))


        ' Edit item 0 (Ctrl+U) steps to the next graph and item 1 (Ctrl+D) steps to the previous
        ' one.
        MenuEdit.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.2.1"), aMenuEditHandler, Keys.Control Or Keys.U))
        MenuEdit.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.2.2"), aMenuEditHandler, Keys.Control Or Keys.D))

        ' The fourteen creation items, at indices 0..13, are passed unchanged to GR.SetCreation.
        ' File item 0 uses the code 14, which is just past this range.
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.1"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.2"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.3"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.4"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.5"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.6"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.7"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.8"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.9"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.10"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.11"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.12"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.13"), aMenuCreatHandler, Keys.None))
        MenuCreat.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.3.14"), aMenuCreatHandler, Keys.None))

        ' Separators sit at indices 4 and 7, so no object command is numbered 4 or 7 in
        ' MenuObjet_Click.
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.1"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.2"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.3"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.4"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New ToolStripSeparator)
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.5"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.6"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New ToolStripSeparator)
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.7"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.8"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.9"), aMenuObjHandler, Keys.None))
        MenuObj.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.4.10"), aMenuObjHandler, Keys.None))

        ' A separator sits at index 4. Items 5..8 toggle the four display flags of
        ' GraphToolControl.
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.1"), aMenuToolHandler, Keys.F10))
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.2"), aMenuToolHandler, Keys.F11))
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.3"), aMenuToolHandler, Keys.F12))
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.4"), aMenuToolHandler, Keys.None))
        MenuTool.DropDownItems.Add(New ToolStripSeparator)
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.5"), aMenuToolHandler, Keys.None))
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.6"), aMenuToolHandler, Keys.None))
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.7"), aMenuToolHandler, Keys.None))
        MenuTool.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("GRAPH.5.8"), aMenuToolHandler, Keys.None))

        ' The parent's menu is re-added after the graph menus, so indices 0..4 still belong to the
        ' graph menus. The strip layout is then resumed and performed once.
        Champs.Maman.AddParentMenu()
        Champs.Maman.MenuStrip1.ResumeLayout(False)
        Champs.Maman.MenuStrip1.PerformLayout()
        Champs.Maman.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Freezes redraw while any side panel is still sliding or the window is hidden. It never
    ''' releases the freeze itself; AfterReduit and Graphique_Activated clear it.
    ''' </summary>
    Private Sub Graphique_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged
        If Champs.Maman.PanelExplo.DeroulementEnCours Or Champs.Maman.PanelJournal.DeroulementEnCours Or Champs.Maman.PanelProperties.DeroulementEnCours Or Me.Visible = False Then
            GR.IsLockRedraw = True
        End If
    End Sub
    ''' <summary>
    ''' Runs when a side panel has finished shrinking or growing. It keeps redraw frozen while
    ''' another panel is still moving, otherwise releases it, and asks GR to refresh in both cases.
    ''' </summary>
    Private Sub AfterReduit(ByVal Sender As Object)
        If Champs.Maman.PanelExplo.DeroulementEnCours Or Champs.Maman.PanelJournal.DeroulementEnCours Or Champs.Maman.PanelProperties.DeroulementEnCours = True Then
            GR.IsLockRedraw = True
        Else
            GR.IsLockRedraw = False
        End If
        GR.RefreshGraph()
    End Sub
    'Fichier
    Public Sub SaveATTRIBUTS()
        ' A graph with no file name yet goes through the Save As dialog; otherwise it is written
        ' back to its current file.
        If IsNothing(GR.Graph.Fichier) = True Then
            SaveATTRIBUTSSous()
        Else
            SaveATTRIBUTS(GR.Graph.Fichier)
        End If
    End Sub
    ''' <summary>
    ''' Cancelling the dialog saves nothing.
    ''' </summary>
    Public Sub SaveATTRIBUTSSous()
        Dim dial As New Selrazo.Windows.Forms.Librairies.SaveFile
        dial.Filter = "Fichier Bitmap (*.mmg)|*.mmg"
        dial.IsFreeName = True
        If dial.ShowDialog = DialogResult.OK Then
            SaveATTRIBUTS(dial.FileName)
        End If
    End Sub
    Public Sub SaveATTRIBUTS(ByVal Path As String)
        ' An empty path is ignored.
        If Path <> "" Then GR.Graph.SaveAs(Path)
    End Sub
    Public Sub LoadATTRIBUTS()
        ' Cancelling the dialog loads nothing.
        Dim dial As New Selrazo.Windows.Forms.Librairies.OpenFile
        dial.Filter = "Graphique Cynorel (*.mmg)|*.mmg"
        If dial.ShowDialog = DialogResult.OK Then
            LoadATTRIBUTS(dial.FileName)
        End If
    End Sub
    Public Sub LoadATTRIBUTS(ByVal Path As String)
        ' An empty path is ignored; otherwise GR opens the .mmg file.
        If Path <> "" Then GR.OuvrirGraph(Path)

    End Sub
    Public Sub SuperposeATTRIBUTS()
        ' Same dialog as LoadATTRIBUTS, but the chosen file goes to GR.SuperposeGraph instead of
        ' OuvrirGraph.
        Dim dial As New Selrazo.Windows.Forms.Librairies.OpenFile
        dial.Filter = "Graphique Cynorel (*.mmg)|*.mmg"
        If dial.ShowDialog = DialogResult.OK Then
            SuperposeATTRIBUTS(dial.FileName)
        End If
    End Sub
    Public Sub SuperposeATTRIBUTS(ByVal Path As String)
        If Path <> "" Then GR.SuperposeGraph(Path)
    End Sub
    ''' <summary>
    ''' Nb is the index of the new graph. Setting both Maximum and Value to Nb extends the scrollbar
    ''' and moves it onto the new graph, so VS_ValueChanged makes that graph current once Load has
    ''' unlocked. The tool control gets an entry named, for example, "Graph 2" when Nb is 2.
    ''' </summary>
    Private Sub GraphCol_AjouteGraph(ByVal Nb As Short) Handles GR.AjouteGraph
        VS.Minimum = 0
        VS.SmallChange = 1
        VS.Maximum = Nb
        VS.Value = Nb
        Champs.Maman.GraphToolControl.AddGraph("Graph " & Nb.ToString)
    End Sub
    Private Sub GraphCol_AddTreeNode(ByVal N As MyGraphTreenode) Handles GR.AddTreeNode
        ' Passes the node from GR to the tool control's tree.
        Champs.Maman.GraphToolControl.ReinitTree(N)
    End Sub
    Private Sub CartesControl1_NbCalqueChanged() Handles GR.NbCalqueChanged
        ' Rebuilds the layer control whenever GR reports that the number of layers has changed.
        Champs.Maman.GraphCalqueControl.Initialisation()
    End Sub
    Private Sub MenuFichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Index donné par l'objet sender.
        Dim MyMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' 5, 8 and 12 are separators. Items 6 and 7 only open submenus, so a click on them matches
        ' no case.
        Select Case MyMenuItem.GetCurrentParent().Items.IndexOf(MyMenuItem)
            Case 0
                GR.SetCreation(14)
            Case 1
                LoadATTRIBUTS()
            Case 2
                SuperposeATTRIBUTS()
            Case 3
                SaveATTRIBUTS()
            Case 4
                SaveATTRIBUTSSous()
            Case 9
                ConfigImprimerGRAPH()
            Case 10
                ApercuImprimerGRAPH()
            Case 11
                ImprimerGRAPH()
            Case 13
                Me.Close()
            Case 14
                Champs.Maman.Dispose()
        End Select
    End Sub
    Private Sub SubMenu1Fichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Index donné par l'objet sender.
        Dim MyMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' Exports the active graph at its own size in the format at this submenu position.
        Select Case MyMenuItem.GetCurrentParent().Items.IndexOf(MyMenuItem)
            Case 0
                ExporterGRAPH("BMP")
            Case 1
                ExporterGRAPH("JPG")
            Case 2
                ExporterGRAPH("TIFF")
            Case 3
                ExporterGRAPH("PNG")
            Case 4
                ExporterGRAPH("ICO")
        End Select
    End Sub
    Private Sub SubMenu2Fichier_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Index donné par l'objet sender.
        Dim MyMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' Int16 holds at most 32767. A larger number typed in fails on assignment, and the Catch
        ' below handles it.
        Dim X, Y As Int16
        Dim Index As Integer = MyMenuItem.GetCurrentParent.Items.IndexOf(MyMenuItem)
        Select Case Index
            Case 0
                Try
                    ' The defaults offered are 800 by 600. Cancelling either prompt returns an
                    ' empty string, which CInt rejects, so cancelling ends in the logged error and
                    ' no export takes place; non-numeric text behaves the same way.
                    X = CInt(InputBox("Largeur de l'image en pixels", "Saisie des dimensions", "800"))
                    Y = CInt(InputBox("Hauteur de l'image en pixels", "Saisie des dimensions", "600"))
                    ExporterGRAPH("BMP", X, Y)
                Catch ex As Exception
                    Fonctions.InfoLog("ERREUR: Un problème de saisie des dimensions de l'image est intervenu")
                End Try
            Case 1
                Try
                    X = CInt(InputBox("Largeur de l'image en pixels", "Saisie des dimensions", "800"))
                    Y = CInt(InputBox("Hauteur de l'image en pixels", "Saisie des dimensions", "600"))
                    ExporterGRAPH("JPG", X, Y)
                Catch ex As Exception
                    Fonctions.InfoLog("ERREUR: Un problème de saisie des dimensions de l'image est intervenu")
                End Try
            Case 2
                Try
                    X = CInt(InputBox("Largeur de l'image en pixels", "Saisie des dimensions", "800"))
                    Y = CInt(InputBox("Hauteur de l'image en pixels", "Saisie des dimensions", "600"))
                    ExporterGRAPH("TIFF", X, Y)
                Catch ex As Exception
                    Fonctions.InfoLog("ERREUR: Un problème de saisie des dimensions de l'image est intervenu")
                End Try
            Case 3
                Try
                    X = CInt(InputBox("Largeur de l'image en pixels", "Saisie des dimensions", "800"))
                    Y = CInt(InputBox("Hauteur de l'image en pixels", "Saisie des dimensions", "600"))
                    ExporterGRAPH("PNG", X, Y)
                Catch ex As Exception
                    Fonctions.InfoLog("ERREUR: Un problème de saisie des dimensions de l'image est intervenu")
                End Try
            Case 4
                Try
                    X = CInt(InputBox("Largeur de l'image en pixels", "Saisie des dimensions", "800"))
                    Y = CInt(InputBox("Hauteur de l'image en pixels", "Saisie des dimensions", "600"))
                    ExporterGRAPH("ICO", X, Y)
                Catch ex As Exception
                    Fonctions.InfoLog("ERREUR: Un problème de saisie des dimensions de l'image est intervenu")
                End Try
        End Select
    End Sub
    Private Sub MenuEdition_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Index donné par l'objet sender.
        Dim MyMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' Changing VS.Value raises VS_ValueChanged, which makes the graph at that index current.
        Select Case MyMenuItem.GetCurrentParent().Items.IndexOf(MyMenuItem)
            Case 0
                ' VS.Value must stay within 0..Maximum, so no step is taken past the first or
                ' last graph.
                If VS.Value < VS.Maximum Then VS.Value = VS.Value + 1
            Case 1
                If VS.Value > VS.Minimum Then VS.Value = VS.Value - 1
        End Select
    End Sub
    Private Sub MenuObjet_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Index donné par l'objet sender.
        Dim MyMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim Ix As Integer = MyMenuItem.GetCurrentParent.Items.IndexOf(MyMenuItem)
        Select Case Ix
            Case 0
                CopierLesObjets()
            Case 1
                CollerLesObjets()
            Case 2
                SupprimerLesObjets()
            Case 3
                'Sauve dans le clipboard l'image des objets sélectionnés.
                Dim bm As Bitmap = GR.GraphCollec(GR.GraphCollec.ActiveIndex).GetBitmap(GR.P.Width, GR.P.Height)
                If bm IsNot Nothing Then
                    Clipboard.SetDataObject(bm, True)
                    bm.Dispose()
                End If
            Case 5
                GR.Undo()
            Case 6
                GR.Redo()
            Case 8
                GR.ProprietesObjetSelectionne()
            Case 9
                GR.SourceDeDonneesObjetSelectionne()
            Case 10
                GR.DeconnecterSourceDeDonneesObjetSelectionne()
            Case 11
                GR.AjusterCadreObjetSelectionne()
        End Select
    End Sub
    Private Sub MenuCreation_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Index donné par l'objet sender.
        Dim MyMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim Ix As Integer = MyMenuItem.GetCurrentParent.Items.IndexOf(MyMenuItem)
        ' The creation-menu index is the creation code itself: item 0 gives code 0 and item 13
        ' gives code 13.
        GR.SetCreation(Ix)
    End Sub
    Private Sub MenuOutil_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Index donné par l'objet sender.
        Dim MyMenuItem As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' Index 4 is a separator and has no case.
        Dim Ix As Integer = MyMenuItem.GetCurrentParent.Items.IndexOf(MyMenuItem)
        Select Case Ix
            Case 0
                OuvreOPTIONS()
            Case 1
                GR.ShowSouris()
            Case 2
                Champs.Maman.PanelProperties.Visible = Not Champs.Maman.PanelProperties.Visible
            Case 3
                Dim fperso As New Selrazo.Graph.Formes.Proprietes.ConfigGraphBack
                ' The configuration is saved only when the background dialog closes with OK.
                If fperso.ShowDialog = DialogResult.OK Then
                    Selrazo.Config.Configuration.MyCONFIG.Save()
                End If

            Case 5
                Champs.Maman.GraphToolControl.IsXPFile = Not Champs.Maman.GraphToolControl.IsXPFile
            Case 6
                Champs.Maman.GraphToolControl.IsXPObj = Not Champs.Maman.GraphToolControl.IsXPObj
            Case 7
                Champs.Maman.GraphToolControl.IsXPCree = Not Champs.Maman.GraphToolControl.IsXPCree
            Case 8
                Champs.Maman.GraphToolControl.IsXPGraph = Not Champs.Maman.GraphToolControl.IsXPGraph
        End Select
    End Sub
    'Objet
    Sub CopierLesObjets()
        ' These three subs hand the object menu's copy, paste and delete straight to GR.
        GR.CopierLesObjets()
    End Sub
    Sub CollerLesObjets()
        GR.CollerLesObjets()
    End Sub
    Sub SupprimerLesObjets()
        GR.SupprimerLesObjets()
    End Sub
    'Outil
    Sub OuvreOPTIONS()
        'On vérifie que l'on a bien une image à traiter.
        If GR.GraphCollec.Count = 0 Then Exit Sub
    End Sub
    'Fichier
    Public Sub ExporterGRAPH(ByVal Ext As String)
        ' The filter is built from the extension, so "PNG" gives "Graphique (*.png)|*.png".
        Dim dial As New Selrazo.Windows.Forms.Librairies.SaveFile
        dial.Filter = "Graphique (*." & Ext.ToLower & ")|*." & Ext.ToLower
        dial.IsFreeName = True
        If dial.ShowDialog = DialogResult.OK Then
            ' Bitmap is the default, so any extension not listed below is written as BMP data. GIF
            ' and the JPEG and TIF spellings are accepted, though the menus pass only BMP, JPG,
            ' TIFF, PNG and ICO.
            Dim Typ As ImageFormat = ImageFormat.Bmp
            Select Case Ext.ToUpper
                Case "BMP" : Typ = ImageFormat.Bmp
                Case "JPG", "JPEG" : Typ = ImageFormat.Jpeg
                Case "GIF" : Typ = ImageFormat.Gif
                Case "TIF", "TIFF" : Typ = ImageFormat.Tiff
                Case "PNG" : Typ = ImageFormat.Png
                Case "ICO" : Typ = ImageFormat.Icon
            End Select
            ' Saves the active graph of the collection at its own size.
            GR.GraphCollec(GR.GraphCollec.ActiveIndex).SaveBMP(dial.FileName, Typ)
        End If
    End Sub
    ''' <summary>
    ''' Same as the overload above, except Width and Height, both Short and so at most 32767, are
    ''' passed to SaveBMP as the output size.
    ''' </summary>
    Public Sub ExporterGRAPH(ByVal Ext As String, ByVal Width As Short, ByVal Height As Short)
        Dim dial As New Selrazo.Windows.Forms.Librairies.SaveFile
        dial.Filter = "Graphique (*." & Ext.ToLower & ")|*." & Ext.ToLower
        dial.IsFreeName = True
        If dial.ShowDialog = DialogResult.OK Then
            Dim Typ As ImageFormat = ImageFormat.Bmp
            Select Case Ext.ToUpper
                Case "BMP" : Typ = ImageFormat.Bmp
                Case "JPG", "JPEG" : Typ = ImageFormat.Jpeg
                Case "GIF" : Typ = ImageFormat.Gif
                Case "TIF", "TIFF" : Typ = ImageFormat.Tiff
                Case "PNG" : Typ = ImageFormat.Png
                Case "ICO" : Typ = ImageFormat.Icon
            End Select
            GR.GraphCollec(GR.GraphCollec.ActiveIndex).SaveBMP(dial.FileName, Typ, Width, Height)
        End If
    End Sub
    Public Sub ApercuImprimerGRAPH()
        ' These three subs pass print preview, printing and print setup straight to GR.
        GR.ApercuImprimerGRAPH()
    End Sub
    Public Sub ImprimerGRAPH()
        GR.ImprimerGRAPH()
    End Sub
    Public Sub ConfigImprimerGRAPH()
        GR.ConfigImprimerGRAPH()
    End Sub
    'Interface
    Private Sub VS_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VS.ValueChanged
        ' Changes made before Load completes are ignored.
        If IsLock = True Then Exit Sub
        ' Any failure, such as an index with no graph behind it, is swallowed, and the previously
        ' shown graph stays on screen.
        Try
            GR.Graph = GR.GraphCollec(VS.Value)
            Champs.Maman.GraphCalqueControl.Initialisation()
            GR.RefreshGraph()
        Catch ex As Exception

        End Try

    End Sub
    Private Sub GR_XPGraphClick(ByVal Index As Short)

        ' The index comes from the tool control's graph list. Setting VS.Value raises
        ' ValueChanged, which switches the graph, and the scrollbar throws if the index is outside
        ' Minimum..Maximum.
        VS.Value = Index

    End Sub
    Private Sub GR_AffichePanel(ByVal Panel As Short, ByVal Text As String) Handles GR.AffichePanel

        ' When P1 is missing, P3 and P4 are removed and P1..P4 are re-added in order, so positions
        ' 0..3 hold P1..P4, each sized by Spring. Panel is then used as an index into that list.
        If Champs.Maman.St.Panels.Contains(Champs.Maman.P1) = False Then
            Champs.Maman.St.Panels.Remove(Champs.Maman.P3)
            Champs.Maman.St.Panels.Remove(Champs.Maman.P4)

            Champs.Maman.St.Panels.Add(Champs.Maman.P1)
            Champs.Maman.St.Panels.Add(Champs.Maman.P2)
            Champs.Maman.St.Panels.Add(Champs.Maman.P3)
            Champs.Maman.St.Panels.Add(Champs.Maman.P4)
            Champs.Maman.St.Panels.Item(0).AutoSize = StatusBarPanelAutoSize.Spring
            Champs.Maman.St.Panels.Item(1).AutoSize = StatusBarPanelAutoSize.Spring
            Champs.Maman.St.Panels.Item(2).AutoSize = StatusBarPanelAutoSize.Spring
            Champs.Maman.St.Panels.Item(3).AutoSize = StatusBarPanelAutoSize.Spring
        End If
        Champs.Maman.St.Panels.Item(Panel).Style = StatusBarPanelStyle.Text
        ' Clears the status bar's progress-bar panel setting (-1) so the chosen panel shows plain
        ' text.
        Champs.Maman.St.setProgressBarPanel = -1

        Champs.Maman.St.Panels.Item(Panel).Text = Text

    End Sub
    Private Sub Graphique_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        ' Forces the drawing panel to repaint when the window receives focus.
        GR.P.Invalidate()
    End Sub
    Private Sub Graphique_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' Takes this window's button off the main window's window bar.
        Champs.Maman.ToolStripFenetre.RemoveButton(Me)
    End Sub

    ''' <summary>
    ''' Re-selects the graph at the scrollbar's position, rebuilds the layers and releases any
    ''' redraw freeze left by Graphique_SizeChanged. Any exception is ignored.
    ''' </summary>
    Private Sub Graphique_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        Try
            GR.Graph = GR.GraphCollec(VS.Value)
            Champs.Maman.GraphCalqueControl.Initialisation()

            GR.IsLockRedraw = False
            GR.P.Invalidate()
        Catch
        End Try
    End Sub
    Private Sub GR_LoadATTRIBUTS(ByVal St As String)
        LoadATTRIBUTS(St)
    End Sub
    ''' <summary>
    ''' The close is always cancelled and the window only hidden, so the form and its graphs
    ''' survive. File item 13, which calls Me.Close, therefore just hides it as well.
    ''' </summary>
    Private Sub Graphique_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Visible = False
        e.Cancel = True
    End Sub
    Private Sub GR_PropertiesVisible() Handles GR.PropertiesVisible
        ' Each time GR raises this event, the main window's properties panel switches between
        ' shown and hidden.
        Champs.Maman.PanelProperties.Visible = Not Champs.Maman.PanelProperties.Visible
    End Sub
    Private Sub GR_SelectGraphItem(ByVal It As Selrazo.Graph.IGraphItem) Handles GR.SelectGraphItem
        ' Shows the selected item in the property grid; when nothing is selected it receives
        ' Nothing.
        Champs.Maman.PG.SelectedObject = It
    End Sub
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Select Case m.Msg
            Case WM_SIZE

        End Select
        MyBase.WndProc(m)
    End Sub
    Public Overrides Property ImageString() As String
        Get
            ' Always returns the fixed image name "Barres3D", and the setter discards any value.
            Return "Barres3D"
        End Get
        Set(ByVal value As String)
        End Set
    End Property
    Public Overrides ReadOnly Property TypeFenetre() As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre
        Get
            ' Marks this form as the graph window type.
            Return Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre.Graphique
        End Get
    End Property
End Class
