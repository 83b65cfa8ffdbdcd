Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Parseur
Imports SELRAZO.Config
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Editeur
Imports SELRAZO.Matrice
Imports System.IO
Imports System.Text

Namespace Database
    ''' <summary>
    ''' Classe représentant une base de données.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MyDatabase
        Inherits System.Collections.DictionaryBase
        Implements IDatabaseObject

        'Objet parent
        Private oParent As MyDatabases
        Private mPath As String
        Private mEncoding As Encoding
        Public ID As Integer
        Private mDatabaseName As String

        Private mColumns As MyDatabaseColumns
        Private mPrimaryKeys As MyPrimaryKeys
        Private mForeignKeys As MyForeignKeys
        Private mDefaultValues As MyDefaultValues
        Private mCheckConstraints As MyCheckConstraints
        Private mIndexs As Index.MyDatabaseIndexs
        Private mRequetes As MyDatabaseRequetes
        Private mVues As MyDatabaseVues

        Private mTypeDBObjet As IDatabaseObject.TypeDatabaseObjet = IDatabaseObject.TypeDatabaseObjet.Database

        Public LockChange As Boolean = False

        ''' <summary>
        ''' Constructeur de la classe qui nécessite comme pramettre :
        ''' - La classe parente MyDatabases
        ''' - L'ID de la database
        ''' - Le nom de la database
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(Parent As MyDatabases, ID As Integer, Nom As String, Path As String, CodePage As Integer)
            ' When the folder does not exist, nothing is set. The object keeps no path, no
            ' encoding and no column, key, index, query or view collections.
            If Directory.Exists(Path) Then
                oParent = Parent
                Me.ID = ID
                Me.mDatabaseName = Nom
                Me.Path = Path

                Try
                    ' The Encodings collection is checked first and the framework lookup second.
                    ' If either throws, the base falls back to ISO-8859-1.
                    If Encodings.Contains(CodePage) Then
                        mEncoding = Encodings(CodePage)
                    Else
                        mEncoding = Text.Encoding.GetEncoding(CodePage)
                    End If
                Catch ex As Exception
                    mEncoding = Text.Encoding.GetEncoding("iso-8859-1")
                End Try

                ' Only the missing system files are created. Existing ones are kept, so
                ' OpenDatabase always finds all nine files.
                If Not IsDatabase(Path) Then
                    CreateDatabase()
                End If

                OpenDatabase()
            End If
        End Sub

        ''' <summary>
        ''' Crée les fichiers systèmes de la base (Si aucun fichier n'existe)
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub CreateDatabase()
            If Directory.Exists(Path) Then
                If Not File.Exists(Path & "\SelrazoDB.Tables.selrazo") Then
                    CreateDatabaseFileTables(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Columns.selrazo") Then
                    CreateDatabaseFileColumns(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Index.selrazo") Then
                    CreateDatabaseFileIndex(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Primary.selrazo") Then
                    CreateDatabaseFilePrimary(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Foreign.selrazo") Then
                    CreateDatabaseFileForeign(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Default.selrazo") Then
                    CreateDatabaseFileDefault(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Check.selrazo") Then
                    CreateDatabaseFileCheck(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Requetes.selrazo") Then
                    CreateDatabaseFileRequete(Path)
                End If

                If Not File.Exists(Path & "\SelrazoDB.Vues.selrazo") Then
                    CreateDatabaseFileVue(Path)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Takes an encoding name rather than a code page. The name is resolved here, and its
        ''' CodePage is passed to the constructor. Returns Nothing when the folder does not exist.
        ''' </summary>
        Public Shared Function CreateDB(Parent As MyDatabases, ID As Integer, Nom As String, Path As String, EncName As String) As MyDatabase
            Dim Encodage As Encoding
            If Directory.Exists(Path) Then

                Try
                    If Encodings.Contains(EncName) Then
                        Encodage = Encodings(EncName)
                    Else
                        Encodage = Text.Encoding.GetEncoding(EncName)
                    End If
                Catch ex As Exception
                    Encodage = Text.Encoding.GetEncoding("iso-8859-1")
                End Try

                Return New MyDatabase(Parent, ID, Nom, Path, Encodage.CodePage)
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Tables systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileTables(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Tables.selrazo"
            Dim Vars As MyVariables = MyDatabase.GetStructureTABLES()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Columns systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileColumns(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Columns.selrazo"
            Dim Vars As MyVariables = MyDatabaseColumns.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Primary systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFilePrimary(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Primary.selrazo"
            Dim Vars As MyVariables = MyPrimaryKeys.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Foreign systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileForeign(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Foreign.selrazo"
            Dim Vars As MyVariables = MyForeignKeys.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Check systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileCheck(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Check.selrazo"
            Dim Vars As MyVariables = MyCheckConstraints.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Defaults systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileDefault(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Default.selrazo"
            Dim Vars As MyVariables = MyDefaultValues.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Index systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileIndex(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Index.selrazo"
            Dim Vars As MyVariables = Index.MyDatabaseIndexs.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Requetes systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileRequete(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Requetes.selrazo"
            Dim Vars As MyVariables = MyDatabaseRequetes.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        ''' <summary>
        ''' Crée la table de base SelrazoDB.Vues systeme.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Private Shared Sub CreateDatabaseFileVue(Path As String)
            Dim oTab As MyTable = New MyTable()
            oTab.NouveauFichier = Path & "\SelrazoDB.Vues.selrazo"
            Dim Vars As MyVariables = MyDatabaseVues.GetStructure()
            oTab.InitTab(Vars)
            oTab.CloseTable()
        End Sub

        'Indexeur par défaut
        Default Public Property Item(Index As Integer) As MyDatabaseTable
            Get
                Try
                    ' An ID that is not present gives Nothing.
                    Return DirectCast(Dictionary(Index), MyDatabaseTable)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
            Set(value As MyDatabaseTable)
                ' This setter only replaces the table under an existing ID and never adds one.
                If Dictionary.Contains(Index) Then
                    Dictionary(Index) = value
                End If
            End Set
        End Property

        Default Public Property Item(TableName As String) As MyDatabaseTable
            Get
                Dim DE As DictionaryEntry
                Dim oTab As MyDatabaseTable
                ' Searches by table name, ignoring case, and returns the first match or Nothing.
                For Each DE In Me
                    oTab = DirectCast(DE.Value, MyDatabaseTable)
                    If oTab.TableName.ToUpper() = TableName.ToUpper() Then
                        Return oTab
                    End If
                Next
                Return Nothing
            End Get
            Set(value As MyDatabaseTable)
                Dim DE As DictionaryEntry
                Dim oTab As MyDatabaseTable
                For Each DE In Me
                    oTab = DirectCast(DE.Value, MyDatabaseTable)
                    If oTab.TableName.ToUpper() = TableName.ToUpper() Then
                        Dictionary(DE.Key) = value
                        Exit For
                    End If
                Next
            End Set
        End Property

#Region "Proprietes"
        Public Property Columns() As MyDatabaseColumns
            Get
                Return mColumns
            End Get
            Set(value As MyDatabaseColumns)
                mColumns = value
            End Set
        End Property

        Public Property PrimaryKeys() As MyPrimaryKeys
            Get
                Return mPrimaryKeys
            End Get
            Set(value As MyPrimaryKeys)
                mPrimaryKeys = value
            End Set
        End Property

        Public Property ForeignKeys() As MyForeignKeys
            Get
                Return mForeignKeys
            End Get
            Set(value As MyForeignKeys)
                mForeignKeys = value
            End Set
        End Property

        Public Property DefaultValues() As MyDefaultValues
            Get
                Return mDefaultValues
            End Get
            Set(value As MyDefaultValues)
                mDefaultValues = value
            End Set
        End Property

        Public Property CheckConstraints() As MyCheckConstraints
            Get
                Return mCheckConstraints
            End Get
            Set(value As MyCheckConstraints)
                mCheckConstraints = value
            End Set
        End Property

        Public Property Indexs() As Index.MyDatabaseIndexs
            Get
                Return mIndexs
            End Get
            Set(value As Index.MyDatabaseIndexs)
                mIndexs = value
            End Set
        End Property

        Public Property Requetes() As MyDatabaseRequetes
            Get
                Return mRequetes
            End Get
            Set(value As MyDatabaseRequetes)
                mRequetes = value
            End Set
        End Property

        Public Property Vues() As MyDatabaseVues
            Get
                Return mVues
            End Get
            Set(value As MyDatabaseVues)
                mVues = value
            End Set
        End Property

        ''' <summary>
        ''' Le répertoire parent de la base.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Path() As String
            Get
                Return mPath
            End Get
            Set(value As String)
                mPath = value
            End Set
        End Property

        ''' <summary>
        ''' Le nom de la base.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property DatabaseName() As String
            Get
                Return mDatabaseName
            End Get
            Set(value As String)
                mDatabaseName = value
            End Set
        End Property

        Public Property Encoding() As Encoding
            Get
                Return mEncoding
            End Get
            Set(value As Encoding)
                mEncoding = value
            End Set
        End Property

        ''' <summary>
        ''' Retourne le chemin du fichier system des tables de la base.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property FichierTABLES() As String
            Get
                Return mPath & "\SelrazoDB.Tables.selrazo"
            End Get
        End Property

        ''' <summary>
        ''' Retourne le nombre de fonds de cartes de toutes les tables de la base.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property CountFonds() As Integer
            Get
                Dim Cpt As Integer = 0
                Dim DE As DictionaryEntry
                Dim oTab As MyDatabaseTable
                For Each DE In Me
                    oTab = DirectCast(DE.Value, MyDatabaseTable)
                    ' Counts the tables for which HasMSH is True, not files.
                    If oTab.HasMSH() Then
                        Cpt = Cpt + 1
                    End If
                Next
                Return Cpt
            End Get
        End Property
#End Region

#Region "Header Methods"
        ''' <summary>
        ''' Fonction de connexion au serveur de manière sécurisée via PassWord et User.
        ''' </summary>
        ''' <param name="User"></param>
        ''' <param name="PWD"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Connect(ByVal User As String, ByVal PWD As String) As Boolean
        End Function

        ''' <summary>
        ''' Sélectionne la base de données.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <remarks></remarks>
        Public Sub Open(ByVal Path As String)
            ' Unlike the constructor, Open throws instead of creating the missing system files.
            If Directory.Exists(Path) Then
                If IsDatabase(Path) Then
                    Me.Path = Path
                    OpenDatabase()
                Else
                    Throw New MyDatabaseException("Le chemin " & Path & " ne contient pas de base de données.")
                End If
            Else
                Throw New MyDatabaseException("Le chemin " & Path & " est introuvable.")
            End If
        End Sub
#End Region

#Region "Gestion des tables"
        ''' <summary>
        ''' Appelle la fonction de reconstruction des index dans toutes les tables de la base.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ReconstruireIndexs()
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                oTab.ReconstruireIndexs()
            Next
        End Sub

        ''' <summary>
        ''' Appelle la fonction de sauvegarde de la base après un dump.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SaveAfterDump()
            SaveSystemFileTABLES()
            mColumns.SaveSystemFile()
        End Sub

        ''' <summary>
        ''' Ajoute une MyTable à la base avec un ID et la sauvegarde optionnelle du fichier TABLES de la base.
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <param name="T"></param>
        ''' <param name="save"></param>
        ''' <remarks></remarks>
        Public Sub Add(ID As Integer, T As MyDatabaseTable, save As Boolean)
            ' An ID already present is ignored without error.
            If Not Dictionary.Contains(ID) Then
                'Attache de la table et de ses variables
                If Count = 0 Then
                    Dim Iso As Encoding = Text.Encoding.GetEncoding("iso-8859-1")
                    If Iso.Equals(Encoding) AndAlso T IsNot Nothing AndAlso Not T.Table.EncodeIN.Equals(Iso) Then
                        Encoding = T.Table.EncodeIN
                    End If
                End If
                Dictionary.Add(ID, T)

                If T IsNot Nothing AndAlso T.Table IsNot Nothing Then
                    ' Columns are registered under the same ID used as the dictionary key. This
                    ' link lets the system files relate columns to tables.
                    mColumns.AddColumnsTable(ID, T.Table.VariablesAttributs(), save)
                End If

                ' After this step, every attached table uses the base encoding. A table in a
                ' different encoding is converted in place.
                If T IsNot Nothing AndAlso Not T.Table.EncodeIN.Equals(Encoding) Then
                    T.ChangeEncoding(Encoding)
                End If
                ' Save rewrites only the TABLES file. SaveAfterDump writes both TABLES and the
                ' column file.
                If save Then
                    SaveSystemFileTABLES()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Ajoute une MyTable à la base avec un Path et la sauvegarde optionnelle du fichier TABLES de la base.
        ''' </summary>
        ''' <param name="TableName"></param>
        ''' <remarks></remarks>
        Public Sub AddTable(TableName As String, Vars As MyVariables, IsNewTable As Boolean, Save As Boolean)
            ' Nothing happens when a table of that name exists, ignoring case.
            If Not TableExiste(TableName) Then
                If IsNewTable Then
                    ' A new table needs at least one variable. Its file is created in the base
                    ' encoding, written and closed before MyDatabaseTable opens it.
                    If Vars IsNot Nothing Then
                        If Vars.Count > 0 Then
                            Dim oTabNew As MyTable = New MyTable()
                            oTabNew.EncodeIN = Encoding
                            oTabNew.NouveauFichier = mPath & "\" & TableName & ".selrazo"
                            oTabNew.InitTab(Vars)
                            oTabNew.RempliFin()
                            oTabNew.CloseTable()

                            Dim NewTableID As Integer = GetFreeID()
                            Dim NewDTable As MyDatabaseTable = New MyDatabaseTable(Me, NewTableID, TableName)
                            Add(NewTableID, NewDTable, Save)
                        End If
                    End If
                Else
                    ' An existing file is attached only if it has at least one variable.
                    If File.Exists(Path & "\" & TableName & ".selrazo") Then
                        Dim oTab As MyTable = New MyTable()
                        oTab.Fichier = mPath & "\" & TableName & ".selrazo"
                        If oTab.VariablesAttributs() IsNot Nothing Then
                            If oTab.VariablesAttributs().Count <> 0 Then
                                Dim NewTableID As Integer = GetFreeID()
                                Dim NewDTable As MyDatabaseTable = New MyDatabaseTable(Me, NewTableID, TableName)
                                Add(NewTableID, NewDTable, Save)
                            End If
                        End If
                        oTab.CloseTable()
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Attache une table temporaire.
        ''' </summary>
        ''' <param name="T"></param>
        ''' <param name="TempName"></param>
        ''' <remarks></remarks>
        Public Sub AttacheTableTemporaire(T As MyTable, TempName As String)
            ' Neither this method nor AttacheTablePourTraitementTemporaire registers columns or
            ' rewrites TABLES. The two differ only in the last constructor argument.
            Dim ID As Integer = GetFreeID()
            Dim oTab As New MyDatabaseTable(Me, ID, T, TempName, True)
            Dictionary.Add(ID, oTab)
        End Sub

        ''' <summary>
        ''' Attache un table pour traitement temporaire.
        ''' </summary>
        ''' <param name="T"></param>
        ''' <param name="TableName"></param>
        ''' <remarks></remarks>
        Public Sub AttacheTablePourTraitementTemporaire(T As MyTable, TableName As String)
            Dim ID As Integer = GetFreeID()
            Dim oTab As New MyDatabaseTable(Me, ID, T, TableName, False)
            Dictionary.Add(ID, oTab)
        End Sub

        ''' <summary>
        ''' Supprime toutes les tables temporaires de la base.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearTemporaryTables()
            ' IDs are collected first and deleted in a second loop. Removing entries from the
            ' dictionary while enumerating it would invalidate the enumerator.
            Dim AL As New ArrayList

            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                If oTab.IsTemporaire Then
                    AL.Add(oTab.ID)
                End If
            Next
            Dim oTabX As MyDatabaseTable
            For i = 0 To AL.Count - 1
                oTabX = CType(Me.Item(AL(i)), MyDatabaseTable)
                ' Files are deleted and TABLES is not saved for each table. SaveAfterDump then
                ' rewrites TABLES and the column file once.
                DeleteTABLE(oTabX.TableName, False, False)
            Next
            SaveAfterDump()
            onChange()
        End Sub

        ''' <summary>
        ''' Supprime toutes les tables temporaires de la base à part 1.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ClearTemporaryTables(Except As String)
            Dim AL As New ArrayList

            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                ' The table name is upper-cased before the comparison, so Except matches only when
                ' it is given in upper case.
                If oTab.IsTemporaire And oTab.TableName.ToUpper <> Except Then
                    AL.Add(oTab.ID)
                End If
            Next
            Dim oTabX As MyDatabaseTable
            For i = 0 To AL.Count - 1
                oTabX = CType(Me.Item(AL(i)), MyDatabaseTable)
                DeleteTABLE(oTabX.TableName, False, False)
            Next
            SaveAfterDump()
            onChange()
        End Sub

        ''' <summary>
        ''' Ajoute tous les fichiers de type ".selrazo" du répertoire dans la base MyDatabase.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ImportTables()
            Dim Res() As FileInfo
            Dim DI As DirectoryInfo = New DirectoryInfo(Path)
            Res = DI.GetFiles("*.selrazo")

            Dim Cpt As Integer = 0
            For i = 0 To Res.Length - 1
                Dim FileInfo As FileInfo = Res(i)
                ' Files whose names start with "SELRAZODB." are skipped, and so are names already
                ' attached. TABLES and the column file are saved once, after the loop.
                If Not FileInfo.Name.ToUpper.StartsWith("SELRAZODB.") Then
                    Dim TableName As String = FileInfo.Name
                    If TableName.ToUpper.EndsWith(".SELRAZO") Then
                        TableName = TableName.Remove(TableName.Length - 8, 8)
                    End If
                    If Not TableExiste(TableName) Then
                        AddTable(TableName, Nothing, False, False)
                        Cpt = Cpt + 1
                    End If
                End If
            Next

            SaveSystemFileTABLES()
            Columns.SaveSystemFile()
        End Sub

        ''' <summary>
        ''' Supprime la table de la base.
        ''' </summary>
        ''' <param name="TABLE_Name"></param>
        ''' <remarks></remarks>
        Public Sub DeleteTABLE(TABLE_Name As String, ExcludeOnly As Boolean, Save As Boolean)
            ' An unknown name does nothing. The lookup ignores case.
            Dim oTab As MyDatabaseTable = Me(TABLE_Name)
            If oTab IsNot Nothing Then
                ' Indexes, keys, checks and defaults are cleared by the table's ID while the ID is
                ' still known, before the entry is removed.
                Indexs.ClearIndex(oTab.ID)
                PrimaryKeys.ClearPrimary(oTab.ID)
                ForeignKeys.ClearForeign(oTab.ID)
                CheckConstraints.ClearCheck(oTab.ID)
                DefaultValues.ClearDefault(oTab.ID)

                Dictionary.Remove(oTab.ID)

                ' The table is closed before its files are deleted. With ExcludeOnly True, the
                ' table is only detached and its files stay on disk.
                oTab.Table.CloseTable()
                If Not ExcludeOnly Then
                    oTab.DeleteFiles()
                End If
                If Save Then
                    SaveSystemFileTABLES()
                End If
            End If
        End Sub

        ''' <summary>
        ''' Renvoi l'état de la base sous forme d'ArrayList.
        ''' </summary>
        ''' <param name="Comparer"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function toArray(ByVal Comparer As System.Collections.IComparer) As ArrayList
            Dim AL As ArrayList = New ArrayList()

            Dim DE As DictionaryEntry
            For Each DE In Me
                AL.Add(DE.Value)
            Next

            ' The caller receives a new list sorted by the given comparer. The default overload
            ' uses MyDatabaseTableComparer.
            AL.Sort(Comparer)

            Dim SortedList As ArrayList = New ArrayList()

            For i = 0 To AL.Count - 1
                SortedList.Add(AL(i))
            Next
            Return SortedList
        End Function
        Public Function toArray() As ArrayList
            Return toArray(New MyDatabaseTableComparer)
        End Function

        Public Sub ChangeEncoding(Enc As Encoding)
            Me.Encoding = Enc
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                oTab.ChangeEncoding(Enc)
            Next
            ' The base encoding is set before the tables are converted. The parent's system file
            ' is saved after all tables have been converted.
            Me.oParent.SaveSystemFile(False)
        End Sub
#End Region

#Region "Methods Status"
        ''' <summary>
        ''' Retourne la taille de la base en octets.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSize() As Long
            ' The sum of GetSize over all attached tables, in bytes. The three methods below sum
            ' the tables, the map backgrounds and the indexes in the same way.
            Dim Res As Long = 0

            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                Res = Res + oTab.GetSize()
            Next
            Return Res
        End Function

        ''' <summary>
        ''' Retourne la taille de la base en octets des tables.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSizeTables() As Long
            Dim Res As Long = 0
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                Res = Res + oTab.GetSizeTable()
            Next
            Return Res
        End Function

        ''' <summary>
        ''' Retourne la taille de la base en octets des fonds de cartes.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSizeFondDeCartes() As Long
            Dim Res As Long = 0
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                Res = Res + oTab.GetSizeFondDeCarte()
            Next
            Return Res
        End Function

        ''' <summary>
        ''' Retourne la taille de la base en octets des indexs.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetSizeIndexs() As Long
            Dim Res As Long = 0
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Me
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                Res = Res + oTab.GetSizeIndexs()
            Next
            Return Res
        End Function
#End Region

#Region "Methodes statiques"
        ''' <summary>
        ''' Supprime tous les fichiers system de la base.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function DeleteSystemFiles() As Boolean
            If File.Exists(Path & "\SelrazoDB.Tables.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Tables.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Columns.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Columns.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Index.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Index.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Primary.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Primary.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Foreign.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Foreign.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Default.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Default.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Check.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Check.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Requetes.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Requetes.selrazo")
            End If

            If File.Exists(Path & "\SelrazoDB.Vues.selrazo") Then
                File.Delete(Path & "\SelrazoDB.Vues.selrazo")
            End If
            Return True
        End Function

        ''' <summary>
        ''' Retourne TRUE si le path donné contient tout le système d'une base de données, FALSE sinon.
        ''' </summary>
        ''' <param name="Path"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsDatabase(Path As String) As Boolean
            ' True only when the folder exists and all nine system files are present.
            If Directory.Exists(Path) Then
                If Not File.Exists(Path & "\SelrazoDB.Tables.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Columns.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Index.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Primary.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Foreign.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Default.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Check.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Requetes.selrazo") Then
                    Return False
                End If

                If Not File.Exists(Path & "\SelrazoDB.Vues.selrazo") Then
                    Return False
                End If
            Else
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Ouvre la database.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OpenDatabase()
            ' Order matters here. Tables are loaded first. SetVariablesVues reads both mVues and
            ' mColumns, so it must run after both are created.
            OpenDatabaseTables()
            mVues = New MyDatabaseVues(Me)

            mColumns = New MyDatabaseColumns(Me)
            SetVariablesVues()

            mIndexs = New Index.MyDatabaseIndexs(Me)
            mPrimaryKeys = New MyPrimaryKeys(Me)
            mForeignKeys = New MyForeignKeys(Me)
            mDefaultValues = New MyDefaultValues(Me)
            mCheckConstraints = New MyCheckConstraints(Me)

            mRequetes = New MyDatabaseRequetes(Me)
        End Sub

        ''' <summary>
        ''' Actualise les variables des vues.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub SetVariablesVues()
            'On met à jours toutes les variables des vues aprés le chargement de celles ci.
            Dim AL As ArrayList = Columns.toArray()
            Dim DE As DictionaryEntry
            Dim oView As MyDatabaseVue
            For Each DE In mVues
                oView = DirectCast(DE.Value, MyDatabaseVue)
                ' Only views that still have no variables are filled. Their variables come from
                ' the columns whose VueID equals the view's ID, in the order Columns.toArray
                ' returns them.
                If oView.Variables.Count = 0 Then
                    Dim i As Integer = 0
                    For i = 0 To AL.Count - 1
                        Dim oColumn As MyDatabaseColumn = AL(i)
                        If oColumn.VueID = oView.ID_OBJECT Then
                            Dim tv As MyVariable.TypeDeVariable
                            Try
                                ' The type name is parsed ignoring case. A name that is not a
                                ' TypeDeVariable member makes the variable Covariant.
                                tv = [Enum].Parse(GetType(MyVariable.TypeDeVariable), oColumn.ColumnType, True)
                            Catch ex As Exception
                                tv = MyVariable.TypeDeVariable.Covariant
                            End Try
                            oView.Variables.Add(oColumn.ColumnName, tv, "", "")
                        End If
                    Next
                End If
            Next
        End Sub

        ''' <summary>
        ''' Ouvre les tables de la base depuis le fichier system TABLES.
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OpenDatabaseTables()
            ' The dictionary is emptied first, so reopening reloads from TABLES instead of adding
            ' duplicate entries.
            Clear()

            Dim oTabTABLES As MyTable = New MyTable
            oTabTABLES.Fichier = FichierTABLES

            'Ouverture de TABLES.
            Dim i As Integer
            Dim TableID As String
            Dim TableNAME As String
            Dim LI() As String
            ' Any exception ends the read at that row with no message. Tables already added stay
            ' attached, and later rows are not read.
            Try
                ' Rows are read from 1 to N. A row is skipped and reported when its ID is not
                ' numeric, is already used, has no matching file, or names a table already loaded.
                For i = 1 To oTabTABLES.N
                    LI = oTabTABLES.RecupLigneTexte(i)
                    TableID = LI(0)
                    TableNAME = LI(1)
                    'Vérifier l'ID
                    If IsNumeric(TableID) Then
                        'Vérifier l'existance de l'ID
                        If Not Dictionary.Contains(CInt(TableID)) Then
                            'Vérifier l'existance de la table
                            If File.Exists(Path & "\" & TableNAME & ".selrazo") Then
                                If Not TableExiste(TableNAME) Then
                                    Dim Table As MyDatabaseTable = New MyDatabaseTable(Me, CInt(TableID), TableNAME)
                                    ' Encodings are compared by BodyName, ignoring case. A table
                                    ' whose encoding differs is converted to the base encoding
                                    ' while opening, and a warning is sent to the parent.
                                    If Table.Table.EncodeIN.BodyName.ToUpper <> Encoding.BodyName.ToUpper Then
                                        Dim OldEncodingName As String = Table.Table.EncodeIN.BodyName
                                        Table.ChangeEncoding(Encoding)
                                        onMessageAttention("Changement de l'encodage de la table " & Table.TableName)
                                        onMessageAttention("Ancien encodage : " & OldEncodingName & " ;  Nouvel encodage : " & Encoding.BodyName & ".")
                                    End If

                                    Dictionary.Add(CInt(TableID), Table)
                                Else
                                    onMessageErreur("Problème dans la table système TABLES: Ligne " & i.ToString & ", ID = " & TableID & ". La table " & TableNAME & " existe déjà en base.")
                                End If
                            Else
                                onMessageErreur("Problème dans la table système TABLES: Ligne " & i.ToString & ", ID = " & TableID & ". La table " & TableNAME & " est introuvable.")
                            End If
                        Else
                            onMessageErreur("Problème dans la table système TABLES: Ligne " & i.ToString & ", ID = " & TableID & " en doublon")
                        End If
                    Else
                        onMessageErreur("Problème dans la table système TABLES: Ligne " & i.ToString & ", ID = " & TableID)
                    End If
                Next
            Catch ex As Exception

            End Try
            oTabTABLES.CloseTable()
        End Sub

        ''' <summary>
        ''' Enregistre le système de la base dans le fichier system TABLES.
        ''' </summary>
        ''' <remarks></remarks>
        Friend Sub SaveSystemFileTABLES()
            Dim oTabTABLES As MyTable = New MyTable
            oTabTABLES.NouveauFichier = GetFreeFile("TEMP", "_Tables", ".selrazo")

            Dim Vars As MyVariables = GetStructureTABLES()
            oTabTABLES.InitTab(Vars)

            Try
                Dim LI(2) As String
                ' Rows are written in the order given by MyIDatabaseComparer.
                Dim AL As ArrayList = toArray(New MyIDatabaseComparer)

                Dim i As Integer
                Dim oTab As MyDatabaseTable
                For i = 0 To AL.Count - 1
                    oTab = DirectCast(AL(i), MyDatabaseTable)
                    LI(0) = (oTab.ID).ToString()
                    LI(1) = oTab.TableName
                    Vars.SetValues(LI)
                    oTabTABLES.RempliTab(Vars, False)
                Next

                oTabTABLES.RempliFin()
                oTabTABLES.CloseTable()

                ' The new TABLES file is built under a temporary name and copied over the real one
                ' only after it is complete. If any step throws, the real TABLES file is left as
                ' it was and the temporary file is deleted.
                File.Copy(oTabTABLES.Fichier, FichierTABLES, True)
                File.Delete(oTabTABLES.Fichier)
                ' Observers are notified only after TABLES has been replaced.
                onChange()
            Catch ex As Exception
                oTabTABLES.RempliFin()
                oTabTABLES.CloseTable()
                File.Delete(oTabTABLES.Fichier)
            End Try
        End Sub

        ''' <summary>
        ''' Retourne la structure système du fichier TABLES.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetStructureTABLES() As MyVariables
            ' This structure is used both to create and to rewrite TABLES. OpenDatabaseTables
            ' reads the ID from column 0 and the name from column 1, so the column order must stay
            ' the same.
            Dim Vars As MyVariables = New MyVariables
            Vars.Add("TABLE_ID", MyVariable.TypeDeVariable.Entier, "0", "")
            Vars.Add("TABLE_NAME", MyVariable.TypeDeVariable.Texte, "", "", 256)
            Return Vars
        End Function

        Public Sub Rename(Newname As String)
            ' Name clashes are checked against the other databases of the parent, which also
            ' performs the rename.
            If Not oParent.DatabaseExiste(Newname) Then
                oParent.RenameDB(DatabaseName, Newname)
            Else
                Throw New MyDatabaseException("La table " & Newname & " existe déjà dans la base.")
            End If
        End Sub

        ''' <summary>
        ''' Retourne le nom de la table depuis son ID.
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTableNameByID(ID As Integer) As String
            ' Returns an empty string when the ID is not attached.
            If Dictionary.Contains(ID) Then
                Dim oTab As MyDatabaseTable = Me(ID)
                Return oTab.TableName
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Retourne TRUE si une table portant le nom donné existe.
        ''' </summary>
        ''' <param name="TableName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function TableExiste(TableName As String) As Boolean
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            ' The name comparison ignores case.
            For Each DE In Dictionary
                oTab = Item(DE.Key)
                If oTab.TableName.ToUpper() = TableName.ToUpper() Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Retourne TRUE si une table portant le chemin complet donné existe.
        ''' </summary>
        ''' <param name="FullPath"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function TableFilenameExiste(FullPath As String) As Boolean
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Dictionary
                oTab = Item(DE.Key)
                ' The expected path is rebuilt as Path & "\" & name & ".SELRAZO" and compared
                ' ignoring case. Example: with Path "C:\Data", table Clients matches
                ' "c:\data\clients.selrazo". A path written in another form, such as a relative
                ' path, does not match.
                If Path.ToUpper & "\" & oTab.TableName.ToUpper & ".SELRAZO" = FullPath.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Retourne la table appartenant à la base de chemin donné.
        ''' </summary>
        ''' <param name="FullPath"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetTableFromFilename(FullPath As String) As MyDatabaseTable
            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Dictionary
                oTab = Item(DE.Key)
                ' Uses the same path comparison as TableFilenameExiste.
                If Path.ToUpper & "\" & oTab.TableName.ToUpper & ".SELRAZO" = FullPath.ToUpper Then
                    Return oTab
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Retourne TRUE si l'ID est déjà affecté à une table dans la base.
        ''' </summary>
        ''' <param name="ID"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function KeyExiste(ID As Integer) As Boolean
            Return Contains(ID)
        End Function
        Public Function Contains(ID As Integer) As Boolean
            Return Dictionary.Contains(ID)
        End Function

        ''' <summary>
        ''' Retourne un ID disponible pour une nouvelle table de la base.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function GetFreeID() As Integer
            ' Returns the smallest positive ID not in use, so freed IDs are reused. Example: with
            ' tables 1, 2 and 4, the next ID is 3.
            Dim AlreadyRecup As Boolean = False
            Dim TableID As Integer = 1
            While Not AlreadyRecup
                If Not Dictionary.Contains(TableID) Then
                    Return TableID
                End If
                TableID = TableID + 1
            End While
            Return -1
        End Function

        ''' <summary>
        ''' Execute une requete.
        ''' </summary>
        ''' <param name="sql"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ExecuteQueury(ByVal sql As String) As MyTable
            Return Nothing
        End Function

        ''' <summary>
        ''' Execute une requete sans retour.
        ''' </summary>
        ''' <param name="sql"></param>
        ''' <remarks></remarks>
        Public Sub ExecuteNonQueury(ByVal sql As String)

        End Sub
#End Region

#Region "Dump"
        ''' <summary>
        ''' Method de sauvegarde de la table entière.
        ''' </summary>
        ''' <param name="FW">Le fichier : BinaryWriter classique.</param>
        ''' <param name="WithData">Spécifie si les données sont à intégrer au dump ou pas, enter une table vide ou pas.</param>
        ''' <param name="WithDrop">Indique si le dump doit inclure les drops avant d'insérer des inserts.</param>
        ''' <param name="Buffer">Précise la valeur du buffer de PACK et Perform.</param>
        ''' <remarks></remarks>
        Public Sub Dump(FW As BinaryWriter, WithData As Boolean, WithDrop As Boolean, WithDataBase As Boolean, WithSql As Boolean, Buffer As Integer)
            'On sauvegarde la base.
            If WithDataBase Then
                ' The database header, with its optional drop, is written only when WithDataBase
                ' is set.
                Dim BufferDB = ""
                If WithDrop Then
                    BufferDB = BufferDB & Me.GetDropSyntaxe() & vbCrLf
                End If

                BufferDB = BufferDB & "Restore Database " & DatabaseName & " Path '" & Path & "' ;" & vbCrLf
                ' BinaryWriter.Write(String) writes a length prefix before the encoded text. The
                ' dump file is therefore not plain text, and whatever reads it must read strings
                ' the same way.
                FW.Write(BufferDB)
            End If

            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            ' Tables are written in dictionary order, not sorted. Views follow all tables.
            For Each DE In Dictionary
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                oTab.Dump(FW, WithData, WithDrop, WithSql, Buffer)
            Next

            Dim DE2 As DictionaryEntry
            Dim oView As MyDatabaseVue
            For Each DE2 In mVues
                oView = DirectCast(DE2.Value, MyDatabaseVue)
                FW.Write(oView.GetCreateSyntaxe(WithDrop) & vbCrLf & vbCrLf)
            Next
        End Sub
#End Region


#Region "MSG"
        ''' <summary>
        ''' Appel à la fonction onMessage de la classe parente avec un message d'erreur.
        ''' </summary>
        ''' <param name="msg"></param>
        ''' <remarks></remarks>
        Friend Sub onMessageErreur(msg As String)
            ' Example of the message sent: "ERREUR :" & tab & "Base1, " followed by the text.
            oParent.onMessage("ERREUR :" & vbTab & mDatabaseName & ", " & msg)
        End Sub

        ''' <summary>
        ''' Appel à la fonction onMessage de la classe parente avec un message d'attention.
        ''' </summary>
        ''' <param name="msg"></param>
        ''' <remarks></remarks>
        Friend Sub onMessageAttention(msg As String)
            oParent.onMessage("ATTENTION :" & vbTab & mDatabaseName & ", " & msg)
        End Sub

        Friend Sub onChange()
            ' While LockChange is True, changes are not passed to the parent.
            If Not LockChange Then
                oParent.onChange(Me)
            End If
        End Sub

        Public Sub onCompile(Code As String, Silent As Boolean, Forced As Boolean) Implements IDatabaseObject.onCompile
            oParent.onCompile(Code, Silent, Forced)
        End Sub

        Public Sub onCopieFicSansDecomp(TabIn As String, TabOut As String, KeepVars As String) Implements IDatabaseObject.onCopieFicSansDecomp
            oParent.onCopieFicSansDecomp(TabIn, TabOut, KeepVars)
        End Sub

        Public Sub onExporterTable(Path As String) Implements IDatabaseObject.onExporterTable
            oParent.onExporterTable(Path)
        End Sub

        Public Sub onProprietesTable(Path As String) Implements IDatabaseObject.onProprietesTable
            oParent.onProprietesTable(Path)
        End Sub

        Public Sub onEditeurDeLigne(NumLigne As Integer) Implements IDatabaseObject.onEditeurDeLigne
            oParent.onEditeurDeLigne(NumLigne)
        End Sub
#End Region

#Region "IDatabaseObject"
        Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
            Get
                Return ID
            End Get
            Set(value As Integer)
                ID = value
            End Set
        End Property

        ''' <summary>
        ''' Affiche la fenetre de la liste des tables de la base
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
            Dim F As Formes.Database.ListeTables = New Formes.Database.ListeTables(Me)
            F.ShowDialog()
        End Sub

        Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
            Get
                Return mTypeDBObjet
            End Get
        End Property

        Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
            Dim Buff As String = "Drop Database " & DatabaseName & ";"
            Return Buff
        End Function

        Public Function GetCreateSyntaxe(WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
            Dim Buff As String = ""
            If WithDrop Then
                Buff = Buff & Me.GetDropSyntaxe() & vbCrLf
            End If

            ' The script creates the database, then each table followed by its constraints, then
            ' the views.
            Buff = Buff & "Create Database " & DatabaseName & " Path '" & Path & "' ;" & vbCrLf

            Dim DE As DictionaryEntry
            Dim oTab As MyDatabaseTable
            For Each DE In Dictionary
                oTab = DirectCast(DE.Value, MyDatabaseTable)
                Buff = Buff & oTab.GetCreateSyntaxe(WithDrop) & vbCrLf
                Buff = Buff & oTab.GetSyntaxeContrainte(Nothing, WithDrop, True, 1024) & vbCrLf & vbCrLf
            Next

            Dim DE2 As DictionaryEntry
            Dim oView As MyDatabaseVue
            For Each DE2 In mVues
                oView = DirectCast(DE2.Value, MyDatabaseVue)
                Buff = Buff & oView.GetCreateSyntaxe(WithDrop) & vbCrLf & vbCrLf
            Next

            Return Buff
        End Function
#End Region
    End Class
End Namespace
