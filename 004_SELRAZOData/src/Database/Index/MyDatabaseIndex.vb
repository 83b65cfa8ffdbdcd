' Keeps a table index as a B+ tree stored in a paged binary file: a header with encoding, header
' length, save date, page size, root page, page IDs and key variable descriptors, followed by
' fixed-size pages of slots. The index is built by reading every table row, sorting the key values
' with MyIndexValueComparer and appending them to MyBPlusTree; Save then writes header and pages
' to a temporary file and copies it over the index file. OuvreFichier and CalculN read the header
' back to restore LongueurLigne, mNbObsPage, RacineID and the HashPageID map. Pages are rebuilt
' from disk by GetBPlusTreePage, which goes through RecupPageID and PlacePage. Searches, inserts
' and deletes turn column strings into MyIndexValue objects and delegate to the tree, and the
' syntax methods rebuild the statement that creates or drops the index.
Imports System.IO
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Data.Database.Index

Namespace Database.Index
''' <summary>
''' Cette classe travaille sur des fichiers d'index, créés avec une extension .idx sous le chemin du fichier mdb ou dans le répertoire TEMP si le chemin est non défini.
''' </summary>
''' <remarks></remarks>
Public Class MyDatabaseIndex
    Implements IDatabaseObject
    ''' <summary>
    ''' Owning database; when Nothing, the build methods read rows and variables from mTa instead
    ''' and FichierINDEX falls back to a name from RenvoiFichier.
    ''' </summary>
    Dim oDB As MyDatabase
    Public mTa As MyTable
    Dim mID As Integer
    Dim mTableID As Integer
    Dim mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet
    Dim mKeyName As String
    ''' <summary>
    ''' 1-based column numbers of the table; they are turned into 0-based lookups with "- 1" when
    ''' variables are cloned or rows compared.
    ''' </summary>
    Dim mColumnIDs As ArrayList
    Dim mOrders As MyOrderValueArray
    Public Checked As Boolean = False
    Public Tree As MyBPlusTree
    ''' <summary>
    ''' Starting page size in bytes; SetLongueurLigne adjusts it in 1024-byte steps and
    ''' GetVariablesFromHeader replaces it with the value stored in the file.
    ''' </summary>
    Dim PageSize As Integer = 8192
    Dim Fs As FileStream
    Dim FsOUT As FileStream
    Dim mS As Stream
    Dim FRead As BinaryReader
    Dim FWrite As BinaryWriter
    ''' <summary>
    ''' OLE Automation date written by SetHeader at each save and read back from the header.
    ''' </summary>
    Dim mDateFic As Double
    ''' <summary>
    ''' Maps each page ID to its 1-based position in the file, in the order the IDs appear in the
    ''' header; RecupPageID uses it to find a page, and Save enumerates it to write header and pages
    ''' in matching order.
    ''' </summary>
    Friend HashPageID As New Hashtable
    ''' <summary>
    ''' Root page ID read from the header; stays -1 until a file has been parsed.
    ''' </summary>
    Dim RacineID As Integer = -1
    ''' <summary>
    ''' Last page read by PlacePage; RecupPage hands out this array.
    ''' </summary>
    Dim Buffer() As Byte
    ''' <summary>
    ''' Number of keys a page holds, derived from PageSize and LongueurLigne.
    ''' </summary>
    Dim mNbObsPage As Integer
    Public mNbPage As Integer
    Public LongueurHeader As Integer
    Public LongueurLigne As Integer
    ''' <summary>
    ''' Count of pages read so far through FRead; 0 means the reader is closed and the next
    ''' PlacePage must reopen the file and skip the header.
    ''' </summary>
    Dim mNbRecup As Integer
    Dim mNbRempli As Integer
    Public mVariables As New MyVariables
    ''' <summary>
    ''' Encoding used to decode header strings and key values; CalculN replaces it with the encoding
    ''' named in the file, and the build methods take it from the database or table.
    ''' </summary>
    Public EncodeIN As System.Text.Encoding = System.Text.Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    Public EncodeOUT As System.Text.Encoding = System.Text.Encoding.GetEncoding(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)

    Private mComparer As MyIndexValueComparer
    ''' <summary>
    ''' When False, an extra Int64 variable named _N_ is appended to mVariables, so stored keys
    ''' carry one more value than there are key columns.
    ''' </summary>
    Public IsUnique As Boolean = True
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Clones the table variables of each listed column, appends _N_ for non-unique indexes, sizes
    ''' rows and pages, then opens the index file if it exists.
    ''' </summary>
    Public Sub New(ByVal Parent As MyDatabase, ByVal KeyName As String, ByVal ID As Integer, ByVal Table_ID As Integer, ByVal ColumnIDs As ArrayList, ByVal TOrder As MyOrderValueArray, ByVal IsUnique As Boolean)
        Me.oDB = Parent
        mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.Index
        mID = ID
        mTableID = Table_ID
        mKeyName = KeyName
        mTableID = Table_ID
        mColumnIDs = ColumnIDs
        mOrders = TOrder

        ' With an empty column list the constructor stops here, leaving mComparer and Tree unset
        ' and no file opened.
        If Me.ColumnIDs.Count = 0 Then Exit Sub
        Me.IsUnique = IsUnique
        Me.mVariables.Clear()
        Dim Table As MyDatabaseTable = oDB.Item(Table_ID)
        If Not Table Is Nothing Then
            Dim iColumn As Integer
            For iColumn = 0 To mColumnIDs.Count - 1
                Dim V As MyVariable
                ' Column IDs are 1-based while the table's variable list is 0-based; a column with
                ' no variable is skipped, so mVariables can be shorter than mColumnIDs.
                V = Table.Table.mVariables.Item(mColumnIDs.Item(iColumn) - 1)
                If Not V Is Nothing Then
                    mVariables.Add(V.Clone)
                End If
            Next
            If Not Me.IsUnique Then
                mVariables.Add("_N_", MyVariable.TypeDeVariable.Int64, "0", "")
            End If
        End If
        ' Must follow the variable list, because row length and page capacity depend on each
        ' variable's type and Longueur.
        SetLongueurLigne()
        mComparer = New MyIndexValueComparer
        mComparer.IsUnique = Me.IsUnique

        mNbRecup = 0
        OuvreFichier()
    End Sub
    ''' <summary>
    ''' Creates an index on TableID with a fresh ID and key name from oDB.Indexs, sharing this
    ''' index's columns, orders, uniqueness and key variables. With Reconstruit it rebuilds from the
    ''' table rows; otherwise this index file is copied byte for byte to the new name and opened, so
    ''' the copied entries keep the same row numbers.
    ''' </summary>
    Friend Function GetCopy(ByVal TableID As Integer, ByVal Reconstruit As Boolean) As MyDatabaseIndex

        Dim R As New MyDatabaseIndex
        R.oDB = Me.oDB
        R.ID_OBJECT = oDB.Indexs.GetFreeID
        R.mTableID = TableID
        R.mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.Index
        R.mColumnIDs = CType(Me.mColumnIDs.Clone, System.Collections.ArrayList)
        R.mOrders = Me.mOrders.Clone
        R.IsUnique = Me.IsUnique

        R.mVariables = CType(Me.mVariables.Clone, MyVariables)


        R.mComparer = New MyIndexValueComparer
        R.mComparer.IsUnique = Me.IsUnique
        ' KeyName must be set before FichierINDEX is read below, because the file name is built
        ' from it.
        R.KeyName = oDB.Indexs.GetFreeKeyName(oDB.Item(TableID).TableName)

        If Reconstruit Then
            R.ConstruitIndex(False)
        Else
            File.Copy(FichierINDEX, R.FichierINDEX, True)
            R.OuvreFichier()
        End If

        Return R

    End Function
    ''' <summary>
    ''' Same as the other overload, except that ColumnsID is stored as passed rather than cloned,
    ''' while variables, orders and uniqueness still come from this index.
    ''' </summary>
    Friend Function GetCopy(ByVal TableID As Integer, ByVal ColumnsID As ArrayList, ByVal Reconstruit As Boolean) As MyDatabaseIndex

        Dim R As New MyDatabaseIndex
        R.oDB = Me.oDB
        R.ID_OBJECT = oDB.Indexs.GetFreeID
        R.mTableID = TableID
        R.mTypeDBObjet = IDatabaseObject.TypeDatabaseObjet.Index
        R.mColumnIDs = ColumnsID
        R.mOrders = Me.mOrders.Clone
        R.IsUnique = Me.IsUnique

        R.mVariables = CType(Me.mVariables.Clone, MyVariables)


        R.mComparer = New MyIndexValueComparer
        R.mComparer.IsUnique = Me.IsUnique
        R.KeyName = oDB.Indexs.GetFreeKeyName(oDB.Item(TableID).TableName)

        If Reconstruit Then
            R.ConstruitIndex(False)

        Else
            File.Copy(FichierINDEX, R.FichierINDEX, True)
            R.OuvreFichier()
        End If

        Return R

    End Function
    ''' <summary>
    ''' Rebuilds the whole index from the table: optionally re-derives the key variables, drops the
    ''' page map, recomputes row and page sizes, starts an empty tree and lets CreeTableauKey fill
    ''' and save it.
    ''' </summary>
    Public Sub ConstruitIndex(ByVal IsSetVariables As Boolean)
        Dim V As MyVariables
        If IsSetVariables Then
            Me.mVariables.Clear()


            ' Without a database the variables come from mTa; if the database has no table with
            ' TABLE_ID, V stays Nothing and mVariables is left empty.
            If oDB Is Nothing Then
                V = mTa.mVariables
            Else
                Dim Table As MyDatabaseTable = oDB.Item(TABLE_ID)
                If Not Table Is Nothing Then
                    V = Table.Table.mVariables
                End If
            End If
            If Not V Is Nothing Then
                Dim iColumn As Integer
                For iColumn = 0 To mColumnIDs.Count - 1
                    Dim VC As MyVariable
                    VC = V.Item(mColumnIDs.Item(iColumn) - 1)
                    If Not VC Is Nothing Then
                        Me.mVariables.Add(VC.Clone)
                    End If
                Next
                If Not Me.IsUnique Then
                    Me.mVariables.Add("_N_", MyVariable.TypeDeVariable.Int64, "0", "")
                End If
            End If
        End If

        ' Clearing HashPageID means SetPages no longer lists the old file's page IDs.
        Me.HashPageID.Clear()
        SetLongueurLigne()
        mComparer = New MyIndexValueComparer
        mComparer.IsUnique = Me.IsUnique
        Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)

        CreeTableauKey()

    End Sub
    ''' <summary>
    ''' Créer l'arbre binaire associé à l index. Sauve le fichier résultat.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CreeTableauKey()
        Dim TA As MyTable
        If Not Me.oDB Is Nothing Or Not Me.mTa Is Nothing Then
            If Not Me.oDB Is Nothing Then
                Dim Table As MyDatabaseTable = oDB.Item(mTableID)
                If Not Table Is Nothing Then
                    TA = Table.Table
                End If
                ' Encodings follow the source: the database encoding, or the table's input
                ' encoding used for both reading and writing.
                Me.EncodeIN = oDB.Encoding
                Me.EncodeOUT = oDB.Encoding
            Else
                TA = Me.mTa
                Me.EncodeIN = Me.mTa.EncodeIN
                Me.EncodeOUT = Me.mTa.EncodeIN
            End If

            If Not TA Is Nothing AndAlso Me.mColumnIDs.Count > 0 Then
                Dim TV As MyIndexValues = New MyIndexValues
                TV.IsUnique = Me.IsUnique
                Dim NbLigne As Integer = TA.N
                Dim i As Integer
                Dim ST() As String
                ' Rows are numbered from 1 to TA.N; TV.Add receives the row number, the full row
                ' text and the column list for each one.
                For i = 1 To NbLigne
                    ST = TA.RecupLigneTexte(i)
                    TV.Add(i, ST, Me.mColumnIDs, mVariables, mOrders, False, Me.IsUnique)
                Next
                TA.CloseTable()
                ' Entries are sorted with the same comparer the tree uses and then appended in
                ' that order with AddValeur; Save writes the result and, with a database, the
                ' index system file is saved as well.
                TV.Sort(mComparer)
                Me.Checked = True
                For i = 0 To TV.Count - 1
                    Tree.AddValeur(CType(TV.Item(i), MyIndexValue), True)
                Next
                Save()
                If Not Me.oDB Is Nothing Then
                    oDB.Indexs.SaveSystemFile()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same derivation as the constructor and ConstruitIndex(True): one clone per existing column
    ''' variable, plus _N_ when the index is not unique.
    ''' </summary>
    Private Sub SetVariables()
        Me.mVariables.Clear()
        Dim V As MyVariables
        If oDB Is Nothing Then
            V = mTa.mVariables
        Else
            Dim Table As MyDatabaseTable = oDB.Item(TABLE_ID)
            If Not Table Is Nothing Then
                V = Table.Table.mVariables
            End If
        End If
        If Not V Is Nothing Then
            Dim iColumn As Integer
            For iColumn = 0 To mColumnIDs.Count - 1
                Dim VC As MyVariable
                VC = V.Item(mColumnIDs.Item(iColumn) - 1)
                If Not VC Is Nothing Then
                    Me.mVariables.Add(VC.Clone)
                End If
            Next
            If Not Me.IsUnique Then
                Me.mVariables.Add("_N_", MyVariable.TypeDeVariable.Int64, "0", "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks only the first key column, comparing raw cell text. A value equal to the preceding
    ''' row's stops the scan and returns Nothing, which converts to False; otherwise the list is
    ''' sorted and compared pairwise, e.g. a, b, a passes the scan, sorts to a, a, b and gives
    ''' False. With no reachable table the list is empty and the result is True.
    ''' </summary>
    Public Function IsUniqueKeySingleColumn(ByVal IsSetVariables As Boolean) As Boolean
        If IsSetVariables Then
            SetVariables()
        End If
        Dim L As New List(Of String)
        Dim TA As MyTable
        If Not Me.oDB Is Nothing Or Not Me.mTa Is Nothing Then
            If Not Me.oDB Is Nothing Then
                Dim Table As MyDatabaseTable = oDB.Item(mTableID)
                If Not Table Is Nothing Then
                    TA = Table.Table
                End If
                Me.EncodeIN = oDB.Encoding
                Me.EncodeOUT = oDB.Encoding
            Else
                TA = Me.mTa
                Me.EncodeIN = Me.mTa.EncodeIN
                Me.EncodeOUT = Me.mTa.EncodeIN
            End If


            If Not TA Is Nothing Then
                If Me.mColumnIDs.Count > 0 Then
                    Dim NbLigne As Integer = TA.N
                    Dim i As Integer
                    Dim StRes As String
                    For i = 1 To NbLigne
                        StRes = TA.Cell(i, CInt(mColumnIDs(0)))
                        If L.Count > 0 AndAlso StRes = L(L.Count - 1) Then
                            TA.CloseTable()
                            Return Nothing
                        End If
                        L.Add(StRes)

                    Next
                End If
                TA.CloseTable()
            End If
        End If
        L.Sort()
        Dim j As Integer
        For j = 1 To L.Count - 1
            If L(j - 1) = L(j) Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' Compares all key values with CompareUnique. A first pass over at most 101 entries in row
    ''' order catches duplicates that sit next to each other without sorting; only then is the full
    ''' list sorted and scanned. With zero or one value both loops are empty and the result is True.
    ''' </summary>
    Public Function IsUniqueKey(ByVal IsSetVariables As Boolean) As Boolean
        If IsSetVariables Then
            SetVariables()
        End If
        ' The comparer is recreated so its IsUnique flag matches the current setting.
        mComparer = New MyIndexValueComparer
        mComparer.IsUnique = Me.IsUnique
        Dim L As MyIndexValues = GetAllValues()
        Dim i As Integer
        For i = 1 To Math.Min(L.Count - 1, 100)
            If mComparer.CompareUnique(L.Item(i - 1), L.Item(i)) = 0 Then Return False
        Next
        L.Sort(mComparer)
        For i = 1 To L.Count - 1
            If mComparer.CompareUnique(L.Item(i - 1), L.Item(i)) = 0 Then Return False
        Next
        Return True
    End Function
    ''' <summary>
    ''' One MyIndexValue per table row, in row order and unsorted, built with the same arguments as
    ''' CreeTableauKey; an unreachable table or an empty column list gives an empty collection.
    ''' </summary>
    Public Function GetAllValues() As MyIndexValues
        Dim R As New MyIndexValues
        Dim TA As MyTable
        If Not Me.oDB Is Nothing Or Not Me.mTa Is Nothing Then
            If Not Me.oDB Is Nothing Then
                Dim Table As MyDatabaseTable = oDB.Item(mTableID)
                If Not Table Is Nothing Then
                    TA = Table.Table
                End If
                Me.EncodeIN = oDB.Encoding
                Me.EncodeOUT = oDB.Encoding
            Else
                TA = Me.mTa
                Me.EncodeIN = Me.mTa.EncodeIN
                Me.EncodeOUT = Me.mTa.EncodeIN
            End If


            If Not TA Is Nothing Then
                If Me.mColumnIDs.Count > 0 Then
                    R.IsUnique = Me.IsUnique
                    Dim NbLigne As Integer = TA.N
                    Dim i As Integer
                    Dim ST() As String
                    For i = 1 To NbLigne
                        ST = TA.RecupLigneTexte(i)
                        R.Add(i, ST, Me.mColumnIDs, mVariables, mOrders, False, Me.IsUnique)
                    Next
                End If
                TA.CloseTable()
            End If
        End If
        Return R


    End Function
    ''' <summary>
    ''' Raw cell text of the first key column for every row, in row order.
    ''' </summary>
    Public Function GetAllValuesSingle() As List(Of String)
        Dim R As New List(Of String)
        Dim TA As MyTable
        If Not Me.oDB Is Nothing Or Not Me.mTa Is Nothing Then
            If Not Me.oDB Is Nothing Then
                Dim Table As MyDatabaseTable = oDB.Item(mTableID)
                If Not Table Is Nothing Then
                    TA = Table.Table
                End If
                Me.EncodeIN = oDB.Encoding
                Me.EncodeOUT = oDB.Encoding
            Else
                TA = Me.mTa
                Me.EncodeIN = Me.mTa.EncodeIN
                Me.EncodeOUT = Me.mTa.EncodeIN
            End If


            If Not TA Is Nothing Then
                If Me.mColumnIDs.Count > 0 Then

                    Dim NbLigne As Integer = TA.N
                    Dim i As Integer
                    Dim ST As String
                    For i = 1 To NbLigne
                        ST = TA.Cell(i, CInt(mColumnIDs(0)))
                        R.Add(ST)
                    Next
                End If
                TA.CloseTable()
            End If
        End If
        Return R


    End Function
    ''' <summary>
    ''' With a database path the file is that path, a separator, KeyName and .idx; a database
    ''' without a path uses KeyName itself as the file name, which is what FichierSansDatabase sets;
    ''' without a database the name comes from RenvoiFichier built on KeyName.
    ''' </summary>
    Public ReadOnly Property FichierINDEX() As String
        Get
            If Not Me.oDB Is Nothing Then
                If Not Me.oDB.Path Is Nothing Then
                    Return Me.oDB.Path & Path.DirectorySeparatorChar & mKeyName & ".idx"

                Else
                    Return KeyName

                End If
            Else
                Return RenvoiFichier("TEMP._Index" & KeyName & ".tmp", ".selrazo", False)
            End If
        End Get
    End Property
    Public ReadOnly Property TABLE_ID() As Integer
        Get
            Return Me.mTableID
        End Get
    End Property
    Public Property FichierSansDatabase() As String
        Get
            Return KeyName

        End Get
        Set(ByVal value As String)
            KeyName = value
        End Set
    End Property
    Public Property KeyName() As String
        Get
            Return mKeyName
        End Get
        Set(ByVal value As String)
            mKeyName = value
        End Set
    End Property
    Public Property ColumnIDs() As ArrayList
        Get
            Return mColumnIDs
        End Get
        Set(ByVal value As ArrayList)
            mColumnIDs = value
        End Set
    End Property
    Public Property Orders() As MyOrderValueArray
        Get
            Return mOrders
        End Get
        Set(ByVal value As MyOrderValueArray)
            mOrders = value
        End Set
    End Property
    Public ReadOnly Property DataBase() As MyDatabase
        Get
            Return Me.oDB
        End Get
    End Property
    ''' <summary>
    ''' If the header reports pages the tree starts from RacineID, otherwise it starts empty. A
    ''' missing file or any failure while reading falls back to an empty tree; CreerFichier only
    ''' resets a counter, so the file on disk is not touched.
    ''' </summary>
    Public Sub OuvreFichier()

        If File.Exists(FichierINDEX) = True Then
            Try


                CalculN()
                If mNbPage > 0 Then
                    Tree = New MyBPlusTree(Me, RacineID, mNbObsPage, mComparer)

                Else
                    Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)

                End If
                Checked = True
            Catch ex As Exception

                CreerFichier()
                Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)
            End Try
        Else
            CreerFichier()
            Tree = New MyBPlusTree(Me, mNbObsPage, mComparer)
        End If

    End Sub
    Public Sub CreerFichier()
        mNbRempli = 0

    End Sub
    ''' <summary>
    ''' Opens the file three times: first as ISO-8859-1 to read the 4-byte marker and, when present,
    ''' the next 4 bytes naming the encoding; then with that encoding to parse the header; then only
    ''' to measure its length.
    ''' </summary>
    Public Sub CalculN()
        Dim B(0) As Byte

        SetStream()
        SetStreamReader(System.Text.Encoding.GetEncoding("iso-8859-1"))
        Dim Bte() As Byte = FRead.ReadBytes(4)

        If MyEncoding.IsEncodedFile(Bte) Then
            Bte = FRead.ReadBytes(4)

            EncodeIN = MyEncoding.GetEncodingFromBytes(Bte)
        Else
            EncodeIN = System.Text.Encoding.GetEncoding("iso-8859-1")
        End If

        FRead.Close()
        Fs.Close()
        SetStream()
        SetStreamReader(EncodeIN)

        GetVariablesFromHeader()

        FRead.Close()
        Fs.Close()

        SetStream()
        ' The page count read from the header is replaced by one derived from file size, e.g. a
        ' 300-byte header plus three 9216-byte pages gives (27948 - 300) / 9216 = 3; the Double
        ' quotient is rounded on assignment.
        Me.mNbPage = (Fs.Length - LongueurHeader) / PageSize
        ' Same capacity formula as SetLongueurLigne, now using the PageSize and LongueurLigne read
        ' from the header.
        mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5)
        Fs.Close()
        mNbRecup = 0
    End Sub

    Private Sub SetStream()
        Fs = New FileStream(FichierINDEX, FileMode.Open, FileAccess.Read)

    End Sub

    Private Sub SetStream(ByVal FMode As FileMode)
        Fs = New FileStream(FichierINDEX, FMode)

    End Sub
    ''' <summary>
    ''' Opens the index for reading while other handles may still read or write it; PlacePage uses
    ''' this form.
    ''' </summary>
    Private Sub SetStream(ByVal FAccess As FileAccess, ByVal FShare As FileShare)
        Fs = New FileStream(FichierINDEX, FileMode.Open, FAccess, FShare)

    End Sub
    Private Sub SetStreamReader(ByVal Enc As System.Text.Encoding)
        FRead = New BinaryReader(Fs, Enc)
    End Sub
    ''' <summary>
    ''' Resetting mNbRecup to 0 makes the next PlacePage reopen the file and skip the header again.
    ''' </summary>
    Public Sub CloseTableIndex()
        FRead.Close()
        Fs.Close()
        mNbRecup = 0
    End Sub
    ''' <summary>
    ''' Predicts the size SetHeader writes: 32 fixed bytes (4 marker, 4 code page, 4 header length,
    ''' 8 date, 4 page size, 4 root ID, 4 page count), 4 per page ID, 2 for the variable count, 4
    ''' per variable position, and 9 per variable for four Int16 lengths plus a flag byte.
    ''' </summary>
    Public Function GetHeaderLength() As Integer
        mNbPage = HashPageID.Count
        Dim L As Integer = 32 + 4 * mNbPage + 2 + mVariables.Count * 4 + mVariables.Count * 9
        Dim i As Integer
        For i = 0 To mVariables.Count - 1
            Dim V As MyVariable = mVariables.Item(i)
            ' Each variable's Position is set to its descriptor's offset in the header; SetHeader
            ' writes these before replacing Position with the row offset.
            V.Position = L
            ' Each string counts its bytes plus the one-byte length prefix BinaryWriter writes
            ' before strings under 128 bytes. Example with a single-byte encoding, no pages and
            ' one variable named ID with format N and label Id: 32 + 2 + 4 + 9 = 47, then 3 + 2 +
            ' 2 + 3 + 1 = 11, total 58.
            L += EncodeOUT.GetByteCount(V.Nom) + 1
            L += 2
            L += EncodeOUT.GetByteCount(V.mFormat) + 1
            L += EncodeOUT.GetByteCount(V.Label) + 1

            L += 1
        Next

        Return L
    End Function
    ''' <summary>
    ''' Reopens the file from the start and returns its first LongueurHeader bytes; the earlier
    ''' reader is closed quietly because it may be unset or already closed.
    ''' </summary>
    Public Function GetHeader() As Byte()
        Try
            FRead.Close()
        Catch ex As Exception
        End Try

        SetStream(FileMode.Open)
        SetStreamReader(EncodeIN)
        Dim Header() As Byte = FRead.ReadBytes(LongueurHeader)
        CloseFS()
        Return Header

    End Function
    ''' <summary>
    ''' Parses the header from the current FRead position, setting EncodeIN, LongueurHeader,
    ''' mDateFic, PageSize, RacineID and mNbPage and mapping each page ID to its 1-based position,
    ''' then hands the variable block to the byte-array overload.
    ''' </summary>
    Public Function GetVariablesFromHeader() As MyVariables
        Dim B() As Byte
        Dim V() As Byte = FRead.ReadBytes(4)
        Me.HashPageID.Clear()
        ' Marked layout: marker, encoding code, header length, date, page size, root ID, page
        ' count and page IDs, followed by the variable block.
        If MyEncoding.IsEncodedFile(V) Then
            V = FRead.ReadBytes(4)

            EncodeIN = MyEncoding.GetEncodingFromBytes(V)
            V = FRead.ReadBytes(4)

            LongueurHeader = BitConverter.ToInt32(V, 0)
            V = FRead.ReadBytes(8)

            mDateFic = BitConverter.ToDouble(V, 0)
            V = FRead.ReadBytes(4)

            PageSize = BitConverter.ToInt32(V, 0)
            V = FRead.ReadBytes(4)

            RacineID = BitConverter.ToInt32(V, 0)
            V = FRead.ReadBytes(4)

            mNbPage = BitConverter.ToInt32(V, 0)
            Dim i As Integer
            For i = 1 To mNbPage
                V = FRead.ReadBytes(4)
                Dim R As Integer = BitConverter.ToInt32(V, 0)
                HashPageID.Add(R, i)
            Next

            B = FRead.ReadBytes(LongueurHeader - 11)

        Else

            ' Unmarked layout: the first 4 bytes already hold the header length, and the page
            ' count with its IDs comes after the variable block instead of before it.
            EncodeIN = MyEncoding.GetEncodingFromCodePage(0)
            LongueurHeader = BitConverter.ToInt32(V, 0)

            V = FRead.ReadBytes(8)

            mDateFic = BitConverter.ToDouble(V, 0)
            V = FRead.ReadBytes(4)

            PageSize = BitConverter.ToInt32(V, 0)
            V = FRead.ReadBytes(4)

            RacineID = BitConverter.ToInt32(V, 0)
            B = FRead.ReadBytes(LongueurHeader - 3)

            V = FRead.ReadBytes(4)

            mNbPage = BitConverter.ToInt32(V, 0)

            Dim i As Integer

            For i = 1 To mNbPage
                V = FRead.ReadBytes(4)
                Dim R As Integer = BitConverter.ToInt32(V, 0)
                HashPageID.Add(R, i)

            Next i

        End If


        Return GetVariablesFromHeader(B)
    End Function

    ''' <summary>
    ''' Decodes the variable block: an Int16 count, one Int32 position per variable, then per
    ''' variable four Int16 lengths (name, Longueur field size, format, label) and a flag byte,
    ''' followed by the name, Longueur, format, label and type byte. It also rebuilds LongueurLigne
    ''' from the decoded types.
    ''' </summary>
    Public Function GetVariablesFromHeader(ByVal B() As Byte) As MyVariables
        Dim Début As Integer = 0

        Dim NbVariables As Short = BitConverter.ToInt16(B, Début)
        Début += 2
        mVariables.Clear()

        Dim T(NbVariables - 1) As Integer

        For i As Short = 0 To NbVariables - 1
            T(i) = BitConverter.ToInt32(B, Début)
            Début += 4
        Next
        Dim POs As Integer = 0

        For i = 0 To T.Length - 1
            Dim X(4) As Short
            For j = 0 To X.Length - 2
                X(j) = BitConverter.ToInt16(B, Début)
                Début += 2
            Next
            X(4) = B(Début)
            Début += 1
            Dim VAR As New MyVariable

            ' The single-byte skips before the name, after Longueur and after the format step over
            ' the length prefixes that BinaryWriter puts before strings shorter than 128 bytes.
            Début += 1

            VAR.Nom = EncodeIN.GetString(B, Début, X(0))
            Début += X(0)
            VAR.Longueur = BitConverter.ToInt16(B, Début)
            Début += 3
            VAR.mFormat = EncodeIN.GetString(B, Début, X(2))
            Début += X(2) + 1
            VAR.Label = EncodeIN.GetString(B, Début, X(3))
            Début += X(3)
            VAR.mType = B(Début)
            Début += 1
            ' Position here is the variable's byte offset within a stored row, not within the
            ' header.
            VAR.Position = POs
            mVariables.Add(VAR)

            ' C values take NbOc bytes per character plus one, and one more when that exceeds 127
            ' bytes; Boolean takes exactly Longueur; every other type takes Longueur plus one.
            If VAR.mType = MyVariable.TypeDeVariable.C Then
                Dim NbOc As Short = MyEncoding.GetNbOctetEncoding(Me.EncodeIN)
                POs += NbOc * VAR.Longueur + 1
                If NbOc * VAR.Longueur > 127 Then POs += 1
            ElseIf VAR.mType = MyVariable.TypeDeVariable.[Boolean] Then
                POs += VAR.Longueur
            Else
                POs += VAR.Longueur + 1
            End If


        Next
        ' The extra 5 bytes are the slot's flag byte and its Int32 row or child ID.
        LongueurLigne = POs
        LongueurLigne = LongueurLigne + 5


        Return Me.mVariables

    End Function
    ''' <summary>
    ''' Computes LongueurLigne from mVariables with the same rules as the header parser, then picks
    ''' a PageSize that holds between 100 and 200 keys where the 1024-byte steps allow.
    ''' </summary>
    Private Sub SetLongueurLigne()

        Dim L As Integer = 0

        For i = 0 To mVariables.Count - 1
            Dim VAR As MyVariable = mVariables.Item(i)
            If VAR.mType = MyVariable.TypeDeVariable.C Then
                Dim NbOc As Short = MyEncoding.GetNbOctetEncoding(Me.EncodeIN)
                L += NbOc * VAR.Longueur + 1
                If NbOc * VAR.Longueur > 127 Then L += 1
            ElseIf VAR.mType = MyVariable.TypeDeVariable.[Boolean] Then
                L += VAR.Longueur
            Else
                L += VAR.Longueur + 1
            End If

        Next
        LongueurLigne = L
        LongueurLigne = LongueurLigne + 5
        ' A page is a 4-byte parent ID followed by 2n + 1 slots (n child and key pairs plus a last
        ' child), so n is the largest count with 4 + (2n + 1) * LongueurLigne within PageSize;
        ' e.g. LongueurLigne 31 at 8192 bytes gives 8188 / 62 - 0.5 = 131.56, so 131 keys.
        mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5)

        ' Example: LongueurLigne 45 gives 90 keys at 8192 bytes, so the page grows to 9216 and
        ' holds 101.
        While mNbObsPage < 100
            PageSize += 1024
            mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5)
        End While
        ' Example: LongueurLigne 20 gives 204 keys at 8192 bytes, so the page shrinks to 7168 and
        ' holds 178; the 1024 floor stops further shrinking.
        While mNbObsPage > 200 And PageSize > 1024
            PageSize -= 1024
            mNbObsPage = Math.Floor((PageSize - 4) / (2 * LongueurLigne) - 0.5)
        End While
    End Sub

    ''' <summary>
    ''' Rebuilds a tree page from its bytes: the first Int32 is the parent ID, then each
    ''' LongueurLigne-byte slot from offset 4 is read by its flag byte. Flag 255 marks an empty
    ''' slot, 1 a key whose row ID and values become a MyIndexValue, and any other value a child
    ''' pointer kept only when its ID is positive. The root page gets no tree reference; an unknown
    ''' page ID returns Nothing.
    ''' </summary>
    Friend Function GetBPlusTreePage(ByVal PageID As Integer, ByVal IsRacine As Boolean) As MyBPlusTreePage
        If HashPageID.Contains(PageID) Then
            Dim B() As Byte = RecupPageID(PageID)
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer = BitConverter.ToInt32(B, 0)
            Dim Page As MyBPlusTreePage
            If IsRacine Then
                Page = New MyBPlusTreePage(k, Nothing, PageID, mNbObsPage, mComparer)

            Else
                Page = New MyBPlusTreePage(k, Me.Tree, PageID, mNbObsPage, mComparer)

            End If
            i = 0
            j = 0
            While i < B.Length - LongueurLigne - 4
                i = j * LongueurLigne + 4
                Dim EstVide As Boolean = False
                Dim EstMilieu As Boolean = False
                If B(i) = 1 Then
                    EstMilieu = True
                ElseIf B(i) = 255 Then
                    EstVide = True
                End If

                If Not EstVide Then
                    If Not EstMilieu Then
                        Dim u As Integer = BitConverter.ToInt32(B, i + 1)
                        If u > 0 Then
                            Page.filsID.Add(u)
                        End If
                    Else
                        Dim u As Integer = BitConverter.ToInt32(B, i + 1)
                        ' Bt holds LongueurLigne - 5 bytes, the slot minus its flag and ID.
                        Dim Bt(LongueurLigne - 6) As Byte
                        System.Buffer.BlockCopy(B, i + 5, Bt, 0, LongueurLigne - 5)
                        Dim VXTempo1 As MyVariables = CType(Me.mVariables.Clone, MyVariables)

                        ' Values are decoded into a clone so the shared mVariables keep their own
                        ' Valeur; trailing spaces are trimmed and missing values become empty
                        ' strings.
                        VXTempo1.SetValues(Bt, Me.EncodeIN)
                        Dim ST(VXTempo1.Count - 1) As String
                        Dim l As Integer

                        For l = 0 To VXTempo1.Count - 1
                            Dim V As MyVariable = VXTempo1.Item(l)

                            If V.Valeur <> Nothing Then
                                ST(l) = CStr(V.Valeur.TrimEnd)
                            Else
                                ST(l) = ""
                            End If

                        Next

                        Dim V1 As MyIndexValue = New MyIndexValue(u, ST, Me.ColumnIDs, Me.mVariables, Me.mOrders, Me.IsUnique, False)

                        Page.keys.Add(V1)

                    End If
                End If
                j += 1

            End While


            Return Page
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Translates a page ID into its file position through HashPageID before reading.
    ''' </summary>
    Public Function RecupPageID(ByVal PageID As Integer) As Byte()
        If HashPageID.Contains(PageID) Then
            Return RecupPage(CInt(HashPageID.Item(PageID)))
        Else
            Return Nothing
        End If


    End Function

    ''' <summary>
    ''' Returns the array PlacePage last read into Buffer; any read error gives Nothing.
    ''' </summary>
    Public Function RecupPage(ByVal i As Integer) As Byte()

        Try

            PlacePage(i)

            Return Buffer


        Catch ex As Exception

            Return Nothing

        End Try

    End Function

    ''' <summary>
    ''' Asks for the page one past the current mNbRecup counter.
    ''' </summary>
    Public Function RecupPage() As Byte()
        Try
            mNbRecup += 1
            Return RecupPage(mNbRecup)

        Catch ex As Exception
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Leaves page i, counted from 1, in Buffer. When the reader is closed or already past i, it
    ''' reopens the file, skips LongueurHeader bytes, reads page 1 and loops; it then reads forward
    ''' until mNbRecup equals i, e.g. i = 3 from a closed reader reads pages 1, 2 and 3. For i of 1
    ''' or more it ends by closing the reader, which resets mNbRecup to 0.
    ''' </summary>
    Private Function PlacePage(ByVal i As Integer)
        Dim PageTrouv As Boolean = False

        Do
            If i > mNbRecup And mNbRecup > 0 Then
                While i > mNbRecup
                    Buffer = FRead.ReadBytes(PageSize)
                    mNbRecup += 1
                End While

            ElseIf i < mNbRecup Or mNbRecup = 0 Then

                FRead.Close()
                mNbRecup = 0
                SetStream(FileAccess.Read, FileShare.ReadWrite)
                SetStreamReader(EncodeIN)
                FRead.ReadBytes(LongueurHeader)
                Buffer = FRead.ReadBytes(PageSize)
                mNbRecup += 1
                PageTrouv = True
                Continue Do
            End If

            CloseTableIndex()
            Exit Do
        Loop
    End Function

    ''' <summary>
    ''' Header and pages go to a temporary file, which is then copied over the index file and
    ''' reopened. The old file stays readable during SetPages, which needs it for pages not held in
    ''' memory. If the temporary file cannot be created nothing is written, and errors after that
    ''' are passed on to the caller.
    ''' </summary>
    Public Sub Save()
        CloseFS()
        CloseFSOUT()
        Dim FicINDEXTEMP As String = GetFreeFile("TEMP", "_Index", ".tmp")

        Try
            FsOUT = New FileStream(FicINDEXTEMP, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            Exit Sub
        End Try

        Try

            FWrite = New BinaryWriter(FsOUT, EncodeOUT)
            ' The header must come first: SetHeader also fixes each variable's Longueur and
            ' recomputes LongueurLigne, which WritePage relies on.
            SetHeader()
            SetPages()

            ' Closing the writer here flushes the temporary file before it is copied.
            RempliFin()
            CloseFSOUT()
            File.Copy(FicINDEXTEMP, FichierINDEX, True)
            File.Delete(FicINDEXTEMP)

            ' Reopening reparses the new header, so LongueurLigne, mNbPage and HashPageID reflect
            ' the file just written.
            OuvreFichier()

        Catch ex As Exception
            CloseFSOUT()
            File.Delete(FicINDEXTEMP)
            Throw
        End Try

    End Sub
    ''' <summary>
    ''' Writes the marked layout that GetVariablesFromHeader reads back; the length field is
    ''' GetHeaderLength's prediction, so the two must change together.
    ''' </summary>
    Public Sub SetHeader()
        Dim NouvelleLongueurHeader As Integer = GetHeaderLength()
        ' Four 255 bytes precede the code page and form the marker checked when the file is read.
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))
        FWrite.Write(CByte(255))
        FWrite.Write(Selrazo.Config.MyEncoding.GetCodePageFromEncoding(Me.EncodeOUT))
        FWrite.Write(NouvelleLongueurHeader)
        FWrite.Write(Now.ToOADate)
        FWrite.Write(PageSize)
        FWrite.Write(Tree.GetRacineID)
        FWrite.Write(HashPageID.Count)
        ' Page IDs are written in HashPageID's enumeration order, which SetPages repeats over the
        ' same table, so the i-th ID names the i-th page written.
        For Each C As DictionaryEntry In HashPageID
            If Tree.Contains(C.Value) Then
                FWrite.Write(C.Key)
            Else
                FWrite.Write(C.Key)
            End If
        Next
        FWrite.Write(CShort(mVariables.Count))
        For i = 0 To mVariables.Count - 1
            ' These are the header offsets set by GetHeaderLength; the loop below replaces them
            ' with row offsets.
            FWrite.Write(mVariables.Item(i).Position)
        Next
        Dim Position As Integer = 0
        For i = 0 To mVariables.Count - 1
            Dim V As MyVariable = mVariables.Item(i)
            V.Position = Position
            FWrite.Write(CShort(EncodeOUT.GetByteCount(V.Nom)))
            FWrite.Write(CShort(2))
            FWrite.Write(CShort(EncodeOUT.GetByteCount(V.mFormat)))
            FWrite.Write(CShort(EncodeOUT.GetByteCount(V.Label)))
            FWrite.Write(CByte(1))

            FWrite.Write(V.Nom)
            Dim NbOct As Short = MyEncoding.GetNbOctetEncoding(Me.EncodeOUT)

            ' A C variable with Longueur 0 takes the length of its current value; other types get
            ' fixed byte sizes, e.g. Decimal 16, Double and date types 8, Int32 4.
            If V.mType = MyVariable.TypeDeVariable.C Then
                If V.Longueur = 0 Then
                    If V.Valeur <> Nothing Then
                        V.Longueur = V.Valeur.Length
                    Else
                        V.Longueur = 0
                    End If
                End If
                If NbOct * V.Longueur > 127 Then Position += 1
            Else
                Select Case V.mType
                    Case MyVariable.TypeDeVariable.[Decimal]
                        V.Longueur = 16
                    Case MyVariable.TypeDeVariable.SmallDatetime, MyVariable.TypeDeVariable.Datetime, MyVariable.TypeDeVariable.Time, MyVariable.TypeDeVariable.Numeric, MyVariable.TypeDeVariable.[Double]
                        V.Longueur = 8
                    Case MyVariable.TypeDeVariable.[Single]
                        V.Longueur = 4
                    Case MyVariable.TypeDeVariable.[Boolean]
                        V.Longueur = 1
                    Case MyVariable.TypeDeVariable.Int16
                        V.Longueur = 2
                    Case MyVariable.TypeDeVariable.UInt16
                        V.Longueur = 4
                    Case MyVariable.TypeDeVariable.Int32
                        V.Longueur = 4
                    Case MyVariable.TypeDeVariable.UInt32
                        V.Longueur = 8
                    Case MyVariable.TypeDeVariable.Int64
                        V.Longueur = 8
                    Case MyVariable.TypeDeVariable.UInt64
                        V.Longueur = 8
                    Case MyVariable.TypeDeVariable.[Byte]
                        V.Longueur = 1
                    Case MyVariable.TypeDeVariable.[SByte]
                        V.Longueur = 2
                End Select
            End If

            If V.mType = MyVariable.TypeDeVariable.C Then
                Position += NbOct * V.Longueur + 1
            ElseIf V.mType = MyVariable.TypeDeVariable.[Boolean] Then
                Position += V.Longueur
            Else
                Position += V.Longueur + 1
            End If
            FWrite.Write(CType(V.Longueur, Short))
            FWrite.Write(V.mFormat)
            FWrite.Write(V.Label)
            FWrite.Write(CType(V.mType, Byte))

        Next
        ' The extra 5 bytes are the slot's flag byte and Int32 row or child ID, matching the
        ' parser.
        LongueurLigne = Position + 5
    End Sub

    ''' <summary>
    ''' Pages the tree holds in memory are serialised afresh; any other page is copied unchanged
    ''' from the old file through RecupPageID, so each page keeps PageSize bytes.
    ''' </summary>
    Public Sub SetPages()

        For Each C As DictionaryEntry In HashPageID
            If Tree.Contains(C.Key) Then
                Dim Page As MyBPlusTreePage = CType(Tree.Item(C.Key), MyBPlusTreePage)
                WritePage(Page)
            Else
                FWrite.Write(RecupPageID(CInt(C.Key)))
            End If
        Next

    End Sub
    ''' <summary>
    ''' Empty slot: flag 255 followed by LongueurLigne - 1 zero bytes, exactly one slot long.
    ''' </summary>
    Private Sub WriteLigneVide()
        FWrite.Write(CType(255, Byte))
        Dim B(LongueurLigne - 2) As Byte
        FWrite.Write(B)
    End Sub
    ''' <summary>
    ''' Writes the parent ID, then for each of mNbObsPage positions a child slot followed by a key
    ''' slot, then one trailing child slot, and pads with zeros up to PageSize; k counts the bytes
    ''' written. This is the layout GetBPlusTreePage parses.
    ''' </summary>
    Private Sub WritePage(ByVal Page As MyBPlusTreePage)


        FWrite.Write(Page.ParentID)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer = 4
        For i = 0 To mNbObsPage - 1

            ' A position with no child, or whose GetFilsID is -1, becomes an empty slot.
            If i < Page.fils.Count Or i < Page.filsID.Count Then
                j = Page.GetFilsID(i)
                If j > -1 Then
                    ' Child slot: flag 0, the child page ID, then zero fill to the slot length.
                    FWrite.Write(CType(0, Byte))

                    FWrite.Write(j)
                    k += 5
                    Dim Tfill(LongueurLigne - 6) As Byte
                    k += Tfill.Length
                    FWrite.Write(Tfill)

                Else
                    WriteLigneVide()
                    k += LongueurLigne
                End If
            Else
                WriteLigneVide()
                k += LongueurLigne
            End If
            If i < Page.keys.Count Then
                Dim V As MyIndexValue = Page.keys(i)
                If Not V Is Nothing Then
                    FWrite.Write(CType(1, Byte))

                    FWrite.Write(V.Row)
                    k += 5
                    ' Each value is written through the shared variable objects, so WriteValue
                    ' must emit exactly the bytes counted in LongueurLigne - 5, or every later
                    ' slot shifts.
                    For L = 0 To mVariables.Count - 1

                        Dim VCC As MyVariable = mVariables.Item(L)
                        VCC.Valeur = V.T(L)
                        VCC.WriteValue(FWrite, EncodeOUT)
                    Next
                    k += LongueurLigne - 5

                Else
                    WriteLigneVide()
                    k += LongueurLigne
                End If
            Else

                WriteLigneVide()


                k += LongueurLigne
            End If

        Next
        ' The last child pointer, at index mNbObsPage, sits after the final key.
        If mNbObsPage < Page.fils.Count Or mNbObsPage < Page.filsID.Count Then
            Dim jj As Integer = Page.GetFilsID(mNbObsPage)
            If jj > -1 Then
                FWrite.Write(CType(0, Byte))
                FWrite.Write(jj)
                k += 5
                Dim Tfill(LongueurLigne - 6) As Byte
                FWrite.Write(Tfill)
                k += (LongueurLigne - 5)
            Else
                WriteLigneVide()
                k += LongueurLigne
            End If
        Else
            WriteLigneVide()
            k += LongueurLigne
        End If


        ' Zero padding brings the page to exactly PageSize bytes so pages can be located by
        ' position.
        If k < PageSize Then
            Dim B(PageSize - k - 1) As Byte
            FWrite.Write(B)
            k += B.Length
        End If

    End Sub
    ''' <summary>
    ''' Closing the BinaryWriter also closes the temporary file stream beneath it.
    ''' </summary>
    Public Sub RempliFin()
        If Not FWrite Is Nothing Then FWrite.Close()
        mNbPage = mNbRempli
        mNbRempli = 0
    End Sub
    ''' <summary>
    ''' On Error Resume Next lets this run when FRead or Fs was never opened or is already closed.
    ''' </summary>
    Public Sub CloseFS()
        On Error Resume Next
        FRead.Close()
        mNbRecup = 0
        If Not Fs Is Nothing Then Fs.Close()

    End Sub
    ''' <summary>
    ''' Also closes the temporary output stream, then the reader and input stream as CloseFS does.
    ''' </summary>
    Public Sub CloseFSOUT()
        On Error Resume Next
        If Not FsOUT Is Nothing Then FsOUT.Close()
        FRead.Close()
        mNbRecup = 0
        If Not Fs Is Nothing Then Fs.Close()

    End Sub
    Public Function DistinctValues() As MyIndexValueArray
        Return Tree.GetDistinctValues
    End Function
    Public Function SearchEgal(ByVal IV As MyIndexValue) As MyRowIDArray
        Return Tree.SearchEgal(IV)

    End Function
    ''' <summary>
    ''' The string overloads build a MyIndexValue from the key column texts without a row ID and
    ''' pass it to the matching tree search; Brute is forwarded here, while the other overloads pass
    ''' False.
    ''' </summary>
    Public Function SearchEgal(ByVal St() As String, ByVal Brute As Boolean) As MyRowIDArray
        Dim IV As New MyIndexValue(St, Me.ColumnIDs, Me.mVariables, Me.IsUnique, Brute)
        Return SearchEgal(IV)
    End Function
    Public Function SearchInferieurOuEgal(ByVal IV As MyIndexValue) As MyRowIDArray
        Return Tree.SearchInferieurOuEgal(IV)
    End Function
    Public Function SearchInferieurOuEgal(ByVal St() As String) As MyRowIDArray
        Dim IV As New MyIndexValue(St, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchInferieurOuEgal(IV)
    End Function
    Public Function SearchInferieurStrict(ByVal IV As MyIndexValue) As MyRowIDArray
        Return Tree.SearchInferieurStrict(IV)
    End Function
    Public Function SearchInferieurStrict(ByVal St() As String) As MyRowIDArray
        Dim IV As New MyIndexValue(St, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchInferieurStrict(IV)
    End Function
    Public Function SearchSuperieurStrict(ByVal IV As MyIndexValue) As MyRowIDArray
        Return Tree.SearchSuperieurStrict(IV)
    End Function
    Public Function SearchSuperieurStrict(ByVal St() As String) As MyRowIDArray
        Dim IV As New MyIndexValue(St, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchSuperieurStrict(IV)
    End Function
    Public Function SearchSuperieurOuEgal(ByVal IV As MyIndexValue) As MyRowIDArray
        Return Tree.SearchSuperieurOuEgal(IV)

    End Function
    Public Function SearchSuperieurOuEgal(ByVal St() As String) As MyRowIDArray
        Dim IV As New MyIndexValue(St, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchSuperieurOuEgal(IV)

    End Function
    Public Function SearchBetween(ByVal StMin() As String, ByVal StMax() As String) As MyRowIDArray
        Dim IVMin As New MyIndexValue(StMin, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Dim IVMax As New MyIndexValue(StMax, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchBetween(IVMin, IVMax)

    End Function
    Public Function SearchBetween(ByVal IVMin As MyIndexValue, ByVal IVMax As MyIndexValue) As MyRowIDArray
        Return Tree.SearchBetween(IVMin, IVMax)

    End Function
    Public Function SearchBetweenStrict(ByVal StMin() As String, ByVal StMax() As String) As MyRowIDArray
        Dim IVMin As New MyIndexValue(StMin, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Dim IVMax As New MyIndexValue(StMax, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchBetweenStrict(IVMin, IVMax)

    End Function
    Public Function SearchBetweenStrict(ByVal IVMin As MyIndexValue, ByVal IVMax As MyIndexValue) As MyRowIDArray
        Return Tree.SearchBetweenStrict(IVMin, IVMax)

    End Function
    Public Function SearchBetweenStrictEgal(ByVal StMin() As String, ByVal StMax() As String) As MyRowIDArray
        Dim IVMin As New MyIndexValue(StMin, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Dim IVMax As New MyIndexValue(StMax, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchBetweenStrictEgal(IVMin, IVMax)

    End Function
    Public Function SearchBetweenStrictEgal(ByVal IVMin As MyIndexValue, ByVal IVMax As MyIndexValue) As MyRowIDArray
        Return Tree.SearchBetweenStrictEgal(IVMin, IVMax)

    End Function
    Public Function SearchBetweenEgalStrict(ByVal StMin() As String, ByVal StMax() As String) As MyRowIDArray
        Dim IVMin As New MyIndexValue(StMin, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Dim IVMax As New MyIndexValue(StMax, Me.ColumnIDs, Me.mVariables, Me.IsUnique, False)
        Return SearchBetweenEgalStrict(IVMin, IVMax)

    End Function
    Public Function SearchBetweenEgalStrict(ByVal IVMin As MyIndexValue, ByVal IVMax As MyIndexValue) As MyRowIDArray
        Return Tree.SearchBetweenEgalStrict(IVMin, IVMax)

    End Function

    ''' <param name="St"> Valeur du champ des colonnes sélectionnées</param>
    Public Function Insert(ByVal RowID As Integer, ByVal St() As String, ByVal Save As Boolean)


        Dim IV As New MyIndexValue(RowID, St, Me.ColumnIDs, Me.mVariables, Me.mOrders, Me.IsUnique, True)
        Tree.Insert(IV, False)

        If Save Then
            Me.Save()
        End If


    End Function
    ''' <summary>
    ''' The entry is built from key texts only, without a row ID.
    ''' </summary>
    Public Sub Delete(ByVal St() As String, ByVal Save As Boolean)
        Dim IV As New MyIndexValue(St, Me.ColumnIDs, Me.mVariables, Me.IsUnique, True)

        Tree.Delete(IV)

        If Save Then
            Me.Save()
        End If

    End Sub
    ''' <summary>
    ''' Both rows are full-width arrays indexed by column ID - 1; e.g. with ColumnIDs 2 and 5 only
    ''' elements 1 and 4 are compared.
    ''' </summary>
    Public Function IsSameKeyValues(ByVal OldRow() As String, ByVal NewRow() As String) As Boolean
        For i = 0 To Me.mColumnIDs.Count - 1
            If OldRow(mColumnIDs.Item(i) - 1) <> NewRow(mColumnIDs.Item(i) - 1) Then
                Return False
            End If
        Next
        Return True
    End Function
    Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
        Get
            Return mID
        End Get
        Set(ByVal value As Integer)
            mID = value
        End Set
    End Property

    Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
    End Sub

    Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
        Get
            Return mTypeDBObjet
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when the database has no table with this index's table ID.
    ''' </summary>
    Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
        Dim StC As String = ""
        Dim DBTable As MyDatabaseTable = Me.oDB.Item(mTableID)
        If DBTable IsNot Nothing Then
            StC = "Alter Table " & DBTable.TableName & " Drop Index " & Me.KeyName & ";"
        End If
        Return StC
    End Function
    ''' <summary>
    ''' Uses the PrimaryKey form when KeyName equals the table's primary key name, otherwise a
    ''' unique or non-unique index form. For non-unique indexes the last variable, _N_, is left out,
    ''' e.g. variables A, B and _N_ give (A,B). No semicolon is appended here.
    ''' </summary>
    Public Function GetCreateIDXSyntaxe()

        Dim StC As String = ""
        Dim DBTable As MyDatabaseTable = Me.oDB.Item(mTableID)
        If DBTable IsNot Nothing Then
            Dim PK As MyPrimaryKey = DBTable.GetPrimaryKey
            Dim IsPrimaryKeyDeclared As Boolean = False
            If PK IsNot Nothing AndAlso Me.KeyName = PK.KeyName Then
                StC &= "Alter Table " & DBTable.TableName & " Create PrimaryKey " & Me.KeyName & " ("
                IsPrimaryKeyDeclared = True
            End If
            If Me.IsUnique = True And IsPrimaryKeyDeclared = False Then
                StC &= "Alter Table " & DBTable.TableName & " Create Index " & Me.KeyName & " ("
            ElseIf IsPrimaryKeyDeclared = False Then
                StC &= "Alter Table " & DBTable.TableName & " Create Non Unique Index " & Me.KeyName & " ("
            End If
            Dim VS As MyVariables = Me.mVariables

            If Me.IsUnique Then
                For i = 0 To VS.Count - 1
                    Dim V As MyVariable = VS.Item(i)
                    StC &= V.Nom
                    If i < VS.Count - 1 Then
                        StC &= ","
                    End If
                Next
            Else
                For i = 0 To VS.Count - 2
                    Dim V As MyVariable = VS.Item(i)
                    StC &= V.Nom
                    If i < VS.Count - 2 Then
                        StC &= ","
                    End If
                Next
            End If

            StC &= ")"
        End If
        Return StC
    End Function
    ''' <summary>
    ''' Primary keys are delegated to MyPrimaryKey; otherwise an optional drop line precedes an Add
    ''' Index statement listing the key variables, again without _N_ for non-unique indexes.
    ''' </summary>
    Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
        Dim StC As String = ""
        Dim DBTable As MyDatabaseTable = Me.oDB.Item(mTableID)
        If DBTable IsNot Nothing Then
            Dim PK As MyPrimaryKey = DBTable.GetPrimaryKey
            If PK IsNot Nothing AndAlso Me.KeyName = PK.KeyName Then
                Return PK.GetCreateSyntaxe(WithDrop)
            End If
            If WithDrop Then
                StC &= Me.GetDropSyntaxe & vbCrLf
            End If
            If Me.IsUnique Then
                StC &= "Alter Table " & DBTable.TableName & " Add Index " & Me.KeyName & " ("
            Else
                StC &= "Alter Table " & DBTable.TableName & " Add Non Unique Index " & Me.KeyName & " ("
            End If


            Dim VS As MyVariables = Me.mVariables

            If Me.IsUnique Then
                For i = 0 To VS.Count - 1
                    Dim V As MyVariable = VS.Item(i)
                    StC &= V.Nom
                    If i < VS.Count - 1 Then
                        StC &= ","
                    End If
                Next
            Else
                For i = 0 To VS.Count - 2
                    Dim V As MyVariable = VS.Item(i)
                    StC &= V.Nom
                    If i < VS.Count - 2 Then
                        StC &= ","
                    End If
                Next
            End If

            StC &= ");"
        End If
        Return StC
    End Function
End Class
End Namespace
