' Lets the user pick a configured library folder, browse its files filtered by extension, type an
' output name, and export the map held in mCarte either as map XML (.mic) or as a raster image at
' a chosen pixel size. The constructor sets Filter, which fills the format combo and the parallel
' pattern list mFilter. Load then runs InitListe → SetLibrairie → AfficherContenuDossier to list
' the files, with one icon cached per extension. The OK button (Button2) joins the library name
' and the typed name, asks before overwriting, and calls the shared Exporter. IsLock and
' LockTextChanged stop event handlers from reacting while the code itself changes controls; both
' start True and are released at the end of Load.
#Region "Imports"
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Base.Divers
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports System.IO
#End Region
Namespace Formes.Divers
''' <summary>
''' The dialog is driven by its controls' event handlers. Its only result is DialogResult together
''' with the path read back through FileName.
''' </summary>
Public Class ExportImage
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' The map being exported. It supplies the default size and the aspect ratio, and it is passed
    ''' to Exporter. It is assigned only when the constructor receives a non-null map.
    ''' </summary>
    Private mCarte As ICarte
    ''' <summary>
    ''' T chooses which formats the combo offers. The Filter setter rebuilds both the combo labels
    ''' and mFilter from the label|pattern pairs, so each label stays at the same index as its
    ''' pattern.
    ''' </summary>
    Public Sub New(ByVal Cs As ICarte, ByVal T As SaveType)
        ' Cette méthode est nécessaire pour le Concepteur Windows Form.
        InitializeComponent()

        If Not Cs Is Nothing Then
            mCarte = Cs
            Select Case T
                Case SaveType.Carte
                    Me.Filter = "Carte Cynorel (*.mic)|*.mic|Raster Cynorel (*.mir)|*.mir"
                Case SaveType.Image
                    Me.Filter = "Fichier Bitmap (*.bmp)|*.bmp|Fichier JPeg (*.jpg)|*.jpg|Fichier Tiff (*.tif)|*.tif|Fichier Tiff (*.tiff)|*.tiff|Fichier Png (*.png)|*.png|Fichier Gif (*.gif)|*.gif"
                Case SaveType.All
                    Me.Filter = "Carte Cynorel (*.mic)|*.mic|Raster Cynorel (*.mir)|*.mir|Fichier Bitmap (*.bmp)|*.bmp|Fichier JPeg (*.jpg)|*.jpg|Fichier Tiff (*.tif)|*.tif|Fichier Tiff (*.tiff)|*.tiff|Fichier Png (*.png)|*.png|Fichier Gif (*.gif)|*.gif"
            End Select
            ' FilterIndex returns IsLock to False when it finishes. The Filter setter just above
            ' has already done the same, so after construction the click handlers are live.
            Me.FilterIndex = 0
            ' The size starts at the map's own size, so an unchanged export makes Exporter take
            ' the unscaled GetBitmap path.
            Me.X.Text = mCarte.GetWidth.ToString
            Me.Y.Text = mCarte.GetHeight.ToString
            ' The first image added here has index 0, which InitListe gives to every library item.
            Me.ImageList2.Images.Add(MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
            Me.ImageList2.Images.Add(MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
            ' Cached as the fallback picture for any extension whose shell icon cannot be
            ' obtained.
            Me.mMissingBMP = MySymbole.GetBitmap("MissingFile", True, New RectangleF(0, 0, 16, 16))
        End If
    End Sub
    ''' <summary>
    ''' The columns are added in the order name, size, date, so ListFile_ColumnClick can map column
    ''' 0, 1 and 2 to those sort keys.
    ''' </summary>
    Private Sub TailleCadre_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Liste.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 100, HorizontalAlignment.Left)

        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Taille"), 80, HorizontalAlignment.Right)
        Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 150, HorizontalAlignment.Left)

        Me.Librairie.Enabled = False
        ' InitListe fills the library list and, through SetLibrairie, the file list for
        ' mLibrairie. This is why InitialDirectory or InitialLibrairie must be set before the form
        ' loads.
        InitListe()
        ' These assignments happen while LockTextChanged is still True, so the ratio handlers skip
        ' them. The locks are released only after this point.
        Me.X.Text = mCarte.GetWidth
        Me.Y.Text = mCarte.GetHeight
        Me.LockTextChanged = False
        Me.IsLock = False
    End Sub
    Public Sub Init()
    End Sub
    ''' <summary>
    ''' Breaks the X/Y feedback loop: each TextChanged handler sets it before writing the other box,
    ''' so the write does not bounce back.
    ''' </summary>
    Private LockTextChanged As Boolean = True
    ''' <summary>
    ''' Semicolon-separated patterns such as "*.mic;*.mir", in the same order as the FiltreItem
    ''' entries. "*.*" makes IsExtensionOK accept everything.
    ''' </summary>
    Private mFilter As String = "*.*"
    ''' <summary>
    ''' The full path built by the OK button or by a file context-menu action. Callers read it
    ''' through FileName.
    ''' </summary>
    Private mFileName As String = ""
    ''' <summary>
    ''' The key of the current library in the configuration, used to look up its folder path.
    ''' </summary>
    Private mLibrairie As String = "SOURCES"
    ''' <summary>
    ''' Cached list of the current folder's matching files. It is reused while the folder path and
    ''' the file count stay the same.
    ''' </summary>
    Private FIs2 As New Selrazo.Windows.Forms.MyFileInfoArray
    ''' <summary>
    ''' Sort key and direction passed to FIs2.Sort. Column clicks change them.
    ''' </summary>
    Private mTri As SortType = SortType.Noms
    Private mTriOrdre As SortOrdre = SortOrdre.Ascending
    Private mMaxWidth As Integer = 200
    ''' <summary>
    ''' Maps extension → image stored for it. HashIconeIndex maps extension → index in ImageList1.
    ''' Both are cleared together with ImageList1, which keeps the indices aligned.
    ''' </summary>
    Private HashIco As New Hashtable
    Private HashIconeIndex As New Hashtable
    ''' <summary>
    ''' Folder path that the FIs2 cache was built from. Setting it to "" forces the next listing to
    ''' reread the disk.
    ''' </summary>
    Private mRepEnCours As String = ""
    Private mMissingBMP As Bitmap
    ''' <summary>
    ''' While True, the click and combo-selection handlers return at once, so changes made by the
    ''' code do not trigger them.
    ''' </summary>
    Private IsLock As Boolean = True
    ''' <summary>
    ''' ANSI shell call that fills an SHFILEINFO. When SHGFI_ICON is requested, the returned hIcon
    ''' belongs to the caller and must be released with DestroyIcon.
    ''' </summary>
    Public Declare Function SHGetFileInfo Lib "shell32.dll" _
    Alias "SHGetFileInfoA" (ByVal pszPath As String, _
    ByVal dwFileAttributes As Integer, _
    ByRef psfi As SHFILEINFO, _
    ByVal cbSizeFileInfo As Integer, _
    ByVal uFlags As Integer) As IntPtr
    ''' <summary>
    ''' GetIcon combines these two flags into &amp;H101, which asks for a small icon handle.
    ''' </summary>
    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_SMALLICON As Integer = &H1
    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean
    ''' <summary>
    ''' Chooses which filter string the constructor installs: map formats only, image formats only,
    ''' or both.
    ''' </summary>
    Public Enum SaveType
        Carte
        Image
        All
    End Enum
    ''' <summary>
    ''' Column clicks reach Noms, Tailles and Dates. Extensions is never set by the code shown.
    ''' </summary>
    Public Enum SortType
        Noms
        Tailles
        Dates
        Extensions
    End Enum

    Public Enum SortOrdre
        Ascending
        Descending
    End Enum
    ''' <summary>
    ''' Sequential ANSI layout matching the shell structure. The fixed string sizes (260 for the
    ''' display name, 80 for the type name) make Marshal.SizeOf return the size the shell expects.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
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
    ''' Reads and writes the window caption. The Filter setter also overwrites it when it receives a
    ''' single label|pattern pair.
    ''' </summary>
    Public Property Titre() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal value As String)
            Me.Text = value
        End Set
    End Property

    ''' <summary>
    ''' The setter discards its value. The getter returns the path last built by the OK button or by
    ''' a file menu action.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal Value As String)
        End Set
    End Property
    ''' <summary>
    ''' The bare file name typed or clicked by the user, without library path. The OK button joins
    ''' it to mLibrairie.
    ''' </summary>
    Public Property NomFichier() As String
        Get
            Return Me.Nom.Text
        End Get
        Set(ByVal Value As String)
            Me.Nom.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Accepts a folder only if it is the path of a configured library, and keeps that library's
    ''' name. Empty or unknown paths leave the current library unchanged.
    ''' </summary>
    Public WriteOnly Property InitialDirectory() As String
        Set(ByVal Value As String)
            If Value <> "" Then
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Value) Then
                    mLibrairie = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Looks up the folder of the current library in mLibs.
    ''' </summary>
    Public ReadOnly Property LastVisitedDirectory() As String
        Get
            Return Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(mLibrairie)
        End Get
    End Property

    ''' <summary>
    ''' The getter returns "" once the current name is no longer configured. The setter tries the
    ''' value first as a library name and then as a library path.
    ''' </summary>
    Public Property InitialLibrairie() As String
        Get
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
                Return mLibrairie
            Else
                Return ""
            End If
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Value) Then
                    mLibrairie = Value
                ElseIf Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Value) Then
                    mLibrairie = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Example: "A (*.mic)|*.mic|B (*.mir)|*.mir" splits into 4 parts. The loop visits i = 1 and 3,
    ''' giving mFilter "*.mic;*.mir;" and combo entries "A (*.mic)" and "B (*.mir)". A trailing
    ''' label without a pattern is ignored.
    ''' </summary>
    Public WriteOnly Property Filter() As String
        Set(ByVal Value As String)
            IsLock = True
            Me.FiltreItem.Items.Clear()
            If Value <> "" Then
                'Carte Cynorel (*.mic)|*.mic|Raster Cynorel (*.mir)|*.mir
                Dim S() As String = Value.Split("|")
                ' A single part, with no "|", leaves mFilter as it was and adds no combo entry.
                If S.Length > 1 Then
                    mFilter = ""
                    For i As Integer = 1 To S.Length - 1 Step 2
                        mFilter &= S(i) & ";"
                        Me.FiltreItem.Items.Add(S(i - 1))
                    Next
                End If

                ' With exactly one pair, the label also becomes the window caption.
                If S.Length = 2 Then
                    Me.Text = S(0)
                End If
                ' Drops the separator left after the last pattern, so Split in GetActiveExtension
                ' does not produce an empty trailing entry.
                If mFilter.EndsWith(";") Then
                    mFilter = mFilter.Remove(mFilter.Length - 1)
                End If
            Else
                ' An empty value adds a single catch-all label but leaves mFilter unchanged.
                Me.FiltreItem.Items.Add("Tous les fichiers")
            End If
            Me.FilterIndex = 0
            IsLock = False
        End Set
    End Property

    ''' <summary>
    ''' Indices at or beyond the item count are ignored. The selection is made by setting the combo
    ''' Text, and IsLock is held so FiltreItem_SelectedIndexChanged does not run.
    ''' </summary>
    Public WriteOnly Property FilterIndex() As Integer
        Set(ByVal Value As Integer)
            If Value < Me.FiltreItem.Items.Count Then
                IsLock = True
                Me.FiltreItem.Text = Me.FiltreItem.Items(Value)
                IsLock = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' The label and mLibrairie are updated even when the name is unknown. In that case the folder
    ''' path and the file listing are left as they were.
    ''' </summary>
    Private Sub SetLibrairie(ByVal l As String)
        Me.Librairie.Text = l
        mLibrairie = l
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            Me.DataPath.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(mLibrairie)
            AfficherContenuDossier()
        End If
    End Sub
    ''' <summary>
    ''' Clears the view, then either rebuilds the FIs2 cache from disk or reuses it. It then sorts
    ''' the cache and refills ListFile.
    ''' </summary>
    Private Function AfficherContenuDossier() As Object
        Dim FIs() As IO.FileInfo
        ListFile.Items.Clear()
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) = False Then
            Exit Function
        End If

        Dim strPath As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs(mLibrairie)
        Dim RepCourant As New System.IO.DirectoryInfo(strPath)

        Try
            ' If the folder cannot be read, the cache is emptied and the view stays empty.
            FIs = RepCourant.GetFiles()
        Catch ex As Exception
            FIs2.Clear()
            Exit Function
        End Try


        ' A rename keeps the file count the same and does not trigger a rebuild here. That is why
        ' the file menu renames entries inside FIs2 directly and why Refresh blanks mRepEnCours.
        If strPath <> mRepEnCours Or (FIs.Length <> FIs2.Count) Then ' Une modif = nlle lecture
            HashIco.Clear()
            HashIconeIndex.Clear()
            ImageList1.Images.Clear()

            FIs2.Clear()
            mRepEnCours = strPath
            If FIs.Length = 0 Then
                FIs2.Clear()
                Exit Function
            End If

            ' Counts the images added so far, which is also the index the next image gets in
            ' ImageList1.
            Dim tIndex As Integer = 0
            For Each tFI As IO.FileInfo In FIs
                ' Only files whose extension appears in mFilter are cached or shown.
                If IsExtensionOK(tFI.Extension) Then

                    Dim mFI As New Selrazo.Windows.Forms.MyFileInfo(tFI)

                    ' The first file found with a given extension decides the icon for every file
                    ' with that extension in this folder.
                    If Not HashIco.ContainsKey(tFI.Extension) Then
                        ' Extensions known to GetBitmapExtension use the application's own 16×16
                        ' bitmaps. Only other extensions go through the shell.
                        If IsMisBmpExtensionOK(tFI.Extension) Then
                            Dim l3 As System.Drawing.Bitmap = GetBitmapExtension(tFI)
                            HashIconeIndex.Add(mFI.Extension, tIndex)
                            HashIco.Add(mFI.Extension, l3)
                            ImageList1.Images.Add(l3)
                            tIndex += 1
                        Else
                            Dim l As System.Drawing.Icon
                            Try
                                l = GetIcon(strPath & mFI.Name)
                                HashIconeIndex.Add(mFI.Extension, tIndex)
                                HashIco.Add(mFI.Extension, l)
                                ImageList1.Images.Add(l)
                                tIndex += 1
                            Catch ex As Exception
                                HashIconeIndex.Add(mFI.Extension, tIndex)
                                ImageList1.Images.Add(mMissingBMP)
                                HashIco.Add(mFI.Extension, mMissingBMP)
                                tIndex += 1
                                l = Nothing
                            End Try
                        End If
                    End If
                    ' An extension whose stored image is Nothing gets index -1, and the display
                    ' loop below then leaves that file out.
                    If HashIco(mFI.Extension) Is Nothing Then
                        mFI.IconeIndex = -1
                    Else
                        mFI.IconeIndex = HashIconeIndex(mFI.Extension)
                    End If
                    FIs2.Add(mFI)
                End If
            Next

        End If


        ' Sorting runs on every call, even when the cache was reused. A column click therefore
        ' re-sorts without reading the disk again.
        FIs2.Sort(mTri, mTriOrdre)
        ListFile.BeginUpdate()
        ListFile.Items.Clear()
        Dim lFI As Selrazo.Windows.Forms.MyFileInfo
        Dim isDessin As Boolean
        ' Creation des items
        For tInt As Short = 0 To FIs2.Count - 1
            lFI = FIs2(tInt)
            isDessin = True
            Dim aListViewItem As New System.Windows.Forms.ListViewItem(lFI.Name)
            aListViewItem.SubItems.Add(lFI.GetChaineLength)
            aListViewItem.SubItems.Add(lFI.LastWriteTime.ToString)
            ' Files without an icon index are not added to the view at all.
            If lFI.IconeIndex >= 0 Then
                ListFile.Items.Add(aListViewItem).ImageIndex = lFI.IconeIndex
            End If
        Next
        ListFile.EndUpdate()
    End Function
    ''' <summary>
    ''' Strips the asterisks and compares case-insensitively. For example, "*.mic;*.mir" becomes
    ''' ".mic" and ".mir", and a FileInfo.Extension of ".MIC" matches. A file with no extension has
    ''' "" and does not match.
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean
        If mFilter = "*.*" Then Return True
        Dim Filt() As String = mFilter.Replace("*", "").Split(CChar(";"))
        For i As Integer = 0 To Filt.Length - 1
            If Filt(i).ToUpper = Ext.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same comparison, run against the fixed list of extensions that GetBitmapExtension knows how
    ''' to map.
    ''' </summary>
    Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean
        Dim strAll As String = "*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx;*.tcx;*.gpx;*.mgp;*.fitlog"
        Dim Filt() As String = strAll.Replace("*", "").Split(CChar(";"))
        For i As Integer = 0 To Filt.Length - 1
            If Filt(i).ToUpper = Ext.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Maps a lower-cased extension to a symbol name for MySymbole. Each extension accepted by
    ''' IsMisBmpExtensionOK has a case here, so the empty default is not reached from
    ''' AfficherContenuDossier.
    ''' </summary>
    Private Function GetBitmapExtension(ByVal Fi As System.IO.FileInfo) As System.Drawing.Bitmap
        Dim mStr As String = ""
        Select Case Fi.Extension.ToLower
            Case ".inx"
                mStr = "PrimaryKey"
            Case ".sql"
                mStr = "SQL"
            Case ".mis"
                mStr = "Symboles"
            Case ".msh"
                mStr = "FondCarte"
            Case ".msx"
                mStr = "ForeignKey"
            Case ".selrazo"
                mStr = "TableAttributs"
            Case ".mat"
                mStr = "Mat"
            Case ".mmg"
                mStr = "Barres3D"
            Case ".log"
                mStr = "Journal"
            Case ".mic"
                mStr = "Mic"
            Case ".xls", ".xlsx"
                mStr = "Excel"
            Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif"
                mStr = "Bitmap"
            Case ".tcx", ".gpx", ".mgp", ".fitlog"
                mStr = "Reseau"
        End Select
        Return MySymbole.GetBitmap(mStr, True, New RectangleF(0, 0, 16, 16))
    End Function
    ''' <summary>
    ''' Clicking the active column flips the direction. Clicking another column switches the key and
    ''' keeps the current direction. For example, names ascending → click Name → names descending →
    ''' click Size → sizes descending.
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
        AfficherContenuDossier()
    End Sub
    ''' <summary>
    ''' Asks the shell for the small icon associated with the file and returns a copy of it; the
    ''' shell's handle is then released.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As System.Drawing.Icon

        ' The Clone lets the returned Icon own its own copy before DestroyIcon frees the shell's
        ' handle. Any exception from the conversion goes back to AfficherContenuDossier, which
        ' stores the missing bitmap.
        Dim hImg As IntPtr
        Dim shinfo As New SHFILEINFO()

        ' Prise de la petite icône associée au fichier
        hImg = SHGetFileInfo(Filename, 0, shinfo, _
                Marshal.SizeOf(shinfo), SHGFI_ICON Or SHGFI_SMALLICON)
        Dim ico As System.Drawing.Icon = CType(System.Drawing.Icon.FromHandle(shinfo.hIcon).Clone(), System.Drawing.Icon)
        DestroyIcon(shinfo.hIcon)
        Return ico

    End Function
    ''' <summary>
    ''' IsLock is held during the switch, so handlers triggered by refilling the views return at
    ''' once.
    ''' </summary>
    Private Sub Liste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.Click
        If IsLock Then Exit Sub
        IsLock = True

        Dim itm As ListViewItem = Liste.FocusedItem
        SetLibrairie(itm.Text)
        IsLock = False
    End Sub
    ''' <summary>
    ''' Copies the clicked file's full name, with extension, into the name box. It does nothing
    ''' while the current library is not configured.
    ''' </summary>
    Private Sub ListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.Click
        If IsLock Then Exit Sub
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) = False Then
            Exit Sub
        End If
        Dim itm As ListViewItem = ListFile.FocusedItem
        Me.Nom.Text = itm.Text
        IsLock = False
    End Sub
    ''' <summary>
    ''' Runs the same save path as the OK button, using the double-clicked name.
    ''' </summary>
    Private Sub ListFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.DoubleClick
        Me.Nom.Text = Me.ListFile.FocusedItem.Text
        Button2_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Opens the library dialog modally, then rebuilds the library list from the configuration.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Core As New Selrazo.Windows.Forms.Library
        Core.ShowDialog()
        InitListe()
    End Sub
    ''' <summary>
    ''' Adds one item per Libs key with image 0, then reselects mLibrairie so its folder is listed
    ''' again.
    ''' </summary>
    Private Sub InitListe()
        Me.Liste.Items.Clear()
        For Each l As KeyValuePair(Of String, String) In Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs
            Dim mName As String = l.Key
            Dim mViewItem As New System.Windows.Forms.ListViewItem(mName)
            Liste.Items.Add(mViewItem).ImageIndex = 0
        Next
        SetLibrairie(mLibrairie)
    End Sub
    Private Sub Liste_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Liste.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListe()
        End If
    End Sub
    ''' <summary>
    ''' Builds a new menu on each right-click. MenuListe_Click dispatches by position: 0 open, 1
    ''' delete, 2 rename, 3 separator, 4 refresh. Inserting an item shifts those numbers.
    ''' </summary>
    Public Function ContexteMenuListe()
        Dim Ev1 As New EventHandler(AddressOf MenuListe_Click)
        Dim Menu1 As New ContextMenuStrip
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.1"), Ev1, System.Windows.Forms.Keys.None))
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.2"), Ev1, System.Windows.Forms.Keys.None))
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.3"), Ev1, System.Windows.Forms.Keys.None))
        Menu1.Items.Add(New ToolStripSeparator)
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.4"), Ev1, System.Windows.Forms.Keys.None))

        ' With no focused library, only the first item stays enabled.
        If Me.Liste.FocusedItem Is Nothing Then
            Menu1.Items(1).Enabled = False
            Menu1.Items(2).Enabled = False
            Menu1.Items(4).Enabled = False
        End If

        Me.Liste.ContextMenuStrip = Menu1
    End Function
    ''' <summary>
    ''' The index is taken from the parent's item collection, so the separator counts as one
    ''' position.
    ''' </summary>
    Private Sub MenuListe_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MyMenu As System.Windows.Forms.ToolStripMenuItem
        Dim mInd As Integer
        MyMenu = sender
        mInd = MyMenu.GetCurrentParent.Items.IndexOf(MyMenu)
        Select Case mInd
            Case 0 ' Ouvrir
                Button3_Click(Nothing, Nothing)
            Case 1 ' Supprimer
                ' After the entry is removed, the folder label and the file view are cleared if
                ' the current library no longer exists. The list is then rebuilt.
                If MsgBox("Voulez vous réellement supprimer cette librairie :" & ControlChars.CrLf & Me.Liste.FocusedItem.Text, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Remove(Me.Liste.FocusedItem.Text)
                    If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibrairie) Then
                        mLibrairie = ""
                        Me.DataPath.Text = ""
                        Me.ListFile.Items.Clear()
                    End If
                    InitListe()
                End If
            Case 2 ' Renommer
                Dim NN As String = InputBox("Entrez un nouveau nom de librairie à la place de " & Me.Liste.FocusedItem.Text, "Renommer une librairie", "")
                If NN <> "" Then
                    Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Rename(Me.Liste.FocusedItem.Text, NN)
                    ' The item is renamed only if the old name is gone and the new one exists,
                    ' which confirms that Rename took effect.
                    If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(Me.Liste.FocusedItem.Text) AndAlso Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(NN) Then
                        Me.Liste.FocusedItem.Text = NN

                        Me.IsLock = True
                        ' Blanking the cached path forces SetLibrairie to reread the folder
                        ' instead of reusing FIs2.
                        mRepEnCours = ""
                        SetLibrairie(NN)
                        IsLock = False
                    End If
                End If
            Case 4 ' Actualiser
                Me.IsLock = True
                mRepEnCours = ""
                SetLibrairie(Me.Liste.FocusedItem.Text)
                IsLock = False
        End Select
    End Sub
    Private Sub ListFile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListFile.MouseUp
        If e.Button = System.Windows.Forms.MouseButtons.Right Then
            ContexteMenuListFile()
        End If
    End Sub
    ''' <summary>
    ''' Same positional layout as the library menu. With no focused file, open, delete and rename
    ''' are disabled and refresh stays available.
    ''' </summary>
    Public Function ContexteMenuListFile()
        Dim Ev1 As New EventHandler(AddressOf MenuListFile_Click)
        Dim Menu1 As New ContextMenuStrip
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.5"), Ev1, System.Windows.Forms.Keys.None))
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.2"), Ev1, System.Windows.Forms.Keys.None))
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.3"), Ev1, System.Windows.Forms.Keys.None))
        Menu1.Items.Add(New ToolStripSeparator)
        Menu1.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.4"), Ev1, System.Windows.Forms.Keys.None))
        Me.ListFile.ContextMenuStrip = Menu1
        If Me.ListFile.FocusedItem Is Nothing Then
            Menu1.Items(0).Enabled = False
            Menu1.Items(1).Enabled = False
            Menu1.Items(2).Enabled = False
        End If
    End Function
    ''' <summary>
    ''' Dispatches by the clicked item's position, as MenuListe_Click does.
    ''' </summary>
    Private Sub MenuListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim MyMenu As System.Windows.Forms.ToolStripMenuItem
        Dim mInd As Integer
        MyMenu = sender
        mInd = MyMenu.GetCurrentParent.Items.IndexOf(MyMenu)
        Select Case mInd
            Case 0 ' Ouvrir
                If Me.ListFile.FocusedItem Is Nothing Then Return
                ListFile_DoubleClick(sender, e)
            Case 1 ' Supprimer
                If Me.ListFile.FocusedItem Is Nothing Then Return
                Dim OldNom As String = Me.ListFile.FocusedItem.Text
                ' The library name and the file name are joined with a dot and passed to
                ' RenvoiFichier with a default extension to get the path on disk.
                mFileName = mLibrairie & "." & Me.ListFile.FocusedItem.Text
                mFileName = RenvoiFichier(mFileName, ".selrazo", False)
                If File.Exists(mFileName) Then
                    If MsgBox("Voulez vous réellement supprimer le fichier :" & ControlChars.CrLf & mFileName, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                        Try
                            File.Delete(mFileName)
                            Me.Nom.Text = ""
                            ' Removes the view item and the cache entry directly. The file count
                            ' drops, so the next listing rebuilds from disk anyway.
                            Me.ListFile.FocusedItem.Remove()
                            Me.FIs2.Remove(OldNom)
                        Catch ex As Exception
                            MsgBox("Le fichier n'a pas pu être supprimé :" & ControlChars.CrLf & mFileName & ControlChars.CrLf & ex.Message, MsgBoxStyle.Exclamation, "Suppression")
                        End Try
                    End If
                End If
            Case 2 ' Renommer
                Dim OldNom As String = Me.ListFile.FocusedItem.Text
                ' The prompt is pre-filled with the old name without its extension. The old
                ' extension is added back to whatever name is entered.
                Dim NN As String = InputBox("Entrez le nouveau nom de fichier", "Renommer un fichier", OldNom.Substring(0, OldNom.LastIndexOf(".")))
                mFileName = mLibrairie & "." & Me.ListFile.FocusedItem.Text
                mFileName = RenvoiFichier(mFileName, ".selrazo", False)
                If File.Exists(mFileName) And NN <> "" Then
                    ' The rename is a copy followed by a delete. The cache entry is renamed in
                    ' place because an unchanged file count would not trigger a rebuild.
                    File.Copy(mFileName, RenvoiFichier(mLibrairie & "." & NN, OldNom.Substring(OldNom.LastIndexOf(".")), False))
                    File.Delete(mFileName)
                    Me.ListFile.FocusedItem.Text = NN & OldNom.Substring(OldNom.LastIndexOf("."))
                    Me.Nom.Text = Me.ListFile.FocusedItem.Text
                    FIs2.Rename(OldNom, NN & OldNom.Substring(OldNom.LastIndexOf(".")))
                End If
            Case 4 ' Actualiser
                Me.IsLock = True
                mRepEnCours = ""
                SetLibrairie(mLibrairie)
                IsLock = False
        End Select
    End Sub
    ''' <summary>
    ''' Picks the pattern at the combo's selected index. For example, with mFilter "*.mic;*.mir" and
    ''' index 1 it returns ".mir". This depends on the combo and mFilter keeping the same order.
    ''' </summary>
    Private Function GetActiveExtension() As String
        Dim mFilt() As String = mFilter.Replace("*", "").Split(CChar(";"))
        Return mFilt(Me.FiltreItem.SelectedIndex)
    End Function
    ''' <summary>
    ''' Setting DialogResult closes the modal dialog with Cancel.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Checks that the size is valid, the library exists and a name was typed. It builds the path,
    ''' asks before overwriting, records the folder, and exports. DialogResult is set to OK only
    ''' when Exporter returns True.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim ReadyToSave As Boolean = False

        Dim mExtension As String = Me.GetActiveExtension()

        If IsValid() Then
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
                Exit Sub
            End If
            If Me.Nom.Text = "" Then Exit Sub
            mFileName = mLibrairie & "." & Nom.Text

            ' If the resolved path does not already end with the selected extension, that
            ' extension is appended. For example, the name "plan" with ".png" selected ends in
            ' ".png".
            mFileName = RenvoiFichier(mFileName, mExtension, False)
            If Not mFileName.ToLower.EndsWith(mExtension.ToLower) Then
                mFileName &= mExtension.ToLower
            End If
            If System.IO.File.Exists(mFileName) Then
                If MsgBox("Le fichier exite déjà, voulez-vous le remplacer ?" & ControlChars.CrLf & mFileName, MsgBoxStyle.OkCancel, "Sauvegarde") = MsgBoxResult.Ok Then
                    ReadyToSave = True
                End If
            Else
                ReadyToSave = True
            End If
        Else
            MsgBox("Vous devez saisir une extension valide pour la sauvegarde" & ControlChars.CrLf & mFilter, MsgBoxStyle.Information, "Sauvegarde")
        End If
        If ReadyToSave Then
            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = IO.Path.GetDirectoryName(mFileName)
            ' IsValid has already confirmed that both sizes are numeric. For .mic the size is
            ' ignored by Exporter.
            If Exporter(mFileName, mCarte, CInt(Me.X.Text), CInt(Me.Y.Text), Me.IsTransparent.Checked) Then
                ' After a map export, the map's picture is also told about the saved .mic path.
                If mFileName.ToLower.EndsWith(".mic") Then
                    mCarte.Picture.onSaveMIC(mFileName)
                End If

                Me.DialogResult = DialogResult.OK
            End If

        End If

    End Sub

    ''' <summary>
    ''' Keeps the map's aspect ratio. For an 800×600 map the ratio is 1.333…, so typing 400 in X
    ''' sets Y to 300. The result can be fractional.
    ''' </summary>
    Private Sub X_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles X.TextChanged
        If LockTextChanged Then Exit Sub
        If IsValidSansMessage() Then
            LockTextChanged = True

            Dim mRatio As Double = mCarte.GetWidth / mCarte.GetHeight
            Y.Text = CDbl(X.Text) / mRatio
            LockTextChanged = False
        End If
    End Sub
    ''' <summary>
    ''' The inverse of X_TextChanged: Y multiplied by the ratio gives X. With the same 800×600 map,
    ''' Y = 300 sets X to 400.
    ''' </summary>
    Private Sub Y_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Y.TextChanged
        If LockTextChanged Then Exit Sub
        If IsValidSansMessage() Then
            LockTextChanged = True

            Dim mRatio As Double = mCarte.GetWidth / mCarte.GetHeight
            X.Text = CDbl(Y.Text) * mRatio
            LockTextChanged = False
        End If
    End Sub
    ''' <summary>
    ''' Selecting .mic resets the size to the map's own size and locks it, since the XML branch of
    ''' Exporter does not use a pixel size. Every other format unlocks the size.
    ''' </summary>
    Private Sub FiltreItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FiltreItem.SelectedIndexChanged
        If IsLock Then Exit Sub
        Dim Ext As String = Me.GetActiveExtension.ToUpper
        Select Case Ext
            Case ".MIC"
                Me.X.Enabled = False
                Me.Y.Enabled = False
                Me.X.Text = mCarte.GetWidth.ToString
                Me.Y.Text = mCarte.GetHeight.ToString
            Case ".MIR"
                Me.X.Enabled = True
                Me.Y.Enabled = True
            Case Else
                Me.X.Enabled = True
                Me.Y.Enabled = True
        End Select
    End Sub
    ''' <summary>
    ''' Dots become commas before the numeric test, so "1.5" and "1,5" are handled alike under a
    ''' comma-decimal culture. A failure shows a message.
    ''' </summary>
    Public Function IsValid() As Boolean
        If IsNumeric(Me.X.Text.Replace(".", ",")) = False Or IsNumeric(Me.Y.Text.Replace(".", ",")) = False Then
            MsgBox("Les dimensions doivent être numériques", MsgBoxStyle.Information, "Mise en page de l'impression")
            Return False
        End If
        Dim w As Integer = CInt(Me.X.Text.Replace(".", ","))
        Dim h As Integer = CInt(Me.Y.Text.Replace(".", ","))
        Return True
    End Function

    ''' <summary>
    ''' The silent version, used while typing so that partial input does not raise a message box.
    ''' </summary>
    Public Function IsValidSansMessage() As Boolean
        If IsNumeric(Me.X.Text.Replace(".", ",")) = False Or IsNumeric(Me.Y.Text.Replace(".", ",")) = False Then
            Return False
        End If
        Dim w As Integer = CInt(Me.X.Text.Replace(".", ","))
        Dim h As Integer = CInt(Me.Y.Text.Replace(".", ","))
        Return True
    End Function
    ''' <summary>
    ''' The extension is the last three characters, upper-cased. ".tiff" therefore yields "IFF",
    ''' which is why TIF and IFF share a case. Any other ending keeps the BMP default format.
    ''' </summary>
    Public Shared Function Exporter(ByVal Path As String, ByVal Cs As ICarte, ByVal Width As Integer, ByVal Height As Integer, ByVal IsTransparent As Boolean) As Boolean
        Dim Extension As String = Path.ToUpper.Substring(Path.Length - 3, 3)
        Dim bmp As Bitmap
        Dim Format As Imaging.ImageFormat
        Select Case Extension
            Case "MIC"
                ' The map XML is written only when IsExpire(False) is False. Otherwise the export
                ' reports failure without writing anything.
                If Not Cs.IsExpire(False) Then
                    If TypeOf Cs Is MyCartes Then
                        CType(Cs, MyCartes).SavePathSELRAZO(False)

                    End If
                    Cs.SaveXML(Path)
                Else
                    Return False
                End If
            Case Else
                ' When IsExpire(True) is True, anything wider than 600 or taller than 450 is
                ' refused. For example, 640×400 is rejected because of its width.
                If (Width > 600 Or Height > 450) AndAlso Cs.IsExpire(True) Then
                    MsgBox("Vous ne pouvez pas créer d'images de taille supérieure à 600*450 avec votre version.", MsgBoxStyle.Exclamation, "Version limitée")
                    Return False
                End If
                Format = Imaging.ImageFormat.Bmp
                ' The sized GetBitmap is used only when the requested size differs from the map's
                ' own size.
                If Width <> Cs.GetWidth Or Height <> Cs.GetHeight Then
                    bmp = Cs.GetBitmap(Width, Height, IsTransparent)
                Else
                    bmp = Cs.GetBitmap(IsTransparent)
                End If
                Select Case Extension
                    Case "BMP"
                        Format = Imaging.ImageFormat.Bmp
                    Case "PNG"
                        Format = Imaging.ImageFormat.Png
                    Case "JPG"
                        Format = Imaging.ImageFormat.Jpeg
                    Case "TIF", "IFF"
                        Format = Imaging.ImageFormat.Tiff
                    Case "GIF"
                        Format = Imaging.ImageFormat.Gif
                    Case "MIR"
                        Format = Imaging.ImageFormat.Bmp
                        ' For .mir, the pixels go to a .bmp of the same base name (for example,
                        ' plan.mir → plan.bmp). CreeMIRFile then receives that .bmp path together
                        ' with the map's picture.
                        If Path.ToUpper.EndsWith(".MIR") Then
                            Path = Path.Remove(Path.Length - 4)
                        End If
                        Path &= ".bmp"
                End Select
                bmp.Save(Path, Format)
                bmp.Dispose()
                If Extension = "MIR" Then
                    MyRaster.CreeMIRFile(Path, Cs.Picture)
                End If
        End Select


        Return True
    End Function
    ''' <summary>
    ''' Same rules as the sized overload, but at the map's own size, so the 600×450 check uses
    ''' GetWidth and GetHeight. It also handles SVG.
    ''' </summary>
    Public Shared Function Exporter(ByVal Path As String, ByVal Cs As ICarte, ByVal IsTransparent As Boolean) As Boolean
        Dim Extension As String = Path.ToUpper.Substring(Path.Length - 3, 3)
        Dim bmp As Bitmap
        Dim Format As Imaging.ImageFormat
        Select Case Extension
            Case "MIC"
                If Not Cs.IsExpire(False) Then
                    If TypeOf Cs Is MyCartes Then
                        CType(Cs, MyCartes).SavePathSELRAZO(False)

                    End If
                    Cs.SaveXML(Path)
                Else
                    Return False
                End If
            Case Else
                If (Cs.GetWidth > 600 Or Cs.GetHeight > 450) AndAlso Cs.IsExpire(True) Then
                    MsgBox("Vous ne pouvez pas créer d'images de taille supérieure à 600*450 avec votre version.", MsgBoxStyle.Exclamation, "Version limitée")
                    Return False

                End If
                ' SVG is written by MyCartes itself, after the size check and before any bitmap is
                ' rendered.
                If Extension = "SVG" Then
                    CType(Cs, MyCartes).EnregistreSVG(Path)
                    Return True
                End If
                Format = Imaging.ImageFormat.Bmp
                bmp = Cs.GetBitmap(IsTransparent)
                Select Case Extension
                    ' As in the sized overload, an .mir path has its pixels written to a .bmp
                    ' beside it.
                    Case "BMP", "MIR"
                        Format = Imaging.ImageFormat.Bmp
                    Case "PNG"
                        Format = Imaging.ImageFormat.Png
                    Case "JPG"
                        Format = Imaging.ImageFormat.Jpeg
                    Case "TIF", "IFF"
                        Format = Imaging.ImageFormat.Tiff
                    Case "GIF"
                        Format = Imaging.ImageFormat.Gif
                End Select
                ' The path is changed only after the format is chosen, so the extension test above
                ' still sees "MIR".
                If Extension = "MIR" Then
                    If Path.ToUpper.EndsWith(".MIR") Then
                        Path = Path.Remove(Path.Length - 4)
                    End If
                    Path &= ".bmp"
                End If
                bmp.Save(Path, Format)
                bmp.Dispose()
                If Extension = "MIR" Then
                    MyRaster.CreeMIRFile(Path, Cs.Picture)
                End If
        End Select


        Return True
    End Function
End Class
End Namespace
