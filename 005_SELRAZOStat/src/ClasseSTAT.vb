' Computes descriptive statistics per group over a Selrazo table and writes them to an output
' table: count, sum, mean, variance, standard deviation, third and fourth central moments, min,
' max, missing count and quantiles, or only observation counts per class. SetProcOptions validates
' the parsed options and builds a working copy TEMP._Stat through the Compile or
' CopieFicSansDecomp events. It then fills the list properties and calls Execute. Execute groups
' rows by class key and splits the working table into temporary page files. It then calls
' CalculeFonc or CalculeClasse once per group, and each appends rows to TableSortie through the
' shared Vars row buffer. At the end the working copy and the page files are deleted and the
' option lists are reset, so the list properties must be set again before each Execute.
Imports System.IO
Imports System.Text
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Stat.Fonctions


Public Class ClasseSTAT
    ''' <summary>
    ''' Groups keyed by integer, each holding the 1-based row numbers of the working table that
    ''' belong to it.
    ''' </summary>
    Private Gcl As New GereClasses
    Private mFicOut As String
    ''' <summary>
    ''' One stream and one writer per temporary page file; InitFS creates them and ExploseFichier
    ''' closes them.
    ''' </summary>
    Private FS() As FileStream
    Private Fil() As BinaryWriter

    ''' <summary>
    ''' One table opened on each temporary page file, indexed by the file number that GetTableLigne
    ''' returns.
    ''' </summary>
    Private mTPages() As MyTable
    ''' <summary>
    ''' Pages copied into each temporary file; GetTableLigne uses the same factor 4 as a literal, so
    ''' the two must change together.
    ''' </summary>
    Private Const NBPagesParFichier As Integer = 4
    ''' <summary>
    ''' Row buffer reused for every output row: the working table's columns plus one trailing
    ''' column. Values persist between RempliTab calls, so class columns set for a group stay until
    ''' they are overwritten.
    ''' </summary>
    Private Vars As New MyVariables
    Private TableSortie As MyTable

    Private IsClassVar As Boolean = False
    Private IsVarNum As Boolean = False
    Private IsQUANTILE As Boolean = False

    Private ListeFonctions() As String
    ''' <summary>
    ''' Element 0 is always empty (see Quantiles), so a UBound above 0 means at least one quantile
    ''' was requested.
    ''' </summary>
    Private ListeQuantiles(0) As String
    Private ListeVariableStat() As String
    Private ListeVariableClasse(0) As String

    ''' <summary>
    ''' Zero-based column positions of each stat variable in the working table, aligned with
    ''' ListeVariableStat.
    ''' </summary>
    Private IndiceVariableSTAT() As Integer
    Private IndiceVariableCLASSE() As Integer
    Private mTa As New MyTable

    Private mTabCl(,) As String
    Private mTabCorr() As Integer
    Private Const mMaxLonL As Integer = 10000

    Private mNbrempli As Integer
    'RECEPTION DES ARGUMENTS
    '**************************************************************************************
    Public Property Table() As String
        Get
            Return mTa.Fichier
        End Get
        Set(ByVal value As String)
            ' Resolves the name to a .selrazo path; assigning Fichier is how mTa is pointed at the
            ' working table.
            mTa.Fichier = Selrazo.Config.Fonctions.RenvoiFichier(value, ".selrazo", False)
        End Set
    End Property

    Public Property TableDeSortie() As String
        Get
            Return mFicOut
        End Get
        Set(ByVal value As String)
            mFicOut = Selrazo.Config.Fonctions.RenvoiFichier(value, ".selrazo", False)
            mNbrempli = 0
        End Set
    End Property

    Public WriteOnly Property VariablesSTAT() As String
        Set(ByVal Value As String)
            ' Upper-cased and split on single spaces; consecutive spaces yield empty entries.
            ListeVariableStat = Value.ToUpper.Trim.Split(" "c)
        End Set
    End Property

    Public WriteOnly Property VariablesClasses() As String
        Set(ByVal Value As String)
            ListeVariableClasse = Value.ToUpper.Trim.Split(" "c)
        End Set
    End Property

    Public Property Fonctions() As String
        Get
            ' Always returns an empty string; the list itself is only kept in ListeFonctions.
            Return ""
        End Get
        Set(ByVal Value As String)
            ListeFonctions = Value.ToUpper.Trim().Split(" "c)
        End Set
    End Property

    Public WriteOnly Property Quantiles() As String
        Set(ByVal value As String)
            ' "25 50" becomes " 25 50" and splits to {"", "25", "50"}, so the percentages sit at
            ' indices 1 to UBound and CalculeFonc loops from 1.
            ListeQuantiles = (" " & value.ToUpper.Trim()).Split(" "c)
        End Set
    End Property

    ''' <summary>
    ''' Runs the whole STAT procedure from the parsed options; nothing happens unless TABLE and at
    ''' least one of VAR or CLASS are given.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim Ta As New MyTable
        Dim VarInTableSTAT As String = ""

        If P("TABLE").IsInit And (P("VAR").IsInit Or P("CLASS").IsInit) Then
            'ON TESTE LA VALIDITE DES NOMS
            Ta.Fichier = Selrazo.Config.Fonctions.RenvoiFichier(P("TABLE").Texte, ".selrazo", False)
            ' An empty or missing table (N = 0) is rejected before any work is done.
            If Ta.N = 0 Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "La table " & P("TABLE").Texte & " n'existe pas")
            ' IsVarInTab collects the unknown CLASS and VAR names into VarInTableSTAT; an empty
            ' result means every name exists.
            Ta.IsVarInTab(P("CLASS").Texte & " " & P("VAR").Texte, VarInTableSTAT)

            If VarInTableSTAT <> "" Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "Les variables " & VarInTableSTAT & " n'appartiennent pas à la table " & P("TABLE").Texte)
            Dim DateDemStat As Date = Now()
            Dim TaTemp As MyTable
            Dim T As String
            Dim Args As MyArgs

            RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc STAT, " & DateDemStat.ToLongDateString & " " & DateDemStat.ToLongTimeString)
            RaiseEvent InfoLog("")
            If P("WHERE").IsInit Then
                Dim chIn As String

                ' With WHERE, a short script is compiled that writes TEMP._Stat with only the
                ' class and stat columns and only the rows passing the filter.
                chIn = "Tab temp._Stat;Ouvre " & P("TABLE").Texte
                chIn = chIn & "; Keep " & P("CLASS").Texte & " " & P("VAR").Texte
                chIn = chIn & "; Where " & P("WHERE").Texte
                chIn = chIn & "; Fintab ;"
                RaiseEvent Compile(chIn, True, True)
            Else
                ' Without WHERE, the same columns are copied into TEMP._Stat, and a second copy
                ' TEMP._Stat2 is written, overwriting any earlier one.
                RaiseEvent CopieFicSansDecomp(P("TABLE").Texte, "temp._Stat", P("CLASS").Texte & " " & P("VAR").Texte)
                System.IO.File.Copy(Selrazo.Config.Fonctions.RenvoiFichier("temp._Stat", ".selrazo", False), Selrazo.Config.Fonctions.RenvoiFichier("temp._Stat2", ".selrazo", False), True)
            End If

            ' These flags choose the branch in Execute; numeric variables take precedence over
            ' classes.
            IsClassVar = P("CLASS").IsInit
            If P("CLASS").IsInit Then VariablesClasses = P("CLASS").Texte

            IsVarNum = P("VAR").IsInit
            If P("VAR").IsInit Then VariablesSTAT = P("VAR").Texte

            ' Opens the working copy, which Execute reads and deletes at the end.
            Table = "TEMP._Stat"

            ' Without FONCTIONS, ListeFonctions stays unset and CalculeFonc writes only quantile
            ' rows.
            If P("FONCTIONS").IsInit Then
                Args = P("FONCTIONS").Args
                ' T starts blank and each requested function appends " NAME", so Trim leaves for
                ' example "N MEAN MAX"; this order is also the order of the output rows per group.
                T = " "
                If Args("N").IsInit Then T += " N"
                If Args("SUM").IsInit Then T += " SUM"
                If Args("MEAN").IsInit Then T += " MEAN"
                If Args("VAR").IsInit Then T += " VAR"
                If Args("STD").IsInit Then T += " STD"
                If Args("SKEWNESS").IsInit Then T += " SKEWNESS"
                If Args("KURTOSIS").IsInit Then T += " KURTOSIS"
                If Args("MAX").IsInit Then T += " MAX"
                If Args("MIN").IsInit Then T += " MIN"
                If Args("MISSING").IsInit Then T += " MISSING"
                Fonctions = T.Trim
            End If

            IsQUANTILE = P("QUANTILE").IsInit
            If P("QUANTILE").IsInit Then Quantiles = P("QUANTILE").Texte

            If P("TABOUT").IsInit Then TableDeSortie = P("TABOUT").Texte

            Execute()

            ' The output table is reopened only to report its row and column counts.
            TaTemp = New MyTable
            If P("TABOUT").IsInit Then
                TaTemp.Fichier = Selrazo.Config.Fonctions.RenvoiFichier(P("TABOUT").GetString(""), ".selrazo", False)

                RaiseEvent InfoLog("" & vbTab & vbTab & "CREATION DE LA TABLE : " & P("TABOUT").GetString(""))
                RaiseEvent InfoLog("" & vbTab & vbTab & "NB OBS : " & Format(TaTemp.N, "# ##0") & "   ; NB VAR : " & TaTemp.P)
            Else
                TaTemp.Fichier = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ResStat", ".selrazo", False)
                RaiseEvent InfoLog("" & vbTab & vbTab & "CREATION DE LA TABLE : TEMP._ResStat")
                RaiseEvent InfoLog("" & vbTab & vbTab & "NB OBS : " & Format(TaTemp.N, "# ##0") & "   ; NB VAR : " & TaTemp.P)
            End If
            RaiseEvent InfoLog("")

            Dim DuréeTraitement As TimeSpan = Date.Now.Subtract(DateDemStat)
            RaiseEvent InfoLog("NOTE: Fin de la procédure STAT, le traitement a pris : " & FonctionsStat.FormatIntervalTemps(DuréeTraitement))

            If Not P("TABOUT").IsInit Then
                ' Without TABOUT the results stay in TEMP._ResStat and are displayed by compiling
                ' an AFFICHE procedure.
                T = "Proc AFFICHE ; Table TEMP._ResStat ; Finproc ;"
                RaiseEvent Compile(T, True, True)
            End If

        End If

    End Sub

    Public Sub Execute()
        Dim I, J As Integer
        Dim IndCl, IndTempo As Integer

        Dim T As String
        Dim S() As String

        Dim Ligne As String

        Dim sb As New System.Text.StringBuilder
        ' Group 0 always exists; without class variables every row goes into it, giving one block
        ' of output for the whole table.
        Gcl.Add(0)
        ReDim mTabCl(0, 0)
        'On démarre s'il y a des classes
        If IsClassVar Then ReDim IndiceVariableCLASSE(UBound(ListeVariableClasse))

        'REGARDE SI ON A BESOIN DES FONCTIONS NUMERIQUES
        If IsVarNum Then
            ReDim S(UBound(ListeVariableStat))
            ReDim IndiceVariableSTAT(UBound(ListeVariableStat))
            For I = 0 To UBound(ListeVariableStat)
                ' IndiceVar counts columns from 1 with 0 for an unknown name, so -1 here flags a
                ' missing variable.
                IndiceVariableSTAT(I) = mTa.IndiceVar(ListeVariableStat(I)) - 1
                If IndiceVariableSTAT(I) = -1 Then
                    Throw New System.InvalidCastException("ERREUR :" & vbTab & "La variable " & ListeVariableStat(I).ToUpper & " n'existe pas.")
                End If
            Next
        End If

        If IsClassVar Then
            For I = 0 To UBound(ListeVariableClasse)
                IndiceVariableCLASSE(I) = mTa.IndiceVar(ListeVariableClasse(I)) - 1
            Next
            ReDim S(UBound(IndiceVariableCLASSE))

            ' A key joins the class values with "§", for example "A§1". MyCl.Add is called only
            ' when a row's key differs from the previous row's, so rows are gathered per
            ' consecutive run of equal keys.
            Ligne = ""
            Dim lstVar As MyVariables = mTa.VariablesAttributs(ListeVariableClasse)
            For J = 1 To mTa.N
                S = mTa.RecupLigneTexte(J)
                T = ""
                For I = 0 To UBound(ListeVariableClasse)
                    T &= S(IndiceVariableCLASSE(I)) & "§"
                Next
                ' Drops the trailing separator.
                T = T.Remove(T.Length - 1, 1)

                If Ligne <> T Then
                    IndCl = Gcl.MyCl.Add(T)
                    Gcl.Fcl.Add(IndCl)
                    IndTempo = IndCl
                    Ligne = T
                Else
                    IndCl = IndTempo
                End If
                ' Row numbers are 1-based, as RecupLigneTexte and GetTableLigne expect.
                Gcl.Fcl(IndCl).AddLigne(J)
            Next
        Else
            For J = 1 To mTa.N
                Gcl.Fcl(0).AddLigne(J)
            Next
        End If


        ' The default output is TEMP._ResStat, and any existing output file is deleted first.
        If mFicOut = "" Then mFicOut = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._ResStat", ".selrazo", False)
        File.Delete(mFicOut)

        ' The extra column is appended last, which CalculeFonc relies on when it writes
        ' Vars(Vars.Count - 1).
        Vars = mTa.VariablesAttributs()
        If IsVarNum Then
            Vars.Add("_FONCTION_", MyVariable.TypeDeVariable.C, "", "Fonction statistique", 10)
        ElseIf IsClassVar Then
            Vars.Add("_NBOBS_", MyVariable.TypeDeVariable.Int32, "0", "Nombre d'observations")
        End If

        TableSortie = New MyTable
        TableSortie.NouveauFichier = mFicOut
        TableSortie.EncodeOUT = mTa.EncodeIN

        ' Must run before the group loop, because CalculeFonc and CalculeClasse read rows from
        ' mTPages, not from mTa.
        ExploseFichier()

        For I = 0 To Gcl.Count - 1
            If IsVarNum Then
                CalculeFonc(I)
            ElseIf IsClassVar Then
                CalculeClasse(I)
            End If
        Next

        CloseAndDeletePages()

        TableSortie.RempliFin()
        TableSortie.CloseTable()
        mTa.CloseTable()
        File.Delete(mTa.Fichier)
        ' ListeFonctions is erased rather than resized, so a later CalculeFonc sees no functions
        ' unless Fonctions is set again.
        ReDim ListeVariableStat(0)
        ReDim ListeVariableClasse(0)
        ReDim ListeQuantiles(0)
        Erase ListeFonctions
    End Sub

    ''' <summary>
    ''' Writes one row per class group: class values come from the group's first row and _NBOBS_
    ''' holds the group's row count, so the group must hold at least one row.
    ''' </summary>
    Private Sub CalculeClasse(ByVal Index As Integer)
        Dim I, CptObs As Integer
        Dim ShLFS As MyFS
        Dim Ligne() As String
        Dim ITable, IStruc As Integer

        ShLFS = Gcl.Fcl(Index)
        GetTableLigne(ShLFS.Lignes(0), ITable, IStruc)

        Ligne = mTPages(ITable).RecupLigneTexte(IStruc)

        CptObs = ShLFS.Lignes.Count

        Vars.Variable("_NBOBS_").Valeur = CptObs.ToString

        If IsClassVar Then
            For I = 0 To UBound(ListeVariableClasse)
                Vars(IndiceVariableCLASSE(I)).Valeur = Ligne(IndiceVariableCLASSE(I))
            Next
        End If

        TableSortie.RempliTab(Vars, True)

    End Sub

    ''' <summary>
    ''' Computes the requested statistics of each stat variable over one group's rows. It appends
    ''' one output row per function, then one per quantile, each tagged in the last column.
    ''' </summary>
    Private Sub CalculeFonc(ByVal Index As Integer)
        Dim I, J, K, CptObs As Integer
        Dim shLFS As MyFS
        Dim Ligne() As String
        Dim ITable, IStruc As Integer
        Dim NumLigne As Integer


        ' Somme is Σx; Coeff1 is Σx² and later the variance; Coeff3 is Σx³ and later the third
        ' central moment; DateO is Σx⁴ and later the fourth central moment. Total counts
        ' non-missing values and Manquant counts missing ones.
        Dim Total(UBound(ListeVariableStat)), Somme(UBound(ListeVariableStat)), Minimum(UBound(ListeVariableStat)), Maximum(UBound(ListeVariableStat)) As Double
        Dim Moyenne(UBound(ListeVariableStat)), Ecart(UBound(ListeVariableStat)), Coeff1(UBound(ListeVariableStat)), Manquant(UBound(ListeVariableStat)) As Double
        Dim Coeff3(UBound(ListeVariableStat)), DateO(UBound(ListeVariableStat)) As Double
        Dim Variable(UBound(ListeVariableStat)) As Double
        Dim Q() As Double
        Dim ValQ As Double
        Dim TabQ(,) As Double

        Dim MemoireDesQuantiles(,) As Double

        'VARIABLE POUR LES OPTIONS
        Dim NbrValeurOptions As Integer
        Dim FonctionTraitee As Boolean
        Dim Test As Boolean

        'ON REGARDE SI LE TABLEAU D'OPTIONS EST REMPLI
        Try
            ' UBound throws when ListeFonctions is Nothing (never set, or erased by Execute), and
            ' that is how the absence of functions is detected.
            NbrValeurOptions = UBound(ListeFonctions)
            FonctionTraitee = True
        Catch ex As Exception
            FonctionTraitee = False
        End Try

        ' TabQ holds each variable's non-missing values at positions 1 to Total; it starts with
        ' one slot and grows as values arrive.
        If UBound(ListeQuantiles) > 0 Then
            ReDim MemoireDesQuantiles(UBound(ListeVariableStat), UBound(ListeQuantiles))
            ReDim TabQ(UBound(ListeVariableStat), 0)
        End If

        For I = 0 To UBound(ListeVariableStat)
            ' The extremes start reversed so the first value replaces them; a variable with no
            ' values keeps these limits in its output.
            Minimum(I) = Double.MaxValue
            Maximum(I) = Double.MinValue
            Total(I) = 0
            Manquant(I) = 0
        Next

        shLFS = Gcl.Fcl(Index)

        For CptObs = 0 To shLFS.Lignes.Count - 1

            NumLigne = shLFS.Lignes(CptObs)

            GetTableLigne(NumLigne, ITable, IStruc)

            Ligne = mTPages(ITable).RecupLigneTexte(IStruc)

            For I = 0 To UBound(ListeVariableStat)
                ' A field holding "," counts as missing and only increments Manquant.
                If Ligne(IndiceVariableSTAT(I)) <> "," Then
                    Variable(I) = Ligne(IndiceVariableSTAT(I))

                    If FonctionTraitee Then
                        ' Test makes Σx and Σx² be added once per value, however many of SUM,
                        ' MEAN, VAR, STD, SKEWNESS and KURTOSIS are listed.
                        Test = False
                        For J = 0 To UBound(ListeFonctions)
                            Select Case ListeFonctions(J).ToUpper
                                Case "SUM", "MEAN", "VAR", "STD"
                                    If Not Test Then
                                        Somme(I) += Variable(I)
                                        Coeff1(I) += System.Math.Pow(Variable(I), 2)
                                        Test = True
                                    End If
                                Case "MAX"
                                    If Maximum(I) < Variable(I) Then Maximum(I) = Variable(I)
                                Case "MIN"
                                    If Minimum(I) > Variable(I) Then Minimum(I) = Variable(I)
                                Case "SKEWNESS"
                                    Coeff3(I) += System.Math.Pow(Variable(I), 3)
                                    If Not Test Then
                                        Somme(I) += Variable(I)
                                        Coeff1(I) += System.Math.Pow(Variable(I), 2)
                                        Test = True
                                    End If
                                Case "KURTOSIS"
                                    DateO(I) += System.Math.Pow(Variable(I), 4)
                                    ' Σx³ is added here only when SKEWNESS is absent, because the
                                    ' SKEWNESS case already adds it and both functions need it
                                    ' once.
                                    If Array.IndexOf(ListeFonctions, "SKEWNESS") < 0 Then Coeff3(I) += System.Math.Pow(Variable(I), 3)
                                    If Not Test Then
                                        Somme(I) += Variable(I)
                                        Coeff1(I) += System.Math.Pow(Variable(I), 2)
                                        Test = True
                                    End If
                            End Select

                        Next
                    End If

                    'ON INITIALISE LE TABLEAU POUR LE CALCUL DES QUANTILES
                    If UBound(ListeQuantiles) > 0 Then
                        ' ReDim Preserve can only resize the last dimension, which is why values
                        ' are indexed (variable, position).
                        If UBound(TabQ, 2) < CInt(Total(I) + 1) Then
                            ReDim Preserve TabQ(UBound(ListeVariableStat), CInt(Total(I) + 1))
                        End If
                        ' Storing at Total+1 makes the storage 1-based: the first value goes to
                        ' slot 1 and slot 0 stays 0.
                        TabQ(I, CInt(Total(I) + 1)) = Variable(I)
                    End If
                    Total(I) += 1
                Else
                    Manquant(I) += 1
                End If
            Next
        Next

        For I = 0 To UBound(ListeVariableStat)
            If FonctionTraitee Then
                ' With no non-missing value, Total is 0 and this Double division yields NaN.
                Moyenne(I) = Somme(I) / Total(I)
                ' Moments are computed only when Σx² is positive; otherwise the accumulators keep
                ' their raw sums.
                If Coeff1(I) > 0 Then

                    ' Fourth central moment from raw sums: Σx⁴/n − 4μΣx³/n + 6μ²Σx²/n − 3μ⁴. This
                    ' line and the next must run before Coeff1 becomes the variance, because both
                    ' use the raw Σx². For 1, 2, 3: 98/3 − 96 + 112 − 48 ≈ 0.667.
                    DateO(I) = (1 / Total(I)) * DateO(I) - (4 / Total(I)) * Moyenne(I) * Coeff3(I) _
                        + (6 / Total(I)) * (Moyenne(I) ^ 2) * Coeff1(I) - 3 * (Moyenne(I) ^ 4)

                    ' Third central moment (Σx³ − 3μΣx² + 2nμ³)/n; for 1, 2, 3 this is (36 − 84 +
                    ' 48)/3 = 0.
                    Coeff3(I) = (1 / Total(I)) * (Coeff3(I) - 3 * Moyenne(I) * Coeff1(I) _
                    + 2 * Total(I) * (Moyenne(I) ^ 3))

                    ' Population variance Σx²/n − μ²; for 1, 2, 3 this is 14/3 − 4 ≈ 0.667, so STD
                    ' ≈ 0.816.
                    Coeff1(I) = (1 / Total(I)) * (Coeff1(I)) - (Moyenne(I) ^ 2)

                    Ecart(I) = System.Math.Sqrt(Coeff1(I))

                End If

            End If
        Next

        ' For each function the row is built by scanning column positions. A stat column gets that
        ' function's value; a class column gets its value from Ligne, the last row read for this
        ' group, which shares the group's key.
        If FonctionTraitee Then
            For J = 0 To UBound(ListeFonctions)
                For I = 0 To Ligne.Length

                    Test = False
                    For K = 0 To UBound(ListeVariableStat)
                        If IndiceVariableSTAT(K) = I Then
                            Select Case ListeFonctions(J).ToUpper
                                Case "MEAN"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Moyenne(K).ToString
                                Case "SUM"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Somme(K).ToString
                                Case "MIN"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Minimum(K).ToString
                                Case "MAX"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Maximum(K).ToString
                                Case "VAR"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Coeff1(K).ToString
                                Case "STD"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Ecart(K).ToString
                                Case "SKEWNESS"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Coeff3(K).ToString
                                Case "KURTOSIS"
                                    Vars(IndiceVariableSTAT(K)).Valeur = DateO(K).ToString
                                Case "N"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Total(K).ToString
                                Case "MISSING"
                                    Vars(IndiceVariableSTAT(K)).Valeur = Manquant(K).ToString
                            End Select

                            Test = True
                            Exit For
                        End If
                    Next
                    If Not Test AndAlso IsClassVar Then
                        For K = 0 To UBound(ListeVariableClasse)
                            If IndiceVariableCLASSE(K) = I Then
                                Vars(IndiceVariableCLASSE(K)).Valeur = Ligne(I)
                            End If
                        Next
                    End If
                Next
                ' The trailing column receives the function name.
                Vars(Vars.Count - 1).Valeur = ListeFonctions(J).ToUpper

                TableSortie.RempliTab(Vars, True)
            Next
        End If

        If UBound(ListeQuantiles) > 0 Then
            For I = 0 To UBound(Ligne)
                Test = False
                For J = 0 To UBound(ListeVariableStat)
                    ' Q is rebuilt for each variable: values go to slots 1 to Total, slot 0 stays
                    ' 0, then FonctionsStat.TriDouble is applied.
                    ReDim Q(CInt(Total(J)))
                    If IndiceVariableSTAT(J) = I Then
                        For K = 1 To CInt(Total(J))
                            Q(K) = TabQ(J, K)
                        Next

                        FonctionsStat.TriDouble(Q)

                        For K = 1 To UBound(ListeQuantiles)
                            ' The dot in the percentage is replaced by a comma before conversion,
                            ' and a fractional rank is raised. With n = 10, "25" gives 2.5, raised
                            ' to 3, so Q(3) is taken; "50" gives exactly 5 and takes Q(5).
                            ValQ = CDbl(ListeQuantiles(K).Replace(".", ",")) / 100 * Total(J)

                            If ValQ > Int(CInt(Replace(ListeQuantiles(K), ".", ",")) / 100 * Total(J)) Then
                                ValQ = Int(ValQ) + 1
                            Else
                                ValQ = Int(ValQ)
                            End If

                            ' Quantiles are kept per (variable, percentage) because the output
                            ' rows are written per percentage afterwards.
                            MemoireDesQuantiles(J, K) = Q(CInt(Int(ValQ)))
                        Next

                        Test = True
                        Exit For
                    End If
                Next
            Next
        End If

        ' One row per percentage: stat columns get that quantile. Class columns are filled here
        ' only when no function rows were written; otherwise Vars still holds them from those
        ' rows.
        If UBound(ListeQuantiles) > 0 Then
            For K = 1 To UBound(ListeQuantiles)
                For I = 0 To Ligne.Length - 1
                    Test = False
                    For J = 0 To UBound(ListeVariableStat)
                        If IndiceVariableSTAT(J) = I Then
                            Vars(IndiceVariableSTAT(J)).Valeur = MemoireDesQuantiles(J, K).ToString
                            Test = True
                            Exit For
                        End If
                    Next
                    If Not FonctionTraitee AndAlso Not Test AndAlso IsClassVar Then
                        For J = 0 To UBound(ListeVariableClasse)
                            If IndiceVariableCLASSE(J) = I Then
                                Vars(IndiceVariableCLASSE(J)).Valeur = Ligne(I)
                            End If
                        Next
                    End If
                Next
                ' For example "Q25".
                Vars(Vars.Count - 1).Valeur = "Q" & ListeQuantiles(K)
                TableSortie.RempliTab(Vars, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Row numbers of one group, 1-based, in the order they were added.
    ''' </summary>
    Public Class MyLignes
        Inherits CollectionBase
        Public Sub New()
            MyBase.New()
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Integer
            Get
                Return (CInt(List.Item(Index)))
            End Get
        End Property

        Public Sub Add(ByVal Index As Integer)
            List.Add(Index)
        End Sub
    End Class

    ''' <summary>
    ''' Pairs the group storage Fcl with the class-key registry MyCl; Count counts the groups in
    ''' Fcl.
    ''' </summary>
    Public Class GereClasses
        Public Fcl As New MyFSs
        Public MyCl As New MyClasses

        Public Sub New()
        End Sub
        Public Sub Add(ByVal Index As Integer)
            Fcl.Add(Index)
        End Sub
        Public Function Count() As Integer
            Return (Fcl.Count)
        End Function
    End Class


    Public Class MyFS
        Public Lignes As New MyLignes
        Public ChStock As String = ""
        Public Sub New()
        End Sub
        Public Sub AddLigne(ByVal Index As Integer)
            Lignes.Add(Index)
        End Sub
    End Class

    ''' <summary>
    ''' Groups keyed by integer. The indexer returns Nothing for an unknown key and Add ignores a
    ''' key already present, so Execute can call Fcl.Add for each run of a key.
    ''' </summary>
    Public Class MyFSs
        Inherits DictionaryBase
        Public Sub New()
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Integer) As MyFS
            Get
                If Dictionary.Contains(Index) Then
                    Return DirectCast((Dictionary.Item(Index)), MyFS)
                Else
                    Return Nothing
                End If
            End Get
        End Property

        Public Property ChStock(ByVal Index As Integer) As String
            Get
                If Dictionary.Contains(Index) Then
                    Return CType(Dictionary.Item(Index), MyFS).ChStock
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal Value As String)
                CType(Dictionary.Item(Index), MyFS).ChStock = Value
            End Set
        End Property

        Public Sub Add(ByVal Index As Integer)
            If Not Dictionary.Contains(Index) Then
                Dim myFS As New MyFS
                Dictionary.Add(Index, myFS)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Copies the working table's pages into temporary files TEMP._STAT0, TEMP._STAT1 and so on.
    ''' Each file starts with the table's first raw line and holds up to NBPagesParFichier pages;
    ''' InitPages then opens them all.
    ''' </summary>
    Private Sub ExploseFichier()
        Dim I As Integer
        Dim Stucture As Byte()
        Dim NbLigne, NumTable As Integer

        I = 0

        Stucture = mTa.RecupPremiereLigneBrute()
        NumTable = 0
        NbLigne = 1

        InitFS(0, Stucture)

        For I = 1 To mTa.NbPages

            Fil(NumTable).Write(mTa.GetPage(I))

            ' NbLigne is the count of pages written to the current file plus one. It exceeds 4
            ' after the fourth page, and a new file starts only while pages remain, so no empty
            ' trailing file is made.
            NbLigne += 1

            If NbLigne > NBPagesParFichier And I < mTa.NbPages Then
                NbLigne = 1
                NumTable += 1
                ' The file being written is always the last array element.
                Fil(Fil.Length - 1).Close()
                FS(FS.Length - 1).Close()
                InitFS(NumTable, Stucture)
            End If
        Next

        Fil(Fil.Length - 1).Close()
        FS(FS.Length - 1).Close()

        InitPages()

    End Sub

    ''' <summary>
    ''' Grows FS and Fil to index k while keeping earlier entries. It deletes a stale file first,
    ''' because FileMode.CreateNew fails on an existing one, and writes the header line first so the
    ''' file reads as a table.
    ''' </summary>
    Private Sub InitFS(ByVal k As Integer, ByVal PremiereLigne() As Byte)
        Dim NomTemp As String

        ReDim Preserve FS(k)
        ReDim Preserve Fil(k)

        NomTemp = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._STAT" & k.ToString, ".selrazo", False)
        File.Delete(NomTemp)

        FS(k) = New FileStream(NomTemp, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Fil(k) = New BinaryWriter(FS(UBound(FS)), mTa.EncodeIN)
        Fil(k).Write(PremiereLigne)
    End Sub

    Public Sub InitPages()
        Dim I As Integer
        ReDim mTPages(UBound(FS))

        For I = 0 To UBound(FS)
            mTPages(I) = New Selrazo.Data.MyTable
            mTPages(I).Fichier = Selrazo.Config.Fonctions.RenvoiFichier("TEMP._STAT" & I.ToString, ".selrazo", False)
        Next
    End Sub

    ''' <summary>
    ''' Closes each page table and deletes its file, then drops the arrays.
    ''' </summary>
    Private Sub CloseAndDeletePages()
        Dim I As Integer

        For I = mTPages.Length - 1 To 0 Step -1
            mTPages(I).CloseTable()
            mTPages(I).EffaceFichier()
        Next

        'On dépointe le grand tableau
        mTPages = Nothing
        FS = Nothing
        Fil = Nothing
    End Sub


    ''' <summary>
    ''' Maps a 1-based row number to a page file index and a 1-based row within it, assuming
    ''' NbObsPage rows per page and 4 pages per file. With NbObsPage = 100, a file holds 400 rows:
    ''' row 400 is file 0 row 400, and row 401 is file 1 row 1.
    ''' </summary>
    Private Sub GetTableLigne(ByVal i As Integer, ByRef ITable As Integer, ByRef ILigne As Integer)
        Dim Struc As Integer

        Struc = 4 * mTa.NbObsPage
        ITable = CInt(Math.Floor((i - 1) / Struc))
        ILigne = i - ITable * Struc
    End Sub

    ''' <summary>
    ''' Compile receives the script text built in SetProcOptions; CopieFicSansDecomp receives the
    ''' source table, the target table and the columns to keep.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal NumPanel As Short, ByVal Texte As String)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
End Class
