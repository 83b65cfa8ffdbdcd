' Parses and runs the statements that define, remove, show, dump and restore database objects:
' tables, views, DEFAULT and CHECK constraints, whole databases, and map and index files. Most
' handlers split the statement on single spaces and read the object name from token 2, so "DROP
' TABLE T1" gives "T1". Changes go through the current database DB or the DataBases collection,
' and the matching system file is saved right after each constraint or view change. The restore
' handlers (MSH, SELRAZO, IDX) read a byte count stated in the statement from a shared
' BinaryReader. Each one consumes exactly that count, which leaves the reader positioned at
' whatever follows.
Imports Selrazo.Config
Imports Selrazo.Config.MyCodeFonctions

Namespace Database
Partial Public Class ClasseProcDATABASE


    ''' <summary>
    ''' Registers a named DEFAULT constraint written as "... CONSTRAINT name DEFAULT value FOR
    ''' column" against table DT. The constraint is added only if the column exists and the value is
    ''' not empty.
    ''' </summary>
    Private Sub GestionAlterDefault(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        ' The constraint name is the text between CONSTRAINT and DEFAULT, and the value is the
        ' text between DEFAULT and FOR.
        Dim ConstName As String = GetStringBetweenWords(St, "CONSTRAINT", "DEFAULT")
        Dim ConstValue As String = GetStringBetweenWords(St, "DEFAULT", "FOR")
        ' A parenthesised value is replaced by the content of the group that starts at its first
        ' "(", so "(0)" is stored as its inner text.
        If ConstValue.IndexOf("(") >= 0 Then
            ConstValue = GetStringDansParentheses(ConstValue, ConstValue.IndexOf("("))
        End If
        Dim ConstVarName As String = GetStringAfterWord(St, "FOR")
        Dim V As Parseur.MyVariables = DT.Table.mVariables
        Dim IndDefinitionVariable As Integer
        Dim TestValeur As Boolean = True
        ' Both checks below always run, so a missing column and an empty value can each log a
        ' warning for the same statement.
        If Not V.VariableExiste(ConstVarName) Then
            onInfoLogATTENTION("La variable " & ConstVarName & " n'existe pas dans la table " & DT.TableName)
            TestValeur = False
        Else
            ' The column position is stored as the index returned plus one, so an index of 2 is
            ' recorded as 3.
            IndDefinitionVariable = V.IndiceVariable(ConstVarName) + 1
        End If
        If ConstValue = "" Then
            onInfoLogATTENTION("Aucune valeur n'est définie pour " & ConstName & ", table " & DT.TableName & ".")
            TestValeur = False
        End If
        If TestValeur Then
            ' Constraint names are looked up across the whole database's DefaultValues, not per
            ' table. A name already in use raises an exception instead of replacing the existing
            ' constraint.
            Dim DV As MyDefaultValue = DB.DefaultValues.Item(ConstName)
            If DV Is Nothing Then
                DB.DefaultValues.Add(DB, ConstName, DT.ID_OBJECT, IndDefinitionVariable, ConstValue)
                ' The system file is written at once. The re-read by name confirms the add before
                ' the note is logged.
                DB.DefaultValues.SaveSystemFile()
                DV = DB.DefaultValues.Item(ConstName)
                If Not DV Is Nothing Then
                    onInfoLogNOTE("Ajout de la valeur par défaut " & ConstName & " à la table " & DT.TableName & ", valeur = " & ConstValue & ".")
                End If
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "la valeur par défaut " & ConstName & " existe déjà.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers a named CHECK constraint written as "... CONSTRAINT name CHECK expression" against
    ''' table DT. Unlike DEFAULT, no column is resolved: the whole expression after CHECK is stored.
    ''' </summary>
    Private Sub GestionAlterCheck(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim ConstName As String = GetStringBetweenWords(St, "CONSTRAINT", "CHECK")
        Dim ConstValue As String = GetStringAfterWord(St, "CHECK")
        If ConstValue.IndexOf("(") >= 0 Then
            ConstValue = GetStringDansParentheses(ConstValue, ConstValue.IndexOf("("))
        End If
        Dim TestValeur As Boolean = True
        If ConstValue = "" Then
            onInfoLogATTENTION("Aucune contrainte n'est définie pour " & ConstName & ", table " & DT.TableName & ".")
            TestValeur = False
        End If
        If TestValeur Then
            ' A CHECK name that already exists in the database raises an exception, as for
            ' DEFAULT.
            Dim DV As MyCheckConstraint = DB.CheckConstraints.Item(ConstName)
            If DV Is Nothing Then
                DB.CheckConstraints.Add(DB, ConstName, DT.ID_OBJECT, ConstValue)
                DB.CheckConstraints.SaveSystemFile()
                DV = DB.CheckConstraints.Item(ConstName)
                If Not DV Is Nothing Then
                    onInfoLogNOTE("Ajout de la contrainte d'intégrité " & ConstName & " à la table " & DT.TableName & ", contrainte = " & ConstValue & ".")
                End If
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "la valeur par défaut " & ConstName & " existe déjà.")
            End If
        End If
    End Sub

    Private Sub GestionDropConstraint(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        'Traitement de la suppression d'une contrainte de type DEFAULT
        ' ussi bien que CHECK. Le contrôle d'intégrité que la table existe
        'dans la base, est effectuée avant d'appeler cette procédure.
        If Temp.Length = 7 Then
            If Temp(5).ToUpper = "DEFAULT" Then
                ' The name is upper-cased before lookup, so "d1" and "D1" find the same
                ' constraint.
                Dim DV As MyDefaultValue = DB.DefaultValues.Item(Temp(6).ToUpper)
                If Not DV Is Nothing Then
                    ' A constraint is removed only when its TableID matches DT, so a statement on
                    ' one table cannot remove another table's constraint.
                    If DV.TableID = DT.ID_OBJECT Then
                        'Vérifie d'abord que la contrainte de valeur par défaut 
                        'dépend de la table DT.
                        DB.DefaultValues.Remove(DV.ID_OBJECT)
                        DB.DefaultValues.SaveSystemFile()
                        onInfoLogNOTE("La contrainte " & Temp(6) & " a été supprimée de la base.")
                        ' Exit Sub after a removal or a refusal skips the closing "does not exist"
                        ' warning.
                        Exit Sub
                    Else
                        onInfoLogATTENTION("La contrainte " & Temp(6) & " n'est pas associée à la table " & DT.TableName & ". Elle n'a pas été supprimée.")
                        Exit Sub
                    End If
                End If
            ElseIf Temp(5).ToUpper = "CHECK" Then
                Dim DV As MyCheckConstraint = DB.CheckConstraints.Item(Temp(6).ToUpper)
                If Not DV Is Nothing Then
                    If DV.TableID = DT.ID_OBJECT Then
                        'Vérifie d'abord que la contrainte d'intégrité
                        'dépend de la table DT.
                        DB.CheckConstraints.Remove(DV.ID_OBJECT)
                        DB.CheckConstraints.SaveSystemFile()
                        onInfoLogNOTE("La contrainte " & Temp(6) & " a été supprimée de la base.")
                        Exit Sub
                    Else
                        onInfoLogATTENTION("La contrainte " & Temp(6) & " n'est pas associée à la table " & DT.TableName & ". Elle n'a pas été supprimée.")
                        Exit Sub
                    End If
                End If
            Else
                onInfoLogATTENTION("Vous devez utiliser la syntaxe DROP CONSTRAINT CHECK ou DROP CONSTRAINT DEFAULT.")
            End If
        End If
        ' Reached when the token count is not seven or the named constraint is not found. The last
        ' token is reported as the name.
        onInfoLogATTENTION("La contrainte " & Temp(Temp.Length - 1) & " n'existe pas dans la base.")
    End Sub

    ''' <summary>
    ''' Creates a table from "CREATE TABLE name (col type [FORMAT 'f'] [LABEL 'l'], ...)". Each
    ''' comma-separated definition becomes one variable, and the table is added only if at least one
    ''' variable was parsed.
    ''' </summary>
    Private Sub GestionCreateTable(ByVal St As String)

        Dim Temp() As String = (St).Split(New Char() {" "c})
        Dim T As String = Temp(2)
        ' The name may touch the parenthesis, as in "T1(A C(10))", which yields "T1".
        If T.IndexOf("(") > 0 Then
            T = T.Substring(0, T.IndexOf("("))
        End If
        ' The name must be free among both views and tables, and the warning at the end covers
        ' either case.
        If Not DB.Vues.KeyNameExiste(T) And Not DB.TableExiste(T) Then
            Dim FirstIndex As Integer = St.IndexOf("(")
            Dim LastIndex As Integer = St.LastIndexOf(")")
            ' The text inside the parentheses that start at the first "(" is split on commas into
            ' one definition per column.
            Dim StDef As String = GetStringDansParentheses(St, St.IndexOf("("))
            Dim Val As MyStringArray = GetArrayValues(StDef, ",")
            Dim V As New Parseur.MyVariables
            Dim ListeExclusion As New ArrayList
            ListeExclusion.Add("FORMAT")
            ListeExclusion.Add("LABEL")
            For i As Integer = 0 To Val.Count - 1
                Temp = Val(i).Trim.Split(New Char() {" "c})
                ' A definition with a single token has no type and is skipped.
                If Temp.Length > 1 Then
                    Dim NomVar As String = GetStringAfterWordBeforeWords(Val(i), Temp(0), ListeExclusion, True)
                    Temp = Val(i).Trim.Split(New Char() {" "c})
                    If Temp.Length > 1 Then
                        Dim TV As Parseur.MyVariable.TypeDeVariable = Parseur.MyVariable.GetTypeVariable(Temp(1))
                        ' Types starting with C, or VARCHAR, become type C with a default length
                        ' of 64. "C(10)" gives length 10, and a non-numeric length keeps 64.
                        If Temp(1).ToUpper.StartsWith("C") Or Temp(1).ToUpper.StartsWith("VARCHAR") Then
                            Dim lg As Integer = 64
                            If Temp(1).IndexOf("(") > 0 Then
                                Dim S As String = GetStringDansParentheses(Temp(1), Temp(1).IndexOf("("))
                                If IsNumeric(S) Then
                                    lg = CInt(S)
                                End If
                            End If
                            TV = Parseur.MyVariable.TypeDeVariable.C
                            V.Add(Temp(0).ToUpper, TV, "", "", lg)
                        Else
                            TV = Parseur.MyVariable.GetTypeVariable(Temp(1))
                            V.Add(Temp(0).ToUpper, TV, "", "")
                        End If

                        ' For FORMAT only LABEL ends the value, so "FORMAT 'dd' LABEL 'Jour'"
                        ' gives "'dd'" before its quotes are stripped.
                        ListeExclusion.Clear()
                        ListeExclusion.Add("LABEL")
                        Dim Format As String = GetStringAfterWordBeforeWords(Val(i), "FORMAT", ListeExclusion, True)
                        Dim Label As String = GetStringAfterWord(Val(i), "LABEL")
                        If Format <> "" Then
                            ' A value wrapped in single quotes loses the first and last character,
                            ' so "'dd'" becomes "dd".
                            If Format.StartsWith("'") And Format.EndsWith("'") Then
                                Format = Format.Substring(1, Format.Length - 2)
                            End If
                            V.Variable(Temp(0)).mFormat = Format
                        End If
                        If Label <> "" Then
                            If Label.StartsWith("'") And Label.EndsWith("'") Then
                                Label = Label.Substring(1, Label.Length - 2)
                            End If
                            V.Variable(Temp(0)).Label = Label
                        End If
                    End If
                End If
            Next i
            ' With no parsed variable, nothing is created and nothing is logged.
            If V.Count > 0 Then
                DB.AddTable(T, V, True, IsNotDump)
                ' The table is read back from DB so that its encoding and variable count can be
                ' logged.
                Dim DT As MyDatabaseTable = DB.Item(T)
                If Not DT Is Nothing Then
                    Dim TT As MyTable = DT.Table
                    onInfoLogNOTE("Création de la table " & T & " dans la base " & DB.DatabaseName)
                    onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & vbTab & T)
                    onInfoLog(vbTab & vbTab & "ENCODAGE : " & vbTab & TT.EncodeIN.EncodingName & vbTab & TT.EncodeIN.HeaderName)
                    onInfoLog(vbTab & vbTab & "NB VAR : " & TT.P)
                End If
            End If
        Else
            onInfoLogATTENTION("La table " & Temp(2) & " existe déjà dans la base.")
        End If
    End Sub

    ''' <summary>
    ''' Drops a table by the name in token 2. It differs from GestionExcludeTable in passing False
    ''' rather than True as the first flag of DeleteTABLE, and in warning rather than throwing when
    ''' the table is missing.
    ''' </summary>
    Private Sub GestionDropTable(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DB.TableExiste(Temp(2)) Then
            DB.DeleteTABLE(Temp(2), False, True)
            onInfoLogNOTE("La table " & Temp(2) & " a été supprimée de la base.")
        Else
            onInfoLogATTENTION("La table " & Temp(2) & " n'existe pas dans la base.")
        End If
    End Sub

    ''' <summary>
    ''' Excludes a table through DeleteTABLE with its first flag True. A missing table raises an
    ''' exception that stops the statement.
    ''' </summary>
    Private Sub GestionExcludeTable(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        Dim T As String = Temp(2)
        If DB.TableExiste(T) Then
            DB.DeleteTABLE(T, True, True)
            onInfoLogNOTE("La table " & Temp(2) & " a été excluse de la base.")
        Else
            Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & T & " n'existe pas dans la base " & DB.DatabaseName & ".")
        End If
    End Sub

    ''' <summary>
    ''' Creates a view from "CREATE VIEW name AS query". The query after AS is executed, and the
    ''' view is registered only when that yields a table. Its columns come from the result's
    ''' variables.
    ''' </summary>
    Private Sub GestionCreateView(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        Dim T As String = Temp(2)
        If Not DB.Vues.KeyNameExiste(T) And Not DB.TableExiste(T) Then
            Dim SS As String = GetStringAfterWord(St, "AS")
            Dim DT As MyDatabaseTable = Me.ExecuteQueury(SS)
            If Not DT Is Nothing Then
                ' The view gets a free ID from Vues, and the view and its columns are saved to
                ' both system files in turn.
                DB.Vues.Add(DB, DB.Vues.GetFreeID, T, SS)
                Dim DV As MyDatabaseVue = DB.Vues.Item(T)
                ' The view keeps a Clone of the result's variable list, not the result table's own
                ' list.
                DV.Variables = DT.Table.mVariables.Clone
                DB.Columns.AddColumnsVue(DV.ID_OBJECT, DV.Variables, True)
                DB.Vues.SaveSystemFile()
                DB.Columns.SaveSystemFile()
                onInfoLogNOTE("La vue " & T & " est créée.")
                onInfoLog(SS)
            Else
                onInfoLogATTENTION("La vue " & T & " n'a pas été créé à cause d'un problème de syntaxe.")
            End If
            ' Exit Sub follows both success and failure, so the naming warnings below apply only
            ' when the name is already taken.
            Exit Sub
        End If
        ' A taken name is reported as a view if Vues has it, and otherwise as a table.
        If DB.Vues.KeyNameExiste(T) Then
            onInfoLogATTENTION("La vue " & T & " existe déjà dans la base.")
            Exit Sub
        Else
            onInfoLogATTENTION("La nom " & T & " existe déjà dans la base.")
            Exit Sub
        End If
    End Sub

    Private Sub GestionDropView(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DB.Vues.KeyNameExiste(Temp(2)) Then
            DB.Vues.Remove(Temp(2))
            onInfoLogNOTE("La vue " & Temp(2) & " a été supprimée de la base.")
        Else
            onInfoLogATTENTION("La vue " & Temp(2) & " n'existe pas dans la base.")
        End If
    End Sub

    ''' <summary>
    ''' Prints the creation syntax of a view. The word NODROP anywhere at the first level of the
    ''' statement passes False to GetCreateSyntaxe.
    ''' </summary>
    Private Sub GestionShowView(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DB.Vues.KeyNameExiste(Temp(2)) Then
            Dim DT As MyDatabaseVue = DB.Vues.Item(Temp(2))
            Dim Drop As Boolean = True
            If HasWordFirstLevel(St, "NODROP") Then
                Drop = False
            End If
            onInfoLogNOTE("Texte de la vue : " & DT.KeyName)
            onInfoLog(DT.GetCreateSyntaxe(Drop))
        Else
            onInfoLogATTENTION("La vue " & Temp(2) & " n'existe pas dans la base.")
        End If
    End Sub

    ''' <summary>
    ''' Same as GestionShowView but for a table, resolved through DB's default indexer.
    ''' </summary>
    Private Sub GestionShowTable(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DB.TableExiste(Temp(2)) Then
            Dim DT As MyDatabaseTable = DB(Temp(2))
            Dim Drop As Boolean = True
            If HasWordFirstLevel(St, "NODROP") Then
                Drop = False
            End If
            onInfoLogNOTE("Texte de la vue : " & DT.TableName)
            onInfoLog(DT.GetCreateSyntaxe(Drop))
        Else
            onInfoLogATTENTION("La table " & Temp(2) & " n'existe pas dans la base.")
        End If
    End Sub

    ''' <summary>
    ''' Looks the database up in DataBases rather than DB, so any known database can be shown, not
    ''' only the current one.
    ''' </summary>
    Private Sub GestionShowDataBase(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DataBases.DatabaseExiste(Temp(2)) Then
            Dim DBB As MyDatabase = DataBases.Item(Temp(2))
            Dim Drop As Boolean = True
            If HasWordFirstLevel(St, "NODROP") Then
                Drop = False
            End If
            onInfoLogNOTE("Texte de la base : " & DBB.DatabaseName)
            onInfoLog(DBB.GetCreateSyntaxe(Drop))
        Else
            onInfoLogATTENTION("La base " & Temp(2) & " n'existe pas.")
        End If
    End Sub

    ''' <summary>
    ''' Deletes a whole database. DB is cleared afterwards, even when the dropped database is not
    ''' the current one, so later statements start with no current database.
    ''' </summary>
    Private Sub GestionDropDatabase(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DataBases.DatabaseExiste(Temp(2)) Then
            Dim DBB As MyDatabase = DataBases.Item(Temp(2))
            ' LockChange stays set only while DeleteDB runs. onChange(Nothing) is then raised
            ' once, after the lock is released.
            DBB.LockChange = True
            DataBases.DeleteDB(Temp(2), False, False)
            DBB.LockChange = False
            DataBases.onChange(Nothing) 'Le déclenchement de cet événement
            'met à jour l'objet précedent.
            DB = Nothing
            onInfoLogNOTE("La base de données " & Temp(2) & " a été supprimée.")
        Else
            onInfoLogATTENTION("La base de données " & Temp(2) & " n'existe pas.")
        End If
    End Sub

    ''' <summary>
    ''' Same as GestionDropDatabase except that DeleteDB gets True as its first flag and LockChange
    ''' is not set.
    ''' </summary>
    Private Sub GestionExcludeDatabase(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DataBases.DatabaseExiste(Temp(2)) Then
            DataBases.DeleteDB(Temp(2), True, False)
            DataBases.onChange(Nothing) 'Le déclenchement de cet événement
            'met à jour l'objet précedent.
            DB = Nothing
            onInfoLogNOTE("La base de données " & Temp(2) & " a été excluse.")
        Else
            onInfoLogATTENTION("La base de données " & Temp(2) & " n'existe pas.")
        End If
    End Sub

    ''' <summary>
    ''' Writes a dump of a database, e.g. "DUMP DATABASE B1 INTO 'f' BUFFER 8 NODATA". The dump is
    ''' the code page header followed by the output of DBB.Dump under the option flags.
    ''' </summary>
    Private Sub GestionDumpDataBase(ByVal St As String)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If DataBases.DatabaseExiste(Temp(2)) Then
            Dim DBB As MyDatabase = DataBases.Item(Temp(2))
            Dim ListeExclusion As New ArrayList
            ListeExclusion.Add("NODATA")
            ListeExclusion.Add("NODATABASE")
            ListeExclusion.Add("NODROP")
            ListeExclusion.Add("SQL")
            ListeExclusion.Add("BUFFER")
            ' The file name stops at any option keyword, so "INTO 'f' BUFFER 8" gives "'f'". The
            ' check below aborts before any file is created.
            Dim FichDump As String = GetStringAfterWordBeforeWords(St, "INTO", ListeExclusion, True)
            If FichDump.ToUpper = "" Then
                onInfoLogATTENTION("Vous devez spécifier un fichier .sql avec la syntaxe INTO.")
                Exit Sub
            End If
            If FichDump.StartsWith("'") And FichDump.EndsWith("'") Then
                FichDump = FichDump.Substring(1, FichDump.Length - 2)
            End If
            Dim FichierS As String = Config.Fonctions.RenvoiFichier(FichDump, ".sql", False)
            ' FileMode.Create replaces an existing file of the same name.
            Dim FS As New IO.FileStream(FichierS, IO.FileMode.Create, IO.FileAccess.Write, IO.FileShare.ReadWrite, 4096)
            Dim FR As New IO.BinaryWriter(FS, DBB.Encoding)
            ' The dump starts with the database code page as the four bytes of an Int32 from
            ' BitConverter, in machine byte order, before any content.
            Dim Enc() As Byte = BitConverter.GetBytes(DBB.Encoding.CodePage)
            FR.Write(Enc)
            ' The buffer stays 1024 unless BUFFER is followed by a number, which is then passed to
            ' Dump.
            Dim Buffer As Integer = 1024
            ListeExclusion.Clear()
            ListeExclusion.Add("NODATA")
            ListeExclusion.Add("NODATABASE")
            ListeExclusion.Add("NODROP")
            ListeExclusion.Add("SQL")
            Dim BufferS As String = GetStringAfterWordBeforeWords(St, "BUFFER", ListeExclusion, True)
            If IsNumeric(BufferS) Then
                Buffer = Integer.Parse(BufferS)
            End If
            ' Each option is a separate flag: NODATABASE, NODATA and NODROP turn theirs off, and
            ' SQL turns AsSQL on.
            Dim Database As Boolean = True
            If HasWordFirstLevel(St, "NODATABASE") Then
                Database = False
            End If
            Dim DataTable As Boolean = True
            If HasWordFirstLevel(St, "NODATA") Then
                DataTable = False
            End If
            Dim DropFirst As Boolean = True
            If HasWordFirstLevel(St, "NODROP") Then
                DropFirst = False
            End If
            Dim AsSQL As Boolean = False
            If HasWordFirstLevel(St, "SQL") Then
                AsSQL = True
            End If
            DBB.Dump(FR, DataTable, DropFirst, Database, AsSQL, Buffer)
            FR.Close()
            FS.Close()
            Dim FI As New IO.FileInfo(FichierS)
            onInfoLogNOTE("Création du DUMP : " & FichDump & ".")
            ' The size is Length / 1024, a floating division, so 1536 bytes gives 1.5 before
            ' formatting.
            onInfoLog(vbTab & vbTab & "Taille du fichier : " & Format(FI.Length / 1024, "# ### ##0 Ko") & ".")
        Else
            onInfoLogATTENTION("La base " & Temp(2) & " n'existe pas.")
        End If
    End Sub

    ''' <summary>
    ''' Builds DB.Path + separator + Nom + Extension and rejects any name whose full path falls
    ''' outside that folder, ignoring case. Because the base ends with a separator, "..\x" or a
    ''' sibling folder whose name merely begins with the same text is rejected with an exception.
    ''' </summary>
    Private Function GetCheminDansBase(ByVal Nom As String, ByVal Extension As String) As String
        Dim Chemin As String = DB.Path & IO.Path.DirectorySeparatorChar & Nom & Extension
        Dim Base As String = IO.Path.GetFullPath(DB.Path & IO.Path.DirectorySeparatorChar)
        If Not IO.Path.GetFullPath(Chemin).StartsWith(Base, StringComparison.OrdinalIgnoreCase) Then
            Throw New InvalidCastException("ERREUR:" & vbTab & "Le nom " & Nom & " n'est pas valide dans la base " & DB.DatabaseName & ".")
        End If
        Return Chemin
    End Function

    ''' <summary>
    ''' Reads a whole file into a byte array. The length goes through CInt, so a file longer than
    ''' Integer.MaxValue bytes raises OverflowException, and a missing file fails at FileMode.Open.
    ''' </summary>
    Friend Function GetByteArray(ByVal Path As String) As Byte()
        Dim FN As New IO.FileStream(Path, IO.FileMode.Open)
        FN.Seek(0, IO.SeekOrigin.Begin)
        Dim FR As New IO.BinaryReader(FN)
        FR.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Dim DataRaw(CInt(FR.BaseStream.Length)) As Byte
        DataRaw = FR.ReadBytes(CInt(FR.BaseStream.Length))
        FR.Close()
        FN.Close()
        Return DataRaw
    End Function

    ''' <summary>
    ''' Restores a map: tokens 4 and 6 are the byte counts of the .msh and then the .msx data that
    ''' follow in FR. If either is not numeric, nothing is read from FR.
    ''' </summary>
    Private Sub GestionCreateMSH(ByVal FR As System.IO.BinaryReader, ByVal St As String, ByVal Buffer As Integer)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If IsNumeric(Temp(4)) And IsNumeric(Temp(6)) Then
            Dim Lt As Long = Long.Parse(Temp(4))
            Dim Lx As Long = Long.Parse(Temp(6))
            Dim RAW() As Byte
            Dim CheminMsh As String = GetCheminDansBase(Temp(2), ".msh")
            Dim CheminMsx As String = GetCheminDansBase(Temp(2), ".msx")
            Dim FS As New IO.FileStream(CheminMsh, IO.FileMode.Create, IO.FileAccess.Write)
            Dim DWS As New IO.BinaryWriter(FS, Text.Encoding.GetEncoding("iso-8859-1"))
            ' Chunks are Buffer kilobytes; Buffer = 1 gives 1024-byte reads.
            Dim Buf As Integer = 1024 * Buffer
            Dim TotalLue As Integer = 0
            ' The loop counter jumps by a chunk per pass. With Lt = 2500 and Buf = 1024, it reads
            ' 1024, 1024, then 2500 - 2049 + 1 = 452, for exactly 2500 bytes in all.
            For i As Long = 1 To Lt
                If i + Buf - 1 <= Lt Then
                    RAW = FR.ReadBytes(Buf)
                    TotalLue += Buf
                    i += Buf - 1
                Else
                    Dim Qte As Integer = CInt(Lt - i + 1)
                    RAW = FR.ReadBytes(Qte)
                    TotalLue += Qte
                    i = Lt
                End If
                DWS.Write(RAW)
            Next
            DWS.Close()
            FS.Close()
            ' The .msx data is read straight after the .msh data, so the order of the two counts
            ' in the statement must match the stream.
            FS = New IO.FileStream(CheminMsx, IO.FileMode.Create, IO.FileAccess.Write)
            DWS = New IO.BinaryWriter(FS, Text.Encoding.GetEncoding("iso-8859-1"))
            TotalLue = 0
            For i As Long = 1 To Lx
                If i + Buf - 1 <= Lx Then
                    RAW = FR.ReadBytes(Buf)
                    TotalLue += Buf
                    i += Buf - 1
                Else
                    Dim Qte As Integer = CInt(Lx - i + 1)
                    RAW = FR.ReadBytes(Qte)
                    TotalLue += Qte
                    i = Lx
                End If
                DWS.Write(RAW)
            Next
            DWS.Close()
            FS.Close()
            onInfoLogNOTE("Création du fond de carte " & Temp(2) & " dans la base " & DB.DatabaseName)
            ' Only the .msh size is logged.
            onInfoLog(vbTab & vbTab & "Taille du fichier : " & Format(Lt / 1024, "# ##0 Ko"))
        End If

    End Sub

    ''' <summary>
    ''' Restores a table file. Token 4 is the byte count of the .selrazo data that follows in the
    ''' stream. The table is registered only if the written file yields variables.
    ''' </summary>
    Private Sub GestionCreateSELRAZO(ByVal FR As System.IO.BinaryReader, ByVal St As String, ByVal Buffer As Integer)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        If IsNumeric(Temp(4)) Then
            Dim Lt As Long = Long.Parse(Temp(4))
            'Création de la table
            Dim RAW() As Byte
            Dim CheminSelrazo As String = GetCheminDansBase(Temp(2), ".selrazo")
            Dim FS As New IO.FileStream(CheminSelrazo, IO.FileMode.Create, IO.FileAccess.Write)
            ' Only raw byte arrays are written, so the writer's text encoding plays no part here.
            Dim DWS As New IO.BinaryWriter(FS)
            Dim Buf As Integer = 1024 * Buffer
            Dim TotalLue As Integer = 0
            For i As Long = 1 To Lt
                If i + Buf - 1 <= Lt Then
                    RAW = FR.ReadBytes(Buf)
                    TotalLue += Buf
                    i += Buf - 1
                Else
                    Dim Qte As Integer = CInt(Lt - i + 1)
                    RAW = FR.ReadBytes(Qte)
                    TotalLue += Qte
                    i = Lt
                End If
                DWS.Write(RAW)
            Next
            DWS.Close()
            FS.Close()
            Dim Table As New MyTable
            Table.Fichier = CheminSelrazo
            If Not Table.mVariables Is Nothing Then
                ' The database takes on this table's encoding only while it holds no table yet, so
                ' later tables never change it.
                If DB.Count = 0 Then
                    If Not Table.EncodeIN.Equals(DB.Encoding) Then
                        DB.Encoding = Table.EncodeIN
                    End If
                End If
                ' Both flags of AddTable are False here, whereas CREATE TABLE passes True and
                ' IsNotDump.
                DB.AddTable(Temp(2), Table.mVariables, False, False)
                If Not Table Is Nothing Then
                    onInfoLogNOTE("Création de la table " & Temp(2) & " dans la base " & DB.DatabaseName)
                    onInfoLog(vbTab & vbTab & "ENCODAGE : " & vbTab & Table.EncodeIN.EncodingName & vbTab & Table.EncodeIN.HeaderName)
                    onInfoLog(vbTab & vbTab & "NB OBS : " & Format(Table.N, "# ##0") & "   ; NB VAR : " & Table.P)
                    onInfoLog(vbTab & vbTab & "Taille du fichier : " & Format(Lt / 1024, "# ##0 Ko"))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Restores an index file whose byte count follows LENGTH in the statement. The index name is
    ''' token 5 when token 4 is INDEX or PRIMARYKEY and token 7 otherwise, and it is cut at any "(".
    ''' </summary>
    Private Sub GestionCreateIDX(ByVal FR As System.IO.BinaryReader, ByVal St As String, ByVal Buffer As Integer)
        Dim Temp() As String = (St).Split(New Char() {" "c})
        Dim Length As String = GetStringAfterWord(St, "LENGTH")
        Dim NomTable As String = Temp(2)
        Dim NomIndex As String
        If Temp(4).ToUpper = "INDEX" Or Temp(4).ToUpper = "PRIMARYKEY" Then
            NomIndex = Temp(5)
        Else
            NomIndex = Temp(7)
        End If
        If NomIndex.IndexOf("(") > 0 Then
            NomIndex = NomIndex.Substring(0, NomIndex.IndexOf("("))
        End If
        ' When the table is missing, the LENGTH bytes are still read one by one so that FR stays
        ' aligned with the next statement. A non-numeric LENGTH skips nothing.
        If Not DB.TableExiste(NomTable) Then
            onInfoLogATTENTION("La table " & NomTable & " n'existe pas dans la base " & DB.DatabaseName)
            If Temp(4).ToUpper = "PRIMARYKEY" Then
                onInfoLogATTENTION("La clé primaire " & NomIndex & " n'a pas été recréé.")
            Else
                onInfoLogATTENTION("L'index " & NomIndex & " n'a pas été recréé.")
            End If
            Dim L As Long
            If IsNumeric(Length.Trim) Then
                L = Long.Parse(Length.Trim)
                For k As Long = 1 To L
                    FR.ReadByte()
                Next k
            End If
            Exit Sub
        End If
        Dim Lig As Long
        ' Without a numeric LENGTH, neither a file is written nor an index registered.
        If IsNumeric(Length.Trim) Then
            Lig = Long.Parse(Length.Trim)
            ' The index file is named after the index, not the table, inside the database folder.
            Dim FST As New IO.FileStream(GetCheminDansBase(NomIndex, ".idx"), IO.FileMode.Create, IO.FileAccess.Write)
            Dim DW As New IO.BinaryWriter(FST)
            Dim Buf As Integer = 1024 * Buffer
            Dim DATA() As Byte
            ' Same chunked copy as the other restore handlers, stopping at exactly Lig bytes.
            For i As Long = 1 To Lig
                If i + Buf - 1 <= Lig Then
                    DATA = FR.ReadBytes(Buf)
                    i += Buf - 1
                Else
                    DATA = FR.ReadBytes(CInt(Lig - i + 1))
                    i = Lig
                End If
                DW.Write(DATA)
            Next
            DW.Close()
            FST.Close()
            If Temp(4).ToUpper = "PRIMARYKEY" Then
                onInfoLogNOTE("Création de la clé primaire " & Temp(2) & " dans la base " & DB.DatabaseName)
            Else
                onInfoLogNOTE("Création de l'index " & Temp(2) & " dans la base " & DB.DatabaseName)
            End If
            onInfoLog(vbTab & vbTab & "Taille du fichier : " & Format(Lig / 1024, "# ##0 Ko"))
            ' Once the file exists, token 4 selects the registration: INDEX, PRIMARYKEY, or any
            ' other keyword for a non-unique index, each called with False as its last argument.
            Dim DT As MyDatabaseTable = DB.Item(NomTable)
            If Temp(4).ToUpper = "INDEX" Then
                GestionAlterIndex(DT, St, Temp, False)
            ElseIf Temp(4).ToUpper = "PRIMARYKEY" Then
                GestionAlterPrimaryKey(DT, St, Temp, False)
            Else
                GestionAlterIndexNonUnique(DT, St, Temp, False)
            End If
        End If
    End Sub

End Class
End Namespace
