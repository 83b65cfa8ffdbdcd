' Handles the ALTER TABLE command family and builds joined temporary tables. GestionAlterTable
' splits the command on spaces and picks one Gestion* handler through a chain of Is* tests. Each
' handler reads names from fixed token positions and column lists from the first parenthesised
' group of the statement. Handlers change the schema objects held by DB: the table's variables,
' DB.PrimaryKeys, DB.Indexs and DB.ForeignKeys. Most report problems through onInfoLogATTENTION
' and successes through onInfoLogNOTE, while the foreign-key handler and the join throw
' InvalidCastException with an "ERREUR:" prefix.
Imports Selrazo.Parseur
Imports Selrazo.Data.Database.Index
Imports Selrazo.Config

Namespace Database
Partial Public Class ClasseProcDATABASE

    ''' <summary>
    ''' Joins DT1 and DT2 with the given ON clause and join type T, then returns the result as a new
    ''' temporary table registered in DT1's database. Any join type, not only inner, passes through
    ''' unchanged to MyDatabaseJOIN.
    ''' </summary>
    Private Function SolveINNERJOIN(ByVal DT1 As MyDatabaseTable, ByVal DT2 As MyDatabaseTable, ByVal ClauseON As String, ByVal T As MyDatabaseJOIN.TypeDeJointure) As MyDatabaseTable
        Dim D As MyDatabaseJOIN
        Dim NomTemp As String
        ' All four inputs must be set on the join object before Execute runs, because Execute
        ' reads them from its properties.
        D = New MyDatabaseJOIN()
        D.Table1 = DT1
        D.Table2 = DT2
        D.ClauseON = ClauseON
        D.TypeJointure = T
        Try
            D.Execute()
        Catch ex As Exception
            Throw New InvalidCastException("ERREUR:" & vbTab & "la clause JOIN n'est pas correcte. " & DT1.TableName & " JOIN " & DT2.TableName & "." & vbCrLf & ex.Message)
        End Try
        ' The output table is attached under a free temporary name in DT1's database, even when
        ' DT2 belongs to another one. It is then read back through the database indexer by that
        ' name, so the caller gets the attached table object rather than D.TabOut directly.
        NomTemp = MyDatabaseTable.GetFreeTemporaireTableName(DT1.DataBase)
        DT1.DataBase.AttacheTableTemporaire(D.TabOut, NomTemp)
        Return DT1.DataBase(NomTemp)
    End Function

#Region "Gestion Alter Table"

    ''' <summary>
    ''' Dispatches one ALTER TABLE statement to its handler. The command is ignored without any
    ''' message when the table at token index 2 does not exist or when no Is* test matches.
    ''' </summary>
    Private Sub GestionAlterTable(ByVal St As String)
        '----------------------------------------------------------------------------------------
        '-- GESTION DE LA COMMANDE ALTER TABLE
        Dim L() As String
        Dim Dt As MyDatabaseTable
        ' The split is on a single space, so consecutive spaces produce empty tokens and shift
        ' every index the handlers read, such as 2, 5, 6 and 7.
        L = St.Split(New Char() {Chr(32)})
        If DB.TableExiste(L(2)) Then
            Dt = DB(L(2))
            ' The tests run in this order and the first match wins, so a more specific form must
            ' be tested before a broader one that could also match its tokens.
            If IsAddPrimary(L) Then
                GestionAlterPrimaryKey(Dt, St, L)
            ElseIf IsDropPrimary(L) Then
                GestionDropPrimaryKey(Dt, St, L)
            ElseIf IsAddIndex(L) Then
                GestionAlterIndex(Dt, St, L)
            ElseIf IsAddIndexNonUnique(L) Then
                GestionAlterIndexNonUnique(Dt, St, L)
            ElseIf IsDropIndex(L) Then
                GestionDropIndex(Dt, St, L)
            ElseIf IsAddForeign(L) Then
                GestionAlterForeignKey(Dt, St, L)
            ElseIf IsDropForeign(L) Then
                GestionDropForeignKey(Dt, St, L)
            ElseIf IsAlterColumn(L) Then
                GestionAlterColumn(Dt, St, L)
            ElseIf IsAddColumn(L) Then
                GestionAlterAddColumn(Dt, St, L)
            ElseIf IsDropColumn(L) Then
                GestionAlterDropColumn(Dt, St, L)
            ElseIf IsAddDefault(L) Then
                GestionAlterDefault(Dt, St, L)
            ElseIf IsAddCheck(L) Then
                GestionAlterCheck(Dt, St, L)
            ElseIf IsDropConstraint(L) Then
                GestionDropConstraint(Dt, St, L)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Changes an existing column in place: rename (NAME), type (TYPE), display format (FORMAT),
    ''' label (LABEL) and position (AFTER or FIRST). Temp(5) names the column to change, and at
    ''' least seven tokens are required; with fewer tokens nothing happens.
    ''' </summary>
    Private Sub GestionAlterColumn(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim V1, V2 As MyVariable
        Dim Liste As ArrayList
        Dim Avant As Boolean
        Dim Apres As String
        Dim F, L As String
        Dim TV As MyVariable.TypeDeVariable
        Dim Longeur As Integer
        Dim C, LS As String
        Dim VA As MyVariable
        If Temp.Length > 6 Then
            If DT.Table.mVariables.VariableExiste(Temp(5)) Then
                ' Two clones are taken. V2 keeps the column's current definition and V1 receives
                ' the requested changes, so DT.AlterColumn can compare the old and new
                ' definitions. The stored variable is not touched until that call.
                V1 = DT.Table.mVariables.Variable(Temp(5)).Clone
                V2 = DT.Table.mVariables.Variable(Temp(5)).Clone
                If Temp.Length > 6 Then
                    ' Each GetStringAfterWordBeforeWords call gets only the keywords that come
                    ' after the current one in the order NAME, TYPE, FORMAT, LABEL, AFTER, FIRST.
                    ' The list is cleared and shortened before each later clause is read.
                    Liste = New ArrayList()
                    Liste.Add("TYPE")
                    Liste.Add("FORMAT")
                    Liste.Add("LABEL")
                    Liste.Add("AFTER")
                    Liste.Add("FIRST")
                    ' The new name is checked in upper case for validity and must not already
                    ' exist in the table. Either failure logs a warning and aborts before any
                    ' change is made.
                    C = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "NAME", Liste, True)
                    If C <> "" Then
                        If MyVariable.IsValidNomVariable(C.ToUpper) Then
                            If Not DT.Table.mVariables.VariableExiste(C.ToUpper) Then
                                V1.Nom = C.ToUpper()
                            Else
                                onInfoLogATTENTION("La variable " & C.ToUpper & " existe déjà dans la table " & DT.TableName & ".")
                                Exit Sub
                            End If
                        Else
                            onInfoLogATTENTION("Le nom de variable " & C.ToUpper & " n'est pas valide.")
                            Exit Sub
                        End If
                    End If
                    Liste.Clear()
                    Liste.Add("FORMAT")
                    Liste.Add("LABEL")
                    Liste.Add("AFTER")
                    Liste.Add("FIRST")
                    F = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "TYPE", Liste, True)
                    If F <> "" Then
                        TV = MyVariable.GetTypeVariable(F)
                        ' A type starting with C or VARCHAR becomes a character column with a
                        ' default length of 64. A numeric value in parentheses replaces that
                        ' length, so C(10) gives length 10, while C(abc) or a bare VARCHAR keeps
                        ' 64. Every other type text goes through GetTypeVariable.
                        If (F.ToUpper.StartsWith("C") Or F.ToUpper.StartsWith("VARCHAR")) Then
                            Longeur = 64
                            If F.IndexOf("(") > 0 Then
                                LS = MyCodeFonctions.GetStringDansParentheses(F, F.IndexOf("("))
                                If IsNumeric(LS) Then Longeur = CInt(LS)
                            End If
                            TV = MyVariable.TypeDeVariable.C
                            V1.mType = TV
                            V1.Longueur = Longeur
                        Else
                            TV = MyVariable.GetTypeVariable(F)
                            V1.mType = TV
                        End If
                    End If
                    Liste.Clear()
                    Liste.Add("LABEL")
                    Liste.Add("AFTER")
                    Liste.Add("FIRST")
                    L = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "FORMAT", Liste, True)
                    If L <> "" Then
                        ' Surrounding single quotes are removed, so 'dd/mm/yyyy' is stored as
                        ' dd/mm/yyyy. Text without both quotes is stored as given.
                        If L.StartsWith("'") And L.EndsWith("'") Then L = L.Substring(1, L.Length - 2)
                        V1.mFormat = L
                    End If
                    Liste.Clear()
                    Liste.Add("AFTER")
                    Liste.Add("FIRST")
                    F = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "LABEL", Liste, True)
                    If F <> "" Then
                        If F.StartsWith("'") And F.EndsWith("'") Then F = F.Substring(1, F.Length - 2)
                        V1.Label = F
                    End If
                    ' Avant means "place first". AFTER takes precedence, and FIRST is only checked
                    ' when no AFTER text is found.
                    Avant = False
                    Apres = MyCodeFonctions.GetStringAfterWord(St, "AFTER")
                    If Apres <> "" Then
                        ' The AFTER target must already exist in the table, otherwise the whole
                        ' change is abandoned before AlterColumn runs.
                        VA = DT.Table.mVariables.Variable(Apres.Trim)
                        If VA Is Nothing Then
                            onInfoLogATTENTION("La colonne " & Apres.Trim & " n'existe pas dans la table " & DT.TableName & ".")
                            Exit Sub
                        End If
                    ElseIf MyCodeFonctions.HasWordFirstLevel(St, "FIRST") Then
                        Avant = True
                    End If
                    DT.AlterColumn(V2, V1, VA, Avant)
                    ' Success is judged by looking up the new name afterwards, not by a return
                    ' value from AlterColumn.
                    If DT.Table.mVariables.VariableExiste(V1.Nom) Then
                        onInfoLogNOTE("La colonne " & V2.Nom & " a été modifiée dans la table " & DT.TableName & " en " & V1.Nom & " .")
                    Else
                        onInfoLogATTENTION("Un problème est survenu lors de l'ajout de la colonne " & V1.Nom & ".")
                    End If
                Else
                    onInfoLogATTENTION("La type de la variable " & V1.Nom & " n'est pas défini.")
                    Exit Sub
                End If
            Else
                onInfoLogATTENTION("La variable " & Temp(5).ToUpper & " n'existe pas dans la table " & DT.TableName & ".")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a new column. Temp(5) is its name and Temp(6) its type token, with optional FORMAT,
    ''' LABEL and AFTER or FIRST clauses. At least seven tokens are needed, the name must be valid
    ''' in upper case, and it must not already exist in the table.
    ''' </summary>
    Private Sub GestionAlterAddColumn(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim V1 As MyVariable
        Dim Apres As String
        Dim Liste As ArrayList
        Dim F, L As String
        Dim TV As MyVariable.TypeDeVariable
        Dim Longeur As Integer
        Dim LS As String
        Dim VA As MyVariable
        If Temp.Length > 6 Then
            If MyVariable.IsValidNomVariable(Temp(5).ToUpper()) Then
                If Not DT.Table.mVariables.VariableExiste(Temp(5)) Then
                    V1 = New MyVariable()
                    V1.Nom = Temp(5).ToUpper()
                    If Temp.Length > 6 Then
                        ' The type token follows the same rule as in GestionAlterColumn: C or
                        ' VARCHAR gives a character column of length 64, or the numeric value
                        ' inside the parentheses, for example VARCHAR(30) gives 30.
                        TV = MyVariable.GetTypeVariable(Temp(6))
                        If (Temp(6).ToUpper.StartsWith("C") Or Temp(6).ToUpper.StartsWith("VARCHAR")) Then
                            Longeur = 64
                            If Temp(6).IndexOf("(") > 0 Then
                                LS = MyCodeFonctions.GetStringDansParentheses(Temp(6), Temp(6).IndexOf("("))
                                If IsNumeric(LS) Then Longeur = CInt(LS)
                            End If
                            TV = MyVariable.TypeDeVariable.C
                            V1.mType = TV
                            V1.Longueur = Longeur
                        Else
                            TV = MyVariable.GetTypeVariable(Temp(6))
                            V1.mType = TV
                        End If
                        ' FORMAT must come before LABEL and AFTER, and LABEL before AFTER, because
                        ' each clause stops at the later keywords only.
                        Liste = New ArrayList()
                        Liste.Add("LABEL")
                        Liste.Add("AFTER")
                        L = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "FORMAT", Liste, True)
                        If L <> "" Then
                            If L.StartsWith("'") And L.EndsWith("'") Then L = L.Substring(1, L.Length - 2)
                            V1.mFormat = L
                        End If
                        Liste.Clear()
                        Liste.Add("AFTER")
                        F = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "LABEL", Liste, True)
                        If F <> "" Then
                            If F.StartsWith("'") And F.EndsWith("'") Then F = F.Substring(1, F.Length - 2)
                            V1.Label = F
                        End If
                        ' Placement: AFTER an existing column inserts after that column's stored
                        ' name. A statement ending in FIRST inserts at the front. Otherwise the
                        ' column is appended. An unknown AFTER column logs a warning and adds
                        ' nothing.
                        Apres = MyCodeFonctions.GetStringAfterWord(St, "AFTER")
                        If Apres <> "" Then
                            VA = DT.Table.mVariables.Variable(Apres.Trim)
                            If VA IsNot Nothing Then
                                DT.AddColumn(V1, False, VA.Nom)
                            Else
                                onInfoLogATTENTION("La colonne " & Apres.Trim & " n'existe pas dans la table " & DT.TableName & ".")
                            End If
                        ElseIf St.ToUpper.EndsWith("FIRST") Then
                            DT.AddColumn(V1, True, "")
                        Else
                            DT.AddColumn(V1, False, "")
                        End If
                        ' Success is confirmed by checking that the upper-cased name now exists in
                        ' the table.
                        If DT.Table.mVariables.VariableExiste(V1.Nom) Then
                            onInfoLogNOTE("La colonne " & V1.Nom & " a été ajoutée de la table " & DT.TableName & ".")
                        Else
                            onInfoLogATTENTION("Un problème est survenu lors de l'ajout de la colonne " & V1.Nom & ".")
                        End If
                    Else
                        onInfoLogATTENTION("La type de la variable " & V1.Nom & " n'est pas défini.")
                    End If
                Else
                    onInfoLogATTENTION("La variable " & Temp(5).ToUpper & " existe déjà dans la table " & DT.TableName & ".")
                End If
            Else
                onInfoLogATTENTION("Le nom de variable " & Temp(5).ToUpper & " n'est pas valide.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops the column named by Temp(5) and only acts when the statement has exactly six tokens.
    ''' When DropColumn returns False, the warning explains the first blocking reason found.
    ''' </summary>
    Private Sub GestionAlterDropColumn(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim V As MyVariable
        Dim IK As MyPrimaryKey
        Dim IDX As MyDatabaseIndex
        If Temp.Length = 6 Then
            V = DT.Table.mVariables.Variable(Temp(5))
            If V IsNot Nothing Then
                If DT.DropColumn(V.Nom) Then
                    onInfoLogNOTE("La colonne " & V.Nom & " a été supprimée de la table " & DT.TableName & ".")
                Else
                    ' Blockers are checked in a fixed order: primary key membership, then a
                    ' foreign key reference, then any index on the column. Only the first match is
                    ' reported, and a generic warning covers every other failure.
                    If DT.IsPrimaryKeyColumn(V.Nom) Then
                        IK = DT.GetPrimaryKey
                        onInfoLogATTENTION("La clé primaire " & IK.KeyName & " contient la colonne " & V.Nom & ".")
                        onInfoLogATTENTION("Vous devez d'abord supprimer l'index avant de supprimer la colonne.")
                    ElseIf DT.IsForeignKeyColumn(V.Nom) Then
                        onInfoLogATTENTION("Une clé étrangère fait référence à la colonne " & V.Nom & ".")
                        onInfoLogATTENTION("Vous devez d'abord supprimer les clés étrangères avant de supprimer la colonne.")
                    Else
                        IDX = DT.GetIndexVariable(V.Nom)
                        If IDX IsNot Nothing Then
                            onInfoLogATTENTION("L'index " & IDX.KeyName & " contient la colonne " & V.Nom & ".")
                            onInfoLogATTENTION("Vous devez d'abord supprimer l'index avant de supprimer la colonne.")
                        Else
                            onInfoLogATTENTION("Un problème est survenu lors de la suppression de la colonne " & V.Nom & ".")
                        End If
                    End If
                End If
            Else
                onInfoLogATTENTION("La colonne " & Temp(5) & " n'existe pas dans la table " & DT.TableName & ".")
            End If
        End If
    End Sub

    Private Sub GestionAlterPrimaryKey(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        GestionAlterPrimaryKey(DT, St, Temp, True)
    End Sub

    ''' <summary>
    ''' Creates or changes the table's primary key. The key name is Temp(5) cut at its first "(", so
    ''' PK_CLI(ID,NOM) gives PK_CLI. Construit is passed only to ModifyKey when an existing key is
    ''' changed, and the one-argument-shorter overload passes True.
    ''' </summary>
    Private Sub GestionAlterPrimaryKey(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String, ByVal Construit As Boolean)
        Dim S As String
        Dim SColonnes As String
        Dim MyArray As MyStringArray
        Dim ValidColonnes As Boolean
        Dim Liste As ArrayList
        Dim Ik As MyPrimaryKey
        Dim I As Integer
        Dim Vars As MyVariables

        S = Temp(5)
        If S.IndexOf("(") > 0 Then
            S = S.Substring(0, S.IndexOf("("))
        End If
        ' The columns come from the first parenthesised group anywhere in the statement and are
        ' split on commas.
        SColonnes = MyCodeFonctions.GetStringDansParentheses(St, St.IndexOf("("))
        MyArray = MyCodeFonctions.GetArrayValues(SColonnes, ",")
        ' -- on verifie que les variables existent 
        ValidColonnes = True

        Vars = DT.Table.mVariables
        Liste = New ArrayList()
        For I = 0 To MyArray.Count - 1
            If Vars.VariableExiste(MyArray.Item(I)) Then
                ' Each column is stored as its variable index plus one, so the variable at index 0
                ' is recorded as 1. Unknown columns are each logged, and any one of them cancels
                ' the whole operation.
                Liste.Add(Vars.IndiceVariable(MyArray.Item(I)) + 1)
            Else
                ValidColonnes = False
                onInfoLogATTENTION("La varable " & MyArray.Item(I) & " n'existe pas dans la table " & Temp(2))
            End If
        Next

        If ValidColonnes Then
            Ik = DT.GetPrimaryKey
            ' A table without a primary key gets a new one, but only when no key in the database
            ' already uses the name. A name that is already used adds nothing and logs nothing.
            If Ik Is Nothing Then
                If Not DB.PrimaryKeys.KeyNameExiste(S) Then
                    DB.PrimaryKeys.Add(DB, S, DT.ID_OBJECT, Liste)
                    Ik = DT.GetPrimaryKey
                    If Ik IsNot Nothing Then
                        onInfoLogNOTE("Ajout de la clé primaire " & S & " à la table " & DT.TableName)
                    End If
                End If
            Else
                ' An existing key is renamed only when the new name is free in the database,
                ' otherwise it keeps its old name. Its columns are replaced by Liste either way.
                If Ik.KeyName <> S Then
                    If Not DB.PrimaryKeys.KeyNameExiste(S) Then
                        Ik.KeyName = S
                    End If
                End If
                Ik.ModifyKey(Liste, Construit)
                onInfoLogNOTE("Modification de la clé primaire " & S & " sur la table " & DT.TableName)
            End If
            ' Saved as the Clé primaire form saves, so the key lasts past this session.
            DB.PrimaryKeys.SaveSystemFile()
            DB.Indexs.SaveSystemFile()
        End If
    End Sub

    Private Sub GestionAlterIndex(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        GestionAlterIndex(DT, St, Temp, True)
    End Sub

    ''' <summary>
    ''' Creates a unique index named by Temp(5), cut at "(", over the listed columns. Each column
    ''' may carry a sort suffix, as in (NOM DESC, ID). Index names are looked up in DB.Indexs, so a
    ''' name must be unique across the whole database, not only within this table.
    ''' </summary>
    Private Sub GestionAlterIndex(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String, ByVal Construit As Boolean)
        Dim S As String
        Dim SColonnes As String
        Dim MyArray As MyStringArray
        Dim ValidColonnes As Boolean
        Dim Liste As ArrayList
        Dim IDX As MyDatabaseIndex
        Dim I As Integer
        Dim VS As String()
        Dim Vars As MyVariables
        Dim SAV As MyIndexValue.SortOrder
        Dim TSAV As MyOrderValueArray
        Dim E As Exception
        S = Temp(5)
        If S.IndexOf("(") > 0 Then
            S = S.Substring(0, S.IndexOf("("))
        End If
        SColonnes = MyCodeFonctions.GetStringDansParentheses(St, St.IndexOf("("))
        MyArray = MyCodeFonctions.GetArrayValues(SColonnes, ",")
        ' -- on verifie que les variables existent 
        ValidColonnes = True
        Vars = DT.Table.mVariables
        Liste = New ArrayList()
        ' TSAV holds one sort order per valid column, in the same order as Liste, so the two lists
        ' stay parallel when passed to Indexs.Add.
        TSAV = New MyOrderValueArray()
        For I = 0 To MyArray.Count - 1
            ' A column entry with no suffix, or with more than one space, such as NOM  DESC, does
            ' not split into exactly two parts and gets Asc.
            VS = MyArray.Item(I).Split(New Char() {Chr(32)})
            If Vars.VariableExiste(VS(0)) Then
                Liste.Add(Vars.IndiceVariable(VS(0)) + 1)
                If VS.Length <> 2 Then
                    TSAV.Add(MyIndexValue.SortOrder.Asc)
                ElseIf VS.Length = 2 Then
                    SAV = MyIndexValue.SortOrder.Asc
                    Try
                        ' Enum.Parse ignores case here, so the suffix must match a member
                        ' name in any case, such as Asc or ASC. Any suffix that fails to parse is swallowed
                        ' and the column falls back to Asc.
                        SAV = CType(System.Enum.Parse(GetType(MyIndexValue.SortOrder), VS(1), True), MyIndexValue.SortOrder)
                    Catch ex As Exception
                        E = ex
                    End Try
                    TSAV.Add(SAV)
                End If
            Else
                ValidColonnes = False
                onInfoLogATTENTION("La varable " & MyArray.Item(I) & " n'existe pas dans la table " & Temp(2))
            End If
        Next
        If ValidColonnes Then
            ' An existing index of the same name stops creation with a warning. Otherwise the
            ' index is added with a fresh ID from GetFreeID and the unique flag True.
            IDX = DB.Indexs(S)
            If IDX Is Nothing Then
                DB.Indexs.Add(DB, S, DB.Indexs.GetFreeID(), DT.ID_OBJECT, Liste, TSAV, True)
                IDX = DB.Indexs(S)
                If IDX IsNot Nothing Then
                    ' With Construit set, the index entries are built immediately over the current
                    ' rows. Without it, only the definition is registered.
                    If Construit Then IDX.ConstruitIndex(True)
                    onInfoLogNOTE("Ajout de l'index " & S & " à la table " & DT.TableName)
                Else
                    onInfoLogATTENTION("L'index " & S & " n'a pas été créé dans la base " & DB.DatabaseName)
                End If
            Else
                onInfoLogATTENTION("L'index " & S & " existe déjà dans la base " & DB.DatabaseName)
            End If
        End If
    End Sub

    Private Sub GestionAlterIndexNonUnique(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        GestionAlterIndexNonUnique(DT, St, Temp, True)
    End Sub

    ''' <summary>
    ''' Works like GestionAlterIndex for a non-unique index, except that the index name is read from
    ''' Temp(7) and Indexs.Add gets False as its last argument.
    ''' </summary>
    Private Sub GestionAlterIndexNonUnique(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String, ByVal Construit As Boolean)
        Dim S As String
        Dim SColonnes As String
        Dim MyArray As MyStringArray
        Dim ValidColonnes As Boolean
        Dim Liste As ArrayList
        Dim IDX As MyDatabaseIndex
        Dim I As Integer
        Dim VS As String()
        Dim Vars As MyVariables
        Dim SAV As MyIndexValue.SortOrder
        Dim TSAV As MyOrderValueArray
        Dim E As Exception
        S = Temp(7)
        If S.IndexOf("(") > 0 Then
            S = S.Substring(0, S.IndexOf("("))
        End If
        SColonnes = MyCodeFonctions.GetStringDansParentheses(St, St.IndexOf("("))
        MyArray = MyCodeFonctions.GetArrayValues(SColonnes, ",")
        ' -- on verifie que les variables existent 
        ValidColonnes = True
        Vars = DT.Table.mVariables
        Liste = New ArrayList()
        TSAV = New MyOrderValueArray()
        For I = 0 To MyArray.Count - 1
            VS = MyArray.Item(I).Split(New Char() {Chr(32)})
            If Vars.VariableExiste(VS(0)) Then
                Liste.Add(Vars.IndiceVariable(VS(0)) + 1)
                If VS.Length <> 2 Then
                    TSAV.Add(MyIndexValue.SortOrder.Asc)
                ElseIf VS.Length = 2 Then
                    SAV = MyIndexValue.SortOrder.Asc
                    Try
                        ' This Enum.Parse overload is case-sensitive, so the suffix must match a
                        ' SortOrder member name exactly. Any other text silently leaves Asc.
                        SAV = CType(System.Enum.Parse(GetType(MyIndexValue.SortOrder), VS(1)), MyIndexValue.SortOrder)
                    Catch ex As Exception
                        E = ex
                    End Try
                    TSAV.Add(SAV)
                End If
            Else
                ValidColonnes = False
                onInfoLogATTENTION("La varable " & MyArray.Item(I) & " n'existe pas dans la table " & Temp(2))
            End If
        Next
        If ValidColonnes Then
            IDX = DB.Indexs(S)
            If IDX Is Nothing Then
                DB.Indexs.Add(DB, S, DB.Indexs.GetFreeID(), DT.ID_OBJECT, Liste, TSAV, False)
                IDX = DB.Indexs(S)
                If IDX IsNot Nothing Then
                    If Construit Then IDX.ConstruitIndex(True)
                    onInfoLogNOTE("Ajout de l'index " & S & " à la table " & DT.TableName)
                Else
                    onInfoLogATTENTION("L'index " & S & " n'a pas été créé dans la base " & DB.DatabaseName)
                End If
            Else
                onInfoLogATTENTION("L'index " & S & " existe déjà dans la base " & DB.DatabaseName)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates a foreign key named Temp(5), cut at "(", from the listed columns of DT to the table
    ''' named after the REFERENCE token. Unlike the other handlers, it throws InvalidCastException
    ''' when the reference table is missing, has no primary key, has a different column count, or
    ''' when the key name is already used.
    ''' </summary>
    Private Sub GestionAlterForeignKey(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim S As String
        Dim SColonnes As String
        Dim MyArray As MyStringArray
        Dim ValidColonnes As Boolean
        Dim Liste As ArrayList
        Dim FK As MyForeignKey
        Dim DT_REF As MyDatabaseTable
        Dim S_TABLE_REF As String
        Dim II As Integer
        Dim Ik As MyPrimaryKey
        Dim I As Integer
        Dim Vars As MyVariables
        S = Temp(5)
        If S.IndexOf("(") > 0 Then
            S = S.Substring(0, S.IndexOf("("))
        End If
        SColonnes = MyCodeFonctions.GetStringDansParentheses(St, St.IndexOf("("))
        MyArray = MyCodeFonctions.GetArrayValues(SColonnes, ",")
        ' -- on verifie que les variables existent 
        ValidColonnes = True
        Vars = DT.Table.mVariables
        Liste = New ArrayList()
        For I = 0 To MyArray.Count - 1
            If Vars.VariableExiste(MyArray.Item(I)) Then
                Liste.Add(Vars.IndiceVariable(MyArray.Item(I)) + 1)
            Else
                ValidColonnes = False
                onInfoLogATTENTION("La variable " & MyArray.Item(I) & " n'existe pas dans la table " & DT.TableName)
            End If
        Next
        If ValidColonnes Then
            FK = DB.ForeignKeys(S)
            If FK Is Nothing Then
                ' The loop stops at the next-to-last token so that Temp(II + 1) stays in range.
                ' The match on REFERENCE ignores case, and if the word appears more than once, the
                ' last one wins.
                For II = 0 To Temp.Length - 2
                    If Temp(II).ToUpper = "REFERENCE" Then S_TABLE_REF = Temp(II + 1)
                Next
                If DB.TableExiste(S_TABLE_REF) Then
                    DT_REF = DB(S_TABLE_REF)
                    ' Vérification de la clé primaire
                    Ik = DT_REF.GetPrimaryKey()
                    If Ik Is Nothing Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Définition de la clé étrangère " & S & ". La table de référence " & S_TABLE_REF & " ne possède pas de clé primaire.")
                    End If
                    ' Only the number of columns is compared with the referenced primary key. For
                    ' example, two local columns against a one-column key is rejected.
                    If Ik.ColumnIDs.Count <> Liste.Count Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Définition de la clé étrangère " & S & ". Le nombre de colonnes ne correspond pas à la clé primaire de la table de référence " & DT_REF.TableName & ".")
                    End If
                Else
                    Throw New InvalidCastException("ERREUR: " & vbTab & "Définition de la clé étrangère " & S & ". La table de référence " & S_TABLE_REF & " n'existe pas.")
                End If
                ' The new key records this table's ID, the one-based column positions and the
                ' referenced table's ID. It is saved to its system file at once, so it lasts past
                ' this session.
                DB.ForeignKeys.Add(DB, S, DT.ID_OBJECT, Liste, DT_REF.ID_OBJECT)
                DB.ForeignKeys.SaveSystemFile()
                FK = DB.ForeignKeys(S)
                If FK IsNot Nothing Then
                    onInfoLogNOTE("Ajout de la clé étrangère " & S & " à la table " & DT.TableName & " en référence avec la table " & DT_REF.TableName & ".")
                End If
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "la clé étrangère " & S & " existe déjà.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops a foreign key by its upper-cased name, which must be token index 5 of a six-token
    ''' statement. A key that belongs to another table is left in place, with a warning.
    ''' </summary>
    Private Sub GestionDropForeignKey(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim PK As MyForeignKey
        If Temp.Length = 6 Then
            PK = DB.ForeignKeys(Temp(5).ToUpper)
            If PK IsNot Nothing Then
                If PK.TableID = DT.ID_OBJECT Then
                    DB.ForeignKeys.Remove(PK.ID_OBJECT)
                    DB.ForeignKeys.SaveSystemFile()
                    onInfoLogNOTE("La clé étrangère " & Temp(5) & " a été supprimée de la base.")
                Else
                    onInfoLogATTENTION("La clé étrangère " & Temp(5) & " n'est pas associée à la table " & DT.TableName & ". Elle n'a pas été supprimée.")
                End If
            Else
                onInfoLogATTENTION("La clé étrangère " & Temp(5) & " n'existe pas dans la base.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops this table's primary key when its name matches Temp(5), ignoring case. A name that
    ''' belongs to another table's key gets the "not associated" warning.
    ''' </summary>
    Private Sub GestionDropPrimaryKey(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim IK As MyPrimaryKey
        If Temp.Length = 6 Then
            IK = DT.GetPrimaryKey
            If IK IsNot Nothing Then
                If IK.KeyName.ToUpper = Temp(5).ToUpper Then
                    ' Both the primary key and index system files are saved after removal, the
                    ' same pair GestionAlterPrimaryKey saves.
                    DB.PrimaryKeys.Remove(IK.ID_OBJECT)
                    DB.PrimaryKeys.SaveSystemFile()
                    DB.Indexs.SaveSystemFile()
                    onInfoLogNOTE("La clé primaire " & Temp(5) & " a été supprimée de la base.")
                Else
                    onInfoLogATTENTION("La clé primaire " & Temp(5) & " n'est pas associée à la table " & DT.TableName & ". Elle n'a pas été supprimée.")
                End If
            Else
                onInfoLogATTENTION("La clé primaire " & Temp(5) & " n'existe pas dans la base.")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Drops an index by its upper-cased name from a six-token statement, but only when the index's
    ''' TABLE_ID is this table's ID. Otherwise a warning is logged and nothing is removed.
    ''' </summary>
    Private Sub GestionDropIndex(ByVal DT As MyDatabaseTable, ByVal St As String, ByVal Temp() As String)
        Dim Idx As MyDatabaseIndex
        If Temp.Length = 6 Then
            Idx = DB.Indexs(Temp(5).ToUpper)
            If Idx IsNot Nothing Then
                If Idx.TABLE_ID = DT.ID_OBJECT Then
                    DB.Indexs.Remove(Idx.ID_OBJECT)
                    onInfoLogNOTE("L'index " & Temp(5) & " a été supprimée de la base.")
                Else
                    onInfoLogATTENTION("L'index " & Temp(5) & " n'est pas associée à la table " & DT.TableName & ". Il n'a pas été supprimée.")
                End If
            Else
                onInfoLogATTENTION("L'index " & Temp(5) & " n'existe pas dans la base.")
            End If
        End If
    End Sub

#End Region


End Class
End Namespace
