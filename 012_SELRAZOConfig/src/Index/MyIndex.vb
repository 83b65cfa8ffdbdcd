' Keeps the keys of one index and the disk file that stores them as a B+ tree. Keys are first
' gathered in this list, then ConstruitIndex sorts them with the comparer and feeds them to a
' MyBPlusTree. The tree reads pages back through GetBPlusTreePage, which finds them via HashPageID
' and PlacePage. The file is a header (marker, code page, lengths, date, page size, root ID, page
' ID list, value header) followed by fixed-size pages, and Save rewrites it whole through a
' temporary file before reopening it. Page size, line length and keys per page are shared state
' that SetLongueurLigne or the header must set before any page is read or written.
Imports System.IO
Imports System.Text
Namespace Index
Public Class MyIndex
    Inherits ArrayList
    Public mChecked As Boolean = False
    Public mIsUnique As Boolean = True
    Public Tree As MyBPlusTree
    ''' <summary>
    ''' Starting value only; SetLongueurLigne resizes it in 1024-byte steps, and reading a header
    ''' replaces it with the stored value.
    ''' </summary>
    Private PageSize As Integer = 8192

    Private Fs As FileStream
    Private FsOUT As FileStream
    Private mS As Stream
    Private FRead As BinaryReader
    Private FWrite As BinaryWriter

    Private mDateFic As Double

    ' Tableau contenant l'ensemble des pages et des offsets du fichier.
    '<summary>Corrrespondance ID Page - Nrecup</summary>
    Friend HashPageID As New Hashtable
    ''' <summary>
    ''' Stays -1 until a header is read; OuvreFichier only builds the tree from it when the file
    ''' reports at least one page.
    ''' </summary>
    Private RacineID As Integer = -1


    ''' <summary>
    ''' Last page read by PlacePage, handed out by RecupPage.
    ''' </summary>
    Private Buffer As Byte()
    ''' <summary>
    ''' Keys per page n; a page holds n key lines and n+1 child lines, as laid out by WritePage.
    ''' </summary>
    Private mNbObsPage As Integer  ' nombre de clé dans page
    Public mNbPage As Integer
    Public LongueurHeader As Integer  'Nombre d'octets dans le header
    Public LongueurLigne As Integer 'Nombre d'octets dans une ligne de page

    ''' <summary>
    ''' Number of pages FRead has consumed since the file was reopened and its header skipped; 0
    ''' means no positioned reader, and PlacePage uses it to choose between reading forward and
    ''' reopening.
    ''' </summary>
    Private mNbRecup As Integer
    Private mNbRempli As Integer ' si mNbRempli =2 alors mNbPage=2

    Private mItemValue As IIndexValue

    Public EncodeIN As Encoding = Encoding.GetEncoding(Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    Public EncodeOUT As Encoding = Encoding.GetEncoding(Déclarations.CONFIG.GENERAL.EncodageSELRAZO)


#Region "Constructeurs"
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Opens or starts the file at once, so the file name, comparer and value template must all be
    ''' set before OuvreFichier runs; SetLongueurLigne comes first because OuvreFichier builds the
    ''' tree with mNbObsPage.
    ''' </summary>
    Public Sub New(ByVal Comparer As IIndexValueComparer, _
                   ByVal ItemValue As IIndexValue, _
                   ByVal FichierINDEX As String, _
                   ByVal TOrder As MyOrderValueArray, ByVal IsUnique As Boolean)
        mFichierINDEX = FichierINDEX
        mComparer = CType(Comparer, IIndexValueComparer)

        ' Parcourir Order et insérer soit IIndexValueFactory.SortOrder.Desc ou soit IIndexValueFactory.SortOrder.Asc 
        mOrders = TOrder
        mItemValue = ItemValue
        Me.IsUnique = IsUnique
        SetLongueurLigne()
        ' Keeps the comparer's uniqueness flag in step with the index's own.
        mComparer.IsUnique = Me.IsUnique

        mNbRecup = 0
        OuvreFichier()
    End Sub

    ''' <summary>
    ''' In-memory constructor: no file is opened, and every value column gets ascending order, one
    ''' entry per element of ItemValue.
    ''' </summary>
    Public Sub New(ByVal Comparer As IIndexValueComparer, _
                   ByVal ItemValue As IIndexValue, _
                   ByVal IsUnique As Boolean)
        mFichierINDEX = ""
        mComparer = CType(Comparer, IIndexValueComparer)

        ' Parcourir Order et insérer soit IIndexValueFactory.SortOrder.Desc ou soit IIndexValueFactory.SortOrder.Asc 
        mItemValue = ItemValue
        mOrders = New MyOrderValueArray
        Dim i As Integer
        For i = 0 To mItemValue.Count - 1
            mOrders.Add(MyIndexValueFactory.SortOrder.Asc)
        Next

        Me.IsUnique = IsUnique
        SetLongueurLigne()
        mComparer.IsUnique = Me.IsUnique

        mNbRecup = 0
    End Sub
#End Region

#Region "Ajout de valeurs dans l'index"
    ''' <summary>
    ''' Rebuilds the tree from the keys buffered in this list; the page map is cleared first,
    ''' otherwise IDs from an earlier tree would stay in the map that Save enumerates.
    ''' </summary>
    Public Sub ConstruitIndex(ByVal IsSave As Boolean)
        ' reset
        HashPageID.Clear()
        SetLongueurLigne()
        mComparer.IsUnique = IsUnique
        ' Lit Nb obs page
        Me.Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)

        CreeTableauKey(IsSave)
    End Sub
    ''' <summary>
    ''' Keys are sorted before insertion so the tree receives them in comparer order; with an empty
    ''' list no tree content is added and nothing is saved.
    ''' </summary>
    Private Sub CreeTableauKey(ByVal IsSave As Boolean)
        If MyBase.Count > 0 Then
            Sort(mComparer)
            Checked = True

            Dim i As Integer
            For i = 0 To MyBase.Count - 1
                Tree.AddValeur(Me.Item(i), True)
            Next
            If IsSave Then
                Save()
            End If
        End If

    End Sub

#End Region

#Region "Propriétés, champs, indexeurs ..."

    Default Public Shadows Property Item(ByVal i As Integer) As IIndexValue
        Get
            Return CType(MyBase.Item(i), IIndexValue)
        End Get
        Set(ByVal value As IIndexValue)
            MyBase.Item(i) = value
        End Set
    End Property
    Public Property IsUnique() As Boolean
        Get
            Return mIsUnique
        End Get
        Set(ByVal value As Boolean)
            mIsUnique = CType(value, Boolean)
        End Set
    End Property
    Public Property Checked() As Boolean
        Get
            Return mChecked
        End Get
        Set(ByVal value As Boolean)
            mChecked = value
        End Set
    End Property
    ''' <summary>
    ''' Duplicates are checked only when the index is unique and the caller asks; the check is a
    ''' linear scan over every buffered key.
    ''' </summary>
    Public Overloads Sub Add(ByVal T As IIndexValue, ByVal CheckExist As Boolean)
        Dim KeyExist As Boolean = False
        If IsUnique Then
            If CheckExist Then
                KeyExist = KeyExiste(T)
            End If
        End If
        If Not KeyExist Then
            MyBase.Add(T)
        End If
    End Sub
    ''' <summary>
    ''' Linear scan using CompareUnique, stopping at the first match; Contains below does the same.
    ''' </summary>
    Public Function KeyExiste(ByVal T As IIndexValue) As Boolean
        Dim i As Integer
        For i = 0 To MyBase.Count - 1
            If mComparer.CompareUnique(Me.Item(i), T) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    Public Overloads Function Contains(ByVal T As IIndexValue) As Boolean
        Dim i As Integer
        For i = 0 To MyBase.Count - 1
            If mComparer.CompareUnique(Me.Item(i), T) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Walks from the end so RemoveAt does not shift entries not yet visited; every key equal under
    ''' Compare, not CompareUnique, is removed.
    ''' </summary>
    Public Overloads Sub DeleteKey(ByVal T As IIndexValue)
        Dim i As Integer
        For i = MyBase.Count - 1 To 0 Step -1
            If mComparer.Compare(Me.Item(i), T) = 0 Then
                MyBase.RemoveAt(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Removes every buffered key whose Row equals the given row, also walking backwards.
    ''' </summary>
    Public Overloads Sub DeleteKey(ByVal Row As Integer)
        Dim i As Integer
        For i = MyBase.Count - 1 To 0 Step -1
            If Me.Item(i).Row = Row Then
                MyBase.RemoveAt(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Pairwise O(n²) check with CompareUnique; Checked stays False when a duplicate is found, and
    ''' only a duplicate-free list gets sorted. Zero or one key returns True.
    ''' </summary>
    Public Function CheckNoDoublons() As Boolean

        Checked = False
        Dim i, J As Integer
        For i = 0 To MyBase.Count - 2
            Dim T As IIndexValue
            T = Me.Item(i)
            For J = i + 1 To MyBase.Count - 1
                Dim T2 As IIndexValue
                T2 = Me.Item(J)
                If mComparer.CompareUnique(T, T2) = 0 Then
                    Return False
                End If
            Next
        Next

        Checked = True
        Sort(mComparer)

        Return True
    End Function
    Private mFichierINDEX As String
    Public Property FichierINDEX() As String
        Get
            Return mFichierINDEX
        End Get
        Set(ByVal value As String)
            mFichierINDEX = value
        End Set
    End Property
    Private mOrders As MyOrderValueArray
    Public Property Orders() As MyOrderValueArray
        Get
            Return mOrders
        End Get
        Set(ByVal value As MyOrderValueArray)
            mOrders = value
        End Set
    End Property
    Private mComparer As IIndexValueComparer


#End Region

#Region "Ouverture de fichier"

    ''' <summary>
    ''' For an existing file, reads its header and builds the tree from the stored root when it has
    ''' pages. Any failure while reading is treated like a missing file, and an empty tree is
    ''' started.
    ''' </summary>
    Public Sub OuvreFichier()
        ' Ouvre le fichier existant, et commence le processus
        If System.IO.File.Exists(FichierINDEX) Then
            ' S'il existe, on regarde si c'est bien un fichier Ms compatible

            Try
                CalculN()
                If mNbPage > 0 Then
                    Tree = New MyBPlusTree(Me, RacineID, mNbObsPage, mComparer)
                Else
                    Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)
                End If
            Catch ex As Exception
                CreerFichier()
                Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)
            End Try

        Else
            ' Sinon on le crée
            CreerFichier()
            Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)
        End If
    End Sub
    Public Sub CreerFichier()
        mNbRempli = 0
    End Sub

    ''' <summary>
    ''' Reads the file in separate passes, reopening it each time: first the marker and code page
    ''' with ISO-8859-1 so the text encoding is known, then the full header with that encoding.
    ''' </summary>
    Public Sub CalculN()
        SetStream()
        SetStreamReader(Encoding.GetEncoding("iso-8859-1"))

        Dim B() As Byte = FRead.ReadBytes(4)
        If MyEncoding.IsEncodedFile(B) Then
            B = FRead.ReadBytes(4)
            EncodeIN = MyEncoding.GetEncodingFromBytes(B)
        Else
            EncodeIN = Encoding.GetEncoding("iso-8859-1")
        End If
        FRead.Close()
        Fs.Close()

        SetStream()
        SetStreamReader(EncodeIN)
        Dim Bheader() As Byte = FRead.ReadBytes(LongueurHeader)
        Dim Bpage1() As Byte = FRead.ReadBytes(PageSize)
        Dim Bpage2() As Byte = FRead.ReadBytes(PageSize)
        Dim BPage3() As Byte = FRead.ReadBytes(PageSize)
        Dim BPage4() As Byte = FRead.ReadBytes(PageSize)
        FRead.Close()
        Fs.Close()

        SetStream()
        SetStreamReader(EncodeIN)
        GetVariablesFromHeader()

        FRead.Close()
        Fs.Close()

        SetStream()

        ' Page count comes from the file size; / yields a Double, rounded to the nearest integer
        ' on assignment. E.g. a 54-byte header and three 7168-byte pages give (21558-54)/7168 = 3.
        mNbPage = ((Fs.Length - LongueurHeader) / PageSize)

        ' Same capacity formula as SetLongueurLigne, but using the page size stored in the header,
        ' so an existing file keeps its layout.
        mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5) ' Nombre d'enfants éventuels dans une page
        ' Max est 2*(m-1) ( ou n) 
        Fs.Close()

        mNbRecup = 0
    End Sub
    Private Sub SetStream()
        Fs = New FileStream(FichierINDEX, FileMode.Open, FileAccess.Read)
    End Sub
    Private Sub SetStream(ByVal FMode As FileMode)
        Fs = New FileStream(FichierINDEX, FMode)
    End Sub
    Private Sub SetStream(ByVal FAccess As FileAccess, ByVal FShare As FileShare)
        Fs = New FileStream(FichierINDEX, FileMode.Open, FAccess, FShare)
    End Sub
    Private Sub SetStreamReader(ByVal Enc As Encoding)
        FRead = New BinaryReader(Fs, Enc)
    End Sub

#End Region

    ''' <summary>
    ''' Closes the reader and resets the page counter, so the next PlacePage reopens the file.
    ''' </summary>
    Public Sub CloseTableIndex()
        FRead.Close()
        Fs.Close()
        mNbRecup = 0
    End Sub
    ''' <summary>
    ''' Reopens the file, returns its first LongueurHeader bytes and closes it again; the Try
    ''' ignores a reader that is already closed or was never set.
    ''' </summary>
    Public Function GetHeader() As Byte()
        Try
            FRead.Close()
        Catch ex As Exception

        End Try
        SetStream(FileMode.Open)
        SetStreamReader(EncodeIN)
        Dim B() As Byte = FRead.ReadBytes(LongueurHeader)
        CloseFS()
        Return B
    End Function

    ''' <summary>
    ''' The header is 32 fixed bytes (marker 4, code page 4, header length 4, date 8, page size 4,
    ''' root ID 4, page count 4), plus 4 per page ID, plus the value header. E.g. 3 pages and a
    ''' 10-byte value header give 32+12+10 = 54. Also refreshes mNbPage from the page map.
    ''' </summary>
    Public Function GetHeaderLength() As Integer
        mNbPage = HashPageID.Count
        Dim Res As Integer = 32 + 4 * mNbPage
        Res += mItemValue.GetLongueurHeader
        Return Res
    End Function

    ''' <summary>
    ''' Parses the header from the reader's current position into EncodeIN, LongueurHeader, the
    ''' date, PageSize, RacineID and the page map, then hands the remaining bytes to the value
    ''' template. Files that start with the marker use the layout SetHeader writes; otherwise the
    ''' first four bytes are the header length, and the value header comes before the page list.
    ''' </summary>
    Public Function GetVariablesFromHeader() As IIndexValue
        Dim BValeur() As Byte
        Dim B() As Byte
        B = FRead.ReadBytes(4)

        HashPageID.Clear()

        If MyEncoding.IsEncodedFile(B) Then
            B = FRead.ReadBytes(4)
            EncodeIN = MyEncoding.GetEncodingFromBytes(B)

            B = FRead.ReadBytes(4)
            LongueurHeader = BitConverter.ToInt32(B, 0)

            B = FRead.ReadBytes(8)
            mDateFic = BitConverter.ToDouble(B, 0)

            B = FRead.ReadBytes(4)
            PageSize = BitConverter.ToInt32(B, 0)

            B = FRead.ReadBytes(4)
            RacineID = BitConverter.ToInt32(B, 0)

            B = FRead.ReadBytes(4)
            mNbPage = BitConverter.ToInt32(B, 0)

            ' Page IDs are listed in file order, so the ID at position i maps to page i (1-based)
            ' in the page area.
            For i As Integer = 1 To mNbPage
                B = FRead.ReadBytes(4)
                Dim PageID As Integer = BitConverter.ToInt32(B, 0)
                HashPageID.Add(PageID, i)
            Next

            BValeur = FRead.ReadBytes(LongueurHeader - 11)
        Else
            EncodeIN = MyEncoding.GetEncodingFromCodePage(0)
            LongueurHeader = BitConverter.ToInt32(B, 0)

            B = FRead.ReadBytes(8)
            mDateFic = BitConverter.ToDouble(B, 0)

            B = FRead.ReadBytes(4)
            PageSize = BitConverter.ToInt32(B, 0)

            B = FRead.ReadBytes(4)
            RacineID = BitConverter.ToInt32(B, 0)

            BValeur = FRead.ReadBytes(LongueurHeader - 3)

            B = FRead.ReadBytes(4)
            mNbPage = BitConverter.ToInt32(B, 0)

            For i As Integer = 1 To mNbPage
                B = FRead.ReadBytes(4)
                Dim PageID As Integer = BitConverter.ToInt32(B, 0)
                HashPageID.Add(PageID, i)
            Next
        End If
        GetVariablesFromHeader = GetVariablesFromHeader(BValeur)
    End Function
    ''' <summary>
    ''' Each line is the value's bytes plus 5: one flag byte and a 4-byte child or row ID.
    ''' </summary>
    Public Function GetVariablesFromHeader(ByVal B As Byte()) As IIndexValue
        mItemValue.SetHeader(B)
        LongueurLigne = mItemValue.LongueurLigne
        LongueurLigne += 5
        Return mItemValue
    End Function
    ''' <summary>
    ''' Derives page capacity n from line length L: a page is a 4-byte parent ID plus 2n+1 lines, so
    ''' 4+(2n+1)L ≤ PageSize gives n = floor((PageSize-4)/(2L) - 0.5). PageSize is then grown or
    ''' shrunk in 1024-byte steps to bring n between 100 and 200. E.g. L=20 at 8192 gives n=204, too
    ''' many, so 7168 gives floor(179.1-0.5) = 178.
    ''' </summary>
    Private Sub SetLongueurLigne()
        LongueurLigne = mItemValue.LongueurLigne

        LongueurLigne += 5

        mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5) ' Nombre d'enfants éventuels dans une page
        Do While mNbObsPage < 100
            PageSize += 1024
            mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5) ' Nombre d'enfants éventuels dans une page

        Loop


        Do While mNbObsPage > 200 And PageSize > 1024
            PageSize -= 1024
            mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5) ' Nombre d'enfants éventuels dans une page

        Loop

    End Sub
    ''' <summary>
    ''' Rebuilds one page from its bytes: the first 4 bytes are the parent ID, then fixed-size lines
    ''' at offset 4 + obs*L. Flag 255 marks an empty line. Flag 1 marks a key line (row ID then
    ''' value bytes, turned into a new value through the template). Any other flag is a child line
    ''' whose ID is kept only when positive. The root page gets no tree reference. Returns Nothing
    ''' when the ID is not in the page map.
    ''' </summary>
    Friend Function GetBPlusTreePage(ByVal PageID As Integer, ByVal IsRacine As Boolean) As MyBPlusTreePage
        If HashPageID.Contains(PageID) Then
            Dim B() As Byte = RecupPageID(PageID)

            Dim ParentID As Integer = BitConverter.ToInt32(B, 0)
            'Parent
            Dim Page As MyBPlusTreePage
            If IsRacine Then
                Page = New MyBPlusTreePage(ParentID, Nothing, PageID, mNbObsPage, mComparer)
            Else
                Page = New MyBPlusTreePage(ParentID, Tree, PageID, mNbObsPage, mComparer)
            End If
            Dim CurPos As Integer = 0
            Dim obs As Integer = 0
            Do While CurPos < B.Length - LongueurLigne - 4
                CurPos = obs * LongueurLigne + 4

                Dim FictifTest As Boolean = False
                Dim VideTest As Boolean = False
                If B(CurPos) = 1 Then
                    FictifTest = True
                ElseIf B(CurPos) = 255 Then
                    VideTest = True
                End If

                If Not VideTest Then
                    If Not FictifTest Then
                        Dim FilsID As Integer = BitConverter.ToInt32(B, CurPos + 1)
                        If FilsID > 0 Then
                            Page.filsID.Add(FilsID)
                        End If
                    Else
                        Dim RowID As Integer = BitConverter.ToInt32(B, CurPos + 1)
                        ' Bt has L-5 bytes, the value part after the flag and the row ID.
                        Dim Bt(LongueurLigne - 6) As Byte
                        Dim i As Integer
                        For i = 0 To LongueurLigne - 6
                            Bt(i) = B(i + CurPos + 5)
                        Next
                        Dim Item As IIndexValue
                        Item = mItemValue.GetNewInstance
                        Item.SetBytes(RowID, Bt)
                        Page.keys.Add(Item)
                    End If
                End If
                obs += 1
            Loop
            Return Page
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Turns a page ID into its 1-based file position via HashPageID; unknown IDs return Nothing.
    ''' </summary>
    Public Function RecupPageID(ByVal PageID As Integer) As Byte()
        If HashPageID.Contains(PageID) Then
            Return RecupPage(CType(HashPageID.Item(PageID), Integer))
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Any read error is swallowed and yields Nothing; a page past the end of the file comes back
    ''' shorter than PageSize, because ReadBytes stops at end of stream.
    ''' </summary>
    Public Function RecupPage(ByVal i As Integer) As Byte()
        Try
            PlacePage(i)
            Return Buffer
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    Public Function RecupPage() As Byte()
        Try
            Return RecupPage(mNbRecup + 1)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads page i (1-based) into Buffer. The file is reopened with ReadWrite sharing, the header
    ''' is skipped and page 1 is read; pages are then read forward until mNbRecup equals i, and the
    ''' reader is closed. E.g. i=3 from a closed reader: reopen and read page 1 (mNbRecup=1), then
    ''' the next pass reads pages 2 and 3 and closes. Every exit closes the reader and resets
    ''' mNbRecup, so each call starts again from the header.
    ''' </summary>
    Private Sub PlacePage(ByVal i As Integer)


        Dim EstOuvert As Boolean = False
        Do
            If i > mNbRecup And mNbRecup > 0 Then

                Do While i > mNbRecup
                    Buffer = FRead.ReadBytes(PageSize)
                    mNbRecup += 1
                Loop
                CloseTableIndex()
                Exit Sub
            ElseIf i < mNbRecup Or mNbRecup = 0 Then
                FRead.Close()
                mNbRecup = 0
            Else

                CloseTableIndex()
                Exit Sub
            End If
            SetStream(FileAccess.Read, FileShare.ReadWrite)
            SetStreamReader(EncodeIN)
            FRead.ReadBytes(LongueurHeader)
            Buffer = FRead.ReadBytes(PageSize)
            mNbRecup += 1
            EstOuvert = True
        Loop
    End Sub
    ''' <summary>
    ''' Writes the whole index to a new temporary file and only then copies it over FichierINDEX,
    ''' because pages the tree does not hold are copied from the current file while the new one is
    ''' written. If the temporary file cannot be created, nothing is saved. Errors before the copy
    ''' leave the old file untouched, and the temporary file is deleted in every case. On success
    ''' the file is reopened, so the header state and tree match what was saved.
    ''' </summary>
    Public Sub Save()
        CloseFS()
        CloseFSOUT()
        Dim FichTemp As String = Fonctions.GetFreeFile("TEMP", "_Index", ".tmp")
        Try
            FsOUT = New FileStream(FichTemp, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            FWrite = New BinaryWriter(FsOUT, EncodeOUT)
            SetHeader()
            SetPages()
            ' RempliFin closes the writer, flushing it, before File.Copy reads the temporary file.
            RempliFin()
            CloseFSOUT()
            File.Copy(FichTemp, FichierINDEX, True)
            OuvreFichier()
        Catch ex As Exception
        Finally
            CloseFSOUT()
            Try
                File.Delete(FichTemp)
            Catch ex As Exception
            End Try
        End Try


    End Sub
    ''' <summary>
    ''' The header length must be known before writing, because it is stored inside the header
    ''' itself; the four 255 bytes come before the code page, in the layout that the marker branch
    ''' of GetVariablesFromHeader reads.
    ''' </summary>
    Public Sub SetHeader()
        ' 4 octets bidon
        LongueurHeader = GetHeaderLength()
        FWrite.Write(CType(255, Byte))
        FWrite.Write(CType(255, Byte))
        FWrite.Write(CType(255, Byte))
        FWrite.Write(CType(255, Byte))
        FWrite.Write(CType(MyEncoding.GetCodePageFromEncoding(EncodeOUT), Integer)) 'codepage
        FWrite.Write(CType(LongueurHeader, Integer))
        FWrite.Write(CType(Now.ToOADate, Double))
        FWrite.Write(CType(PageSize, Integer))
        FWrite.Write(CType(Tree.GetRacineID, Integer))
        FWrite.Write(CType(HashPageID.Count, Integer))
        Dim Entree As DictionaryEntry
        ' Page IDs are written in the Hashtable's enumeration order; SetPages enumerates the same
        ' unchanged table, so the i-th ID listed matches the i-th page written.
        For Each Entree In HashPageID
            If Tree.Contains(Entree.Value) Then
                FWrite.Write(Entree.Key)
            Else
                FWrite.Write(Entree.Key)
            End If
        Next

        mItemValue.WriteHeader(FWrite)
        LongueurLigne = mItemValue.LongueurLigne + 5
    End Sub
    ''' <summary>
    ''' Pages the tree holds are serialized from memory; any other page is copied byte for byte from
    ''' the current file.
    ''' </summary>
    Public Sub SetPages()
        Dim Entree As DictionaryEntry
        For Each Entree In HashPageID
            If Tree.Contains(Entree.Key) Then
                Dim Page As MyBPlusTreePage = CType(Tree.Item(Entree.Key), MyBPlusTreePage)
                WritePage(Page)
            Else
                FWrite.Write(CType(RecupPageID(CType(Entree.Key, Integer)), Byte()))
            End If
        Next
    End Sub
    ''' <summary>
    ''' An empty line: flag 255 followed by L-1 zero bytes, exactly L bytes in all.
    ''' </summary>
    Private Sub WriteLigneVide()
        FWrite.Write(CType(255, Byte))
        Dim bt(LongueurLigne - 2) As Byte
        FWrite.Write(bt)

    End Sub
    ''' <summary>
    ''' Writes one page: the parent ID, then for obs = 0..n-1 a child line followed by a key line,
    ''' then the last child line, so n keys sit between n+1 children. A child line is flag 0, the
    ''' 4-byte child ID and L-5 zero bytes; missing children and IDs of -1 become empty lines.
    ''' ObsTot counts bytes so the page is padded with zeros to exactly PageSize. E.g. L=20, n=178:
    ''' 4+357*20 = 7144, padded with 24 bytes to 7168.
    ''' </summary>
    Private Sub WritePage(ByVal Page As MyBPlusTreePage)
        FWrite.Write(CType(Page.ParentID, Integer))
        ' 4 octets initiaux
        Dim obs As Integer
        Dim ObsTot As Integer = 4

        ' J'écris Nobsparpage-1 clés 
        For obs = 0 To mNbObsPage - 1
            Dim FilsID As Integer, Clef As IIndexValue
            ' j'écris une ligne à vide
            '0-->Pas fictif Pas vide
            '1 Test Fictif
            '255 --> Vide
            ' Je mets donc Vide en attendant mieux
            ' Si les Obs page >=0 alors il  y a quelque chose
            ' Dans le cas contraire, il n'y a que du vide
            If obs < Page.fils.Count Or obs < Page.filsID.Count Then
                FilsID = Page.GetFilsID(obs)
                If FilsID > -1 Then
                    'Il y a des données
                    FWrite.Write(CType(0, Byte))
                    FWrite.Write(CType(FilsID, Integer))
                    ObsTot += 5
                    Dim bt((LongueurLigne - 6)) As Byte
                    ObsTot += bt.Length
                    FWrite.Write(bt)
                Else
                    WriteLigneVide()
                    ObsTot += LongueurLigne
                End If
            Else
                WriteLigneVide()
                ObsTot += LongueurLigne
            End If

            If obs < Page.keys.Count Then
                Clef = CType(Page.keys.Item(obs), IIndexValue)
                If Not (Clef Is Nothing) Then
                    ' The key writes its own line, counted as L bytes; GetBPlusTreePage reads such
                    ' a line as flag 1, the row ID, then the value bytes.
                    Clef.WriteBytes(FWrite)
                    ObsTot += LongueurLigne
                Else
                    WriteLigneVide()
                    ObsTot += LongueurLigne
                End If
            Else
                WriteLigneVide()
                ObsTot += LongueurLigne
            End If
        Next
        ' Je traite la Nième ligne
        If mNbObsPage < Page.fils.Count Or mNbObsPage < Page.filsID.Count Then
            Dim FilsID As Integer = Page.GetFilsID(mNbObsPage)
            If FilsID > -1 Then
                'Il y a des données
                FWrite.Write(CType(0, Byte))
                FWrite.Write(CType(FilsID, Integer))
                ObsTot += 5
                Dim bt((LongueurLigne - 6)) As Byte
                FWrite.Write(bt)
                ObsTot += LongueurLigne - 5
            Else
                WriteLigneVide()
                ObsTot += LongueurLigne
            End If
        Else
            WriteLigneVide()
            ObsTot += LongueurLigne
        End If
        ' RemplirFin
        If ObsTot < PageSize Then
            Dim bt2(PageSize - ObsTot - 1) As Byte
            FWrite.Write(bt2)
            ObsTot += bt2.Length
        End If

    End Sub

    ''' <summary>
    ''' Closes the writer, moves mNbRempli into mNbPage and resets mNbRempli.
    ''' </summary>
    Public Sub RempliFin()
        If Not (FWrite Is Nothing) Then
            FWrite.Close()
        End If

        mNbPage = mNbRempli
        mNbRempli = 0

    End Sub
    ''' <summary>
    ''' On Error Resume Next lets this run when the reader or stream was never opened or is already
    ''' closed.
    ''' </summary>
    Public Sub CloseFS()
        On Error Resume Next
        FRead.Close()
        mNbRecup = 0
        If Not (Fs Is Nothing) Then
            Fs.Close()
        End If
    End Sub
    Public Sub CloseFSOUT()
        On Error Resume Next
        FWrite.Close()
        mNbRecup = 0
        If Not (FsOUT Is Nothing) Then
            FsOUT.Close()
        End If
    End Sub

#Region "Recherche dans l'index"
    ''' <summary>
    ''' Each search method delegates to the tree and returns its MyRowIDArray result unchanged.
    ''' </summary>
    Public Function SearchEgal(ByVal IV As IIndexValue) As MyRowIDArray
        Return Tree.SearchEgal(IV)
    End Function
    Public Function SearchInferieurOuEgal(ByVal IV As IIndexValue) As MyRowIDArray
        Return Tree.SearchInferieurOuEgal(IV)
    End Function
    Public Function SearchInferieurStrict(ByVal IV As IIndexValue) As MyRowIDArray
        Return Tree.SearchInferieurStrict(IV)
    End Function
    Public Function SearchSuperieurStrict(ByVal IV As IIndexValue) As MyRowIDArray
        Return Tree.SearchSuperieurStrict(IV)
    End Function
    Public Function SearchSuperieurOuEgal(ByVal IV As IIndexValue) As MyRowIDArray
        Return Tree.SearchSuperieurOuEgal(IV)
    End Function
    Public Function SearchBetween(ByVal IVMin As IIndexValue, _
                                ByVal IVMax As IIndexValue) As MyRowIDArray
        Return Tree.SearchBetween(IVMin, IVMax)
    End Function
    Public Function SearchBetweenStrict(ByVal IVMin As IIndexValue, _
                                        ByVal IVMax As IIndexValue) As MyRowIDArray
        Return Tree.SearchBetweenStrict(IVMin, IVMax)
    End Function
    Public Function SearchBetweenStrictEgal(ByVal IVMin As IIndexValue, _
                                            ByVal IVMax As IIndexValue) As MyRowIDArray
        Return Tree.SearchBetweenStrictEgal(IVMin, IVMax)
    End Function
    Public Function SearchBetweenEgalStrict(ByVal IVMin As IIndexValue, _
                                            ByVal IVMax As IIndexValue) As MyRowIDArray
        Return Tree.SearchBetweenEgalStrict(IVMin, IVMax)
    End Function
    ''' <summary>
    ''' Insert and Delete change only the in-memory tree; the file is rewritten in full only when
    ''' Save is True.
    ''' </summary>
    Public Sub Insert(ByVal RowID As Integer, ByVal IV As IIndexValue, ByVal Save As Boolean)
        Tree.Insert(IV, False)
        If Save Then
            Me.Save()
        End If
    End Sub
    Public Sub Delete(ByVal IV As IIndexValue, ByVal Save As Boolean)
        Tree.Delete(IV)
        If Save Then
            Me.Save()
        End If
    End Sub
#End Region
End Class
End Namespace
