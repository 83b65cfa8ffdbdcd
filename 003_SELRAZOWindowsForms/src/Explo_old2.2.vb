' Provides a user control that browses folders and configured libraries in a tree and lists the
' matching files of the selected folder, with context menus to open, delete, rename and create
' items. Init_Explorateur must be called after construction: it stores the extension filter,
' builds the tree icons and fills the library and drive branches. Selecting or expanding a tree
' node maps its FullPath to a disk folder through DeterminerCheminDossier, loads subfolders with
' ListeRep, fills the list with AfficherContenuDossier and points a FileSystemWatcher at that
' folder so file changes refresh the list. Double-clicking a file raises an event chosen by its
' extension, and a timer slides the control in or out.
Imports SELRAZO.Config
Imports System.IO
Imports System.Runtime.InteropServices
Imports SELRAZO.Config.Symboles

Partial Public Class Explo_old2
    Inherits System.Windows.Forms.UserControl

#Region "Descriptions"

    ''' <summary>
    ''' Tells mTimer_Tick which way to slide: Reduction moves the control left until it is hidden,
    ''' Agrandissement moves it right until it is docked.
    ''' </summary>
    Private Enum ModeDeroulant
        Reduction
        Agrandissement
    End Enum
#End Region

#Region "Déclarations"

    ''' <summary>
    ''' Holds the files of the shown folder that pass the extension filter; AfficherContenuDossier
    ''' rebuilds it only when the folder or file count changes and otherwise just re-sorts it, so
    ''' delete and rename in the list menu update it directly.
    ''' </summary>
    Private FIs2 As MyFileInfoArray = New MyFileInfoArray

    ''' <summary>
    ''' Sort keys cast to MyFileInfos.SortType when sorting; ListView1_ColumnClick maps columns 0, 1
    ''' and 2 to Noms, Tailles and Dates, so Extensions is not set by any column click.
    ''' </summary>
    Public Enum SortType
        Noms
        Tailles
        Dates
        Extensions
    End Enum
    ''' <summary>
    ''' Sort direction, flipped when the column already used for sorting is clicked again.
    ''' </summary>
    Public Enum SortOrdre
        Ascending
        Descending
    End Enum

    ''' <summary>
    ''' Maps an extension to the icon read for it in the current folder load; an extension with no
    ''' entry yields Nothing on lookup, which gives its files IconeIndex -1 so they are left out of
    ''' the list.
    ''' </summary>
    Private HashIco As Hashtable = New Hashtable
    ''' <summary>
    ''' Maps an extension to its position in ImageList1, whose indexes are used as list item image
    ''' indexes; positions restart at 0 each time ImageList1 is cleared for a new folder.
    ''' </summary>
    Private HashIconeIndex As Hashtable = New Hashtable


#End Region

    ''' <summary>
    ''' Builds the designed child controls, then creates the slide timer stopped with a 1 ms
    ''' interval; assigning the field attaches mTimer_Tick, and Reduit or Agrandit start it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.mTimer = New System.Windows.Forms.Timer
        Me.mTimer.Interval = 1
        Me.mTimer.Enabled = False
    End Sub

#Region "Biblis"
    ''' <summary>
    ''' Complet shows the library and drive branches and enables the context menus; Librairies keeps
    ''' only the library branch.
    ''' </summary>
    Enum ExploType
        Complet
        Librairies
    End Enum

    ''' <summary>
    ''' Must be set before Init_Explorateur, which chooses the tree icons, branches and columns from
    ''' it.
    ''' </summary>
    Property TypeExplo() As ExploType
        Get
            Return mExploType
        End Get
        Set(ByVal value As ExploType)
            mExploType = value
        End Set
    End Property

    ''' <summary>
    ''' Exposes IL16, the image list that supplies fallback images whenever a shell icon cannot be
    ''' read.
    ''' </summary>
    Function GetIL16() As ImageList
        Return IL16
    End Function
    ''' <summary>
    ''' Returns ImageList1, which AfficherContenuDossier clears and refills for each folder, so its
    ''' content changes with the folder shown.
    ''' </summary>
    Function GetImageListTree() As ImageList
        Return ImageList1
    End Function


    ''' <summary>
    ''' The context menus are built on load; their handlers tell items apart by the order DefineMenu
    ''' adds them.
    ''' </summary>
    Private Sub Explo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        DefineMenu()

    End Sub
    ''' <summary>
    ''' Filter is a ';'-separated pattern such as '*.jpg;*.png'; IsExtensionOK strips the '*' and
    ''' compares the rest to each file's extension. Nothing is built when CONFIG is Nothing.
    ''' </summary>
    Sub Init_Explorateur(ByVal Filter As String)
        mFilterPattern = Filter

        If CONFIG Is Nothing Then Exit Sub

        ' Records the first drive other than A:\ that holds a Windows folder, used below to read
        ' the explorer.exe icon; if none is found mWindowsLecteur keeps its earlier value.
        For Each D As String In Environment.GetLogicalDrives
            If Not D = "A:\" Then
                If Directory.Exists(D & "Windows") Then
                    mWindowsLecteur = D
                    Exit For
                End If
            End If
        Next
        ' ImageList2 holds the tree icons and the order of the Add calls fixes the indexes set
        ' below: in Complet mode 2 is IL16 item 27 for the library branch and 5 the explorer.exe
        ' icon for the drive branch. Each GetIcon call falls back to an IL16 image when it throws.
        If Me.mExploType = ExploType.Complet Then
            Try
                ImageList2.Images.Add(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf"))
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(IL16.Images.Item(18)))
            End Try
            Try
                ImageList2.Images.Add(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.Personal)))
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(IL16.Images.Item(18)))
            End Try
            ImageList2.Images.Add(New Bitmap(IL16.Images.Item(27)))
            ImageList2.Images.Add(New Bitmap(IL16.Images.Item(12)))
            ImageList2.Images.Add(New Bitmap(IL16.Images.Item(30)))
            Try
                ImageList2.Images.Add(GetIcon(mWindowsLecteur & "Windows\explorer.exe"))
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(IL16.Images.Item(18)))
            End Try
            TreeView1.Nodes(0).ImageIndex = 0
            TreeView1.Nodes(0).Nodes(0).ImageIndex = 2
            TreeView1.Nodes(0).Nodes(1).ImageIndex = 5
        ElseIf Me.mExploType = ExploType.Librairies Then
            Try
                ImageList2.Images.Add(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf"))
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(IL16.Images.Item(18)))
            End Try
            ImageList2.Images.Add(New Bitmap(IL16.Images.Item(27)))
            Try
                ImageList2.Images.Add(GetIcon(mWindowsLecteur & "Windows\explorer.exe"))
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(IL16.Images.Item(18)))
            End Try
            TreeView1.Nodes(0).ImageIndex = 0
            TreeView1.Nodes(0).Nodes(0).ImageIndex = 1
            TreeView1.Nodes(0).Nodes(0).Text = "Librairies"
            TreeView1.Nodes(0).Nodes(1).Remove()
        End If


        ' Both modes fill the library branch and create the three columns whose order matches
        ' ListView1_ColumnClick's cases; Expand raises TreeView1_AfterExpand, which loads real
        ' subfolders. Only Complet adds drives and selects the first library, which raises
        ' TreeView1_AfterSelect to list its files; the Try covers the case of no library.
        If Me.mExploType = ExploType.Librairies Then
            RefreshLibrairies()
            ListView1.Columns.Add("Nom", 150, HorizontalAlignment.Left)
            ListView1.Columns.Add("Taille", 80, HorizontalAlignment.Right)
            ListView1.Columns.Add("Date", 150, HorizontalAlignment.Left)
            Me.TreeView1.Nodes(0).Expand()
            Me.TreeView1.Nodes(0).Nodes(0).Expand()
        Else
            RefreshLibrairies()
            AjoutLecteurs()
            ListView1.Columns.Add("Nom", 150, HorizontalAlignment.Left)
            ListView1.Columns.Add("Taille", 80, HorizontalAlignment.Right)
            ListView1.Columns.Add("Date", 150, HorizontalAlignment.Left)
            Me.TreeView1.Nodes(0).Nodes(1).Expand()
            Try
                Me.TreeView1.SelectedNode = Me.TreeView1.Nodes(0).Nodes(0).Nodes(0)
            Catch ex As Exception

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Repaints the splitter after the control changes size.
    ''' </summary>
    Sub Explorateur_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        Splitter1.Invalidate()
    End Sub
    ''' <summary>
    ''' Switches layout by the splitter's orientation after a drag: Haut shows the list filling the
    ''' space under the tree, any other orientation hides the list and lets the tree fill the
    ''' control.
    ''' </summary>
    Private Sub Splitter1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter1.MouseUp
        If Splitter1.Orientation = MySplitterHorizontal.Oriente.Haut Then
            ListView1.Visible = True
            TreeView1.Dock = DockStyle.Top
            ListView1.Dock = DockStyle.Fill
            Splitter1.Dock = DockStyle.Top
        Else
            ListView1.Visible = False
            TreeView1.Dock = DockStyle.Fill
            Splitter1.Dock = DockStyle.Bottom
        End If

        TreeView1.Invalidate()
        Splitter1.Invalidate()
    End Sub
    ''' <summary>
    ''' Adds one node per existing drive, labelled without the trailing backslash (C:\ becomes C:)
    ''' so that FullPath 'Bureau\Poste de travail\C:' maps back to C:\ in DeterminerCheminDossier.
    ''' SousRepVerif runs first because addnode reads the SousRepExiste flag it sets.
    ''' </summary>
    Private Sub AjoutLecteurs()
        Dim TmpDir() As String = Environment.GetLogicalDrives
        For Each TmpDirectory As String In TmpDir
            If Directory.Exists(TmpDirectory) Then
                SousRepVerif(TmpDirectory)
                addnode(TmpDirectory.TrimEnd("\"c), TreeView1.Nodes(0).Nodes(1), TmpDirectory)
            End If

        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the library branch from scratch in the order GetSortedListeLibs returns, calling
    ''' SousRepVerif before each addnode so a node gets a placeholder child only when its folder has
    ''' subfolders. Called after each library add, delete or rename so the tree matches the
    ''' configuration.
    ''' </summary>
    Private Sub RefreshLibrairies()
        Dim TmpLibrairies As ArrayList = CONFIG.GENERAL.Libs.GetSortedListeLibs
        TreeView1.Nodes(0).Nodes(0).Nodes.Clear()
        For i As Integer = 0 To TmpLibrairies.Count - 1
            SousRepVerif(CONFIG.GENERAL.Libs.Chemin(TmpLibrairies(i)))
            Me.addnode(TmpLibrairies(i), TreeView1.Nodes(0).Nodes(0), CONFIG.GENERAL.Libs.Chemin(TmpLibrairies(i)))
        Next
    End Sub
    ''' <summary>
    ''' Finds a direct child of N whose FullPath ends with '\' plus Text, ignoring case; a child
    ''' labelled 'Docs' matches 'docs' but not 'ocs' because of the leading '\'. Returns Nothing
    ''' when no child matches.
    ''' </summary>
    Function NodeExist(ByVal N As TreeNode, ByVal Text As String) As TreeNode

        For Each Nod As TreeNode In N.Nodes
            If Nod.FullPath.ToUpper.EndsWith("\" & Text.ToUpper) Then
                Return Nod

            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Adds a node only when no library of that name is shown; since RefreshLibrairies then clears
    ''' and rebuilds the branch from CONFIG.GENERAL.Libs, the node stays only if the library is
    ''' already in the configuration.
    ''' </summary>
    Public Sub AddLib(ByVal Chemin As String, ByVal Nom As String)
        Dim Nod As TreeNode = NodeExist(TreeView1.Nodes(0).Nodes(0), Nom)

        If Nod Is Nothing Then

            addnode(Nom, TreeView1.Nodes(0).Nodes(0), Chemin & "\")
            RefreshLibrairies()
        End If
    End Sub
    ''' <summary>
    ''' Removes the first library node whose label equals Nom ignoring case and rebuilds the branch;
    ''' leaving the loop right after Remove stops iteration over a collection that has just changed.
    ''' Nothing happens when no label matches.
    ''' </summary>
    Public Sub DelLib(ByVal Nom As String)
        Dim Nod As TreeNode
        For Each Nod In TreeView1.Nodes(0).Nodes(0).Nodes
            If Nod.Text.ToUpper = Nom.ToUpper Then
                Nod.Remove()
                RefreshLibrairies()
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only configured top-level libraries can be renamed. A non-empty label that passes
    ''' IsValidNomVariableMMT and is confirmed renames the library in upper case, saves the
    ''' configuration, raises RenameLibrairie with old and new names and rebuilds the branch; every
    ''' other outcome cancels the edit so the label reverts.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit

        If Not IsLibrairieNode(e.Node) Then
            e.CancelEdit = True 'Renommage non validé
            Exit Sub
        End If

        Dim tmpNode As TreeNode
        tmpNode = e.Node

        ' Drops the 18-character 'Bureau\Librairies\' prefix, so 'Bureau\Librairies\PROJETS' gives
        ' 'PROJETS'; IsLibrairieNode has already ensured there is no deeper level.
        Dim tmpCHEMIN As String = tmpNode.FullPath.Substring(18)

        ' An unchanged label arrives as Nothing, which VB compares equal to "" and so also cancels
        ' the edit.
        If Not e.Label = "" Then 'Validation du renommage
            If IsValidNomVariableMMT(e.Label) Then
                If MsgBox("Voulez-vous renommer la librairie " & tmpCHEMIN & " par " & e.Label.ToUpper & " ?", MsgBoxStyle.OkCancel, "Librairies") = MsgBoxResult.Ok Then
                    CONFIG.GENERAL.mLibs.Rename(tmpCHEMIN, e.Label.ToUpper)
                    ClasseCONFIG.Save()
                    RaiseEvent RenameLibrairie(tmpCHEMIN, e.Label.ToUpper)
                    RefreshLibrairies()
                Else
                    e.CancelEdit = True 'Renommage non validé
                End If
            Else
                MsgBox("Le nom de librairie " & e.Label.ToUpper & " n'est pas valide.", MsgBoxStyle.Information, "Librairies")
                e.CancelEdit = True 'Renommage non validé
            End If
        Else
            e.CancelEdit = True 'Renommage non validé
        End If
    End Sub
    ''' <summary>
    ''' Blocks editing before it starts on drives, folders, branch roots and any name unknown to the
    ''' configuration.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        If Not IsLibrairieNode(e.Node) Then
            e.CancelEdit = True 'Renommage non validé
        End If
    End Sub
    ''' <summary>
    ''' Rejects a label that is empty or only spaces by setting Cancel.
    ''' </summary>
    Private Sub TreeView1_ValidateLabelEdit(ByVal sender As Object, ByVal e As ValidateLabelEditEventArgs) Handles TreeView1.ValidateLabelEdit
        If e.Label.Trim = "" Then
            e.Cancel = True
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' On selection, only nodes under the drive or library branches fill the list. The order
    ''' matters: DeterminerCheminDossier gives the folder, ListeRep loads its subfolders,
    ''' AfficherContenuDossier fills the list and GestionFSW moves the watcher there; an empty path,
    ''' as for a branch root, leaves the list cleared and the watcher unchanged.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If Not TreeView1.SelectedNode Is Nothing Then
            If Not TreeView1.SelectedNode.FullPath = Nothing Then
                If TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Poste de travail\") Or TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Librairies\") Then
                    Try

                        Dim TmpDirectory As String = DeterminerCheminDossier(e.Node)
                        ListView1.Items.Clear()
                        If TmpDirectory = "" Then Exit Sub
                        ' Makes the selected node keep showing its own icon instead of the tree's
                        ' shared selected icon.
                        TreeView1.SelectedImageIndex = e.Node.ImageIndex
                        ListeRep(e.Node, TmpDirectory)
                        AfficherContenuDossier(TmpDirectory)
                        GestionFSW(TmpDirectory)
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Information, "TreeView1_AfterSelect")
                    End Try
                End If

            End If

        End If
    End Sub
    ''' <summary>
    ''' Replaces the placeholder child set by addnode with the real subfolders when a node opens;
    ''' nodes without a disk path, such as the library branch root, are left as they are.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Try

            Dim TmpDirectory As String = DeterminerCheminDossier(e.Node)
            If Not TmpDirectory = "" Then ListeRep(e.Node, TmpDirectory)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "TreeView1_AfterExpand")
        End Try


    End Sub

    ''' <summary>
    ''' True only for a node directly under the library branch whose name the configuration knows:
    ''' 'Bureau\Librairies\DATA' checks 'DATA', while 'Bureau\Librairies\DATA\Sub' still holds a '\'
    ''' after the prefix and returns False.
    ''' </summary>
    Function IsLibrairieNode(ByVal N As TreeNode) As Boolean
        If N.FullPath.StartsWith("Bureau\Librairies\") Then
            Dim Chemin As String = N.FullPath.Substring(18)
            If Chemin.IndexOf("\") = -1 Then
                Return CONFIG.GENERAL.Libs.NomExist(Chemin)
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Turns a node's FullPath, its labels joined by '\', into a folder path according to the
    ''' branch prefix, and reports it through AffichePanel. Branch roots and the Classes and
    ''' Graphiques branches give an empty string, which callers treat as no folder.
    ''' </summary>
    Private Function DeterminerCheminDossier(ByVal Parent As TreeNode) As String
        Dim TmpDirectory, Chemin As String
        If Parent.FullPath.StartsWith("Bureau\Mes documents") Then
            TmpDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
            ' Substring(20) drops 'Bureau\Mes documents' and keeps any tail, so 'Bureau\Mes
            ' documents\Photos' appends '\Photos' to the Personal folder.
            TmpDirectory = TmpDirectory & Parent.FullPath.Substring(20)

        ElseIf Parent.FullPath.StartsWith("Bureau\Librairies") Then

            If Parent.FullPath = "Bureau\Librairies" Then
                TmpDirectory = ""
            Else
                ' The first segment after the prefix is a library name, replaced by its configured
                ' folder, and the rest is appended: 'Bureau\Librairies\DATA\Sub\Deep' with DATA
                ' mapped to D:\Data gives D:\Data\Sub\Deep\. The trailing '\' is needed because
                ' AfficherContenuDossier joins file names directly to the path.
                Chemin = Parent.FullPath.Substring(18)
                If Chemin.IndexOf("\") > -1 Then
                    TmpDirectory = CONFIG.GENERAL.Libs.Chemin(Chemin.Substring(0, Chemin.IndexOf("\"))) & Chemin.Substring(Chemin.IndexOf("\")) & "\"

                Else
                    TmpDirectory = CONFIG.GENERAL.Libs.Chemin(Chemin) & "\"
                End If
            End If
        ElseIf Parent.FullPath.StartsWith("Bureau\Classes") Then
            TmpDirectory = ""
        ElseIf Parent.FullPath.StartsWith("Bureau\Graphiques") Then
            TmpDirectory = ""
        ElseIf Parent.FullPath = "Bureau\Poste de travail" Then
            TmpDirectory = ""
        ElseIf Parent.FullPath.StartsWith("Bureau\Poste de travail\") Then
            ' Substring(24) drops 'Bureau\Poste de travail\', so 'Bureau\Poste de travail\C:\Temp'
            ' gives 'C:\Temp\'.
            TmpDirectory = Parent.FullPath.Substring(24) & "\"
        Else
            ' Any other node maps under the desktop folder: Substring(6) drops 'Bureau' and keeps
            ' the '\...' tail.
            TmpDirectory = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            TmpDirectory = TmpDirectory & Parent.FullPath.Substring(6)
        End If

        ' Panel 0 receives the folder and panel 1 is emptied; ListView1_DoubleClick later fills
        ' panel 1 with the file name.
        RaiseEvent AffichePanel(0, TmpDirectory)
        RaiseEvent AffichePanel(1, "")
        Return TmpDirectory
    End Function
    ''' <summary>
    ''' Adds a child for each subfolder whose attributes are exactly Directory, so folders carrying
    ''' other flags such as Hidden or ReadOnly are skipped; names already present are kept, so
    ''' expanding again adds no duplicates. Any error, such as access denied or a node left with no
    ''' children, ends the walk silently.
    ''' </summary>
    Private Sub ListeRep(ByVal parent As TreeNode, ByVal Chemin As String)
        Dim TmpNames As DirectoryInfo = New DirectoryInfo(Chemin)
        Try
            For Each Ch As String In Directory.GetDirectories(Chemin)
                TmpNames = New DirectoryInfo(Ch)
                If TmpNames.Attributes.ToString = FileAttributes.Directory.ToString Then
                    Dim v As String = Ch.Substring(Ch.LastIndexOf("\") + 1)
                    ' SousRepVerif must run just before addnode because it sets the shared
                    ' SousRepExiste flag that addnode reads to decide on a placeholder.
                    SousRepVerif(Ch)
                    If Not AlReadyAdd(parent, v) Then
                        addnode(v, parent, Ch)
                    End If
                End If

            Next
            ' The placeholder is the first child, since addnode adds it right after creating the
            ' node; when no subfolder qualifies, the node ends with no children and no expand
            ' sign.
            If parent.Nodes(0).Text = "TmpNodeCrééParLeTreeView" Then parent.Nodes(0).Remove()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Compares labels ignoring case, so 'Docs' and 'DOCS' count as the same child.
    ''' </summary>
    Private Function AlReadyAdd(ByVal Parent As TreeNode, ByVal Chemin As String) As Boolean
        Dim N As TreeNode
        For Each N In Parent.Nodes
            If N.Text.ToUpper = Chemin.ToUpper Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Sets the shared SousRepExiste flag to True when Chemin has at least one subfolder, stopping
    ''' at the first; A:\ and E:\ are taken as having subfolders without being read, and an
    ''' unreadable folder leaves the flag False.
    ''' </summary>
    Private Sub SousRepVerif(ByVal Chemin As String)
        Try
            SousRepExiste = False
            If Chemin = "A:\" Or Chemin = "E:\" Then
                SousRepExiste = True
                Exit Sub
            End If

            Try
                For Each d As String In Directory.GetDirectories(Chemin)
                    If Directory.Exists(d) Then
                        SousRepExiste = True
                        Exit Try
                    End If
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Creates the node, picks its icon and adds a placeholder child when the flag set by the
    ''' preceding SousRepVerif is True, so the tree shows an expand sign before subfolders are read.
    ''' Each call with an icon appends one image to ImageList2 and points the node at the last
    ''' index; errors leave the node without icon or placeholder.
    ''' </summary>
    Private Sub addnode(ByVal nom As String, ByVal parent As TreeNode, ByVal Chemin As String)

        Try
            Dim chnode As TreeNode = parent.Nodes.Add(nom)
            Dim IsDatabase As Boolean = False
            ' For a top-level library, a GetIsDatabase handler can set IsDatabase, which gives the
            ' node a drawn database symbol instead of a shell icon.
            If IsLibrairieNode(chnode) Then
                RaiseEvent GetIsDatabase(chnode.Text, IsDatabase)
            End If
            If IsDatabase Then

                ImageList2.Images.Add(MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
                chnode.ImageIndex = ImageList2.Images.Count - 1
            ElseIf Directory.Exists(Chemin) Then
                Try
                    Try
                        ImageList2.Images.Add(GetIcon(Chemin))
                    Catch ex As Exception
                        ImageList2.Images.Add(New Bitmap(IL16.Images.Item(18)))
                    End Try

                    chnode.ImageIndex = ImageList2.Images.Count - 1


                Catch ex As Exception
                End Try
            End If
            If SousRepExiste = True Then
                chnode.Nodes.Add("TmpNodeCrééParLeTreeView")
            End If
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Clearing mRepEnCours forces AfficherContenuDossier to reread files and icons even when
    ''' Chemin is the folder already shown.
    ''' </summary>
    Public Sub Rafraichir(ByVal Chemin As String)
        mRepEnCours = Nothing
        AfficherContenuDossier(Chemin)
    End Sub
    ''' <summary>
    ''' Fills ListView1 with the files of Chemin, which must end with '\' because names are appended
    ''' to it. Files and icons are rebuilt only when the folder differs from mRepEnCours or the file
    ''' count differs from FIs2.Count; otherwise the cached FIs2 is only re-sorted and redrawn,
    ''' which column clicks rely on.
    ''' </summary>
    Private Sub AfficherContenuDossier(ByVal Chemin As String)
        If CType(Chemin, String) = "" Then Exit Sub

        Dim TmpFils() As System.IO.FileInfo
        Dim TmpDosInfo As DirectoryInfo = New DirectoryInfo(Chemin)

        Try
            TmpFils = TmpDosInfo.GetFiles
        Catch ex As Exception
            FIs2.Clear()
            Exit Sub
        End Try


        ' For example, the same folder with 12 files on disk and 12 entries in FIs2 skips the
        ' reload and goes straight to sorting.
        If Not Chemin = mRepEnCours Or Not TmpFils.Length = FIs2.Count Then
            HashIco.Clear()

            HashIconeIndex.Clear()
            ImageList1.Images.Clear()
            FIs2.Clear()
            mRepEnCours = Chemin

            If TmpFils.Length = 0 Then
                FIs2.Clear()
                ListView1.Items.Clear()
                Exit Sub
            End If
            ' tmpIndex is the next free ImageList1 position, matching its image count since the
            ' list was cleared above.
            Dim tmpIndex As Integer = 0

            For Each tmpFile As System.IO.FileInfo In TmpFils
                If IsExtensionOK(tmpFile.Extension) Then
                    Dim Icone As Icon

                    Dim MFI As MyFileInfo = New MyFileInfo(tmpFile)
                    ' The shell is asked once per extension; later files with the same extension
                    ' reuse the stored icon index.
                    If Not HashIco.ContainsKey(tmpFile.Extension) Then
                        Try
                            Icone = GetIcon(Chemin & MFI.Name)
                            HashIconeIndex.Add(MFI.Extension, tmpIndex)
                            HashIco.Add(MFI.Extension, Icone)
                            ImageList1.Images.Add(Icone)
                            tmpIndex += 1

                        Catch ex As Exception
                            ' When the icon cannot be read, a fallback image takes the slot and
                            ' the extension gets an index but no HashIco entry.
                            HashIconeIndex.Add(MFI.Extension, tmpIndex)
                            ImageList1.Images.Add(New Bitmap(IL16.Images.Item(18)))
                            tmpIndex += 1
                            Icone = Nothing
                        End Try

                    End If
                    ' A missing HashIco entry reads as Nothing, giving IconeIndex -1; such files
                    ' stay in FIs2 but are skipped when items are added below.
                    If HashIco(MFI.Extension) Is Nothing Then
                        MFI.IconeIndex = -1
                    Else
                        MFI.IconeIndex = CType(HashIconeIndex(MFI.Extension), Integer)
                    End If

                    FIs2.Add(MFI)
                End If
            Next
        End If
        ' mTri and mTriOrdre are converted by value to MyFileInfos' enums, so both enum pairs must
        ' keep the same member order.
        FIs2.Sort(CType(mTri, MyFileInfos.SortType), CType(mTriOrdre, MyFileInfos.SortOrdre))
        ListView1.BeginUpdate()
        ListView1.Items.Clear()
        ' Each item shows name, formatted size and last write time in the column order set in
        ' Init_Explorateur.
        For Index As Short = 0 To FIs2.Count - 1
            Dim MFI As MyFileInfo = FIs2(Index)
            ExtOk = True
            Dim lvi As New ListViewItem(MFI.Name)
            lvi.SubItems.Add(MFI.GetChaineLength)
            lvi.SubItems.Add(MFI.LastWriteTime.ToString)
            If MFI.IconeIndex >= 0 Then ListView1.Items.Add(lvi).ImageIndex = MFI.IconeIndex
        Next
        ListView1.EndUpdate()
    End Sub
    ''' <summary>
    ''' Removes every '*' from the filter, splits on ';' and compares each piece to Ext ignoring
    ''' case: with '*.jpg;*.PNG' the pieces are '.jpg' and '.PNG', so '.png' passes and '.gif'
    ''' fails. A file without extension passes only if some piece is empty, as after a trailing ';'.
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean
        Dim TmpFilter() As String = mFilterPattern.Replace("*", "").Split(";"c)
        Dim i As Integer
        For i = 0 To TmpFilter.Length - 1
            If TmpFilter(i).ToUpper = Ext.ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Asks the shell through SHGetFileInfo for the icon of a file or folder, clones it into a
    ''' managed Icon and destroys the native handle, so only the copy remains. When no handle comes
    ''' back Icon.FromHandle throws, and callers catch that to use an IL16 image.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As Icon
        Dim tfi As New SHFILEINFO
        Dim res As IntPtr
        res = SHGetFileInfo(Filename, 0, tfi, Marshal.SizeOf(tfi), 257)
        Dim Ico As Icon = CType(Icon.FromHandle(tfi.hIcon).Clone, Icon)
        DestroyIcon(tfi.hIcon)
        Return Ico
    End Function

    ''' <summary>
    ''' Releases the native icon handle that SHGetFileInfo created; GetIcon calls it after cloning.
    ''' </summary>
    <DllImport("user32.dll")> _
    Private Shared Function DestroyIcon(ByVal hIcon As IntPtr) As Boolean
    End Function


    ''' <summary>
    ''' Reports folder and file name to panels 0 and 1, then raises one event chosen by extension,
    ''' tested in order and ignoring case: 'photo.Jpg' raises IMG_DblClick, and an extension not
    ''' listed raises Autre_DblClick.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim CheminCourant As String
        Dim NomFichier As String
        Try
            CheminCourant = DeterminerCheminDossier(TreeView1.SelectedNode)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ListView1_DoubleClick")
            Exit Sub
        End Try
        NomFichier = ListView1.FocusedItem.Text
        RaiseEvent AffichePanel(0, CheminCourant)
        RaiseEvent AffichePanel(1, NomFichier)

        If NomFichier.ToUpper.EndsWith(".JPG") Or NomFichier.ToUpper.EndsWith(".BMP") Or NomFichier.ToUpper.EndsWith(".GIF") Or NomFichier.ToUpper.EndsWith(".ICO") Or NomFichier.ToUpper.EndsWith(".WMF") Or NomFichier.ToUpper.EndsWith(".EMF") Or NomFichier.ToUpper.EndsWith(".PNG") Or NomFichier.ToUpper.EndsWith(".TIFF") Then
            RaiseEvent IMG_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIGSCHEMA") Then
            RaiseEvent SCHEMA_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIC") Then
            RaiseEvent CARTE_DblClick(CheminCourant, NomFichier)

        ElseIf NomFichier.ToUpper.EndsWith(".SELRAZO") Then
            RaiseEvent SELRAZO_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MSH") Then
            RaiseEvent MSH_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIP") Then
            RaiseEvent MIP_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIV") Then
            RaiseEvent MIV_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".XLS") Then
            RaiseEvent XLS_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIS") Then
            RaiseEvent MIS_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIR") Then
            RaiseEvent MIR_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MMG") Then
            RaiseEvent MMG_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MAT") Then
            RaiseEvent MAT_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".RAPP") Then
            RaiseEvent RAPP_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIGTITRE") Then
            RaiseEvent MIGTITRE_DblClick(CheminCourant, NomFichier)
        ElseIf NomFichier.ToUpper.EndsWith(".MIGLGD") Then
            RaiseEvent MIGLGD_DblClick(CheminCourant, NomFichier)
        Else
            RaiseEvent Autre_DblClick(CheminCourant, NomFichier)
        End If
    End Sub
    ''' <summary>
    ''' Starts a copy drag whose data is the folder path joined to the upper-cased file name:
    ''' 'C:\Temp\' and 'a.txt' give 'C:\Temp\A.TXT'.
    ''' </summary>
    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        Dim LV As System.Windows.Forms.ListView = CType(sender, System.Windows.Forms.ListView)
        Try
            Dim NomFichier As String = CType(e.Item, ListViewItem).Text.ToUpper
            Dim RepEnCours As String = DeterminerCheminDossier(TreeView1.SelectedNode)
            If Not NomFichier = "" Then LV.DoDragDrop(RepEnCours & NomFichier, DragDropEffects.Copy)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ListView1_ItemDrag")

        End Try
    End Sub
    ''' <summary>
    ''' Clicking the column already used for sorting flips the direction; clicking another column
    ''' switches the key and keeps the direction. From Noms ascending, column 0 gives Noms
    ''' descending, then column 1 gives Tailles descending. The list is redrawn from the cached
    ''' files, since folder and count are unchanged.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Select Case e.Column
            Case 0
                If mTri = SortType.Noms Then
                    If mTriOrdre = SortOrdre.Ascending Then
                        mTriOrdre = SortOrdre.Descending
                    Else
                        mTriOrdre = SortOrdre.Ascending
                    End If
                End If
                mTri = SortType.Noms
            Case 1
                If mTri = SortType.Tailles Then
                    If mTriOrdre = SortOrdre.Ascending Then
                        mTriOrdre = SortOrdre.Descending
                    Else
                        mTriOrdre = SortOrdre.Ascending
                    End If
                End If
                mTri = SortType.Tailles
            Case 2
                If mTri = SortType.Dates Then
                    If mTriOrdre = SortOrdre.Ascending Then
                        mTriOrdre = SortOrdre.Descending
                    Else
                        mTriOrdre = SortOrdre.Ascending
                    End If
                End If
                mTri = SortType.Dates
        End Select
        Try
            AfficherContenuDossier(DeterminerCheminDossier(TreeView1.SelectedNode))
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "ListView1_ColumnClick")
        End Try
    End Sub

    ''' <summary>
    ''' Shows the folder items for drive-branch nodes and the library items for library nodes,
    ''' addressed by their position in DefineMenu; other nodes keep whatever visibility was last
    ''' set.
    ''' </summary>
    Private Sub InitContextMenu(ByVal N As TreeNode)
        If N.FullPath.StartsWith("Bureau\Poste de travail\") Then
            TreeView1.ContextMenu.MenuItems(0).Visible = True
            TreeView1.ContextMenu.MenuItems(1).Visible = False
            TreeView1.ContextMenu.MenuItems(2).Visible = False
            TreeView1.ContextMenu.MenuItems(3).Visible = True
            TreeView1.ContextMenu.MenuItems(4).Visible = True
            TreeView1.ContextMenu.MenuItems(5).Visible = True
        ElseIf N.FullPath.StartsWith("Bureau\Librairies\") Then
            TreeView1.ContextMenu.MenuItems(0).Visible = False
            TreeView1.ContextMenu.MenuItems(1).Visible = True
            TreeView1.ContextMenu.MenuItems(2).Visible = True
            TreeView1.ContextMenu.MenuItems(3).Visible = False
            TreeView1.ContextMenu.MenuItems(4).Visible = False
            TreeView1.ContextMenu.MenuItems(5).Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Visibility is set on any button, but the menu opens only on right click in Complet mode and
    ''' a click outside any node does nothing. MenuTreeView_Click acts on SelectedNode, not on the
    ''' node under the mouse.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim mNode As TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
        If mNode Is Nothing Then Exit Sub
        Try

            InitContextMenu(mNode)
            If e.Button = MouseButtons.Right And mExploType = ExploType.Complet Then TreeView1.ContextMenu.Show(sender, New Point(e.X, e.Y))

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "TreeView1_MouseUp")
        End Try

    End Sub


    ''' <summary>
    ''' The file menu opens only in Complet mode; its handler reads FocusedItem and the selected
    ''' tree node.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles ListView1.MouseUp

        If e.Button = MouseButtons.Right And mExploType = ExploType.Complet Then
            ListView1.ContextMenu.Show(sender, New Point(e.X, e.Y))
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's position in the menu built by DefineMenu: 0 opens like a
    ''' double click, 1 deletes after confirmation and removes the file from the list and FIs2, 2
    ''' renames keeping the extension, and 4 rereads the shown folder; position 3 is the separator.
    ''' </summary>
    Public Sub MenuListView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Chemin As String
        Dim NomFichier As String
        Try
            Chemin = DeterminerCheminDossier(TreeView1.SelectedNode)
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Information, "MenuListView_Click")
            Exit Sub
        End Try
        If Not ListView1.FocusedItem Is Nothing Then NomFichier = ListView1.FocusedItem.Text

        Select Case CType(sender, MenuItem).Index
            Case 0

                If Not ListView1.FocusedItem Is Nothing Then ListView1_DoubleClick(sender, e)
            Case 1
                If Not ListView1.FocusedItem Is Nothing Then
                    If IO.File.Exists(Chemin & NomFichier) Then
                        If MsgBox("Voulez vous réellement supprimer le fichier :" & vbCrLf & Chemin & NomFichier, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                            Try
                                IO.File.Delete(Chemin & NomFichier)
                                Me.ListView1.FocusedItem.Remove()
                                FIs2.Remove(NomFichier)

                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.Information, "Problème")
                            End Try
                        End If
                    End If
                End If
            Case 2
                If Not ListView1.FocusedItem Is Nothing Then
                    'Renommer
                    Dim NewNom As String = InputBox("Entrez le nouveau nom de fichier", "Renommer un fichier", NomFichier.Substring(0, NomFichier.LastIndexOf(".")))
                    If Not NewNom = "" AndAlso IO.File.Exists(Chemin & NomFichier) Then
                        Try
                            ' Copy then Delete moves the file within the folder; Copy fails when
                            ' the target name already exists, ending the rename with a message
                            ' before the list item and FIs2 change.
                            IO.File.Copy(Chemin & NomFichier, Chemin & NewNom & NomFichier.Substring(NomFichier.LastIndexOf(".")))
                            IO.File.Delete(Chemin & NomFichier)
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Information, "Problème")
                            Exit Sub
                        End Try


                        Me.ListView1.FocusedItem.Text = NewNom & NomFichier.Substring(NomFichier.LastIndexOf("."))
                        Me.FIs2.Rename(NomFichier, NewNom & NomFichier.Substring(NomFichier.LastIndexOf(".")))

                    End If
                End If
            ' Rafraichir clears mRepEnCours so the folder is reread even if unchanged.
            Case 4

                If IO.Directory.Exists(mRepEnCours) Then Rafraichir(mRepEnCours)
        End Select

    End Sub
    ''' <summary>
    ''' Acts on TreeView1.SelectedNode. For drive-branch folders the path is the FullPath after the
    ''' 24-character prefix, and positions 0, 3, 4 and 5 add a library, create, delete or rename the
    ''' folder; for top-level library nodes positions 1 and 2 delete or rename the library, while
    ''' deeper library folders only show a message.
    ''' </summary>
    Public Sub MenuTreeView_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Chemin As String
        Dim Result As MsgBoxResult
        Dim TmpNode As TreeNode = TreeView1.SelectedNode
        If TmpNode.FullPath.StartsWith("Bureau\Poste de travail\") Then
            Chemin = TmpNode.FullPath.Substring(24)
            If IO.Directory.Exists(Chemin) Then
                Select Case CType(sender, MenuItem).Index
                    Case 0
                        Dim NomLib As String = InputBox("Entrez un nouveau nom de librairie", "Librairie")
                        ' Added only when the name is non-empty and not already known in upper
                        ' case; the branch is then rebuilt from the configuration.
                        If Not CONFIG.GENERAL.Libs.NomExist(NomLib.ToUpper) And Not NomLib = "" Then
                            CONFIG.GENERAL.Libs.Add(NomLib, Chemin)
                            RefreshLibrairies()
                            TreeView1.Refresh()
                        End If
                    Case 3
                        'Ajouter Répertoire
                        Dim RepName As String = InputBox("Entrez un nouveau nom de dossier", "Créer un dossier")
                        If Not RepName = "" Then
                            If Not IO.Directory.Exists(Chemin & "\" & RepName) Then
                                IO.Directory.CreateDirectory(Chemin & "\" & RepName)
                                ' Only a bare label is added, with no icon or placeholder; a later
                                ' ListeRep keeps it because AlReadyAdd finds its name.
                                TmpNode.Nodes.Add(RepName)
                            End If
                        End If
                    Case 4
                        Result = MsgBox("Voulez vous réellement supprimer ce dossier :" & vbCrLf & Chemin, MsgBoxStyle.OkCancel)
                        If Result = MsgBoxResult.Ok Then
                            Try
                                ' Directory.Delete without the recursive flag fails on a non-empty
                                ' folder and the message shows the error; the tree is repainted
                                ' either way.
                                IO.Directory.Delete(Chemin)
                                TmpNode.Remove()
                            Catch ex As Exception
                                MsgBox(ex.Message, MsgBoxStyle.Information, "Problème")
                            Finally
                                TreeView1.Refresh()
                            End Try


                        End If
                    Case 5

                        Dim NomDir As String = InputBox("Entrez un nouveau nom de dossier", "Renommer un dossier")
                        If Not NomDir = "" Then
                            Dim tmpCh As String
                            ' tmpCh keeps the parent path with its trailing '\', so 'C:\Temp\Old'
                            ' renamed to 'New' moves to 'C:\Temp\New'.
                            tmpCh = Chemin.Substring(0, Chemin.LastIndexOf("\") + 1)
                            If Not IO.Directory.Exists(tmpCh & NomDir) Then
                                IO.Directory.Move(Chemin, tmpCh & NomDir)
                                ' The new name is added as a bare label at the end of the parent's
                                ' children, then the old node is removed.
                                TmpNode.Parent.Nodes.Add(NomDir)
                                TmpNode.Remove()
                            Else
                                MsgBox("Le dossier " & tmpCh & NomDir & " existe déja !", MsgBoxStyle.Exclamation)
                            End If

                        End If
                End Select

            End If
        ElseIf TmpNode.FullPath.StartsWith("Bureau\Librairies\") Then
            Chemin = TmpNode.FullPath.Substring(18)
            If Chemin.IndexOf("\") > -1 Then

                MsgBox("Vous ne pouvez manipulez que les librairies, pas les sous répertoires. Passez par le Poste de Travail.", MsgBoxStyle.Information)

            Else
                Select Case CType(sender, MenuItem).Index
                    ' The node is removed before the library leaves the configuration; the branch
                    ' is not rebuilt here.
                    Case 1 'Supprimer Libs
                        Result = MsgBox("Voulez vous réellement supprimer cette librairie :" & vbCrLf & Chemin, MsgBoxStyle.OkCancel)
                        If Result = MsgBoxResult.Ok Then
                            TmpNode.Remove()
                            CONFIG.GENERAL.Libs.Remove(Chemin)

                        End If
                    Case 2
                        ' The old node is removed, the configuration renamed and saved,
                        ' RenameLibrairie notifies listeners and RefreshLibrairies rebuilds the
                        ' node under the new name. Unlike label editing, the name here is neither
                        ' validated nor upper-cased.
                        Dim NomLib As String = InputBox("Entrez un nouveau nom de librairie à la place de " & Chemin, "Renommer une librairie")
                        If Not NomLib = "" Then
                            TmpNode.Remove()
                            CONFIG.GENERAL.Libs.Rename(Chemin, NomLib)
                            ClasseCONFIG.Save()
                            RaiseEvent RenameLibrairie(Chemin, NomLib)
                            RefreshLibrairies()
                        End If

                End Select

            End If

        End If

    End Sub
    ''' <summary>
    ''' Each menu sends every click to one handler that tells items apart by MenuItem.Index, so
    ''' inserting or reordering items here shifts the Select Case positions in MenuListView_Click,
    ''' MenuTreeView_Click and InitContextMenu.
    ''' </summary>
    Public Sub DefineMenu()
        Dim Event1 As New EventHandler(AddressOf MenuListView_Click)
        Dim Event2 As New EventHandler(AddressOf MenuTreeView_Click)
        Dim MenuListView As ContextMenu = New ContextMenu
        MenuListView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ouvrir", Event1, Shortcut.None))
        MenuListView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Supprimer", Event1, Shortcut.None))
        MenuListView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Renommer", Event1, Shortcut.None))
        MenuListView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        MenuListView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Rafraîchir", Event1, Shortcut.None))
        ListView1.ContextMenu = MenuListView
        Dim MenuTreeView As ContextMenu = New ContextMenu
        MenuTreeView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Ajouter dans les librairies", Event2, Shortcut.None))
        MenuTreeView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Supprimer la librairie", Event2, Shortcut.None))
        MenuTreeView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Renommer la librairie", Event2, Shortcut.None))
        MenuTreeView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Créer un dossier", Event2, Shortcut.None))
        MenuTreeView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Supprimer le dossier", Event2, Shortcut.None))
        MenuTreeView.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, "Renommer le dossier", Event2, Shortcut.None))

        TreeView1.ContextMenu = MenuTreeView

    End Sub
#Region "Gestion des fichiers"

    ''' <summary>
    ''' Rereads the folder only when the name after the last '\' holds a '.': 'C:\Temp\a.txt'
    ''' rereads 'C:\Temp', while 'C:\Temp\New folder' is ignored. The three handlers below follow
    ''' the same rule.
    ''' </summary>
    Private Sub FSW_Created(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Created
        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If
    End Sub
    Private Sub FSW_Deleted(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Deleted
        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If
    End Sub
    Private Sub FSW_Changed(ByVal sender As Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Changed
        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If
    End Sub
    ''' <summary>
    ''' For a rename the new path decides, so renaming 'a.txt' to 'b' triggers no reread.
    ''' </summary>
    Private Sub FSW_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FSW.Renamed
        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If
    End Sub
    ''' <summary>
    ''' Replaces the watcher with a new one on Path for file name and last-write changes;
    ''' SynchronizingObject = Me makes its events run on the control's thread, which they need to
    ''' touch ListView1. A missing folder keeps the previous watcher.
    ''' </summary>
    Private Sub GestionFSW(ByVal Path As String)

        If IO.Directory.Exists(Path) Then
            If FSW IsNot Nothing Then FSW.Dispose()
            FSW = New System.IO.FileSystemWatcher(Path, "*.*")
            FSW.SynchronizingObject = Me
            FSW.NotifyFilter = CType(0, System.IO.NotifyFilters)
            FSW.NotifyFilter = System.IO.NotifyFilters.FileName Or System.IO.NotifyFilters.LastWrite
            FSW.EnableRaisingEvents = True

        End If
    End Sub
    ''' <summary>
    ''' Pauses the watcher while the list is rebuilt, clears mRepEnCours to force a full reread and
    ''' adds the '\' that AfficherContenuDossier expects; errors are ignored and watching resumes
    ''' afterwards.
    ''' </summary>
    Private Sub FSW_ListeFichiers(ByVal Path As String)
        FSW.EnableRaisingEvents = False
        If IO.Directory.Exists(Path) Then
            Try
                mRepEnCours = ""
                AfficherContenuDossier(Path & "\")
            Catch ex As Exception
            End Try
        End If
        FSW.EnableRaisingEvents = True
    End Sub

#End Region

    ''' <summary>
    ''' Starts the slide-out: the control is undocked at full parent height, so Parent must be set,
    ''' and its width is stored in mMaxWidth as the end point mTimer_Tick uses.
    ''' </summary>
    Public Sub Reduit()

        Me.Top = 0
        Me.Height = Me.Parent.Height
        Me.Dock = DockStyle.None
        Me.mMaxWidth = Me.Width
        mModeDeroulant = ModeDeroulant.Reduction
        Me.mTimer.Start()

    End Sub
    ''' <summary>
    ''' Starts the slide-in only when hidden, relying on mMaxWidth stored by an earlier Reduit.
    ''' </summary>
    Public Sub Agrandit()

        If Not Me.Visible Then
            mModeDeroulant = ModeDeroulant.Agrandissement
            Me.Visible = True
            Me.mTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Moves the control 20 pixels per tick. Sliding in stops when the right edge reaches mMaxWidth
    ''' and docks it left at 0; sliding out stops once the right edge is at or left of 0 and hides
    ''' it at -mMaxWidth. With width 200, a slide-out from Left 0 takes 10 moves and hides on the
    ''' 11th tick.
    ''' </summary>
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick

        Select Case mModeDeroulant
            Case ModeDeroulant.Agrandissement
                If Me.Left + Me.Width < mMaxWidth Then
                    Me.Left = Me.Left + 20
                Else
                    Me.Left = 0
                    Me.Dock = DockStyle.Left
                    Me.mTimer.Stop()
                End If
            Case ModeDeroulant.Reduction
                If Me.Left + Me.Width > 0 Then
                    Me.Left = Me.Left - 20
                Else
                    Me.Visible = False
                    Me.Left = -mMaxWidth
                    Me.mTimer.Stop()
                End If
        End Select


    End Sub

    ''' <summary>
    ''' Raises this control's MouseEnter when the pointer enters the tree, so hosts can watch one
    ''' event for both inner views.
    ''' </summary>
    Private Sub TreeView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub

    ''' <summary>
    ''' Same forwarding for the file list.
    ''' </summary>
    Private Sub ListView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub
#End Region
End Class
