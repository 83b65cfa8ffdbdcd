' Turns the FROM part of a query into temporary database tables. GetChaineON resolves one join
' clause at a time. GetDBTable maps a table, a view, a table of another database or a
' parenthesised subquery to a MyDatabaseTable. GestionFromSimple filters and projects a single
' table into a new table. The Hashtable HDT, keyed by upper-case alias, is shared by all of them:
' it holds tables already resolved, including join results, and GetWHEREFromAlias uses its aliases
' to rewrite ALIAS.column references into the __ALIAS_column names the columns carry. Each result
' is written to a fresh .selrazo file, attached to the source database as a temporary table and
' given copies of the source table's indexes.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Data.Database.Solver
Imports Selrazo.Data.Database.Index

Namespace Database
Partial Public Class ClasseProcDATABASE

#Region "GESTION"
    'Sélection simple (correspondant à StFROM Not Contains ("INNER JOIN",... )
    Private Function GestionFromSimple(ByVal Listevars As String, ByVal DT As MyDatabaseTable, ByVal StWhere As String, ByVal HDT As Hashtable) As MyDatabaseTable
        ' A Nothing table skips every branch and falls through to Return Nothing at the end, with
        ' nothing logged.
        If Not DT Is Nothing Then
            'WHERE
            'Sélection des variables
            Dim VARS As New MyStringArray
            ' AS names and, further down, MyVariables and AIds are filled in step, so that
            ' position J in each list describes the same output column.
            Dim ASVALS As New MyStringArray
            Dim N As Integer

            'Remplacement des ALIAS de tables temporaires par leur structure
            If Not HDT Is Nothing Then
                ' The rewrite is done only when HDT has more than one entry; with a single table
                ' in scope the WHERE text is used as written.
                If HDT.Count > 1 Then StWhere = Me.GetWHEREFromAlias(HDT, StWhere)
            End If

            N = 0
            ' Three paths follow: "*" without WHERE copies the file whole, "*" with WHERE filters
            ' rows, and an explicit column list projects, and optionally filters, into a new
            ' structure.
            If Listevars = "*" Then
                If StWhere = "" Then
                    ' GetFreeFile gives the name of the new temporary file; the whole source file
                    ' is then copied onto it, and the copy overwrites any file of that name.
                    Dim Add_Fichier As String = Config.Fonctions.GetFreeFile("TEMP", "_Select", ".selrazo")
                    IO.File.Copy(DT.Table.Fichier, Add_Fichier, True)
                    Dim Add_Table As New MyTable
                    Add_Table.Fichier = Add_Fichier

                    'Création d'une table temporaire à partir d'une requête
                    Dim names As String = MyDatabaseTable.GetFreeTemporaireTableName(DT.DataBase)
                    ' The copied file is registered in the source table's own database under a
                    ' free temporary name, and is then fetched back by that name as a
                    ' MyDatabaseTable.
                    DT.DataBase.AttacheTableTemporaire(Add_Table, names)
                    ' The row count is taken from the source table, since the copy holds exactly
                    ' the same rows.
                    N = DT.Table.N
                    Dim Retour As MyDatabaseTable = DT.DataBase(names)
                    Dim ARIDX As ArrayList = DT.GetArrayIndexs()
                    For I As Integer = 0 To ARIDX.Count - 1
                        Dim RIDX As MyDatabaseIndex = CType(ARIDX(I), MyDatabaseIndex)
                        ' Each source index is copied and bound to the new table's ID_OBJECT. Here
                        ' the flag is False, whereas the filtered paths pass True.
                        Dim Add_IDX As MyDatabaseIndex = RIDX.GetCopy(Retour.ID_OBJECT, False)
                        DT.DataBase.Indexs.Add(Add_IDX.ID_OBJECT, Add_IDX)
                    Next
                    OnInfoLog(N.ToString + " lignes sélectionnées")
                    Return Retour
                Else

                    'Création de la table résultat
                    Dim ENSEMBLERESULTAT As New MyTable
                    ENSEMBLERESULTAT.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Select", ".selrazo")
                    ' Reading and writing use the database's encoding, so the result file is read
                    ' back the same way it was written.
                    ENSEMBLERESULTAT.EncodeOUT = DB.Encoding
                    ENSEMBLERESULTAT.EncodeIN = DB.Encoding

                    'Création du solveur de phrase
                    Dim SPH As New MyPhraseSolver(DT, Nothing, StWhere)
                    'Récupération des RIDs d'un niveau et si le solveur de phrase contient des tables résultats en 1er niveau
                    Dim RIDRESULTAT As MyRowIDArray = SPH.GetFirstLevelRIDs

                    ' When the solver finds first-level parts, the phrase is reduced to what
                    ' remains and a new solver is built on it. RIDRESULTAT, taken before this,
                    ' keeps the rows those parts already selected.
                    If SPH.HasFirstLevel Then
                        'Modification de la phrase pour "alléger" le traitement
                        StWhere = SPH.GetPhraseFirstLevel
                        SPH.Dispose()
                        SPH = New MyPhraseSolver(DT, Nothing, StWhere)
                    End If

                    ' If the reduced phrase is empty, the first-level RIDs are the whole answer.
                    ' If the solver accepts the phrase, its Solve result is intersected with them.
                    ' Otherwise the row-by-row parser below takes over.
                    If SPH.IsValide Or StWhere = "" Then
                        Dim RTEST As MyRowIDArray
                        'Phrase valide !
                        'Calcul des RIDs sur un niveau
                        If StWhere = "" Then
                            RTEST = RIDRESULTAT
                        Else
                            RTEST = MyRowIDArray.Intersect(RIDRESULTAT, SPH.Solve)
                        End If

                        'A partir de la recherche de tous les RID résultats intersectés
                        'Reconstitution de l'ensemble résultat
                        ENSEMBLERESULTAT.InitTab(DT.Table.mVariables)
                        ' The cursor is reset to 0 so that GetNextItem walks the RIDs from the
                        ' first one. RempliBrut then copies each source line without re-encoding
                        ' it.
                        RTEST.SetCurseur(0)
                        For I As Integer = 0 To RTEST.Count - 1
                            ENSEMBLERESULTAT.RempliBrut(DT.Table.RecupLigne(RTEST.GetNextItem))
                        Next
                        N = RTEST.Count
                    Else
                        'Phrase non valide
                        'Préparation du parseur
                        Dim PARS As New ClasseParseur
                        ' The parser receives the table's variables and input encoding before the
                        ' phrase, so column names in the phrase can be resolved.
                        PARS.PasseVariables(DT.Table.mVariables, DT.Table.EncodeIN)
                        PARS.Phrase = StWhere
                        Try
                            ' This first Calcule runs before any row is loaded, so a bad phrase
                            ' fails early. It is rethrown as InvalidCastException with the ERREUR:
                            ' prefix, as the other errors in this file are.
                            PARS.Calcule()
                        Catch ex As Exception
                            Throw New InvalidCastException("ERREUR:" & vbTab & ex.Message)
                        End Try


                        'Analyse tous les RIDs de SPH
                        'Et Rempli la table résultat
                        Dim Lig() As String
                        ' Only the rows preselected by the solver's first level are tested; each
                        ' row is loaded into mVariables before the phrase is evaluated on it.
                        For I As Integer = 0 To RIDRESULTAT.Count - 1
                            Lig = DT.Table.RecupLigneTexte(RIDRESULTAT(I))
                            DT.Table.mVariables.SetValues(Lig)
                            'Résolution du parseur
                            If PARS.IsUseVariable Then
                                PARS.PasseVariablesValues(DT.Table.mVariables)
                                PARS.Calcule()
                            End If
                            If CBool(PARS.Resultat) Then
                                ' The kept row is written from the current values in mVariables.
                                ENSEMBLERESULTAT.RempliTab(DT.Table.mVariables, True)
                                N += 1
                            End If
                        Next
                        ' With no row kept, InitTab still writes the column structure, so the
                        ' empty result is a valid table.
                        If N = 0 Then ENSEMBLERESULTAT.InitTab(DT.Table.mVariables)
                    End If

                    SPH.Dispose()

                    'Fermeture de la table
                    ENSEMBLERESULTAT.RempliFin()
                    ' RempliFin and then CloseTable finish the file before it is attached; the
                    ' attach step reads a complete file.
                    ENSEMBLERESULTAT.CloseTable()
                    'Création d'une table temporaire à partir d'une requête
                    Dim names As String = MyDatabaseTable.GetFreeTemporaireTableName(DT.DataBase)
                    DT.DataBase.AttacheTableTemporaire(ENSEMBLERESULTAT, names)

                    'Gestion des indexs
                    Dim retour As MyDatabaseTable = DT.DataBase(names)
                    Dim ARIDX As ArrayList = DT.GetArrayIndexs()
                    For I As Integer = 0 To ARIDX.Count - 1
                        Dim RIDX As MyDatabaseIndex = CType(ARIDX(I), MyDatabaseIndex)
                        ' The flag is True here because the rows are a filtered subset, unlike the
                        ' whole-file copy where it is False.
                        Dim Add_IDX As MyDatabaseIndex = RIDX.GetCopy(retour.ID_OBJECT, True)
                        DT.DataBase.Indexs.Add(Add_IDX.ID_OBJECT, Add_IDX)
                    Next
                    OnInfoLog(N.ToString + " lignes sélectionnées")
                    Return retour
                End If
            Else

                'Copie des variables
                Dim TMPVAR As String = ""

                Dim MyVariables As MyVariables
                MyVariables = New MyVariables
                'Récupération des variables a créer
                VARS = MyCodeFonctions.GetFirstLevelArrayValues(Listevars.ToUpper, ",", "(", ")")
                Dim OLDVARS As MyStringArray = MyCodeFonctions.GetFirstLevelArrayValues(Listevars, ",", "(", ")")
                Dim AIds As New ArrayList
                Dim Act As String = "Keep "

                'Remplacement des champs par leur nouveau nom

                For I As Integer = 0 To VARS.Count - 1
                    'Récupération du sous paramètre de la variable
                    Dim VARSAS As MyStringArray = MyCodeFonctions.GetArrayValues(VARS(I).ToUpper, " AS ")
                    ' The part before AS is cut from the upper-case text, and its length is used
                    ' to take the same span from the original text. A constant such as 'Abc'
                    ' therefore keeps its case.
                    VARSAS(0) = OLDVARS(I).Substring(0, VARSAS(0).Length)
                    'Identification du nom de la variable ex. x.y      m.VARSL 
                    Dim LASSEP As MyStringArray = MyCodeFonctions.GetArrayValues(VARSAS(0).Trim, " ")

                    ' An item with no AS gets a generated name: the third item becomes _TEMPVAR2.
                    If VARSAS.Count = 1 Then
                        VARSAS.Add("_TEMPVAR" & I.ToString)
                    End If

                    ' A space inside the expression marks a computed expression, which becomes an
                    ' assignment line in the script. Plain columns match none of the four cases
                    ' and stay in VARS unchanged.
                    If LASSEP.Count > 1 And VARSAS.Count > 1 Then
                        'Cas m.vars
                        TMPVAR = TMPVAR & VARSAS(1) & " = " & Me.GetWHEREFromAlias(HDT, VARSAS(0)) & ";" & vbCrLf
                        VARS(I) = VARSAS(1)
                    ElseIf VARSAS(0).StartsWith("'") Then
                        'Cas constante string
                        TMPVAR = TMPVAR & "Declare " & VARSAS(1) & " = VARCHAR(" & VARSAS(0).Length.ToString & ");" & vbCrLf
                        TMPVAR = TMPVAR & VARSAS(1) & " = " & Me.GetWHEREFromAlias(HDT, VARSAS(0)) & ";" & vbCrLf
                        VARS(I) = VARSAS(1)
                    ElseIf IsNumeric(VARSAS(0).Replace(".", ",")) Then
                        'Cas constante numérique
                        TMPVAR = TMPVAR & VARSAS(1) & " = " & Me.GetWHEREFromAlias(HDT, VARSAS(0)) & ";" & vbCrLf
                        VARS(I) = VARSAS(1)
                    ElseIf VARSAS(0).IndexOf("(") > 0 Then
                        TMPVAR = TMPVAR & VARSAS(1) & " = " & Me.GetWHEREFromAlias(HDT, VARSAS(0)) & ";" & vbCrLf
                        VARS(I) = VARSAS(1)
                    End If
                Next

                '------------------------
                If TMPVAR <> "" Then
                    'Traitement des variables
                    Dim RET As String
                    Dim TMPTABFILE As String = Config.Fonctions.GetFreeFile("TEMP", "_Select", ".selrazo")
                    ' The script creates the temporary table, opens the source table and runs the
                    ' assignment lines. Both file paths are passed to it in the form returned by
                    ' Get_Librairie_Dot_Nom_FromFile.
                    RET = "Tab " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(TMPTABFILE) & ";" & vbCrLf
                    RET = RET & "Ouvre " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(DT.Table.Fichier) & ";" & vbCrLf
                    RET = RET & TMPVAR
                    RET = RET & "Fintab;"

                    ' The script is compiled and run through the Compile event. Success is judged
                    ' only by whether the target file exists afterwards.
                    RaiseEvent Compile(RET, True, True)
                    If IO.File.Exists(TMPTABFILE) Then
                        Dim MTAB As New MyTable
                        MTAB.Fichier = TMPTABFILE
                        Dim TMPTABNAME As String = MyDatabaseTable.GetFreeTemporaireTableName(DT.DataBase)
                        DT.DataBase.AttacheTableTemporaire(MTAB, TMPTABNAME)
                        Dim TMPALIAS As String = DT.Alias
                        ' From here on, DT is the table produced by the script, with the original
                        ' alias kept. Computed names must therefore be columns of this table for
                        ' the checks below to pass.
                        DT = DB(TMPTABNAME)
                        DT.Alias = TMPALIAS
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de définition : " & Listevars & " sur la table " & DT.TableName & ".")
                    End If

                End If

                ' NLig holds the output position of the row-number column. It stays -1 when the
                ' list asks for none.
                Dim NLig As Integer = -1

                For I As Integer = 0 To VARS.Count - 1
                    'Identification du nom de la variable ex. x.y      m.VARSL 
                    Dim LASSEP As MyStringArray = MyCodeFonctions.GetArrayValues(VARS(I).ToUpper, " AS ")
                    'Cas label de table x.y

                    If LASSEP(0).IndexOf(".") > 0 Then
                        Dim VART() As String = LASSEP(0).Trim.Split("."c)
                        ' A table-qualified name is renamed the way GetWHEREFromAlias does it:
                        ' C.NOM becomes __C_NOM, with the table part upper-cased.
                        LASSEP(0) = "__" & VART(0).ToUpper & "_" & VART(1)
                    End If

                    ' _N_, or __ALIAS__N_ for an aliased table, is a pseudo-column holding the row
                    ' number rather than a stored column.
                    If LASSEP(0).Trim.ToUpper <> "_N_" And LASSEP(0).Trim.ToUpper <> "__" & DT.Alias.ToUpper & "__N_" Then
                        'Si la variable appartient pas à la table
                        If Not DT.Table.mVariables.VariableExiste(LASSEP(0).Trim) Then
                            Throw New InvalidCastException("ERREUR:" & vbTab & "la variable " & LASSEP(0) & " n'appartient pas à la table " & DT.TableName & ".")
                        Else
                            'Cas construction d'un nom de variable
                            AIds.Add(DT.Table.mVariables.IndiceVariable(LASSEP(0).Trim))
                            MyVariables.Add(CType(DT.Table.mVariables.Variable(LASSEP(0).Trim).Clone, MyVariable))

                            If LASSEP.Count > 1 Then
                                ' The clone is renamed to its AS name unless that name is already
                                ' taken in the output. In that case the source name stays.
                                If Not MyVariables.VariableExiste(LASSEP(1).Trim) Then
                                    MyVariables.Variable(LASSEP(0).Trim).Nom = LASSEP(1).Trim
                                End If
                            End If

                        End If
                    Else
                        Dim MyVariable As New MyVariable
                        If DT.Alias <> "" Then
                            MyVariable.Nom = "__" & DT.Alias.ToUpper & "__N_"
                        Else
                            MyVariable.Nom = "_N_"
                        End If


                        If LASSEP.Count > 1 Then
                            If Not MyVariables.VariableExiste(LASSEP(1).Trim) Then
                                MyVariable.Nom = LASSEP(1).Trim
                            End If
                        End If
                        ' The row-number column is an Int32 shown with format "0". It gets -1 in
                        ' AIds because its value comes from the row ID, not from the line.
                        MyVariable.mType = MyVariable.TypeDeVariable.Int32
                        MyVariable.mFormat = "0"
                        MyVariable.Label = "N°Ligne"
                        MyVariables.Add(MyVariable)

                        NLig = MyVariables.Count - 1
                        AIds.Add(-1)
                    End If

                Next


                'On rempli une autre table tempo
                Dim TMPTABLE As New MyTable
                TMPTABLE.NouveauFichier = Config.Fonctions.GetFreeFile("TEMP", "_Select", ".selrazo")
                TMPTABLE.EncodeOUT = DB.Encoding
                TMPTABLE.EncodeIN = DB.Encoding

                ' The WHERE text is tested before any solver reduction, so the index flag below
                ' reflects whether the query had a filter at all.
                Dim SansWHERE As Boolean = (StWhere = "")
                Dim SCHA() As String
                If StWhere <> "" Then
                    Dim SPH As New MyPhraseSolver(DT, Nothing, StWhere)
                    Dim RIDRESULTAT As MyRowIDArray = SPH.GetFirstLevelRIDs

                    If SPH.HasFirstLevel Then
                        'Modification de la phrase pour "alléger" le traitement
                        StWhere = SPH.GetPhraseFirstLevel
                        SPH.Dispose()
                        ' The rebuilt solver works on the reduced phrase. The RIDs already
                        ' returned by GetFirstLevelRIDs remain in RIDRESULTAT.
                        SPH = New MyPhraseSolver(DT, Nothing, SPH.GetPhraseFirstLevel)
                    End If


                    If SPH.IsValide Or StWhere = "" Then
                        Dim RTEST As MyRowIDArray
                        'Phrase valide !
                        'Calcul des RIDs sur un niveau
                        If StWhere = "" Then
                            RTEST = RIDRESULTAT
                        Else
                            RTEST = MyRowIDArray.Intersect(RIDRESULTAT, SPH.Solve)
                        End If

                        'A partir de la recherche de tous les RID résultats intersectés
                        'Reconstitution de l'ensemble résultat
                        For I As Integer = 0 To RTEST.Count - 1
                            SCHA = DT.Table.RecupLigneTexte(RTEST(I))
                            DT.Table.mVariables.SetValues(SCHA)

                            ' Each output column is filled in order: the row-number column gets
                            ' the row ID, and every other column gets its mapped field from the
                            ' line.
                            For J As Integer = 0 To AIds.Count - 1
                                If NLig = J Then
                                    MyVariables(J).Valeur = RTEST(I).ToString
                                Else
                                    MyVariables(J).Valeur = SCHA(CInt(AIds(J)))
                                End If

                            Next
                            TMPTABLE.RempliTab(MyVariables, True)
                        Next

                        N = RTEST.Count
                    Else
                        'Phrase non valide
                        'Préparation du parseur
                        Dim PARS As New ClasseParseur
                        PARS.PasseVariables(DT.Table.mVariables, DT.Table.EncodeIN)
                        PARS.Phrase = StWhere
                        Try
                            PARS.Calcule()
                        Catch ex As Exception
                            Throw New InvalidCastException("ERREUR:" & vbTab & ex.Message)
                        End Try

                        'Analyse tous les RIDs de SPH
                        'Et Rempli la table résultat
                        Dim Lig() As String
                        For I As Integer = 0 To RIDRESULTAT.Count - 1
                            Lig = DT.Table.RecupLigneTexte(RIDRESULTAT(I))
                            DT.Table.mVariables.SetValues(Lig)
                            'Résolution du parseur
                            If PARS.IsUseVariable Then
                                PARS.PasseVariablesValues(DT.Table.mVariables)
                                PARS.Calcule()
                            End If

                            If CBool(PARS.Resultat) Then

                                For J As Integer = 0 To AIds.Count - 1
                                    If NLig = J Then
                                        MyVariables(J).Valeur = RIDRESULTAT(I).ToString
                                    Else
                                        MyVariables(J).Valeur = Lig(CInt(AIds(J)))
                                    End If
                                Next
                                TMPTABLE.RempliTab(MyVariables, True)

                                ' N counts only the rows that pass the parser.
                                N += 1
                            End If
                        Next

                    End If

                    SPH.Dispose()

                    ' With no row written, InitTab still writes the output structure, so later
                    ' steps see the columns.
                    If N = 0 Then
                        'Fermeture de la table
                        TMPTABLE.InitTab(MyVariables)
                    End If

                Else
                    'Pas de WHERE
                    For I As Integer = 1 To DT.Table.N
                        ' Rows are numbered from 1 up to DT.Table.N, and that number is what the
                        ' row-number column receives when there is no WHERE.
                        SCHA = DT.Table.RecupLigneTexte(I)

                        For J As Integer = 0 To AIds.Count - 1
                            If NLig = J Then
                                MyVariables(J).Valeur = I.ToString
                            Else
                                MyVariables(J).Valeur = SCHA(CInt(AIds(J)))
                            End If
                        Next
                        TMPTABLE.RempliTab(MyVariables, True)
                    Next
                    N = DT.Table.N
                End If
                TMPTABLE.RempliFin()
                TMPTABLE.CloseTable()
                'Création d'une table temporaire à partir d'une requête
                Dim names As String = MyDatabaseTable.GetFreeTemporaireTableName(DT.DataBase)
                DT.DataBase.AttacheTableTemporaire(TMPTABLE, names)

                'Gestion des indexs
                Dim Retour As MyDatabaseTable = DT.DataBase(names)
                Dim ARIDX As ArrayList = DT.GetArrayIndexs()
                For I As Integer = 0 To ARIDX.Count - 1
                    Dim RIDX As MyDatabaseIndex = CType(ARIDX(I), MyDatabaseIndex)
                    Dim VL As Boolean = True
                    Dim VLI As New ArrayList
                    ' An index is copied only if every column it covers is present in the output
                    ' under its alias-prefixed name. VLI maps those columns to their new
                    ' column numbers, counted from 1 as an index's columns are.
                    For J As Integer = 0 To RIDX.mVariables.Count - 1
                        Dim NMV As String = RIDX.mVariables(J).Nom
                        If DT.Alias <> "" Then NMV = "__" & DT.Alias & "_" & NMV
                        If Not Retour.Table.mVariables.VariableExiste(NMV) Then
                            VL = False
                            Exit For
                        Else
                            VLI.Add(Retour.Table.mVariables.IndiceVariable(NMV) + 1)
                        End If
                    Next
                    If VL Then
                        'Gestion des indexs
                        Dim Add_IDX As MyDatabaseIndex
                        ' Without WHERE the output has every source row in order, so False is
                        ' passed. With a filter the rows are a subset and True is passed.
                        If SansWHERE Then
                            Add_IDX = RIDX.GetCopy(Retour.ID_OBJECT, VLI, False)
                        Else
                            Add_IDX = RIDX.GetCopy(Retour.ID_OBJECT, VLI, True)
                        End If

                        DT.DataBase.Indexs.Add(Add_IDX.ID_OBJECT, Add_IDX)
                    End If
                Next

                OnInfoLog(N.ToString + " lignes sélectionnées")
                Return Retour
            End If

        End If
        ' Reached only when DT is Nothing; each other path returns its own table.
        Return Nothing
    End Function

    ''' <summary>
    ''' Resolves the first join clause found in StFROM. It joins the table just before the clause
    ''' with the table named inside it, stores the result in HDT under the left table's alias, and
    ''' removes the clause from StFROM. If no join can be resolved, StFROM is set to "". Both
    ''' arguments are ByRef and are changed for the caller.
    ''' </summary>
    Private Sub GetChaineON(ByRef StFROM As String, ByRef HDT As Hashtable)
        'Gestion des ON dans la clause FROM
        Dim AMI As New ArrayList
        AMI.Add("INNER JOIN")
        AMI.Add("LEFT JOIN")
        AMI.Add("FULL JOIN")
        AMI.Add("RIGHT JOIN")
        AMI.Add("INNER MERGE")
        AMI.Add("LEFT MERGE")
        AMI.Add("FULL MERGE")
        AMI.Add("RIGHT MERGE")
        AMI.Add("ON")
        ' C1 is the join text just before ON, such as "LEFT JOIN B AS X". C2 is the condition
        ' after ON, up to the next keyword in the list.
        Dim C1 As String = MyCodeFonctions.GetStringBeforeWordAfterWords(StFROM, "ON", AMI, True)
        Dim C2 As String = MyCodeFonctions.GetStringAfterWordBeforeWords(StFROM, "ON", AMI, True)
        Dim TYJ As MyDatabaseJOIN.TypeDeJointure
        Dim RTABSEC As String = Nothing
        Try
            ' The keyword is then cut off by its length plus one space. For example, "LEFT JOIN B
            ' AS X".Substring(10) gives "B AS X". A prefix that GetTypeJointure doesn't know gives
            ' &HFF, which matches no case and leaves RTABSEC Nothing.
            TYJ = CType(Me.GetTypeJointure(C1), MyDatabaseJOIN.TypeDeJointure)
            Select Case TYJ
                Case MyDatabaseJOIN.TypeDeJointure.FULLJOIN, MyDatabaseJOIN.TypeDeJointure.LEFTJOIN
                    RTABSEC = C1.Substring(10).Trim
                Case MyDatabaseJOIN.TypeDeJointure.RIGHTJOIN, MyDatabaseJOIN.TypeDeJointure.INNERJOIN
                    RTABSEC = C1.Substring(11).Trim
                Case MyDatabaseJOIN.TypeDeJointure.LEFTMERGE
                    RTABSEC = C1.Substring(11).Trim
                Case MyDatabaseJOIN.TypeDeJointure.RIGHTMERGE, MyDatabaseJOIN.TypeDeJointure.INNERMERGE
                    RTABSEC = C1.Substring(12).Trim
            End Select
        Catch ex As Exception
            ' Any failure while cutting, for example a C1 shorter than the offset, is reported as
            ' a syntax error on the whole FROM text.
            Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de syntaxe dans la jointure : " & StFROM)
        End Try

        'Récupération de la table primaire 
        If C1 <> "" Then
            Dim TYJ2 As Byte
            Dim RTABPRI As String

            'Gestion des sous requêtes
            Dim RTABREP As String
            ' The left table is the text before C1. When that text itself starts with a join
            ' keyword, the keyword is removed with the same offsets as above.
            RTABPRI = MyCodeFonctions.GetStringBeforeWordAfterWords(StFROM, C1, AMI, True)
            TYJ2 = Me.GetTypeJointure(RTABPRI)
            If TYJ2 <> &HFF Then
                Select Case CType(TYJ2, MyDatabaseJOIN.TypeDeJointure)
                    Case MyDatabaseJOIN.TypeDeJointure.FULLJOIN, MyDatabaseJOIN.TypeDeJointure.LEFTJOIN
                        RTABPRI = RTABPRI.Substring(10).Trim
                    Case MyDatabaseJOIN.TypeDeJointure.RIGHTJOIN, MyDatabaseJOIN.TypeDeJointure.INNERJOIN
                        RTABPRI = RTABPRI.Substring(11).Trim
                    Case MyDatabaseJOIN.TypeDeJointure.LEFTMERGE
                        RTABPRI = RTABPRI.Substring(11).Trim
                    Case MyDatabaseJOIN.TypeDeJointure.RIGHTMERGE, MyDatabaseJOIN.TypeDeJointure.INNERMERGE
                        RTABPRI = RTABPRI.Substring(12).Trim
                End Select
            End If

            ' RTABREP rebuilds the joined span as one string. After a successful join it is
            ' replaced by the left table alone, so the next pass finds the following clause.
            RTABREP = RTABPRI & " " & C1 & " On " & C2

            'Récupération et sélection des tables
            Dim RDTPRI As MyDatabaseTable = Me.GetDBTable(RTABPRI, HDT)
            Dim RDTSEC As MyDatabaseTable = Me.GetDBTable(RTABSEC, HDT)

            ' The right table is recorded in HDT under its alias, unless that alias is already
            ' present, so its columns can be rewritten in later WHERE clauses.
            If RDTSEC IsNot Nothing AndAlso Not HDT.Contains(RDTSEC.Alias) Then
                HDT.Add(RDTSEC.Alias, RDTSEC)
            End If

            If Not RDTPRI Is Nothing And Not RDTSEC Is Nothing Then
                'Calcul de la jointure
                Dim TJ As MyDatabaseTable = Me.SolveINNERJOIN(RDTPRI, RDTSEC, C2, TYJ)
                ' The join result takes the left table's alias. When GetDBTable later looks that
                ' alias up, it gets the join result from HDT instead of the original table.
                If Not TJ Is Nothing Then
                    'Stockage de la déclaration de la table renvoyée
                    TJ.Alias = RDTPRI.Alias
                    If Not HDT.Contains(TJ.Alias) Then
                        HDT.Add(TJ.Alias, TJ)
                    Else
                        HDT(TJ.Alias) = TJ
                    End If

                    StFROM = MyEditeurFonctions.ReplaceChaineCase(StFROM, RTABREP, RTABPRI)
                    Exit Sub
                End If
            End If
        End If

        ' Reached when C1 is empty, when either table can't be found or when the join returns
        ' Nothing.
        StFROM = ""
    End Sub
    ''' <summary>
    ''' Returns the table for one FROM entry, or Nothing. An alias already in HDT wins over a fresh
    ''' lookup, so joined or earlier results are reused. New tables get an upper-case alias.
    ''' </summary>
    Private Function GetDBTable(ByVal SyntaxeTable As String, ByVal HDT As Hashtable) As MyDatabaseTable
        'SyntaxeTable peut être :
        '1) (SELECT ...) AS ALIAS
        '2) TABLEDB..TAB
        '3) TAB de la base courante
        'on vérifie l'existance de la table physique ou de la vue


        'TYPE 1 SELECT
        'Requete de Selection
        Dim AL As String
        If SyntaxeTable.StartsWith("(") Then

            ' The alias is the text after AS. The subquery inside the parentheses is run only when
            ' that alias isn't yet in HDT.
            AL = MyCodeFonctions.GetStringAfterWord(SyntaxeTable, "AS")
            'Déclaration d'alias de tables temporaires

            'Récupération du Script
            SyntaxeTable = MyCodeFonctions.GetStringDansParentheses(SyntaxeTable, 0)
            If HDT.Contains(AL.ToUpper) Then
                'Récupération d'un alias de requête de sélection
                Return CType(HDT.Item(AL.ToUpper), MyDatabaseTable)
            End If

            ' The subquery is run with the same HDT, and HDT is checked again afterwards so that
            ' an entry added under this alias is reused.
            Dim DT2 As MyDatabaseTable = Me.GestionSELECT(SyntaxeTable, HDT)
            If Not DT2 Is Nothing Then
                DT2.Alias = AL
                If HDT.Contains(AL.ToUpper) Then
                    'Récupération d'un alias de requête de sélection
                    Return CType(HDT.Item(AL.ToUpper), MyDatabaseTable)
                End If
                DT2.Alias = AL.ToUpper
                'On s'assure de nommer les variables par Alias.TABLE__Variable
                DT2.SetNameVariablesAlias()
                Return DT2
            End If
        Else

            ' The text is split on single spaces, so only "NAME" or "NAME AS ALIAS" is accepted.
            ' "NAME ALIAS" gives two parts and returns Nothing.
            Dim VP() As String = SyntaxeTable.Split(" "c)
            Dim DT1 As MyDatabaseTable

            'TYPE 2 DB1..TABLE1
            If VP(0).IndexOf("..") > 0 Then


                Dim DBTT As MyStringArray = MyCodeFonctions.GetArrayValues(VP(0), "..")
                ' The text before ".." picks the database from Declarations.DataBases, and the
                ' text after it names the table or view in that database.
                Dim VARDB As MyDatabase = Declarations.DataBases(DBTT(0))

                If Not VARDB Is Nothing Then
                    If VARDB.TableExiste(DBTT(1)) Or VARDB.Vues.KeyNameExiste(DBTT(1)) Then

                        ' A table is preferred over a view of the same name. A view is run with
                        ' ExecuteQueury to get its table.
                        If VARDB.TableExiste(DBTT(1)) Then
                            DT1 = VARDB(DBTT(1))
                        ElseIf VARDB.Vues.KeyNameExiste(DBTT(1)) Then
                            DT1 = VARDB.Vues(DBTT(1)).ExecuteQueury(VARDB)
                        End If

                        ' With no AS, the table's own name, upper-cased, becomes its alias.
                        If VP.Length = 1 Then
                            'Récupération d'un alias de requête de sélection
                            If HDT.Contains(DBTT(1).ToUpper) Then Return CType(HDT.Item(DBTT(1).ToUpper), MyDatabaseTable)
                            DT1.Alias = DBTT(1).ToUpper
                            Return DT1
                        ElseIf VP.Length = 3 Then
                            If VP(1).ToUpper = "AS" Then
                                If VP(2) <> "" Then
                                    'Récupération d'un alias de requête de sélection
                                    If HDT.Contains(VP(2).ToUpper) Then Return CType(HDT.Item(VP(2).ToUpper), MyDatabaseTable)
                                    DT1.Alias = VP(2).ToUpper
                                    Return DT1
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' TYPE 3 TABLE1 de la base courante
                If DB.TableExiste(VP(0)) Or DB.Vues.KeyNameExiste(VP(0)) Then


                    ' The same rules as for another database apply here, against the current
                    ' database DB.
                    If DB.TableExiste(VP(0)) Then
                        DT1 = DB(VP(0))
                    ElseIf DB.Vues.KeyNameExiste(VP(0)) Then
                        DT1 = DB.Vues(VP(0)).ExecuteQueury(DB)
                    End If

                    If VP.Length = 1 Then
                        'Récupération d'un alias de requête de sélection
                        If HDT.Contains(VP(0).ToUpper) Then Return CType(HDT.Item(VP(0).ToUpper), MyDatabaseTable)
                        DT1.Alias = VP(0).ToUpper
                        Return DT1
                    ElseIf VP.Length = 3 Then
                        If VP(1).ToUpper = "AS" Then
                            If VP(2) <> "" Then
                                'Récupération d'un alias de requête de sélection
                                If HDT.Contains(VP(2).ToUpper) Then Return CType(HDT.Item(VP(2).ToUpper), MyDatabaseTable)
                                DT1.Alias = VP(2).ToUpper
                                Return DT1
                            End If
                        End If
                    End If


                End If

            End If
        End If

        'Aucune table contenue
        Return Nothing
    End Function
    ''' <summary>
    ''' Maps a leading join keyword, tested in upper case, to a byte code: INNER JOIN 4, FULL JOIN
    ''' 1, RIGHT JOIN 3, LEFT JOIN 2, INNER MERGE 8, RIGHT MERGE 7 and LEFT MERGE 6. Any other
    ''' start, FULL MERGE included, gives &amp;HFF. GetChaineON casts the code to
    ''' MyDatabaseJOIN.TypeDeJointure.
    ''' </summary>
    Private Function GetTypeJointure(ByVal St As String) As Byte
        Dim VL As Byte

        If St.ToUpper.StartsWith("INNER JOIN") Then
            VL = 4
        ElseIf St.ToUpper.StartsWith("FULL JOIN") Then
            VL = 1
        ElseIf St.ToUpper.StartsWith("RIGHT JOIN") Then
            VL = 3
        ElseIf St.ToUpper.StartsWith("LEFT JOIN") Then
            VL = 2
        ElseIf St.ToUpper.StartsWith("INNER MERGE") Then
            VL = 8
        ElseIf St.ToUpper.StartsWith("RIGHT MERGE") Then
            VL = 7
        ElseIf St.ToUpper.StartsWith("LEFT MERGE") Then
            VL = 6
        Else
            VL = &HFF
        End If
        Return VL

    End Function

    ''' <summary>
    ''' Rewrites each "ALIAS." in the text as "__ALIAS_", for every table in HDT, using the alias in
    ''' upper case. With alias C, "C.NOM = 1" becomes "__C_NOM = 1". The replacement works on plain
    ''' text, and a Nothing or empty HDT returns the input unchanged.
    ''' </summary>
    Private Function GetWHEREFromAlias(ByVal HDT As Hashtable, ByVal StWHERE As String) As String
        'Remplacement des ALIAS de tables temporaires par leur structure table %%1
        GetWHEREFromAlias = StWHERE

        If Not HDT Is Nothing Then
            If HDT.Count > 0 Then
                For Each kvt As DictionaryEntry In HDT
                    Dim RDT As MyDatabaseTable = CType(kvt.Value, MyDatabaseTable)
                    'Remplacement des variables selon un alias de TABLE
                    'Ex *.TABLETEMPO
                    GetWHEREFromAlias = MyEditeurFonctions.ReplaceChaineCase(GetWHEREFromAlias, RDT.Alias.ToUpper & ".", "__" & RDT.Alias.ToUpper & "_")
                Next
            End If
        End If
    End Function
#End Region

End Class

End Namespace
