Imports Selrazo.Config
Imports Selrazo.Data.Database.Index
Imports Selrazo.Data.Database.Solver

Namespace Database
Partial Public Class ClasseProcDATABASE

#Region "GESTION DE LA CLAUSE UPDATE"
    ''' <summary>
    ''' Applies an UPDATE to one table. Files are backed up first, then one of three paths runs:
    ''' joined FROM, no filter, or WHERE. Constraint or index failures restore the backups and
    ''' throw.
    ''' </summary>
    Private Sub GestionUPDATE(ByVal St As String)

        'On va modifier certaines lignes de la table.

        St = MyCodeFonctions.RemoveBlanks(St) 'supprime les tabulation et les sauts de lignes

        Dim Tabs() As String = St.Split(" "c)
        ' The table name is taken as the second space-separated token, so the statement must start
        ' with UPDATE followed by the name.
        Dim NomTb As String = Tabs(1)

        If Not DB.TableExiste(NomTb) Then
            onInfoLogATTENTION("La table " & NomTb & " n'existe pas dans la base " & DB.DatabaseName)
            Exit Sub
        End If

        Dim Table As MyDatabaseTable = DB(NomTb)
        ' Maps each index KeyName to the path of its backup file. A duplicate KeyName would make
        ' Add throw.
        Dim TButil As New Hashtable
        ' The table file is copied to a temporary file before any change. Tb reads rows from this
        ' copy while the real file is rewritten, and SORTIE copies it back on failure.
        Dim FichierCSV As String = Config.Fonctions.GetFreeFile("TEMP", "_DBSaveUpdate", "selrazo")

        IO.File.Copy(Table.Table.Fichier, FichierCSV, True)

        Dim Tb As New MyTable
        Tb.Fichier = FichierCSV
        'On conserve les index dans le temps de la requete.

        Dim AL As ArrayList = Table.GetArrayIndexs
        Dim ALC As ArrayList = Table.GetArrayCheckConstraints
        Dim i As Integer

        ' Every index file of the table is backed up, whether or not the SET touches it, because
        ' SORTIE restores them all.
        For i = 0 To AL.Count - 1
            Dim Idx As Index.MyDatabaseIndex = CType(AL(i), Index.MyDatabaseIndex)
            Dim FichierIDX As String = Config.Fonctions.GetFreeFile("TEMP", "_DBSaveUpdate", "idx")
            IO.File.Copy(Idx.FichierINDEX, FichierIDX, True)
            TButil.Add(Idx.KeyName, FichierIDX)
        Next
        Try

        'On regarde s'il y a une clause FROM ..JOIN..

        Dim AL2 As New ArrayList
        AL2.Add("FROM")
        AL2.Add("WHERE")

        ' The SET list ends at FROM or WHERE. Without either keyword it runs to the end of the
        ' statement, and an empty result rejects the statement.
        Dim StrFrom As String = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "SET", AL2, True)
        If StrFrom = "" Then
            'On n'a pas trouvé la cause from ...Join.. where
            StrFrom = MyCodeFonctions.GetStringAfterWord(St, "SET")
            If StrFrom = "" Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "la clause UPDATE n'est pas correcte.")
            End If
        End If

        ' Cols holds one "column = expression" item per entry. ClasseParser and RowResults are
        ' indexed in the same order.
        Dim Cols As MyStringArray = MyCodeFonctions.GetArrayValues(StrFrom, ",")
        Dim ClasseParser(Cols.Count - 1) As Parseur.ClasseParseur
        Dim RowResults As New Index.MyRowIDArray
        Dim Check As New MyBooleanArray
        Dim j As Integer
        For j = 0 To ALC.Count - 1
            Check.Add(False)
        Next
        Dim ALKeyWord As New ArrayList

        ALKeyWord.Add("GROUP BY")
        ALKeyWord.Add("ORDER BY")
        ALKeyWord.Add("WHERE")
        ' The join text runs from FROM up to GROUP BY, ORDER BY or WHERE.
        Dim StrJoin As String = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "FROM", ALKeyWord, True)
        Dim StrWhere As String = MyCodeFonctions.GetStringAfterWord(St, "WHERE")

        If StrJoin <> "" Then
            'La requete update contient une clause FROM
            'Les valeurs des variables resultat, concernent pas la table principale (les valeurs dans la clause WHERE).
            'Mais les table jointes.

            Dim Tbs() As String = StrJoin.ToUpper.Split(" "c)
            ' The first FROM entry must be the updated table followed by AS and an alias. Split
            ' always returns at least one element, so Tbs(0) can be read before the length test.
            If Tbs(0) <> Table.TableName.ToUpper Or Tbs.Length < 3 Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "la clause update n'est pas correcte." & vbCrLf & "ERREUR:" & vbTab & _
                                               "La première table de la clause FROM doit être " & Table.TableName)
            End If

            'On doit definir un ALIAS car la table principale (Table.TableName) 
            'va être testé avec le WHERE, et en même temps elle est concercée par la clause FROM sous la même appélation.

            If Tbs(1) <> "AS" Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "la clause update n'est pas correcte." & vbCrLf & "ERREUR:" & vbTab & _
                                               "Vous devez définir un alias AS pour la table " & Table.TableName)
            End If
            ' Alias1 names the "__alias__N_" variable that the joined SELECT exposes. That
            ' variable carries the row number of the main table.
            Dim Alias1 As String = Tbs(2)

            'si la clause where est vide on n'a pas le chois

            '**********ON APPLIQUE LA CLAUSE FORM LIEE A LA TABLE PRINCIPALE *************************

            Dim HDT As Hashtable = Nothing
            ' HDT is filled by GestionSELECT. It is later read by GetWHEREFromAlias and passed to
            ' ClearHDT on every error exit of this branch.
            Dim TabSelect As MyDatabaseTable = GestionSELECT("Select * From " & StrJoin & If(StrWhere = "", "", " Where " & StrWhere), HDT)

            If Not TabSelect Is Nothing Then
                'A la lecture on a bien un multiple item suivant Join
                'Donc c'est la clause Where (& GROUP BY et ORDER BY) qui va nous servir, c'est lié à la table secondaire.
                'et on veut conserver les données.


                If Not TabSelect.Table.mVariables.VariableExiste("__" & Alias1 & "__N_") Then
                    'A la lecture des données de la requete précédente, on n'a on aura pas le N° de ligne
                    ClearHDT(HDT, Table)
                    Throw New InvalidCastException("ERREUR:" & vbTab & "problème update, récupération du Numéro de ligne")
                End If
                Dim KN As String = DB.Indexs.GetFreeKeyName(TabSelect.TableName)

                Dim AL3 As New ArrayList
                ' The index column is the position of the row-number variable plus one, so this
                ' position is 1-based. The index is built on the joined result so that each main
                ' row number can be looked up.
                AL3.Add(TabSelect.Table.mVariables.IndiceVariable("__" & Alias1 & "__N_") + 1)
                Dim AOV As New MyOrderValueArray
                AOV.Add(MyIndexValue.SortOrder.Asc)
                'Table privé.
                'Dans le FROM table1 A T2 INNER JOIN table3 AS B on ....ON = table3.B = t1.a
                'Les résultats obtenus ( retour de GestionSelect) ajoutent le N° de ligne de MAUVAISE table
                'Pour palier ce problème et obtenir le bon N° de ligne, On cré un index sur 
                'les données insérées de la table principales
                'et on recherche le N° de ligne conrespondant au valeurs trouvées par la clauses FROM
                'qui plus est, cette table est non typée. ( PK trouver un meilleur moyen).

                DB.Indexs.Add(DB, KN, DB.Indexs.GetFreeID, TabSelect.ID_OBJECT, AL3, AOV, False)
                Dim Idx As Index.MyDatabaseIndex = DB.Indexs(KN)
                If Not Idx Is Nothing Then
                    Idx.ConstruitIndex(False)
                End If

                'la seule solution est d'utiliser un parser, avec un pooint

                ' A t'on pas intérèt a reconstruir une table dans le FROM? (moins couteux en temps)

                '            SET not Label1 = 1
                'FROM table1 t1
                'INNER JOIN Table2 T2
                'on ((t2.b=t1.b) AND (t1.a = 'b')
                '    (t1.c Like '%5%')

                'SET not __Label1__ = 1 FROM table1 t1 INNER JOIN Table2 T2 
                'on ((t2.b=__t1__b__) AND (__t1__a__ = 'b') (__t1__c__ Like '%5%')

                'REBUS 1: securité avec les variable __....__ en ADD, Ne marche pas susceptibilité a être redondante
                'SOL1: reconstruir la table: (2) BORNE le nombre de variables  and (3) au lieu de reconstruir aucune reconstruction
                'SOL3: les variables vont dependre des ces tables un poiteur vers elle, et la possibilité de définir le nom/prefix
                'de ces variables. Cela va permettre d'etre tranquille avec les tables Join Shema... et de presque evité a reconstruire la table
                'd'autre part on aurait compteur Specific au Join

                Dim Vars As Parseur.MyVariables = CType(TabSelect.Table.mVariables.Clone, Parseur.MyVariables)
                ' _N_ is added to a clone, so the table's own variable list is left unchanged.
                Vars.Add("_N_", Parseur.MyVariable.TypeDeVariable.Int32, "0", "N°Ligne")

                For j = 0 To Cols.Count - 1

                    Dim ColValue As MyStringArray = MyCodeFonctions.GetArrayValues(Cols(j), "=")
                    If ColValue.Count = 2 Then
                        Dim ColName As String = ColValue(0).Trim 'on supprime les blancs potentielles (SOURCEVRAI)

                        For i = 0 To ALC.Count - 1
                            Dim MCC As MyCheckConstraint = CType(ALC(i), MyCheckConstraint)
                            If MCC.IsVariableUsed(ColName) Then
                                Check(i) = True
                            End If
                        Next
                        'Modifier et affecter les variables.
                        If Table.Table.mVariables.VariableExiste(ColName) Then
                            ClasseParser(j) = New Parseur.ClasseParseur
                            'Il s'agit de tjrs calculer le membre de droite en prenant le ALIAS de la table.
                            ClasseParser(j).PasseVariables(Vars, TabSelect.Table.EncodeIN)
                            ClasseParser(j).Phrase = GetWHEREFromAlias(HDT, ColValue(1).Trim)
                            Try
                                ' This first evaluation validates each expression before any row
                                ' is written. Errors here do not need the backups restored,
                                ' because the table file is still untouched.
                                ClasseParser(j).Calcule()
                            Catch ex As Exception
                                ClearHDT(HDT, Table)
                                DB.Indexs.Remove(Idx.ID_OBJECT)
                                Throw New InvalidCastException("ERREUR:" & vbTab & ex.Message)
                            End Try

                            'on conserve le numéro de la ligne.
                            RowResults.Add(Table.Table.mVariables.IndiceVariable(ColName))
                        Else
                            ClearHDT(HDT, Table)
                            DB.Indexs.Remove(Idx.ID_OBJECT)
                            Throw New InvalidCastException("ERREUR:" & vbTab & "la variable " & ColValue(0) & " n'existe pas.")
                        End If
                    Else
                        ClearHDT(HDT, Table)
                        DB.Indexs.Remove(Idx.ID_OBJECT)
                        Throw New InvalidCastException("ERREUR:" & vbTab & "la clause update n'est pas correcte." & vbCrLf & "ERREUR:" & vbTab & Cols(j))
                    End If
                Next

                'On supprimes les contraintes dont la variable n'est pas dans la forme.
                For i = ALC.Count - 1 To 0 Step -1
                    If Not Check(i) Then
                        ALC.RemoveAt(i)
                    End If
                Next

                'On prépare le fichier pour la reécriture

                Table.Table.InitTab(Table.Table.mVariables)

                ' Row numbers are 1-based and run up to the row count of the copy.
                For i = 1 To Tb.N
                    'On lit toutes les lignes du CSV / RAM.
                    Dim RowIDs As Index.MyRowIDArray = Idx.SearchEgal(New MyIndexValue(i, False))
                    If RowIDs.Count > 0 Then
                        Dim TabsValuesInsert() As String = TabSelect.Table.RecupLigneTextePlusRowID(RowIDs(0))
                        Dim DestValues() As String = Tb.RecupLigneTextePlusRowID(i)
                        For j = 0 To Cols.Count - 1
                            ' Items that use no variable keep the value computed once at setup.
                            ' Only variable-dependent items are recomputed for each row.
                            If ClasseParser(j).IsUseVariable Then
                                ' In the join branch, expressions read the values of the joined
                                ' row, not the destination row. Results still land in DestValues,
                                ' which comes from the copy of the main table.
                                ClasseParser(j).PasseValues(TabsValuesInsert)
                                ClasseParser(j).Calcule()
                            End If
                            DestValues(RowResults.Item(j)) = CStr(ClasseParser(j).mValeur)
                        Next
                        ' New values are set before the constraint check, so Checked tests the
                        ' updated row.
                        Table.Table.mVariables.SetValues(DestValues)
                        'Check constraint.
                        For j = 0 To ALC.Count - 1
                            Dim MCC As MyCheckConstraint = CType(ALC(j), MyCheckConstraint)
                            If Not MCC.Checked(Table.Table.mVariables, Table.Table.EncodeIN) Then
                                onInfoLogATTENTION("Une contrainte CHECK n'est pas respectée : " & MCC.KeyName)
                                ' On failure, the copy is closed, the table file is finished and
                                ' closed, and the temporary index is removed before SORTIE
                                ' restores the files.
                                Tb.CloseTable()
                                Table.Table.RempliFin()
                                Table.Table.CloseTable()
                                DB.Indexs.Remove(Idx.ID_OBJECT)
                                GoTo SORTIE
                            End If
                        Next
                        Table.Table.RempliTab(Table.Table.mVariables, True, True)
                    Else 'On copie les lignes telles quelles (TEXTE)
                        ' Main rows with no joined match are copied as raw text.
                        Table.Table.RempliBrut(Tb.RecupLigne(i))
                    End If
                Next
                'Synchronisation avec la table principale.
                Table.Table.RempliFin()
                Table.Table.CloseTable()
                Tb.CloseTable()
                DB.Indexs.Remove(Idx.ID_OBJECT)
            Else
                'Erreur
                Throw New InvalidCastException("ERREUR:" & vbTab & "Problème dans la clause FROM")

            End If

        ElseIf StrWhere = "" And StrJoin = "" Then

            'Pas de clause from, pas de clause where!
            'on modifie toutes les lignes a chaque fois.

            Dim Vars As Parseur.MyVariables = CType(Table.Table.mVariables.Clone, Parseur.MyVariables)
            Vars.Add("_N_", Parseur.MyVariable.TypeDeVariable.Int32, "0", "N°Ligne")
            For j = 0 To Cols.Count - 1
                'Join.. from table t1 on .. (t1.C = tx.D)
                'update xxx set (a = t1.c + t1.d) where x = 1
                'Ainsi on renseigne directement les optimisations.
                'Elle ne permet pas de verification partielle sur une variable pour la contrainte check.
                'De plus, Eval donnera la valeur.
                Dim ColValue As MyStringArray = MyCodeFonctions.GetArrayValues(Cols(j), "=")
                If ColValue.Count = 2 Then
                    Dim ColName As String = ColValue(0).Trim 'on supprime les blancs potentielles (SOURCEVRAI)

                    For i = 0 To ALC.Count - 1
                        Dim MCC As MyCheckConstraint = CType(ALC(i), MyCheckConstraint)
                        If MCC.IsVariableUsed(ColName) Then
                            Check(i) = True
                        End If
                    Next
                    'Modifier et affecter les variables.
                    If Table.Table.mVariables.VariableExiste(ColName) Then
                        ClasseParser(j) = New Parseur.ClasseParseur
                        'La recherche des variables se fait par rapport aux variables de la nouvelle table.
                        ClasseParser(j).PasseVariables(Vars, Table.Table.EncodeIN)
                        ClasseParser(j).Phrase = ColValue(1).Trim
                        Try
                            ' The expression is evaluated once to validate it before the table
                            ' file is rewritten.
                            ClasseParser(j).Calcule()
                        Catch ex As Exception
                            Throw New InvalidCastException("ERREUR:" & vbTab & ex.Message)
                        End Try

                        'on conserve le numéro de la ligne.
                        RowResults.Add(Table.Table.mVariables.IndiceVariable(ColName))
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "la variable " & ColValue(0) & " n'existe pas.")
                    End If
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "la clause update n'est pas correcte." & vbCrLf & "ERREUR:" & vbTab & Cols(j))
                End If
            Next

            'On supprimes les contraintes dont la variable n'est pas dans la forme.
            For i = ALC.Count - 1 To 0 Step -1
                ' Only check constraints that reference an assigned column are kept. The reverse
                ' walk stops RemoveAt from shifting entries that have not been visited yet.
                If Not Check(i) Then
                    ALC.RemoveAt(i)
                End If
            Next

            'On prépare le fichier pour la reécriture

            Table.Table.InitTab(Table.Table.mVariables)

            ' With no FROM and no WHERE, every row is rewritten through RempliTab.
            For i = 1 To Tb.N
                Dim DestValues() As String = Tb.RecupLigneTextePlusRowID(i)

                For j = 0 To Cols.Count - 1
                    ' Each item is passed the row array as already changed by the earlier items in
                    ' this loop. With SET a = 1, b = a, the second item is passed a row whose a is
                    ' already 1.
                    If ClasseParser(j).IsUseVariable Then
                        ClasseParser(j).PasseValues(DestValues)
                        ClasseParser(j).Calcule()
                    End If
                    DestValues(RowResults.Item(j)) = CStr(ClasseParser(j).mValeur)
                Next
                Table.Table.mVariables.SetValues(DestValues)
                'Check constraint.
                For j = 0 To ALC.Count - 1
                    Dim MCC As MyCheckConstraint = CType(ALC(j), MyCheckConstraint)
                    If Not MCC.Checked(Table.Table.mVariables, Table.Table.EncodeIN) Then
                        onInfoLogATTENTION("Une contrainte CHECK n'est pas respectée : " & MCC.KeyName)
                        Tb.CloseTable()
                        Table.Table.RempliFin()
                        Table.Table.CloseTable()
                        GoTo SORTIE
                    End If
                Next
                Table.Table.RempliTab(Table.Table.mVariables, True, True)
            Next

            'Synchronisation avec la table principale.
            Table.Table.RempliFin()
            Table.Table.CloseTable()
            Tb.CloseTable()
        Else

            'S'il y a une clause WHERE, il faut que ce test soit fait avant les SET effectués.
            'De plus, si le membre gauche est modifié par les SET.
            'la recherche dans l'index ne sera plus concluante (ORDER BY utilisée dans l'index de la WHERE). ??? what??

            'Les contraintes qui ne changent pas la table peuvent etre utiles.
            'Simplement la ligne du SET ne pourra etre modifiée.

            'on modifie toutes les lignes répondant a la clause where.

            Dim Vars As Parseur.MyVariables = CType(Table.Table.mVariables.Clone, Parseur.MyVariables)
            Vars.Add("_N_", Parseur.MyVariable.TypeDeVariable.Int32, "0", "N°Ligne")
            For j = 0 To Cols.Count - 1
                'Join.. from table t1 on .. (t1.C = tx.D)
                'update xxx set (a = t1.c + t1.d) where x = 1
                'Ainsi on renseigne directement les optimisations.
                'Elle ne permet pas de verification partielle sur une variable pour la contrainte check.
                'De plus, Eval donnera la valeur.
                Dim ColValue As MyStringArray = MyCodeFonctions.GetArrayValues(Cols(j), "=")
                If ColValue.Count = 2 Then

                    Dim ColName As String = ColValue(0).Trim 'on supprime les blancs potentielles (SOURCEVRAI)

                    For i = 0 To ALC.Count - 1
                        Dim MCC As MyCheckConstraint = CType(ALC(i), MyCheckConstraint)
                        If MCC.IsVariableUsed(ColName) Then
                            Check(i) = True
                        End If
                    Next
                    'Modifier et affecter les variables.
                    If Table.Table.mVariables.VariableExiste(ColName) Then
                        ClasseParser(j) = New Parseur.ClasseParseur
                        'La recherche des variables se fait par rapport aux variables de la nouvelle table.
                        ClasseParser(j).PasseVariables(Vars, Table.Table.EncodeIN)
                        ClasseParser(j).Phrase = ColValue(1).Trim
                        Try
                            ' The expression is evaluated once to validate it before the table
                            ' file is rewritten.
                            ClasseParser(j).Calcule()
                        Catch ex As Exception
                            Throw New InvalidCastException("ERREUR:" & vbTab & ex.Message)
                        End Try

                        'on conserve le numéro de la ligne.
                        RowResults.Add(Table.Table.mVariables.IndiceVariable(ColName))
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "la variable " & ColValue(0) & " n'existe pas.")
                    End If
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "la clause update n'est pas correcte." & vbCrLf & "ERREUR:" & vbTab & Cols(j))
                End If
            Next

            'On supprimes les contraintes dont la variable n'est pas dans la forme.
            For i = ALC.Count - 1 To 0 Step -1
                ' Only check constraints that reference an assigned column are kept. The reverse
                ' walk stops RemoveAt from shifting entries that have not been visited yet.
                If Not Check(i) Then
                    ALC.RemoveAt(i)
                End If
            Next

            'On prépare le fichier pour la reécriture

            Dim ia As Integer = 0
            'Comme le WHERE modifie les lignes potentiellement par rapport aux nouvelles valeurse

            'FACILITE: TOUTES LES DONNES DANS LE WHERE on le test une fois pour toutes, et tous.
            'DESAVANTAGE Normalement l'index correspond a la clause where, or s'il y a modification même contre productive
            ' perte partielle du controle de la contrainte qui sera appliquée lorsqu'elle sera vraiment modifiée.

            Dim PH As New MyPhraseSolver(Table, Nothing, StrWhere)

            Dim NewRowIDs As MyRowIDArray = PH.GetFirstLevelRIDs
            ' When the solver reports a first level, the WHERE text is replaced with
            ' GetPhraseFirstLevel and solved again. NewRowIDs keeps the rows from the first pass.
            If PH.HasFirstLevel Then
                'Il faut enlever 
                StrWhere = PH.GetPhraseFirstLevel
                PH.Dispose()
                PH = New MyPhraseSolver(Table, Nothing, StrWhere)
            End If
            'Parce qu'ainsi la valeur actuelle ne peut etre modifiée.
            'ce n'est pas une modification, c'est une comparaison!
            'le test peut se faire faire lors de insertion, aucune modificaiton necessaire.

            If PH.IsValide Or StrWhere = "" Then

                'Solution1: Eliminer toutes les comparaisons.

                Dim f As Integer

                'Solution 2: Trié les fichiers 

                Dim RowIDs As MyRowIDArray

                ' An empty WHERE after reduction leaves the first-pass rows as the selection.
                If StrWhere = "" Then
                    RowIDs = NewRowIDs
                Else
                    ' Only rows found by both passes are updated.
                    RowIDs = MyRowIDArray.Intersect(NewRowIDs, PH.Solve)
                End If

                'pas de Pk = CALCUL.

                Table.Table.InitTab(Table.Table.mVariables)

                f = 0

                ' Rows are walked in step with RowIDs, which must be sorted ascending with no
                ' duplicates, because f only moves forward on a match. For example, with RowIDs =
                ' {2, 5} and Tb.N = 6, rows 2 and 5 are rewritten and rows 1, 3, 4 and 6 are
                ' copied raw.
                For i = 1 To Tb.N

                    If f < RowIDs.Count Then
                        If RowIDs(f) = i Then

                            f += 1

                            Dim DestValues() As String = Tb.RecupLigneTextePlusRowID(i)
                            For j = 0 To Cols.Count - 1
                                If ClasseParser(j).IsUseVariable Then
                                    ClasseParser(j).PasseValues(DestValues)
                                    ClasseParser(j).Calcule()
                                End If
                                DestValues(RowResults.Item(j)) = CStr(ClasseParser(j).mValeur)
                            Next
                            Table.Table.mVariables.SetValues(DestValues)
                            'Check constraint.
                            For j = 0 To ALC.Count - 1
                                Dim MCC As MyCheckConstraint = CType(ALC(j), MyCheckConstraint)
                                If Not MCC.Checked(Table.Table.mVariables, Table.Table.EncodeIN) Then
                                    onInfoLogATTENTION("Une contrainte CHECK n'est pas respectée : " & MCC.KeyName)
                                    Tb.CloseTable()
                                    Table.Table.RempliFin()
                                    Table.Table.CloseTable()
                                    PH.Dispose()
                                    GoTo SORTIE
                                End If
                            Next

                            Table.Table.RempliTab(Table.Table.mVariables, True, True)

                        Else
                            Table.Table.RempliBrut(Tb.RecupLigne(i))
                        End If

                    Else
                        Table.Table.RempliBrut(Tb.RecupLigne(i))

                    End If

                Next

                'Synchronisation avec la table principale.
                Table.Table.RempliFin()
                Table.Table.CloseTable()
                Tb.CloseTable()
            Else
                'Plus obligatoire car exacte.

                'Pb le A = 1 +1 remplacé par des paramètres.ou des variables.,
                Dim VP As New Parseur.ClasseParseur
                VP.PasseVariables(Vars, Table.Table.EncodeIN)

                VP.Phrase = StrWhere

                Try
                    ' The WHERE expression is validated once before rewriting. Afterwards it is
                    ' evaluated for each row in NewRowIDs.
                    VP.Calcule()
                Catch ex As Exception
                    Throw New InvalidCastException("ERREUR:" & vbTab & ex.Message)
                End Try

                Table.Table.InitTab(Table.Table.mVariables)

                Dim f As Integer = 0

                For i = 1 To Tb.N

                    If f < NewRowIDs.Count Then
                        If NewRowIDs(f) = i Then

                            f += 1

                            Dim VRow() As String = Tb.RecupLigneTextePlusRowID(i)
                            VP.PasseValues(VRow)
                            VP.Calcule()

                            ' The WHERE test runs on the row as read from the copy, before any SET
                            ' item changes it. This keeps the selection based on the old values.
                            If CBool(VP.Resultat) Then
                                'L'enregistrement est selectionné.
                                For j = 0 To Cols.Count - 1
                                    If ClasseParser(j).IsUseVariable Then
                                        ClasseParser(j).PasseValues(VRow)
                                        ClasseParser(j).Calcule()
                                    End If
                                    VRow(RowResults.Item(j)) = CStr(ClasseParser(j).mValeur)
                                Next
                                Table.Table.mVariables.SetValues(VRow)
                                'Check constraint.
                                For j = 0 To ALC.Count - 1
                                    Dim MCC As MyCheckConstraint = CType(ALC(j), MyCheckConstraint)
                                    If Not MCC.Checked(Table.Table.mVariables, Table.Table.EncodeIN) Then
                                        onInfoLogATTENTION("Une contrainte CHECK n'est pas respectée : " & MCC.KeyName)
                                        Tb.CloseTable()
                                        Table.Table.RempliFin()
                                        Table.Table.CloseTable()
                                        PH.Dispose()
                                        GoTo SORTIE
                                    End If
                                Next
                            Else
                                ' Candidate rows that fail the WHERE are still rewritten through
                                ' RempliTab, with their values unchanged.
                                Table.Table.mVariables.SetValues(VRow)
                            End If
                            Table.Table.RempliTab(Table.Table.mVariables, True, True)

                        Else 'On copie les lignes telles quelles (BYTES)
                            ' Rows outside NewRowIDs are copied as raw bytes.
                            Dim rowtext As Parseur.MyVariablesBytesArray = Tb.RecupLigneByte(i)
                            Table.Table.RempliBrut(rowtext.GetBytes)
                        End If
                    Else 'On copie les lignes telles quelles (BYTES)
                        Dim rowtext As Parseur.MyVariablesBytesArray = Tb.RecupLigneByte(i)
                        Table.Table.RempliBrut(rowtext.GetBytes)
                    End If

                Next
                'Synchronisation avec la table principale.
                Table.Table.RempliFin()
                Table.Table.CloseTable()
                Tb.CloseTable()
            End If

            PH.Dispose()

        End If

        'On applique les index et les contraintes.

        For i = 0 To AL.Count - 1
            Dim Idx As Index.MyDatabaseIndex = CType(AL(i), Index.MyDatabaseIndex)
            For j = 0 To Cols.Count - 1
                If Idx.mVariables.VariableExiste(MyCodeFonctions.GetArrayValues(Cols(j), "=")(0).Trim) Then
                    Try
                        Idx.ConstruitIndex(False)
                    Catch ex As Exception
                        onInfoLogATTENTION("Une contrainte n'est pas respectée pour l'index : " & Idx.KeyName)
                        GoTo SORTIE
                    End Try
                    Exit For
                End If
            Next
        Next
        Catch
            IO.File.Delete(FichierCSV)
            For Each FichierBackup As Object In TButil.Values
                IO.File.Delete(CStr(FichierBackup))
            Next
            Throw
        End Try
        ' 
        'Efface les fichiers externes
        IO.File.Delete(FichierCSV)
        Dim k As Integer
        For k = 0 To AL.Count - 1
            Dim Idx As Index.MyDatabaseIndex = CType(AL(k), Index.MyDatabaseIndex)
            IO.File.Delete(CStr(TButil(Idx.KeyName)))
        Next
        Exit Sub

        'Arrive en cas d'erreur.
SORTIE:
        'Restaure les fichiers
        IO.File.Copy(FichierCSV, Table.Table.Fichier, True)

        For k = 0 To AL.Count - 1
            Dim Idx As Index.MyDatabaseIndex = CType(AL(k), Index.MyDatabaseIndex)
            IO.File.Copy(CStr(TButil(Idx.KeyName)), Idx.FichierINDEX, True)
        Next
        'Efface les fichiers externes de backup.
        IO.File.Delete(FichierCSV)

        For k = 0 To AL.Count - 1
            Dim Idx As Index.MyDatabaseIndex = CType(AL(k), Index.MyDatabaseIndex)
            IO.File.Delete(CStr(TButil(Idx.KeyName)))
        Next

        'Je déclanche une erreur pour eviter un affichage.
        Throw New InvalidCastException("Une contrainte d'intégrité n'est pas respectée")
    End Sub
#End Region

End Class
End Namespace
