' Shows a file-open dialog with named libraries on the left and, on the right, the files of the
' chosen library's directory, filtered by extension and shown with one icon per extension.
' Choosing a library runs SetLibrairie. SetLibrairie calls AfficherContenuDossier, which reads the
' directory, caches the entries and their icons in FIs2, sorts them and fills ListFile. Clicking a
' file copies its name into Nom. Open turns the library and name into a path, checks that the file
' exists and closes with OK, so the caller can read FileName or FileNames. IsLock blocks the click
' handlers during loading and reloads, and clearing mRepEnCours forces the next listing to rebuild
' its cache.
Imports Selrazo.Config.Symboles
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports System.IO
Imports System.Runtime.InteropServices

Namespace Librairies
Public Class OpenFile
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Semicolon-separated patterns such as "*.mat;*.log". The value "*.*" lets every file through
    ''' IsExtensionOK.
    ''' </summary>
    Private mFilter As String = "*.*"
    ''' <summary>
    ''' Full path of the chosen file, set by Open and by the file context-menu actions. It stays
    ''' empty until one of them runs.
    ''' </summary>
    Private mFileName As String = ""
    ''' <summary>
    ''' Name of the current library, used as a key into CONFIG.GENERAL.mLibs and not as a path. Open
    ''' and FileNames prefix it to the file name.
    ''' </summary>
    Private mLibrairie As String = "SOURCES"
    ''' <summary>
    ''' When True, Open skips the name and existence checks and closes with whatever mFileName
    ''' already holds.
    ''' </summary>
    Public ModeDirectory As Boolean = False

    ''' <summary>
    ''' Cached entries of the last directory read, with their icon indexes. They are reused between
    ''' listings while the directory and the file count stay unchanged.
    ''' </summary>
    Private FIs2 As New MyFileInfoArray

    ''' <summary>
    ''' Current sort key and direction. Column clicks change them, and they are applied on every
    ''' listing.
    ''' </summary>
    Private mTri As SortType = SortType.Noms
    Private mTriOrdre As SortOrdre = SortOrdre.Ascending
    Private mMaxWidth As Integer = 200

    ''' <summary>
    ''' Mirrors the Win32 SHFILEINFO layout. The two strings are fixed-size inline buffers of 260
    ''' and 80 characters, so marshalling pads or truncates to those lengths.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr ' : icône
        Public iIcon As Integer ' : index de l'icône
        Public dwAttributes As Integer ' : SFGAO_ flags
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String ' : nom d'affichage (ou chemin)
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String ' : type de fichier
    End Structure

    ''' <summary>
    ''' A Declare without a charset modifier marshals strings as ANSI, which matches the
    ''' SHGetFileInfoA entry point.
    ''' </summary>
    Public Declare Function SHGetFileInfo Lib "shell32.dll" _
        Alias "SHGetFileInfoA" (ByVal pszPath As String, _
         ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, _
         ByVal cbSizeFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    ''' <summary>
    ''' Values for uFlags: return an icon handle in hIcon, and make that icon the small size.
    ''' </summary>
    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_SMALLICON As Integer = &H1

    ''' <summary>
    ''' Preselects the library that holds the last visited directory, then loads the images.
    ''' ImageList2 slot 0 is the library icon that InitListe uses, and mMissingBMP stands in for
    ''' files whose icon cannot be extracted.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        ImageList2.Images.Add(MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
        mMissingBMP = MySymbole.GetBitmap("MissingFile", True, New RectangleF(0, 0, 16, 16))
    End Sub

    Private HashIco As New Hashtable
    Private HashIconeIndex As New Hashtable
    Private mRepEnCours As String = ""

    Private mMissingBMP As Bitmap
    Private mMultiSelect As Boolean = False

    ''' <summary>
    ''' Starts True, so the click handlers do nothing until Library_Load has filled both lists.
    ''' Reloads set it again so clicks cannot reenter.
    ''' </summary>
    Private IsLock As Boolean = True

    ''' <summary>
    ''' A path that matches no library leaves the current library unchanged, so the default
    ''' "SOURCES" stays selected.
    ''' </summary>
    Public WriteOnly Property InitialDirectory As String
        Set(value As String)
            If value <> "" Then
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(value) Then
                    mLibrairie = Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(value)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property LastVisitedDirectory As String
        Get
            ' Returns the directory of the current library, not a history of visited folders.
            Return Config.Déclarations.CONFIG.GENERAL.mLibs(mLibrairie)
        End Get
    End Property

    Public Property MultiSelect As Boolean
        Get
            Return mMultiSelect
        End Get
        Set(value As Boolean)
            mMultiSelect = value
            ListFile.MultiSelect = value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns an empty string when the stored library no longer exists. The setter
    ''' accepts a library name or a library path, with names checked first; any other value is
    ''' ignored.
    ''' </summary>
    Public Property InitialLibrairie As String
        Get
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Return mLibrairie
            Return ""
        End Get
        Set(value As String)
            If value <> "" Then
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(value) Then
                    mLibrairie = value
                ElseIf Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(value) Then
                    mLibrairie = Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(value)
                End If
            End If
        End Set
    End Property

    Public WriteOnly Property Filter As String
        Set(value As String)
            If value <> "" Then
                ' Expects "Description|patterns|Description|patterns". Odd indexes hold the
                ' patterns, which are joined with ";". For example,
                ' "Tables|*.selrazo;*.mat|Logs|*.log" gives "*.selrazo;*.mat;*.log". A value
                ' without "|" leaves the previous filter in place.
                Dim Filt As String() = value.Split("|")
                If Filt.Length > 1 Then
                    Dim i As Integer
                    mFilter = ""
                    For i = 1 To Filt.Length - 1 Step 2
                        mFilter &= Filt(i) & ";"
                    Next
                End If
                ' This also runs when value has no "|", and then it trims a trailing ";" from the
                ' filter already in place.
                If mFilter.EndsWith(";") Then mFilter = mFilter.Remove(mFilter.Length - 1)
            End If
            ' The box is updated even when value is empty, so it shows the filter actually
            ' applied.
            Filtre.Text = mFilter
        End Set
    End Property

    ''' <summary>
    ''' Column headers come from the message catalog. IsLock is cleared only after InitListe has
    ''' listed the libraries and their files.
    ''' </summary>
    Private Sub Library_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Liste.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), Liste.Width, HorizontalAlignment.Left)

        ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 250, HorizontalAlignment.Left)
        ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Taille"), 80, HorizontalAlignment.Right)
        ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 150, HorizontalAlignment.Left)

        Librairie.Enabled = False

        InitListe()
        IsLock = False
    End Sub

    ''' <summary>
    ''' Rebuilds the library list from the keys of CONFIG.GENERAL.Libs, each with ImageList2 icon 0,
    ''' then reselects mLibrairie so its files show again. It is called after the library dialogs
    ''' and after a library is removed.
    ''' </summary>
    Private Sub InitListe()
        Liste.Items.Clear()

        For Each kvp As KeyValuePair(Of String, String) In Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs
            Dim itm As String = kvp.Key
            Dim Item As New System.Windows.Forms.ListViewItem(itm)
            Liste.Items.Add(Item).ImageIndex = 0
        Next

        SetLibrairie(mLibrairie)
    End Sub

    ''' <summary>
    ''' Stores the name even when it is unknown. Only a known name updates DataPath and relists the
    ''' files; otherwise ListFile keeps its previous contents.
    ''' </summary>
    Private Sub SetLibrairie(ByVal l As String)
        Librairie.Text = l
        mLibrairie = l
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            DataPath.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(mLibrairie)
            AfficherContenuDossier()
        End If

    End Sub

    ''' <summary>
    ''' Lists the current library's directory into ListFile. Entries and icons are rebuilt only when
    ''' the directory differs from mRepEnCours or the file count changed. Otherwise the cached FIs2
    ''' is re-sorted and shown.
    ''' </summary>
    Private Function AfficherContenuDossier()

        ListFile.Items.Clear()

        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Function

        Dim src = Config.Déclarations.CONFIG.GENERAL.mLibs(mLibrairie)
        Dim d As New DirectoryInfo(src)
        Dim fis() As FileInfo

        ' If the directory cannot be read, the cache is emptied and ListFile stays empty from the
        ' clear above.
        Try
            fis = d.GetFiles()
        Catch ex As Exception
            FIs2.Clear()
            Exit Function
        End Try

        ' fis counts every file, while FIs2 holds only those that pass the filter. So when the
        ' filter excludes any file, the counts differ and the cache is rebuilt on every call. A
        ' rename inside the same directory keeps the count, which is why the file menu updates
        ' FIs2 itself.
        If src <> mRepEnCours Or fis.Length <> FIs2.Count Then
            HashIco.Clear()
            HashIconeIndex.Clear()
            ' Icon indexes restart at 0 with the cleared ImageList1, so HashIconeIndex has to be
            ' cleared along with it.
            ImageList1.Images.Clear()
            FIs2.Clear()
            mRepEnCours = src
            ' An empty directory leaves mRepEnCours set. The next call with zero files then skips
            ' the rebuild and shows nothing.
            If fis.Length = 0 Then
                FIs2.Clear()
                Exit Function
            End If

            Dim indx As Integer = 0
            For Each fi As FileInfo In fis
                If IsExtensionOK(fi.Extension) Then
                    Dim mFi As New MyFileInfo(fi)

                    ' Icons are cached per extension, so the first file of an extension decides
                    ' the icon for all later ones. For example, with a.exe and b.exe, b.exe reuses
                    ' the icon extracted from a.exe at the same index.
                    If Not HashIco.ContainsKey(fi.Extension) Then
                        ' Extensions in the fixed list get a symbol bitmap. Any other extension
                        ' gets the icon Windows associates with that file.
                        If IsMisBmpExtensionOK(fi.Extension) Then
                            Dim bmp As Bitmap = GetBitmapExtension(fi)
                            HashIconeIndex.Add(mFi.Extension, indx)
                            HashIco.Add(mFi.Extension, bmp)
                            ImageList1.Images.Add(bmp)
                            indx += 1
                        Else
                            Try
                                Dim ico As Icon = GetIcon(IO.Path.Combine(src, mFi.Name))
                                HashIconeIndex.Add(mFi.Extension, indx)
                                HashIco.Add(mFi.Extension, ico)
                                ImageList1.Images.Add(ico)
                                indx += 1
                            Catch ex As Exception

                                ' ExtractAssociatedIcon throws when the file gives no icon. The
                                ' placeholder still takes a slot so later indexes stay aligned.
                                HashIconeIndex.Add(mFi.Extension, indx)
                                ImageList1.Images.Add(mMissingBMP)
                                HashIco.Add(mFi.Extension, mMissingBMP)
                                indx += 1

                                Dim ico As Icon = Nothing
                            End Try
                        End If
                    End If

                    ' An extension whose cached image is Nothing gets index -1, and files with
                    ' that index are left out of ListFile below.
                    If HashIco(mFi.Extension) Is Nothing Then
                        mFi.IconeIndex = -1
                    Else
                        mFi.IconeIndex = HashIconeIndex(mFi.Extension)
                    End If

                    FIs2.Add(mFi)
                End If
            Next
        End If

        ' Sorting runs on every call, so column clicks reorder the entries without rebuilding
        ' them.
        FIs2.Sort(mTri, mTriOrdre)

        ListFile.BeginUpdate()

        ListFile.Items.Clear()
        ' Rows follow the FIs2 order and show the name, the size text and the last-write time.
        ' ImageIndex points at the ImageList1 slot recorded for the file's extension.
        For i As Int16 = 0 To FIs2.Count - 1
            Dim mFI As MyFileInfo = FIs2(i)

            Dim REnvoie As Boolean = True
            Dim Item As New System.Windows.Forms.ListViewItem(mFI.Name)

            Item.SubItems.Add(mFI.GetChaineLength)
            Item.SubItems.Add(mFI.LastWriteTime.ToString)


            If mFI.IconeIndex >= 0 Then ListFile.Items.Add(Item).ImageIndex = mFI.IconeIndex
        Next
        ListFile.EndUpdate()

    End Function

    ''' <summary>
    ''' Compares the extension, dot included, with each filter pattern after the "*" is removed,
    ''' ignoring case. For example, with mFilter "*.selrazo;*.mat", a file "Roads.MAT" has extension
    ''' ".MAT", which matches ".mat".
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean

        If mFilter = "*.*" Then Return True

        Dim Exts() As String = mFilter.Replace("*", "").Split(";")
        For i As Integer = 0 To Exts.Length - 1
            If Exts(i).ToUpper = Ext.ToUpper Then Return True
        Next


        Return False
    End Function
    ''' <summary>
    ''' Same comparison against a fixed list. These are exactly the extensions that
    ''' GetBitmapExtension has a symbol for.
    ''' </summary>
    Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean

        Dim filtre As String = "*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx;*.tcx;*.gpx;*.mgp;*.fitlog"
        Dim Exts() As String = filtre.Replace("*", "").Split(";")
        For i As Integer = 0 To Exts.Length - 1
            If Exts(i).ToUpper = Ext.ToUpper Then Return True
        Next

        Return False
    End Function
    ''' <summary>
    ''' Every extension in IsMisBmpExtensionOK's list has a case here, so the symbol name is not
    ''' empty when this is called from AfficherContenuDossier.
    ''' </summary>
    Private Function GetBitmapExtension(ByVal Fi As FileInfo) As Bitmap

        Dim s As String = ""
        Select Case Fi.Extension.ToLower
            Case ".inx"
                s = "PrimaryKey"
            Case ".sql"
                s = "SQL"
            Case ".mis"
                s = "Symboles"
            Case ".msh"
                s = "FondCarte"
            Case ".msx"
                s = "ForeignKey"
            Case ".selrazo"
                s = "TableAttributs"
            Case ".mat"
                s = "Mat"
            Case ".mmg"
                s = "Barres3D"
            Case ".log"
                s = "Journal"
            Case ".mic"
                s = "Mic"
            Case ".xls", ".xlsx"
                s = "Excel"
            Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif"
                s = "Bitmap"
            Case ".tcx", ".gpx", ".mgp", ".fitlog"
                s = "Reseau"
        End Select
        Return MySymbole.GetBitmap(s, True, New RectangleF(0, 0, 16, 16))
    End Function

    ''' <summary>
    ''' Clicking the column already used for sorting flips the direction. Clicking another column
    ''' switches the key and keeps the current direction. For example, from names ascending, a click
    ''' on column 1 sorts by size ascending, and a second click sorts by size descending.
    ''' </summary>
    Private Sub ListFile_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListFile.ColumnClick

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
        AfficherContenuDossier()

    End Sub

    Enum SortOrdre
        Ascending
        Descending
    End Enum

    Enum SortType
        Noms
        Tailles
        Dates
        Extensions
    End Enum

    ''' <summary>
    ''' Returns the icon Windows associates with the file at Filename. Failures propagate to the Try
    ''' block in AfficherContenuDossier.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As System.Drawing.Icon

        Return System.Drawing.Icon.ExtractAssociatedIcon(Filename)

    End Function

    Private Sub Liste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.Click
        ' Ignores clicks while loading or reloading, and holds the lock so SetLibrairie cannot be
        ' reentered.
        If IsLock Then Exit Sub
        IsLock = True
        Dim L As ListViewItem = Liste.FocusedItem
        SetLibrairie(L.Text)
        IsLock = False
    End Sub

    ''' <summary>
    ''' Copies the clicked file name into Nom, which Open and the file context menu use to build the
    ''' path.
    ''' </summary>
    Private Sub ListFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListFile.Click
        If IsLock Then Exit Sub
        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Sub
        Dim F As System.Windows.Forms.ListViewItem = ListFile.FocusedItem
        Nom.Text = F.Text
        IsLock = False
    End Sub

    ''' <summary>
    ''' Fills Nom from the focused row and runs Open directly.
    ''' </summary>
    Private Sub ListFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.DoubleClick
        Nom.Text = ListFile.FocusedItem.Text
        Button2_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' After the data-path dialog closes, the library list is rebuilt so it reflects the
    ''' configuration.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim frm As New ChangeDataPath
        frm.ShowDialog()
        InitListe()
    End Sub

    ''' <summary>
    ''' Rebuilds the library list after the dialog. mRepEnCours is not cleared, so cached entries
    ''' are reused if the directory and the count are unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim frm As New Library
        frm.ShowDialog()
        InitListe()
    End Sub

    ''' <summary>
    ''' Joins library and name as "library.name" and passes it to RenvoiFichier with ".selrazo" as
    ''' the extension argument. Nothing happens if the library is unknown, the name is empty or the
    ''' file does not exist. The folder is saved as LastDirectoryVisited, which the constructor
    ''' reads to preselect the library, and setting DialogResult closes the modal form.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        'Open

        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Sub

        If Not ModeDirectory Then

            If Nom.Text = "" Then Exit Sub

            mFileName = mLibrairie & "." & Nom.Text
            mFileName = RenvoiFichier(mFileName, ".selrazo", False)

            If Not File.Exists(mFileName) Then Exit Sub
        End If

        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = Path.GetDirectoryName(mFileName)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub


    Public ReadOnly Property FileName As String
        Get
            Return mFileName
        End Get
    End Property

    ''' <summary>
    ''' Built from the selected rows on each read, in list order. Paths are formed the same way as
    ''' in Open, but the files are not checked for existence.
    ''' </summary>
    Public ReadOnly Property FileNames As List(Of String)
        Get
            Dim sl As New List(Of String)
            For Each itm As ListViewItem In ListFile.Items
                If itm.Selected Then
                    Dim fn As String = mLibrairie & "." & itm.Text
                    fn = RenvoiFichier(fn, ".selrazo", False)
                    sl.Add(fn)
                End If
            Next
            Return sl
        End Get
    End Property

    Private Sub Liste_MouseUp(sender As Object, e As MouseEventArgs) Handles Liste.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListe()
        End If
    End Sub
    ''' <summary>
    ''' Builds a new menu on each right-click and attaches it to Liste. The separator is item 3, so
    ''' the indexes 0, 1, 2 and 4 in MenuListe_Click match these entries. With no focused library,
    ''' only item 0 stays enabled.
    ''' </summary>
    Public Function ContexteMenuListe()


        Dim evt As New EventHandler(AddressOf Me.MenuListe_Click)
        Dim cms As New ContextMenuStrip

        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.1"), evt, Keys.None))
        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.2"), evt, Keys.None))
        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.3"), evt, Keys.None))
        cms.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.4"), evt, Keys.None))

        If Liste.FocusedItem Is Nothing Then
            cms.Items(1).Enabled = False
            cms.Items(2).Enabled = False
            cms.Items(4).Enabled = False
        End If

        Liste.ContextMenuStrip = cms

    End Function
    Private Sub MenuListe_Click(sender As Object, e As EventArgs)
        Dim smi As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The clicked entry's position in its menu selects the action.
        Dim i As Integer = smi.GetCurrentParent.Items.IndexOf(smi)

        Select Case i
            Case 0
                Me.Button1_Click(Nothing, Nothing)

            Case 1
                ' After confirmation, removes the library from the configuration and relists the
                ' libraries.
                If LANGMESSAGES.GetOkCancel("Controls.11", "DOSSIER", Liste.FocusedItem.Text) = DialogResult.OK Then
                    Config.Déclarations.CONFIG.GENERAL.Libs.Remove(Liste.FocusedItem.Text)
                    InitListe()
                End If
            Case 2
                Dim nw As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.12", "DOSSIER", Liste.FocusedItem.Text), "Renommer une librairie", "")
                If nw <> "" Then
                    Config.Déclarations.CONFIG.GENERAL.Libs.Rename(Liste.FocusedItem.Text, nw)
                    ' Success is judged by the old name being gone and the new name present. Only
                    ' then is the row renamed and the files reloaded, with mRepEnCours cleared to
                    ' force a rebuild.
                    If Not Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(Liste.FocusedItem.Text) AndAlso Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(nw) Then
                        Liste.FocusedItem.Text = nw
                        IsLock = True
                        mRepEnCours = ""
                        SetLibrairie(nw)
                        IsLock = False
                    End If
                End If
            ' Refresh: clearing mRepEnCours makes AfficherContenuDossier rebuild entries and icons
            ' even when the directory and the count are unchanged.
            Case 4
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(Liste.FocusedItem.Text)
                IsLock = False
        End Select
    End Sub

    Private Sub ListFile_MouseUp(sender As Object, e As MouseEventArgs) Handles ListFile.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListFile()
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as ContexteMenuListe. Without a focused file, the first three entries are
    ''' disabled and only item 4, the reload, stays enabled.
    ''' </summary>
    Public Function ContexteMenuListFile()


        Dim evt As New EventHandler(AddressOf Me.MenuListFile_Click)
        Dim cms As New ContextMenuStrip

        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.1"), evt, Keys.None))
        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.2"), evt, Keys.None))
        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.3"), evt, Keys.None))
        cms.Items.Add(New System.Windows.Forms.ToolStripSeparator)
        cms.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.4"), evt, Keys.None))

        ListFile.ContextMenuStrip = cms

        If ListFile.FocusedItem Is Nothing Then
            cms.Items(0).Enabled = False
            cms.Items(1).Enabled = False
            cms.Items(2).Enabled = False
        End If

    End Function
    Private Sub MenuListFile_Click(sender As Object, e As EventArgs)
        Dim smi As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim i As Integer = smi.GetCurrentParent.Items.IndexOf(smi)

        Select Case i
            Case 0
                ' Opens the focused file the same way a double-click does.
                If ListFile.FocusedItem IsNot Nothing Then Me.ListFile_DoubleClick(sender, e)
            Case 1
                If ListFile.FocusedItem IsNot Nothing Then
                    Dim s As String = ListFile.FocusedItem.Text

                    ' The path comes from Nom, which ListFile_Click fills from the clicked row.
                    mFileName = mLibrairie & "." & Nom.Text
                    mFileName = RenvoiFichier(mFileName, ".selrazo", False)

                    If File.Exists(mFileName) = True Then
                        If LANGMESSAGES.GetOkCancel("Controls.4", "FICHIER", mFileName) = DialogResult.OK Then
                            Try
                                File.Delete(mFileName)
                                Nom.Text = ""
                                ListFile.FocusedItem.Remove()
                                ' Removing the entry from FIs2 keeps the cache in step with the
                                ' directory. Both counts drop by one, so the next listing may
                                ' reuse the cache.
                                FIs2.Remove(s)
                            Catch ex As Exception
                                LANGMESSAGES.GetAvertissement(ex.Message)
                            End Try
                        End If
                    End If
                End If
            Case 2
                Dim ob As String = ListFile.FocusedItem.Text
                ' The proposed name drops the extension, and the original extension is
                ' re-appended. For example, "roads.mat" renamed to "paths" gives "paths.mat".
                Dim ext As String = Path.GetExtension(ob)
                Dim nw As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.5"), "Renommer un fichier", ob.Substring(0, ob.Length - ext.Length))


                mFileName = mLibrairie & "." & Nom.Text
                mFileName = RenvoiFichier(mFileName, ".selrazo", False)

                ' Renaming is a copy to the new name followed by deleting the old file. If the
                ' copy raises an IOException, nothing is deleted.
                If File.Exists(mFileName) And nw <> "" Then
                    Try
                        File.Copy(mFileName, RenvoiFichier(mLibrairie & "." & nw, ext, False))
                    Catch ex As IOException
                        LANGMESSAGES.GetAvertissement(ex.Message)
                        Exit Sub
                    End Try
                    File.Delete(mFileName)
                    ListFile.FocusedItem.Text = nw & ext
                    Nom.Text = ListFile.FocusedItem.Text
                    ' The file count is unchanged, so the cache would not be rebuilt. FIs2.Rename
                    ' keeps the cached name current.
                    FIs2.Rename(ob, nw & ext)
                End If
            ' Reloads the library selected in Liste and forces a rebuild, as in MenuListe_Click.
            Case 4
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(Liste.FocusedItem.Text)
                IsLock = False
        End Select
    End Sub
End Class
End Namespace
