' Runs INSERT INTO … SELECT, TRUNCATE TABLE and DELETE statements against the tables of DB by
' rewriting their table files. INSERT runs its SELECT part through GestionSELECT and appends the
' result rows to the target table, either through a column list or by position. DELETE writes the
' rows it keeps to a temporary file, copies that file over the table's file and then rebuilds the
' table's indexes. GestionSELECT also fills a hashtable with the tables it used, and ClearHDT then
' drops the temporary ones and calls DB.SaveAfterDump, so both INSERT and multi-table DELETE end
' with that cleanup.
Imports Selrazo

Namespace Database

    Partial Public Class ClasseProcDATABASE

        ''' --------------------------------------------------------
        ''' <summary>
        ''' Gestion particulière de l'insert into SELECT
        ''' </summary>
        ''' --------------------------------------------------------
        Private Sub GestionInsertIntoSELECT(ByVal DT As Database.MyDatabaseTable, ByVal St As String)
            Dim STSelect As String
            Dim T As MyDatabaseTable
            Dim HDT As Hashtable

            ' With an empty stop-word list, everything after the SELECT keyword is taken. For
            ' `INSERT INTO T (A,B) SELECT X,Y FROM U` this gives `X,Y FROM U`, which is prefixed
            ' with SELECT again before it is run.
            Dim STK As New ArrayList
            STSelect = Selrazo.Config.MyCodeFonctions.GetStringAfterWordBeforeWords(St, "SELECT", STK, True)
            ' GestionSELECT returns the result table and the hashtable of tables it used; when T
            ' is Nothing no rows are inserted and only the cleanup below runs.
            T = GestionSELECT("SELECT " & STSelect, HDT)
            If Not T Is Nothing Then
                Dim VAR As New Selrazo.Parseur.MyVariables
                Dim IA As Database.Index.MyRowIDArray
                ' A column list is recognised only when a "(" comes before SELECT and not at
                ' position 0. In `INSERT INTO T (A,B) SELECT ...` the "(" is at 14 and SELECT at
                ' 20. A "(" that appears only inside the SELECT falls to the positional branch.
                If St.IndexOf("(") < St.ToUpper.IndexOf("SELECT") And St.IndexOf("(") > 0 Then
                    Dim STVAR As String = Selrazo.Config.MyCodeFonctions.GetStringDansParentheses(St, St.IndexOf("("))
                    Dim STVars As Selrazo.Config.MyStringArray = Selrazo.Config.MyCodeFonctions.GetArrayValues(STVAR, ",")
                    Dim I As Integer
                    IA = New Database.Index.MyRowIDArray
                    For I = 0 To STVars.Count - 1
                        ' Each listed name must be a column of the target table, or the statement
                        ' fails. IA gets the target positions in list order and is handed to
                        ' AddTable together with the SELECT result.
                        If DT.Table.mVariables.VariableExiste(STVars.Item(I)) Then
                            VAR.Add(DT.Table.mVariables.Variable(STVars.Item(I)))
                            IA.Add(DT.Table.mVariables.IndiceVariable(STVars.Item(I)))
                        Else
                            Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & STVars.Item(I) & " n'appartient pas à la table " & DT.TableName)
                        End If
                    Next
                    ' The width is checked against the listed columns, not against the whole
                    ' target table. The target may therefore have more columns than the list, as
                    ' long as the list and the SELECT have the same width.
                    If VAR.Count <> T.Table.mVariables.Count Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Le nombre de variables de la clause SELECT ne correspond pas à la clause INSERT : " & DT.TableName)
                    Else
                        If DT.AddTable(T.Table, IA) Then
                            onInfoLogNOTE(T.Table.N.ToString & " lignes insérées dans la table " & DT.TableName)
                        End If
                    End If
                Else
                    Dim I As Integer = 0
                    ' Without a column list, the SELECT must return exactly as many columns as the
                    ' target table has.
                    If DT.Table.mVariables.Count <> T.Table.mVariables.Count Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Le nombre de variables de la clause SELECT ne correspond pas à la clause INSERT : " & DT.TableName)
                    Else
                        If DT.AddTable(T.Table) Then
                            onInfoLogNOTE(T.Table.N.ToString & " lignes insérées dans la table " & DT.TableName)
                        End If
                    End If
                End If
            End If
            ' Cleanup runs whether or not a result was found. When T is Nothing, every temporary
            ' table in HDT is dropped.
            If Not HDT Is Nothing Then ClearHDT(HDT, T)
        End Sub

        ''' --------------------------------------------------------
        ''' <summary>
        ''' Suppression une hashtable de table, sauf si Except
        ''' </summary>
        ''' --------------------------------------------------------
        Private Sub ClearHDT(ByVal HDT As Hashtable, ByVal Except As MyDatabaseTable)
            ' Only entries flagged IsTemporaire are deleted, and Except is matched by table name,
            ' so permanent tables in the hashtable stay. SaveAfterDump runs once after the loop
            ' even when nothing was deleted.
            If HDT Is Nothing Then Exit Sub
            Dim E As IDictionaryEnumerator = HDT.GetEnumerator
            Do While E.MoveNext
                Dim D As DictionaryEntry
                D = E.Current
                Dim T As MyDatabaseTable = D.Value
                If Not Except Is Nothing Then
                    If T.TableName <> Except.TableName And T.IsTemporaire Then
                        DB.DeleteTABLE(T.TableName, False, False)
                    End If
                Else
                    If T.IsTemporaire Then DB.DeleteTABLE(T.TableName, False, False)
                End If
            Loop
            DB.SaveAfterDump()
        End Sub

        ''' <summary>
        ''' After blanks are normalised, the third word is the table name: `TRUNCATE TABLE CLIENTS`
        ''' gives CLIENTS. An unknown table is silently ignored. The table is re-initialised with
        ''' its own columns and closed, which leaves an empty file, and then every index is rebuilt.
        ''' </summary>
        Private Sub GestionTRUNCATETABLE(ByVal St As String)
            St = Selrazo.Config.MyCodeFonctions.RemoveBlanks(St)
            Dim ST2() As String = St.Split(" ")
            Dim NomTable As String = ST2(2)
            If DB.TableExiste(NomTable) Then
                Dim DT As MyDatabaseTable = DB.Item(NomTable)
                DT.Table.InitTab(DT.Table.mVariables)
                DT.Table.RempliFin()
                DT.Table.CloseTable()

                Dim AI As ArrayList = DT.GetArrayIndexs
                Dim I As Integer
                For I = 0 To AI.Count - 1
                    Dim INDEX As Database.Index.MyDatabaseIndex = AI.Item(I)
                    INDEX.ConstruitIndex(False)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Handles two forms of DELETE. When text lies between DELETE and FROM, it is a list of
        ''' aliases and the rows are found through a join; otherwise a single table is cleared,
        ''' either fully or by WHERE. The function returns Nothing in every path.
        ''' </summary>
        Private Function GestionDELETE(ByVal St As String) As MyDatabaseTable
            St = Selrazo.Config.MyCodeFonctions.RemoveBlanks(St)
            Dim AL As New ArrayList
            AL.Add("FROM")
            ' For `DELETE A, B FROM T1 AS A, T2 AS B WHERE ...`, the alias list is `A, B`.
            Dim STClauseFrom As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWordBeforeWords(St, "DELETE", AL, False)
            Dim STAliases As Selrazo.Config.MyStringArray
            If STClauseFrom.Trim <> "" Then
                STAliases = Selrazo.Config.MyCodeFonctions.GetArrayValues(STClauseFrom.ToUpper.Trim, ",")
                Dim STT As New Selrazo.Config.MyStringArray

                Dim STSelect As String = "Select "
                Dim I As Integer

                ' Builds a query that selects the row-number column of each alias. For aliases A
                ' and B this gives `Select __A__N_,__B__N_ From T1 AS A, T2 AS B WHERE ...`. That
                ' these columns exist in the result is checked further down.
                For I = 0 To STAliases.Count - 1
                    If I = 0 Then
                        STSelect &= "__" & STAliases.Item(I) & "__N_"
                    Else
                        STSelect &= ",__" & STAliases.Item(I) & "__N_"
                    End If
                    ' The last space-separated word of the text between FROM and "AS alias" is
                    ' taken as the alias's table. An empty match or an unknown table aborts before
                    ' any query runs.
                    Dim STAlias As String = Selrazo.Config.MyCodeFonctions.GetStringBetweenWords(St, "FROM", "AS " & STAliases.Item(I))
                    If STAlias.Trim = "" Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "problème delete, la table correspondant à l'alias " & STAliases.Item(I) & " n'a pas été trouvée")
                    Else
                        Dim STR As Selrazo.Config.MyStringArray = Selrazo.Config.MyCodeFonctions.GetArrayValues(STAlias, " ")
                        Dim STName As String = STR.Item(STR.Count - 1).ToUpper
                        If DB.TableExiste(STName) Then
                            STT.Add(STName)
                        Else
                            Throw New InvalidCastException("ERREUR:" & vbTab & "problème delete, la table " & STName & " correspondant à l'alias " & STAliases.Item(I) & " n'existe pas dans la base " & DB.DatabaseName)
                        End If
                    End If
                Next
                Dim STFrom As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWord(St, "FROM")
                STSelect &= " From " & STFrom
                Dim HDT As Hashtable
                Dim DT As MyDatabaseTable = GestionSELECT(STSelect, HDT)
                If Not DT Is Nothing Then
                    Dim J As Integer
                    For J = 0 To STAliases.Count - 1
                        ' Each alias must be a key of HDT and have its row-number column in the
                        ' result. On either failure, the temporary tables are dropped before the
                        ' throw.
                        If Not HDT.Contains(STAliases.Item(J)) Then
                            ClearHDT(HDT, Nothing)
                            Throw New InvalidCastException("ERREUR:" & vbTab & "problème delete, " & STAliases.Item(J) & " non reconnu dans la requête")
                        Else
                            If DT.Table.mVariables.VariableExiste("__" & STAliases.Item(J) & "__N_") = False Then
                                ClearHDT(HDT, Nothing)
                                Throw New InvalidCastException("ERREUR:" & vbTab & "problème delete, récupération du Numéro de ligne __" & STAliases.Item(J) & "__N_")
                            End If
                        End If
                    Next

                    Dim L As Integer
                    Dim NI As String
                    For L = 0 To STAliases.Count - 1
                        ' For each alias, an index is built on its row-number column of the
                        ' result, using a free name and ID. The column position is passed 1-based,
                        ' which is why 1 is added to the index.
                        NI = DB.Indexs.GetFreeKeyName(DT.TableName & "__" & STAliases.Item(L) & "__N_")
                        Dim ALCols As New ArrayList
                        ALCols.Add(DT.Table.mVariables.IndiceVariable("__" & STAliases.Item(L) & "__N_") + 1)
                        Dim al2 As New Database.Index.MyOrderValueArray
                        al2.Add(Selrazo.Data.Database.Index.MyIndexValue.SortOrder.Asc)
                        DB.Indexs.Add(DB, NI, DB.Indexs.GetFreeID, DT.ID_OBJECT, ALCols, al2, False)
                        Dim IND As Database.Index.MyDatabaseIndex = DB.Indexs.Item(NI)
                        If Not IND Is Nothing Then
                            IND.ConstruitIndex(False)
                        End If
                        Dim DT2 As MyDatabaseTable = DB.Item(STT.Item(L))
                        Dim FichierTemp As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_DBDelete", "selrazo")
                        Dim Tab As New MyTable
                        Tab.NouveauFichier = FichierTemp
                        Tab.EncodeIN = DB.Encoding
                        Tab.EncodeOUT = DB.Encoding
                        Tab.InitTab(DT2.Table.mVariables)
                        Dim CC As Integer = 0
                        Dim RID As Database.Index.MyRowIDArray
                        Dim X As Integer
                        ' Walks the real table's rows 1 to N and copies row X to the temporary
                        ' file unless the index finds X among the result's row numbers; CC counts
                        ' the rows skipped. With result numbers 2 and 5 in a six-row table, rows
                        ' 1, 3, 4 and 6 are kept and CC is 2. A row matched several times by the
                        ' join is still skipped once.
                        For X = 1 To DT2.Table.N
                            RID = IND.SearchEgal(New Database.Index.MyIndexValue(X, False))
                            If RID.Count = 0 Then
                                Tab.RempliBrut(DT2.Table.RecupLigne(X))
                            Else
                                CC += 1
                            End If
                        Next
                        Tab.RempliFin()
                        Tab.CloseTable()
                        DT2.Table.CloseTable()
                        ' Both tables are closed before the temporary file overwrites the table's
                        ' file. The helper index is removed because its result table is dropped by
                        ' ClearHDT.
                        System.IO.File.Copy(Tab.Fichier, DT2.Table.Fichier, True)
                        System.IO.File.Delete(Tab.Fichier)
                        DB.Indexs.Remove(IND.ID_OBJECT)
                        DT2.Table.Fichier = DT2.Table.Fichier
                        ' The indexes of the table are rebuilt only when at least one row was
                        ' removed.
                        If CC > 0 Then
                            Dim AI2 As ArrayList = DT2.GetArrayIndexs
                            Dim K As Integer
                            For K = 0 To AI2.Count - 1
                                Dim INDEX2 As Database.Index.MyDatabaseIndex = AI2.Item(K)
                                INDEX2.ConstruitIndex(False)
                            Next
                        End If
                        onInfoLog(CC.ToString & " lignes ont été supprimée de la table " & STT.Item(L) & " dans la base " & DB.DatabaseName)
                    Next
                    ' Except is Nothing here, so the join result is dropped along with the other
                    ' temporary tables.
                    ClearHDT(HDT, Nothing)
                End If
            Else
                ' In the single-table form the third word is the table: `DELETE FROM CLIENTS WHERE
                ' ...` gives CLIENTS.
                Dim ST2() As String = St.Split(" ")
                Dim NomTable As String = ST2(2)
                If DB.TableExiste(NomTable) Then
                    Dim DT As MyDatabaseTable = DB.Item(NomTable)
                    Dim II As Integer = 0
                    Dim Where As String = Selrazo.Config.MyCodeFonctions.GetStringAfterWord(St, "WHERE")
                    ' With no WHERE, the table is emptied in place the same way TRUNCATE does it;
                    ' II keeps the former row count for the log.
                    If Where = "" Then
                        II = DT.Table.N
                        DT.Table.InitTab(DT.Table.mVariables)
                        DT.Table.RempliFin()
                        DT.Table.CloseTable()
                        DT.Table.Fichier = DT.Table.Fichier
                    Else
                        ' The parser is loaded with the table's columns and runs the WHERE text
                        ' once. Any error is rethrown as InvalidCastException carrying its
                        ' message, before any file is written.
                        Dim PRS As New Selrazo.Parseur.ClasseParseur
                        PRS.PasseVariables(DT.Table.mVariables, DT.Table.EncodeIN)
                        PRS.Phrase = Where
                        Try
                            PRS.Calcule()
                        Catch ex As Exception
                            Throw New InvalidCastException("ERREUR:" & vbTab & ex.Message)
                        End Try

                        Dim FichierTemp As String = Selrazo.Config.Fonctions.GetFreeFile("TEMP", "_DBDelete", "selrazo")
                        Dim Tab As New MyTable
                        Tab.NouveauFichier = FichierTemp
                        Tab.EncodeIN = DB.Encoding
                        Tab.EncodeOUT = DB.Encoding
                        Tab.InitTab(DT.Table.mVariables)


                        ' The solver supplies candidate rows from the first level of the phrase.
                        ' When that level exists, its remaining phrase replaces Where and a new
                        ' solver is built on it. The merge walks below depend on row lists sorted
                        ' ascending.
                        Dim S As New Database.Solver.MyPhraseSolver(DT, Nothing, Where)
                        Dim ARID1 As Database.Index.MyRowIDArray = S.GetFirstLevelRIDs
                        If S.HasFirstLevel Then
                            Where = S.GetPhraseFirstLevel
                            S.Dispose()
                            S = New Database.Solver.MyPhraseSolver(DT, Nothing, Where)
                        End If
                        Dim RID As Database.Index.MyRowIDArray
                        Dim I As Integer
                        If S.IsValide Or Where = "" Then
                            If Where = "" Then
                                RID = ARID1
                            Else
                                RID = Selrazo.Data.Database.Index.MyRowIDArray.Intersect(ARID1, S.Solve)
                            End If
                            Dim II2 As Integer = 0
                            For I = 1 To DT.Table.N
                                If II2 < RID.Count Then
                                    If RID.Item(II2) = I Then
                                        II2 += 1
                                        II += 1
                                    Else
                                        Tab.RempliBrut(DT.Table.RecupLigne(I))
                                    End If
                                Else
                                    Tab.RempliBrut(DT.Table.RecupLigne(I))
                                End If
                            Next
                        Else
                            ' Otherwise each candidate row is tested by the parser. Its values are
                            ' loaded, the phrase is recalculated only if it uses variables, and
                            ' the row is deleted when the result is true. Rows that are not
                            ' candidates are always kept.
                            Dim I1 As Integer = 0
                            For I = 1 To DT.Table.N
                                If I1 < ARID1.Count Then
                                    If ARID1.Item(I1) = I Then
                                        Try
                                            Dim STT2() As String = DT.Table.RecupLigneTexte(I)
                                            DT.Table.mVariables.SetValues(STT2)
                                            If PRS.IsUseVariable Then
                                                PRS.PasseVariablesValues(DT.Table.mVariables)
                                                PRS.Calcule()
                                            End If

                                            If Not CBool(PRS.Resultat) Then
                                                Tab.RempliBrut(DT.Table.RecupLigne(I))
                                            Else
                                                II += 1
                                            End If
                                        Catch ex As Exception
                                            S.Dispose()
                                            Tab.RempliFin()
                                            Tab.CloseTable()
                                            If System.IO.File.Exists(FichierTemp) Then System.IO.File.Delete(FichierTemp)
                                            Throw
                                        End Try
                                        I1 += 1
                                    Else
                                        Tab.RempliBrut(DT.Table.RecupLigne(I))
                                    End If
                                Else
                                    Tab.RempliBrut(DT.Table.RecupLigne(I))
                                End If
                            Next
                        End If
                        S.Dispose()

                        Tab.RempliFin()
                        Tab.CloseTable()
                        ' The same swap as in the multi-table form: close both tables, copy the
                        ' temporary file over the table's file, then delete the temporary file.
                        DT.Table.CloseTable()
                        System.IO.File.Copy(Tab.Fichier, DT.Table.Fichier, True)
                        System.IO.File.Delete(Tab.Fichier)
                        DT.Table.Fichier = DT.Table.Fichier
                    End If
                    ' The count is logged even when it is zero, but the indexes are rebuilt only
                    ' when rows were removed.
                    onInfoLog(II.ToString & " lignes ont été supprimée de la table " & NomTable & " dans la base " & DB.DatabaseName)
                    If II > 0 Then
                        Dim AI As ArrayList = DT.GetArrayIndexs
                        Dim I As Integer
                        For I = 0 To AI.Count - 1
                            Dim INDEX As Database.Index.MyDatabaseIndex = AI.Item(I)
                            INDEX.ConstruitIndex(False)
                        Next
                    End If
                Else
                    ' A missing table only produces a warning; nothing is thrown.
                    onInfoLogATTENTION("La table " & NomTable & " n'existe pas dans la base " & DB.DatabaseName)
                End If
            End If

            Return Nothing
        End Function

    End Class
End Namespace
