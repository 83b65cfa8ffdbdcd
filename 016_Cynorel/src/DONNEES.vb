' Hosts one data-table window, built around the DC grid control, and ties it to the main window:
' its toolbar, its menus, its window button and its line editor. The shared toolbar handler always
' acts on the window at DonC.ActiveIndex, while the menu handlers act on their own instance.
' Opening, saving, sorting and the property assistant all go through DC, and after each the title
' is rebuilt from the file path. Each time a window is activated it becomes DonC.SelectDonnees,
' and the line editor is reloaded with its grid.
Imports System.ComponentModel
Imports System.IO
Imports Selrazo.Data
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.ToolStrip
Imports Selrazo.Langage
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data.Formes
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Windows.Forms.Librairies


''' <summary>
''' Fields mPath and mFile are set only by PathEtFile; mFLOW is shared, so every instance uses the
''' single toolbar panel that LoadFlow last set up.
''' </summary>
Public Class Donnees : Implements IMyForm
    Dim mPath As String
    Dim mFile As String
    Dim mImageString As String
    Friend IsMis As Boolean = False
    Private Shared mFLOW As FlowLayoutPanel


    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Shared, so LoadFlow can attach it without an instance; it acts on DonC(DonC.ActiveIndex),
    ''' not on the sender's window. The Case labels must match the Tag values GetToolBar gives the
    ''' buttons built with the "DON_" prefix.
    ''' </summary>
    Public Shared Sub TBAR_DONNEES(ByVal sender As Object, ByVal e As EventArgs)
        Dim obj As ToolStripItem = CType(sender, ToolStripItem)
        Select Case obj.Tag.ToString
            Case "DON_OUVRIR"
                ' If no data window is open, indexing DonC throws, and the catch turns this into
                ' the Mother.1 warning.
                Try
                    DonC(DonC.ActiveIndex).OuvreDONNEES()
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement("Mother.1")
                End Try
            Case "DON_NOUVEAU"
                Maman.NouvelleFENETREDonnees()
            Case "DON_PROP"
                If DonC.Count > 0 Then
                    Dim mForm As New ProprietesDonnees(DonC(DonC.ActiveIndex).DC)
                    mForm.ShowDialog()
                End If
            Case "DON_LAB"
                ' The label setting is global configuration, so it is toggled even with no window
                ' open; only the active grid is refreshed at once.
                CONFIG.DONNEES.IsLabel = Not CONFIG.DONNEES.IsLabel
                If DonC.Count > 0 Then
                    DonC(DonC.ActiveIndex).DC.ChangePropriete()
                    DonC(DonC.ActiveIndex).DC.Invalidate()
                End If
            Case "DON_RECHERCHE"
                Try
                    If DonC.Count > 0 Then
                        DonC(DonC.ActiveIndex).DC.Rechercher(Maman)
                    End If
                Catch ex As Exception
                    LANGMESSAGES.GetAvertissement(LANGMESSAGES.GetStringByNumber("Mother.2") + vbCrLf + ex.Message)
                End Try
        End Select
    End Sub

    ''' <summary>
    ''' Each call adds another toolbar and attaches TBAR_DONNEES to the buttons of every strip
    ''' already in the panel, so a second call would make earlier buttons fire twice.
    ''' </summary>
    Public Shared Sub LoadFlow(ByVal Maman As MyParent)
        mFLOW = Maman.ToolbarDONNEES

        ' Layout is suspended on both the parent and the panel while strips are added and styled,
        ' and resumed at the end without forcing a layout pass.
        Maman.SuspendLayout()
        mFLOW.SuspendLayout()
        mFLOW.Height = 34

        Dim mList As New List(Of String)
        mList.Add("TB_OUVRIR")
        mList.Add("TB_NOUVEAU")
        mList.Add("TB_PROP")
        mList.Add("TB_LAB")
        mList.Add("TB_RECHERCHE")

        mFLOW.Controls.Add(ToolStrip.MyToolStrip.GetToolBar("Ouvrir", mList, "DON_"))

        For Each mToolStrip As System.Windows.Forms.ToolStrip In mFLOW.Controls
            mToolStrip.Dock = DockStyle.None
            mToolStrip.ShowItemToolTips = True
            mToolStrip.AutoSize = True
            mToolStrip.GripStyle = ToolStripGripStyle.Visible
            mToolStrip.GripMargin = New Padding(2)
            For Each mitem As ToolStripItem In mToolStrip.Items
                ' Only MyToolStripButton items get the click handler; other item types in the
                ' strip stay unwired.
                If TypeOf mitem Is MyToolStripButton Then
                    AddHandler mitem.Click, AddressOf TBAR_DONNEES
                End If
            Next
        Next


        mFLOW.ResumeLayout(False)
        Maman.ResumeLayout(False)
    End Sub


    Private Sub Donn_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        MyBase.IsLoadingCircle = True
        MyBase.OnLoadAsync(e)

        ' Until a file is opened the title shows the localized "untitled" text in brackets;
        ' PathEtFile later replaces it with the file name.
        Me.Text = LANGFORMS.GetStringByNumber("Donnees") + "~[" + LANGFORMS.GetStringByNumber("SansNom") + "]"

        If Maman IsNot Nothing Then
            Maman.ToolStripFenetre.AddButton(Me)
        End If
        CreeMenu()
    End Sub

    ''' <summary>
    ''' Replaces the parent's menus with three menus: file, queries and tools. The handlers below
    ''' pick an action by the item's index in its dropdown, and separators count, so inserting or
    ''' moving an item shifts every later case.
    ''' </summary>
    Friend Sub CreeMenu()
        Maman.SuspendLayout() : Maman.MenuStrip1.SuspendLayout()
        Maman.ClearParentMenu()
        Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("Donnees.1")))
        Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("Donnees.2")))
        Maman.MenuStrip1.Items.Add(New ToolStripMenuItem(NEWLANG.GetStringByNumber("Donnees.3")))
        With CType(Maman.MenuStrip1.Items(0), ToolStripMenuItem)
            ' Only the first file item has a shortcut, Ctrl+O, which reaches MenuFichier_Click
            ' with index 0 and opens a file.
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.1"), AddressOf MenuFichier_Click, Keys.Control + Keys.O))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.2"), AddressOf MenuFichier_Click, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.3"), AddressOf MenuFichier_Click, Keys.None))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.4"), AddressOf MenuFichier_Click, Keys.None))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.5"), AddressOf MenuFichier_Click, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.1.6"), AddressOf MenuFichier_Click, Keys.None))
        End With
        With CType(Maman.MenuStrip1.Items(1), ToolStripMenuItem)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.1"), AddressOf MenuRequetes_Click, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.2"), AddressOf MenuRequetes_Click, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.3"), AddressOf MenuRequetes_Click, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.4"), AddressOf MenuRequetes_Click, Keys.None))
            .DropDownItems.Add(New ToolStripSeparator)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.5"), AddressOf MenuRequetes_Click, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.2.6"), AddressOf MenuRequetes_Click, Keys.None))
        End With
        With CType(Maman.MenuStrip1.Items(2), ToolStripMenuItem)
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3.1"), AddressOf MenuOutils_Click, Keys.None))
            .DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Donnees.3.2"), AddressOf MenuOutils_Click, Keys.None))
        End With
        Maman.AddParentMenu()
        Maman.MenuStrip1.ResumeLayout(False) : Maman.MenuStrip1.PerformLayout()
        Maman.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Removes the entry at DonC.ActiveIndex, so it relies on the closing window being the active
    ''' one.
    ''' </summary>
    Private Sub Donnees_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        DonC.Remove(DonC.ActiveIndex)
        Maman.ToolStripFenetre.RemoveButton(CType(Me, IMyForm))
    End Sub

    ''' <summary>
    ''' Closing runs before Closed, so DC is closed while this window is still in DonC.
    ''' </summary>
    Private Sub Donnees_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Me.DC.Close()
    End Sub

    Private Sub Donnees_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        DonC.SelectDonnees = Me
        ' The line editor is reopened only when the grid has a table bound to a file.
        ' LockEventChargement is set around Open so ED's loading event is held back while it is
        ' refilled, then released.
        If Me.DC.Table IsNot Nothing Then
            If Me.DC.Table.Fichier <> Nothing Then
                Maman.ED.LockEventChargement = True
                Maman.ED.Open(DC)
                Maman.ED.LockEventChargement = False
            End If
        End If
    End Sub

    Private Sub MenuFichier_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mItem As ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        ' The indices follow the order in CreeMenu: 3 and 5 are separators, 4 exports the current
        ' file, 6 closes this window and 7 disposes the main window.
        Select Case mItem.GetCurrentParent.Items.IndexOf(mItem)
            Case 0 : OuvreDONNEES()
            Case 1 : Me.DC.AppliquerModifications()
            Case 2 : EnregistrerDONNEESSous()
            Case 4 : Maman.AssistantExporter(Me.DC.Fichier)
            Case 6 : Me.Close()
            Case 7 : Maman.Dispose()
            Case 8 : OuvreSHP()
        End Select
    End Sub

    Private Sub MenuRequetes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mItem As ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        ' Index 4 is the separator; index 1 reopens the file only when the property assistant
        ' returns True, so the grid shows the changed properties.
        Select Case mItem.GetCurrentParent.Items.IndexOf(mItem)
            Case 0 : Me.DC.Rechercher(Maman)
            Case 1 : If Maman.AssistantProprietes(Me.DC.Fichier) Then Me.DC.OuvreDonnees(Me.DC.Fichier)
            Case 2 : Me.DC.AjouteVar()
            Case 3 : Me.DC.SupprimeVar()
            Case 5 : Me.DC.AjouteLigne()
            Case 6 : Me.DC.SupprimeLigne()
        End Select
    End Sub

    Private Sub MenuOutils_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim mItem As ToolStripMenuItem = CType(sender, System.Windows.Forms.ToolStripMenuItem)
        Dim i As Integer = mItem.GetCurrentParent.Items.IndexOf(mItem)
        Select Case i
            Case 0
                Dim mForm As New Selrazo.Data.ProprietesDonnees(DC)
                mForm.ShowDialog()
            Case 1
                ' Saves the global configuration, which includes the label setting that DON_LAB
                ' toggles.
                Selrazo.Config.Configuration.MyCONFIG.Save()
        End Select
    End Sub

    Public Overloads Sub OuvreSHP()
        Dim mForm As New OpenFile
        mForm.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        If mForm.ShowDialog = DialogResult.OK Then
            OuvreSHP(mForm.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Reads the whole file into bytes, then builds a work table with one row per byte offset from
    ''' 0 to 1000. Each row shows that offset read as byte, Int16, Int32, Int64 and Double.
    ''' </summary>
    Public Overloads Sub OuvreSHP(ByVal Path As String)
        Dim B As FileStream = Nothing
        Try
            B = New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            B.Seek(0, SeekOrigin.Begin)
            Dim binReader As New BinaryReader(B)
            binReader.BaseStream.Seek(0, SeekOrigin.Begin)
            Dim mDATA(CInt(binReader.BaseStream.Length)) As Byte
            ' BinaryReader.Close also closes the FileStream B, so on success the file is released
            ' here.
            mDATA = binReader.ReadBytes(CInt(binReader.BaseStream.Length))
            binReader.Close()

            Dim mVARS As New MyVariables
            mVARS.Add("I", MyVariable.TypeDeVariable.Numeric, "0", "")
            mVARS.Add("BYTE", MyVariable.TypeDeVariable.Numeric, "0", "")
            mVARS.Add("INT16", MyVariable.TypeDeVariable.Numeric, "0", "")
            mVARS.Add("INT32", MyVariable.TypeDeVariable.Numeric, "0", "")
            mVARS.Add("INT64", MyVariable.TypeDeVariable.Numeric, "0", "")
            mVARS.Add("DOUBLE", MyVariable.TypeDeVariable.Numeric, "# ### ##0.00", "")
            Dim mTable As New MyTable

            ' RecordIN and RecordOUT are set here but not read later in this method.
            Dim RecordIN As Integer = -1
            Dim RecordOUT As Integer = 0
            Dim mFile As String = RenvoiFichier("WORK.COUNTRY", ".selrazo", False)
            mTable.NouveauFichier = mFile

            ' An offset whose read throws is skipped silently: BitConverter throws when too few
            ' bytes remain. Because Int64 and Double need 8 bytes, rows exist only for z up to
            ' Length-8. A 20-byte file gives rows for z = 0 to 12, that is 13 rows.
            For z As Integer = 0 To 1000
                Try
                    mVARS(0).Valeur = z.ToString
                    mVARS(1).Valeur = mDATA(z).ToString
                    mVARS(2).Valeur = BitConverter.ToInt16(mDATA, z).ToString
                    mVARS(3).Valeur = BitConverter.ToInt32(mDATA, z).ToString
                    mVARS(4).Valeur = BitConverter.ToInt64(mDATA, z).ToString
                    mVARS(5).Valeur = BitConverter.ToDouble(mDATA, z).ToString

                    mTable.RempliTab(mVARS, True)
                Catch ex As Exception

                End Try
            Next
            ' The table is finished and closed before OuvreDONNEES opens the same work file in
            ' this grid.
            mTable.RempliFin()
            mTable.CloseTable()
            OuvreDONNEES(mFile)
        Catch ex As Exception
            ' Any failure from opening to displaying closes the stream if one was opened and shows
            ' the Data.26 warning; the window is then not brought to the front.
            If B IsNot Nothing Then B.Close()
            LANGMESSAGES.GetAvertissement("Data.26")
            Return
        End Try
        Me.BringToFront()
    End Sub

    Public Overloads Sub OuvreDONNEES()
        Dim mForm As New OpenFile
        mForm.Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        If mForm.ShowDialog = DialogResult.OK Then
            OuvreDONNEES(mForm.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Shows busy indication for the whole load. On failure it warns with the path in place of
    ''' FICHIER, ends the indication itself and returns, leaving the title and line editor
    ''' unchanged.
    ''' </summary>
    Public Overloads Sub OuvreDONNEES(ByVal Path As String)
        BeginAsyncIndication()
        Try
            Me.DC.OuvreDonnees(Path)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("Mother.8", "FICHIER", Path)
            EndAsyncIndication()
            Return
        End Try
        PathEtFile(Me.DC.Fichier)
        GestionDuBouton()
        Dim mTable As New MyTable
        mTable.Fichier = Me.DC.Fichier
        ' The line editor follows the newly loaded grid, as it does in Donnees_Activated.
        Maman.ED.Open(Me.DC)


        Me.BringToFront()
        EndAsyncIndication()
    End Sub

    Public Sub EnregistrerDONNEESSous()
        Dim mForm As New SaveFile
        mForm.Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        If mForm.ShowDialog = DialogResult.OK Then
            BeginAsyncIndication()
            ' The title is rebuilt from the chosen name, since the grid now writes to the new
            ' file.
            Me.DC.AppliquerModificationsSaveAs(mForm.FileName)
            PathEtFile(mForm.FileName)
            GestionDuBouton()
            EndAsyncIndication()
        End If
    End Sub

    Private Sub Text1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DC.DragEnter
        If e.Data.GetDataPresent("Text") Then e.Effect = System.Windows.Forms.DragDropEffects.Copy
    End Sub
    Private Sub Text1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles DC.DragDrop
        Dim mFichier As String = e.Data.GetData("System.String", True).ToString
        ' Only text ending in .selrazo, in any case, is accepted.
        If mFichier.ToUpper.EndsWith(".SELRAZO") Then
            ' When the grid has unsaved changes, OK leads to the save-as dialog. The dropped file
            ' is opened either way, including after Cancel.
            If Me.DC.HasChanges Then
                If LANGMESSAGES.GetOkCancel("Mother.7", "FICHIER", Me.DC.Fichier) = System.Windows.Forms.DialogResult.OK Then
                    EnregistrerDONNEESSous()
                End If
            End If
            OuvreDONNEES(mFichier)
        End If
    End Sub
    Private Sub PathEtFile(ByVal Chemin As String)
        ' For "C:\data\pop.selrazo", mFile is "pop.selrazo" and mPath is "C:\data".
        mFile = IO.Path.GetFileName(Chemin)
        mPath = IO.Path.GetDirectoryName(Chemin)

        ' The asterisk marks unsaved changes in DC.
        Me.Text = LANGFORMS.GetStringByNumber("Donnees") + "~[" + mFile + "]"
        If DC.HasChanges Then
            Me.Text += " *"
        End If
    End Sub
    ''' <summary>
    ''' Both branches set the title to the bare file name, so after PathEtFile the bracketed prefix
    ''' is replaced. It also runs on DC.Modified, which keeps the trailing asterisk in step with
    ''' HasChanges.
    ''' </summary>
    Private Sub GestionDuBouton()
        If CONFIG.GENERAL.Libs.PathExist(mPath) Then
            Me.Text = mFile
        Else
            Me.Text = mFile
        End If
        If DC.HasChanges Then
            Me.Text += " *"
        End If
    End Sub


    Private Sub DC_Recherche() Handles DC.Recherche
        Me.DC.Rechercher(Maman)
    End Sub
    ''' <summary>
    ''' Trier...: the table is sorted in place by the variables chosen in the sort dialog (PROC
    ''' TRI), then shown again.
    ''' </summary>
    Private Sub DC_Trier() Handles DC.Trier
        Dim F As New Selrazo.Carte.Formes.Variables.MMTChoixByVars(Me.DC.Table.mVariables)
        ' An empty variable list means nothing is sorted and nothing is reopened.
        If F.ShowDialog = DialogResult.OK AndAlso F.ByVars <> "" Then
            ' The sort runs as compiled program text in silent mode: "Proc TRI; Table " plus the
            ' name obtained from the file, then "; By " plus the chosen variables and ";
            ' Finproc;".
            TextPRG.Compile("Proc TRI; Table " & Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.DC.Fichier) & "; By " & F.ByVars & "; Finproc;", True)
            Me.DC.OuvreDonnees(Me.DC.Fichier)
        End If
    End Sub
    Private Sub DC_Exporter(ByVal Path As String) Handles DC.Exporter
        Maman.AssistantExporter(Path)
    End Sub
    Private Sub DC_Proprietes(ByVal Path As String) Handles DC.Proprietes
        If Maman.AssistantProprietes(Path) Then DC.OuvreDonnees(Path)
    End Sub
    Private Sub DC_CompileSilent(ByVal StrCode As String, ByVal Silent As Boolean) Handles DC.CompileSilent
        TextPRG.Compile(StrCode, Silent)
    End Sub
    Private Sub DC_CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String) Handles DC.CopieFicSansDecomp
        CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub
    Private Sub DC_Modified() Handles DC.Modified
        GestionDuBouton()
    End Sub

    ''' <summary>
    ''' ED is always moved to the requested line, but a new MyEditLigne is created only while the
    ''' editor panel is hidden, so at most one is shown through this path.
    ''' </summary>
    Private Sub DC_EditeurDeLigne(ByVal NumLigne As Integer) Handles DC.EditeurDeLigne
        Maman.ED.Open(DC, NumLigne)
        If Maman.PanelEditeurLigne.Visible = False Then
            Dim mMyEditDeLigne As New MyEditLigne(Me, Maman.PanelEditeurLigne, Maman.ED)
            mMyEditDeLigne.Show()
        End If
    End Sub

#Region "IMYFORM"
    ''' <summary>
    ''' Always returns "TableAttributs"; the setter ignores any value.
    ''' </summary>
    Public Overloads Property ImageString() As String Implements IMyForm.ImageString
        Get
            Return "TableAttributs"
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Public Overloads Property Texte() As String Implements IMyForm.Texte
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' Marks this window as a data window for the window toolbar that AddButton and RemoveButton
    ''' manage.
    ''' </summary>
    Public Overloads ReadOnly Property TypeFenetre() As ToolStrip.TypeDeFenetre Implements IMyForm.TypeFenetre
        Get
            Return ToolStrip.TypeDeFenetre.Donnees
        End Get
    End Property
#End Region

End Class
