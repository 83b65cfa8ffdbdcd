' Keeps a catalogue of MyDatabaseTable objects for one folder, keyed by integer table ID and
' backed by nine SelrazoDB system files. When the folder exists, the constructor creates any
' missing system file and then loads everything in a fixed order: first the tables file fills the
' dictionary, then the views, columns, indexes, keys, defaults, checks and queries are built from
' this instance. Adding, importing and deleting tables change the dictionary and, when asked,
' rewrite the tables file through a temporary copy. One database encoding is shared by the tables,
' and tables read or added with another encoding are converted to it. The exception is the first
' table added to an empty ISO-8859-1 catalogue, whose encoding is adopted instead. Messages and
' change notices go up to the parent MyDatabases, and Dump and GetCreateSyntaxe turn the whole
' catalogue into script text.
Option Explicit On
Option Compare Binary

Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Data.Database.Index
Imports System.IO

Namespace Database
	''' <summary>
	''' A catalogue of tables keyed by integer table ID, stored in one folder with nine SelrazoDB
	''' system files.
	''' </summary>
	Public Class MyDatabase
		Inherits DictionaryBase
        Implements IDatabaseObject

		'Propriétés
		Private oParent As MyDatabases 'database systeme
		''' <summary>
		''' Folder that holds the system files and every table file, each named TableName.selrazo;
		''' every file path built below is combined from it.
		''' </summary>
		Private mPath As String
        ''' <summary>
        ''' Encoding shared by the catalogue. Add, OpenDatabaseTables and ChangeEncoding convert
        ''' tables to it when their own encoding differs.
        ''' </summary>
        Private mEncoding As Text.Encoding
        ''' <summary>
        ''' Database ID within the parent MyDatabases; ID_OBJECT reads and writes this same field.
        ''' </summary>
        Public ID As Integer
        Private mDatabaseName As String
        ''' <summary>
        ''' These catalogues stay Nothing until OpenDatabase runs, which happens only when the
        ''' constructor finds the folder or Open succeeds, so members that use them need an opened
        ''' database.
        ''' </summary>
        Private mColumns As MyDatabaseColumns
        Private mPrimaryKeys As MyPrimaryKeys
        Private mForeignKeys As MyForeignKeys
        Private mDefaultValues As MyDefaultValues
        Private mCheckConstraints As MyCheckConstraints
        Private mIndexs As MyDatabaseIndexs
        Private mRequetes As MyDatabaseRequetes
        Private mVues As MyDatabaseVues
        ''' <summary>
        ''' Fixed at Database and only read through TypeDBObjet.
        ''' </summary>
        Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet = IDatabaseObject.TypeDatabaseObjet.Database
        ''' <summary>
        ''' While True, onChange does not forward change notices to the parent; error and warning
        ''' messages are still sent.
        ''' </summary>
        Public LockChange As Boolean = False

        ''' <summary>
        ''' The getter returns Nothing for an unknown ID, and also when the stored value cannot be
        ''' cast, because the exception is swallowed. The setter only replaces an entry whose ID is
        ''' already present and never adds one.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As MyDatabaseTable
            Get
                Try
                    Return CType(Dictionary.Item(Index), MyDatabaseTable)
                Catch
                End Try
                Return Nothing
            End Get
            Set(ByVal Value As MyDatabaseTable)
                If Dictionary.Contains(Index) Then
                    Dictionary.Item(Index) = Value
                End If
            End Set
        End Property
        ''' <summary>
        ''' Lookup by name is a linear scan that compares upper-cased names and returns the first
        ''' match, or Nothing when none matches. Example: "ventes" finds a table named "Ventes".
        ''' </summary>
        Default Public Property Item(ByVal TableName As String) As MyDatabaseTable
            Get
                Dim de As DictionaryEntry
                Dim t As MyDatabaseTable
                For Each de In Me
                    t = CType(de.Value, MyDatabaseTable)
                    If t.TableName.ToUpper = TableName.ToUpper Then Return t
                Next
                Return Nothing
            End Get
            Set(ByVal Value As MyDatabaseTable)
                Dim de As DictionaryEntry
                Dim t As MyDatabaseTable
                For Each de In Me
                    t = CType(de.Value, MyDatabaseTable)
                    ' The value is stored under the key of the first table whose name matches, and
                    ' nothing happens when no name matches. Exit For leaves the loop at once,
                    ' because writing to the hashtable changes it while For Each is still
                    ' enumerating it, and the next step of the enumeration would then throw.
                    If t.TableName.ToUpper = TableName.ToUpper Then
                        Dictionary(de.Key) = Value
                        Exit For
                    End If
                Next
            End Set
        End Property
        Public Property Columns() As MyDatabaseColumns
            Get
                Return mColumns
            End Get
            Set(ByVal Value As MyDatabaseColumns)
                mColumns = Value
            End Set
        End Property
        Public Property PrimaryKeys() As MyPrimaryKeys
            Get
                Return mPrimaryKeys
            End Get
            Set(ByVal Value As MyPrimaryKeys)
                mPrimaryKeys = Value
            End Set
        End Property
        Public Property ForeignKeys() As MyForeignKeys
            Get
                Return mForeignKeys
            End Get
            Set(ByVal Value As MyForeignKeys)
                mForeignKeys = Value
            End Set
        End Property
        Public Property DefaultValues() As MyDefaultValues
            Get
                Return mDefaultValues
            End Get
            Set(ByVal Value As MyDefaultValues)
                mDefaultValues = Value
            End Set
        End Property
        Public Property CheckConstraints() As MyCheckConstraints
            Get
                Return mCheckConstraints
            End Get
            Set(ByVal Value As MyCheckConstraints)
                mCheckConstraints = Value
            End Set
        End Property
        Public Property Indexs() As MyDatabaseIndexs
            Get
                Return mIndexs
            End Get
            Set(ByVal Value As MyDatabaseIndexs)
                mIndexs = Value
            End Set
        End Property
        Public Property Requetes() As MyDatabaseRequetes
            Get
                Return mRequetes
            End Get
            Set(ByVal Value As MyDatabaseRequetes)
                mRequetes = Value
            End Set
        End Property
        Public Property Vues() As MyDatabaseVues
            Get
                Return mVues
            End Get
            Set(ByVal Value As MyDatabaseVues)
                mVues = Value
            End Set
        End Property

        Public Property Path() As String
            Get
                Return mPath
            End Get
            Set(ByVal Value As String)
                mPath = Value
            End Set
        End Property
        Public Property DatabaseName ()As String
            Get
                Return mDatabaseName
            End Get
            Set(ByVal Value as String)
                mDatabaseName = Value
            End Set
        End Property
        Public Property Encoding() As Text.Encoding
            Get
                Return mEncoding
            End Get
            Set(ByVal Value As Text.Encoding)
                mEncoding = Value
            End Set
        End Property
        Public ReadOnly Property FichierTABLES() As String
            Get
                ' Full path of the system file that lists table IDs and names; OpenDatabaseTables
                ' reads it and SaveSystemFileTABLES replaces it.
                Return IO.Path.Combine(mPath, "SelrazoDB.Tables.selrazo")
            End Get
        End Property
        ''' <summary>
        ''' Number of registered tables whose HasMSH is True, and 0 for an empty catalogue.
        ''' </summary>
        Public ReadOnly Property CountFonds() As Integer
            Get
                Dim c As Integer = 0
                Dim de As DictionaryEntry
                Dim t As MyDatabaseTable
                For Each de In Me
                    t = CType(de.Value, MyDatabaseTable)
                    If t.HasMSH Then c += 1
                Next
                Return c
            End Get
        End Property
        'Méthodes
        'Constructeur
        Public Sub New(ByVal Parent As MyDatabases, ByVal ID As Integer, ByVal Nom As String, ByVal Path As String, ByVal CodePage As Integer)
            ' When the folder is missing, the constructor returns with every field at its default,
            ' so the name, encoding and all catalogues stay unset.
            If IO.Directory.Exists(Path) Then
                oParent = Parent
                Me.ID = ID
                mDatabaseName = Nom
                Me.Path = Path
                Try
                    ' The code page is first looked up in the configured encodings and then asked
                    ' of the framework. Any exception, such as an unknown code page, falls back to
                    ' ISO-8859-1.
                    If Config.Déclarations.Encodings.Contains(CodePage) Then
                        mEncoding = Config.Déclarations.Encodings(CodePage)

                    Else
                        mEncoding = System.Text.Encoding.GetEncoding(CodePage)
                    End If
                Catch ex As Exception
                    mEncoding = System.Text.Encoding.GetEncoding("iso-8859-1")
                End Try
                ' A folder lacking any of the nine system files gets the missing ones created
                ' before loading; files already present are kept as they are.
                If Not IsDatabase(Path) Then
                    Me.CreateDatabase()
                End If
                Me.OpenDatabase()
            End If
        End Sub
		'CreateDatabase
		Private Sub CreateDatabase()
			' Each system file is checked on its own, so a partly initialised folder is completed
			' without overwriting the files it already has.
			If IO.Directory.Exists(Path) Then
				If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Tables.selrazo")) Then
					MyDatabase.CreateDatabaseFileTables(Path)
				End If
				If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Columns.selrazo")) Then
					MyDatabase.CreateDatabaseFileColumns(Path)
                End If
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Index.selrazo")) Then
                    MyDatabase.CreateDatabaseFileIndex(Path)
                End If
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Primary.selrazo")) Then
                    MyDatabase.CreateDatabaseFilePrimary(Path)
                End If
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Foreign.selrazo")) Then
                    MyDatabase.CreateDatabaseFileForeign(Path)
                End If
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Default.selrazo")) Then
                    MyDatabase.CreateDatabaseFileDefault(Path)
                End If
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Check.selrazo")) Then
                    MyDatabase.CreateDatabaseFileCheck(Path)
                End If
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Requetes.selrazo")) Then
                    MyDatabase.CreateDatabaseFileRequete(Path)
                End If
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Vues.selrazo")) Then
                    MyDatabase.CreateDatabaseFileVue(Path)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Resolves the encoding by name with the same lookup and ISO-8859-1 fallback as the
        ''' constructor. It passes on only the code page, which the constructor resolves again, and
        ''' it returns Nothing when the folder does not exist.
        ''' </summary>
        Public Shared Function CreateDB(ByVal Parent As MyDatabases, ByVal ID As Integer, ByVal Nom As String, ByVal Path As String, ByVal EncName As String) As MyDatabase
            If IO.Directory.Exists(Path) Then
                Dim Encoding As Text.Encoding
                Try
                    If Config.Déclarations.Encodings.Contains(EncName) Then
                        Encoding = Config.Déclarations.Encodings(EncName)

                    Else
                        Encoding = System.Text.Encoding.GetEncoding(EncName)
                    End If
                Catch ex As Exception
                    Encoding = System.Text.Encoding.GetEncoding("iso-8859-1")
                End Try
                Return New MyDatabase(Parent, ID, Nom, Path, Encoding.CodePage)
            Else
                CreateDB = Nothing
            End If
        End Function
#Region "Création Fichiers DB"
        'CreateDatabaseFileTables
        Private Shared Sub CreateDatabaseFileTables(ByVal Path As String)
            ' Each CreateDatabaseFile routine does the same thing: it sets a new file name, lays
            ' out the structure given by the owning catalogue's GetStructure and closes the file
            ' without writing any row.
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Tables.selrazo")
            Dim [Structure] As MyVariables = MyDatabase.GetStructureTABLES
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFileColumns(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Columns.selrazo")
            Dim [Structure] As MyVariables = MyDatabaseColumns.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFilePrimary(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Primary.selrazo")
            Dim [Structure] As MyVariables = MyPrimaryKeys.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFileForeign(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Foreign.selrazo")
            Dim [Structure] As MyVariables = MyForeignKeys.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFileCheck(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Check.selrazo")
            Dim [Structure] As MyVariables = MyCheckConstraints.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFileDefault(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Default.selrazo")
            Dim [Structure] As MyVariables = MyDefaultValues.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFileIndex(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Index.selrazo")
            Dim [Structure] As MyVariables = MyDatabaseIndexs.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFileRequete(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Requetes.selrazo")
            Dim [Structure] As MyVariables = MyDatabaseRequetes.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
        Private Shared Sub CreateDatabaseFileVue(ByVal Path As String)
            Dim oT As New MyTable
            oT.NouveauFichier = IO.Path.Combine(Path, "SelrazoDB.Vues.selrazo")
            Dim [Structure] As MyVariables = MyDatabaseVues.GetStructure
            oT.InitTab([Structure])
            oT.CloseTable()
        End Sub
#End Region
		'Connect
		Public Function Connect (ByVal User as String, ByVal PWD as String) as Boolean
            Return Nothing
		End Function
		'Methodes
		Public Sub Open (ByVal Path As String)
			' Unlike the constructor, Open never creates system files. A missing folder, or a
			' folder without all nine files, raises MyDatabaseException, and Path changes only
			' after both checks pass.
			If IO.Directory.Exists(Path) Then
				If MyDatabase.IsDatabase(Path) Then
					Me.Path = Path
					' Reloads every catalogue from the new folder; OpenDatabaseTables clears the
					' dictionary first.
					OpenDatabase
				Else
					Throw New MyDatabaseException("Le chemin " & Path & " ne contient pas de base de données.")
				End If
			Else
				Throw New MyDatabaseException("Le chemin " & Path & " est introuvable.")
			End If
		End Sub
		Public Sub ReconstruireIndexs()
			Dim de As DictionaryEntry
			Dim t As MyDatabaseTable
			' Each registered table rebuilds its own indexes, in dictionary order.
			For Each de In Me
				t = CType(de.Value, MyDatabaseTable)
				t.ReconstruireIndexs()
			Next
		End Sub
		''' <summary>
		''' Rewrites the tables file and then the columns file. It serves as the single save after
		''' batch changes made with Save set to False, as in ClearTemporaryTables.
		''' </summary>
		Public Sub SaveAfterDump
			SaveSystemFileTABLES()
			mColumns.SaveSystemFile
		End Sub
		Public Sub Add(ByVal ID as Integer, ByVal T as MyDatabaseTable, ByVal save as Boolean)
			' An ID that is already present is ignored without error: nothing is registered,
			' converted or saved.
			If Not Dictionary.Contains(ID) Then
                ' Only for the first table of an empty catalogue still in ISO-8859-1 does the
                ' database adopt the table's encoding. Example: an empty Latin-1 database given a
                ' UTF-8 table becomes UTF-8, and that table is not converted. A later Windows-1252
                ' table is then converted to UTF-8 on the next line.
                If Count = 0 Then
                    Dim ansi As Text.Encoding = Text.Encoding.GetEncoding("iso-8859-1")
                    If ansi.Equals(Me.Encoding) AndAlso T IsNot Nothing AndAlso Not T.Table.EncodeIN.Equals(ansi) Then
                        Me.Encoding = T.Table.EncodeIN
                    End If
                End If
				Dictionary.Add(ID,T)
				' The table's variables are registered as columns under the same ID, and the
				' columns file is saved when Save is True.
				if T IsNot Nothing AndAlso T.Table IsNot Nothing Then mColumns.AddColumnsTable(ID, T.Table.VariablesAttributs, Save)
				if T IsNot Nothing AndAlso Not T.Table.EncodeIN .Equals(Encoding) Then T.ChangeEncoding(Encoding)
                ' Only the tables file is rewritten here. The columns file is saved, or not, by
                ' AddColumnsTable according to the same flag.
                If Save Then SaveSystemFileTABLES()
            End If
		End Sub
        Public Sub AddTable(ByVal TableName As String, Vars As MyVariables, IsNewTable as Boolean, Save As Boolean)
            ' Nothing happens when a table of that name already exists, compared without regard to
            ' case.
            If Not TableExiste(TableName) Then
                ' A new table is created only when Vars holds at least one variable. The file
                ' TableName.selrazo is written in the database encoding with no rows and closed
                ' before registration under the smallest free ID.
                If IsNewTable Then
                    If Vars IsNot Nothing Then
                        If Vars.Count > 0 Then
                            Dim ot As New MyTable
                            ot.EncodeIN = Encoding
                            ot.NouveauFichier = IO.Path.Combine(MPath, TableName & ".selrazo")
                            ot.InitTab(Vars)
                            ot.RempliFin()
                            ot.CloseTable()
                            Dim ID As Integer = GetFreeID()
                            Dim oT2 As New MyDatabaseTable(Me, ID, TableName)
                            Add(ID, oT2, save)
                        End If
                    End If
                Else
                    ' An existing file is attached only when it exists and its table has at least
                    ' one variable. The file opened to check this is closed after registration,
                    ' and a missing file is silently skipped.
                    If IO.File.Exists(IO.Path.Combine(Path, TableName & ".selrazo")) Then
                        Dim ot As New MyTable
                        ot.Fichier = (IO.Path.Combine(MPath, TableName & ".selrazo"))
                        If ot.VariablesAttributs IsNot Nothing Then
                            If ot.VariablesAttributs.Count <> 0 Then
                                Dim ID As Integer = GetFreeID()
                                Dim oT2 As New MyDatabaseTable(Me, ID, TableName)
                                Add(ID, oT2, save)
                            End If
                        End If
                        ot.CloseTable()
                    End If
                End If
            End If
		End sub
        ''' <summary>
        ''' Registers an already opened table under the smallest free ID without going through Add,
        ''' so no columns are recorded, no encoding is converted and the tables file is not
        ''' rewritten.
        ''' </summary>
        Public Sub AttacheTableTemporaire(ByVal T As MyTable, ByVal TempName As String)
            Dim oT2 As MyDatabaseTable
            Dim ID As Integer = GetFreeID()
            oT2 = New MyDatabaseTable(Me, ID, T, TempName, True)
            Dictionary.Add(ID, oT2)
        End Sub
        ''' <summary>
        ''' Same registration as AttacheTableTemporaire; only the last argument given to the
        ''' MyDatabaseTable constructor differs, False instead of True.
        ''' </summary>
        Public Sub AttacheTablePourTraitementTemporaire ( ByVal T As MyTable, ByVal TableName As String)
			Dim oT2 As MyDatabaseTable
            Dim ID As Integer = GetFreeID()
            oT2 = New MyDatabaseTable(Me, ID, T, TableName, False)
			Dictionary.Add(ID, oT2)
		End Sub
		Public Sub ClearTemporaryTables()
			' IDs are collected first and deleted in a second loop, because DeleteTABLE removes
			' entries from the dictionary, and doing that during For Each would break the
			' enumeration.
			Dim Supp As New ArrayList
			Dim de As DictionaryEntry
			Dim t As MyDatabaseTable
            Dim T2 As MyDatabaseTable
			Dim I As Integer
			For Each de In Me
				t = CType(de.Value, MyDatabaseTable)
				If t.IsTemporaire Then Supp.Add(t.ID)
			Next
			For I = 0 to Supp.Count - 1
                T2 = Me.Item(Supp.Item(I))
                ' With ExcludeOnly False each table's files are deleted as well. Save False defers
                ' writing to the single SaveAfterDump after the loop.
                DeleteTABLE(T2.TableName , False, False)
			Next
			SaveAfterDump
			OnChange()
		End Sub
		Public Sub ClearTemporaryTables(ByVal Except As String)
			Dim Supp As New ArrayList
			Dim de As DictionaryEntry
			Dim t As MyDatabaseTable
            Dim T2 As MyDatabaseTable
			Dim I As Integer
			For Each de In Me
				t = CType(de.Value, MyDatabaseTable)
				' The table name is upper-cased but Except is compared as given, so a temporary
				' table is kept only when Except equals its upper-case name. Example: Except "TMP"
				' keeps a table named "tmp", while Except "tmp" does not.
				If t.IsTemporaire And t.TableName.ToUpper <> Except Then Supp.Add(t.ID)
			Next
			For I = 0 to Supp.Count - 1
                T2 = Me.Item(Supp.Item(I))
                DeleteTABLE(T2.TableName, False, False)
			Next
			SaveAfterDump
			OnChange()
		End Sub
		''' <summary>
		''' Every *.selrazo file not yet registered is added. Files whose name starts with SELRAZODB.
		''' are skipped.
		''' </summary>
		Public Sub ImportTables()
			Dim dir As New DirectoryInfo(Path)
			Dim Fichiers() As FileInfo = Dir.GetFiles("*.selrazo")
			Dim Fichier As FileInfo
			Dim Compte As Integer = 0
            Dim I As Integer
            Dim NomTable As String
			For I=  0 to Fichiers.Length - 1
				Fichier = Fichiers(I)
                If Not Fichier.Name.ToUpper.StartsWith("SELRAZODB.") Then
                    NomTable = Fichier.Name
                    ' The last 8 characters are removed whatever their case, so "Ventes.selrazo"
                    ' and "VENTES.SELRAZO" both give the table name written before the extension.
                    If NomTable.ToUpper.EndsWith(".SELRAZO") Then NomTable = NomTable.Remove(NomTable.Length - 8, 8)
                    If Not TableExiste(NomTable) Then
                        ' With IsNewTable False the existing file is attached, and a file whose
                        ' table has no variables is skipped. Save False leaves writing to the two
                        ' saves after the loop.
                        AddTable(NomTable , Nothing , False , False)
                        Compte += 1
                    End If
                End If
			Next
			SaveSystemFileTABLES()
            Columns.SaveSystemFile
		End Sub
		Public Sub DeleteTABLE(ByVal TABLE_Name As String, ByVal ExcludeOnly As Boolean, ByVal Save As Boolean)
            ' Does nothing when no table has that name, compared without regard to case.
            Dim oT As MyDatabaseTable = Item(TABLE_Name)
            If Not oT Is Nothing Then
                ' Index, key, check and default entries are cleared using the table ID while it is
                ' still known, before the entry is removed from the dictionary.
                Indexs.ClearIndex(oT.ID)
                PrimaryKeys.ClearPrimary(oT.ID)
                ForeignKeys.ClearForeign(oT.ID)
                CheckConstraints.ClearCheck(oT.ID)
                DefaultValues.ClearDefault(oT.ID)
                Dictionary.Remove(oT.ID)
                oT.Table.CloseTable()
                ' ExcludeOnly True only detaches the table and leaves its files on disk; otherwise
                ' DeleteFiles removes them after the table is closed.
                If Not ExcludeOnly Then
                    oT.DeleteFiles()
                End If
                If Save Then SaveSystemFileTABLES
            End If
        End Sub
        ''' <summary>
        ''' Copies the tables into a new list and sorts it with the given comparer; the catalogue
        ''' itself keeps its hashtable order.
        ''' </summary>
        Public Function toArray (ByVal Comparer As IComparer) As ArrayList
            Dim aTemp As New ArrayList
            Dim aRealTemp As New ArrayList
            Dim de As DictionaryEntry
            Dim I As Integer
            For Each de In Me
                aTemp.Add(de.Value)
            Next
            aTemp.Sort(Comparer)
            For I = 0 To aTemp.Count - 1
                aRealTemp.Add(aTemp.Item(I))
            Next
            Return aRealTemp
        End Function
        Public Function toArray() as ArrayList
            ' Sorts with MyDatabaseTableComparer. SaveSystemFileTABLES uses MyIDatabaseComparer
            ' instead.
            Return toArray (New MyDatabaseTableComparer)
        End Function
        Public Sub ChangeEncoding(ByVal Enc As Text.Encoding)
            ' The database encoding is set before the loop, so every table, and any table added
            ' later, is converted to the same value.
            Encoding = Enc
            Dim de As DictionaryEntry
            Dim t As MyDatabaseTable
            For Each de In Me
                t = CType(de.Value, MyDatabaseTable)
                t.ChangeEncoding(Enc)
            Next
            ' The parent then saves its own system file, with False as its argument.
            oParent.SaveSystemFile(False)
        End Sub
        Public Function GetSize() As Long
            ' Each of these size functions sums one per-table measure as a Long, and an empty
            ' catalogue gives 0.
            Dim L As Long = 0
            Dim de As DictionaryEntry
            Dim t As MyDatabaseTable
            For Each de In Me
                t = CType(de.Value, MyDatabaseTable)
                L += t.GetSize()
            Next
            Return L
        End Function
		Public Function GetSizeTables() As Long
			Dim L As Long = 0
			Dim de as DictionaryEntry
			Dim t As MyDatabaseTable
			For Each de In Me
				t = CType(de.Value, MyDatabaseTable)
				L += t.GetSizeTable()
			Next
			Return L
		End Function
		Public Function GetSizeFondDeCartes() As Long
			Dim L As Long = 0
			Dim de as DictionaryEntry
			Dim t As MyDatabaseTable
			For Each de In Me
				t = CType(de.Value, MyDatabaseTable)
				L += t.GetSizeFondDeCarte()
			Next
			Return L
		End Function
		Public Function GetSizeIndexs() As Long
			Dim L As Long = 0
			Dim de as DictionaryEntry
			Dim t As MyDatabaseTable
			For Each de In Me
				t = CType(de.Value, MyDatabaseTable)
				L += t.GetSizeIndexs()
			Next
			Return L
		End Function
		''' <summary>
		''' Deletes only whichever of the nine system files exist and leaves the table files alone.
		''' It returns True in every case, since a failing delete throws instead.
		''' </summary>
		Public Function DeleteSystemFiles() As Boolean
			If IO.File.Exists(IO.Path.Combine(Path,"SelrazoDB.Tables.selrazo")) Then
				IO.File.Delete(IO.Path.Combine(Path,"SelrazoDB.Tables.selrazo"))
			End If
			If IO.File.Exists(IO.Path.Combine(Path,"SelrazoDB.Columns.selrazo")) Then
				IO.File.Delete(IO.Path.Combine(Path,"SelrazoDB.Columns.selrazo"))
			End If
            If IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Index.selrazo")) Then
                IO.File.Delete(IO.Path.Combine(Path, "SelrazoDB.Index.selrazo"))
            End If
            If IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Primary.selrazo")) Then
                IO.File.Delete(IO.Path.Combine(Path, "SelrazoDB.Primary.selrazo"))
            End If
            If IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Foreign.selrazo")) Then
                IO.File.Delete(IO.Path.Combine(Path, "SelrazoDB.Foreign.selrazo"))
            End If
            If IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Default.selrazo")) Then
                IO.File.Delete(IO.Path.Combine(Path, "SelrazoDB.Default.selrazo"))
            End If
            If IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Check.selrazo")) Then
                IO.File.Delete(IO.Path.Combine(Path, "SelrazoDB.Check.selrazo"))
            End If
            If IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Requetes.selrazo")) Then
                IO.File.Delete(IO.Path.Combine(Path, "SelrazoDB.Requetes.selrazo"))
            End If
            If IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Vues.selrazo")) Then
                IO.File.Delete(IO.Path.Combine(Path, "SelrazoDB.Vues.selrazo"))
            End If
            Return True
        End Function
        ''' <summary>
        ''' True only when the folder exists and all nine system files are present; their contents
        ''' are not checked.
        ''' </summary>
        Public Shared Function IsDatabase(ByVal Path As String) As Boolean
            If IO.Directory.Exists(Path) Then
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Tables.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Columns.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Index.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Primary.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Foreign.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Default.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Check.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Requetes.selrazo")) Then Return False
                If Not IO.File.Exists(IO.Path.Combine(Path, "SelrazoDB.Vues.selrazo")) Then Return False
            Else
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' The order matters: SetVariablesVues reads both Columns and the views, so both must be
        ''' built before it runs. The table dictionary is filled first.
        ''' </summary>
        Private Sub OpenDatabase()
            '1 OpenDatabaseTables
            OpenDatabaseTables()
            '3 Ouverture des vues
            Me.mVues = New MyDatabaseVues(Me)
            '2 Ouverture des colonnes
            Me.mColumns = New MyDatabaseColumns(Me)
            'La création des colonnes des vues
            SetVariablesVues()
            '4-7 index, primary, foreign, default... Checkconstraints
            Me.mIndexs = New MyDatabaseIndexs(Me)
            Me.mPrimaryKeys = New MyPrimaryKeys(Me)
            Me.mForeignKeys = New MyForeignKeys(Me)
            Me.mDefaultValues = New MyDefaultValues(Me)
            Me.mCheckConstraints = New MyCheckConstraints(Me)
            '8 Ouverture de SelrazoDB.Requetes.selrazo
            Me.mRequetes = New MyDatabaseRequetes(Me)
        End Sub
        ''' <summary>
        ''' Only views that have no variables yet are filled, so views that already have variables
        ''' are left untouched. Each column whose VueID equals the view's ID becomes a variable, in
        ''' the order given by Columns.toArray.
        ''' </summary>
        Private Sub SetVariablesVues()
            Dim aColonnes As ArrayList
            aColonnes = Me.Columns.toArray
            Dim de As DictionaryEntry
            Dim MyV As MyDatabaseVue
            Dim I As Integer
            Dim Col As MyDatabaseColumn
            Dim [type] As Selrazo.Parseur.MyVariable.TypeDeVariable
            For Each de In Me.mVues
                MyV = CType(de.Value, MyDatabaseVue)
                If MyV.Variables.Count = 0 Then
                    For I = 0 To aColonnes.Count - 1
                        Col = CType(aColonnes.Item(I), MyDatabaseColumn)
                        If (Col.VueID = MyV.ID_OBJECT) Then
                            Try
                                ' The column type text is parsed without regard to case. Any text
                                ' that fails to parse becomes the enumeration's value 0.
                                [type] = CType(System.Enum.Parse(GetType(Selrazo.Parseur.MyVariable.TypeDeVariable), Col.ColumnType, True), Selrazo.Parseur.MyVariable.TypeDeVariable)
                            Catch ex As Exception
                                [type] = CType(0, Selrazo.Parseur.MyVariable.TypeDeVariable)
                            End Try
                            MyV.Variables.Add(Col.ColumnName, [type], "", "")
                        End If
                    Next
                End If
            Next
        End Sub
        'OpenDatabaseTables
        Private Sub OpenDatabaseTables()
            Dim I As Integer
            Dim ID As String
            Dim Nom As String
            ' Clearing first makes the tables file the only source of registered tables. Each row
            ' must pass four checks in turn: a numeric ID, an ID not already used, a
            ' TableName.selrazo file present in the folder, and a name not already registered.
            ' Each failed check is reported with its row number and the row is skipped.
            Me.Clear()
            Dim oT As New MyTable
            oT.Fichier = FichierTables
            Dim Tableau As String()
            Dim oTableV As MyDatabaseTable
            ' A row that raises an exception is reported and skipped, and reading goes on. The file
            ' is still closed after the Try block.
            Try
                ' Rows are read from 1 to oT.N; field 0 is the ID and field 1 the table name.
                For I = 1 To oT.N
                    Try
                    Tableau = oT.RecupLigneTexte(I)
                    ID = Tableau(0)
                    nom = Tableau(1)
                    If IsNumeric(ID) Then
                        If Not Dictionary.Contains(CType(ID,Integer)) Then
                            If IO.File.Exists(IO.Path.Combine(Path, nom & ".selrazo")) Then
                                If not TableExiste (Nom) Then
                                    oTableV = New MyDatabaseTable(Me, CType(ID, Integer), Nom)
                                    ' Encodings are compared by upper-cased BodyName. Each
                                    ' mismatch converts the table to the database encoding and
                                    ' sends two warnings that name the old and new encodings.
                                    If oTableV.Table.EncodeIN.BodyName.ToUpper <> Encoding.BodyName.ToUpper Then
                                        Dim AncienEncodage As String = oTableV.Table.EncodeIN.BodyName
                                        oTableV.ChangeEncoding(Encoding)
                                        onMessageAttention("Changement de l'encodage de la table " & oTableV.TableName)
                                        onMessageAttention("Ancien encodage : " & AncienEncodage & " ;  Nouvel encodage : " & Encoding.BodyName & ".")
                                    End If
                                    Dictionary.Add(CType(ID,Integer), oTableV)
                                Else
                                    onMessageErreur("Problème dans la table système TABLES: Ligne "& i.ToString & ", ID = "& ID & ". La table "& nom & " existe déjà en base.")
                                End If
                            Else
                                onMessageErreur("Problème dans la table système TABLES: Ligne "& i.ToString & ", ID = "& ID & ". La table "& nom & " est introuvable.")
                            End If
                        Else
                            onMessageErreur("Problème dans la table système TABLES: Ligne "& i.ToString & ", ID = "& ID & " en doublon")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système TABLES: Ligne "& i.ToString & ", ID = "& ID)
                    End If
                    Catch exLigne As Exception
                        onMessageErreur("Problème dans la table système TABLES: Ligne " & I.ToString & ", " & exLigne.Message)
                    End Try
                Next
            Catch ex As Exception
            End Try
			oT.CloseTable()
		End Sub
		'SaveSystemFiles
		Friend Sub SaveSystemFileTABLES()
			' The rows are written to a fresh temporary file whose name comes from GetFreeFile.
			' Only after it is complete and closed does it replace the tables file, so a failure
			' while writing leaves the previous file in place.
			Dim oT As New MyTable
			oT.NouveauFichier = GetFreeFile("TEMP","_Tables",".selrazo")
			Dim S As MyVariables = GetStructureTABLES
			oT.InitTab(S)
            Dim Values(2) As String
            Dim aTemp As ArrayList
			Dim I As Integer
			Dim oTable As MyDatabaseTable
			Try
                ' Rows are written in the order given by MyIDatabaseComparer, one row per table:
                ' its ID as text and its name.
                aTemp = toArray(New MyIDatabaseComparer)
				For I = 0 to aTemp.Count - 1
					oTable = CType(aTemp.Item(I), MyDatabaseTable)
					Values(0) = oTable .ID.ToString
                    Values(1) = oTable .TableName
					S.SetValues(Values)
					oT.RempliTab(S, False)
				Next
				oT.RempliFin
				oT.CloseTable
				' The copy overwrites the tables file, the temporary file is deleted, and a change
				' notice follows.
				System.IO.File.Copy(oT.Fichier, FichierTables, True)
                System.IO.File.Delete(oT.Fichier)
                Me.onChange()
            Catch ex As Exception
				' On failure the temporary file is closed and deleted and an error message is
				' sent; no exception reaches the caller.
				oT.RempliFin
				oT.CloseTable
                System.IO.File.Delete(oT.Fichier)
                onMessageErreur("Problème lors de l'enregistrement de la table système TABLES: " & ex.Message)
			End Try
		End sub
		'GetStructureSYSTEM(xx)
		Public Shared Function GetStructureTABLES () As MyVariables
			' Layout of the tables file: TABLE_ID as Int32 with default "0", and TABLE_NAME as
			' text with 256 as its last argument.
			Dim S As New MyVariables
			S.Add("TABLE_ID", MyVariable.TypeDeVariable.Int32, "0" , "")
            S.Add("TABLE_NAME", MyVariable.TypeDeVariable.C, "", "", 256)
            Return S
        End Function
        Public Sub Rename(ByVal Newname As String)
            ' The renaming itself is done by the parent, which receives the current and the new
            ' name; a name already used by another database raises MyDatabaseException.
            If Not oParent.DatabaseExiste(Newname) Then
                oParent.RenameDB(Me.DatabaseName, Newname)
            Else
                Throw New MyDatabaseException("La table " & Newname & " existe déjà dans la base.")
            End If
        End Sub
        Public Function GetTableNameByID(ByVal ID As Integer) As String
            ' Returns "" for an unknown ID instead of throwing.
            If Dictionary.Contains(ID) Then
                Dim T As MyDatabaseTable = Item(ID)
                Return T.TableName
            Else
                Return ""
            End If
        End Function
        ''' <summary>
        ''' Name test without regard to case, by linear scan; AddTable, ImportTables and
        ''' OpenDatabaseTables rely on it to avoid duplicate names.
        ''' </summary>
        Public Function TableExiste(ByVal TableName As String) As Boolean
            Dim de As DictionaryEntry
            Dim t As MyDatabaseTable
            For Each de In Dictionary
                t = Item(de.Key)
                If t.TableName.ToUpper = TableName.ToUpper Then Return True
            Next
            Return False
        End Function
        Public Function TableFilenameExiste(ByVal FullPath As String) As Boolean
            Dim de As DictionaryEntry
            Dim t As MyDatabaseTable
            For Each de In Dictionary
                t = Item(de.Key)
                ' Only a plain upper-case string comparison is made, with no path normalisation.
                ' Example: Path "Data" and table "Ventes" match only "DATA\VENTES.SELRAZO" in any
                ' case, not a relative or differently written path.
                If IO.Path.Combine(Me.Path.ToUpper, t.TableName.ToUpper & ".SELRAZO") = FullPath.ToUpper Then Return True
            Next
            Return False
        End Function
        ''' <summary>
        ''' Uses the same upper-case path comparison as TableFilenameExiste and returns the first
        ''' match, or Nothing.
        ''' </summary>
        Public Function GetTableFromFilename(ByVal FullPath As String) As MyDatabaseTable
            Dim de As DictionaryEntry
            Dim t As MyDatabaseTable
            For Each de In Dictionary
                t = Item(de.Key)
                If IO.Path.Combine(Me.Path.ToUpper, t.TableName.ToUpper & ".SELRAZO") = FullPath.ToUpper Then Return t
            Next
            Return Nothing
        End Function

        Public Function KeyExiste(ByVal ID  As Integer) As Boolean
            ' KeyExiste and Contains test only the ID keys, never table names.
            Return Contains(ID)
        End Function
        Public Function Contains(ByVal ID As Integer) As Boolean
            Return Dictionary.Contains(ID)
        End Function
        ''' <summary>
        ''' Returns the smallest positive ID not in use. Example: with IDs 1, 2 and 4 registered it
        ''' returns 3, and with none registered it returns 1.
        ''' </summary>
        Private Function GetFreeID() As Integer
            Dim T As Boolean = false
            Dim I As Integer = 1
            While Not T
                If Not Dictionary.Contains(I) Then Return I
                I += 1
            End While
            Return -1
        End Function
        Public Function ExecuteQueury (ByVal sql As String) As MyTable
            Return Nothing
        End Function
        Public Sub ExecuteNonQueury(ByVal sql as String)
        End Sub
        ''' <summary>
        ''' Text is written as characters, without the length prefix of BinaryWriter.Write(String): from
        ''' 128 bytes on that prefix takes 2 bytes, of which the restore skips only one. The database
        ''' header comes first, then all tables, then the foreign keys of all tables, then all views.
        ''' </summary>
        Public Sub Dump(ByVal FW As IO.BinaryWriter, ByVal WithData As Boolean, ByVal WithDrop As Boolean,ByVal WithDataBase As Boolean, ByVal WithSql As Boolean, ByVal Buffer As Integer)
            Dim S As String
            ' The Restore statement and the optional Drop before it are written only when
            ' WithDataBase is True; the name and the path go in as they are, with the path between
            ' single quotes.
            If WithDataBase Then
                S = ""
                If WithDrop Then
                    S &= GetDropSyntaxe() & vbCrLf
                End If
                S &= "Restore Database " & DatabaseName & " Path '" & Path & "' ;" & vbCrLf
                FW.Write(S.ToCharArray)
            End If
            Dim DE As DictionaryEntry
            Dim oT As MyDatabaseTable
            ' Tables are dumped in hashtable order, and each receives the data, drop and SQL flags
            ' and the Buffer size.
            for each DE in Dictionary
                oT = CType(De.Value, MyDatabaseTable)
                oT.Dump(FW, WithData, WithDrop, WithSql, Buffer)
            Next
            ' Foreign keys come only after all tables, so each key is written after every table it
            ' may name; this is followed by views, with a blank line after each.
            For Each DE In mForeignKeys
                FW.Write((CType(DE.Value, MyForeignKey).GetCreateSyntaxe(WithDrop) & vbCrLf).ToCharArray)
            Next
            For each DE in mVues
                Dim oV as MyDatabaseVue = CType(DE.Value, MyDatabaseVue)
                FW.Write((oV.GetCreateSyntaxe(WithDrop) & vbCrLf & vbCrLf).ToCharArray)
            Next
        End Sub

		Friend Sub onMessageErreur (ByVal msg As String)
			' Every message is prefixed with its level, a tab and the database name before it goes
			' to the parent.
			oParent.onMessage("ERREUR :" & vbTab & mDatabaseName & ", " & msg)
		End Sub
		Friend Sub onMessageAttention (ByVal msg As String)
			oParent.onMessage("ATTENTION :" & vbTab & mDatabaseName & ", " & msg)
		End Sub
		Friend Sub onChange()
            ' Change notices pass the database itself to the parent and are dropped while
            ' LockChange is True.
            If Not LockChange Then oParent.onChange(Me)
		End Sub
		Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            ' These handlers forward their arguments to the parent unchanged and keep no state
            ' here.
            oParent.onCompile(Code, Silent, Forced)
		End Sub
		Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
			oParent.onCopieFicSansDecomp(TabIn, TabOut, KeepVars)
		End Sub
		Public Sub onExporterTable(ByVal Path As String)
			oParent.onExporterTable(Path)
		End Sub
		Public Sub onProprietesTable(ByVal Path As String)
			oParent.onProprietesTable(Path)
		End Sub
        Public Sub onEditeurDeLigne(ByVal NumLigne As Integer)
            oParent.onEditeurDeLigne(NumLigne)
        End Sub

        ''' <summary>
        ''' Reads and writes the public ID field, so both names always hold the same value.
        ''' </summary>
        Public Property ID_OBJECT() as Integer Implements IDatabaseObject.ID_OBJECT
            Get
                Return ID
            End Get
            Set(ByVal Value as Integer)
                ID = Value
            End Set
        End Property
        Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
            ' Opens the ListeTables form for this database as a modal dialog.
            Dim LT As New Selrazo.Data.Formes.Database.ListeTables(Me)
            LT.ShowDialog()
        End Sub
        Public ReadOnly Property TypeDBObjet() as IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
            Get
                Return mTypeDBObjet
            End Get
        End Property
        Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
            ' Example: a database named Ventes gives "Drop Database Ventes;".
            Dim sToWrite As String = ("Drop Database " & DatabaseName & ";")
            Return sToWrite
        End Function
        ''' <summary>
        ''' Builds the full script in memory. It starts with the optional Drop and a Create line
        ''' with the quoted path, then gives each table its create text and its constraint text with
        ''' a blank line after, and ends with every view. Unlike Dump, it writes no foreign-key loop
        ''' of its own and no data.
        ''' </summary>
        Public Function GetCreateSyntaxe (ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
            Dim sToWrite As String = ("")
            If WithDrop Then
                sToWrite &= GetDropSyntaxe() & vbCrLf
            End If
            sToWrite &= "Create Database " & DatabaseName & " Path '" & Path & "' ;" & vbCrLf
            Dim DE As DictionaryEntry
            Dim oT As MyDatabaseTable
            for each DE in Dictionary
                oT = CType(De.Value, MyDatabaseTable)
                sToWrite &= oT.GetCreateSyntaxe(WithDrop) & vbCrLf
                sToWrite &= oT.GetSyntaxeContrainte(Nothing, WithDrop, True, 1024) & vbCrLf & vbCrLf
            Next
            For each DE in mVues
                Dim oV as MyDatabaseVue = CType(DE.Value, MyDatabaseVue)
                sToWrite &= oV.GetCreateSyntaxe(WithDrop) & vbCrLf & vbCrLf
            Next
            Return sToWrite
        End Function
    End Class
End Namespace
