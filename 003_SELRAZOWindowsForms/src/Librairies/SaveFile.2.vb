Imports SELRAZO.Config

Namespace Librairies
Public Class SaveFile
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Bound to the ANSI entry point, so SHFILEINFO's fixed-length strings are marshalled as
    ''' single-byte text; the struct size passed in cbSizeFileInfo must match that layout.
    ''' </summary>
    Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbSizeFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
    ''' <summary>
    ''' Frees the shell icon handle once GetIcon has cloned it into a managed Icon.
    ''' </summary>
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' GetIcon combines these flags so the shell writes a small icon handle into SHFILEINFO.hIcon.
    ''' </summary>
    Public Const SHGFI_ICON = &H100
    Public Const SHGFI_SMALLICON = &H1

    ''' <summary>
    ''' Field order and the 260 and 80 character sizes follow the Windows structure; Marshal.SizeOf
    ''' of this struct is passed to the shell as the buffer size.
    ''' </summary>
    Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' Passed with SortOrdre to FIs2.Sort; the column-click handler only selects Noms, Tailles or
    ''' Dates.
    ''' </summary>
    Enum SortType
        Noms = 0
        Tailles = 1
        Dates = 2
        Extensions = 3
    End Enum

    Enum SortOrdre
        Ascending = 0
        Descending = 1
    End Enum


    ''' <summary>
    ''' Semicolon-joined patterns such as "*.txt;*.rtf"; the exact value "*.*" makes IsExtensionOK
    ''' accept every file.
    ''' </summary>
    Private mFilter As String = "*.*"
    Private mFileName As String = ""
    ''' <summary>
    ''' Pattern string of each filter entry, kept at the same index as its description in FiltreItem
    ''' so GetActiveExtension can map the combo index back to its patterns.
    ''' </summary>
    Private mFiltres As New ArrayList
    ''' <summary>
    ''' Current library name; SetLibrairie, InitialLibrairie and InitialDirectory replace it, and
    ''' the save path is built from it.
    ''' </summary>
    Private mLibrairie As String = "SOURCES"

    Private mIsValideNameCouche As Boolean = False


    ''' <summary>
    ''' Cached, filter-matching file list of the folder in mRepEnCours; it is reused across calls so
    ''' icons are not fetched again when only the sort changes.
    ''' </summary>
    Private FIs2 As New MyFileInfoArray
    Private mTri As SortType = SortType.Noms
    Private mTriOrdre As SortOrdre = SortOrdre.Ascending
    Private mMaxWidth As Integer = 200
    ''' <summary>
    ''' Extension to Icon or Bitmap. It is cleared together with HashIconeIndex and ImageList1 so
    ''' that the stored indexes always point at the right image.
    ''' </summary>
    Private HashIco As New Hashtable
    Private HashIconeIndex As New Hashtable
    ''' <summary>
    ''' Path of the folder currently cached in FIs2; setting it to "" forces the next listing to
    ''' rebuild everything.
    ''' </summary>
    Private mRepEnCours As String = ""

    Dim mMissingBMP As Bitmap

    Public Sub New()
        InitializeComponent()
        ' Index 0 of ImageList2 is the image InitListe gives every library row.
        ImageList2.Images.Add(Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))

        ' Fallback image used when the shell cannot supply an icon for an extension.
        mMissingBMP = Symboles.MySymbole.GetBitmap("MissingFile", True, New RectangleF(0, 0, 16, 16))

    End Sub

    ''' <summary>
    ''' The columns are created before InitListe fills them; IsLock is cleared last, so clicks
    ''' during the initial fill are ignored.
    ''' </summary>
    Private Sub SaveFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Liste.Columns.Add("Nom", Liste.Width, HorizontalAlignment.Left)
        ListFile.Columns.Add("Nom", 250, HorizontalAlignment.Left)
        ListFile.Columns.Add("Taille", 80, HorizontalAlignment.Right)
        ListFile.Columns.Add("Date", 150, HorizontalAlignment.Left)
        Librairie.Enabled = False
        InitListe()
        IsLock = False
    End Sub

    ''' <summary>
    ''' Rebuilds the library list from the configuration and then reselects mLibrairie, which also
    ''' refreshes the file list; it is called again after the library manager closes.
    ''' </summary>
    Private Sub InitListe()
        Liste.Items.Clear()
        Dim Libs As ArrayList = CONFIG.GENERAL.Libs.GetSortedListeLibs()
        For i As Short = 0 To Libs.Count - 1
            Dim S As String = CStr(Libs(i))
            Dim LSI As New ListViewItem(S)
            Liste.Items.Add(LSI).ImageIndex = 0
        Next
        SetLibrairie(mLibrairie)
    End Sub

#Region " Propriétés "
    Public Property IsValideNameCouche() As Boolean
        Get
            Return mIsValideNameCouche
        End Get
        Set(ByVal Value As Boolean)
            mIsValideNameCouche = Value
        End Set
    End Property

    Public Property Titre() As String
        Get
            Return Text
        End Get
        Set(ByVal Value As String)
            Text = Value
        End Set
    End Property

    Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal Value As String)
        End Set
    End Property


    ''' <summary>
    ''' Text of the name box, which the file-list clicks also fill.
    ''' </summary>
    Property NomFichier() As String
        Get
            Return Nom.Text
        End Get
        Set(ByVal Value As String)
            Nom.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' A path is translated to its library name only when it belongs to a registered library; an
    ''' empty or unknown path keeps the current library.
    ''' </summary>
    WriteOnly Property InitialDirectory() As String
        Set(ByVal Value As String)

            If Not Value = "" Then
                If CONFIG.GENERAL.mLibs.PathExist(Value) Then
                    mLibrairie = CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                End If
            End If

        End Set
    End Property

    ''' <summary>
    ''' Path of the current library; a successful save stores it in
    ''' CONFIG.GENERAL.LastDirectoryVisited.
    ''' </summary>
    ReadOnly Property LastVisitedDirectory() As String
        Get
            Return CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns "" when the stored name is no longer registered. The setter accepts
    ''' either a library name or a library path, and checks it as a name first.
    ''' </summary>
    Property InitialLibrairie() As String
        Get
            If CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
                Return mLibrairie
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            If Not Value = "" Then
                If CONFIG.GENERAL.mLibs.NomExist(Value) Then
                    mLibrairie = Value
                ElseIf CONFIG.GENERAL.mLibs.PathExist(Value) Then
                    mLibrairie = CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Starts True so that no click handler acts until Load has finished its setup.
    ''' </summary>
    Private IsLock As Boolean = True

    ''' <summary>
    ''' Parses the Windows filter format "description|pattern|description|pattern". For "Texte
    ''' (*.txt)|*.txt|Tous|*.rtf;*.doc", the combo gets two descriptions, mFiltres gets "*.txt" and
    ''' "*.rtf;*.doc", and mFilter becomes "*.txt;*.rtf;*.doc". A value without "|" adds no combo
    ''' items and leaves mFilter as it was.
    ''' </summary>
    WriteOnly Property Filter() As String
        Set(ByVal Value As String)

            ' Held True while the combo is rebuilt and released only at the end, so the click
            ' handlers ignore input during the rebuild.
            IsLock = True

            FiltreItem.Items.Clear()
            mFiltres.Clear()

            If Not Value = "" Then

                ' Values encountered: "Description (Extension List)" or
                ' "Local disk|*.txt" or "Rich Text File (*.rtf), MS Word
                ' Documents (*.doc),  BitMap (*.bmp)|*.rtf;*.doc;*.bmp"

                Dim Params() As String = Value.Split("|".ToCharArray())

                If Params.Length > 1 Then
                    mFilter = ""
                    ' Odd indexes hold patterns and the entry before each holds its description; a
                    ' trailing description with no pattern is never read.
                    For i As Integer = 1 To Params.Length - 1 Step 2
                        mFilter &= Params(i) & ";"
                        mFiltres.Add(Params(i))
                        FiltreItem.Items.Add(Params(i - 1))
                    Next
                End If

                ' The dialog title is taken from the description only when exactly one description
                ' and pattern pair is given.
                If Params.Length = 2 Then
                    Me.Text = Params(0)
                End If

                ' Removes the separator added after the last pattern, so "*.txt;*.rtf;" becomes
                ' "*.txt;*.rtf".
                If mFilter.EndsWith(";") Then
                    mFilter = mFilter.Remove(mFilter.Length - 1)
                End If

            Else
                ' With an empty filter a single generic entry is shown and mFilter keeps its
                ' current value, "*.*" by default.
                FiltreItem.Items.Add("Tous les fichiers")
            End If
            Filtre.Text = mFilter

            FilterIndex = 0

            IsLock = False

        End Set
    End Property

    ''' <summary>
    ''' Selects an entry by copying its text into the combo; a value at or above the item count is
    ''' ignored.
    ''' </summary>
    WriteOnly Property FilterIndex() As Integer
        Set(ByVal Value As Integer)
            If Value < FiltreItem.Items.Count Then
                IsLock = True
                FiltreItem.Text = CStr(FiltreItem.Items(Value))
                IsLock = False
            End If
        End Set
    End Property

#End Region


#Region "UI"

    ''' <summary>
    ''' An unregistered name is still shown and stored, but DataPath and the file list are then left
    ''' as they were.
    ''' </summary>
    Private Sub SetLibrairie(ByVal l As String)

        Librairie.Text = l

        mLibrairie = l

        If CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            DataPath.Text = CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
            AfficherContenuDossier()
        End If

    End Sub


    ''' <summary>
    ''' Works in two phases. It rebuilds the cached file list and icons only when the folder or its
    ''' file count has changed, then it sorts and redisplays the list on every call.
    ''' </summary>
    Private Function AfficherContenuDossier()
        ListFile.Items.Clear()

        Dim Fis() As System.IO.FileInfo
        Dim Fi As System.IO.FileInfo

        If Not CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            Return Nothing
        End If

        Dim l As String = CONFIG.GENERAL.mLibs.Chemin(mLibrairie)

        Dim dirInfo As New System.IO.DirectoryInfo(l)

        ' If the folder cannot be read, the cache is emptied and the list, already cleared, stays
        ' empty.
        Try
            Fis = dirInfo.GetFiles
        Catch ex As Exception
            FIs2.Clear()
            Exit Function
        End Try

        ' Fis counts every file, while FIs2 holds only files that match the filter, so whenever
        ' the filter excludes a file the counts differ and the cache is rebuilt.
        If l <> mRepEnCours Or Fis.Length <> Me.FIs2.Count Then

            HashIco.Clear()
            HashIconeIndex.Clear()
            ImageList1.Images.Clear()

            Me.FIs2.Clear()
            mRepEnCours = l

            If Fis.Length = 0 Then
                Me.FIs2.Clear()
                Exit Function
            End If

            Dim IconeIndex As Integer = 0

            ' Only the first file of each extension fetches an image; later files with that
            ' extension reuse its index.
            For Each Fi In Fis
                If IsExtensionOK(Fi.Extension) Then
                    Dim mfi As New MyFileInfo(Fi)
                    If Not HashIco.ContainsKey(Fi.Extension) Then

                        ' Extensions used by the application take named symbol bitmaps; all others
                        ' ask the shell for the icon of the actual file.
                        If IsMisBmpExtensionOK(Fi.Extension) Then
                            Dim BMP As Bitmap = GetBitmapExtension(Fi)
                            HashIconeIndex.Add(mfi.Extension, IconeIndex)
                            HashIco.Add(mfi.Extension, BMP)
                            ImageList1.Images.Add(BMP)
                            IconeIndex += 1
                        Else

                            Try
                                ' The library path is joined directly to the file name, so this
                                ' only finds the file when the path ends with a separator.
                                Dim Ico As Icon = GetIcon(l & mfi.Name)
                                HashIconeIndex.Add(mfi.Extension, IconeIndex)
                                HashIco.Add(mfi.Extension, Ico)
                                ImageList1.Images.Add(Ico)
                                IconeIndex += 1
                            Catch ex As Exception
                                ' A failed icon lookup still reserves an index for the extension,
                                ' using the fallback bitmap, so later files of that extension do
                                ' not try the shell again.
                                HashIconeIndex.Add(mfi.Extension, IconeIndex)
                                ImageList1.Images.Add(mMissingBMP)
                                HashIco.Add(mfi.Extension, mMissingBMP)
                                IconeIndex += 1
                                Dim Ico As Icon
                                Ico = Nothing
                            End Try
                        End If
                    End If

                    ' A file whose cached image is Nothing gets -1 and is skipped when the list is
                    ' filled.
                    If HashIco(mfi.Extension) Is Nothing Then
                        mfi.IconeIndex = -1
                    Else
                        mfi.IconeIndex = CInt(HashIconeIndex(mfi.Extension))
                    End If

                    FIs2.Add(mfi)
                End If
            Next
        End If

        ' Sorting happens on every call, so a column click reorders the cached list without
        ' rebuilding it.
        FIs2.Sort(mTri, mTriOrdre)

        ListFile.BeginUpdate()
        ListFile.Items.Clear()
        For i As Short = 0 To FIs2.Count - 1
            Dim j As Boolean = True


            Dim mfi As MyFileInfo = FIs2(i)

            Dim LSI As New ListViewItem(mfi.Name)
            ' Size text comes from MyFileInfo.GetChaineLength, and the date uses the current
            ' culture's default format.
            LSI.SubItems.Add(mfi.GetChaineLength)
            LSI.SubItems.Add(mfi.LastWriteTime.ToString)

            If mfi.IconeIndex >= 0 Then
                ListFile.Items.Add(LSI).ImageIndex = mfi.IconeIndex
            End If

        Next
        ListFile.EndUpdate()


    End Function

    ''' <summary>
    ''' Strips the asterisks and compares each entry with FileInfo.Extension, ignoring case. For
    ''' example, "*.txt;*.rtf" gives ".txt" and ".rtf", so ".TXT" matches. A "*.*" entry inside a
    ''' longer list becomes "." and matches no extension.
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean
        If mFilter = "*.*" Then
            Return True
        End If

        Dim Params() As String = mFilter.Replace("*", "").Split(";".ToCharArray())
        Dim i As Integer

        For i = 0 To Params.Length - 1
            If Params(i).ToUpper = Ext.ToUpper Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Fixed set of extensions that take their icon from GetBitmapExtension instead of the shell;
    ''' each one has a case in that method.
    ''' </summary>
    Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean

        Dim s As String = "*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx;*.tcx;*.gpx;*.mgp;*.fitlog"

        Dim Params() As String = s.Replace("*", "").Split(";".ToCharArray())
        Dim i As Integer

        For i = 0 To Params.Length - 1
            If Params(i).ToUpper = Ext.ToUpper Then
                Return True
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Maps an extension to a symbol name and renders it at 16 by 16; every extension accepted by
    ''' IsMisBmpExtensionOK has a case here, ignoring case.
    ''' </summary>
    Private Function GetBitmapExtension(ByVal Fi As IO.FileInfo) As Bitmap

        Dim Ext As String = ""

        Select Case Fi.Extension.ToLower
            Case ".inx"
                Ext = "PrimaryKey"
            Case ".sql"
                Ext = "SQL"
            Case ".mis"
                Ext = "Symboles"
            Case ".msh"
                Ext = "FondCarte"
            Case ".msx"
                Ext = "ForeignKey"
            Case ".selrazo"
                Ext = "TableAttributs"
            Case ".mat"
                Ext = "Mat"
            Case ".mmg"
                Ext = "Barres3D"
            Case ".log"
                Ext = "Journal"
            Case ".mic"
                Ext = "Mic"
            Case ".xls", ".xlsx"
                Ext = "Excel"
            Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif"
                Ext = "Bitmap"
            Case ".tcx", ".gpx", ".mgp", ".fitlog"
                Ext = "Reseau"
        End Select

        Return Symboles.MySymbole.GetBitmap(Ext, True, New RectangleF(0, 0, 16, 16))

    End Function

    ''' <summary>
    ''' Clicking the column that is already sorted flips the order; clicking another column switches
    ''' the key and keeps the order. For example, names ascending, then Size gives sizes ascending,
    ''' and Size again gives sizes descending.
    ''' </summary>
    Private Sub ListFile_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListFile.ColumnClick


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

        ' Usually reuses the cached list, so only the sort and the redisplay run.
        AfficherContenuDossier()

    End Sub


#End Region

    ''' <summary>
    ''' The icon is cloned so that DestroyIcon can free the shell handle without affecting the
    ''' returned Icon; an empty handle makes FromHandle throw, and AfficherContenuDossier catches
    ''' that.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As System.Drawing.Icon

        Dim hImg As IntPtr
        Dim shFolderInfo As New SHFILEINFO

        hImg = SHGetFileInfo(Filename, 0, shFolderInfo, Runtime.InteropServices.Marshal.SizeOf(shFolderInfo), SHGFI_ICON Or SHGFI_SMALLICON)

        Dim Ico As System.Drawing.Icon = CType(System.Drawing.Icon.FromHandle(shFolderInfo.hIcon).Clone(), System.Drawing.Icon)
        DestroyIcon(shFolderInfo.hIcon)
        Return Ico

    End Function

    ''' <summary>
    ''' The guard also blocks clicks that happen while another handler is reloading the library.
    ''' </summary>
    Private Sub Liste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.Click

        If IsLock Then
            Exit Sub
        End If
        IsLock = True

        Dim LSI As ListViewItem = Liste.FocusedItem

        SetLibrairie(LSI.Text)

        IsLock = False

    End Sub

    ''' <summary>
    ''' Copies the clicked file name into the name box only when the current library is registered.
    ''' </summary>
    Private Sub ListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.Click
        If IsLock Then
            Exit Sub
        End If

        If Not CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            Exit Sub
        End If


        Dim LSI As ListViewItem = ListFile.FocusedItem
        Nom.Text = LSI.Text

        IsLock = False

    End Sub

    ''' <summary>
    ''' Double-clicking acts as choosing the file and pressing the save button.
    ''' </summary>
    Private Sub ListFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.DoubleClick

        Nom.Text = ListFile.FocusedItem.Text
        Button2_Click(Nothing, Nothing)

    End Sub


    ''' <summary>
    ''' Opens the library manager modally, then reloads the list because libraries may have been
    ''' added or changed.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim L As New Library
        L.ShowDialog()
        InitListe()

    End Sub

#Region "Enregistrzer"

    Private Function GetActiveExtension() As String

        ' The combo index selects the pattern entry of that item, and its first extension is
        ' returned. With no selection the active extension is empty.
        Dim Params() As String = mFilter.Replace("*", "").Split(";".ToCharArray())
        Dim Index As Integer = FiltreItem.SelectedIndex

        If Index < 0 Then Return ""
        ' For example, with mFiltres holding "*.txt" and "*.rtf;*.doc", index 1 gives ".rtf". An
        ' index beyond mFiltres falls back to the same position in the combined mFilter.
        If Index < mFiltres.Count Then
            Params = CStr(mFiltres(Index)).Replace("*", "").Split(";".ToCharArray())
            Index = 0
        End If
        If Index >= Params.Length Then Return ""

        Return Params(Index)

    End Function

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' Nothing is saved unless a registered library and a non-empty name are present.
        If Not CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            Exit Sub
        End If

        If Nom.Text = "" Then Exit Sub


        Dim Params() As String = mFilter.Replace("*", "").Split(";".ToCharArray())
        Dim ExtActiv As String = GetActiveExtension()


        If mIsValideNameCouche Then
            ' Name rules are always checked. When the typed name ends with the active extension,
            ' the extension is removed first: "route.gpx" with ".gpx" is checked as "route".
            Dim NomCouche As String = Nom.Text

            If ExtActiv.Length > 0 AndAlso NomCouche.ToLower.EndsWith(ExtActiv.ToLower) Then
                NomCouche = NomCouche.Remove(NomCouche.Length - ExtActiv.Length)
            End If

            If Not IsValidNomFichier(NomCouche) Then
                MsgBox("Le nom de fichier ne doit contenir ni espace ni caractères spéciaux." & vbCrLf & "Vous pouvez utiliser le underscore ('_').", MsgBoxStyle.Information, "Sauvegarde")
                Exit Sub
            End If
        End If


        ' Library and typed name are joined as "library.name"; RenvoiFichier, given the active
        ' extension, returns the path that is checked with File.Exists and later read through
        ' FileName.
        mFileName = mLibrairie & "." & Nom.Text

        mFileName = RenvoiFichier(mFileName, ExtActiv)


        Dim Ok As Boolean = False

        ' A filter holding a single pattern accepts the composed name without any further
        ' extension check.
        If mFilter <> "*" And Params.Length = 1 Then
            Ok = True
        ElseIf mFilter <> "*.*" And Params.Length = 1 Then
            If mFileName.ToLower.EndsWith(ExtActiv) Then
                Ok = True
            Else
                mFileName &= ExtActiv
                Ok = True
            End If
        ElseIf mFilter = "*.*" Then
            If mFileName.IndexOf(".") > 0 Then
                Ok = True
            Else
                Ok = False
            End If
        Else
            If mFileName.IndexOf(".") > 0 Then
                ' The extension is taken from the file name's last dot, so it must be allowed by
                ' the filter and also equal the active extension.
                Dim Ext As String = IO.Path.GetExtension(mFileName)
                If IsExtensionOK(Ext) Then
                    If ExtActiv.ToLower = Ext.ToLower Then
                        Ok = True
                    Else
                        Ok = False
                    End If
                End If
            Else
                mFileName &= ExtActiv
                Ok = True
            End If
        End If

        ' Setting DialogResult closes the modal form; answering Cancel to the overwrite prompt
        ' leaves the dialog open.
        If Ok Then
            If IO.File.Exists(mFileName) Then

                If MsgBox("Le fichier exite déjà, voulez-vous le remplacer ?" + vbCrLf & mFileName, MsgBoxStyle.OkCancel, "Sauvegarde") = MsgBoxResult.Ok Then
                    CONFIG.GENERAL.LastDirectoryVisited = LastVisitedDirectory
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If

            Else
                CONFIG.GENERAL.LastDirectoryVisited = LastVisitedDirectory
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        Else
            ' The message shows the combined filter so the user can see which extensions are
            ' allowed.
            MsgBox("Vous devez saisir une extension valide pour la sauvegarde" + vbCrLf & mFilter, MsgBoxStyle.Information, "Sauvegarde")
        End If

    End Sub

#End Region


    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


#Region "Menu Contextuel"


    ''' <summary>
    ''' The menu is rebuilt on each right click so its enabled items match the current focus.
    ''' </summary>
    Private Sub Liste_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Liste.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListe()
        End If
    End Sub

    ''' <summary>
    ''' MenuListe_Click dispatches on item position: 0 add, 1 delete, 2 rename, 3 separator, 4
    ''' refresh. Changing the order here requires changing that Select Case.
    ''' </summary>
    Public Function ContexteMenuListe()

        Dim E As New System.EventHandler(AddressOf MenuListe_Click)
        Dim Menu As New ContextMenu
        Menu.MenuItems.Add(New MyMenuItem("Ajouter une librairie", "DossierAdd", E, Shortcut.None))
        Menu.MenuItems.Add(New MyMenuItem("Supprimer", "DossierSupprimer", E, Shortcut.None))
        Menu.MenuItems.Add(New MyMenuItem("Renommer", "DossierRenommer", E, Shortcut.None))
        Menu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        Menu.MenuItems.Add(New MyMenuItem("Rafraîchir", "Rafraichir", E, Shortcut.None))

        If Liste.FocusedItem Is Nothing Then
            Menu.MenuItems(1).Enabled = False
            Menu.MenuItems(2).Enabled = False
            Menu.MenuItems(4).Enabled = False
        End If

        Liste.ContextMenu = Menu
    End Function

    Private Sub MenuListe_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case DirectCast(sender, MenuItem).Index

            Case 0 'Ajouter
                Button1_Click(Nothing, Nothing)
            Case 1 'supprimer
                If MsgBox("Voulez vous réellement supprimer cette librairie :" & vbCrLf & Liste.FocusedItem.Text, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    CONFIG.GENERAL.Libs.Remove(Liste.FocusedItem.Text)
                End If
            Case 2 ' renommer
                Dim S As String = InputBox("Entrez un nouveau nom de librairie à la place de " & Liste.FocusedItem.Text, "Renommer une librairie")
                If S <> "" Then
                    ' The list text and the selection change only when the old name is gone and
                    ' the new one exists; clearing mRepEnCours forces the files of the renamed
                    ' library to be reloaded.
                    CONFIG.GENERAL.Libs.Rename(Liste.FocusedItem.Text, S)
                    If Not CONFIG.GENERAL.Libs.NomExist(Liste.FocusedItem.Text) AndAlso CONFIG.GENERAL.Libs.NomExist(S) Then
                        Liste.FocusedItem.Text = S
                        IsLock = True
                        mRepEnCours = ""
                        SetLibrairie(S)
                        IsLock = False

                    End If
                End If
            ' Clearing mRepEnCours rebuilds the cache even when the file count is unchanged, so
            ' files replaced or changed on disk show up.
            Case 4 'rafraichir
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(Liste.FocusedItem.Text)
                IsLock = False
        End Select
    End Sub

    Private Sub ListFile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListFile.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListFile()
        End If
    End Sub

    ''' <summary>
    ''' Uses the same position mapping as the library menu; Refresh stays enabled without a selected
    ''' file.
    ''' </summary>
    Public Function ContexteMenuListFile()

        Dim E As New System.EventHandler(AddressOf MenuListFile_Click)
        Dim Menu As New ContextMenu
        Menu.MenuItems.Add(New MyMenuItem("Enregistrer", "Disquette", E, Shortcut.None))
        Menu.MenuItems.Add(New MyMenuItem("Supprimer", "Supprimer", E, Shortcut.None))
        Menu.MenuItems.Add(New MyMenuItem("Renommer", "DossierRenommer", E, Shortcut.None))
        Menu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Separateur))
        Menu.MenuItems.Add(New MyMenuItem("Rafraîchir", "Rafraichir", E, Shortcut.None))

        ListFile.ContextMenu = Menu

        If ListFile.FocusedItem Is Nothing Then
            Menu.MenuItems(0).Enabled = False
            Menu.MenuItems(1).Enabled = False
            Menu.MenuItems(2).Enabled = False
        End If

    End Function

    Private Sub MenuListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Select Case DirectCast(sender, MenuItem).Index
            ' "Enregistrer" runs the double-click path, which saves under the focused file's name.
            Case 0 'Ajouter
                If ListFile.FocusedItem Is Nothing Then
                    Exit Sub
                End If
                ListFile_DoubleClick(sender, e)

            Case 1 'supprimer
                If ListFile.FocusedItem Is Nothing Then
                    Exit Sub
                End If

                Dim S As String = ListFile.FocusedItem.Text

                ' Built the same way as in the save button, but with no extension argument because
                ' the list text already includes one.
                mFileName = mLibrairie & "." & ListFile.FocusedItem.Text

                mFileName = RenvoiFichier(mFileName)
                If IO.File.Exists(mFileName) Then
                    If MsgBox("Voulez vous réellement supprimer le fichier :" & vbCrLf & mFileName, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        ' The row, the cache entry and the name box are updated only after the
                        ' delete succeeds; if it throws, all three are left as they were.
                        Try
                            IO.File.Delete(mFileName)
                            Nom.Text = ""
                            ListFile.FocusedItem.Remove()
                            FIs2.Remove(S)
                        Catch ex As Exception
                        End Try
                    End If
                End If

            Case 2 ' renommer
                Dim S As String = ListFile.FocusedItem.Text
                ' The extension runs from the last dot onward, so "a.b.txt" gives ".txt" and the
                ' prompt offers "a.b"; a name without a dot gets "" and is offered whole.
                Dim ExtS As String = If(S.LastIndexOf(".") >= 0, S.Substring(S.LastIndexOf(".")), "")
                Dim S2 As String = InputBox("Entrez le nouveau nom de fichier", "Renommer un fichier", S.Substring(0, S.Length - ExtS.Length))

                mFileName = mLibrairie & "." & ListFile.FocusedItem.Text

                mFileName = RenvoiFichier(mFileName)
                If IO.File.Exists(mFileName) And S2 <> "" Then
                    Try
                        ' Renaming is done as a copy followed by a delete. File.Copy without
                        ' overwrite throws when the target exists, so the message is shown and the
                        ' original file stays untouched.
                        IO.File.Copy(mFileName, RenvoiFichier(mLibrairie & "." & S2, ExtS))
                    Catch ex As Exception
                        MsgBox("Impossible de renommer le fichier :" & vbCrLf & ex.Message, MsgBoxStyle.Information, "Renommer un fichier")
                        Exit Sub
                    End Try
                    IO.File.Delete(mFileName)
                    ' The row, the name box and the cache all get the new base name with the
                    ' original extension kept.
                    ListFile.FocusedItem.Text = S2 + ExtS
                    Nom.Text = ListFile.FocusedItem.Text
                    FIs2.Rename(S, S2 + ExtS)
                End If


            Case 4 'rafraichir
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(mLibrairie)
                IsLock = False
        End Select
    End Sub


#End Region

End Class
End Namespace
