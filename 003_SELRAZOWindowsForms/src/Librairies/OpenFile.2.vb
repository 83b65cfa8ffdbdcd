' A Windows Forms dialog that lets the user pick a file from named libraries kept in
' SELRAZO.Config.CONFIG.GENERAL, with library names on the left and the chosen library's folder
' contents on the right. On Load, InitListe fills the library list and calls SetLibrairie, which
' shows the folder path and calls AfficherContenuDossier. AfficherContenuDossier rebuilds the
' filtered file cache FIs2 and the per-extension icon tables only when the folder or file count
' changes, then sorts the cache and redraws ListFile. The validate button turns the library name
' and the typed file name into a path through Fonctions.RenvoiFichier and closes with OK, after
' which FileName or FileNames are read. IsLock keeps the click handlers idle during initialization
' and refreshes, and the context menus add, delete, rename or refresh libraries and files.
Imports System.Runtime.InteropServices
Imports SELRAZO.Config
Imports SELRAZO.Windows.Forms.MyFileInfos

Namespace Librairies
Public Class OpenFile
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' GetIcon combines these two flags to ask the shell for the small icon handle in hIcon.
    ''' </summary>
    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_SMALLICON As Integer = &H1

    ''' <summary>
    ''' Only the hIcon field of the filled structure is read in this class, and the return value is
    ''' ignored.
    ''' </summary>
    Public Declare Ansi Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, _
    ByVal cbSizeFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    ''' <summary>
    ''' GetIcon calls this on the native handle once the icon has been cloned.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' The field order and fixed buffer sizes follow the shell's native layout, so changing them
    ''' would make the native call write at wrong offsets.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> _
        Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> _
        Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Passed to FIs2.Sort together with a SortType, and toggled by ListFile_ColumnClick.
    ''' </summary>
    Public Enum SortOrdre As Integer
        Ascending = 0
        Descending = 1
    End Enum

    Public Enum SortType As Integer
        Noms = 0
        Tailles = 1
        Dates = 2
        Extensions = 3
    End Enum


#Region " Code généré par le Concepteur Windows Form "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' InitListe gives every library row ImageIndex 0, so the library symbol must stay the
        ' first image added here.
        ImageList2.Images.Add(SELRAZO.Config.Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(SELRAZO.Config.Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
        ' Used in place of a shell icon whenever GetIcon throws for an extension.
        mMissingBMP = SELRAZO.Config.Symboles.MySymbole.GetBitmap("MissingFile", True, New RectangleF(0, 0, 16, 16))
        'Ajoutez tout code d'initialisation après l'appel InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Semicolon-separated wildcard patterns such as "*.sql;*.log", and the literal "*.*" makes
    ''' IsExtensionOK accept every file.
    ''' </summary>
    Private mFilter As String = "*.*"
    Private mFileName As String = ""
    ''' <summary>
    ''' Holds a library name, not a path, and the folder is always looked up through mLibs.Chemin.
    ''' </summary>
    Private mLibrairie As String = "SOURCES"
    Public ModeDirectory As Boolean = False
    Private mMultiSelect As Boolean = False
    ''' <summary>
    ''' Starts True so that Liste_Click and ListFile_Click do nothing until Library_Load has filled
    ''' the lists.
    ''' </summary>
    Private IsLock As Boolean = True
    ''' <summary>
    ''' Cache of the filtered files of mRepEnCours, reused for redraws (for example re-sorting)
    ''' while the folder and file count stay the same.
    ''' </summary>
    Private FIs2 As New MyFileInfoArray
    Private mTri As SortType = SortType.Noms
    Private mTriOrdre As SortOrdre = SortOrdre.Ascending
    Private mMaxWidth As Integer = 200
    ''' <summary>
    ''' Maps an extension to its Icon or Bitmap, while HashIconeIndex maps the same key to its
    ''' position in ImageList1. All three are cleared together so the indices stay aligned.
    ''' </summary>
    Private HashIco As New Hashtable
    Private HashIconeIndex As New Hashtable
    ''' <summary>
    ''' Path of the folder FIs2 was built from, and setting it to "" forces the next
    ''' AfficherContenuDossier call to rescan.
    ''' </summary>
    Private mRepEnCours As String = ""
    Private mMissingBMP As System.Drawing.Bitmap


    ''' <summary>
    ''' A path is accepted only when it matches a known library path, in which case that library's
    ''' name is kept; any other value leaves the current library unchanged.
    ''' </summary>
    Public WriteOnly Property InitialDirectory() As String
        Set(ByVal Value As String)
            If Value <> "" Then
                If SELRAZO.Config.CONFIG.GENERAL.mLibs.PathExist(Value) Then
                    mLibrairie = SELRAZO.Config.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                End If
            End If
        End Set
    End Property

    Public ReadOnly Property LastVisitedDirectory() As String
        Get
            Return SELRAZO.Config.CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
        End Get
    End Property

    Public Property MultiSelect() As Boolean
        Get
            Return mMultiSelect
        End Get
        Set(ByVal value As Boolean)
            mMultiSelect = value
            ListFile.MultiSelect = value
        End Set
    End Property


    ''' <summary>
    ''' The setter tries the value as a library name first, then as a library path. The getter
    ''' returns "" once the stored library no longer exists.
    ''' </summary>
    Public Property InitialLibrairie() As String
        Get
            If SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Return mLibrairie Else Return ""
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                If SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist(Value) Then
                    mLibrairie = Value
                ElseIf SELRAZO.Config.CONFIG.GENERAL.mLibs.PathExist(Value) Then
                    mLibrairie = SELRAZO.Config.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Takes OpenFileDialog-style text and keeps the odd-indexed parts. For example,
    ''' "SQL|*.sql|Log|*.log" splits into 4 parts, i takes 1 and 3, and this gives "*.sql;*.log;"
    ''' and then "*.sql;*.log" once the trailing ";" is removed. A value with no "|" leaves the
    ''' previous filter in place.
    ''' </summary>
    Public WriteOnly Property Filter() As String
        Set(ByVal Value As String)
            If Value <> "" Then
                Dim morceaux() As String = Value.Split("|"c)
                If morceaux.Length > 1 Then
                    mFilter = ""
                    For i As Integer = 1 To morceaux.Length - 1 Step 2
                        mFilter += morceaux(i) & ";"
                    Next
                End If
                If mFilter.EndsWith(";") Then mFilter = mFilter.Remove(mFilter.Length - 1)
            End If
            Filtre.Text = mFilter
        End Set
    End Property


    ''' <summary>
    ''' The three ListFile columns are created in the order 0 Nom, 1 Taille, 2 Date, which
    ''' ListFile_ColumnClick relies on.
    ''' </summary>
    Private Sub Library_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Liste.Columns.Add("Nom", Liste.Width, HorizontalAlignment.Left)
        ListFile.Columns.Add("Nom", 250, HorizontalAlignment.Left)
        ListFile.Columns.Add("Taille", 80, HorizontalAlignment.Right)
        ListFile.Columns.Add("Date", 150, HorizontalAlignment.Left)


        Librairie.Enabled = False

        ' Runs while IsLock is still True, so no click handler reacts during the first fill.
        InitListe()
        IsLock = False
    End Sub

    Private Sub InitListe()
        Dim NewItem As System.Windows.Forms.ListViewItem
        Dim i As Short
        Liste.Items.Clear()
        ' Rows appear in the order GetSortedListeLibs returns them.
        Dim liste2 As ArrayList = SELRAZO.Config.CONFIG.GENERAL.Libs.GetSortedListeLibs
        Dim NomLib As String
        For i = 0 To liste2.Count - 1
            NomLib = liste2(i)
            NewItem = New System.Windows.Forms.ListViewItem(NomLib)
            Liste.Items.Add(NewItem).ImageIndex = 0
        Next
        ' Re-applies the current library so the file list is redrawn after the library list
        ' changes, for instance after the Library dialog closes.
        SetLibrairie(mLibrairie)

    End Sub

    ''' <summary>
    ''' The label and mLibrairie are set even for an unknown name, but then DataPath and ListFile
    ''' keep their previous contents.
    ''' </summary>
    Private Sub SetLibrairie(ByVal l As String)
        Librairie.Text = l
        mLibrairie = l
        If SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            DataPath.Text = SELRAZO.Config.CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
            AfficherContenuDossier()
        End If
    End Sub

    ''' <summary>
    ''' Declared without a return type, this function returns Nothing on every path. Its result is
    ''' the redrawn ListFile, built from the cached FIs2 or from a fresh scan.
    ''' </summary>
    Private Function AfficherContenuDossier()
        ListFile.Items.Clear()

        If Not SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Return Nothing
        Dim mPath As String = SELRAZO.Config.CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
        Dim DI As System.IO.DirectoryInfo = New System.IO.DirectoryInfo(mPath)

        Dim FIs() As System.IO.FileInfo
        Try
            ' If the folder cannot be read, the cache is emptied and the list stays empty.
            FIs = DI.GetFiles
        Catch ex As Exception
            FIs2.Clear()
            Return Nothing
        End Try

        ' The cache is reused only for the same folder with FIs.Length equal to FIs2.Count. FIs2
        ' holds only the files that pass the filter, so a filter that excludes any file makes the
        ' counts differ and forces a rescan on every call.
        If mPath <> mRepEnCours Or FIs.Length <> FIs2.Count Then
            HashIco.Clear()
            HashIconeIndex.Clear()
            ImageList1.Images.Clear()
            FIs2.Clear()
            mRepEnCours = mPath
            If FIs.Length = 0 Then
                FIs2.Clear()
                Return Nothing
            End If
            Dim FI As MyFileInfo
            Dim Iindex As Integer = 0
            For Each f1 As System.IO.FileInfo In FIs
                ' Files rejected by the filter are neither cached nor given an icon.
                If IsExtensionOK(f1.Extension) Then
                    FI = New MyFileInfo(f1)
                    ' One image per extension: the first file met with an extension decides the
                    ' image for all files with that extension.
                    If Not HashIco.ContainsKey(f1.Extension) Then
                        ' Extensions that have an application symbol get that bitmap, and the
                        ' shell is not asked for them.
                        If IsMisBmpExtensionOK(f1.Extension) Then
                            Dim B As Bitmap = GetBitmapExtension(f1)
                            HashIconeIndex.Add(FI.Extension, Iindex)
                            HashIco.Add(FI.Extension, B)
                            ImageList1.Images.Add(B)
                            Iindex += 1
                        Else
                            Dim ico As Icon
                            Try
                                ico = GetIcon(mPath & FI.Name)

                                HashIconeIndex.Add(FI.Extension, Iindex)
                                HashIco.Add(FI.Extension, ico)
                                ImageList1.Images.Add(ico)
                                Iindex += 1
                            Catch ex As Exception
                                HashIconeIndex.Add(FI.Extension, Iindex)
                                ImageList1.Images.Add(mMissingBMP)
                                HashIco.Add(FI.Extension, mMissingBMP)
                                Iindex += 1
                                ico = Nothing
                            End Try
                        End If
                    End If
                    ' A Nothing entry gives index -1, and such files stay in FIs2 but are skipped
                    ' when rows are drawn.
                    If HashIco(FI.Extension) Is Nothing Then
                        FI.IconeIndex = -1
                    Else
                        FI.IconeIndex = CInt(HashIconeIndex(FI.Extension))
                    End If
                    FIs2.Add(FI)
                End If
            Next
        End If
        ' Sorting runs on every call, cached or not, so a column click re-sorts without rescanning
        ' the folder.
        FIs2.Sort(mTri, mTriOrdre)

        Dim Ok As Boolean
        Dim NewItem As System.Windows.Forms.ListViewItem
        ListFile.BeginUpdate()
        ListFile.Items.Clear()
        Dim i As Short
        For i = 0 To FIs2.Count - 1
            Dim FI As MyFileInfo = FIs2(i)
            Ok = True
            NewItem = New System.Windows.Forms.ListViewItem(FI.Name)
            ' The sub-items are added in column order, Taille first and then Date.
            NewItem.SubItems.Add(FI.GetChaineLength)
            NewItem.SubItems.Add(FI.LastWriteTime.ToString)
            If FI.IconeIndex >= 0 Then
                ListFile.Items.Add(NewItem).ImageIndex = FI.IconeIndex
            End If
        Next
        ListFile.EndUpdate()

    End Function


    ''' <summary>
    ''' Strips "*" from each pattern and compares it case-insensitively with FileInfo.Extension,
    ''' which includes the dot. For example, "*.SQL" becomes ".SQL" and matches "a.sql".
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean
        If mFilter = "*.*" Then Return True
        Dim Liste() As String = mFilter.Replace("*", "").Split(";"c)
        Dim i As Integer
        For i = 0 To Liste.Length - 1
            If Liste(i).ToUpper = Ext.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses the same comparison as IsExtensionOK against a fixed list. Every extension listed here
    ''' has a case in GetBitmapExtension, so adding one means changing both.
    ''' </summary>
    Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean
        Dim MisFilter As String = "*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx;*.tcx;*.gpx;*.mgp;*.fitlog"
        Dim Liste() As String = MisFilter.Replace("*", "").Split(";"c)
        Dim i As Integer
        For i = 0 To Liste.Length - 1
            If Liste(i).ToUpper = Ext.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Chooses a symbol name from the lower-cased extension and renders it at 16 by 16, the same
    ''' size as the other list images.
    ''' </summary>
    Private Function GetBitmapExtension(ByVal Fi As System.IO.FileInfo) As System.Drawing.Bitmap
        Dim NomSymbole As String = ""
        Select Case Fi.Extension.ToLower
            Case ".inx" : NomSymbole = "PrimaryKey"
            Case ".sql" : NomSymbole = "SQL"
            Case ".mis" : NomSymbole = "Symboles"
            Case ".msh" : NomSymbole = "FondCarte"
            Case ".msx" : NomSymbole = "ForeignKey"
            Case ".selrazo" : NomSymbole = "TableAttributs"
            Case ".mat" : NomSymbole = "Mat"
            Case ".mmg" : NomSymbole = "Barres3D"
            Case ".log" : NomSymbole = "Journal"
            Case ".mic" : NomSymbole = "Mic"
            Case ".xls", ".xlsx" : NomSymbole = "Excel"
            Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif" : NomSymbole = "Bitmap"
            Case ".tcx", ".gpx", ".mgp", ".fitlog" : NomSymbole = "Reseau"
        End Select
        Return SELRAZO.Config.Symboles.MySymbole.GetBitmap(NomSymbole, True, New RectangleF(0, 0, 16, 16))
    End Function


    ''' <summary>
    ''' Clicking the active column reverses the order, while clicking another column switches the
    ''' key and keeps the current order. For example, from Names ascending, a Taille click gives
    ''' Sizes ascending and a second Taille click gives Sizes descending. Other column indices only
    ''' redraw.
    ''' </summary>
    Private Sub ListFile_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListFile.ColumnClick
        Select Case e.Column
            Case 0 'Noms
                If mTri = SortType.Noms Then
                    If mTriOrdre = SortOrdre.Ascending Then
                        mTriOrdre = SortOrdre.Descending
                    Else
                        mTriOrdre = SortOrdre.Ascending
                    End If
                End If
                mTri = SortType.Noms
            Case 1 'Tailles

                If mTri = SortType.Tailles Then
                    If mTriOrdre = SortOrdre.Ascending Then
                        mTriOrdre = SortOrdre.Descending
                    Else
                        mTriOrdre = SortOrdre.Ascending
                    End If
                End If
                mTri = SortType.Tailles
            Case 2 'Dates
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


    ''' <summary>
    ''' The Icon from FromHandle does not own the native handle, so it is cloned before DestroyIcon
    ''' frees the handle. Exceptions are not caught here and reach the caller's fallback.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As Icon
        Dim hr As IntPtr
        Dim shfi As New SHFILEINFO()
        hr = SHGetFileInfo(Filename, 0, shfi, System.Runtime.InteropServices.Marshal.SizeOf(shfi), SHGFI_ICON Or SHGFI_SMALLICON)
        Dim ico As Icon = CType(Icon.FromHandle(shfi.hIcon).Clone(), Icon)
        DestroyIcon(shfi.hIcon)

        Return ico

    End Function

    ''' <summary>
    ''' IsLock blocks re-entry while SetLibrairie rescans the chosen library.
    ''' </summary>
    Private Sub Liste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.Click
        If IsLock Then Exit Sub
        IsLock = True
        Dim mItem As ListViewItem
        mItem = Liste.FocusedItem
        SetLibrairie(mItem.Text)
        IsLock = False

    End Sub

    ''' <summary>
    ''' Copies the focused file name into Nom, which Button2_Click reads.
    ''' </summary>
    Private Sub ListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.Click

        If IsLock Then Exit Sub
        If Not SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Sub
        Dim M As ListViewItem = ListFile.FocusedItem
        Nom.Text = M.Text
        IsLock = False
    End Sub

    ''' <summary>
    ''' A double-click fills Nom and then runs the same validation as the OK button.
    ''' </summary>
    Private Sub ListFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.DoubleClick
        Nom.Text = ListFile.FocusedItem.Text
        Button2_Click(Nothing, Nothing)
    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim f As New ChangeDataPath
        f.ShowDialog()
        InitListe()
    End Sub

    ''' <summary>
    ''' Opens the Library dialog, then reloads the library list so any additions show up.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim f As New Library
        f.ShowDialog()
        InitListe()
    End Sub

    ''' <summary>
    ''' In file mode it builds "library.name" and passes it to Fonctions.RenvoiFichier to get the
    ''' path, accepting it only if that file exists. In ModeDirectory only the library's existence
    ''' is checked, and mFileName is left as it was.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not SELRAZO.Config.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Sub
        If Not ModeDirectory Then
            If Nom.Text = "" Then Exit Sub
            mFileName = mLibrairie & "." & Nom.Text
            mFileName = Fonctions.RenvoiFichier(mFileName)
            If System.IO.File.Exists(mFileName) Then
            Else
                Exit Sub
            End If
        End If
        ' Setting DialogResult on a form shown modally closes it.
        SELRAZO.Config.CONFIG.GENERAL.LastDirectoryVisited = LastVisitedDirectory
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' mFileName is also written by the file menu's delete and rename actions, so after those it
    ''' holds that file's path.
    ''' </summary>
    Public ReadOnly Property FileName() As String
        Get
            Return mFileName
        End Get
    End Property

    ''' <summary>
    ''' Recomputed from the current selection on each read, independently of Button2_Click, and
    ''' without checking that the files exist.
    ''' </summary>
    Public ReadOnly Property FileNames() As System.Collections.Generic.List(Of String)
        Get
            Dim result As New List(Of String)
            For Each item As ListViewItem In ListFile.Items
                If item.Selected Then
                    Dim fil As String = mLibrairie & "." & item.Text
                    fil = Fonctions.RenvoiFichier(fil)
                    result.Add(fil)
                End If
            Next
            Return result
        End Get
    End Property


    Private Sub Liste_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Liste.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListe()
        End If
    End Sub

    ''' <summary>
    ''' A fresh menu is built on each right-click. MenuListe_Click dispatches on item position (0
    ''' add, 1 delete, 2 rename, 3 separator, 4 refresh), so this order must be kept.
    ''' </summary>
    Public Function ContexteMenuListe()
        Dim Handler As New EventHandler(AddressOf MenuListe_Click)
        Dim ContexMenu As New ContextMenu
        ContexMenu.MenuItems.Add(New MyMenuItem("Ajouter une librairie", "DossierAdd", Handler, Shortcut.None))
        ContexMenu.MenuItems.Add(New MyMenuItem("Supprimer", "DossierSupprimer", Handler, Shortcut.None))
        ContexMenu.MenuItems.Add(New MyMenuItem("Renommer", "DossierRenommer", Handler, Shortcut.None))
        ContexMenu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        ContexMenu.MenuItems.Add(New MyMenuItem("Rafraîchir", "Rafraichir", Handler, Shortcut.None))
        ' With no focused library, only Ajouter stays enabled.
        If Liste.FocusedItem Is Nothing Then
            ContexMenu.MenuItems(1).Enabled = False
            ContexMenu.MenuItems(2).Enabled = False
            ContexMenu.MenuItems(4).Enabled = False
        End If
        Liste.ContextMenu = ContexMenu
    End Function

    Private Sub MenuListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case CType(sender, MenuItem).Index
            Case 0 'Ajoute une librairie
                Button1_Click(Nothing, Nothing)
            Case 1 'Supprimer une librairie
                If MsgBox("Voulez vous réellement supprimer cette librairie :" & vbNewLine & Liste.FocusedItem.Text, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    SELRAZO.Config.CONFIG.GENERAL.Libs.Remove(Liste.FocusedItem.Text)
                    InitListe()
                End If
            Case 2 'Renommer une librairie
                Dim NewName As String = InputBox("Entrez un nouveau nom de librairie à la place de " & Liste.FocusedItem.Text, "Renommer une librairie")
                If NewName <> "" Then
                    SELRAZO.Config.CONFIG.GENERAL.Libs.Rename(Liste.FocusedItem.Text, NewName)
                    ' Success is judged afterwards from name existence, and the row and current
                    ' library change only when the old name is gone and the new one exists.
                    If Not SELRAZO.Config.CONFIG.GENERAL.Libs.NomExist(Liste.FocusedItem.Text) AndAlso SELRAZO.Config.CONFIG.GENERAL.Libs.NomExist(NewName) Then
                        Liste.FocusedItem.Text = NewName
                        IsLock = True
                        ' Clearing mRepEnCours forces a rescan even though the folder path may be
                        ' the same.
                        mRepEnCours = ""
                        SetLibrairie(NewName)
                        IsLock = False
                    End If
                End If
            Case 4 'Rafraichir la liste
                ' The same forced rescan as after a rename, done on the focused library.
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(Liste.FocusedItem.Text)
                IsLock = False
            Case Else
        End Select
    End Sub

    Private Sub ListFile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListFile.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListFile()
        End If
    End Sub
    ''' <summary>
    ''' Item positions match the cases in MenuListFile_Click. With no focused file, only Rafraîchir
    ''' stays enabled.
    ''' </summary>
    Public Function ContexteMenuListFile()
        Dim Handler As New EventHandler(AddressOf MenuListFile_Click)
        Dim ContexMenu As New ContextMenu
        ContexMenu.MenuItems.Add(New MyMenuItem("Ouvrir", "Add", Handler, Shortcut.None))
        ContexMenu.MenuItems.Add(New MyMenuItem("Supprimer", "Supprimer", Handler, Shortcut.None))
        ContexMenu.MenuItems.Add(New MyMenuItem("Renommer", "DossierRenommer", Handler, Shortcut.None))
        ContexMenu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        ContexMenu.MenuItems.Add(New MyMenuItem("Rafraîchir", "Rafraichir", Handler, Shortcut.None))
        ListFile.ContextMenu = ContexMenu
        If ListFile.FocusedItem Is Nothing Then
            ContexMenu.MenuItems(0).Enabled = False
            ContexMenu.MenuItems(1).Enabled = False
            ContexMenu.MenuItems(2).Enabled = False
        End If
    End Function

    Private Sub MenuListFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Select Case CType(sender, MenuItem).Index
            Case 0 'Ouvrir
                If ListFile.FocusedItem IsNot Nothing Then
                    ListFile_DoubleClick(sender, e)
                End If
            Case 1
                'Suprimer
                If ListFile.FocusedItem IsNot Nothing Then
                    ' Deletes the file from disk first, then removes its row and its FIs2 entry,
                    ' so the cache count matches the folder at the next redraw.
                    Dim fn As String = ListFile.FocusedItem.Text
                    mFileName = mLibrairie & "." & fn
                    mFileName = Fonctions.RenvoiFichier(mFileName)
                    If IO.File.Exists(mFileName) Then
                        If MsgBox("Voulez vous réellement supprimer le fichier :" & vbNewLine & mFileName, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                            Try
                                IO.File.Delete(mFileName)
                                Nom.Text = ""
                                ListFile.FocusedItem.Remove()
                                FIs2.Remove(fn)
                            Catch ex As Exception
                                MsgBox(ex.Message)
                            End Try
                        End If
                    End If
                End If
            ' FocusedItem is not checked here, because the menu disables this item when no file is
            ' focused.
            Case 2
                'Renommer
                Dim fn As String = ListFile.FocusedItem.Text
                ' Splits at the last dot so that only the base name is edited. For example,
                ' "a.b.sql" gives pt = 3, base "a.b" and extension ".sql", and a name without a
                ' dot gives pt = length and an empty extension.
                Dim pt As Integer = fn.LastIndexOf(".")
                If pt < 0 Then pt = fn.Length
                Dim rena As String = InputBox("Entrez le nouveau nom de fichier", "Renommer un fichier", fn.Substring(0, pt))

                mFileName = mLibrairie & "." & fn
                mFileName = Fonctions.RenvoiFichier(mFileName)
                If IO.File.Exists(mFileName) And rena <> "" Then
                    Try
                        ' Renaming is a copy followed by a delete. An IOException from the copy
                        ' aborts before the original is deleted, and the extension is passed to
                        ' RenvoiFichier as a separate argument.
                        IO.File.Copy(mFileName, Fonctions.RenvoiFichier(mLibrairie & "." & rena, fn.Substring(pt)))
                    Catch ex As IO.IOException
                        MsgBox(ex.Message)
                        Exit Sub
                    End Try
                    IO.File.Delete(mFileName)
                    ListFile.FocusedItem.Text = rena & fn.Substring(pt)
                    Nom.Text = ListFile.FocusedItem.Text
                    ' Keeps the cached entry in step with the renamed row and file.
                    FIs2.Rename(fn, rena & fn.Substring(pt))
                End If

            ' Forces a rescan of the current library's folder.
            Case 4 'Rafraichir la liste
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(mLibrairie)
                IsLock = False
            Case Else
        End Select
    End Sub

End Class
End Namespace
