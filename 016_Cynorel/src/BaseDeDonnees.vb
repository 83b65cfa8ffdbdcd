' Implements a SQL editor window that lives inside the main MDI form, along with shared code for
' the database tool strip. LoadFlow builds that strip once and tags one combo box
' "LISTE_DATABASES". GetButtonListeDB later finds the combo by that tag, and RefreshDatabase,
' AddDatabase and UseDatabase fill it or set its text from the global DataBases collection.
' Choosing a name in the combo stores it in BaseActive of whichever instance is the active MDI
' child. DemarreExecution wraps the selected editor text in a Database block for that base and
' compiles it. Each instance rebuilds the parent's menu bar on load, and a trailing "*" in its
' title marks edits that the closing check offers to save.
Imports System.Drawing.Text
Imports System.Drawing.Printing
Imports System.ComponentModel
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data
Imports Selrazo.Data.Declarations
Imports Selrazo.Data.Database
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.ToolStrip
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Langage


''' <summary>
''' Instances enter Champs.BDD through NouveauSQLEditor and add a button to the parent's window
''' strip on load. The Shared members act on whichever instance is the parent's active MDI child.
''' </summary>
Public Class BaseDeDonnees
    Inherits MyForme

    Private mDBs As MyDatabases
    ''' <summary>
    ''' Folder and file name of the open program, both read back from RT after opening or Save As.
    ''' While they name no existing file, EnregistrerUnPGMSQL falls back to Save As.
    ''' </summary>
    Private mPath As String
    Private mFile As String
    ''' <summary>
    ''' Name of the base that executed SQL is wrapped in. HGButton70_SelectedIndexChanged writes it
    ''' while this window is the active child, and DemarreExecution uses it only if DatabaseExiste
    ''' accepts it.
    ''' </summary>
    Public BaseActive As String = ""

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Takes the global DataBases collection once the designer controls exist.
        mDBs = DataBases
        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Walks every ToolStrip in the parent's ToolbarDB panel and returns the first combo box tagged
    ''' LISTE_DATABASES. If nothing matches, the uninitialized local returns Nothing. LoadFlow
    ''' therefore has to run before RefreshDatabase, AddDatabase, UseDatabase or
    ''' MenuBDDActive_Click.
    ''' </summary>
    Public Shared Function GetButtonListeDB() As ToolStripComboBox
        Dim HGButtonLISTE As ToolStripComboBox
        For Each TOOL As System.Windows.Forms.ToolStrip In Champs.Maman.ToolbarDB.Controls
            For Each bouton As ToolStripItem In TOOL.Items
                If TypeOf bouton Is ToolStripComboBox AndAlso bouton.Tag = "LISTE_DATABASES" Then
                    HGButtonLISTE = bouton
                    Return HGButtonLISTE
                End If
            Next
        Next
        Return HGButtonLISTE
    End Function

    ''' <summary>
    ''' Rebuilds the combo from scratch on the thread that owns the tool strip. It collects every
    ''' DatabaseName in DataBases, sorts them, clears the combo, then adds them in sorted order, so
    ''' the list is alphabetical whatever the dictionary's order. Example: bases "Zeta" and "Alpha"
    ''' appear as Alpha, then Zeta.
    ''' </summary>
    Public Shared Sub RefreshDatabaseInvoked()
        Dim LISTE As New MyStringArray
        Dim CurrentSelectedDataBase As MyDatabase
        Dim DE As DictionaryEntry
        Dim i As Integer
        ' Each DictionaryEntry value is taken as a MyDatabase; only its name goes into the list.
        For Each DE In DataBases
            CurrentSelectedDataBase = DE.Value
            LISTE.Add(CurrentSelectedDataBase.DatabaseName)
        Next
        Dim HGButtonLISTE As ToolStripComboBox = GetButtonListeDB()
        HGButtonLISTE.Items.Clear()
        LISTE.Sort()
        For i = 0 To LISTE.Count - 1
            HGButtonLISTE.Items.Add(LISTE(i))
        Next i
    End Sub

    ''' <summary>
    ''' Parameterless delegate type, so RefreshDatabaseInvoked can be passed to Control.BeginInvoke.
    ''' </summary>
    Private Delegate Sub MyInitSub()
    ''' <summary>
    ''' BeginInvoke queues the rebuild on the thread that owns the tool strip and returns without
    ''' waiting; on that thread itself (a base created from the editor) the list is rebuilt at once.
    ''' </summary>
    Public Shared Sub RefreshDatabase()
        Dim HGButtonLISTE As ToolStripComboBox = GetButtonListeDB()
        ' GetCurrentParent is the ToolStrip holding the combo. The Nothing test comes first, so a
        ' combo that is not yet on a strip skips InvokeRequired and is rebuilt directly.
        If HGButtonLISTE.GetCurrentParent IsNot Nothing AndAlso HGButtonLISTE.GetCurrentParent.InvokeRequired Then
            Dim d As New MyInitSub(AddressOf RefreshDatabaseInvoked)
            HGButtonLISTE.GetCurrentParent.BeginInvoke(d)
        Else
            RefreshDatabaseInvoked()
        End If
    End Sub

    ''' <summary>
    ''' Used when a base is added: it rebuilds the list so the new name exists, then puts that name
    ''' in the combo's text.
    ''' </summary>
    Public Shared Sub AddDatabase(ByVal DB As MyDatabase)
        RefreshDatabase()
        Dim HGButtonLISTE As ToolStripComboBox = GetButtonListeDB()
        ' The base is picked in the list (SelectedText wrote into the box's text beside the name already shown, where
        ' Mono leaves no selection).
        HGButtonLISTE.Text = DB.DatabaseName
    End Sub

    ''' <summary>
    ''' Shows DB's name without rebuilding the list. In WinForms, setting Text to a name that
    ''' matches an item selects that item. This raises SelectedIndexChanged, which updates
    ''' BaseActive of the active editor.
    ''' </summary>
    Public Shared Sub UseDatabase(ByVal DB As MyDatabase)
        Dim HGButtonLISTE As ToolStripComboBox = GetButtonListeDB()
        HGButtonLISTE.Text = DB.DatabaseName
    End Sub

    ''' <summary>
    ''' Attached to the combo in LoadFlow. It copies the selected name only into the BaseDeDonnees
    ''' that is the active MDI child. If another kind of window is active, no editor changes. When
    ''' the selection is cleared, SelectedItem is Nothing and BaseActive becomes Nothing.
    ''' </summary>
    Public Shared Sub HGButton70_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim CurrentSelectedDataBase As String = CType(sender, ToolStripComboBox).SelectedItem
        For Each BD As BaseDeDonnees In Champs.BDD
            If Champs.Maman.ActiveMdiChild Is BD Then
                BD.BaseActive = CurrentSelectedDataBase
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Shared click handler for every MyToolStripButton on the database strip, with the button's
    ''' Tag choosing the action. The open, new, save and print cases search Champs.BDD for the
    ''' active MDI child and do nothing if none matches. The execute and edit cases instead index
    ''' Champs.BDD, or Champs.DonC for BDD_OUVRIRTABLE, by ActiveIndex.
    ''' </summary>
    Public Shared Sub TBAR_BDD(ByVal sender As Object, ByVal e As EventArgs)
        Dim Bouton As ToolStripItem = CType(sender, ToolStripItem)
        ' These tags must match the BDD_ entries added in LoadFlow. A tag with no case does
        ' nothing.
        Select Case Bouton.Tag.ToString
            Case "BDD_OUVRIR"
                For Each BDD As BaseDeDonnees In Champs.BDD
                    If Champs.Maman.ActiveMdiChild Is BDD Then
                        BDD.OuvrePGMSQL()
                        Exit Sub
                    End If
                Next
            Case "BDD_NOUVEAU"
                For Each BDD As BaseDeDonnees In Champs.BDD
                    If Champs.Maman.ActiveMdiChild Is BDD Then
                        BDD.NouveauSQLEditor()
                        Exit Sub
                    End If
                Next
            Case "BDD_SAUVER"
                For Each BDD As BaseDeDonnees In Champs.BDD
                    If Champs.Maman.ActiveMdiChild Is BDD Then
                        BDD.EnregistrerUnPGMSQL()
                        Exit Sub
                    End If
                Next
            Case "BDD_IMPRIMER"
                For Each BDD As BaseDeDonnees In Champs.BDD
                    If Champs.Maman.ActiveMdiChild Is BDD Then
                        BDD.ApercuImprimerPGM()
                        Exit Sub
                    End If
                Next
            Case "BDD_EXECUTER"
                Champs.BDD(Champs.BDD.ActiveIndex).DemarreExecution()
            Case "BDD_OUVRIRTABLE"
                Champs.DonC(Champs.DonC.ActiveIndex).OuvreDONNEES()
            Case "BDD_ANNULER"
                Champs.BDD(Champs.BDD.ActiveIndex).RT.Undo()
            Case "BDD_REFAIRE"
                Champs.BDD(Champs.BDD.ActiveIndex).RT.Redo()
            Case "BDD_COUPER"
                Champs.BDD(Champs.BDD.ActiveIndex).RT.Cut()
            Case "BDD_COPIER"
                Champs.BDD(Champs.BDD.ActiveIndex).RT.Copy()
            Case "BDD_COLLER"
                Champs.BDD(Champs.BDD.ActiveIndex).RT.Paste()
        End Select
    End Sub

    ''' <summary>
    ''' Holds the parent's ToolbarDB panel. GetButtonListeDB reads the panel through Champs.Maman,
    ''' so the Maman passed to LoadFlow must be that same parent.
    ''' </summary>
    Private Shared mFLOW As FlowLayoutPanel
    ''' <summary>
    ''' Builds the database tool strip in three steps: the base combo, then one item per LISTEITEMS
    ''' entry, then tooltips, images and handlers. Layout is suspended on the parent, the panel and
    ''' the strip for the whole build and resumed in reverse order. It must run once, because a
    ''' second call adds another strip and attaches TBAR_BDD again to the first strip's buttons.
    ''' </summary>
    Public Shared Sub LoadFlow(ByVal Maman As MyParent)
        mFLOW = Maman.ToolbarDB
        Dim i As Integer
        Dim TEXTE As List(Of String)
        Dim st As New System.Windows.Forms.ToolStrip
        st.Name = "mStrip"
        Maman.SuspendLayout()
        mFLOW.SuspendLayout()
        mFLOW.Height = 32
        st.SuspendLayout()
        Dim Items As ToolStripItemCollection = st.Items

        ' The constructor argument becomes the combo's Name. Lookups use the Tag set next, not the
        ' Name.
        Dim LISTEDB As New ToolStripComboBox("Bases de données")
        LISTEDB.Tag = "LISTE_DATABASES"
        Items.Add(LISTEDB)

        Dim LISTEITEMS As New List(Of String)

        ' List order is display order. The prefix picks the item kind in the loop below, so
        ' "L_Edition" becomes a 60-wide label reading "Edition" between the file buttons and the
        ' edit buttons.
        LISTEITEMS.Add("BDD_OUVRIR")
        LISTEITEMS.Add("BDD_NOUVEAU")
        LISTEITEMS.Add("BDD_SAUVER")
        LISTEITEMS.Add("BDD_EXECUTER")
        LISTEITEMS.Add("BDD_IMPRIMER")
        LISTEITEMS.Add("BDD_OUVRIRTABLE")
        LISTEITEMS.Add("L_Edition")
        LISTEITEMS.Add("BDD_ANNULER")
        LISTEITEMS.Add("BDD_REFAIRE")
        LISTEITEMS.Add("BDD_COUPER")
        LISTEITEMS.Add("BDD_COPIER")
        LISTEITEMS.Add("BDD_COLLER")
        TEXTE = LISTEITEMS
        For i = 0 To TEXTE.Count - 1
            ' BDD_ entries become buttons tagged with the whole string, an empty entry a
            ' separator, CK_ a check button, and L_ a label without its prefix. An entry matching
            ' none of these is skipped.
            If TEXTE(i).StartsWith("BDD_") Then
                MyToolStrip.AddBoutonBand(st, TEXTE(i))
            ElseIf TEXTE(i) = "" Then
                MyToolStrip.AddSeparateur(st)
            ElseIf TEXTE(i).StartsWith("CK_") Then
                ' The prefix is swapped, so an entry "CK_X" would give a check button tagged
                ' "PGM_X".
                MyToolStrip.AddBoutonBand(st, TEXTE(i).Replace("CK_", "PGM_"), ButtonType.Check)
            ElseIf TEXTE(i).StartsWith("L_") Then
                MyToolStrip.AddLabel(st, TEXTE(i).Substring(2), 60)
            End If
        Next
        mFLOW.Controls.Add(st)

        ' Every control in the panel must be a ToolStrip, because the typed loop variable casts
        ' each one.
        For Each TOOL As System.Windows.Forms.ToolStrip In mFLOW.Controls
            TOOL.Dock = DockStyle.None
            TOOL.ShowItemToolTips = True
            TOOL.AutoSize = True
            TOOL.GripStyle = ToolStripGripStyle.Visible
            TOOL.GripMargin = New Padding(2)
            For Each bouton As ToolStripItem In TOOL.Items
                ' Only MyToolStripButton items get the click handler, a tooltip and an image.
                ' Labels and separators get none.
                If TypeOf bouton Is MyToolStripButton Then
                    AddHandler bouton.Click, AddressOf TBAR_BDD
                    ' Tooltip text and image come from LANGTOOLTIPS keyed by the button's Tag. A
                    ' missing entry leaves the button with neither.
                    Dim X As Selrazo.Config.MyLangueItem = LANGTOOLTIPS.GetItemByNumber(bouton.Tag)
                    If X IsNot Nothing Then
                        bouton.ToolTipText = X.ToString
                        CType(bouton, MyToolStripButton).ImageString = X.ImageString
                    End If
                ElseIf TypeOf bouton Is ToolStripComboBox Then
                    ' The combo alone gets the selection handler. It gets a tooltip but no image.
                    AddHandler CType(bouton, ToolStripComboBox).SelectedIndexChanged, AddressOf HGButton70_SelectedIndexChanged
                    Dim X As Selrazo.Config.MyLangueItem = LANGTOOLTIPS.GetItemByNumber(bouton.Tag)
                    If X IsNot Nothing Then
                        bouton.ToolTipText = X.ToString
                    End If
                End If
            Next
        Next

        ' Resumed without forcing layout, innermost first, so the parent lays everything out in
        ' its next pass.
        st.ResumeLayout(False)
        mFLOW.ResumeLayout(False)
        Maman.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' IsInLoad is True only while colouring, titling and menu building run. The title starts from
    ''' the localized "SansNom" string with no "*", so a fresh window closes without a save prompt.
    ''' </summary>
    Private Sub BaseDeDonnees_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        IsInLoad = True
        Me.RT.RecolorierSelection()
        Me.Text = "SQL~[" & LANGFORMS.GetStringByNumber("SansNom") & "]"
        If Champs.Maman IsNot Nothing Then
            ' Adds this window's button to the parent's window strip. BaseDeDonnees_Closed removes
            ' it.
            Champs.Maman.ToolStripFenetre.AddButton(Me)
        End If
        CreeMenu()
        IsInLoad = False
    End Sub

    ''' <summary>
    ''' Replaces the parent's menu bar with six top menus filled from NEWLANG entries "BDD.n.m". The
    ''' click handlers work out the action from an item's position in its drop-down, so the order of
    ''' Add calls, separators included, fixes the Case numbers in MenuFichier_Click and the others.
    ''' Inserting an item shifts every later case.
    ''' </summary>
    Friend Sub CreeMenu()
        Champs.Maman.SuspendLayout()
        Champs.Maman.MenuStrip1.SuspendLayout()
        Champs.Maman.ClearParentMenu()
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("BDD.1")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("BDD.2")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("BDD.3")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("BDD.4")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("BDD.5")))
        Champs.Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("BDD.6")))

        ' The top menus are read back by positions 0 to 5, so MenuStrip1 must be empty after
        ' ClearParentMenu for these to be the six just added.
        Dim Fichier As ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(0)
        Dim Edition As ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(1)
        Dim BDD As ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(2)
        Dim BDDActive As ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(3)
        Dim Outils As ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(4)
        Dim Assistant As ToolStripMenuItem = Champs.Maman.MenuStrip1.Items(5)

        Dim FICHIR As EventHandler = AddressOf MenuFichier_Click
        Dim EDITON As EventHandler = AddressOf MenuEdition_Click
        Dim BDDD As EventHandler = AddressOf MenuBDD_Click
        Dim BDDAX As EventHandler = AddressOf MenuBDDActive_Click
        Dim OUTILZ As EventHandler = AddressOf MenuOutil_Click
        Dim ASSISTANTZ As EventHandler = AddressOf Assistant_Click


        ' A shortcut is a letter combined with Control by bitwise Or; for example, Keys.N Or
        ' Keys.Control is Ctrl+N. Keys.None means the item has no shortcut.
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.1"), FICHIR, CType(Keys.N, System.Windows.Forms.Keys) Or _
                    CType(Keys.Control, System.Windows.Forms.Keys)))
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.2"), FICHIR, CType(Keys.O, System.Windows.Forms.Keys) Or _
                    CType(Keys.Control, System.Windows.Forms.Keys)))
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.3"), FICHIR, CType(Keys.S, System.Windows.Forms.Keys) Or _
                    CType(Keys.Control, System.Windows.Forms.Keys)))
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.4"), FICHIR, CType(Keys.None, System.Windows.Forms.Keys)))
        ' This separator takes index 4 and the next one index 8, which is why MenuFichier_Click
        ' has no Case 4 or 8.
        Fichier.DropDownItems.Add(New ToolStripSeparator)
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.5"), FICHIR, CType(Keys.None, System.Windows.Forms.Keys)))
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.6"), FICHIR, CType(Keys.None, System.Windows.Forms.Keys)))
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.7"), FICHIR, CType(Keys.P, System.Windows.Forms.Keys) Or _
                    CType(Keys.Control, System.Windows.Forms.Keys)))
        Fichier.DropDownItems.Add(New ToolStripSeparator)
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.8"), FICHIR, CType(Keys.None, System.Windows.Forms.Keys)))
        Fichier.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.1.9"), FICHIR, CType(Keys.None, System.Windows.Forms.Keys)))

        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.1"), EDITON, CType(Keys.U, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.2"), EDITON, CType(Keys.R, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        ' Separators at indexes 2 and 7 match the gaps in MenuEdition_Click's cases.
        Edition.DropDownItems.Add(New ToolStripSeparator)
        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.3"), EDITON, CType(Keys.X, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.4"), EDITON, CType(Keys.C, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.5"), EDITON, CType(Keys.V, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.6"), EDITON, CType(Keys.None, System.Windows.Forms.Keys)))
        Edition.DropDownItems.Add(New ToolStripSeparator)
        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.7"), EDITON, CType(Keys.P, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        Edition.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.8"), EDITON, CType(Keys.None, System.Windows.Forms.Keys)))

        BDD.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.3.1"), BDDD, CType(Keys.None, System.Windows.Forms.Keys)))
        BDD.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.3.2"), BDDD, CType(Keys.None, System.Windows.Forms.Keys)))

        BDDActive.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.4.1"), BDDAX, CType(Keys.None, System.Windows.Forms.Keys)))
        BDDActive.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.4.2"), BDDAX, CType(Keys.None, System.Windows.Forms.Keys)))
        BDDActive.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.4.3"), BDDAX, CType(Keys.None, System.Windows.Forms.Keys)))
        BDDActive.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.4.4"), BDDAX, CType(Keys.None, System.Windows.Forms.Keys)))

        ' F8 is the shortcut for index 0, which MenuOutil_Click runs as execution. F10 is the
        ' shortcut for index 3, which opens the options.
        Outils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.5.1"), OUTILZ, CType(Keys.F8, System.Windows.Forms.Keys)))
        Outils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.5.2"), OUTILZ, CType(Keys.None, System.Windows.Forms.Keys)))
        Outils.DropDownItems.Add(New ToolStripSeparator)
        Outils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.5.3"), OUTILZ, CType(Keys.F10, System.Windows.Forms.Keys)))
        Outils.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.5.4"), OUTILZ, CType(Keys.None, System.Windows.Forms.Keys)))

        Assistant.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.6.1"), ASSISTANTZ, CType(Keys.None, System.Windows.Forms.Keys)))
        Assistant.DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.6.2"), ASSISTANTZ, CType(Keys.None, System.Windows.Forms.Keys)))

        Champs.Maman.AddParentMenu()
        Champs.Maman.MenuStrip1.ResumeLayout(False)
        Champs.Maman.MenuStrip1.PerformLayout()
        Champs.Maman.ResumeLayout(False)

        ' The context menu repeats the Edition items in the same order with the same handler, so
        ' its indexes line up with MenuEdition_Click. New items are built because a ToolStripItem
        ' can belong to only one owner collection at a time.
        Dim EditionZ As ContextMenuStrip = New ContextMenuStrip
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.1"), EDITON, CType(Keys.U, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.2"), EDITON, CType(Keys.R, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        EditionZ.Items.Add(New ToolStripSeparator)
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.3"), EDITON, CType(Keys.X, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.4"), EDITON, CType(Keys.C, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.5"), EDITON, CType(Keys.V, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.6"), EDITON, CType(Keys.None, System.Windows.Forms.Keys)))
        EditionZ.Items.Add(New ToolStripSeparator)
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.7"), EDITON, CType(Keys.P, System.Windows.Forms.Keys) Or _
                                                          CType(Keys.Control, System.Windows.Forms.Keys)))
        EditionZ.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("BDD.2.8"), EDITON, CType(Keys.None, System.Windows.Forms.Keys)))

        ' Every load builds a fresh context menu for this editor, and MyMouseUp shows it on right
        ' click.
        RT.ContextMenuStrip = EditionZ

    End Sub

    Private Sub MenuFichier_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The action is chosen by the sender's index among its siblings. For example, Ctrl+N
        ' triggers the item at index 0, which creates a new editor.
        Select Case Menu.GetCurrentParent.Items.IndexOf(Menu)
            Case 0 '------------------------Nouveau programme SQL
                NouveauSQLEditor()
            Case 1 '------------------------Ouvrir un programme SQL
                OuvrePGMSQL()
            Case 2 '------------------------Sauver un programme SQL
                EnregistrerUnPGMSQL()
            Case 3 '------------------------Sauver un programme SQL sous ...
                EnregistrerUnPGMSQLSous()

            Case 5 '------------------------Config pour impression
                ConfigImprimerPGM()
            Case 6 '------------------------Apercu Avant impression d'un prog
                ApercuImprimerPGM()
            Case 7 '------------------------Imprimer un programme SQL
                ImprimerPGM()

            Case 9 '------------------------Fermer IDE 
                Me.Close()
            Case 10 '------------------------Sortir du programme 
                Champs.Maman.Dispose()
        End Select

    End Sub

    ''' <summary>
    ''' Same index scheme as MenuFichier_Click. It serves both the Edition menu and the editor's
    ''' context menu, whose items sit at the same positions.
    ''' </summary>
    Private Sub MenuEdition_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Select Case Menu.GetCurrentParent.Items.IndexOf(Menu)
            Case 0 '------------------------Annuler
                RT.Undo()
            Case 1 '------------------------Refaire
                RT.Redo()

            Case 3 '------------------------Couper
                RT.Cut()
            Case 4 '------------------------Copier
                RT.Copy()
            Case 5 '------------------------Coller
                RT.Paste()
            Case 6 '------------------------Effacer tout
                Me.EffacerTout()

            Case 8 '------------------------Rafraichir la coloration syntaxique
                Me.RecolorierTout()
            Case 9 '------------------------Rafraichir la coloration syntaxique de la sélection
                Me.RecolorierSelection()
        End Select
    End Sub

    ''' <summary>
    ''' Case 0 calls SetProprietes on the whole DataBases collection. Case 1 opens a modal restore
    ''' dialog built on that collection.
    ''' </summary>
    Private Sub MenuBDD_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Select Case Menu.GetCurrentParent.Items.IndexOf(Menu)
            Case 0
                DataBases.SetProprietes()

            Case 1
                Dim DBR As New Selrazo.Data.Formes.Database.RestoreBase(DataBases)
                DBR.ShowDialog()
        End Select
    End Sub

    ''' <summary>
    ''' Acts on the base named in the toolbar combo, not on BaseActive. That name is checked with
    ''' DatabaseExiste first, and an unknown name only shows a message.
    ''' </summary>
    Private Sub MenuBDDActive_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The name shown in the list: Mono keeps no selection in its box once the editor has the focus.
        Dim NomDB As String = GetButtonListeDB().Text
        If DataBases.DatabaseExiste(NomDB) = True Then
            Dim CurrentSelectedDataBase As MyDatabase = DataBases(NomDB)

            Dim Menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Select Case Menu.GetCurrentParent.Items.IndexOf(Menu)
                Case 0 'Base active
                    CurrentSelectedDataBase.SetProprietes()

                Case 1 '' Dump de la base sur disque
                    Dim MyDump As New Selrazo.Data.Formes.Database.DumpBase(CurrentSelectedDataBase)
                    MyDump.ShowDialog()
                Case 2 'Détacher la base
                    ' Both removal cases ask for confirmation with OK and Cancel, and only OK goes
                    ' ahead.
                    If MsgBox("Etes-vous sûr de vouloir exclure la base de données " & CurrentSelectedDataBase.DatabaseName & " ?", vbOKCancel, "Bases de données") = MsgBoxResult.Ok Then
                        ' Detaching and deleting call DeleteDB with the second argument True here
                        ' and False in Case 3. Only Case 3 adds LockChange and a tree refresh.
                        DataBases.DeleteDB(CurrentSelectedDataBase.DatabaseName, True, False)
                    End If
                Case 3 ''EFFACER UNE BASE DE DONNEES
                    If MsgBox("Etes-vous sûr de vouloir supprimer la base de données " & CurrentSelectedDataBase.DatabaseName & " ?", vbOKCancel, "Bases de données") = MsgBoxResult.Ok Then
                        ' LockChange is True only around the DeleteDB call. If DeleteDB throws, it
                        ' stays True and the tree is not refreshed.
                        CurrentSelectedDataBase.LockChange = True
                        DataBases.DeleteDB(CurrentSelectedDataBase.DatabaseName, False, False)
                        CurrentSelectedDataBase.LockChange = False
                        ' The tree is refreshed with the same MyDatabase object, which the local
                        ' variable still holds after deletion.
                        Champs.Maman.TreeBDD.RefreshBase(CurrentSelectedDataBase)
                    End If

            End Select
        Else
            MsgBox("Vous devez sélectionner une base de données", vbOKCancel, "Bases de données")
        End If


    End Sub

    ''' <summary>
    ''' Case 1 only raises the IsBreak flag of m_FonctionsDivers. Nothing here stops a run directly.
    ''' </summary>
    Private Sub MenuOutil_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Select Case Menu.GetCurrentParent.Items.IndexOf(Menu)
            Case 0 '------------------------Exécuter
                DemarreExecution()
            Case 1 '------------------------Interrompre
                m_FonctionsDivers.IsBreak = True
            Case 3 '------------------------Options de configuration
                Champs.Maman.OuvreOPTIONS()
            Case 4 '------------------------Afficher les objets
                RT.ShowObjets()
        End Select
    End Sub

    ''' <summary>
    ''' Each choice opens a modal dialog and returns once that dialog closes.
    ''' </summary>
    Private Sub Assistant_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim Menu As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Select Case Menu.GetCurrentParent.Items.IndexOf(Menu)
            Case 0 ''Abréviations
                Dim Ab As New Cynorel.Abbrev
                Ab.ShowDialog()
            Case 1 '' ajouter un macro .... 
                Dim Ab As New Cynorel.MacrosEditeur
                Ab.ShowDialog()
        End Select
    End Sub

    Private Sub Executer()
        DemarreExecution()
    End Sub

    Private Sub Interrompre()

    End Sub

    '' ====================== METHODES ====================== 
    Public Sub RecolorierTout()
        Me.RT.ReColorieTout()
    End Sub

    Private Sub RecolorierSelection()
        Me.RT.RecolorierSelection()
    End Sub

    ''' <summary>
    ''' Clears the text and forgets the file, so the next save goes through Save As because no
    ''' existing file is named any more.
    ''' </summary>
    Private Sub EffacerTout()
        RT.EffacerTout()
        'changer le noms de la fenetre 
        Me.Text = "SQL~[Sans Nom]"
        mFile = ""
        mPath = ""
    End Sub

    ''' <summary>
    ''' Only the selected text runs, wrapped between "Database &lt;base&gt; ;" and " FinDatabase ;".
    ''' A " ;" is added before FinDatabase only when the trimmed selection lacks a final semicolon.
    ''' Example: base "Ventes" with "SELECT 1" selected gives "Database Ventes ;SELECT 1
    ''' ;FinDatabase ;", while "SELECT 1;" gives "Database Ventes ;SELECT 1; FinDatabase ;".
    ''' </summary>
    Public Sub DemarreExecution()
        If Selrazo.Data.Declarations.DataBases.DatabaseExiste(Me.BaseActive) = True Then
            If RT.SelectedText.Trim.EndsWith(";") Then
                m_FonctionsDivers.TextPRG.Prog = "Database " & Me.BaseActive & " ;" & RT.SelectedText & " FinDatabase ;"
            Else
                m_FonctionsDivers.TextPRG.Prog = "Database " & Me.BaseActive & " ;" & RT.SelectedText & " ;FinDatabase ;"
            End If
        Else
            ' Without a known BaseActive the opening is just "Database ;", with the same semicolon
            ' rule.
            If RT.SelectedText.Trim.EndsWith(";") Then
                m_FonctionsDivers.TextPRG.Prog = "Database ;" & RT.SelectedText & " FinDatabase ;"
            Else
                m_FonctionsDivers.TextPRG.Prog = "Database ;" & RT.SelectedText & " ;FinDatabase ;"
            End If
        End If
        ' The handler is attached only around Compile and removed afterwards, so a FinProgramme
        ' raised after Compile returns does not reach this editor.
        AddHandler m_FonctionsDivers.TextPRG.FinProgramme, AddressOf Me.onFinProgramme

        ' The wait cursor covers the blocking Compile call. If Compile throws, the wait cursor and
        ' the handler both stay in place.
        RT.Cursor = Cursors.WaitCursor
        m_FonctionsDivers.TextPRG.Compile()
        RT.Cursor = Cursors.Default

        RemoveHandler m_FonctionsDivers.TextPRG.FinProgramme, AddressOf Me.onFinProgramme
    End Sub
    ''' <summary>
    ''' Logs a blank line and then the end-of-run note when the program signals its end.
    ''' </summary>
    Public Sub onFinProgramme()

        InfoLog("")
        InfoLog("NOTE:" & vbTab & "Fin de l'exécution")


    End Sub
    ''' <summary>
    ''' Loads the file, then takes path and file name back from RT instead of splitting Path here.
    ''' The title is then set to the file name, which also drops any "*".
    ''' </summary>
    Public Sub OuvrePGMSQL(ByVal Path As String)
        RT.OuvrePGMSQL(Path)
        Me.mPath = RT.Path()
        Me.mFile = RT.File()
        GestionDuBouton()
        Me.BringToFront()
    End Sub
    ''' <summary>
    ''' Sets the title to the bare file name, which clears the "*" marker. EnregistreModifs uses
    ''' this marker to tell whether a save happened.
    ''' </summary>
    Private Sub GestionDuBouton()
        If CONFIG.GENERAL.Libs.PathExist(mPath) = True Then
            Me.Text = mFile
        Else
            Me.Text = mFile
        End If
    End Sub
    ''' <summary>
    ''' Opens in the library folder registered as "PGM" with the localized "Filtre.19" filter. A
    ''' cancelled dialog leaves the editor unchanged.
    ''' </summary>
    Public Sub OuvrePGMSQL()
        Dim OpenFile As New OpenFile
        OpenFile.InitialDirectory = CONFIG.GENERAL.Libs("PGM")
        OpenFile.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.19")
        If OpenFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            OuvrePGMSQL(OpenFile.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Opens a second, empty editor as an MDI child rather than clearing this one. Because it is
    ''' appended, it is addressed by the last index of Champs.BDD.
    ''' </summary>
    Public Sub NouveauSQLEditor()
        Dim NewBDD As New BaseDeDonnees
        Champs.BDD.Add(NewBDD)
        Champs.BDD(Champs.BDD.Count - 1).MdiParent = Champs.Maman
        Champs.BDD(Champs.BDD.Count - 1).Show()
    End Sub
    ''' <summary>
    ''' Saves in place only if the remembered file exists on disk. A new, cleared or deleted file
    ''' goes through Save As.
    ''' </summary>
    Public Sub EnregistrerUnPGMSQL()
        If File.Exists(mPath & "\" & mFile) Then
            RT.SaveFile(mPath & "\" & mFile)
            GestionDuBouton()
        Else
            EnregistrerUnPGMSQLSous()
        End If
    End Sub
    ''' <summary>
    ''' After saving, path and name are read back from RT so later plain saves target the chosen
    ''' file. Cancelling leaves the title, and any "*", unchanged.
    ''' </summary>
    Public Sub EnregistrerUnPGMSQLSous()
        Dim SaveFile As New SaveFile
        SaveFile.InitialDirectory = CONFIG.GENERAL.Libs("PGM")
        SaveFile.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.19")
        If SaveFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
            RT.SaveFile(SaveFile.FileName)
            Me.mPath = RT.Path()
            Me.mFile = RT.File()
            GestionDuBouton()
        End If
    End Sub
    ''' <summary>
    ''' The three print methods pass straight to RT, so toolbar and menu handlers can call them on
    ''' the form.
    ''' </summary>
    Public Sub ApercuImprimerPGM()
        Me.RT.ApercuImprimerPGM()
    End Sub
    Public Sub ImprimerPGM()
        Me.RT.ImprimerPGM()
    End Sub
    Public Sub ConfigImprimerPGM()
        Me.RT.ConfigImprimerPGM()
    End Sub
    '==================== PROPRIETES ====================
    Public Overrides Property ImageString() As String
        Get
            ' Every instance reports "Databases", and the setter ignores assigned values.
            Return "Databases"
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Overrides ReadOnly Property TypeFenetre() As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre
        Get
            ' Every instance reports the BaseDeDonnees member of TypeDeFenetre.
            Return Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre.BaseDeDonnees
        End Get
    End Property

    '============================ EDITEUR ========================
    Private Sub MyMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RT.MyMouseUp
        ' Shows the context menu built in CreeMenu at the mouse position, which MouseEventArgs
        ' gives relative to RT.
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            Me.RT.ContextMenuStrip.Show(RT, New System.Drawing.Point(e.X, e.Y))
        End If
    End Sub
    Private Sub RT_MyTextChanged() Handles RT.MyTextChanged
        ' Appends a single "*" on the first change. The EndsWith test keeps it from repeating, and
        ' opening or saving resets the title.
        If Not Me.Text.EndsWith("*") Then Me.Text &= "*"
    End Sub
    ''' <summary>
    ''' Closing comes before Closed. Setting e.Cancel here keeps the window open, so
    ''' BaseDeDonnees_Closed does not run.
    ''' </summary>
    Private Sub PgmEdit_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        EnregistreModifs(e)
    End Sub
    Private Sub EnregistreModifs(ByVal e As System.ComponentModel.CancelEventArgs)
        ' Only the title marker is checked. Answering Cancel closes without saving; a cancelled
        ' Save As keeps the "*" and cancels the close.
        If Me.Text.EndsWith("*") Then
            ' The prompt names mPath & "\" & mFile. Any other answer than OK skips the save and
            ' lets the close go on.
            If Selrazo.Config.Déclarations.LANGMESSAGES.GetOkCancel("Mother.4", "FICHIER", mPath & "\" & mFile) = DialogResult.OK Then
                EnregistrerUnPGMSQL()
                e.Cancel = Me.Text.EndsWith("*")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Removes the entry at Champs.BDD.ActiveIndex and this window's button from the parent's
    ''' window strip.
    ''' </summary>
    Private Sub BaseDeDonnees_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        'remettre tous les programmes a Lock_Edition = False
        Champs.BDD.Remove(Champs.BDD.ActiveIndex)
        Champs.Maman.ToolStripFenetre.RemoveButton(Me)
    End Sub
End Class
