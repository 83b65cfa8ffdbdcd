' Provides a file explorer user control with a tree of libraries and drives and a file list for
' the selected folder. Selecting or expanding a tree node maps its FullPath to a disk folder
' through DeterminerCheminDossier. It then adds child folder nodes through ListeRep and addnode,
' and fills the list through AfficherContenuDossier, which caches the folder's matching files in
' FIs2 and keeps icons per extension. A FileSystemWatcher on the shown folder reloads the list
' when files change, and double-clicks and context menus raise events chosen by file extension or
' act on files, folders and configured libraries. TypeExplo must be set before Init_Explorateur
' runs, and a timer slides the control in and out horizontally.
Imports Selrazo.Config
Imports System.IO
Imports System.Runtime.InteropServices

Public Class Explo_old2
    Inherits System.Windows.Forms.UserControl

#Region "CONSTRUCTEURS "
    ''' <summary>
    ''' The slide timer starts stopped with a 1 ms interval; Reduit and Agrandit start it, and
    ''' mTimer_Tick stops it when the slide ends.
    ''' </summary>
    Sub New()
        MyBase.New()
        InitializeComponent()
        mTimer = New Timer
        mTimer.Interval = 1
        mTimer.Enabled = False
    End Sub


    ''' <summary>
    ''' The context menus are built on Load, so they exist before TreeView1_MouseUp and
    ''' ListView1_MouseUp try to show them.
    ''' </summary>
    Private Sub Explo_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DefineMenu()

    End Sub

    ''' <summary>
    ''' Builds the fixed tree icons, the library and drive branches and the list columns for the
    ''' mode held in mExploType. The filter is stored even when the configuration is missing, but
    ''' everything after that check is skipped. The tree must already have a root node with two
    ''' children: the first receives the libraries and the second receives the drives.
    ''' </summary>
    Sub Init_Explorateur(ByVal Filter As String)
        'MAJ
        mFilterPattern = Filter

        'INITIALISATION DES IMAGES DES FICHIERS
        Dim StrLec As String
        ' The library code below reads Déclarations.CONFIG.GENERAL, so nothing is built without a
        ' configuration.
        If Déclarations.CONFIG Is Nothing Then Exit Sub

        'LOCALISATION DU LECTEUR CONTENANT WINDOWS (LECTEUR PAR DEFAUT)
        For Each StrLec In Environment.GetLogicalDrives()
            ' Picks the first drive, other than A:\, that has a Windows folder; its explorer.exe
            ' is used below for the computer icon.
            If StrLec <> "A:\" Then
                If Directory.Exists(StrLec & "Windows") Then
                    mWindowsLecteur = StrLec
                    Exit For
                End If

            End If
        Next


        ' In complete mode six images are appended in a fixed order, giving indexes 0 desktop, 1
        ' documents, 2 libraries, 3 graphics, 4 classes and 5 computer, assuming ImageList2 starts
        ' empty. The node ImageIndex values set below rely on this order, and addnode later
        ' appends its per-folder icons after these six.
        If mExploType = ExploType.Complet Then
            'Bureau
            Try
                ImageList2.Images.Add(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf"))
            Catch ex As Exception
                ' Any failure to read a shell icon falls back to image 18 of IL16, so one image is
                ' still added and the indexes that follow keep their positions.
                ImageList2.Images.Add(New Bitmap(IL16.Images(18)))
            End Try


            'Documents
            Try
                ImageList2.Images.Add(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.Personal)))
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(IL16.Images(18)))
            End Try

            'Librairies
            ImageList2.Images.Add(New Bitmap(IL16.Images(27)))
            'Graphiques
            ImageList2.Images.Add(New Bitmap(IL16.Images(12)))
            'Classe
            ImageList2.Images.Add(New Bitmap(IL16.Images(30)))

            'Poste de travail
            Try
                ImageList2.Images.Add(GetIcon(mWindowsLecteur + "Windows\explorer.exe"))
            Catch ex As Exception
                'Pas de lecteur, pas de lecteur de réseaux
                ImageList2.Images.Add(New Bitmap(IL16.Images(18)))
            End Try

            ' These indexes refer to the six images just added; addnode has not yet appended any
            ' folder icons at this point.
            TreeView1.Nodes(0).ImageIndex = 0                                   'BUREAU
            TreeView1.Nodes(0).Nodes(0).ImageIndex = 2                          'MES DOCUMENTS
            TreeView1.Nodes(0).Nodes(1).ImageIndex = 5                          'POSTE DE TRAVAIL

        ElseIf mExploType = ExploType.Librairies Then

            'Bureau
            Try
                ImageList2.Images.Add(GetIcon(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Microsoft\Internet Explorer\Quick Launch\Bureau.scf"))
            Catch ex As Exception
                ImageList2.Images.Add(New Bitmap(IL16.Images(18)))
            End Try


            'Librairies
            ImageList2.Images.Add(New Bitmap(IL16.Images(27)))

            'Poste de travail
            Try
                ImageList2.Images.Add(GetIcon(mWindowsLecteur + "Windows\explorer.exe"))
            Catch ex As Exception
                'Pas de lecteur, pas de lecteur de réseaux
                ImageList2.Images.Add(New Bitmap(IL16.Images(18)))
            End Try

            ' With only three images, the indexes are 0 desktop, 1 libraries and 2 computer. The
            ' first branch is relabelled "Librairies" and given index 1, and the second branch is
            ' removed, so the tree holds only libraries.
            TreeView1.Nodes(0).ImageIndex = 0                                   'BUREAU
            TreeView1.Nodes(0).Nodes(0).ImageIndex = 1                          'MES DOCUMENTS
            TreeView1.Nodes(0).Nodes(0).Text = "Librairies"
            TreeView1.Nodes(0).Nodes(1).Remove()

        End If

        'INIT TREEVIEW
        If mExploType = ExploType.Librairies Then

            ' Library mode fills only the library branch and lists no drives.
            RefreshLibrairies()

            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Taille"), 80, HorizontalAlignment.Right)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 150, HorizontalAlignment.Left)

            TreeView1.Nodes(0).Expand()
            TreeView1.Nodes(0).Nodes(0).Expand()

        Else

            ' Libraries are added before drives, and both go through addnode, so their icons are
            ' appended after the fixed ones in ImageList2.
            RefreshLibrairies()
            AjoutLecteurs()

            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Taille"), 80, HorizontalAlignment.Right)
            ListView1.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 150, HorizontalAlignment.Left)

            TreeView1.Nodes(0).Nodes(1).Expand()

            'SELECTION DU DOSSIER DES DOCUMENT
            Try
                ' Selecting the first library, if one exists, raises AfterSelect and fills the
                ' list. With no library the indexing throws, and the empty Catch leaves nothing
                ' selected.
                TreeView1.SelectedNode = TreeView1.Nodes(0).Nodes(0).Nodes(0)
            Catch ex As Exception
            End Try

        End If
    End Sub

#End Region

    ''' <summary>
    ''' Chooses between the full explorer with drives and context menus (Complet) and a library-only
    ''' view (Librairies). Init_Explorateur and the MouseUp handlers read this value.
    ''' </summary>
    Public Enum ExploType
        Complet
        Librairies
    End Enum

#Region "EVENEMENTS"
    Event Infolog(ByVal Message As String)
    Event AffichePanel(ByVal Index As Short, ByVal Message As String)
    ''' <summary>
    ''' Each *_DblClick event carries the folder path and the file name; ListView1_DoubleClick picks
    ''' which one to raise from the file extension.
    ''' </summary>
    Event IMG_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event SCHEMA_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event CARTE_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MIGTITRE_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event SELRAZO_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MIGLGD_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MAT_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MMG_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MSH_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MIP_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MIV_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MIS_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event MIR_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event XLS_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event RAPP_DblClick(ByVal Path As String, ByVal Fichier As String)
    Event Autre_DblClick(ByVal Path As String, ByVal Fichier As String)
    ''' <summary>
    ''' Raised after the configuration entry has been renamed, with the old and new names.
    ''' </summary>
    Event RenameLibrairie(ByVal OldName As String, ByVal NewName As String)
    ''' <summary>
    ''' Handlers set IsDatabase by reference; addnode asks this for each library node to choose a
    ''' database symbol instead of a folder icon.
    ''' </summary>
    Event GetIsDatabase(ByVal Name As String, ByRef IsDatabase As Boolean)
    Event MouseEnter(ByVal Sender As Object, ByVal e As System.EventArgs)

#End Region


#Region "VARIABLES MEMBRES"
    '*******************************
    '*** DEFINITION DES VARIABLES ***
    '*******************************
    Dim mExploType As ExploType

    ''' <summary>
    ''' The slide timer is driven by mModeDeroulant; see Reduit, Agrandit and mTimer_Tick.
    ''' </summary>
    Private WithEvents mTimer As Timer
    Private mModeDeroulant As ModeDeroulant = ModeDeroulant.Reduction 'Glisser Droit=0 Glisser Gauche=1
    Private NodeExiste As Boolean
    ''' <summary>
    ''' Holds the result of the last SousRepVerif call, which the next addnode reads to decide
    ''' whether to add a placeholder child. The two calls must stay paired in that order.
    ''' </summary>
    Private SousRepExiste As Boolean
    Private ExtOk As Boolean
    Private Numicone As Integer
    ''' <summary>
    ''' GestionFSW recreates this watcher for each folder shown, so only one folder is watched at a
    ''' time.
    ''' </summary>
    Private WithEvents FSW As FileSystemWatcher           'To Watch files SystemChanges
    ''' <summary>
    ''' Caches the shown folder's files that pass the filter; it is reused while the folder and its
    ''' file count stay the same.
    ''' </summary>
    Private FIs2 As New MyFileInfoArray
    ''' <summary>
    ''' Names the folder whose files are in FIs2. Setting it to Nothing or "" forces the next
    ''' AfficherContenuDossier call to rebuild the cache.
    ''' </summary>
    Private mRepEnCours As String
    Private mLNom() As String
    Private mLTaille() As Integer
    Private mLDate() As Date
    Private mOrdre() As Integer
    Private mWindowsLecteur As String
    ''' <summary>
    ''' Semicolon-separated patterns such as "*.MIC;*.MIP", which IsExtensionOK reduces to bare
    ''' extensions.
    ''' </summary>
    Private mFilterPattern As String
    ''' <summary>
    ''' The current sort key and direction are changed by ListView1_ColumnClick and applied to FIs2
    ''' each time the list is displayed.
    ''' </summary>
    Private mTri As SortType = SortType.Noms
    Private mTriOrdre As SortOrdre = SortOrdre.Ascending
    ''' <summary>
    ''' Width the control slides back to when growing; Reduit records the current width here before
    ''' shrinking.
    ''' </summary>
    Private mMaxWidth As Integer = 200
    ''' <summary>
    ''' Node that was under the cursor at the last tree MouseUp; MenuTreeView_Click acts on it
    ''' rather than on the selected node.
    ''' </summary>
    Private mNodeMenu As TreeNode

    ''' <summary>
    ''' Icons by extension for the shown folder. An extension whose icon failed has an index in
    ''' HashIconeIndex but no entry here.
    ''' </summary>
    Private HashIco As New Hashtable
    ''' <summary>
    ''' ImageList1 index by extension, cleared together with ImageList1 whenever the folder cache is
    ''' rebuilt.
    ''' </summary>
    Private HashIconeIndex As New Hashtable
#End Region

#Region "METHODES PUBLIQUES"

    Public Function GetIL16() As ImageList
        Return IL16
    End Function

    Public Function GetImageListTree() As ImageList
        Return ImageList1
    End Function

    ''' <summary>
    ''' Must be set before Init_Explorateur, which builds a different tree for each value; changing
    ''' it later does not rebuild the tree.
    ''' </summary>
    Public Property TypeExplo() As ExploType
        Get
            Return mExploType
        End Get
        Set(ByVal value As ExploType)
            mExploType = value
        End Set
    End Property


#End Region


 

#Region "SPLITTER"
    ''' <summary>
    ''' In the top orientation the tree and list are stacked, with the list filling the remaining
    ''' space. Otherwise the list is hidden and the tree takes the whole control.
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
    ''' Only the splitter is repainted on resize.
    ''' </summary>
    Sub Explorateur_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Splitter1.Invalidate()
    End Sub

#End Region

#Region "GESTION DES LIBRAIRIES"

    ''' <summary>
    ''' Adds one node per existing drive under the second branch, labelled without the trailing
    ''' backslash, so "C:\" becomes "C:". DeterminerCheminDossier adds the backslash back when the
    ''' node is read. SousRepVerif runs first because addnode reads its result.
    ''' </summary>
    Private Sub AjoutLecteurs()
        Dim StrLec As String
        For Each StrLec In System.Environment.GetLogicalDrives()
            If Directory.Exists(StrLec) Then
                SousRepVerif(StrLec)
                addnode(StrLec.TrimEnd("\"c), TreeView1.Nodes(0).Nodes(1), StrLec)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the library branch from the configuration, one node per library name using its
    ''' configured folder. The whole branch is cleared first, so any sublevels already shown under
    ''' it are dropped.
    ''' </summary>
    Private Sub RefreshLibrairies()
        'SUPPRESSION DE SLIBRAIRIES
        TreeView1.Nodes(0).Nodes(0).Nodes.Clear()
        'AJOUT DES LIBRAIRIES
        For Each Kvp As KeyValuePair(Of String, String) In Déclarations.CONFIG.GENERAL.Libs
            SousRepVerif(Kvp.Value)
            addnode(Kvp.Key, TreeView1.Nodes(0).Nodes(0), Kvp.Value)
        Next
    End Sub

    ''' <summary>
    ''' Returns the direct child of N whose text equals Text, or Nothing; only one level is
    ''' searched.
    ''' </summary>
    Function NodeExist(ByVal N As TreeNode, ByVal Text As String) As TreeNode
        For Each child As TreeNode In N.Nodes
            ' This is a case-insensitive match on the whole node text, so "LIB" does not match
            ' "MYLIB".
            If child.Text.ToUpper = Text.ToUpper Then Return child
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Does nothing if a library node with that name already exists. After the node is added,
    ''' RefreshLibrairies rebuilds the branch from the configuration.
    ''' </summary>
    Public Sub AddLib(ByVal Chemin As String, ByVal Nom As String)
        Dim N As TreeNode = NodeExist(TreeView1.Nodes(0).Nodes(0), Nom)
        If N Is Nothing Then
            addnode(Nom, TreeView1.Nodes(0).Nodes(0), Chemin & "\")
            RefreshLibrairies()
        End If
    End Sub

    ''' <summary>
    ''' Removes the first library node whose name matches, ignoring case, and rebuilds the branch.
    ''' The loop exits at once because the collection has just changed.
    ''' </summary>
    Public Sub DelLib(ByVal Nom As String)
        Dim N As TreeNode
        For Each N In TreeView1.Nodes(0).Nodes(0).Nodes
            If N.Text.ToUpper = Nom.ToUpper Then
                N.Remove()
                RefreshLibrairies()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Renames a library through an in-place edit. Only direct library nodes pass, and the new
    ''' label must pass IsValidNomVariableMMT and a confirmation. The configuration entry is then
    ''' renamed to the upper-cased label, saved and announced through RenameLibrairie, and the
    ''' branch is rebuilt.
    ''' </summary>
    Private Sub TreeView1_AfterLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.AfterLabelEdit
        If Not IsLibrairieNode(e.Node) Then e.CancelEdit = True : Exit Sub 'etre sur de sa librairie
        Dim N As TreeNode = e.Node
        ' FullPath still holds the old label during AfterLabelEdit. Removing the 18-character
        ' prefix "Bureau\Librairies\" from "Bureau\Librairies\MAPS" leaves "MAPS".
        Dim OldName As String = N.FullPath.Substring(18)
        ' An edit that changes nothing gives a Nothing label, which VB compares equal to "", so it
        ' is cancelled like an empty label.
        If Not e.Label = "" Then
            If IsValidNomVariableMMT(e.Label) Then
                If LANGMESSAGES.GetOkCancel(LANGMESSAGES.GetStringByNumber("Controls.7", "NEW", e.Label.ToUpper), "LIB", OldName) = DialogResult.OK Then
                    Déclarations.CONFIG.GENERAL.mLibs.Rename(OldName, e.Label.ToUpper)
                    Configuration.MyCONFIG.Save()
                    RaiseEvent RenameLibrairie(OldName, e.Label.ToUpper)
                    ' Rebuilding replaces the edited node, so the name shown is the upper-cased
                    ' one stored in the configuration.
                    RefreshLibrairies()
                Else
                    e.CancelEdit = True
                End If
            Else
                LANGMESSAGES.GetAvertissement("Controls.6", "LIB", e.Label.ToUpper)
                e.CancelEdit = True
            End If
        Else
            e.CancelEdit = True
        End If
    End Sub

    ''' <summary>
    ''' Stops edits from starting on anything but a library node; AfterLabelEdit checks again.
    ''' </summary>
    Private Sub TreeView1_BeforeLabelEdit(ByVal Sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles TreeView1.BeforeLabelEdit
        If Not IsLibrairieNode(e.Node) Then e.CancelEdit = True
    End Sub

    ''' <summary>
    ''' Refuses a label that is empty or contains only spaces.
    ''' </summary>
    Private Sub TreeView1_ValidateLabelEdit(ByVal sender As System.Object, ByVal e As ValidateLabelEditEventArgs) Handles TreeView1.ValidateLabelEdit
        If e.Label.Trim = "" Then e.Cancel = True : Exit Sub

    End Sub

    ''' <summary>
    ''' True only for a direct child of the library branch whose name is in the configuration. For
    ''' example, "Bureau\Librairies\MAPS" qualifies if MAPS is configured, but
    ''' "Bureau\Librairies\MAPS\SUB" does not, because a backslash remains after the prefix.
    ''' </summary>
    Public Function IsLibrairieNode(ByVal N As TreeNode) As Boolean
        If N.FullPath.StartsWith("Bureau\Librairies\") = False Then Return False
        Dim NomLib As String = N.FullPath.Substring(18)
        If NomLib.IndexOf("\") <> -1 Then Return False
        Return Déclarations.CONFIG.GENERAL.Libs.NomExist(NomLib)
    End Function
#End Region

#Region "TREEVIEW"
    ''' <summary>
    ''' Only drive and library nodes fill the list. DeterminerCheminDossier also publishes the path
    ''' through AffichePanel, and any I/O failure is shown as a warning.
    ''' </summary>
    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If Not TreeView1.SelectedNode Is Nothing Then
            ' VB compares a Nothing FullPath equal to "", so an empty path is skipped.
            If Not TreeView1.SelectedNode.FullPath = Nothing Then

                If TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Poste de travail\") Or TreeView1.SelectedNode.FullPath.StartsWith("Bureau\Librairies\") Then
                    Try
                        Dim Chemin As String = DeterminerCheminDossier(e.Node)
                        'VIDER LISTVIEW
                        ListView1.Items.Clear()

                        'SI LE CHEMIN EST VIDE CELA N'EST PAS UN LECTEUR
                        If Chemin = "" Then Exit Sub
                        ' The selection icon follows the node's own icon instead of a single fixed
                        ' image.
                        TreeView1.SelectedImageIndex = e.Node.ImageIndex
                        'DETERMINE SI LES NOEUDS CONTIENNENT DES DOSSIERS
                        ListeRep(e.Node, Chemin)
                        'CREATION DU LISTVIEW

                        AfficherContenuDossier(Chemin)
                        'GESTION DES FSW
                        GestionFSW(Chemin)
                    Catch ex As Exception
                        LANGMESSAGES.GetAvertissement(ex.Message)
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Expanding a node replaces its placeholder with real subfolders; nodes whose path maps to ""
    ''' are left alone.
    ''' </summary>
    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        Try
            Dim Chemin As String = DeterminerCheminDossier(e.Node)
            If Not Chemin = "" Then ListeRep(e.Node, Chemin)

        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps a node's FullPath to a folder path by removing a known prefix: "Bureau\Mes documents"
    ''' is 20 characters, "Bureau\Librairies\" is 18 and "Bureau\Poste de travail\" is 24. Branch
    ''' roots and the classes and graphics branches give "", which callers treat as having no
    ''' folder.
    ''' </summary>
    Private Function DeterminerCheminDossier(ByVal Parent As TreeNode) As String
        Dim Chemin As String
        If Parent.FullPath.StartsWith("Bureau\Mes documents") Then
            Chemin = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + Parent.FullPath.Substring(20)
        ElseIf Parent.FullPath.StartsWith("Bureau\Librairies") Then
            ' The library branch itself has no folder.
            If Parent.FullPath = "Bureau\Librairies" Then Chemin = "" : Exit Function
            'DETERMINE LA LIBRAIRIE
            Dim NomLib As String = Parent.FullPath.Substring(18)
            ' For "Bureau\Librairies\MAPS\SUB", NomLib is "MAPS\SUB". MAPS is looked up in the
            ' configuration and "\SUB\" is appended to its folder.
            If NomLib.IndexOf("\") > -1 Then
                Chemin = Déclarations.CONFIG.GENERAL.Libs.Item(NomLib.Substring(0, NomLib.IndexOf("\"))) & NomLib.Substring(NomLib.IndexOf("\")) & "\"
            Else
                Chemin = Déclarations.CONFIG.GENERAL.Libs.Item(NomLib) & "\"
            End If
        ElseIf Parent.FullPath.StartsWith("Bureau\Classes") Then
            Chemin = ""
        ElseIf Parent.FullPath.StartsWith("Bureau\Graphiques") Then
            Chemin = ""
        ElseIf Parent.FullPath = "Bureau\Poste de travail" Then
            Chemin = ""
        ElseIf Parent.FullPath.StartsWith("Bureau\Poste de travail\") Then
            ' A drive node "C:" has FullPath "Bureau\Poste de travail\C:", which gives "C:\";
            ' deeper nodes give paths such as "C:\Data\".
            Chemin = Parent.FullPath.Substring(24) & "\"
        Else
            ' Any other node is read as relative to the desktop folder. The root "Bureau" gives
            ' the desktop folder itself, because Substring(6) is then empty.
            Chemin = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory) + Parent.FullPath.Substring(6)
        End If

        ' Panel 0 receives the folder and panel 1 is cleared; ListView1_DoubleClick later puts the
        ' file name in panel 1.
        RaiseEvent AffichePanel(0, Chemin)
        RaiseEvent AffichePanel(1, "")
        Return Chemin
    End Function

    ''' <summary>
    ''' Adds a node for each direct subfolder not already shown, then removes the placeholder that
    ''' addnode created. Failures, including a parent with no children, are swallowed, so an
    ''' unreadable folder simply stays unexpanded.
    ''' </summary>
    Private Sub ListeRep(ByVal parent As TreeNode, ByVal Chemin As String)
        Dim D As New DirectoryInfo(Chemin)
        Try
            Dim RepNext As String
            Dim NomNext As String
            For Each RepNext In Directory.GetDirectories(Chemin)
                D = New DirectoryInfo(RepNext)
                ' Comparing the attribute text keeps only folders whose attributes are exactly
                ' Directory, so hidden, system or read-only folders are not added.
                If D.Attributes.ToString = FileAttributes.Directory.ToString Then
                    NomNext = RepNext.Substring(RepNext.LastIndexOf("\") + 1)
                    ' Must come before addnode, which reads SousRepExiste to decide whether to add
                    ' a placeholder.
                    SousRepVerif(RepNext)
                    If Not AlReadyAdd(parent, NomNext) Then
                        addnode(NomNext, parent, RepNext)
                    End If
                End If
            Next
            'UN TMP NODE CREER PAR LE TREEVIEW POURRIT ÊTRE TROUVER ON LE DEPLACE
            If parent.Nodes(0).Text = "TmpNodeCrééParLeTreeView" Then
                ' The placeholder is first because addnode adds it to a node that has no other
                ' children; real folders are appended after it.
                parent.Nodes.Item(0).Remove()
            End If

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when some child's text ends with the folder name, ignoring case, so repeated
    ''' expansions do not add the same folder twice.
    ''' </summary>
    Private Function AlReadyAdd(ByVal Parent As TreeNode, ByVal Chemin As String) As Boolean
        For Each Child As TreeNode In Parent.Nodes
            If Child.Text.ToUpper.EndsWith(Chemin.ToUpper) Then Return True
        Next
        Return False
    End Function
#End Region

#Region "TRAITEMENTS SOUS REPERTOIRES"
    ''' <summary>
    ''' Sets the shared SousRepExiste flag to whether Chemin has at least one subfolder, stopping at
    ''' the first one found. An unreadable folder leaves the flag False.
    ''' </summary>
    Private Sub SousRepVerif(ByVal Chemin As String)
        '///////////////////////////////////////////////////
        'BUT : SAVOIR SI Chemin POSSEDE DES SOUS REPERTOIRES
        '///////////////////////////////////////////////////
        Dim RepNext As String
        Try
            SousRepExiste = False
            ' A:\ and E:\ are not read and are always reported as having subfolders.
            If Chemin = "A:\" Or Chemin = "E:\" Then SousRepExiste = True : Exit Sub
            Try
                For Each RepNext In Directory.GetDirectories(Chemin)
                    If Directory.Exists(RepNext) Then
                        SousRepExiste = True
                        Exit For
                    End If
                Next
            Catch T As Exception
            End Try

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds a node under parent and gives it an icon: the database symbol when a library handler
    ''' asks for it, otherwise the folder's shell icon, or IL16 image 18 if that fails. Every call
    ''' appends a new image, so ImageList2 grows with each node added. A placeholder child is added
    ''' when the preceding SousRepVerif found subfolders, which lets the node be expanded.
    ''' </summary>
    Private Sub addnode(ByVal nom As String, ByVal parent As TreeNode, ByVal Chemin As String)
        Dim child As TreeNode
        Try
            child = parent.Nodes.Add(nom)
            Dim IsDatabase As Boolean = False
            ' IsLibrairieNode reads the new child's FullPath, which is why the node is added
            ' before this check.
            If IsLibrairieNode(child) Then RaiseEvent GetIsDatabase(child.Text, IsDatabase)
            If IsDatabase = True Then
                ImageList2.Images.Add(Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
                ' The image just appended is the last one, so its index is Count - 1.
                child.ImageIndex = ImageList2.Images.Count - 1
            ElseIf Directory.Exists(Chemin) Then
                Try
                    Try
                        ImageList2.Images.Add(GetIcon(Chemin))
                    Catch ex As Exception
                        ImageList2.Images.Add(New Bitmap(IL16.Images(18)))
                    End Try
                    child.ImageIndex = ImageList2.Images.Count - 1
                Catch ex As Exception
                End Try
            End If
            ' ListeRep looks for this exact placeholder text and removes it when the node is
            ' expanded.
            If SousRepExiste = True Then child.Nodes.Add("TmpNodeCrééParLeTreeView")
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "LISTVIEW"
    ''' <summary>
    ''' Clearing mRepEnCours makes the next display rebuild the file cache even if the file count
    ''' has not changed.
    ''' </summary>
    Public Sub Rafraichir(ByVal Chemin As String)
        mRepEnCours = Nothing
        AfficherContenuDossier(Chemin)
    End Sub

    ''' <summary>
    ''' Shows the files of Chemin that match the filter, sorted by the current key. The FIs2 cache
    ''' and the icon tables are rebuilt only when the folder differs from mRepEnCours or the number
    ''' of files on disk differs from the number cached. Otherwise the cached entries are re-sorted
    ''' and redrawn. Chemin must end with a backslash, because file names are appended to it
    ''' directly.
    ''' </summary>
    Private Sub AfficherContenuDossier(ByVal Chemin As String)
        '///////////////////////////////////////////////////////
        'BUT : REMPLI LE LISTVIEW AVEC LE CONTENU D'UNE LIBRAIRIE
        '///////////////////////////////////////////////////////
        If Chemin = "" Then Exit Sub
        Dim FI As FileInfo()
        Dim D As DirectoryInfo = New DirectoryInfo(Chemin)
        'VERIFIE SI CHEMIN CONTIENT DES FICHIERS ET RECUPERE LE NBR
        Try
            ' An unreadable folder empties the cache and exits without touching the list.
            FI = D.GetFiles
        Catch ex As Exception
            FIs2.Clear()
            Exit Sub
        End Try

        'SI LE RÉPERTOIRE CHOISIT EST DIFFÉRENT OU SI LE NOMBRE DE FICHIER EST DIFFÉRENT
        If Chemin <> mRepEnCours Or FI.Length <> FIs2.Count Then

            HashIco.Clear()
            HashIconeIndex.Clear()
            ImageList1.Images.Clear()

            FIs2.Clear()

            mRepEnCours = Chemin
            'MAINTENANT, ON VÉRIFIE SI LES EXTENSIONS SELECTIONNÉES SONT PRÉSENTES
            If FI.Length = 0 Then FIs2.Clear() : ListView1.Items.Clear() : Exit Sub
            'DÉCLARATION DES FICHIERS PRÉSENTS
            Dim IconeIndex As Integer = 0
            ' Only extensions that pass IsExtensionOK are cached, and the first file of each
            ' extension supplies the icon shared by all files with that extension.
            For Each Fi_ As FileInfo In FI
                If IsExtensionOK(Fi_.Extension) Then
                    Dim MFI As New MyFileInfo(Fi_)

                    If Not HashIco.ContainsKey(Fi_.Extension) Then
                        Dim ico As Icon
                        Try
                            ico = GetIcon(Chemin & MFI.Name)
                            HashIconeIndex.Add(MFI.Extension, IconeIndex)
                            HashIco.Add(MFI.Extension, ico)
                            ImageList1.Images.Add(ico)
                            IconeIndex += 1
                        Catch ex As Exception
                            HashIconeIndex.Add(MFI.Extension, IconeIndex)
                            ' When an icon cannot be read, the fallback image still takes the next
                            ' ImageList1 slot so later indexes stay aligned, but HashIco gets no
                            ' entry.
                            ImageList1.Images.Add(New Bitmap(IL16.Images(18)))
                            IconeIndex += 1
                            ico = Nothing
                        End Try
                    End If

                    ' A missing HashIco entry reads as Nothing, so files of an extension whose
                    ' icon failed get index -1 and are not shown below.
                    If HashIco(MFI.Extension) Is Nothing Then
                        MFI.IconeIndex = -1
                    Else
                        MFI.IconeIndex = HashIconeIndex.Item(MFI.Extension)
                    End If

                    FIs2.Add(MFI)


                End If
            Next

        End If
        'A partir de maintenant, FIs contient des fichiers à JOURS

        FIs2.Sort(mTri, mTriOrdre)

        ' BeginUpdate and EndUpdate stop the list from repainting while it is refilled.
        ListView1.BeginUpdate()
        ListView1.Items.Clear()

        'ON REMPLIE ET TRIE LE LISTVIEW
        Dim Et As Boolean
        Dim LvItem As ListViewItem
        Dim MfiX As MyFileInfo

        For XX As Short = 0 To FIs2.Count - 1
            MfiX = CType(FIs2.Item(XX), MyFileInfo)
            Et = True
            LvItem = New ListViewItem(MfiX.Name)
            LvItem.SubItems.Add(MfiX.GetChaineLength)
            LvItem.SubItems.Add(MfiX.LastWriteTime.ToString)

            ' Only files with an icon index of zero or more are added to the list.
            If MfiX.IconeIndex >= 0 Then ListView1.Items.Add(LvItem).ImageIndex = MfiX.IconeIndex
        Next
        ListView1.EndUpdate()

    End Sub

    ''' <summary>
    ''' Removes every * from mFilterPattern, splits it on ";" and compares each part with the
    ''' extension, ignoring case. For example, "*.MIC;*.MIP" gives ".MIC" and ".MIP", so a file
    ''' extension of ".mic" matches.
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean
        '//////////////////////////////////////////////////////
        'BUT : SAVOIR SI L'EXTENSION PASSEE EN ENTRÉE EST OUAIS
        '//////////////////////////////////////////////////////

        'SUPPRESSION DES * DE mFilterPattern
        Dim L As String() = mFilterPattern.Replace("*", "").Split(";"c)
        For X As Integer = 0 To L.Length - 1
            If L(X).ToUpper = Ext.ToUpper Then Return True
        Next
        Return False

    End Function

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Asks the shell for the icon of a file or folder path, copies it into a managed Icon, then
    ''' releases the native handle. The copy is made first because an Icon from FromHandle does not
    ''' own the handle and would otherwise refer to a destroyed icon.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As Icon
        '///////////////////////////////////////////////////////////////////////////////////
        'BUT : RECUPERER L'ICONE D'UN FICHIER POUR L'AJOUTER A L'IMAGELIST DU LISTEVIEW
        '///////////////////////////////////////////////////////////////////////////////////
        'CREATION DES VARIABLES
        Dim i As IntPtr
        Dim shfi As New m_Explorateur.SHFILEINFO
        'TRANSFERT DE L'ICONE DU FICHIER DANS LA VARIBLE
        i = m_Explorateur.SHGetFileInfo(Filename, 0, shfi, Marshal.SizeOf(shfi), &H101)
        'RENVOIE L'ICONE DANS L'IMAGELIST
        Dim ico As Icon = CType(System.Drawing.Icon.FromHandle(shfi.hIcon).Clone(), Icon)
        DestroyIcon(shfi.hIcon)
        Return ico
    End Function

    ''' <summary>
    ''' Opens the focused file by raising the event for its extension, tested case-insensitively in
    ''' order, with Autre_DblClick for any other extension. The folder comes from the selected tree
    ''' node, and both the folder and the file name are also sent to the status panels.
    ''' </summary>
    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        Dim Chemin As String
        Try
            Chemin = DeterminerCheminDossier(TreeView1.SelectedNode)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Sub
        End Try

        Dim NomFic As String = ListView1.FocusedItem.Text
        RaiseEvent AffichePanel(0, Chemin)
        RaiseEvent AffichePanel(1, NomFic)


        If NomFic.ToUpper.EndsWith(".JPG") Or NomFic.ToUpper.EndsWith(".BMP") Or NomFic.ToUpper.EndsWith(".GIF") Or NomFic.ToUpper.EndsWith(".ICO") Or NomFic.ToUpper.EndsWith(".WMF") Or NomFic.ToUpper.EndsWith(".EMF") Or NomFic.ToUpper.EndsWith(".PNG") Or NomFic.ToUpper.EndsWith(".TIFF") Then
            RaiseEvent IMG_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIGSCHEMA") Then
            RaiseEvent SCHEMA_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIC") Then
            RaiseEvent CARTE_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".SELRAZO") Then
            RaiseEvent SELRAZO_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MSH") Then
            RaiseEvent MSH_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIP") Then
            RaiseEvent MIP_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIV") Then
            RaiseEvent MIV_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".XLS") Then
            RaiseEvent XLS_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIS") Then
            RaiseEvent MIS_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIR") Then
            RaiseEvent MIR_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MMG") Then
            RaiseEvent MMG_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MAT") Then
            RaiseEvent MAT_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".RAPP") Then
            RaiseEvent RAPP_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIGTITRE") Then
            RaiseEvent MIGTITRE_DblClick(Chemin, NomFic)
        ElseIf NomFic.ToUpper.EndsWith(".MIGLGD") Then
            RaiseEvent MIGLGD_DblClick(Chemin, NomFic)
        Else
            RaiseEvent Autre_DblClick(Chemin, NomFic)
        End If

    End Sub

    ''' <summary>
    ''' Starts a copy drag whose data is the folder path joined to the upper-cased file name; for
    ''' example, "C:\Data\" and "map.mic" give "C:\Data\MAP.MIC".
    ''' </summary>
    Private Sub ListView1_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles ListView1.ItemDrag
        Dim LV As System.Windows.Forms.ListView
        LV = CType(sender, System.Windows.Forms.ListView)
        Try
            Dim NomFic As String = CType(e.Item, ListViewItem).Text.ToUpper
            Dim Chemin As String = DeterminerCheminDossier(TreeView1.SelectedNode)
            If NomFic <> "" Then
                LV.DoDragDrop(Chemin & NomFic, DragDropEffects.Copy)
            End If
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clicking the current sort column reverses the direction, while clicking another column
    ''' changes the key but keeps the direction. For example, with names ascending, a click on
    ''' column 1 sorts by size ascending, and a second click on column 1 sorts by size descending.
    ''' The list is then redrawn from the cache.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Select Case e.Column
            Case 0
                'MODE AFFICHAGE
                If mTri = SortType.Noms Then
                    If mTriOrdre = SortOrdre.Ascending Then
                        mTriOrdre = SortOrdre.Descending
                    Else
                        mTriOrdre = SortOrdre.Ascending
                    End If
                End If
                mTri = SortType.Noms
            Case 1
                'MODE AFFICHAGE
                If mTri = SortType.Tailles Then
                    If mTriOrdre = SortOrdre.Ascending Then
                        mTriOrdre = SortOrdre.Descending
                    Else
                        mTriOrdre = SortOrdre.Ascending
                    End If
                End If
                mTri = SortType.Tailles
            Case 2
                'MODE AFFICHAGE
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
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Shows menu items 0, 3, 4 and 5 for folders under the computer branch, and items 1 and 2 for
    ''' library nodes; other nodes keep the visibility set by the previous call. These indexes
    ''' follow the order in which DefineMenu adds the items.
    ''' </summary>
    Private Sub InitContextMenuStrip(ByVal N As TreeNode)
        If N.FullPath.StartsWith("Bureau\Poste de travail\") Then
            TreeView1.ContextMenuStrip.Items.Item(0).Visible = True
            TreeView1.ContextMenuStrip.Items.Item(1).Visible = False
            TreeView1.ContextMenuStrip.Items.Item(2).Visible = False
            TreeView1.ContextMenuStrip.Items.Item(3).Visible = True
            TreeView1.ContextMenuStrip.Items.Item(4).Visible = True
            TreeView1.ContextMenuStrip.Items.Item(5).Visible = True
        ElseIf N.FullPath.StartsWith("Bureau\Librairies\") Then
            TreeView1.ContextMenuStrip.Items.Item(0).Visible = False
            TreeView1.ContextMenuStrip.Items.Item(1).Visible = True
            TreeView1.ContextMenuStrip.Items.Item(2).Visible = True
            TreeView1.ContextMenuStrip.Items.Item(3).Visible = False
            TreeView1.ContextMenuStrip.Items.Item(4).Visible = False
            TreeView1.ContextMenuStrip.Items.Item(5).Visible = False
        End If

    End Sub
#End Region

#Region "MENUCONTEXTUELS"
    ''' <summary>
    ''' Records the node under the cursor for MenuTreeView_Click on any button, but shows the menu
    ''' only for a right click in complete mode.
    ''' </summary>
    Private Sub TreeView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TreeView1.MouseUp
        Dim N As TreeNode = TreeView1.GetNodeAt(e.X, e.Y)
        mNodeMenu = N
        If N Is Nothing Then Exit Sub

        Try

            InitContextMenuStrip(N)

            If e.Button = System.Windows.Forms.MouseButtons.Right And mExploType = ExploType.Complet Then
                TreeView1.ContextMenuStrip.Show(CType(sender, Control), New Point(e.X, e.Y))
            End If
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The list menu appears only for a right click in complete mode, wherever the click lands.
    ''' </summary>
    Private Sub ListView1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView1.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Right And mExploType = ExploType.Complet Then
            ListView1.ContextMenuStrip.Show(CType(sender, Control), New Point(e.X, e.Y))
        End If

    End Sub

    ''' <summary>
    ''' Acts on the focused file in the folder of the selected tree node. The action is chosen by
    ''' the item's position in its menu, so index 3, the separator, has no case, and the refresh
    ''' item is index 4.
    ''' </summary>
    Sub MenuListView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        'Déterminer le path
        Dim Chemin As String
        Try
            Chemin = DeterminerCheminDossier(TreeView1.SelectedNode)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            Exit Sub
        End Try


        'Déterminer le file
        Dim FichierZ As String
        ' FichierZ stays Nothing when no item is focused; each case checks FocusedItem again
        ' before using it.
        If Not ListView1.FocusedItem Is Nothing Then FichierZ = ListView1.FocusedItem.Text

        Dim MenuCliquer As ToolStripMenuItem = sender
        Select Case MenuCliquer.GetCurrentParent.Items.IndexOf(MenuCliquer)
            Case 0
                'Ouvrir
                If Not ListView1.FocusedItem Is Nothing Then ListView1_DoubleClick(sender, e)
            Case 1
                'Supprimer
                If Not ListView1.FocusedItem Is Nothing Then
                    If File.Exists(Chemin & FichierZ) Then
                        If LANGMESSAGES.GetOkCancel("Controls.4", "FICHIER", Chemin & FichierZ) = DialogResult.OK Then
                            Try
                                ' After a confirmed delete, the list item and the FIs2 entry are
                                ' removed as well, keeping the cache in step with the folder.
                                File.Delete(Chemin & FichierZ)
                                ListView1.FocusedItem.Remove()
                                FIs2.Remove(FichierZ)
                            Catch ex As Exception
                            End Try
                        End If
                    End If
                End If
            Case 2
                'Renommer
                If Not ListView1.FocusedItem Is Nothing Then
                    ' The prompt is prefilled with the name up to the last dot, and the original
                    ' extension is always kept.
                    Dim NomItemA As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.5"), "Renommer un fichier", FichierZ.Substring(0, FichierZ.LastIndexOf(".")))
                    If NomItemA <> "" AndAlso File.Exists(Chemin & FichierZ) Then
                        Try
                            ' Renaming is done as a copy followed by a delete. A failed copy, such
                            ' as one onto an existing name, shows a warning and leaves the
                            ' original file in place.
                            File.Copy(Chemin & FichierZ, Chemin & NomItemA & FichierZ.Substring(FichierZ.LastIndexOf(".")))
                        Catch ex As Exception
                            LANGMESSAGES.GetAvertissement(ex.Message)
                            Exit Sub
                        End Try
                        File.Delete(Chemin & FichierZ)
                        'Supprimer & Ajouter Libelle
                        ListView1.FocusedItem.Text = NomItemA + FichierZ.Substring(FichierZ.LastIndexOf("."))
                        ' The list item and the cached entry are renamed in place, so the file
                        ' keeps its position until the next sort.
                        FIs2.Rename(FichierZ, NomItemA + FichierZ.Substring(FichierZ.LastIndexOf(".")))
                    End If
                End If
            ' Rebuilds from disk through Rafraichir, but only when the current folder still
            ' exists.
            Case 4
                'Rafraichir
                If Directory.Exists(mRepEnCours) Then Rafraichir(mRepEnCours)
        End Select

    End Sub

    ''' <summary>
    ''' Runs the tree menu command on mNodeMenu, the node last under the cursor. For a folder under
    ''' the computer branch, removing the 24-character prefix gives its path without a trailing
    ''' backslash, such as "C:\Data". For a library node, removing the 18-character prefix leaves
    ''' the library name, and deeper library nodes are refused with a warning.
    ''' </summary>
    Sub MenuTreeView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim N As TreeNode = mNodeMenu
        If N Is Nothing Then Exit Sub
        Dim Chemin As String

        If N.FullPath.StartsWith("Bureau\Poste de travail\") Then
            Chemin = N.FullPath.Substring(24)

            If Not Directory.Exists(Chemin) Then Exit Sub
            Dim MenuCliquer As ToolStripMenuItem = sender
            Select Case MenuCliquer.GetCurrentParent.Items.IndexOf(MenuCliquer)
                Case 0
                    'CREATION LIBRAIRIES
                    Dim NomItem As String = InputBox("Entrez un nouveau nom de librairie", "Librairie")
                    ' The name is checked upper-cased, but the library is stored with the name as
                    ' typed.
                    If Déclarations.CONFIG.GENERAL.Libs.NomExist(NomItem.ToUpper) = True Then Exit Sub
                    If NomItem = "" Then Exit Sub
                    Déclarations.CONFIG.GENERAL.Libs.Add(NomItem, Chemin)
                    ' The library branch is rebuilt so the new library appears in the tree.
                    RefreshLibrairies()
                Case 3
                    Dim NomItem As String = InputBox("Entrez un nouveau nom de dossier", "Créer un dossier")
                    If Not NomItem = "" Then
                        If Not Directory.Exists(Chemin & "\" & NomItem) Then
                            Directory.CreateDirectory(Chemin & "\" & NomItem)
                            ' The new folder's node is added by name only, without an icon or
                            ' placeholder.
                            N.Nodes.Add(NomItem)
                        End If
                    End If
                Case 4
                    If LANGMESSAGES.GetOkCancel("Controls.8", "DOSSIER", Chemin) = DialogResult.OK Then
                        Try
                            ' Directory.Delete without a recursive flag throws on a folder that is
                            ' not empty. The node is removed only when the delete succeeds.
                            Directory.Delete(Chemin)
                            N.Remove()
                        Catch ex As Exception
                            LANGMESSAGES.GetAvertissement(ex.Message)
                        Finally
                            TreeView1.Refresh()
                        End Try
                    End If
                Case 5
                    Dim NomItem As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.9"), "Renommer un dossier")
                    If Not NomItem = "" Then
                        ' The parent path keeps its trailing backslash; for example, "C:\Data\Old"
                        ' gives "C:\Data\", so the new name is joined directly.
                        Dim Parent As String = Chemin.Substring(0, Chemin.LastIndexOf("\") + 1)
                        If Not Directory.Exists(Parent & NomItem) Then
                            Directory.Move(Chemin, Parent & NomItem)
                            ' The renamed folder gets a new node at the end of the same parent,
                            ' without an icon or subfolder placeholder.
                            N.Parent.Nodes.Add(NomItem)
                            N.Remove()
                        Else
                            LANGMESSAGES.GetAvertissement("Controls.10", "DOSSIER", Parent & NomItem)
                        End If
                    End If
            End Select

        ElseIf N.FullPath.StartsWith("Bureau\Librairies\") Then
            'Suppression et renommage de librairies
            Chemin = N.FullPath.Substring(18)

            If Chemin.IndexOf("\") > -1 Then LANGMESSAGES.GetAvertissement("Controls.13") : Exit Sub

            Dim MenuCliquer As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Select Case MenuCliquer.GetCurrentParent.Items.IndexOf(MenuCliquer)
                Case 1
                    If LANGMESSAGES.GetOkCancel("Controls.11", "DOSSIER", Chemin) <> DialogResult.OK Then Exit Sub
                    N.Remove()
                    Déclarations.CONFIG.GENERAL.Libs.Remove(Chemin)
                Case 2
                    Dim NomItem As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.12", "DOSSIER", Chemin), "Renommer une librairie")
                    If Not NomItem = "" Then
                        ' The old node is removed, and the rebuilt branch shows the new name taken
                        ' from the configuration.
                        N.Remove()
                        Déclarations.CONFIG.GENERAL.Libs.Rename(Chemin, NomItem)
                        RaiseEvent RenameLibrairie(Chemin, NomItem)
                        RefreshLibrairies()
                    End If
            End Select
        End If
    End Sub

    ' Définir les menus contextuels
    Public Sub DefineMenu()
        'Menu ListView
        Dim Context1 As New System.Windows.Forms.ContextMenuStrip
        ' All list items share MenuListView_Click and all tree items share MenuTreeView_Click, and
        ' both tell items apart by position. Adding, removing or reordering items here shifts the
        ' cases in those handlers and the visibility indexes in InitContextMenuStrip.
        Dim traitement As New System.EventHandler(AddressOf Me.MenuListView_Click)

        Context1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.1"), traitement, Keys.None))
        Context1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.2"), traitement, Keys.None))
        Context1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.3"), traitement, Keys.None))
        ' The separator takes index 3, so the refresh item becomes index 4.
        Context1.Items.Add(New ToolStripSeparator)
        Context1.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.4"), traitement, Keys.None))
        ListView1.ContextMenuStrip = Context1

        'Menu Treeview
        Dim Context2 As New System.Windows.Forms.ContextMenuStrip
        Dim traitement2 As New System.EventHandler(AddressOf Me.MenuTreeView_Click)
        Context2.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.2.1"), traitement2, Keys.None))
        Context2.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.2.2"), traitement2, Keys.None))
        Context2.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.2.3"), traitement2, Keys.None))
        Context2.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.2.4"), traitement2, Keys.None))
        Context2.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.2.5"), traitement2, Keys.None))
        Context2.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.2.6"), traitement2, Keys.None))
        TreeView1.ContextMenuStrip = Context2
    End Sub
#End Region

#Region "FILE SYSTEM CHANGE"
    ''' <summary>
    ''' Each watcher event whose path has a dot after its last backslash reloads the folder part of
    ''' that path; for example, "C:\Data\map.mic" reloads "C:\Data".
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

    Private Sub FSW_Renamed(ByVal sender As Object, ByVal e As System.IO.RenamedEventArgs) Handles FSW.Renamed
        If e.FullPath.LastIndexOf(".") > e.FullPath.LastIndexOf("\") Then
            FSW_ListeFichiers(e.FullPath.Substring(0, e.FullPath.LastIndexOf("\")))
        End If
    End Sub

    ''' <summary>
    ''' Replaces the watcher with one on Path that reports file name and last-write changes.
    ''' SynchronizingObject makes its events run on the control's thread, so the handlers can update
    ''' the list directly.
    ''' </summary>
    Private Sub GestionFSW(ByVal Path As String)
        If Directory.Exists(Path) Then
            If FSW IsNot Nothing Then FSW.Dispose()
            FSW = New System.IO.FileSystemWatcher(Path, "*.*")
            FSW.SynchronizingObject = Me
            FSW.NotifyFilter = CType(0, System.IO.NotifyFilters)
            FSW.NotifyFilter = (IO.NotifyFilters.FileName Or IO.NotifyFilters.LastWrite)
            FSW.EnableRaisingEvents = True
        End If
    End Sub

    ''' <summary>
    ''' Turns watcher events off while reloading, clears mRepEnCours to force a rebuild, and adds
    ''' the backslash that AfficherContenuDossier needs before appending file names.
    ''' </summary>
    Private Sub FSW_ListeFichiers(ByVal Path As String)
        FSW.EnableRaisingEvents = False
        If Directory.Exists(Path) Then
            Try
                mRepEnCours = ""
                AfficherContenuDossier(Path & "\")
            Catch ex As Exception
            End Try
        End If
        FSW.EnableRaisingEvents = True
    End Sub
#End Region

#Region "DEROULANT"
    Private Enum ModeDeroulant As Integer
        Reduction = 0
        Agrandissement = 1
    End Enum


    ''' <summary>
    ''' Starts sliding the control left out of view, at the full height of its parent from the top.
    ''' The dock is removed so that Left can change, and the current width becomes the target for a
    ''' later Agrandit.
    ''' </summary>
    Public Sub Reduit()
        Me.Top = 0
        Me.Height = Me.Parent.Height
        Me.Dock = DockStyle.None
        mMaxWidth = Me.Width
        mModeDeroulant = ModeDeroulant.Reduction
        mTimer.Start()
    End Sub

    ''' <summary>
    ''' Only a hidden control slides back in. It becomes visible at the Left where it was hidden,
    ''' which after Reduit is -mMaxWidth.
    ''' </summary>
    Public Sub Agrandit()
        If Me.Visible = False Then
            mModeDeroulant = ModeDeroulant.Agrandissement
            Me.Visible = True
            mTimer.Start()
        End If
    End Sub

    ''' <summary>
    ''' Moves the control 20 pixels per tick. With a width and mMaxWidth of 200, shrinking from Left
    ''' 0 takes 10 ticks to reach Left -200, where Left + Width is 0 and the control is hidden.
    ''' Growing from -200 takes 10 ticks back to Left 0, where the control is docked left again. A
    ''' width that is not a multiple of 20 overshoots by less than one step before the end position
    ''' is set.
    ''' </summary>
    Private Sub mTimer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTimer.Tick
        Select Case mModeDeroulant
            Case ModeDeroulant.Agrandissement
                If Me.Left + Me.Width < mMaxWidth Then
                    Me.Left = Me.Left + 20
                Else ' Arrêter
                    Me.Left = 0
                    Me.Dock = DockStyle.Left
                    mTimer.Stop()
                End If

            Case ModeDeroulant.Reduction
                If Me.Left + Me.Width > 0 Then
                    Me.Left = Me.Left - 20
                Else ' Arrêter
                    Me.Visible = False
                    Me.Left = -mMaxWidth
                    mTimer.Stop()
                End If
        End Select
    End Sub
#End Region


    ''' <summary>
    ''' Both inner controls forward MouseEnter as if it came from the control itself.
    ''' </summary>
    Private Sub TreeView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub

    Private Sub ListView1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.MouseEnter
        RaiseEvent MouseEnter(Me, e)
    End Sub

    ''' <summary>
    ''' Passed to FIs2.Sort together with SortType.
    ''' </summary>
    Public Enum SortOrdre
        Ascending = 0
        Descending = 1
    End Enum

    ''' <summary>
    ''' ListView1_ColumnClick sets only Noms, Tailles and Dates; no column selects Extensions.
    ''' </summary>
    Public Enum SortType
        Noms = 0
        Tailles = 1
        Dates = 2
        Extensions = 3
    End Enum

End Class
