' Provides a save/export dialog for a map. The user picks a configured library (a named folder),
' browses its files filtered by extension, chooses a file name and format, and sets an output
' pixel size that keeps the map's aspect ratio. The map is then written by the shared Exporter,
' either as its XML (.mic) or as a raster image. The constructors call Filter, then the Load event
' builds the lists through InitListe, SetLibrairie and AfficherContenuDossier, and only then
' releases the guards. Two flags, LockTextChanged and IsLock, stop event handlers from reacting to
' changes the code makes itself.
Imports System.Runtime.InteropServices
Imports System.IO

Namespace Formes.Divers
Public Class ExportImage
    Inherits Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' The map being exported. It supplies the default size, the aspect ratio, the bitmap and the
    ''' XML save.
    ''' </summary>
    Dim mCarte As Base.Divers.ICarte
    ''' <summary>
    ''' Starts True so the width and height handlers stay inert until Load has filled both boxes.
    ''' </summary>
    Dim LockTextChanged As Boolean = True

    ''' <summary>
    ''' Builds the dialog for any ICarte, with the first format (.mic) selected and the size boxes
    ''' showing the map's own size.
    ''' </summary>
    Public Sub New(ByVal Cs As Base.Divers.ICarte)

        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCarte = Cs

        ' Label|pattern pairs parsed by the Filter property. Their order is what FilterIndex
        ' values and GetActiveExtension index into, so entries must not be reordered without
        ' updating those.
        Filter = "Carte Cynorel (*.mic)|*.mic|" & _
            "Fichier Bitmap (*.bmp)|*.bmp|" & _
            "Fichier JPeg (*.jpg)|*.jpg|" & _
            "Fichier Tiff (*.tif)|*.tif|" & _
            "Fichier Tiff (*.tiff)|*.tiff|" & _
            "Fichier Png (*.png)|*.png|" & _
              "Fichier Gif (*.gif)|*.gif|" & _
            "Raster Cynorel (*.mir)|*.mir"
        FilterIndex = 0

        X.Text = mCarte.GetWidth.ToString
        Y.Text = mCarte.GetHeight.ToString

        ' ImageList2 gets images 0 and 1; InitListe gives every library entry image index 0.
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))

        ' Fallback icon for extensions whose shell icon lookup throws in AfficherContenuDossier.
        mMissingBMP = Config.Symboles.MySymbole.GetBitmap("MissingFile", True, New RectangleF(0, 0, 16, 16))
    End Sub
    ''' <summary>
    ''' Builds the dialog from a full target path. The folder part selects a library if it matches a
    ''' configured library path, the rest fills the name box, and the format is preselected from the
    ''' path's ending.
    ''' </summary>
    Public Sub New(ByVal Cs As Base.MyCartes, Path As String)

        MyBase.New()

        'Cet appel est requis par le concepteur.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCarte = Cs
        Filter = "Carte Cynorel (*.mic)|*.mic|" & _
         "Fichier Bitmap (*.bmp)|*.bmp|" & _
         "Fichier JPeg (*.jpg)|*.jpg|" & _
         "Fichier Tiff (*.tif)|*.tif|" & _
         "Fichier Tiff (*.tiff)|*.tiff|" & _
         "Fichier Png (*.png)|*.png|" & _
           "Fichier Gif (*.gif)|*.gif|" & _
         "Raster Cynorel (*.mir)|*.mir"

        Dim Extension As String
        ' The path must contain a backslash; without one LastIndexOf returns -1 and Substring(0,
        ' -1) throws.
        InitialDirectory = Path.Substring(0, Path.LastIndexOf("\"))
        NomFichier = Path.Substring(Path.LastIndexOf("\") + 1)

        ' Only the last three characters are compared, so "C:\Cartes\plan.tiff" gives "IFF" and
        ' FilterIndex 4. An ending matched by no case keeps index 0, which the Filter setter just
        ' chose.
        Extension = Path.ToUpper.Substring(Path.Length - 3, 3)

        Select Case Extension
            ' A .mic save writes the whole map as XML, so the size fields are locked to the map's
            ' own dimensions.
            Case "MIC"
                X.Enabled = False
                Y.Enabled = False
                X.Text = mCarte.GetWidth.ToString
                Y.Text = mCarte.GetHeight.ToString
                FilterIndex = 0
            Case "BMP"
                FilterIndex = 1
            Case "JPG"
                FilterIndex = 2
            Case "TIF"
                FilterIndex = 3
            Case "IFF"
                FilterIndex = 4
            Case "PNG"
                FilterIndex = 5
            Case "GIF"
                FilterIndex = 6
            Case "MIR"
                FilterIndex = 7
        End Select
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
        ImageList2.Images.Add(Config.Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))

        mMissingBMP = Config.Symboles.MySymbole.GetBitmap("MissingFile", True, New RectangleF(0, 0, 16, 16))
    End Sub

    ''' <summary>
    ''' Keeps the aspect ratio when the height is edited. For an 800x600 map, r is 1.333, so typing
    ''' 300 in Y sets X to 400. Raising the lock first stops X_TextChanged from rewriting Y in
    ''' return.
    ''' </summary>
    Private Sub Y_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Y.TextChanged
        If LockTextChanged Then Exit Sub
        If IsValidSansMessage() Then
            LockTextChanged = True
            Dim r As Double = mCarte.GetWidth / mCarte.GetHeight
            ' The string-times-Double arithmetic relies on late-bound conversion of the text,
            ' which IsValidSansMessage has just checked is numeric.
            X.Text = Y.Text * r
            LockTextChanged = False
        End If

    End Sub

    ''' <summary>
    ''' Mirror of Y_TextChanged. For an 800x600 map, typing 1000 in X gives Y = 1000 / 1.333 = 750.
    ''' </summary>
    Private Sub X_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles X.TextChanged
        If LockTextChanged Then Exit Sub
        If IsValidSansMessage() Then
            LockTextChanged = True
            Dim r As Double = mCarte.GetWidth / mCarte.GetHeight
            Y.Text = X.Text / r
            LockTextChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Runs after the constructor. X and Y are filled while LockTextChanged is still True, so they
    ''' do not recompute each other; only then are both guards released.
    ''' </summary>
    Private Sub TailleCadre_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Liste.Columns.Add("Nom", 100, HorizontalAlignment.Left)
        ListFile.Columns.Add("Nom", 150, HorizontalAlignment.Left)
        ListFile.Columns.Add("Taille", 80, HorizontalAlignment.Right)
        ListFile.Columns.Add("Date", 150, HorizontalAlignment.Left)

        ' The library name box is display-only; libraries are chosen by clicking in Liste.
        Librairie.Enabled = False
        InitListe()
        X.Text = mCarte.GetWidth
        Y.Text = mCarte.GetHeight
        LockTextChanged = False
        IsLock = False
    End Sub
    Public Sub Init()
    End Sub
#Region "Librairie"
    ''' <summary>
    ''' Folder whose files are currently cached in FIs2. Setting it to "" forces the next
    ''' AfficherContenuDossier to re-read the folder and rebuild icons.
    ''' </summary>
    Private mRepEnCours As String = ""
    Private mMissingBMP As Bitmap

    ''' <summary>
    ''' Refills the library list from the configuration's sorted names, then reselects mLibrairie,
    ''' which also refreshes the file list.
    ''' </summary>
    Private Sub InitListe()
        Liste.Items.Clear()


        Dim alist As ArrayList = Config.Déclarations.CONFIG.GENERAL.Libs.GetSortedListeLibs
        For i As Short = 0 To alist.Count - 1
            Dim name = CStr(alist(i))
            Dim item = New ListViewItem(name)
            Liste.Items.Add(item).ImageIndex = 0
        Next
        SetLibrairie(mLibrairie)


    End Sub

    ''' <summary>
    ''' Semicolon-joined patterns built by the Filter setter. The initial "*.*" makes IsExtensionOK
    ''' accept every file.
    ''' </summary>
    Dim mFilter As String = "*.*"
    Dim mFileName As String = ""
    ''' <summary>
    ''' Current library name. It can be replaced by InitialDirectory, InitialLibrairie, clicks in
    ''' Liste or the library context menu.
    ''' </summary>
    Dim mLibrairie As String = "SOURCES"
    ''' <summary>
    ''' Cached entries of the listed folder that passed the filter, each carrying its image index;
    ''' sorted and redrawn on each display.
    ''' </summary>
    Dim FIs2 As New SELRAZO.Windows.Forms.MyFileInfoArray
    Dim mTri As SortType = SortType.Noms
    Dim mTriOrdre As SortOrdre = SortOrdre.Ascending
    Dim mMaxWidth As Integer = 200

    ''' <summary>
    ''' HashIco maps an extension to its image and HashIconeIndex maps it to that image's position
    ''' in ImageList1, so each extension is loaded once per folder read.
    ''' </summary>
    Dim HashIco As New Hashtable
    Dim HashIconeIndex As New Hashtable


    Public Property Titre() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns the full path composed by the save or file-menu actions; assigning to it has no
    ''' effect.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return mFileName
        End Get
        Set(ByVal Value As String)

        End Set
    End Property
    Public Property NomFichier() As String
        Get
            Return Nom.Text
        End Get
        Set(ByVal Value As String)
            Nom.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Changes the library only when the value is the path of a configured library; empty or
    ''' unknown paths leave mLibrairie unchanged.
    ''' </summary>
    Public WriteOnly Property InitialDirectory() As String
        Set(ByVal Value As String)
            If Value <> "" Then
                If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Value) Then
                    mLibrairie = Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Path of the current library, stored in the configuration as the last visited directory when
    ''' a save goes ahead.
    ''' </summary>
    Public ReadOnly Property LastVisitedDirectory() As String
        Get
            Return Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
        End Get
    End Property
    ''' <summary>
    ''' The getter returns "" if the current name is no longer configured. The setter accepts either
    ''' a library name or a library path, trying the name first.
    ''' </summary>
    Public Property InitialLibrairie() As String
        Get
            If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
                Return mLibrairie
            End If
            Return ""
        End Get
        Set(ByVal Value As String)
            If Value <> "" Then
                If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(Value) Then
                    mLibrairie = Value
                Else
                    If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Value) Then
                        mLibrairie = Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(Value)
                    End If
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Guards the combo and list handlers while the code changes them. It is already False by the
    ''' end of each constructor, because the Filter setter clears it.
    ''' </summary>
    Private IsLock As Boolean = True

    ''' <summary>
    ''' Splits on '|' with labels at even positions and patterns at odd ones. For "A|*.bmp|B|*.jpg",
    ''' i takes 1 and 3, giving mFilter "*.bmp;*.jpg" and combo items "A" and "B". An unpaired
    ''' trailing label is dropped.
    ''' </summary>
    Public WriteOnly Property Filter() As String
        Set(ByVal Value As String)
            IsLock = True
            FiltreItem.Items.Clear()
            If Value <> "" Then
                Dim Ss As String()
                Ss = Value.Split(New [Char]() {"|"c})
                If Ss.Length > 1 Then
                    mFilter = ""
                    Dim i As Integer

                    For i = 1 To Ss.Length - 1 Step 2
                        mFilter &= Ss(i) & ";"
                        FiltreItem.Items.Add(Ss(i - 1))
                    Next
                End If
                ' With exactly one pair, its label also becomes the window title.
                If Ss.Length = 2 Then
                    Me.Text = Ss(0)
                End If

                If mFilter.EndsWith(";") Then
                    mFilter = mFilter.Remove(mFilter.Length - 1)
                End If
            Else
                ' An empty value leaves mFilter as it was, "*.*" unless set earlier.
                FiltreItem.Items.Add("Tous les fichiers")
            End If

            FilterIndex = 0
            IsLock = False

        End Set
    End Property
    ''' <summary>
    ''' Selects a format by copying the item's label into the combo text. Indexes at or beyond the
    ''' item count are ignored, and IsLock always ends False.
    ''' </summary>
    Public WriteOnly Property FilterIndex() As Integer
        Set(ByVal Value As Integer)
            If Value < FiltreItem.Items.Count Then
                IsLock = True
                FiltreItem.Text = FiltreItem.Items(Value)
                IsLock = False
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shows and stores the name. Only a configured name triggers a path display and folder
    ''' listing, so an unknown name leaves the previous file list on screen.
    ''' </summary>
    Private Sub SetLibrairie(ByVal l As String)
        Librairie.Text = l
        mLibrairie = l
        If Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
            DataPath.Text = Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
            AfficherContenuDossier()
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the cache only when the folder differs from mRepEnCours or its total file count
    ''' differs from the cached count. Otherwise it just re-sorts and redraws. Because the cache
    ''' holds filtered files, a folder of 10 files with 3 matching gives 10 against 3 and is rebuilt
    ''' on every call.
    ''' </summary>
    Private Function AfficherContenuDossier()
        ListFile.Items.Clear()
        If Not Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Function
        Dim Path As String = Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin(mLibrairie)
        Dim DirInfo As New DirectoryInfo(Path)
        Dim Fil() As IO.FileInfo
        Try
            ' Any failure to read the folder empties the cache and leaves the list empty.
            Fil = DirInfo.GetFiles()
        Catch ex As Exception
            FIs2.Clear()
            Exit Function
        End Try
        If Path <> mRepEnCours Or Fil.Length <> FIs2.Count Then
            HashIco.Clear()
            HashIconeIndex.Clear()
            ImageList1.Images.Clear()
            FIs2.Clear()
            mRepEnCours = Path
            If Fil.Length = 0 Then
                FIs2.Clear()
                Exit Function
            End If
            Dim IconIndex As Integer = 0
            ' Only files accepted by the current filter are kept. Each new extension adds one
            ' image: the program's own symbol for known extensions, otherwise the shell icon, or
            ' mMissingBMP if that lookup throws.
            For Each Fi As FileInfo In Fil
                If IsExtensionOK(Fi.Extension) Then
                    Dim FiP As New SELRAZO.Windows.Forms.MyFileInfo(Fi)

                    If Not HashIco.ContainsKey(Fi.Extension) Then

                        If IsMisBmpExtensionOK(Fi.Extension) Then
                            Dim Bmp = GetBitmapExtension(Fi)
                            HashIconeIndex.Add(FiP.Extension, IconIndex)
                            HashIco.Add(FiP.Extension, Bmp)
                            ImageList1.Images.Add(Bmp)
                            ' IconIndex counts the images added, so the stored index always equals
                            ' the image's position in ImageList1.
                            IconIndex += 1
                        Else
                            Dim Icon As Icon
                            Try
                                Icon = GetIcon(Path & FiP.Name)
                                HashIconeIndex.Add(FiP.Extension, IconIndex)
                                HashIco.Add(FiP.Extension, Icon)
                                ImageList1.Images.Add(Icon)
                                IconIndex += 1
                            Catch ex As Exception
                                HashIconeIndex.Add(FiP.Extension, IconIndex)
                                ImageList1.Images.Add(mMissingBMP)
                                HashIco.Add(FiP.Extension, mMissingBMP)
                                IconIndex += 1
                                Icon = Nothing
                            End Try
                        End If
                    End If
                    ' An extension gets -1 only if its stored image is Nothing; such files are
                    ' left out of the list below.
                    If HashIco(FiP.Extension) Is Nothing Then
                        FiP.IconeIndex = -1
                    Else
                        FiP.IconeIndex = HashIconeIndex(FiP.Extension)
                    End If

                    FIs2.Add(FiP)
                End If
            Next
        End If

        ' Sorting happens on every call, so a column click reorders without re-reading the folder.
        FIs2.Sort(mTri, mTriOrdre)
        ListFile.BeginUpdate()
        ListFile.Items.Clear()
        For i As Short = 0 To FIs2.Count - 1
            Dim Fi As Windows.Forms.MyFileInfo = CType(FIs2(i), SELRAZO.Windows.Forms.MyFileInfo)
            Dim AddI As Boolean = True

            Dim item As New ListViewItem(Fi.Name)

            item.SubItems.Add(Fi.GetChaineLength)
            item.SubItems.Add(Fi.LastWriteTime.ToString)
            If Fi.IconeIndex >= 0 Then
                ListFile.Items.Add(item).ImageIndex = Fi.IconeIndex
            End If

        Next
        ListFile.EndUpdate()
    End Function
    ''' <summary>
    ''' Strips '*' from each pattern and compares the result case-insensitively with
    ''' FileInfo.Extension, which includes the dot. For example, "*.tiff" becomes ".tiff" and
    ''' matches ".TIFF".
    ''' </summary>
    Private Function IsExtensionOK(ByVal Ext As String) As Boolean
        If mFilter = "*.*" Then Return True

        Dim S() As String
        Dim i As Integer
        S = mFilter.Replace("*", "").Split(New [Char]() {";"c})
        For i = 0 To S.Length - 1
            If S(i).ToUpper = Ext.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Extensions that get the program's own symbol instead of a shell icon. Each one here needs a
    ''' matching case in GetBitmapExtension.
    ''' </summary>
    Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean
        Dim F = "*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx;*.tcx;*.gpx;*.mgp;*.fitlog"
        Dim S() As String
        Dim i As Integer
        S = F.Replace("*", "").Split(New [Char]() {";"c})
        For i = 0 To S.Length - 1
            If S(i).ToUpper = Ext.ToUpper Then
                Return True

            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Maps the lower-cased extension to a symbol name and renders it at 16x16 for ImageList1.
    ''' </summary>
    Private Function GetBitmapExtension(ByVal Fi As IO.FileInfo) As Bitmap
        Dim Name As String = ""
        Select Case Fi.Extension.ToLower
            Case ".inx" : Name = "PrimaryKey"
            Case ".sql" : Name = "SQL"
            Case ".mis" : Name = "Symboles"
            Case ".msh" : Name = "FondCarte"
            Case ".msx" : Name = "ForeignKey"
            Case ".selrazo" : Name = "TableAttributs"
            Case ".mat" : Name = "Mat"
            Case ".mmg" : Name = "Barres3D"
            Case ".log" : Name = "Journal"
            Case ".mic" : Name = "Mic"
            Case ".xls", ".xlsx" : Name = "Excel"
            Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif" : Name = "Bitmap"
            Case ".tcx", ".gpx", ".mgp", ".fitlog"
                Name = "Reseau"
        End Select
        Return Config.Symboles.MySymbole.GetBitmap(Name, True, New RectangleF(0, 0, 16, 16))

    End Function

    ''' <summary>
    ''' Column clicks only ever select Noms, Tailles or Dates.
    ''' </summary>
    Public Enum SortType
        Noms = 0
        Tailles = 1
        Dates = 2
        Extensions = 3
    End Enum
    Public Enum SortOrdre
        Ascending = 0
        Descending = 1
    End Enum

    ''' <summary>
    ''' Clicking the column already sorted toggles the order. Clicking another column switches the
    ''' key but keeps the current order: name ascending, then a click on Taille, gives size
    ''' ascending, and a second click gives size descending.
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


    ' The flags to pass to SHGetFileInfo. 
    Public Const SHGFI_ICON As Integer = &H100
    Public Const SHGFI_SMALLICON As Integer = &H1

    ' From shellapi.h. 
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        Public szDisplayName As String
        Public szTypeName As String
    End Structure

    ''' <summary>
    ''' ANSI entry point. GetIcon ignores the return value and reads the icon handle from psfi.
    ''' </summary>
    Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, _
          ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, _
          ByVal cbSizeFileInfo As Integer, ByVal uFlags As Integer) As IntPtr

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    ''' <summary>
    ''' Copies the shell's small icon into a managed Icon, then destroys the shell handle in
    ''' Finally, so the handle is freed even if the copy fails. Any exception thrown here is caught
    ''' in AfficherContenuDossier, which falls back to mMissingBMP.
    ''' </summary>
    Private Function GetIcon(ByVal Filename As String) As Icon
        Dim hImg As IntPtr
        Dim shinfo As New SHFILEINFO
        hImg = SHGetFileInfo(Filename, 0, shinfo, Marshal.SizeOf(shinfo), SHGFI_ICON Or SHGFI_SMALLICON)
        Try
            Return CType(Icon.FromHandle(shinfo.hIcon).Clone(), Icon)
        Finally
            If shinfo.hIcon <> IntPtr.Zero Then DestroyIcon(shinfo.hIcon)
        End Try
    End Function

    ''' <summary>
    ''' Switches to the clicked library unless a programmatic update holds IsLock.
    ''' </summary>
    Private Sub Liste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.Click
        If IsLock Then Exit Sub
        IsLock = True
        Dim item As ListViewItem
        item = CType(Liste.FocusedItem, ListViewItem)
        SetLibrairie(item.Text)
        IsLock = False
    End Sub

    ''' <summary>
    ''' Copies the clicked file's name into the name box as the save target.
    ''' </summary>
    Private Sub ListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.Click
        If IsLock Then Exit Sub
        If Not Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Sub
        Dim item As ListViewItem
        item = CType(ListFile.FocusedItem, ListViewItem)
        Nom.Text = item.Text
        IsLock = False
    End Sub

    ''' <summary>
    ''' Double-clicking a file saves over it through the same path as the save button.
    ''' </summary>
    Private Sub ListFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.DoubleClick
        Nom.Text = ListFile.FocusedItem.Text
        Button2_Click(Nothing, Nothing)
    End Sub
    ''' <summary>
    ''' Opens the library manager modally, then reloads the list, since libraries may have been
    ''' added, removed or renamed.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim f = New Windows.Forms.Librairies.Library()
        f.ShowDialog()
        InitListe()
    End Sub

    Private Sub Liste_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Liste.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContexteMenuListe()
        End If
    End Sub

    ''' <summary>
    ''' Builds a fresh menu on each right-click. MenuListe_Click dispatches on item position (0 add,
    ''' 1 delete, 2 rename, 3 separator, 4 refresh), so the order here must match. Without a focused
    ''' item, only "add" stays enabled.
    ''' </summary>
    Public Function ContexteMenuListe()
        Dim h As EventHandler = New EventHandler(AddressOf MenuListe_Click)
        Dim cm = New ContextMenu
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Ajouter une librairie", "DossierAdd", h, Shortcut.None))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer", "DossierSupprimer", h, Shortcut.None))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Renommer", "DossierRenommer", h, Shortcut.None))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separateur))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Rafraîchir", "Rafraichir", h, Shortcut.None))
        If Liste.FocusedItem Is Nothing Then
            cm.MenuItems(1).Enabled = False
            cm.MenuItems(2).Enabled = False
            cm.MenuItems(4).Enabled = False
        End If
        Liste.ContextMenu = cm
    End Function
    Private Sub MenuListe_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case DirectCast(sender, MenuItem).Index
            Case 0
                Button3_Click(Nothing, Nothing)
            Case 1
                ' Removes the library from the configuration. If it was the current library and is
                ' really gone, every view of it is cleared, so no later action uses a stale path.
                If MsgBox("Voulez vous réellement supprimer cette librairie :" & vbCrLf & Liste.FocusedItem.Text, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    Dim Supprime As String = Liste.FocusedItem.Text
                    Config.Déclarations.CONFIG.GENERAL.Libs.Remove(Supprime)
                    If Supprime = mLibrairie AndAlso Not Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(Supprime) Then
                        mLibrairie = ""
                        mRepEnCours = ""
                        DataPath.Text = ""
                        Nom.Text = ""
                        ListFile.Items.Clear()
                        FIs2.Clear()
                    End If
                    IsLock = True
                    InitListe()
                    IsLock = False
                End If
            Case 2
                Dim Nom As String
                ' The display is updated only when the old name has disappeared and the new one
                ' exists, meaning the configuration accepted the rename. Clearing mRepEnCours
                ' forces a fresh read.
                Nom = InputBox("Entrez un nouveau nom de librairie à la place de " & Liste.FocusedItem.Text, "Renommer une librairie")
                If Nom <> "" Then
                    Config.Déclarations.CONFIG.GENERAL.Libs.Rename(Liste.FocusedItem.Text, Nom)
                    If Not Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(Liste.FocusedItem.Text) Then
                        If Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(Nom) Then
                            Liste.FocusedItem.Text = Nom
                            IsLock = True
                            mRepEnCours = ""

                            SetLibrairie(Nom)
                            IsLock = False
                        End If
                    End If
                End If
            ' Clearing mRepEnCours makes the refresh re-read the folder and rebuild icons, not
            ' just redraw the cache.
            Case 4
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(Liste.FocusedItem.Text)
                IsLock = False
        End Select
    End Sub
    Private Sub ListFile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListFile.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ContexteMenuListFile()
        End If
    End Sub
    ''' <summary>
    ''' Same position-based layout as the library menu. Item 0 ("Enregistrer") saves through the
    ''' double-click path, and without a focused file only "refresh" stays enabled.
    ''' </summary>
    Public Function ContexteMenuListFile()
        Dim h As EventHandler = New EventHandler(AddressOf MenuListFile_Click)
        Dim cm = New ContextMenu
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Enregistrer", "Disquette", h, Shortcut.None))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Supprimer", "Supprimer", h, Shortcut.None))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Renommer", "DossierRenommer", h, Shortcut.None))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem(Windows.Forms.MyMenuItem.StyleItem.Separateur))
        cm.MenuItems.Add(New Windows.Forms.MyMenuItem("Rafraîchir", "Rafraichir", h, Shortcut.None))
        ListFile.ContextMenu = cm
        If ListFile.FocusedItem Is Nothing Then
            cm.MenuItems(0).Enabled = False
            cm.MenuItems(1).Enabled = False
            cm.MenuItems(2).Enabled = False
        End If
    End Function
    Private Sub MenuListFile_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case DirectCast(sender, MenuItem).Index
            Case 0
                If ListFile.FocusedItem IsNot Nothing Then
                    ListFile_DoubleClick(sender, e)
                End If
            Case 1
                If ListFile.FocusedItem IsNot Nothing Then
                    Dim F = ListFile.FocusedItem.Text

                    ' The "library.file" form is passed to Config.Fonctions.RenvoiFichier, and the
                    ' result is the path checked and deleted.
                    mFileName = mLibrairie & "." & ListFile.FocusedItem.Text
                    mFileName = Config.Fonctions.RenvoiFichier(mFileName)

                    If File.Exists(mFileName) Then
                        If MsgBox("Voulez vous réellement supprimer le fichier :" & vbCrLf & mFileName, MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                            Try
                                File.Delete(mFileName)
                                Nom.Text = ""
                                ' Removing the entry from both the list and the cache keeps them
                                ' in step without re-reading the folder.
                                ListFile.FocusedItem.Remove()
                                FIs2.Remove(F)
                            Catch ex As Exception
                                MsgBox("Le fichier n'a pas pu être supprimé :" & vbCrLf & mFileName & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Suppression")
                            End Try
                        End If
                    End If
                End If

            ' Renames by copying to the new name and deleting the original, keeping the extension.
            ' For "plan.bmp" the prompt offers "plan", and typing "carte" gives "carte.bmp".
            Case 2
                Dim F = ListFile.FocusedItem.Text
                Dim newF = InputBox("Entrez le nouveau nom de fichier", "Renommer un fichier", F.Substring(0, F.LastIndexOf(".")))
                mFileName = mLibrairie & "." & ListFile.FocusedItem.Text
                mFileName = Config.Fonctions.RenvoiFichier(mFileName)

                If File.Exists(mFileName) And newF <> "" Then
                    File.Copy(mFileName, Config.Fonctions.RenvoiFichier(mLibrairie & "." & newF, F.Substring(F.LastIndexOf("."))))
                    File.Delete(mFileName)
                    ListFile.FocusedItem.Text = newF & F.Substring(F.LastIndexOf("."))
                    Nom.Text = ListFile.FocusedItem.Text
                    FIs2.Rename(F, newF & F.Substring(F.LastIndexOf(".")))
                End If

            Case 4
                IsLock = True
                mRepEnCours = ""
                SetLibrairie(mLibrairie)
                IsLock = False
        End Select

    End Sub
#End Region
    ''' <summary>
    ''' Returns the pattern at the combo's selected index without '*', for example index 2 gives
    ''' ".jpg". It relies on the Filter setter having built mFilter and the combo items in the same
    ''' order.
    ''' </summary>
    Private Function GetActiveExtension() As String
        Dim F = mFilter.Replace("*", "")
        Dim t = F.Split(New [Char]() {";"c})
        Return t(FiltreItem.SelectedIndex)
    End Function
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Validates the size, composes the target path from the library, name and chosen extension,
    ''' asks before overwriting, then exports. The dialog closes with OK only if the export
    ''' succeeded.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Ext As String
        Dim Save As Boolean = False

        Ext = GetActiveExtension()

        If IsValid() Then
            If Not Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Exit Sub
            If Nom.Text = "" Then Exit Sub
            mFileName = mLibrairie & "." & Nom.Text

            ' The extension is passed to RenvoiFichier and then enforced, so name "plan" with
            ' ".png" ends with ".png" even if the returned path lacked it.
            mFileName = Config.Fonctions.RenvoiFichier(mFileName, Ext)

            If Not mFileName.ToLower.EndsWith(Ext.ToLower) Then
                mFileName = mFileName & Ext.ToLower
            End If

            If File.Exists(mFileName) Then
                If MsgBox("Le fichier exite déjà, voulez-vous le remplacer ?" & vbCrLf & mFileName, MsgBoxStyle.OkCancel, "Sauvegarde") = MsgBoxResult.Ok Then
                    Save = True
                End If
            Else
                Save = True
            End If
        Else
            ' Reached when IsValid fails; IsValid has already shown its own message, so the user
            ' sees two in turn.
            MsgBox("Vous devez saisir une extension valide pour la sauvegarde" & vbCrLf & mFilter, MsgBoxStyle.Information, "Sauvegarde")
        End If
        If Save Then
            Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = LastVisitedDirectory
            ' The size texts are converted to Integer for the call. For a .mic file they are
            ' ignored, because the map is saved as XML.
            If Exporter(mFileName, mCarte, X.Text, Y.Text) Then
                If mFileName.ToLower.EndsWith(".mic") Then
                    mCarte.Picture.onSaveMIC(mFileName)
                End If

                ' Setting DialogResult closes the modal dialog and reports success to the caller.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If

        End If
    End Sub
    ''' <summary>
    ''' A .mic target locks the size to the map's own dimensions; every other format lets the user
    ''' edit it.
    ''' </summary>
    Private Sub FiltreItem_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FiltreItem.SelectedIndexChanged
        If IsLock Then Exit Sub
        Dim ext = GetActiveExtension.ToUpper
        Select Case ext
            Case ".MIC"
                X.Enabled = False
                Y.Enabled = False
                X.Text = mCarte.GetWidth.ToString
                Y.Text = mCarte.GetHeight.ToString
            Case ".MIR"
                X.Enabled = True
                Y.Enabled = True
            Case Else
                X.Enabled = True
                Y.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Replacing '.' with ',' lets either decimal separator pass under a comma-decimal culture.
    ''' Both boxes must be numeric, and a value outside Integer range makes CInt throw.
    ''' </summary>
    Public Function IsValid() As Boolean
        If IsNumeric(X.Text.Replace(".", ",")) And IsNumeric(Y.Text.Replace(".", ",")) Then
            Dim i1, i2 As Integer
            i1 = CInt(X.Text.Replace(".", ","))
            i2 = CInt(Y.Text.Replace(".", ","))

            Return True
        Else
            MsgBox("Les dimensions doivent être numériques", MsgBoxStyle.Information, "Mise en page de l'impression")
        End If
        Return False
    End Function
    ''' <summary>
    ''' Silent version of IsValid, used by the size handlers on every keystroke.
    ''' </summary>
    Public Function IsValidSansMessage() As Boolean
        If IsNumeric(X.Text.Replace(".", ",")) And IsNumeric(Y.Text.Replace(".", ",")) Then
            Dim i1, i2 As Integer
            i1 = CInt(X.Text.Replace(".", ","))
            i2 = CInt(Y.Text.Replace(".", ","))

            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Chooses the behaviour from the last three characters of Path. A .mic file is written as XML,
    ''' and a MyCartes first has its paths saved. Any other ending renders a bitmap and saves it.
    ''' When IsExpire(True) holds, images over 600 wide or 450 high are refused: 800x400 fails
    ''' because 800 &gt; 600. Returns False when nothing was written.
    ''' </summary>
    Public Shared Function Exporter(ByVal Path As String, ByVal Cs As SELRAZO.Carte.Base.Divers.ICarte, ByVal Width As Integer, ByVal Height As Integer) As Boolean
        Dim Extension As String
        Extension = Path.ToUpper.Substring(Path.Length - 3, 3)
        Dim Bmp As Bitmap
        Dim Format As Drawing.Imaging.ImageFormat
        Select Case Extension
            Case "MIC"
                If Not Cs.IsExpire(False) Then
                    If TypeOf Cs Is SELRAZO.Carte.Base.MyCartes Then
                        DirectCast(Cs, SELRAZO.Carte.Base.MyCartes).SavePathSELRAZO(False)
                    End If
                    Cs.SaveXML(Path)
                Else
                    Return False
                End If
            Case Else
                ' AndAlso means IsExpire(True) is only called when the size exceeds the limit.
                If (Width > 600 Or Height > 450) AndAlso Cs.IsExpire(True) Then
                    MsgBox("Vous ne pouvez pas créer d'images de taille supérieure à 600*450 avec votre version.", MsgBoxStyle.Exclamation, "Version limitée")
                    Return False
                End If
                ' Default format for endings no case matches, such as "PEG" from ".jpeg", which is
                ' therefore written as BMP data.
                Format = System.Drawing.Imaging.ImageFormat.Bmp
                ' The map is re-rendered only when the requested size differs from its own.
                If Width <> Cs.GetWidth Or Height <> Cs.GetHeight Then
                    Bmp = Cs.GetBitmap(Width, Height)
                Else
                    Bmp = Cs.GetBitmap
                End If

                Select Case Extension
                    Case "BMP", "MIR" : Format = System.Drawing.Imaging.ImageFormat.Bmp
                    Case "PNG" : Format = System.Drawing.Imaging.ImageFormat.Png
                    Case "JPG" : Format = System.Drawing.Imaging.ImageFormat.Jpeg
                    Case "TIF", "IFF" : Format = System.Drawing.Imaging.ImageFormat.Tiff
                    Case "GIF" : Format = System.Drawing.Imaging.ImageFormat.Gif
                End Select
                Bmp.Save(Path, Format)
                Bmp.Dispose()
                ' A .mir export writes the image as BMP first, then CreeMIRFile adds the companion
                ' raster data for the same path.
                If Extension = "MIR" Then
                    Couches.Rasters.MyRaster.CreeMIRFile(Path, Cs.Picture)


                End If
        End Select
        Return True
    End Function

    ''' <summary>
    ''' Same export as the sized overload, always at the map's own width and height; the 600x450
    ''' check therefore applies to those.
    ''' </summary>
    Public Shared Function Exporter(ByVal Path As String, ByVal Cs As SELRAZO.Carte.Base.Divers.ICarte) As Boolean
        Dim Extension As String
        Extension = Path.ToUpper.Substring(Path.Length - 3, 3)
        Dim Bmp As Bitmap
        Dim Format As Drawing.Imaging.ImageFormat
        Select Case Extension
            Case "MIC"
                If Not Cs.IsExpire(False) Then
                    If TypeOf Cs Is SELRAZO.Carte.Base.MyCartes Then
                        DirectCast(Cs, SELRAZO.Carte.Base.MyCartes).SavePathSELRAZO(False)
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
                Format = System.Drawing.Imaging.ImageFormat.Bmp
                Bmp = Cs.GetBitmap

                Select Case Extension
                    Case "BMP", "MIR" : Format = System.Drawing.Imaging.ImageFormat.Bmp
                    Case "PNG" : Format = System.Drawing.Imaging.ImageFormat.Png
                    Case "JPG" : Format = System.Drawing.Imaging.ImageFormat.Jpeg
                    Case "TIF", "IFF" : Format = System.Drawing.Imaging.ImageFormat.Tiff
                    Case "GIF" : Format = System.Drawing.Imaging.ImageFormat.Gif
                End Select
                Bmp.Save(Path, Format)
                Bmp.Dispose()
                If Extension = "MIR" Then
                    Couches.Rasters.MyRaster.CreeMIRFile(Path, Cs.Picture)
                End If
        End Select
        Return True
    End Function
End Class
End Namespace
