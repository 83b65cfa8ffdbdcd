' Implements a save dialog in which the user picks a named library (a folder registered in the
' configuration) and types a file name to save into it. Loading the form fills the library list
' from the configuration and selects mLibrairie, which lists that folder's files through
' AfficherContenuDossier, filtered by mFilter and sorted by mTri and mTriOrdre, with one icon
' cached per extension. The confirm button turns the library name and typed name into mFileName,
' checks its extension against the active filter, asks before overwriting and closes with
' DialogResult.OK. Filter and InitialLibrairie should be set before the form loads, because
' loading reads both. The IsLock flag keeps click handlers quiet while the code itself changes the
' selection.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports Selrazo.Config

Namespace Librairies
    Public Class SaveFile

        ''' <summary>
        ''' Flag values for the Windows shell call SHGetFileInfo: SHGFI_ICON asks for an icon handle
        ''' and SHGFI_SMALLICON asks for the small size.
        ''' </summary>
        Public Const SHGFI_ICON As Integer = &H100
        Public Const SHGFI_SMALLICON As Integer = &H1
        Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, _
        ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, _
        ByVal cbSizeFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
        ''' <summary>
        ''' Sequential layout with fixed string buffers of 260 and 80 characters, so the structure
        ''' matches the shell's SHFILEINFO block when it is passed by reference to SHGetFileInfo.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Public Structure SHFILEINFO
            Public hIcon As IntPtr
            Public iIcon As Integer
            Public dwAttributes As Integer
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=260)> Public szDisplayName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
        End Structure
        ''' <summary>
        ''' Extension patterns, one group per combo entry, separated by "|". Only the exact value
        ''' "*.*" accepts every file.
        ''' </summary>
        Private mFilter As String = "*.*"
        Private mFileName As String = ""
        ''' <summary>
        ''' Name of the library on display and the key into the configured library table. It keeps
        ''' this default unless InitialDirectory, InitialLibrairie or SetLibrairie replaces it.
        ''' </summary>
        Private mLibrairie As String = "SOURCES"
        ''' <summary>
        ''' When set, the confirm button checks the base name with Fonctions.IsValidNomFichier
        ''' before saving.
        ''' </summary>
        Private mIsValideNameCouche As Boolean = False
        ''' <summary>
        ''' Files of the current folder that passed the filter, with their icon indexes. They are
        ''' kept between calls so that a re-sort reuses the entries and icons instead of rebuilding
        ''' them.
        ''' </summary>
        Private FIs2 As MyFileInfoArray = New MyFileInfoArray
        Private mTri As SortType = SortType.Noms
        Private mTriOrdre As SortOrdre = SortOrdre.Ascending
        Private mMaxWidth As Integer = 200
        ''' <summary>
        ''' HashIco maps an extension to the image shown for it, and HashIconeIndex maps it to that
        ''' image's position in ImageList1. Both are cleared together with ImageList1 so the indexes
        ''' stay aligned.
        ''' </summary>
        Private HashIco As Hashtable = New Hashtable
        Private HashIconeIndex As Hashtable = New Hashtable
        ''' <summary>
        ''' Folder that FIs2 currently describes. Clearing it forces the next listing to rebuild the
        ''' cache.
        ''' </summary>
        Private mRepEnCours As String = ""
        ''' <summary>
        ''' Fallback image used when the shell icon of a file cannot be extracted.
        ''' </summary>
        Private mMissingBMP As Bitmap
        Public Sub New()

            ' This call is required by the Windows Form Designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            ' Image 0 is the icon given to every entry of the library list; image 1 is added
            ' alongside it.
            ImageList2.Images.Add(Symboles.MySymbole.GetBitmap("Librairies", True, New RectangleF(0, 0, 16, 16)))
            ImageList2.Images.Add(Symboles.MySymbole.GetBitmap("Databases", True, New RectangleF(0, 0, 16, 16)))
            mMissingBMP = Symboles.MySymbole.GetBitmap("MissingFile", True, New RectangleF(0, 0, 16, 16))
        End Sub

        ''' <summary>
        ''' The name column of the library list takes the list's full width. Librairie only displays
        ''' the chosen name, so it is disabled. IsLock becomes False only after InitListe has
        ''' selected the library, so clicks raised while the lists fill are ignored.
        ''' </summary>
        Private Sub SaveFile_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            Me.Liste.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), Me.Liste.Width, HorizontalAlignment.Left)
            Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 250, HorizontalAlignment.Left)
            Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Taille"), 80, HorizontalAlignment.Right)
            Me.ListFile.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Date"), 150, HorizontalAlignment.Left)
            Me.Librairie.Enabled = False
            Me.InitListe()
            IsLock = False

        End Sub
        ''' <summary>
        ''' Rebuilds the library list from the configured libraries and then reselects mLibrairie,
        ''' which refreshes the path box and the file listing when that name still exists. It runs
        ''' again after the library editor closes and after a removal.
        ''' </summary>
        Private Sub InitListe()
            Me.Liste.Items.Clear()
            Dim Strg As String
            Dim Lit As ListViewItem
            For Each Pair As KeyValuePair(Of String, String) In Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs
                Strg = Pair.Key
                Lit = New ListViewItem(Strg)
                Me.Liste.Items.Add(Lit).ImageIndex = 0
            Next
            Me.SetLibrairie(mLibrairie)
        End Sub
        Public Property IsValideNameCouche() As Boolean
            Get
                Return mIsValideNameCouche
            End Get
            Set(ByVal value As Boolean)
                mIsValideNameCouche = value
            End Set
        End Property
        Public Property Titre() As String
            Get
                Return Me.Text
            End Get
            Set(ByVal value As String)
                Me.Text = value
            End Set
        End Property
        ''' <summary>
        ''' mFileName is filled by the confirm button and by the delete and rename menu commands, so
        ''' read it after the dialog returns OK.
        ''' </summary>
        Public Property FileName() As String
            Get
                Return Me.mFileName
            End Get
            Set(ByVal value As String)

            End Set
        End Property
        ''' <summary>
        ''' Same name with its extension stripped by Fonctions.GetFullPathWithOutExtension.
        ''' </summary>
        Public Property FileNameWithoutExtension() As String
            Get
                Return Fonctions.GetFullPathWithOutExtension(Me.mFileName)
            End Get
            Set(ByVal value As String)

            End Set
        End Property
        ''' <summary>
        ''' Reads and writes the name box directly, so a caller can pre-fill a suggested name before
        ''' showing the dialog.
        ''' </summary>
        Public Property NomFichier() As String
            Get
                Return Me.Nom.Text
            End Get
            Set(ByVal value As String)
                Me.Nom.Text = value
            End Set
        End Property
        ''' <summary>
        ''' Only a path that matches a configured library changes the selection. An empty or unknown
        ''' path is ignored, and the library already chosen is kept.
        ''' </summary>
        Public WriteOnly Property InitialDirectory() As String
            Set(ByVal value As String)
                If value <> "" AndAlso Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(value) Then
                    mLibrairie = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(value)
                End If
            End Set
        End Property
        ''' <summary>
        ''' Folder of the current library, looked up by name in the configured table.
        ''' </summary>
        Public ReadOnly Property LastVisitedDirectory() As String
            Get
                Return Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(mLibrairie)
            End Get
        End Property
        ''' <summary>
        ''' Get returns "" when the current name is no longer a configured library. Set accepts
        ''' either a library name or the folder path of one; any other value leaves the choice
        ''' unchanged.
        ''' </summary>
        Public Property InitialLibrairie() As String
            Get
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
                    Return mLibrairie
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                If value <> "" Then
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(value) Then
                        mLibrairie = value
                    ElseIf Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(value) Then
                        mLibrairie = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(value)
                    End If
                End If
            End Set
        End Property
        ''' <summary>
        ''' Starts True so list clicks are ignored until the form has loaded and filled its lists.
        ''' </summary>
        Dim IsLock As Boolean = True
        Public WriteOnly Property Filter() As String
            Set(ByVal value As String)
                ' IsLock stays True while the combo is refilled, and the setter leaves it False
                ' when done.
                IsLock = True

                Me.FiltreItem.Items.Clear()
                If value <> "" Then
                    ' The value alternates description and pattern, as in
                    ' "Cartes|*.selrazo|Images|*.png;*.jpg". Odd slots go into mFilter as
                    ' "*.selrazo|*.png;*.jpg" and even slots become the combo items "Cartes" and
                    ' "Images". Combo index N then matches pattern group N.
                    Dim Tab() As String = value.Split("|")
                    If Tab.Length > 1 Then
                        Me.mFilter = ""
                        ' Only complete pairs are read: for "A|*.a|B" the loop runs only with I1 =
                        ' 1, so the trailing "B" is dropped.
                        For I1 As Integer = 1 To Tab.Length - 1 Step 2
                            Me.mFilter &= Tab(I1) & "|"
                            Me.FiltreItem.Items.Add(Tab(I1 - 1))
                        Next
                    End If
                    ' A single description/pattern pair also becomes the window title.
                    ' "Cartes|*.selrazo" gives mFilter "*.selrazo", one combo item "Cartes" and
                    ' the title "Cartes".
                    If Tab.Length = 2 Then
                        Me.Text = Tab(0)
                    End If
                    ' Drops the separator left after the last pattern group.
                    If Me.mFilter.EndsWith("|") Then Me.mFilter = Me.mFilter.Remove(Me.mFilter.Length - 1)
                Else
                    ' With an empty value, mFilter keeps what it held ("*.*" by default), and the
                    ' combo gets one catch-all entry.
                    Me.FiltreItem.Items.Add("Tous les fichiers")
                End If

                ' Shows the first description and selects entry 0, so the first pattern group is
                ' active by default.
                Me.Filtre.Text = Me.FiltreItem.Items.Item(0)
                Me.FilterIndex = 0
                IsLock = False
            End Set
        End Property
        ''' <summary>
        ''' An index beyond the combo entries is ignored. IsLock brackets the change so no list
        ''' handler reacts.
        ''' </summary>
        Public WriteOnly Property FilterIndex() As Integer
            Set(ByVal value As Integer)
                If value < Me.FiltreItem.Items.Count Then
                    IsLock = True
                    Me.FiltreItem.Text = Me.FiltreItem.Items.Item(value)
                    IsLock = False
                End If
            End Set
        End Property
        ''' <summary>
        ''' Records the library and shows its name. Only when the name is configured does it also
        ''' show the folder and list the files.
        ''' </summary>
        Private Sub SetLibrairie(ByVal l As String)
            Me.Librairie.Text = l
            mLibrairie = l
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then
                Me.DataPath.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(mLibrairie)
                Me.AfficherContenuDossier()
            End If
        End Sub
        ''' <summary>
        ''' Lists the current library's files in ListFile. The icon cache and FIs2 are rebuilt only
        ''' when the folder differs from mRepEnCours or the number of files found differs from
        ''' FIs2.Count. Otherwise the stored entries are simply re-sorted and shown again, which is
        ''' what a column click relies on.
        ''' </summary>
        Private Function AfficherContenuDossier()
            Me.ListFile.Items.Clear()
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Return Nothing

            Dim Path As String = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item(mLibrairie)
            Dim Dir As New DirectoryInfo(Path)
            Dim Fis() As FileInfo
            ' A folder that cannot be read, for example one that was moved or deleted, leaves the
            ' list empty and FIs2 cleared.
            Try
                Fis = Dir.GetFiles()
            Catch ex As Exception
                Me.FIs2.Clear()
                Return Nothing
            End Try

            If Path <> Me.mRepEnCours Or Fis.Length <> Me.FIs2.Count Then
                Me.HashIco.Clear()
                Me.HashIconeIndex.Clear()
                Me.ImageList1.Images.Clear()
                Me.FIs2.Clear()
                Me.mRepEnCours = Path
                ' An empty folder returns with the list already cleared at the top.
                If Fis.Length = 0 Then
                    Me.FIs2.Clear()
                    Return Nothing
                Else
                    Dim I As Integer = 0
                    For Each Fi As FileInfo In Fis
                        If Me.IsExtensionOK(Fi.Extension) Then
                            Dim MyFi As New MyFileInfo(Fi)
                            ' The first file of each extension decides that extension's image, and
                            ' later files reuse it. With a.png, b.png and c.xyz, ".png" gets a
                            ' symbol bitmap at index 0, ".xyz" gets its shell icon at index 1, and
                            ' b.png reuses index 0.
                            If Not Me.HashIco.ContainsKey(Fi.Extension) Then
                                ' Extensions the application knows get a bitmap from its own
                                ' symbol set; all others get the icon the shell associates with
                                ' the actual file.
                                If Me.IsMisBmpExtensionOK(Fi.Extension) Then
                                    Dim Bm As Bitmap = GetBitmapExtension(Fi)
                                    Me.HashIconeIndex.Add(MyFi.Extension, I)
                                    Me.HashIco.Add(MyFi.Extension, Bm)
                                    Me.ImageList1.Images.Add(Bm)
                                    I += 1
                                Else
                                    Dim Ic As Icon
                                    Try
                                        Ic = GetIcon(IO.Path.Combine(Path, MyFi.Name))
                                        Me.HashIconeIndex.Add(MyFi.Extension, I)
                                        Me.HashIco.Add(MyFi.Extension, Ic)
                                        Me.ImageList1.Images.Add(Ic)
                                        I += 1
                                    Catch ex As Exception
                                        Me.HashIconeIndex.Add(MyFi.Extension, I)
                                        Me.ImageList1.Images.Add(mMissingBMP)
                                        Me.HashIco.Add(MyFi.Extension, mMissingBMP)
                                        I += 1
                                        Ic = Nothing
                                    End Try
                                End If
                            End If
                            ' An entry with no image gets -1, and such files are skipped when the
                            ' list is filled.
                            If Me.HashIco.Item(MyFi.Extension) Is Nothing Then
                                MyFi.IconeIndex = -1
                            Else
                                MyFi.IconeIndex = Me.HashIconeIndex.Item(MyFi.Extension)
                            End If
                            Me.FIs2.Add(MyFi)
                        End If
                    Next
                End If
            End If

            ' Sorting runs on every call, so a column click re-orders FIs2 without rebuilding
            ' icons.
            Me.FIs2.Sort(Me.mTri, Me.mTriOrdre)

            ' BeginUpdate and EndUpdate bracket the refill so the list is redrawn once.
            Me.ListFile.BeginUpdate()
            Me.ListFile.Items.Clear()

            Dim Maj As Boolean
            For J As Int16 = 0 To FIs2.Count - 1
                Dim MyFi As MyFileInfo = Me.FIs2(J)
                Maj = True
                Dim Lit As New ListViewItem(MyFi.Name)
                ' The second and third columns hold the size text from MyFileInfo and the last
                ' write time, matching the headers added on load.
                Lit.SubItems.Add(MyFi.GetChaineLength)
                Lit.SubItems.Add(MyFi.LastWriteTime.ToString())
                If MyFi.IconeIndex >= 0 Then
                    Me.ListFile.Items.Add(Lit).ImageIndex = MyFi.IconeIndex
                End If
            Next

            Me.ListFile.EndUpdate()
        End Function
        ''' <summary>
        ''' Tells whether an extension, given with its dot as FileInfo.Extension returns it, belongs
        ''' to any pattern group. Stars are removed and the groups and patterns split, so
        ''' "*.png;*.jpg|*.selrazo" accepts ".PNG", ".jpg" and ".selrazo", compared without regard
        ''' to case.
        ''' </summary>
        Private Function IsExtensionOK(ByVal Ext As String) As Boolean
            If Me.mFilter = "*.*" Then
                Return True
            Else
                Dim Tab() As String = Me.mFilter.Split("|")
                For I1 As Integer = 0 To Tab.Length - 1
                    Dim Tab1() As String = Tab(I1).Replace("*", "").Split(";")
                    For I2 As Integer = 0 To Tab1.Length - 1
                        If Tab1(I2).ToUpper = Ext.ToUpper Then Return True
                    Next
                Next
            End If
            Return False
        End Function
        ''' <summary>
        ''' Extensions drawn with the application's own bitmaps; any other extension falls back to
        ''' the shell icon. Each one here has a case in GetBitmapExtension, and a new one needs a
        ''' case there too, or its symbol name stays empty.
        ''' </summary>
        Private Function IsMisBmpExtensionOK(ByVal Ext As String) As Boolean
            Dim MisExt As String = "*.inx;*.sql;*.mis;*.msh;*.selrazo;*.mat;*.msx;*.log;*.mic;*.bmp;*.jpg;*.png;*.tif;*.tiff;*.gif;*.mmg;*.xls;*.xlsx;*.tcx;*.gpx;*.mgp;*.fitlog"
            Dim tab() As String = MisExt.Replace("*", "").Split(";")
            For I2 As Integer = 0 To tab.Length - 1
                If tab(I2).ToUpper = Ext.ToUpper Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Maps a known extension, compared in lower case, to the name of a 16×16 symbol. Related
        ''' formats share one symbol; for example, every image format uses "Bitmap".
        ''' </summary>
        Private Function GetBitmapExtension(ByVal Fi As FileInfo) As Bitmap
            Dim Nom As String = ""
            Select Case Fi.Extension.ToLower
                Case ".inx" : Nom = "PrimaryKey"
                Case ".sql" : Nom = "SQL"
                Case ".mis" : Nom = "Symboles"
                Case ".msh" : Nom = "FondCarte"
                Case ".msx" : Nom = "ForeignKey"
                Case ".selrazo" : Nom = "TableAttributs"
                Case ".mat" : Nom = "Mat"
                Case ".mmg" : Nom = "Barres3D"
                Case ".log" : Nom = "Journal"
                Case ".mic" : Nom = "Mic"
                Case ".xls", ".xlsx" : Nom = "Excel"
                Case ".jpg", ".png", ".tiff", ".tif", ".bmp", ".gif" : Nom = "Bitmap"
                Case ".tcx", ".gpx", ".mgp", ".fitlog" : Nom = "Reseau"
            End Select
            Return Symboles.MySymbole.GetBitmap(Nom, True, New RectangleF(0, 0, 16, 16))
        End Function
        ''' <summary>
        ''' Clicking the column already used for sorting flips the order; clicking another column
        ''' switches the key and keeps the current order. From names ascending, a click on the size
        ''' column gives sizes ascending, and a second click gives sizes descending.
        ''' </summary>
        Private Sub ListFile_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListFile.ColumnClick
            Select Case e.Column
                Case 0
                    If Me.mTri = SortType.Noms Then
                        If Me.mTriOrdre = SortOrdre.Ascending Then
                            Me.mTriOrdre = SortOrdre.Descending
                        Else
                            Me.mTriOrdre = SortOrdre.Ascending
                        End If
                    End If
                    Me.mTri = SortType.Noms
                Case 1
                    If Me.mTri = SortType.Tailles Then
                        If Me.mTriOrdre = SortOrdre.Ascending Then
                            Me.mTriOrdre = SortOrdre.Descending
                        Else
                            Me.mTriOrdre = SortOrdre.Ascending
                        End If
                    End If
                    Me.mTri = SortType.Tailles
                Case 2
                    If Me.mTri = SortType.Dates Then
                        If Me.mTriOrdre = SortOrdre.Ascending Then
                            Me.mTriOrdre = SortOrdre.Descending
                        Else
                            Me.mTriOrdre = SortOrdre.Ascending
                        End If
                    End If
                    Me.mTri = SortType.Dates
            End Select
            Me.AfficherContenuDossier()
        End Sub
        ''' <summary>
        ''' Icon.ExtractAssociatedIcon throws for a path that does not exist, and
        ''' AfficherContenuDossier turns that into the missing-file image.
        ''' </summary>
        Private Function GetIcon(ByVal Filename As String) As Icon
            Return Icon.ExtractAssociatedIcon(Filename)
        End Function

        ''' <summary>
        ''' Copies the chosen description into the Filtre box; the file listing is not refreshed
        ''' here.
        ''' </summary>
        Private Sub FiltreItem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FiltreItem.SelectedIndexChanged
            Me.Filtre.Text = Me.FiltreItem.Items.Item(Me.FiltreItem.SelectedIndex)
        End Sub

        ''' <summary>
        ''' Ignored while IsLock is set. Otherwise the focused entry's text is taken as the library
        ''' name.
        ''' </summary>
        Private Sub Liste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.Click
            If IsLock Then Return
            IsLock = True
            Dim Lit As ListViewItem = Me.Liste.FocusedItem
            Me.SetLibrairie(Lit.Text)
            IsLock = False

        End Sub
        ''' <summary>
        ''' Copies the clicked file name into the name box, but only when the form is unlocked and
        ''' the current library is configured.
        ''' </summary>
        Private Sub ListFile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.Click
            If IsLock Then Return
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Return
            Dim Lit As ListViewItem = Me.ListFile.FocusedItem
            Me.Nom.Text = Lit.Text
            IsLock = False

        End Sub
        ''' <summary>
        ''' Copies the name and then runs the confirm button's checks, so a double-click saves or
        ''' warns exactly as the button would.
        ''' </summary>
        Private Sub ListFile_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListFile.DoubleClick
            Me.Nom.Text = Me.ListFile.FocusedItem.Text
            Me.Button2_Click(Nothing, Nothing)
        End Sub
        ''' <summary>
        ''' Opens the library editor modally, then reloads the list so added, removed or renamed
        ''' libraries appear.
        ''' </summary>
        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            Dim LB As New Library
            LB.ShowDialog()
            Me.InitListe()
        End Sub
        ''' <summary>
        ''' Returns the first extension of the pattern group at the combo's selected index, with
        ''' stars removed. With "*.png;*.jpg|*.selrazo" and index 0 it gives ".png", and it returns
        ''' "" when nothing is selected. The combo order must follow the group order set by Filter.
        ''' </summary>
        Private Function GetActiveExtension() As String
            Dim Tab() As String = Me.mFilter.Replace("*", "").Split("|")
            If Me.FiltreItem.SelectedIndex < 0 Then Return ""
            Dim Ext As String = Tab(Me.FiltreItem.SelectedIndex)
            Dim Tab1() As String = Ext.Split(";")
            Return Tab1(0)
        End Function
        ''' <summary>
        ''' Confirms the save; nothing happens while the library is unknown or the name is empty.
        ''' Once the extension passes the filter checks, an existing file asks for confirmation. An
        ''' accepted name records its folder as the last one visited and closes the dialog with OK.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(mLibrairie) Then Return
            If Me.Nom.Text = "" Then Exit Sub

            Dim Tab() As String = Me.mFilter.Replace("*", "").Split("|")
            Dim ExtActif As String = Me.GetActiveExtension

            ' The base name is checked whenever this option is on. A typed active extension is cut
            ' off first, so only the base name is validated.
            If Me.mIsValideNameCouche Then
                Dim Nom As String = Me.Nom.Text
                If ExtActif.Length > 0 AndAlso Nom.ToLower.EndsWith(ExtActif.ToLower) Then Nom = Nom.Remove(Nom.Length - ExtActif.Length)
                If Not Fonctions.IsValidNomFichier(Nom) Then
                    LANGMESSAGES.GetAvertissement("Carte.57")
                    Exit Sub
                End If
            End If


            ' The library name and the typed name, joined by ".", go to Fonctions.RenvoiFichier
            ' with the active extension to give the name that is checked and returned.
            mFileName = mLibrairie & "." & Me.Nom.Text
            mFileName = Fonctions.RenvoiFichier(mFileName, ExtActif, False)

            Dim IsExtValide As Boolean = False

            ' Each branch sets IsExtValide. A False result shows the Controls.18 warning and keeps
            ' the dialog open.
            If Me.mFilter = "*" And Tab.Length = 1 Then
                IsExtValide = True
            ElseIf Me.mFilter <> "*.*" And Tab.Length = 1 Then
                If Me.IsExtensionOK(Path.GetExtension(Me.mFileName)) Then
                    IsExtValide = True
                Else
                    Me.mFileName &= ExtActif
                    IsExtValide = True
                End If
            ElseIf Me.mFilter = "*.*" Then
                If Me.mFileName.IndexOf(".") > 0 Then
                    IsExtValide = True
                Else
                    IsExtValide = False
                End If
            Else
                ' With several pattern groups, the text from the last "." of the file name must be
                ' one of the filter's extensions and equal the active one. A name with no dot gets
                ' the active extension appended.
                If Me.mFileName.IndexOf(".") > 0 Then
                    Dim S As String = Path.GetExtension(Me.mFileName)
                    If Me.IsExtensionOK(S) Then
                        If ExtActif.ToLower = S.ToLower Then IsExtValide = True Else IsExtValide = False
                    End If
                Else
                    Me.mFileName &= ExtActif
                    IsExtValide = True
                End If
            End If

            If IsExtValide Then
                ' Cancelling the overwrite prompt leaves the dialog open so another name can be
                ' typed.
                If File.Exists(Me.mFileName) Then
                    If LANGMESSAGES.GetOkCancel("Controls.17") = DialogResult.OK Then
                        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = Path.GetDirectoryName(mFileName)
                        Me.DialogResult = DialogResult.OK
                    End If
                Else
                    Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = Path.GetDirectoryName(mFileName)
                    Me.DialogResult = DialogResult.OK
                End If
            Else
                LANGMESSAGES.GetAvertissement("Controls.18")
            End If

        End Sub

        ''' <summary>
        ''' Closes the dialog with Cancel; mFileName keeps whatever it last held.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            Me.DialogResult = DialogResult.Cancel

        End Sub

        ''' <summary>
        ''' The context menu is rebuilt on every right-button release, so its enabled items match
        ''' the focused library.
        ''' </summary>
        Private Sub Liste_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Liste.MouseUp
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                Me.ContexteMenuListe
            End If
        End Sub
        ''' <summary>
        ''' Item positions drive MenuListe_Click: 0 add, 1 remove, 2 rename, 3 separator, 4 refresh,
        ''' so the items must keep this order. Remove, rename and refresh are disabled when no
        ''' library has focus.
        ''' </summary>
        Public Function ContexteMenuListe()
            Dim A As EventHandler = AddressOf Me.MenuListe_Click
            Dim M As New ContextMenuStrip()
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.1"), A, Keys.None))
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.2"), A, Keys.None))
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.3"), A, Keys.None))
            M.Items.Add(New ToolStripSeparator)
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Open.Context.1.4"), A, Keys.None))

            If Me.Liste.FocusedItem Is Nothing Then
                M.Items(1).Enabled = False : M.Items(2).Enabled = False : M.Items(4).Enabled = False
            End If
            Me.Liste.ContextMenuStrip = M
        End Function
        ''' <summary>
        ''' Identifies the chosen command by its position in the menu, so it depends on the order
        ''' built in ContexteMenuListe.
        ''' </summary>
        Private Sub MenuListe_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim I As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
            Select Case I
                Case 0 ''ADD
                    Me.Button1_Click(Nothing, Nothing)
                Case 1 ''REMOVE
                    ' After confirmation, the library leaves the configured table and the list is
                    ' reloaded.
                    If LANGMESSAGES.GetOkCancel("Controls.11", "DOSSIER", Me.Liste.FocusedItem.Text) = DialogResult.OK Then
                        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Remove(Me.Liste.FocusedItem.Text)
                        Me.InitListe()
                    End If

                Case 2 'RENAME
                    Dim RT As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.12", "DOSSIER", Me.Liste.FocusedItem.Text), "Renommer une librairie")
                    If RT <> "" Then
                        Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Rename(Me.Liste.FocusedItem.Text, RT)
                        ' The entry is updated only when the old name is gone and the new one
                        ' exists, that is, when the rename took effect. Clearing mRepEnCours
                        ' forces the listing and icons to be rebuilt.
                        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(Me.Liste.FocusedItem.Text) AndAlso Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(RT) Then
                            Me.Liste.FocusedItem.Text = RT
                            IsLock = True
                            mRepEnCours = ""
                            SetLibrairie(RT)
                            IsLock = False

                        End If
                    End If

                ' Refresh clears mRepEnCours so AfficherContenuDossier rebuilds the cache from
                ' disk, with IsLock held during the reload.
                Case 4 'Raffraichir
                    IsLock = True
                    mRepEnCours = ""
                    SetLibrairie(Me.Liste.FocusedItem.Text)
                    IsLock = False
            End Select

        End Sub
        Private Sub ListFile_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListFile.MouseUp
            If e.Button = System.Windows.Forms.MouseButtons.Right Then
                Me.ContexteMenuListFile()
            End If
        End Sub
        ''' <summary>
        ''' Same layout as the library menu: 0 open, 1 delete, 2 rename, 3 separator, 4 refresh.
        ''' Open, delete and rename are disabled when no file has focus.
        ''' </summary>
        Public Function ContexteMenuListFile()
            Dim A As EventHandler = AddressOf Me.MenuListFile_Click
            Dim M As New ContextMenuStrip()
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.5"), A, Keys.None))
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.2"), A, Keys.None))
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.3"), A, Keys.None))
            M.Items.Add(New ToolStripSeparator)
            M.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Explo.Context.1.4"), A, Keys.None))
            Me.ListFile.ContextMenuStrip = M

            If Me.ListFile.FocusedItem Is Nothing Then
                M.Items(0).Enabled = False : M.Items(1).Enabled = False : M.Items(2).Enabled = False
            End If
        End Function
        ''' <summary>
        ''' Dispatches on the item's position, matching the order built in ContexteMenuListFile.
        ''' </summary>
        Private Sub MenuListFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
            Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim I As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
            Select Case I
                Case 0 ''OPEN
                    If Me.ListFile.FocusedItem Is Nothing Then Exit Sub
                    Me.ListFile_DoubleClick(sender, e)
                Case 1 ''DELETE
                    If Me.ListFile.FocusedItem Is Nothing Then Exit Sub
                    Dim NomCouche As String = Me.ListFile.FocusedItem.Text
                    ' The path is resolved with ".selrazo" as the extension argument, whatever the
                    ' listed file's own extension.
                    Me.mFileName = Me.mLibrairie & "." & Me.ListFile.FocusedItem.Text
                    Me.mFileName = Fonctions.RenvoiFichier(Me.mFileName, ".selrazo", False)
                    If File.Exists(Me.mFileName) Then
                        If LANGMESSAGES.GetOkCancel("Controls.4", "FICHIER", Me.mFileName) = DialogResult.OK Then
                            Try
                                ' On success the entry also leaves FIs2, so the file count on disk
                                ' and the cache count stay equal and the next re-sort does not
                                ' bring it back. Any failure is shown, and the entry stays listed.
                                File.Delete(Me.mFileName)
                                Me.Nom.Text = ""
                                Me.ListFile.FocusedItem.Remove()
                                Me.FIs2.Remove(NomCouche)
                            Catch ex As Exception
                                LANGMESSAGES.GetAvertissement(ex.Message)
                            End Try
                        End If
                    End If


                Case 2 ''RENAME
                    Dim NomCouche As String = Me.ListFile.FocusedItem.Text
                    Dim Ext As String = Path.GetExtension(NomCouche)
                    ' The input box proposes the name without its extension, and the old extension
                    ' is added back to the new name.
                    Dim RT As String = InputBox(LANGMESSAGES.GetStringByNumber("Controls.3"), "Renommer un fichier", NomCouche.Substring(0, NomCouche.Length - Ext.Length))
                    Me.mFileName = Me.mLibrairie & "." & Me.ListFile.FocusedItem.Text
                    Me.mFileName = Fonctions.RenvoiFichier(Me.mFileName, ".selrazo", False)

                    ' Renaming copies to the new name and then deletes the original. An
                    ' IOException from the copy, such as an existing target, is reported and stops
                    ' before anything is deleted. FIs2.Rename then keeps the cached entry in step
                    ' with the list.
                    If File.Exists(Me.mFileName) And RT <> "" Then
                        Try
                            File.Copy(Me.mFileName, Fonctions.RenvoiFichier(Me.mLibrairie & "." & RT, Ext, False))
                        Catch ex As IOException
                            LANGMESSAGES.GetAvertissement(ex.Message)
                            Exit Sub
                        End Try
                        File.Delete(Me.mFileName)
                        Me.ListFile.FocusedItem.Text = RT & Ext
                        Me.Nom.Text = Me.ListFile.FocusedItem.Text
                        Me.FIs2.Rename(NomCouche, RT & Ext)
                    End If

                ' Refresh clears mRepEnCours and relists the current library, so the cache is
                ' rebuilt from disk.
                Case 4 'Raffraichir
                    IsLock = True
                    mRepEnCours = ""
                    SetLibrairie(mLibrairie)
                    IsLock = False
            End Select
        End Sub

        ''' <summary>
        ''' Sort keys passed to FIs2.Sort. The column clicks select Noms, Tailles and Dates.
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

    End Class

End Namespace
