' Runs the statements of a DATABASE step against the currently selected database held in the DB
' field. SetDatabase walks an array of statements and passes each one to TraiteSyntaxe.
' TraiteSyntaxe picks a handler by testing the statement against keyword predicates in a fixed
' order. Database-level statements work without a selection, and USE sets DB for every later
' table-level statement. ExecuteQueury and ExecuteNonQueury run a single statement from outside
' the step loop. Failures reach the caller as InvalidCastException, carrying messages that usually
' start with "ERREUR:" and a tab.
Imports Selrazo.Config

Imports Selrazo.Parseur
Imports Selrazo.Data.Access
Imports Selrazo.Data.Database
Imports System.IO

Namespace Database
    Partial Public Class ClasseProcDATABASE

#Region "Variables internes"
        ''' <summary>
        ''' Current database shared by every handler. It is set by GestionUSE, GestionDB or the
        ''' Database property, and TraiteSyntaxe refuses table-level statements while it is Nothing.
        ''' </summary>
        Private DB As MyDatabase
        ''' <summary>
        ''' Statement array kept from the last SetDatabase call. GestionDB reads its first element.
        ''' </summary>
        Private Tabproc() As String
        Public Event InfoLog As InfoLogEventHandler
        Public Event DoEvents As DoEventsEventHandler
        Public Event UseDatabase As UseDatabaseEventHandler
        Public Event AffichePanel As AffichePanelEventHandler
        Public Event Compile As CompileEventHandler
        Private IsLog As Boolean = True
        Public IsNotDump As Boolean = True
#End Region

#Region "Variables externes"
        ''' <summary>
        ''' Forwards a panel index and text to subscribers of AffichePanel.
        ''' </summary>
        Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
            RaiseEvent AffichePanel(Index, Info)
        End Sub

        ''' <summary>
        ''' Lets a host preselect the database, so table statements can run without a prior USE.
        ''' </summary>
        Public Property Database() As MyDatabase
            Get
                Return DB
            End Get
            Set(ByVal value As MyDatabase)
                DB = value
            End Set
        End Property
#End Region


#Region "Evènements"
        ''' <summary>
        ''' Runs a SELECT through GestionSELECT and returns the result table, or Nothing. Temporary
        ''' tables are cleared in both cases before returning.
        ''' </summary>
        Public Function ExecuteQueury(ByVal SQL As String) As MyDatabaseTable
            Dim DT As MyDatabaseTable
            ' Starts as Nothing. The ClearHDT calls below run only if it is not Nothing after
            ' GestionSELECT.
            Dim HDT As Hashtable
            Try
                DT = GestionSELECT(SQL, HDT)
                If Not DT Is Nothing Then
                    ' Runs before the temporary-table cleanup, so the returned table has its alias
                    ' names removed first.
                    DT.RemoveNameVariablesAlias()
                    If Not HDT Is Nothing Then
                        ClearHDT(HDT, DT)
                    End If
                    ' On success the result table's name is passed to the cleanup. The failure
                    ' branch below calls the overload without a name.
                    If Not DB Is Nothing Then
                        DB.ClearTemporaryTables(DT.TableName)
                    End If
                Else
                    If Not HDT Is Nothing Then
                        ClearHDT(HDT, DT)
                    End If
                    If Not DB Is Nothing Then
                        DB.ClearTemporaryTables()
                    End If
                End If

                Return DT
            Catch ex As Exception
                ' Whatever the original exception type, callers only ever see an
                ' InvalidCastException that keeps just the message.
                Throw New InvalidCastException(ex.Message)
            End Try
        End Function

        ''' <summary>
        ''' Runs one statement of any kind through the same dispatcher as the step loop, with the
        ''' same exception wrapping.
        ''' </summary>
        Public Sub ExecuteNonQueury(ByVal SQL As String)

            Try
                Call TraiteSyntaxe(SQL)
            Catch ex As Exception
                Throw New InvalidCastException(ex.Message)
            End Try
        End Sub

#End Region

#Region "Evènements"
        ''' <summary>
        ''' Point d'entrée commun à toutes les étapes
        ''' </summary>
        ''' <param name="TabProc">Tableau de syntaxe</param>
        ''' <remarks></remarks>
        Sub SetDatabase(ByVal TabProc() As String)

            ' Stored before the loop so that GestionDB can later read the first statement.
            Tabproc = TabProc

            Dim Begin, BeginEtape As Date
            Dim Duree As TimeSpan
            Begin = Now

            onInfoLog("NOTE:" & vbTab & "Début de l'étape DATABASE, " & Begin.ToLongDateString & " " & Begin.ToLongTimeString)
            ' Messages from the database collection are routed to the log only while the step
            ' runs. The Finally block removes the handler, so repeated calls do not stack
            ' subscriptions.
            AddHandler Declarations.Databases.Message, AddressOf onInfoLog
            Try
                'Exécution des instructions de la procédure Database
                Dim i As Integer
                ' The loop stops at Length - 2, so the last array element is never executed. With
                ' four elements, indices 0, 1 and 2 run.
                For i = 0 To TabProc.Length - 2

                    onInfoLog("NOTE:" & vbTab & "Exécution de la syntaxe : ")
                    onInfoLog(vbTab & vbTab & TabProc(i))
                    ' Raised before each statement so subscribers get a chance to run between
                    ' statements.
                    RaiseEvent DoEvents()
                    BeginEtape = Now
                    ' The first failing statement ends the loop. The remaining statements are
                    ' skipped and the error is rewrapped below.
                    TraiteSyntaxe(TabProc(i))

                    Duree = DateTime.Now.Subtract(BeginEtape)
                    onInfoLog("NOTE:" & vbTab & "Fin de l'étape, le traitement a pris : " & FormatIntervalTemps(Duree))


                Next i

            Catch ex As Exception
                Throw New InvalidCastException(ex.Message)
            Finally
                ' Runs on success and on failure, so temporary tables never outlive the step. The
                ' total duration is logged afterwards in either case.
                If Not DB Is Nothing Then
                    DB.ClearTemporaryTables()
                End If

                RemoveHandler Declarations.Databases.Message, AddressOf onInfoLog
                Duree = DateTime.Now.Subtract(Begin)
                onInfoLog("NOTE:" & vbTab & "Fin de l'étape, le traitement a pris : " & FormatIntervalTemps(Duree))
            End Try

        End Sub
        ''' <summary>
        ''' The first matching predicate wins, so the order of the tests matters. Database-level
        ''' statements such as USE, CREATE, RESTORE, DROP, EXCLUDE, SHOW and DUMP DATABASE come
        ''' first and need no selection. Everything else requires DB. A statement that matches no
        ''' predicate while DB is set is ignored without any message.
        ''' </summary>
        Private Sub TraiteSyntaxe(ByVal St As String)

            If IsUSE(St) Then
                GestionUSE(St)
            ElseIf IsCreateDatabase(St) Then
                GestionCreateRestoreDatabase(St, False)
            ElseIf IsRestoreDatabase(St) Then
                GestionCreateRestoreDatabase(St, True)
            ElseIf IsDropDatabase(St) Then
                GestionDropDatabase(St)
            ElseIf IsExcludeDatabase(St) Then
                GestionExcludeDatabase(St)
            ElseIf IsShowDataBase(St) Then
                GestionShowDataBase(St)
            ElseIf IsDumpDataBase(St) Then
                GestionDumpDataBase(St)
            Else
                ' Table, view and data statements all act on the selected database, hence this
                ' guard.
                If Not DB Is Nothing Then
                    If IsInsert(St) Then
                        GestionInsertInto(St)
                    ElseIf IsAlterTable(St) Then
                        GestionAlterTable(St)
                    ElseIf IsCreateTable(St) Then
                        GestionCreateTable(St)
                    ElseIf IsDropTable(St) Then
                        GestionDropTable(St)
                    ElseIf IsSelect(St) Then
                        ' The SELECT result is not returned here. It is turned into a display
                        ' procedure instead.
                        Dim DT As MyDatabaseTable
                        DT = ExecuteQueury(St)

                        If Not DT Is Nothing Then
                            Dim File_Temp As String 'Fichier temporaire d'affichage de la table
                            Dim St_Proc As String
                            ' The result file is copied to a free temporary name, because the
                            ' result table is deleted from the database on the next line.
                            File_Temp = GetFreeFile("TEMP", "_Select", ".selrazo")
                            System.IO.File.Copy(DT.Table.Fichier, File_Temp, True)
                            DB.DeleteTABLE(DT.TableName, False, True)
                            ' Builds a three-part procedure that names the temporary copy.
                            ' onCompile then compiles it to display the result.
                            St_Proc = "Proc AFFICHE;Table " _
                            & Get_Librairie_Dot_Nom_FromFileWithOutExtension(File_Temp) _
                            & ";Finproc;"
                            'Création de la procédure d'affichage
                            onCompile(St_Proc, True, True)

                        End If
                    ElseIf IsUpdate(St) Then
                        GestionUPDATE(St)
                    ElseIf IsDELETE(St) Then
                        GestionDELETE(St)
                    ElseIf IsTRUNCATETABLE(St) Then
                        GestionTRUNCATETABLE(St)
                    ElseIf IsIMPORTTABLE(St) Then
                        GestionImportTable(St)
                    ElseIf IsEXCLUDETABLE(St) Then
                        GestionExcludeTable(St)
                    ElseIf IsCreateView(St) Then
                        GestionCreateView(St)
                    ElseIf IsDropView(St) Then
                        GestionDropView(St)
                    ElseIf IsShowView(St) Then
                        GestionShowView(St)
                    ElseIf IsShowTable(St) Then
                        GestionShowTable(St)
                    End If
                Else
                    ' Reached for any table-level statement before a USE, or without a preset
                    ' Database.
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Aucune base de données n'est sélectionnée.")
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same selection logic as GestionUSE, but it reads the first stored statement, does not
        ''' raise UseDatabase, and the caller supplies no statement text.
        ''' </summary>
        Private Sub GestionDB()
            ' Splits on single spaces only, so doubled spaces create extra empty words and change
            ' the word count.
            Dim TabSt() As String = Tabproc(0).Split(" ")
            'la syntaxe peut être Database Nom Database
            'ou Database Sans Nom

            If TabSt.Length = 2 Then

                Dim St As String
                St = TabSt(1).ToUpper

                If Declarations.DataBases.DatabaseExiste(St) Then
                    DB = Declarations.DataBases(St)
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "La base de données " & St & " n'existe pas.")
                End If

            End If

        End Sub

        ''' <summary>
        ''' Selects a database by name and tells subscribers through UseDatabase. Only the exact
        ''' two-word form acts. For example, "USE  sales" with two spaces yields three words and
        ''' does nothing, with no error.
        ''' </summary>
        Private Sub GestionUSE(ByVal St As String)
            Dim TabSt() As String = St.Split(" ")
            'la syntaxe peut être Database Nom Database
            'ou Database Sans Nom

            If TabSt.Length = 2 Then

                Dim St_BaseName As String
                ' Names are upper-cased before lookup, so "USE sales" looks up SALES.
                St_BaseName = TabSt(1).ToUpper

                If Declarations.Databases.DatabaseExiste(St_BaseName) Then
                    DB = Declarations.Databases(St_BaseName)

                    RaiseEvent UseDatabase(DB)
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "La base de données " & St_BaseName & " n'existe pas.")
                End If

            End If

        End Sub


        ''' <summary>
        ''' Registers a table in the current database from one of four sources: an ODBC query,
        ''' another database, a .selrazo file or an Excel file. It can also register a .selrazo file
        ''' already in the database folder. Every path ends the same way: the file is placed at
        ''' DB.Path plus the table name plus ".selrazo", a MyTable is opened on it and closed, and
        ''' its variables are passed to DB.AddTable.
        ''' </summary>
        Private Sub GestionImportTable(ByVal St As String)
            Dim TabSt() As String = St.Split(" ")
            Dim St_TableName As String
            ' The table name is the third space-separated word (index 2). Statements with fewer
            ' than three words fail here with an index error.
            St_TableName = TabSt(2)
            Dim T As MyTable = Nothing

            If DB.TableExiste(St_TableName) Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & St_TableName & " existe déjà dans la base " & DB.DatabaseName & ".")
            Else
                'syntaxe pour récupérer une table à partir d'un fichier Excel
                'IMPORTTABLE [@nom_table] FROM [@fichier]
                'syntaxe pour lire le metadata d'une requete d'une table ODBC
                'IMPORTTABLE [@nom_table] FROM SELECT TOP 1 * FROM @Tablename DRIVER pilote Server

            End If

            ' More than three words means a source follows. Exactly three words means the file
            ' must already sit in the database folder.
            If TabSt.Length > 3 Then
                Dim IsImportODBC As Boolean = False

                ' ODBC mode needs at least ten words and all of FROM, DRIVER, SERVER and BASE.
                ' Because And is used rather than AndAlso, every HasWord call runs even when the
                ' length test fails.
                IsImportODBC = TabSt.Length >= 10 And HasWord(St, "FROM") And HasWord(St, "DRIVER") And HasWord(St, "SERVER") And HasWord(St, "BASE")

                If IsImportODBC Then

                    'lecture du metadata
                    Dim LMotsClefs As ArrayList
                    ' Keyword list passed to each clause extraction. SELECT is removed below, so
                    ' it is never passed as one of the listed keywords.
                    LMotsClefs = New ArrayList

                    LMotsClefs.Add("SELECT")
                    LMotsClefs.Add("FROM")
                    LMotsClefs.Add("WHERE")
                    LMotsClefs.Add("DRIVER")
                    LMotsClefs.Add("SERVER")
                    LMotsClefs.Add("BASE")
                    LMotsClefs.Add("USER")
                    LMotsClefs.Add("PASSWORD")

                    LMotsClefs.Remove("SELECT")
                    Dim [SelecT] As String
                    [SelecT] = GetStringAfterWordBeforeWords(St, "SELECT", LMotsClefs, True)
                    ' A SELECT with no column list defaults to all columns.
                    If [SelecT] = "" Then
                        [SelecT] = "*"
                    End If
                    Dim FrOM As String
                    FrOM = GetStringAfterWordBeforeWords(St, "FROM", LMotsClefs, True)

                    Dim WherE As String

                    WherE = GetStringAfterWordBeforeWords(St, "WHERE", LMotsClefs, True)

                    Dim PilotE As String
                    PilotE = GetStringAfterWordBeforeWords(St, "DRIVER", LMotsClefs, True)

                    Dim ServeuR As String
                    ServeuR = GetStringAfterWordBeforeWords(St, "SERVER", LMotsClefs, True)

                    Dim BasE As String
                    BasE = GetStringAfterWordBeforeWords(St, "BASE", LMotsClefs, True)

                    Dim UseR As String
                    UseR = GetStringAfterWordBeforeWords(St, "USER", LMotsClefs, True)

                    ' One pair of surrounding single quotes is stripped, so 'bob' becomes bob.
                    ' Unquoted values are kept as they are.
                    If UseR.StartsWith("'") And UseR.EndsWith("'") Then
                        UseR = UseR.Substring(1, UseR.Length - 2)
                    End If

                    Dim PassworD As String
                    PassworD = GetStringAfterWordBeforeWords(St, "PASSWORD", LMotsClefs, True)

                    If PassworD.StartsWith("'") And PassworD.EndsWith("'") Then
                        PassworD = PassworD.Substring(1, PassworD.Length - 2)
                    End If


                    If Not DB.TableExiste(St_TableName) Then
                        'Création de la table
                        Dim ProC As String
                        ' Builds a Proc SQL script. For table T in SALES with driver X, server S,
                        ' base B and FROM Orders, it gives "Proc SQL ;CreateTable SALES.T;Pilote
                        ' X;Serveur S;Base B;Select * ;From Orders ;Finproc ;".
                        ProC = "Proc SQL ;"
                        ProC &= "CreateTable " & DB.DatabaseName & "." & St_TableName & ";"

                        ' Empty optional clauses are left out of the script entirely.
                        If PilotE <> "" Then ProC &= "Pilote " & PilotE & ";"
                        If ServeuR <> "" Then ProC &= "Serveur " & ServeuR & ";"

                        If BasE <> "" Then ProC &= "Base " & BasE & ";"
                        If UseR <> "" Then ProC &= "Utilisateur " & UseR & ";"
                        If PassworD <> "" Then ProC &= "MotDePasse " & PassworD & ";"

                        ProC &= "Select " & [SelecT] & " ;"
                        ProC &= "From " & FrOM & " ;"

                        If WherE <> "" Then
                            ProC &= "Where " & WherE & " ;"
                        End If

                        ProC &= "Finproc ;"

                        'Compilation
                        onCompile(ProC, False, True)

                        ' The table is registered only if compiling wrote its .selrazo file. Otherwise
                        ' T stays Nothing and no import is logged.
                        If System.IO.File.Exists(DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo") Then
                            T = New MyTable
                            T.Fichier = DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo"
                            T.CloseTable()
                            DB.AddTable(St_TableName, T.mVariables, False, True)
                        End If

                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & St_TableName & " existe déjà dans la base " & DB.DatabaseName & ".")
                    End If

                ElseIf TabSt(3).ToUpper = "FROM" Then

                    Dim LMotsClefs As ArrayList
                    LMotsClefs = New ArrayList

                    LMotsClefs.Add("FEUILLE")

                    Dim SourcE As String

                    ' The source runs from FROM up to FEUILLE, if present. Quotes are stripped
                    ' next, so the name may contain spaces.
                    SourcE = GetStringAfterWordBeforeWords(St, "FROM", LMotsClefs, True)

                    If SourcE.StartsWith("'") And SourcE.EndsWith("'") Then
                        SourcE = SourcE.Substring(1, SourcE.Length - 2)
                    End If

                    ' A database name is tried before a file name, so a source matching both is
                    ' read as a database.
                    If Declarations.Databases.DatabaseExiste(SourcE) Then
                        ' This local shadows the field inside this block. The source database is
                        ' DB here, and the target is reached through Me.DB.
                        Dim DB As MyDatabase
                        DB = Declarations.Databases(SourcE)
                        Dim DT As MyDatabaseTable
                        ' The table must exist in the source database and must not already exist
                        ' in the current one.
                        If DB.TableExiste(St_TableName) Then
                            If Not Me.DB.TableExiste(St_TableName) Then
                                DT = DB(St_TableName)
                                'Copie l'ancien au nouveau nom de table
                                System.IO.File.Copy(DT.Table.Fichier, Me.DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo", True)
                                'puis on créé la table cynorel pour l'ajouter dans la base courante
                                'Je crée un objet MyTable pour la créer dans la base
                                T = New MyTable
                                T.Fichier = Me.DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo"
                                T.CloseTable()
                                Me.DB.AddTable(St_TableName, T.mVariables, False, True)

                            Else
                                Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & St_TableName & " existe déjà dans la base " & Me.DB.DatabaseName & ".")
                            End If
                        Else
                            Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & St_TableName & " n'existe pas dans la base " & DB.DatabaseName & ".")
                        End If
                    ElseIf System.IO.File.Exists(RenvoiFichier(SourcE, ".selrazo", False)) Then
                        SourcE = RenvoiFichier(SourcE, ".selrazo", False)
                        ' Extensions are compared in upper case, so ".selrazo" and ".SELRAZO" both match.
                        If SourcE.ToUpper.EndsWith(".SELRAZO") Then
                            ' An existing file with the target name is overwritten, because the
                            ' third argument allows it.
                            System.IO.File.Copy(SourcE, DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo", True)
                            'puis on créé la table cynorel pour l'ajouter dans la base courante
                            'Je crée un objet MyTable pour la créer dans la base
                            T = New MyTable
                            T.Fichier = DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo"
                            T.CloseTable()
                            DB.AddTable(St_TableName, T.mVariables, False, True)

                        ElseIf SourcE.ToUpper.EndsWith(".XLS") Or SourcE.ToUpper.EndsWith(".XLSX") Then
                            'Lecture du fichier Excel
                            'on utilise MyDataAccessEXCEL
                            'qui doit renvoyer la table
                            Dim Ado As MyDataAccessExcel = MyDataAccessExcel.AssistantImportExcel(SourcE)
                            ' If the assistant returns Nothing, no table is registered and no
                            ' error is raised.
                            If Not Ado Is Nothing Then
                                Dim St_Feuille As String
                                ' A sheet is optional. Without FEUILLE, the code relies on
                                ' Ado.Table already being filled when it is checked below.
                                St_Feuille = GetStringAfterWord(St, "FEUILLE")
                                If St_Feuille <> "" Then
                                    If St_Feuille.StartsWith("'") And St_Feuille.EndsWith("'") Then
                                        St_Feuille = St_Feuille.Substring(1, St_Feuille.Length - 2)
                                    End If

                                    ' A sheet name missing from LTables stops the import before
                                    ' any file is copied.
                                    If Ado.LTables.Contains(St_Feuille) Then
                                        Ado.GetTableCynorel(St_Feuille)

                                    Else
                                        Throw New InvalidCastException("ERREUR:" & vbTab & "La feuille " & St_Feuille & " n'existe pas dans le fichier " & SourcE & ".")

                                    End If
                                End If
                                ' The error message below uses St_Feuille, which is empty when no
                                ' sheet was named.
                                If Not Ado.Table Is Nothing Then
                                    System.IO.File.Copy(Ado.Table.Fichier, DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo", True)
                                    'puis on créé la table cynorel pour l'ajouter dans la base courante
                                    'Je crée un objet MyTable pour la créer dans la base
                                    T = New MyTable
                                    T.Fichier = DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo"
                                    T.CloseTable()
                                    DB.AddTable(St_TableName, T.mVariables, False, True)
                                Else
                                    Throw New InvalidCastException("ERREUR:" & vbTab & "La lecture de la " & St_Feuille & " dans le fichier " & SourcE & " a echouée.")
                                End If


                            End If

                        End If

                    Else
                        'Il y a soit une syntaxe '@Le nom de table' FROM '@nom de Base', 
                        'soit FROM '@NOMFICHIER'
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Le nom de base ou le fichier " & SourcE & " n'est pas valide.")

                    End If

                End If
            ElseIf TabSt.Length = 3 Then
                ' The three-word form registers a .selrazo file that already sits in the database
                ' folder.
                If System.IO.File.Exists(DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo") Then
                    If Not DB.TableExiste(St_TableName) Then
                        T = New MyTable
                        T.Fichier = DB.Path & System.IO.Path.DirectorySeparatorChar & St_TableName & ".selrazo"
                        T.CloseTable()
                        DB.AddTable(St_TableName, T.mVariables, False, True)
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & St_TableName & " existe déjà dans la base " & DB.DatabaseName & ".")
                    End If

                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Le nom de table Cynorel " & St_TableName & " à importer n'est pas valide.")
                End If

            End If

            ' T is only set when a table was actually registered, so the silent no-op paths log
            ' nothing.
            If Not T Is Nothing Then
                onInfoLogNOTE("Import de la table " & St_TableName & " dans la base " & DB.DatabaseName)
                onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & vbTab & St_TableName)
                onInfoLog(vbTab & vbTab & "ENCODAGE : " & vbTab & T.EncodeIN.EncodingName & vbTab & T.EncodeIN.HeaderName)
                ' The custom format puts a literal space before the last three digits, so 12345
                ' prints as 12 345.
                onInfoLog(vbTab & vbTab & "NB OBS : " & Format(T.N, "# ##0") & "   ; NB VAR : " & T.P)
            End If


        End Sub

#End Region


#Region "Table & variables"
        ''' <summary>
        ''' Parses the target table of an INSERT statement and dispatches it to the VALUES or SELECT
        ''' form. An unknown table only logs a warning and does not throw.
        ''' </summary>
        Private Sub GestionInsertInto(ByVal St As String)
            'Attention Syntaxe :
            'INSERT INTO toto (var1,var2,var3) VALUES(val1,val2,val3)
            'donc Tabsplit(2) = toto ou Tabsplit(2) = toto(var1,var2,var3)

            Dim TabSt() As String = St.Split(" ")
            Dim St_TableName As String
            St_TableName = TabSt(2)
            ' Handles a column list written directly after the name. "toto(var1,var2)" becomes
            ' "toto". A "(" at index 0 is not cut.
            If St_TableName.IndexOf("(") > 0 Then
                St_TableName = St_TableName.Substring(0, St_TableName.IndexOf("("))
            End If
            Dim DT As MyDatabaseTable
            If DB.TableExiste(St_TableName) Then
                DT = DB(St_TableName)
                ' Matches only "VALUES" followed by one space and a parenthesis. "VALUES(" without
                ' the space falls through to the SELECT test, and if that also fails the statement
                ' does nothing.
                If St.ToUpper.IndexOf("VALUES (") > 0 Then

                    GestionInsertIntoVALUES(DT, St)

                ElseIf St.ToUpper.IndexOf("SELECT") > 0 Then
                    GestionInsertIntoSELECT(DT, St)

                End If

            Else
                onInfoLogATTENTION("La table " & St_TableName & " n'existe pas dans la base " & DB.DatabaseName)

            End If

        End Sub
        ''' <summary>
        ''' Inserts rows from literal value lists. With a column list, values map by position onto
        ''' the listed variables. Without one, they map onto the table's variables in their declared
        ''' order. BULK VALUES rows are collected in a copy table and applied once at the end. Plain
        ''' VALUES rows go one by one through the expression parser and AddRow.
        ''' </summary>
        Private Sub GestionInsertIntoVALUES(ByVal DT As MyDatabaseTable, ByVal St As String)
            'SYNTAXE
            'INSERT INTO Personne ([Nom Prénom],[code postal],[Adresse Postale],Pays) VALUES ('FR34','95454','tralala',1)
            'ou
            'INSERT INTO Personne  VALUES ('FR34','95454','tralala',1)
            Dim TabVariables As New MyVariables

            Dim Var As String
            Dim TabVar As MyStringArray

            Dim I As Integer

            ' A "(" before the VALUES keyword means a column list follows the table name.
            If St.IndexOf("(") < St.ToUpper.IndexOf("VALUES") Then
                'Il y une liste de variables

                Var = GetStringDansParentheses(St, St.IndexOf("("))

                'On met les variables dans le tableau de variables
                TabVar = GetArrayValues(Var, ",")

                'on vérifie que toutes les variables correspondent à la table
                'TRES IMPORTANT : IL NE PEUT PAS EXISTER DE VARIABLES PORTANT LE MEME NOM
                'APPARTENANT A LA MEME TABLE
                For I = 0 To TabVar.Count - 1
                    ' Names are trimmed and checked one by one. The first unknown name aborts the
                    ' insert before any row is written.
                    If DT.Table.mVariables.VariableExiste(TabVar(I).Trim) Then
                        TabVariables.Add(DT.Table.mVariables.Variable(TabVar(I).Trim))
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & TabVar(I) & " n'appartient pas à la table " & DT.TableName)
                    End If
                Next I

                'Ici c'est la partie valeur

                Dim N As Integer = 0

                Dim TabVal As MyStringArray
                Dim Val As String

                Dim P As Integer

                Dim K As Integer
                Dim Value As String


                Dim IndexBULKVALUES As Integer
                ' Bulk rows are detected by the leading-space form " BULK VALUES", which is 12
                ' characters long.
                IndexBULKVALUES = St.ToUpper.IndexOf(" BULK VALUES")

                If IndexBULKVALUES > -1 Then
                    Dim TabCopyTableToAdd As MyTable
                    ' Rows go into this copy instead of DT.Table, so nothing is applied until
                    ' every row has parsed.
                    TabCopyTableToAdd = DT.Table.GetCopieTableToAdd

                    ' Drops everything up to and including the first " BULK VALUES", leaving only
                    ' the row groups.
                    St = St.Substring(IndexBULKVALUES + 12)

                    Dim TabValsBULK As MyStringArray

                    ' Splitting on the keyword gives one element per row. " (1,'x') BULK VALUES
                    ' (2,'y')" yields " (1,'x')" and " (2,'y')".
                    TabValsBULK = GetArrayValues(St, " BULK VALUES")

                    For I = 0 To TabValsBULK.Count - 1
                        Val = GetStringDansParentheses(TabValsBULK.Item(I), 0)

                        'Si le nombre de lignes correspond
                        'Pour chaque ligne, on vérifie alors le nb de valeur
                        TabVal = GetArrayValues(Val, ",")

                        ' This count check runs outside the Try, so its own message reaches the
                        ' caller unchanged.
                        If TabVal.Count <> TabVariables.Count Then
                            Throw New InvalidCastException("ERREUR:" & vbTab & "La nombre de variables est différent du nombre de valeurs. INSERT INTO Table " & DT.TableName & " " & Val)
                        Else
                            Try

                                DT.ClearValeurs()
                                For K = 0 To TabVal.Count - 1
                                    'si c'est une chaine, on renlève les guillemets
                                    'si c'est un date, il n'y a rien à faire car le ByFormat est renseigné
                                    If MyVariable.IsTypeNumeric(DT.Table.mVariables.Variable(TabVariables.Item(K).Nom).mType) Then
                                        ' Numeric values are assigned as raw text. Other types are
                                        ' trimmed and lose one pair of single quotes, so 'abc'
                                        ' becomes abc.
                                        DT.Table.mVariables.Variable(TabVariables.Item(K).Nom).Valeur = TabVal(K)
                                    Else
                                        Value = TabVal(K).Trim
                                        If Value.StartsWith("'") And Value.EndsWith("'") Then
                                            Value = Value.Substring(1, Value.Length - 2)
                                        End If
                                        DT.Table.mVariables.Variable(TabVariables.Item(K).Nom).Valeur = Value
                                    End If
                                Next K

                                ' Each parsed row is appended to the copy. The table's own
                                ' variables only serve as a buffer for the current row.
                                TabCopyTableToAdd.RempliTab(DT.Table.mVariables, True, True)
                                N += 1

                            Catch ex As Exception
                                ' Any failure inside a row is replaced by a message that quotes
                                ' the row text. The original message is dropped.
                                Throw New InvalidCastException("ERREUR:" & vbTab & "INSERT INTO Table : " & DT.TableName & " BULK VALUES " & Val)
                            Finally
                            End Try


                        End If

                    Next I
                    ' Applied only after every row succeeded. An exception above leaves
                    ' SetCopieTable uncalled.
                    DT.Table.SetCopieTable(TabCopyTableToAdd)
                End If


                'Ici pas de mot clef BULK VALUES
                If IndexBULKVALUES = -1 Then

                    Dim P_GV As ClasseParseur
                    P_GV = New ClasseParseur
                    ' The parser is given the table's variables and encoding once. It is reused
                    ' for every value of every row.
                    P_GV.PasseVariables(DT.Table.mVariables, DT.Table.EncodeIN)

                    ' P starts at the space before the first VALUES. Each loop pass consumes one
                    ' VALUES group.
                    P = St.ToUpper.IndexOf(" VALUES ")
                    If P > -1 Then
                        ' A group written as "VALUES (...), (...)" without repeating the keyword
                        ' yields only its first row.
                        Do While St.ToUpper.IndexOf("VALUES", P) > 0

                            Val = GetStringDansParentheses(St, St.ToUpper.IndexOf("VALUES", P))
                            'Ici TabValues et val représente la liste des valeurs
                            'get value est bien implémenté


                            TabVal = GetArrayValues(Val, ",")

                            If TabVal.Count <> TabVariables.Count Then
                                Throw New InvalidCastException("ERREUR:" & vbTab & "La nombre de variables est différent du nombre de valeurs. INSERT INTO Table " & DT.TableName)
                            End If

                            DT.ClearValeurs()

                            ' The cleared current values are passed to the parser before each row
                            ' is evaluated.
                            P_GV.PasseVariablesValues(DT.Table.mVariables)

                            For K = 0 To TabVal.Count - 1
                                P_GV.Phrase = TabVal(K)
                                ' Only expressions flagged as using variables are computed.
                                ' Resultat is read in both cases.
                                If P_GV.IsUseVariable Then
                                    P_GV.Calcule()
                                End If
                                DT.Table.mVariables.Variable(TabVariables.Item(K).Nom).Valeur = P_GV.Resultat
                            Next K
                            ' Only rows that AddRow accepts are counted in N.
                            If DT.AddRow(DT.Table.mVariables) Then
                                N += 1
                            End If
                            ' Moves P past this group. For " VALUES (1,2)" with Val "1,2", P moves
                            ' from the leading space by 12, onto the closing parenthesis, so the
                            ' next search finds the following VALUES.
                            P = P + Val.Length + 9
                        Loop
                    End If
                End If

                ' N counts accepted rows for both the bulk and the plain path. A statement with no
                ' VALUES group logs 0.
                onInfoLogNOTE(N.ToString & " lignes insérées dans la table " & DT.TableName)

            Else
                ' Same two paths as above, but with no column list every table variable must
                ' receive a value in declared order.
                Dim N As Integer = 0

                Dim TabVal As MyStringArray
                Dim Val As String

                Dim P As Integer

                Dim K As Integer
                Dim Value As String


                Dim IndexBULKVALUES As Integer
                IndexBULKVALUES = St.ToUpper.IndexOf(" BULK VALUES")

                If IndexBULKVALUES > -1 Then
                    Dim TabCopyTableToAdd As MyTable
                    TabCopyTableToAdd = DT.Table.GetCopieTableToAdd

                    St = St.Substring(IndexBULKVALUES + 12)

                    Dim TabValsBULK As MyStringArray

                    TabValsBULK = GetArrayValues(St, " BULK VALUES")

                    For I = 0 To TabValsBULK.Count - 1
                        Val = GetStringDansParentheses(TabValsBULK.Item(I), 0)

                        'Si le nombre de lignes correspond
                        'Pour chaque ligne, on vérifie alors le nb de valeur
                        TabVal = GetArrayValues(Val, ",")
                        ' Without a column list, the count must equal the table's total number of
                        ' variables. Two values for a three-variable table fail.
                        If TabVal.Count <> DT.Table.mVariables.Count Then
                            Throw New InvalidCastException("ERREUR:" & vbTab & "La nombre de variables est différent du nombre de valeurs. INSERT INTO Table " & DT.TableName & " " & Val)
                        Else
                            Try

                                DT.ClearValeurs()
                                For K = 0 To TabVal.Count - 1
                                    'si c'est une chaine, on renlève les guillemets
                                    'si c'est un date, il n'y a rien à faire car le ByFormat est renseigné
                                    If MyVariable.IsTypeNumeric(DT.Table.mVariables.Item(K).mType) Then
                                        ' Values are matched by position with Item(K), so the
                                        ' order of the values must follow the table's variable
                                        ' order.
                                        DT.Table.mVariables.Item(K).Valeur = TabVal(K)
                                    Else
                                        Value = TabVal(K).Trim
                                        If Value.StartsWith("'") And Value.EndsWith("'") Then
                                            Value = Value.Substring(1, Value.Length - 2)
                                        End If
                                        DT.Table.mVariables.Item(K).Valeur = Value
                                    End If
                                Next K

                                TabCopyTableToAdd.RempliTab(DT.Table.mVariables, True, True)
                                N += 1

                            Catch ex As Exception
                                Throw New InvalidCastException("ERREUR:" & vbTab & "INSERT INTO Table : " & DT.TableName & " BULK VALUES " & Val)
                            Finally
                            End Try


                        End If

                    Next I
                    DT.Table.SetCopieTable(TabCopyTableToAdd)
                End If


                'Ici pas de mot clef BULK VALUES
                If IndexBULKVALUES = -1 Then

                    ' The parser is set up once for the statement, as in the column-list branch.
                    Dim P_GV As ClasseParseur = New ClasseParseur
                    P_GV.PasseVariables(DT.Table.mVariables, DT.Table.EncodeIN)

                    P = St.ToUpper.IndexOf(" VALUES ")
                    If P > -1 Then
                        Do While St.ToUpper.IndexOf("VALUES", P) > 0

                            Val = GetStringDansParentheses(St, St.ToUpper.IndexOf("VALUES", P))
                            'Ici TabValues et val représente la liste des valeurs
                            'get value est bien implémenté


                            TabVal = GetArrayValues(Val, ",")

                            ' This check is made per VALUES group, so earlier groups may already
                            ' be added when a later one fails.
                            If TabVal.Count <> DT.Table.mVariables.Count Then
                                Throw New InvalidCastException("ERREUR:" & vbTab & "La nombre de variables est différent du nombre de valeurs. INSERT INTO Table " & DT.TableName)
                            End If

                            DT.ClearValeurs()

                            P_GV.PasseVariablesValues(DT.Table.mVariables)

                            For K = 0 To TabVal.Count - 1
                                P_GV.Phrase = TabVal(K)
                                If P_GV.IsUseVariable Then
                                    P_GV.Calcule()
                                End If
                                ' Assigns the K-th value to the K-th table variable, following
                                ' declared variable order.
                                DT.Table.mVariables.Item(K).Valeur = P_GV.Resultat
                            Next K
                            If DT.AddRow(DT.Table.mVariables) Then
                                N += 1
                            End If
                            ' Advances P past the processed group by the same offset rule as the
                            ' column-list branch.
                            P = P + Val.Length + 9
                        Loop
                    End If
                End If

                onInfoLogNOTE(N.ToString & " lignes insérées dans la table " & DT.TableName)

            End If

        End Sub

#End Region

    End Class

End Namespace
