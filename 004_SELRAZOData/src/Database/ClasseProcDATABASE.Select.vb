Imports System.IO

Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Data.Database.Index

Namespace Database
Partial Public Class ClasseProcDATABASE

#Region "Select"

#Region "Gestion du Select From Dual"

    ''' <summary>
    ''' Handles SELECT ... FROM DUAL by generating a one-table script in which each select item
    ''' becomes a column. Without INTO it returns that table as a temporary table; with INTO it
    ''' copies the last row into macro variables. HDT is neither read nor changed here.
    ''' </summary>
    Private Function GestionSelectFromDual(ByVal St As String, ByRef HDT As Hashtable) As MyDatabaseTable

        Dim Fichier As String
        Dim Librairie As String

        Dim StCrt3 As String
        Dim StTabSC() As String

        Dim i As Integer
        Dim R As MyTable
        Dim Tb1 As String
        Dim iStr As MyStringArray

        Dim StTabFrom As String

        Dim ArrListChamps As New ArrayList

        ArrListChamps.Add("FROM")
        ArrListChamps.Add("INTO")

        'On récupère la liste des variables demandées dans le select
        StCrt3 = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "SELECT", ArrListChamps, True)
        ' The INTO list is the text between INTO and FROM. It is empty when there is no INTO
        ' clause, and that empty value selects the temporary-table result below.
        StTabFrom = MyCodeFonctions.GetStringBetweenWords(St, "INTO", "FROM")


        If StCrt3 = "" Then Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & _
                                                                    "la clause select from n'est pas correcte.")

        Dim TabRes() As String
        Dim StCrt As String

        ' The script writes its table to a fresh temporary file, so each call produces a new
        ' table.
        Fichier = Config.Fonctions.GetFreeFile("TEMP", "_Dual", ".selrazo")
        Librairie = "Tab " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Fichier) & ";"

        '------------------------------------------------
        '    Proc de création de la table temporaire
        '      à partir de la commande select from dual
        '------------------------------------------------

        TabRes = MyCodeFonctions.GetArrayValues(StCrt3, ",").ToArray

        ' Items without a usable alias are named VAR plus their position, so the third item
        ' becomes VAR2. The label keeps the item text so the column still shows what was selected.
        For i = 0 To TabRes.Length - 1

            iStr = MyCodeFonctions.GetArrayValues(TabRes(i), " AS ")

            If iStr.Count = 1 Then

                ' A quoted literal needs a declared VARCHAR width equal to its length without the
                ' two quotes, so 'abc' gives VARCHAR(3). Quotes inside the label are escaped with
                ' a backslash.
                If iStr(0).StartsWith("'") Then

                    Librairie = Librairie & "Declare VAR" & i.ToString & " = VARCHAR(" & (iStr(0).Length - 2).ToString & ") ;"

                    Librairie = Librairie & "Label VAR" & i.ToString & " = '" & iStr(0).Substring(1, iStr(0).Length - 2).Replace("'", "\'") & "';"

                Else

                    Librairie = Librairie & "Label VAR" & i.ToString & " = '" & iStr(0).Replace("'", "\'") & "';"

                End If

                Librairie = Librairie & "VAR" & i.ToString & " = " & iStr(0) & ";"

            ElseIf iStr.Count = 2 Then

                ' The alias becomes the column name only when it passes the variable-name check.
                ' Otherwise the item falls back to VARn naming, as if no alias had been given.
                If MyVariable.IsValidNomVariable(iStr(1)) Then

                    If iStr(0).StartsWith("'") Then

                        Librairie = Librairie & "Declare " & iStr(1) & " = VARCHAR(" & (iStr(0).Length - 2).ToString & ") ;"

                    End If

                    Librairie = Librairie & iStr(1) & " = " & iStr(0) & ";"

                Else

                    If iStr(0).StartsWith("'") Then

                        Librairie = Librairie & "Declare VAR" & i.ToString & " = VARCHAR(" & (iStr(0).Length - 2).ToString & ") ;"

                        Librairie = Librairie & "Label VAR" & i.ToString & " = '" & iStr(0).Substring(1, iStr(0).Length - 2).Replace("'", "\'") & "';"

                    Else

                        Librairie = Librairie & "Label VAR" & i.ToString & " = '" & iStr(0).Replace("'", "\'") & "';"

                    End If

                    Librairie = Librairie & "VAR" & i.ToString & " = " & iStr(0) & ";"

                End If

            End If

        Next

        Librairie &= "Fintab;"

        onCompile(Librairie, True, True)

        '------------------------------------------------
        '         Creation de la table temporaire
        '      à partir de la commande select from dual
        '------------------------------------------------

        R = New MyTable
        R.Fichier = Fichier

        ' An empty result table gives Nothing, and then no macro variables are set either.
        If R.N > 0 Then

            If StTabFrom <> "" Then

                ' Only the last row is read. Names are paired with columns by position, and names
                ' beyond the column count are ignored.
                StTabSC = R.RecupLigneTexte(R.N)

                StCrt = ""

                For i = 0 To StTabFrom.Split(",").Length - 1
                    If i < StTabSC.Length Then StCrt = StCrt & "%Let " & StTabFrom.Split(",")(i) & "=" & StTabSC(i) & ";"
                Next

                onCompile(StCrt, False, True)

                ' With INTO the result goes only to macro variables, so the caller receives
                ' Nothing.
                Return Nothing

            Else
                ' Without INTO the generated table is attached under an unused temporary name so
                ' that it cannot clash with existing tables.
                Tb1 = MyDatabaseTable.GetFreeTemporaireTableName(DB)

                DB.AttacheTableTemporaire(R, Tb1)

                Return DB(Tb1)

            End If

        End If

        Return Nothing


    End Function

#End Region

    ''' <summary>
    ''' Runs a full SELECT. It resolves FROM, including joins, and applies WHERE. It builds grouped
    ''' statistics when there is a GROUP BY or when every item is a statistic, and it sorts for
    ''' ORDER BY. It returns the result table, or Nothing when INTO stores the last row in macro
    ''' variables or when FROM is empty. HDT is replaced by a new table for join aliases.
    ''' </summary>
    Private Function GestionSELECT(ByVal St As String, ByRef HDT As Hashtable) As MyDatabaseTable

        St = MyCodeFonctions.RemoveBlanks(St)

        Dim StFrom As String
        Dim StWhere As String
        Dim ListeVarsGroupBy As String

        Dim StListeVarsOrderBy As String
        Dim StListefonctionstats As String

        Dim ListeFonctionsStatsGroupBy As String
        Dim ListeVarsTemporairesWhere As String
        Dim TypeBy As String
        Dim StCode As String
        Dim StCode2 As String

        Dim StCrt3 As String
        Dim StTabInfoTable As String

        Dim ArrListChamps As New ArrayList
        Dim ArrListClauses As ArrayList

        Dim ListeFonctionsStats As MyStringArray
        Dim StFonctionsStats2 As MyStringArray

        Dim StFonctionsStats6 As MyStringArray
        Dim StTabSC5 As MyStringArray

        Dim i3 As Integer
        Dim i2 As Integer

        Dim ss2 As String
        Dim f3 As Boolean
        Dim f4 As Boolean

        Dim R3 As MyDatabaseTable

        Dim i As Integer

        Dim s2 As String
        Dim s3 As String

        Dim Obj As MyTable

        Dim MytableTempo As MyTable
        Dim Tb1 As String

        Dim varWhere As String
        Dim StTabWhere() As String
        Dim md1 As ArrayList
        Dim oT1 As MyOrderValueArray

        '******************************************
        '       Code spécifique à la fin
        '******************************************
        Dim StTabSC2() As String
        Dim StTabSC3() As String     'Tableau contenant le résultat du select on ne garde que la chaine
        Dim StCodeEndSelect As String

        Dim ci As Integer
        Dim iii As Integer

        ArrListChamps.Add("FROM")
        ArrListChamps.Add("INTO")

        '-------------------------------------------------------------------------------
        'on traite les variables demandées dans le select
        '-------------------------------------------------------------------------------

        'On récupère la liste des variables demandées dans le select
        '------------------------------------------------------------------------------------------------
        StCrt3 = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "SELECT", ArrListChamps, True)
        StTabInfoTable = MyCodeFonctions.GetStringBetweenWords(St, "INTO", "FROM")

        If StCrt3 = "" Then Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & _
                                                                "la clause select from n'est pas correcte.")

        ArrListClauses = New ArrayList
        ArrListClauses.Add("GROUP BY")
        ArrListClauses.Add("ORDER BY")
        ArrListClauses.Add("WHERE")

        'On récupère la partie from, group by, order by et where dans le select
        '------------------------------------------------------------------------------------------------
        StFrom = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "FROM", ArrListClauses, True)

        ' DUAL is matched case-insensitively and the whole statement is handed over, so none of
        ' the WHERE, GROUP BY or ORDER BY parsing below applies to it.
        If StFrom.ToUpper = "DUAL" Then
            Return GestionSelectFromDual(St, HDT)
        End If

        StWhere = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "WHERE", ArrListClauses, True)
        StListeVarsOrderBy = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "ORDER BY", ArrListClauses, True)
        ListeVarsGroupBy = MyCodeFonctions.GetStringAfterWordBeforeWords(St, "GROUP BY", ArrListClauses, True)

        'on initialise toutes les variables nécessaires au traitement
        '-------------------------------------------------------------------------------
        ListeVarsTemporairesWhere = ""
        TypeBy = ""
        StCode2 = ""
        ListeFonctionsStatsGroupBy = ""

        'on remet toutes les fonctions statistiques dans une liste
        '-----------------------------------------------------------
        StListefonctionstats = "COUNT,SUM,MEAN,MAX,MIN,VAR,STD,MISSING,SKEWNESS,KURTOSIS"
        ' Only these names are accepted as statistic functions. COUNT(*) is handled separately as
        ' N.
        ListeFonctionsStats = MyCodeFonctions.GetArrayValues(StListefonctionstats, ",")

        'on récupère la liste des noms de variables que l'on decoupe le long de ","
        '--------------------------------------------------------------------------
        StFonctionsStats2 = MyCodeFonctions.GetArrayValues(StCrt3.ToUpper, ",")
        ' Both lists start from the same upper-cased items. StFonctionsStats6 then holds each
        ' item's alias where one exists, so GROUP BY names can match either an alias or the raw
        ' item text. StFonctionsStats2 keeps the full item.
        StFonctionsStats6 = MyCodeFonctions.GetArrayValues(StCrt3.ToUpper, ",")

        'on teste si les noms de variables entrés dans la clause select from 
        'ont une fonction de mise en forme...
        '-----------------------------------------------------------------------
        For i = 0 To StFonctionsStats6.Count - 1

            StTabSC5 = MyCodeFonctions.GetArrayValues(StFonctionsStats6(i), " AS ")
            ' Only an item that splits into exactly two pieces around " AS " is replaced by its
            ' alias; any other item keeps its full text.
            If StTabSC5.Count = 2 Then StFonctionsStats6(i) = StTabSC5(1).Trim
        Next

        'Variable qui sert a savoir si l'appel à une fonction statistique
        'utilise la forc
        '--------------------------------------------------------------
        f3 = True

        ' f3 ends True only when every select item is a call with a non-empty argument to a listed
        ' statistic or to COUNT(*), as in "SUM(X), COUNT(*)". Such a select is grouped over the
        ' whole table even without GROUP BY. Because the test is IndexOf > 0, a parenthesis at
        ' position 0 does not count as a call.
        For i3 = 0 To StFonctionsStats2.Count - 1

            If StFonctionsStats2(i3).IndexOf("(") > 0 Then

                'on récupère la variable du groupby entre parentheses
                '----------------------------------------------------
                s3 = MyCodeFonctions.GetStringDansParentheses(StFonctionsStats2(i3).Trim, 1)
                If s3 = "" Then
                    'Erreur dans clause select from
                    '------------------------------
                    f3 = False
                    Exit For
                End If

                s3 = s3.Trim

                'on verifie si les fonctions passées dans le select sont correctes
                '-----------------------------------------------------------------
                s2 = StFonctionsStats2(i3).Substring(0, StFonctionsStats2(i3).IndexOf("(")).ToUpper.Trim

                'S'il manque les variables de group by dans la clause select et si on fait un COUNT
                'on le remplace par N car le compte des observations dans le NGroup
                '------------------------------------------------------------------
                f4 = False
                ' COUNT(*) skips the function-list check because it is counted as N.
                If s2 = "COUNT" And s3 = "*" Then
                    s2 = "N"
                    f4 = True
                    Continue For
                End If

                If ListeFonctionsStats.Contains(s2) = True Then
                    'La fonction existe bien
                    '------------------------
                Else
                    f3 = False
                    Exit For
                End If

            Else

                f3 = False
                Exit For

            End If

        Next

        ' Grouping runs when there is a GROUP BY, or when every item is a statistic.
        If ListeVarsGroupBy <> "" Or f3 = True Then

            '-------------------------------------------------------------------------------
            '       On gère la clause group by en tout premier
            '            et on cree toutes les varaibles intermédiaires
            '-------------------------------------------------------------------------------

            If ListeVarsGroupBy <> "" Then

                'on recupere la liste des variables group par
                '-------------------------------------------------------------

                StTabSC5 = MyCodeFonctions.GetArrayValues(ListeVarsGroupBy.ToUpper, ",")

                'on récupere les noms de variables entre parenthèse
                '--------------------------------------------------
                For i3 = 0 To StTabSC5.Count - 1

                    ' Each GROUP BY variable must appear in the select list, either by alias or by
                    ' item text. Otherwise the query is rejected.
                    If StFonctionsStats6.Contains(StTabSC5(i3)) Then


                        ' Walking backwards stops RemoveAt from shifting entries that are still to
                        ' be visited. Matched items leave both lists, so only the statistics
                        ' remain for the loop below. The GROUP BY name is replaced by the full
                        ' item text.
                        For iii = StFonctionsStats6.Count - 1 To 0 Step -1

                            If StFonctionsStats6(iii) = StTabSC5(i3) Then

                                StTabSC5(i3) = StFonctionsStats2(iii)

                                StFonctionsStats6.RemoveAt(iii)
                                StFonctionsStats2.RemoveAt(iii)

                            End If

                        Next

                    Else
                        'Erreur la variable group by n'est pas définie 
                        '         dans le select
                        '-----------------------------------------------
                        Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & "la clause SELECT ne contient pas les variables de la clause GROUP BY." & vbNewLine & _
                                    "ERREUR:" & ControlChars.Tab & ListeVarsGroupBy)
                    End If

                    If ListeFonctionsStatsGroupBy = "" Then
                        ListeFonctionsStatsGroupBy = StTabSC5(i3)
                    Else
                        ListeFonctionsStatsGroupBy = ListeFonctionsStatsGroupBy & "," & StTabSC5(i3)
                    End If

                Next

            End If

            '---------------------------------------------------------------
            '    Si il manque les variables de group by dans la clause
            '          select et si on fait un COUNT
            '     on le remplace par N car le compte des observations 
            '                dans le NGroup
            '---------------------------------------------------------------
            If StFonctionsStats2.Count = 0 Then TypeBy = "N"

            'On analyse les différentes fonctions demandées
            '-----------------------------------------------------------------
            For i = 0 To StFonctionsStats2.Count - 1

                ' Every item left at this point must be a statistic call. A missing argument or an
                ' unknown function name raises an error.
                s3 = MyCodeFonctions.GetStringDansParentheses(StFonctionsStats2(i).Trim, 1)
                s3 = s3.Trim
                s2 = StFonctionsStats2(i).Substring(0, StFonctionsStats2(i).IndexOf("(")).ToUpper.Trim

                If s3 = "" Then
                    'Erreur dans clause select from
                    '------------------------------
                    Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & "La liste des fonctions statistiques comportent des erreurs : " & StFonctionsStats2(i))
                End If

                If i = 0 Then

                    ' Each statistic is rewritten onto a numbered temporary column, keeping any
                    ' text after the last ")". For example, "SUM(A.X) AS TOTAL" at position 1
                    ' gives "SUM(TempGroup1) AS TOTAL" here and "A.X As TempGroup1" in the column
                    ' list.
                    StCode2 = s2 & "(TempGroup" & i.ToString & ")" & StFonctionsStats2(i).Substring(StFonctionsStats2(i).LastIndexOf(")") + 1)
                Else
                    StCode2 = StCode2 & "," & s2 & "(TempGroup" & i.ToString & ")" & StFonctionsStats2(i).Substring(StFonctionsStats2(i).LastIndexOf(")") + 1)
                End If

                f4 = False
                'on verifie si les fonctions passées dans le select sont correctes
                '-----------------------------------------------------------------
                If s2 = "COUNT" And s3 = "*" Then
                    s2 = "N"
                    f4 = True
                Else
                    If ListeFonctionsStats.Contains(s2) = True Then
                        'La fonction existe bien
                        '------------------------
                    Else
                        Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & s2 & " n'est pas une fonction statistique reconnue.")
                    End If
                End If


                ' COUNT(*) maps its temporary column to _N_. The first entry starts with a comma
                ' only when f3 is False, because the list is then appended after the GROUP BY
                ' variables.
                If i = 0 Then
                    If f4 = False Then
                        If f3 = True Then
                            ListeVarsTemporairesWhere = s3 & " As TempGroup" + i.ToString
                        Else
                            ListeVarsTemporairesWhere = "," & s3 & " As TempGroup" + i.ToString
                        End If
                    Else
                        If f3 = True Then
                            ListeVarsTemporairesWhere = "_N_" & " As TempGroup" + i.ToString
                        Else
                            ListeVarsTemporairesWhere = ",_N_" & " As TempGroup" + i.ToString
                        End If
                    End If
                    TypeBy = s2
                Else
                    If f4 = False Then
                        ListeVarsTemporairesWhere = ListeVarsTemporairesWhere & "," & s3 & " As TempGroup" + i.ToString
                    Else
                        ListeVarsTemporairesWhere = ListeVarsTemporairesWhere & ",_N_" & " As TempGroup" + i.ToString
                    End If
                    If TypeBy.IndexOf(s2) > -1 Then
                    Else
                        TypeBy = TypeBy & " " & s2
                    End If
                End If

            Next

        End If

        '-------------------------------------------------------------------------------
        '       On cree toutes les tables intermédiaires 
        '-------------------------------------------------------------------------------

        HDT = New Hashtable
        ' An empty FROM leaves HDT as a new empty table and returns Nothing.
        If StFrom <> "" Then

            '--------------------------------------------
            'si la clause select from contient les join 
            '--------------------------------------------
            If MyCodeFonctions.HasWordFirstLevel(StFrom, " ON ") = True Then

                ' Each call must shorten StFrom by one join, otherwise this loop never ends. HDT
                ' collects the aliases that GetWHEREFromAlias resolves below.
                Do While MyCodeFonctions.HasWordFirstLevel(StFrom, " ON ") = True
                    GetChaineON(StFrom, HDT)
                Loop

                'on cree toutes les tables permanentes intermédiaires
                '----------------------------------------------------------------
                If ListeVarsGroupBy <> "" Or f3 = True Then
                    ' With joins, the GROUP BY columns are the full select items collected above.
                    ' Without joins, the raw GROUP BY list is used.
                    StCrt3 = ListeFonctionsStatsGroupBy & ListeVarsTemporairesWhere
                End If

                R3 = GestionFromSimple(StCrt3, GetDBTable(StFrom, HDT), StWhere, HDT)

            Else

                If ListeVarsGroupBy <> "" Or f3 = True Then
                    StCrt3 = ListeVarsGroupBy & ListeVarsTemporairesWhere
                End If

                R3 = GestionFromSimple(StCrt3, StFrom, StWhere)

            End If

            ' This name is reserved for the grouped output and is used only when grouping runs.
            ss2 = Config.Fonctions.GetFreeFile("TEMP", "_SelectGroupBy", ".selrazo")

            '-------------------------------------------------------------------------------
            '    On enchaine les instructions proc groupby, trié ou autre...
            '-------------------------------------------------------------------------------
            If ListeVarsGroupBy <> "" Or f3 = True Then

                'Code de la Proc By
                '------------------

                StCode = "Proc GROUPBY;Table " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(R3.Table.Fichier) & ";"

                If ListeVarsGroupBy <> "" Then
                    StCode = StCode & "Class " & GetWHEREFromAlias(HDT, ListeVarsGroupBy) & ";"
                End If

                If StCode2 <> "" Then
                    StCode = StCode & "Stats " & GetWHEREFromAlias(HDT, StCode2) & ";"
                End If

                StCode = StCode & "TabOut " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(ss2) & ";Finproc;"

                onCompile(StCode, True, True)

                ' The group-by output file must exist after the procedure runs, otherwise the
                ' query fails.
                If File.Exists(ss2) Then

                    MytableTempo = New MyTable
                    MytableTempo.Fichier = ss2

                    If MytableTempo.N > 0 Then

                        Tb1 = MyDatabaseTable.GetFreeTemporaireTableName(R3.DataBase)
                        R3.DataBase.AttacheTableTemporaire(MytableTempo, Tb1)
                        R3 = R3.DataBase(Tb1)

                        '--------------------------------------------------------
                        '       OK Mais est facultatif
                        '   on cree l'index associé à la table temporaire
                        '--------------------------------------------------------

                        varWhere = GetWHEREFromAlias(HDT, ListeVarsGroupBy)

                        'S'il s'agit d'une requete de type select * from tab group by toutes les variables
                        'on ne crée pas d'index
                        '-----------------------------------------------------------------------------------

                        If varWhere <> "" Then

                            'on cree un tableau de variables à partir de la liste du group by
                            '----------------------------------------------------------------
                            StTabWhere = varWhere.Split(" ")
                            md1 = New ArrayList
                            oT1 = New MyOrderValueArray

                            For i2 = 0 To StTabWhere.Length - 1
                                ' Column positions are stored one higher than IndiceVariable
                                ' returns, and every GROUP BY column is indexed in ascending
                                ' order. The GetWHEREFromAlias result is split on spaces here.
                                md1.Add(R3.Table.mVariables.IndiceVariable(StTabWhere(i2)) + 1)
                                oT1.Add(MyIndexValue.SortOrder.Asc)
                            Next

                            R3.DataBase.Indexs.Add(R3.DataBase, R3.DataBase.Indexs.GetFreeKeyName(Tb1), R3.DataBase.Indexs.GetFreeID, R3.ID_OBJECT, md1, oT1, True)

                        End If

                    End If

                Else
                    Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & "Un problème est survenu lors de la résolution de la clause GROUP BY.")
                End If

            End If

            '-------------------------------------------------------------------------------
            '    On enchaine avec le tri éventuel du select
            '-------------------------------------------------------------------------------

            If StListeVarsOrderBy <> "" Then

                ' A last word DESC or ASC is PROC TRI's Descendant or Ascendant option, one order for
                ' all the keys.
                s2 = StListeVarsOrderBy.Substring(StListeVarsOrderBy.LastIndexOf(" ") + 1).ToUpper
                If s2 = "DESC" Or s2 = "ASC" Then StListeVarsOrderBy = StListeVarsOrderBy.Substring(0, StListeVarsOrderBy.LastIndexOf(" ")).Trim

                ' The sort runs before the macro variables are set, so with ORDER BY the INTO
                ' values come from the last row in sorted order.
                StCodeEndSelect = "Proc TRI;Table " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(R3.Table.Fichier) & ";By " & GetWHEREFromAlias(HDT, StListeVarsOrderBy) & ";" & If(s2 = "DESC", "Descendant;", "") & "Finproc;"

                onCompile(StCodeEndSelect, True, True)

            End If

            '-------------------------------------------------------------------------------
            '    On cree les macro-variables utilisées par l'instruction select from
            '-------------------------------------------------------------------------------

            If StTabInfoTable <> "" Then

                Obj = R3.Table
                ' As with DUAL, only the last row is copied, and INTO names are paired with
                ' columns by position. Names beyond the column count are ignored.
                StTabSC3 = Obj.RecupLigneTexte(Obj.N)
                StCode2 = ""

                StTabSC2 = StTabInfoTable.Split(",")

                'on crée les macro-variables passées avec la derniere requete select...
                '-----------------------------------------------------------------------                 
                For ci = 0 To StTabSC2.Length - 1
                    If ci < StTabSC3.Length Then StCode2 = StCode2 & "%Let " & StTabSC2(ci) & "=" & StTabSC3(ci) & ";"
                Next

                onCompile(StCode2, False, True)
                Return Nothing
            Else
                'et on retourne le nom de la table 
                '----------------------------------
                Return R3
            End If
        End If
        Return Nothing
    End Function

    'exemple Select essai.CA_GLOBAL From essai
    '           Select * From essai
    'Cree une vue
    Private Function GestionFromSimple(ByVal Listevars As String, ByVal StFrom As String, ByVal StWhere As String) As MyDatabaseTable

        Dim Obj As MyDatabaseTable = Nothing

        Dim St As String
        Dim Tb() As String
        Dim par As MyStringArray
        Dim BaseTrouvee As MyDatabase

        'on decoupe le from avec le séparateur espace
        '--------------------------------------------
        St = StFrom

        Tb = St.Split(" ")

        'on cree les tables temporaires dans le cas dabase inconnue
        '----------------------------------------------------------
        If Tb(0).IndexOf("..") > 0 Then

            par = MyCodeFonctions.GetArrayValues(Tb(0), "..")
            BaseTrouvee = Declarations.DataBases(par(0))

            If Not BaseTrouvee Is Nothing Then

                    If BaseTrouvee.TableExiste(par(1)) Then
                        Obj = BaseTrouvee(par(1))
                    ElseIf BaseTrouvee.Vues.KeyNameExiste(par(1)) Then
                        Obj = BaseTrouvee.Vues(par(1)).ExecuteQueury(BaseTrouvee)
                    End If
                    If Obj Is Nothing Then Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & "La table " & par(1).ToUpper & " n'existe pas dans la base " & BaseTrouvee.DatabaseName & ".")
                    ' Only the three-token form "name AS alias" sets the alias, which is stored in
                    ' upper case. A plain "name alias" leaves the alias unset.
                    If Tb.Length = 3 Then If Tb(1).ToUpper = "AS" Then Obj.Alias = Tb(2).ToUpper

                    Return GestionFromSimple(Listevars, Obj, StWhere, Nothing)
            End If
        Else

            ' A view is executed to obtain its table. A table takes precedence when a table and a
            ' view share the name.
            If DB.TableExiste(Tb(0)) Then
                Obj = DB(Tb(0))
            ElseIf DB.Vues.KeyNameExiste(Tb(0)) Then
                Obj = DB.Vues(Tb(0)).ExecuteQueury(DB)
            End If

            If Obj Is Nothing Then Throw New System.InvalidCastException("ERREUR:" & ControlChars.Tab & "La table " & Tb(0).ToUpper & " n'existe pas dans la base " & DB.DatabaseName & ".")
            If Tb.Length = 3 Then If Tb(1).ToUpper = "AS" Then Obj.Alias = Tb(2).ToUpper

            Return GestionFromSimple(Listevars, Obj, StWhere, Nothing)

        End If

        Return Nothing

    End Function


#End Region

End Class
End Namespace
