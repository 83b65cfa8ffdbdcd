' Keeps the declared databases in a dictionary keyed by integer ID. The list is loaded from a
' system table in the SOURCES library folder and written back after each add, delete or rename.
' The constructor reads that folder from the configuration libraries and calls Open. Open seeds a
' SOURCES entry when the system file is missing, then reloads the whole list on a background
' thread through OpenSystemFile. AddDB, DeleteDB and RenameDB each update the dictionary, the two
' optional explorer trees and the events, then call SaveSystemFile. Lookups by name or path scan
' every entry and compare upper-cased strings, and the comparer at the end sorts databases by name
' without regard to case.
Imports System.IO
Imports System.Text
Imports Selrazo.Parseur
Imports Selrazo.Parseur.MyVariable
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations

Namespace Database

    ''' <summary>
    ''' collection des bases de données déclarées
    ''' </summary>
    Public Class MyDatabases
        Inherits DictionaryBase
        Implements IDatabaseObject

        ''' <summary>
        ''' Index is a dictionary key, which is a database ID from GetFreeID or the system file, not
        ''' a position in the collection.
        ''' </summary>
        Default Public Property Item(ByVal Index As Integer) As MyDatabase
            Get
                Try
                    ' A missing ID leaves the underlying hashtable returning Nothing, so the
                    ' getter gives Nothing rather than an error for unknown IDs.
                    Return DirectCast(Dictionary(Index), MyDatabase)
                Catch ex As Exception
                End Try
                Return Nothing
            End Get
            Set(ByVal Value As MyDatabase)
                ' The setter only replaces an existing ID and never adds one; new databases must
                ' go through AddDB so the trees, events and system file stay in step.
                If Dictionary.Contains(Index) Then
                    Dictionary(Index) = Value
                End If
            End Set
        End Property

        ''' <summary>
        ''' Looks a database up by name, case-insensitively; for example "sources" finds "SOURCES".
        ''' It returns the first match, or Nothing when no name matches.
        ''' </summary>
        Default Public Property Item(ByVal DB_Name As String) As MyDatabase
            Get
                Dim CurrentEntry As DictionaryEntry
                Dim DB As MyDatabase
                Dim myEnumerator As IDictionaryEnumerator = GetEnumerator()
                While myEnumerator.MoveNext()
                    CurrentEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                    DB = DirectCast(CurrentEntry.Value, MyDatabase)
                    If DB.DatabaseName.ToUpper = DB_Name.ToUpper Then
                        Return DB
                    End If
                End While
                Return Nothing
            End Get
            Set(ByVal Value As MyDatabase)
                Dim CurrentEntry As DictionaryEntry
                Dim DB As MyDatabase
                Dim myEnumerator As IDictionaryEnumerator = GetEnumerator()
                While myEnumerator.MoveNext()
                    CurrentEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                    DB = DirectCast(CurrentEntry.Value, MyDatabase)
                    If DB.DatabaseName.ToUpper = DB_Name.ToUpper Then
                        ' The value is stored under the key of the matching entry, so the ID is
                        ' kept; when no name matches, nothing is stored.
                        Dictionary(CurrentEntry.Key) = Value
                        Exit Property
                    End If
                End While
            End Set
        End Property

        Public Event Message(ByVal msg As String)
        Public Event HasChange()
        ''' <summary>
        ''' Stays True until the first background load finishes; while it is True, onMessage
        ''' suppresses Message events, so problems reported by that first OpenSystemFile pass are
        ''' not raised.
        ''' </summary>
        Public IsLoad As Boolean = True

        Public ReadOnly Property Fichier() As String
            Get
                ' This is the same path that Open tests, built from the SOURCES library folder;
                ' OpenSystemFile reads it and SaveSystemFile overwrites it.
                Return mPath + "\SelrazoDB.Databases.selrazo"
            End Get
        End Property

        Public Property Tree1() As IDatabaseExplo
            Get
                Return mTree1
            End Get
            Set(ByVal value As IDatabaseExplo)
                mTree1 = value
            End Set
        End Property

        Public Property Tree2() As IDatabaseExplo
            Get
                Return mTree2
            End Get
            Set(ByVal value As IDatabaseExplo)
                mTree2 = value
            End Set
        End Property

#Region "Declaration variables locales"
        Private mPath As String
        Private mTree1 As IDatabaseExplo
        Private mTree2 As IDatabaseExplo
#End Region

        Public Sub New()
            ' The SOURCES library path fixes both where the system file lives and the folder of
            ' the default database.
            mPath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Item("SOURCES")
            '-> charge la liste des databases définies dans le fichier de config
            Open()
        End Sub

        ''' <summary>
        ''' ouverture du fichier config ou étude du repertoire des sources
        ''' </summary>
        Public Function Open()
            ' When the SOURCES folder does not exist, nothing is loaded, IsLoad stays True and
            ' FinChargement is never raised.
            If Directory.Exists(mPath) Then
                If File.Exists(mPath + "\SelrazoDB.Databases.selrazo") = False Then
                    ' With no system file yet, registering SOURCES makes AddDB call
                    ' SaveSystemFile, which creates the file; the reload below then clears the
                    ' dictionary and reads that entry back.
                    AddDB("SOURCES", mPath, True, "iso-8859-1")
                End If
                ' The load runs as a background thread, so the constructor returns before the list
                ' is filled; callers should wait for FinChargement or check IsLoad before relying
                ' on the contents.
                Dim Th = New Threading.Thread(AddressOf StartOpenAsync)
                Th.Name = "ChargeBDD"
                Th.IsBackground = True
                Th.Start()
            End If
        End Function

        Public Event FinChargement()

        Public Sub StartOpenAsync()
            OpenSystemFile()
            ' IsLoad is cleared before FinChargement is raised, so handlers of that event already
            ' receive later Message events.
            IsLoad = False
            RaiseEvent FinChargement()
        End Sub

        Public Sub AddDB(ByVal DB_Name As String, ByVal Path As String, ByVal IsImportTables As Boolean, ByVal BodyName As String)
            ' A name that already exists, in any case, makes the call a no-op, so no duplicate
            ' names enter the dictionary or the system file.
            If DatabaseExiste(DB_Name) Then Exit Sub
            ' The ID is taken before the database is built so the same value is both the
            ' dictionary key and the ID given to MyDatabase.
            Dim ID As Integer = GetFreeID()
            ' The name is registered as an upper-cased library entry and the configuration is
            ' saved, but only when no library of that name exists yet.
            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(DB_Name) Then
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Add(DB_Name.ToUpper, Path)
                Selrazo.Config.Configuration.MyCONFIG.Save()
            End If
            ' An existing database folder is opened with a code page number, while any other path
            ' goes to CreateDB with the encoding name as given.
            If MyDatabase.IsDatabase(Path) = True Then

                Dim myDb As MyDatabase
                Dim coding As Encoding
                Try
                    ' An encoding name the platform does not know falls back to ISO-8859-1 instead
                    ' of failing the add.
                    coding = Encoding.GetEncoding(BodyName)
                Catch ex As Exception
                    coding = Encoding.GetEncoding("iso-8859-1")
                End Try

                myDb = New MyDatabase(Me, ID, DB_Name, Path, coding.CodePage)
                Dictionary.Add(ID, myDb)
                If IsImportTables Then
                    myDb.ImportTables()
                End If

                ' Either tree may be unset, for example during the constructor, in which case only
                ' the dictionary and the AddDatabase event see the new base.
                If Tree1 IsNot Nothing Then
                    Tree1.AddBase(myDb)
                End If
                If Tree2 IsNot Nothing Then
                    Tree2.AddBase(myDb)
                End If
                onAddDatabase(myDb)

            Else
                Dim myDb As MyDatabase
                myDb = MyDatabase.CreateDB(Me, ID, DB_Name, Path, BodyName)
                Dictionary.Add(ID, myDb)
                If IsImportTables Then
                    myDb.ImportTables()
                End If

                If Tree1 IsNot Nothing Then
                    Tree1.AddBase(myDb)
                End If
                If Tree2 IsNot Nothing Then
                    Tree2.AddBase(myDb)
                End If
                onAddDatabase(myDb)
            End If
            ' Saving with RefreshTree True also makes onChange refresh both trees completely and
            ' raise HasChange.
            SaveSystemFile(True)
        End Sub

        Public Sub DeleteDB(ByVal DB_Name As String, ByVal ExcludeOnly As Boolean, ByVal Save As Boolean)
            Dim DB As MyDatabase
            DB = Item(DB_Name)
            If DB Is Nothing Then Exit Sub
            Dim CurrentEntry As DictionaryEntry
            Dim Table As MyDatabaseTable
            ' With ExcludeOnly True the database is only dropped from this list, the trees and the
            ' system file, and its tables and files are left on disk.
            If Not ExcludeOnly Then
                ' Table IDs are gathered first so the enumeration of DB has finished before any
                ' DeleteTABLE call runs on it.
                Dim ListNumTable As New ArrayList
                Dim myEnumerator As IDictionaryEnumerator = DB.GetEnumerator()
                While myEnumerator.MoveNext()
                    CurrentEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                    Table = DirectCast(CurrentEntry.Value, MyDatabaseTable)
                    ListNumTable.Add(Table.ID)
                End While
                For i As Integer = 0 To ListNumTable.Count - 1
                    Table = DB.Item(ListNumTable.Item(i))
                    DB.DeleteTABLE(Table.TableName, ExcludeOnly, Save)
                Next
                '-> supprime les fichiers systeme 
                DB.DeleteSystemFiles()
            End If

            ' Removal is by ID, which DeleteDB found through the case-insensitive name lookup.
            Dictionary.Remove(DB.ID)
            If Tree1 IsNot Nothing Then
                Tree1.RemoveBase(DB)
            End If
            If Tree2 IsNot Nothing Then
                Tree2.RemoveBase(DB)
            End If
            onRemoveDatabase(DB)
            SaveSystemFile(True)
        End Sub

        Public Sub RenameDB(ByVal OldName As String, ByVal NewName As String)
            ' Renaming needs the old name to exist and the new name to be free, both checked
            ' case-insensitively; otherwise nothing changes.
            If Not DatabaseExiste(OldName) Then Exit Sub
            If DatabaseExiste(NewName) Then Exit Sub
            ' The configuration library entry is renamed in upper case when it exists; unlike
            ' AddDB, no configuration save is called here.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist(OldName) Then
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Rename(OldName.ToUpper, NewName.ToUpper)
            End If
            Dim myDB As MyDatabase
            myDB = Me.Item(OldName)
            ' The dictionary key stays the same, so only the name changes; Refresh is raised and
            ' the system file is rewritten with the new name.
            myDB.DatabaseName = NewName
            onRefresh()
            SaveSystemFile(True)
        End Sub

        ''' <summary>
        ''' Returns a new sorted list of the databases; the dictionary itself is not reordered.
        ''' Empty input gives an empty list.
        ''' </summary>
        Public Overloads Function toArray(ByVal Comparer As IComparer) As ArrayList
            Dim a As New ArrayList
            Dim CurrentEntry As DictionaryEntry
            Dim myEnumerator As IDictionaryEnumerator = GetEnumerator()
            While myEnumerator.MoveNext()
                CurrentEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                a.Add(CurrentEntry.Value)
            End While
            a.Sort(Comparer)
            Dim b As New ArrayList
            For i As Integer = 0 To a.Count - 1
                b.Add(a(i))
            Next
            Return b
        End Function

        ''' <summary>
        ''' The default ordering is by database name, case-insensitive, through MyDatabasesComparer.
        ''' </summary>
        Public Overloads Function toArray() As ArrayList

            Return toArray(New MyDatabasesComparer)

        End Function

        '-> appel de la boite de dialogue pour la création d'une base vide
        Public Sub SetProprietes() Implements IDatabaseObject.SetProprietes
            ' The dialog receives this collection so it can add the base it creates.
            Dim DBF As New Formes.Database.CreateBase(Me)
            DBF.ShowDialog()
        End Sub

        '-> appel de la boite de dialogue pour la création d'une base vide
        '-> en défini le chemin
        Public Sub SetProprietes(ByVal Path As String)
            Dim DBF As New Formes.Database.CreateBase(Me, Path)
            DBF.ShowDialog()
        End Sub

        ''' <summary>
        ''' teste si la base existe déjà
        ''' </summary>
        ''' <param name="Base">Nom de la base à tester</param>
        Public Function DatabaseExiste(ByVal Base As String) As Boolean
            Dim CurrentEntry As DictionaryEntry
            Dim DB As MyDatabase
            Dim myEnumerator As IDictionaryEnumerator = Dictionary.GetEnumerator()
            While myEnumerator.MoveNext()
                CurrentEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                DB = Item(CurrentEntry.Key)
                ' The scan reads through every entry, so the cost grows with the number of
                ' databases; names are compared upper-cased.
                If DB.DatabaseName.ToUpper = Base.ToUpper Then
                    Return True
                End If
            End While
            Return False
        End Function

        ''' <summary>
        ''' Returns the smallest positive integer not yet used as a key; for keys 1, 2 and 4 the
        ''' loop tests 1, 2 and 3 and returns 3.
        ''' </summary>
        Private Function GetFreeID() As Integer
            Dim Trouve As Boolean = False
            Dim i As Integer = 1
            While Not Trouve
                If Not Dictionary.Contains(i) Then
                    Return i
                Else
                    i += 1
                End If
            End While
            Return -1
        End Function

        Public Function IsDatabasePath(ByVal Path As String) As Boolean
            Dim DB As MyDatabase
            '-> recherche la base 
            Dim CurrentEntry As DictionaryEntry
            Dim myEnumerator As IDictionaryEnumerator = Dictionary.GetEnumerator()
            While myEnumerator.MoveNext()
                CurrentEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                DB = Item(CurrentEntry.Key)
                ' Paths are matched as whole strings without regard to case, so "C:\Base" and
                ' "c:\base" match but "C:\Base\" does not.
                If DB.Path.ToUpper = Path.ToUpper Then
                    Return True
                End If
            End While

            Return False
        End Function

        ''' <summary>
        ''' Same path rule as IsDatabasePath, but returns the first matching database or Nothing.
        ''' </summary>
        Public Function GetDatabase(ByVal Path As String) As MyDatabase
            Dim DB As MyDatabase
            '-> recherche la base 
            Dim CurrentEntry As DictionaryEntry
            Dim myEnumerator As IDictionaryEnumerator = Dictionary.GetEnumerator()
            While myEnumerator.MoveNext()
                CurrentEntry = DirectCast(myEnumerator.Current, DictionaryEntry)
                DB = Item(CurrentEntry.Key)
                If DB.Path.ToUpper = Path.ToUpper Then
                    Return DB
                End If
            End While

            Return Nothing
        End Function

        ''' <summary>
        ''' ouverture du fichier système qui décrit les databases
        ''' </summary>
        Private Sub OpenSystemFile()
            ' The dictionary is emptied first, so the file alone decides what the collection holds
            ' after a load.
            Clear()
            '-> lecture du fichier systeme
            Dim FS As New MyTable()
            FS.Fichier = Fichier
            Dim Path, CodePage As String
            Try
                ' Rows are numbered from 1 up to the row count FS.N, and that number is quoted in
                ' every problem message.
                For Ligne As Integer = 1 To FS.N
                    ' Each row has its own handler, so a bad row is reported and skipped while
                    ' later rows still load.
                    Try
                    Dim t = FS.RecupLigneTexte(Ligne)
                    Dim vID As String = t(0)
                    Dim vDB As String = t(1)
                    Path = t(2)
                    ' Rows with only three fields get the ISO-8859-1 code page; a fourth field
                    ' holds the numeric code page written by SaveSystemFile.
                    CodePage = Encoding.GetEncoding("iso-8859-1").CodePage.ToString
                    If t.Length > 3 Then
                        CodePage = t(3)
                    End If
                    Dim coding As Encoding
                    Try
                        ' A fourth field that is not a number, or not a known code page, falls
                        ' back to ISO-8859-1.
                        coding = Encoding.GetEncoding(CInt(CodePage))
                    Catch ex As Exception
                        coding = Encoding.GetEncoding("iso-8859-1")
                    End Try

                    ' Checks run in this order: numeric ID, ID not already loaded, folder present,
                    ' name not taken; the first failure is reported and the row is skipped.
                    If IsNumeric(vID) Then
                        If Not Dictionary.Contains(CInt(vID)) Then
                            If Directory.Exists(Path) Then
                                '-> vérifie si en cours d'utilisation.
                                If DatabaseExiste(vDB) = False Then
                                    ' The row's own ID is kept as the key here, unlike AddDB,
                                    ' which picks a free one.
                                    If MyDatabase.IsDatabase(Path) = True Then
                                        Dim myDBb As MyDatabase
                                        myDBb = New MyDatabase(Me, CInt(vID), vDB, Path, coding.CodePage)
                                        Dictionary.Add(CInt(vID), myDBb)
                                        '-> syntaxe erronée ou base vide
                                    Else
                                        Dim myDBb As MyDatabase
                                        ' A folder that exists but is not yet a database is
                                        ' created as one, with the encoding passed by name.
                                        myDBb = MyDatabase.CreateDB(Me, CInt(vID), vDB, Path, coding.BodyName)
                                        Dictionary.Add(CInt(vID), myDBb)
                                    End If
                                Else
                                    onMessage("Problème dans la table système DATABASES: " _
                                    & "Ligne " & Ligne.ToString & ", ID = " & vID & ". La base " & vDB & " existe déjà.")
                                End If
                            Else
                                onMessage("Problème dans la table système DATABASES: " _
                                & "Ligne " & Ligne.ToString & ", ID = " & vID & ". La chemin " & Path & " de la base " & vDB & " est introuvable.")
                            End If
                        Else
                            onMessage("Problème dans la table système DATABASES: " _
                            & "Ligne " & Ligne.ToString & ", ID = " & vID & " en doublon")
                        End If
                    Else
                        onMessage("Problème dans la table système DATABASES: " _
                        & "Ligne " & Ligne.ToString & ", ID = " & vID)
                    End If
                    Catch exLigne As Exception
                        ' Any error while reading the fields is reported with the row number and
                        ' the exception text.
                        onMessage("Problème dans la table système DATABASES: " _
                        & "Ligne " & Ligne.ToString & ". " & exLigne.Message)
                    End Try
                Next Ligne
            Catch ex As Exception
            End Try
            FS.CloseTable()
        End Sub

        Private Function GetStructure() As MyVariables
            Dim Tab As New MyVariables
            ' Column order must match both the Values array in SaveSystemFile and the field
            ' indexes read in OpenSystemFile: ID, name, path, code page.
            Tab.Add("DATABASE_ID", TypeDeVariable.Numeric, "0", "")
            Tab.Add("DATABASE_NAME", TypeDeVariable.C, "", "Nom de la base", 256)
            Tab.Add("DATABASE_PATH", TypeDeVariable.C, "", "Chemin de la base", 512)
            Tab.Add("DATABASE_CODEPAGE", TypeDeVariable.Numeric, "", "Code Page de l'encodage")
            Return Tab
        End Function

        Friend Sub SaveSystemFile(ByVal RefreshTree As Boolean)
            Dim MT As New MyTable
            ' Rows are written to a temporary file first, so the system file is only overwritten
            ' once the full table has been written.
            MT.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Databases", ".selrazo")
            Dim Tab As MyVariables = GetStructure()
            MT.InitTab(Tab)
            Dim Values As String()
            Try
                '-> ecriture fichier systeme
                ReDim Values(3)
                ' Rows are written in the order this comparer gives.
                Dim a As ArrayList = toArray(New MyIDatabaseComparer)
                For i As Integer = 0 To a.Count - 1
                    Dim cDB As MyDatabase = a.Item(i)
                    Values(0) = cDB.ID.ToString
                    Values(1) = cDB.DatabaseName
                    Values(2) = cDB.Path
                    Values(3) = cDB.Encoding.CodePage.ToString
                    Tab.SetValues(Values)
                    MT.RempliTab(Tab, False)
                Next

                ' After the table is finished and closed, the temporary file is copied over the
                ' system file with overwrite and then removed.
                MT.RempliFin()
                MT.CloseTable()
                '-> recopie le fichier temp sur le fichier systeme
                File.Copy(MT.Fichier, Fichier, True)
                File.Delete(MT.Fichier)
                ' False lets a caller save without the full tree refresh and HasChange event.
                If RefreshTree Then
                    onChange(Nothing)
                End If
            Catch ex As Exception
                onMessage("Problème d'enregistrement de la table système DATABASES: " & ex.Message)
                ' On failure the temporary file is closed and deleted and the error is reported
                ' through Message.
                MT.RempliFin()
                MT.CloseTable()
                File.Delete(MT.Fichier)
            End Try
        End Sub

        Friend Sub onMessage(ByVal msg As String)
            ' Messages are dropped while IsLoad is True, that is until the first background load
            ' has ended.
            If IsLoad = False Then RaiseEvent Message(msg)
        End Sub

        Friend Sub onRefresh()
            RaiseEvent Refresh()
        End Sub

        ''' <summary>
        ''' Nothing means refresh every base in both trees; a given database refreshes only its
        ''' node. HasChange is raised in both cases.
        ''' </summary>
        Public Sub onChange(ByVal DB As MyDatabase)
            If Tree1 IsNot Nothing Then
                If DB IsNot Nothing Then
                    Tree1.RefreshBase(DB)
                Else
                    Tree1.RefreshBases()
                End If
            End If

            If Tree2 IsNot Nothing Then
                If DB IsNot Nothing Then
                    Tree2.RefreshBase(DB)
                Else
                    Tree2.RefreshBases()
                End If
            End If
            RaiseEvent HasChange()
        End Sub

        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        ''' <summary>
        ''' These relay methods let objects holding this collection ask for work, such as compiling
        ''' or exporting, that handlers of the matching events carry out.
        ''' </summary>
        Public Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(Code, Silent, Forced)
        End Sub

        Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
            RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
        End Sub

        Public Event ExporterTable(ByVal Path As String)
        Public Sub onExporterTable(ByVal Path As String)
            RaiseEvent ExporterTable(Path)
        End Sub

        Public Event ProprietesTable(ByVal Path As String)
        Public Sub onProprietesTable(ByVal Path As String)
            RaiseEvent ProprietesTable(Path)
        End Sub

        Public Event EditeurDeLigne(ByVal NumLigne As Integer)
        Public Sub onEditeurDeLigne(ByVal NumLigne As Integer)
            RaiseEvent EditeurDeLigne(NumLigne)
        End Sub

        Public Event AddDatabase(ByVal DB As MyDatabase)
        Friend Sub onAddDatabase(ByVal DB As MyDatabase)
            RaiseEvent AddDatabase(DB)
        End Sub

        Public Event RemoveDatabase(ByVal DB As MyDatabase)
        Friend Sub onRemoveDatabase(ByVal DB As MyDatabase)
            RaiseEvent RemoveDatabase(DB)
        End Sub

        Public Event Refresh()

#Region "interface IDatabaseObject"
        Public Property ID_OBJECT() As Integer Implements IDatabaseObject.ID_OBJECT
            Get
                ' The collection always reports 1 as its object ID, and the setter ignores any
                ' assigned value.
                Return 1
            End Get
            Set(ByVal value As Integer)

            End Set
        End Property

        Public ReadOnly Property TypeDBObjet() As IDatabaseObject.TypeDatabaseObjet Implements IDatabaseObject.TypeDBObjet
            Get
                Return IDatabaseObject.TypeDatabaseObjet.Databases
            End Get
        End Property

        Public Function GetDropSyntaxe() As String Implements IDatabaseObject.GetDropSyntaxe
            Return ""
        End Function

        Public Function GetCreateSyntaxe(ByVal WithDrop As Boolean) As String Implements IDatabaseObject.GetCreateSyntaxe
            Return ""
        End Function

#End Region


    End Class

    ''' <summary>
    ''' Sorts databases by name with a case-insensitive comparer, for use with toArray.
    ''' </summary>
    Public Class MyDatabasesComparer
        Implements IComparer

        Private ObjectCompare As System.Collections.CaseInsensitiveComparer

        Public Sub New()
            ObjectCompare = New CaseInsensitiveComparer()
        End Sub

        Public Function Compare(ByVal x As [Object], ByVal y As [Object]) As Integer Implements IComparer.Compare

            Dim Res As Integer = 0
            Dim DB1 As MyDatabase = DirectCast(x, MyDatabase)
            Dim DB2 As MyDatabase = DirectCast(y, MyDatabase)

            ' Both arguments must be MyDatabase instances, or the casts above throw; equal names
            ' in different case compare as 0.
            Res = ObjectCompare.Compare(DB1.DatabaseName, DB2.DatabaseName)

            Return Res
        End Function
    End Class

End Namespace
