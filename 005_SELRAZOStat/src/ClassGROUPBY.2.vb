' Computes grouped summary statistics over a table and writes one output row per group.
' SetProcOptions checks the procedure options, builds a reduced working table TEMP._Stat and calls
' Execute. The working table is filtered by a generated script when WHERE is given, and copied
' otherwise. Execute assigns each input row to a group by its class key and splits the working
' table into page files of four pages each. CalculeFonc then reads every group's rows back through
' those files and appends one result row to the output table. Gcl, the column index arrays and the
' shared output row Vars are filled by Execute and read by CalculeFonc, so Table, VariablesSTAT
' and VariablesClasses must be set before Execute runs.
Imports SELRAZO.Graph
Imports SELRAZO.Parseur
Imports SELRAZO.Data
Imports SELRAZO.Data.Database.Index
Imports SELRAZO.Config
Imports SELRAZO.Utilities
Imports SELRAZO.Stat.Fonctions

Imports System.IO

Public Class ClassGROUPBY
    'Gestion des classes ====================
    Public Class MyLignes
        Inherits CollectionBase

        Default ReadOnly Property Item(ByVal Index As Integer) As Integer
            Get
                Return CInt(List(Index))
            End Get
        End Property
        Public Sub Add(ByVal Index As Integer)
            List.Add(Index)
        End Sub
    End Class
    ''' <summary>
    ''' Keeps the per-group row lists in Fcl, keyed by the integer that MyCl.Add returns for a class
    ''' key; Count is the number of groups that Execute walks from index 0.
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
            Return Fcl.Count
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
    Public Class MyFSs
        Inherits DictionaryBase
        ''' <summary>
        ''' Returns Nothing instead of raising when no group has this key.
        ''' </summary>
        Default ReadOnly Property Item(ByVal Index As Integer) As MyFS
            Get
                If Dictionary.Contains(Index) Then
                    Return CType(Dictionary(Index), MyFS)
                End If
                Return Nothing
            End Get
        End Property
        ''' <summary>
        ''' The getter returns Nothing for an absent key, while the setter expects the key to be
        ''' present already.
        ''' </summary>
        Public Property ChStock(ByVal Index As Integer) As String
            Get
                If Dictionary.Contains(Index) Then
                    Return CType(Dictionary(Index), MyFS).ChStock
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)
                CType(Dictionary(Index), MyFS).ChStock = value
            End Set
        End Property
        ''' <summary>
        ''' Adding a key that already exists is ignored, so rows already attached to that group are
        ''' kept.
        ''' </summary>
        Public Sub Add(ByVal Index As Integer)
            If Not Dictionary.Contains(Index) Then
                Dim M As New MyFS
                Dictionary.Add(Index, M)
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Typed list of doubles used by CalculeFonc for its per-statistic accumulators.
    ''' </summary>
    Public Class MyDoubleArray
        Inherits ArrayList

        Default Public Property Item(ByVal Index As Integer) As Double
            Get
                Return CType(MyBase.Item(Index), Double)
            End Get
            Set(ByVal Value As Double)
                MyBase.Item(Index) = Value
            End Set
        End Property
        Public Overloads Sub Add(ByVal RowID As Double)
            MyBase.Add(RowID)
        End Sub
        Public Overloads Sub Insert(ByVal Index As Integer, ByVal RowID As Double)
            MyBase.Insert(Index, RowID)
        End Sub
    End Class

    Private Gcl As New GereClasses
    Private mFicOut As String
    ''' <summary>
    ''' FS(k) and Fil(k) are the stream and writer for page file TEMP._STAT&lt;k&gt; built by
    ''' ExploseFichier; mTPages(k) reopens the same file for reading.
    ''' </summary>
    Private FS() As System.IO.FileStream
    Private Fil() As BinaryWriter
    Private mTPages() As MyTable
    ''' <summary>
    ''' Number of source pages copied into each page file; GetTableLigne uses the same value to
    ''' locate a row, so both depend on it together.
    ''' </summary>
    Const NBPagesParFichier As Integer = 4
    ''' <summary>
    ''' Output row shared by all groups, with class columns first and then one double column per
    ''' statistic; each CalculeFonc call overwrites its values before writing it.
    ''' </summary>
    Private Vars As New MyVariables
    Private TableSortie As MyTable

    Private IsClassVar As Boolean = False
    Private IsVarNum As Boolean = False
    'Tableau Variables pour calculs statistiques =====================
    Private ListeFonctions As New MyStringArray
    ''' <summary>
    ''' ListeFonctions(i) and ListeVariableStat(i) describe the same statistic; an empty variable
    ''' name stands for *.
    ''' </summary>
    Private ListeVariableStat As New MyStringArray
    ''' <summary>
    ''' Working-table column index for each statistic, in the same order, filled by Execute.
    ''' </summary>
    Private IndiceVariableSTAT As New MyRowIDArray
    ''' <summary>
    ''' Positions in Vars of the statistic columns and of the class columns.
    ''' </summary>
    Private IndiceVariableSTATOut As New MyRowIDArray
    Private IndiceVariableCLASSEOut As New MyRowIDArray
    'Tableau Variables pour clases =====================
    Private ListeVariableClasse As New MyStringArray
    ''' <summary>
    ''' Requested output name of each statistic; Execute replaces each entry with the name actually
    ''' given to the column.
    ''' </summary>
    Private ListeVariableSTATOut As New MyStringArray
    Private IndiceVariableCLASSE As New MyRowIDArray
    ' Fonctions disponibles
    Private ListeFoncDispo As MyStringArray
    Private mTa As New MyTable

    ''' <summary>
    ''' Allowed function names, in upper case because the option text is upper-cased before it is
    ''' matched against them.
    ''' </summary>
    Public Sub New()
        Dim Fonctions As String = "COUNT,SUM,MEAN,MAX,MIN,VAR,STD,MISSING,SKEWNESS,KURTOSIS"
        ListeFoncDispo = GetArrayValues(Fonctions, ",")
    End Sub

#Region "Propriétés =================================================================="
    ''' <summary>
    ''' The setter resolves the name to a file path; Execute reads this table and deletes its file
    ''' at the end.
    ''' </summary>
    Public Property Table() As String
        Get
            Return mTa.Fichier
        End Get
        Set(ByVal value As String)
            mTa.Fichier = RenvoiFichier(value)
        End Set
    End Property

    ''' <summary>
    ''' When left empty, Execute writes to TEMP._ResStat instead.
    ''' </summary>
    Public Property TableDeSortie() As String
        Get
            Return mFicOut
        End Get
        Set(ByVal value As String)
            mFicOut = RenvoiFichier(value)
            mNbrempli = 0
        End Set
    End Property

    ''' <summary>
    ''' Parses a comma list of FUNC(VAR) [AS NAME] items: "MEAN(AGE) AS M_AGE" gives function MEAN,
    ''' variable AGE and output name M_AGE, and without AS the whole item becomes the output name.
    ''' The three lists are cleared first so they stay aligned by position.
    ''' </summary>
    Public WriteOnly Property VariablesSTAT() As String
        Set(ByVal value As String)
            ' This local list shadows the field with the same name; the field is reached through
            ' Me.
            Dim ListeFonctions As MyStringArray = GetArrayValues(value.ToUpper.Trim, ",")
            Me.ListeFonctions.Clear()
            Me.ListeVariableStat.Clear()
            Me.ListeVariableSTATOut.Clear()
            For i = 0 To ListeFonctions.Count - 1
                Dim Fonc As MyStringArray = GetArrayValues(ListeFonctions(i), " AS ")
                If Fonc.Count > 1 Then
                    ListeVariableSTATOut.Add(Fonc(1))
                Else
                    ListeVariableSTATOut.Add(Fonc(0))
                End If
                Dim VarM As String = GetStringDansParentheses(Fonc(0).Trim, 1)
                VarM = VarM.Trim
                ' Empty parentheses are rejected, while * is accepted and stored as an empty name,
                ' which CalculeFonc treats as a plain row count.
                If VarM = "" Then
                    Throw New InvalidCastException("ERREUR:" & vbTab & "La liste des fonctions statistiques comportent des erreurs : " & ListeFonctions(i))
                End If
                If VarM = "*" Then VarM = ""

                ' The function name is the text before the first parenthesis.
                Dim Fonction As String = Fonc(0).Substring(0, Fonc(0).IndexOf("(")).ToUpper.Trim
                If ListeFoncDispo.Contains(Fonction) Then
                    Me.ListeFonctions.Add(Fonction)
                    Me.ListeVariableStat.Add(VarM)
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & Fonction & " n'est pas une fonction statistique reconnue.")
                End If
            Next

        End Set
    End Property

    ''' <summary>
    ''' The class list is upper-cased the same way as the statistic list.
    ''' </summary>
    Public WriteOnly Property VariablesClasses() As String
        Set(ByVal value As String)
            ListeVariableClasse = GetArrayValues(value.ToUpper.Trim, ",")
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns without doing anything when TABLE is missing or when neither STATS nor CLASS is
    ''' given. A table with zero rows is reported as not existing. Class and statistic variables are
    ''' checked before any file is written, and IsVarInTab returns the unknown names in Nom.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        If Not P.Item("TABLE").IsInit Then Exit Sub
        If Not (P.Item("STATS").IsInit Or P.Item("CLASS").IsInit) Then
            Exit Sub
        End If
        Dim t As New MyTable
        'on verifie si la table existe
        t.Fichier = RenvoiFichier(P.Item("TABLE").Texte)
        If t.N = 0 Then
            Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & P.Item("TABLE").Texte & " n'existe pas")
        End If

        IsClassVar = P.Item("CLASS").IsInit
        If IsClassVar Then
            Dim Nom As String = Nothing
            t.IsVarInTab(P.Item("CLASS").Texte, Nom)
            If Nom <> "" Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables " & Nom & " n'appartiennent pas à la table " & P.Item("TABLE").Texte)
            End If
        End If
        ' The class list is replaced only when CLASS is given.
        If P.Item("CLASS").IsInit Then VariablesClasses = P.Item("CLASS").Texte
        IsVarNum = P.Item("STATS").IsInit
        If IsVarNum Then
            ' An empty STATS text leaves the statistic lists as they were.
            If P.Item("STATS").Texte <> "" Then
                VariablesSTAT = P.Item("STATS").Texte

                Dim Nom As String = Nothing
                t.IsVarInTab(GetStringVarStatUsed, Nom)
                If Nom <> "" Then
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables " & Nom & " n'appartiennent pas à la table " & P.Item("TABLE").Texte)
                End If
            End If
        End If

        Dim T2 As Date = Now
        RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc GROUPBY, " & T2.ToLongDateString & " " & T2.ToLongTimeString)
        RaiseEvent InfoLog("")

        ' With WHERE, a generated script builds TEMP._Stat from the filtered rows, keeping only
        ' the class and statistic columns, and hands it to the Compile event handler. Execute
        ' reads that table right after the event returns.
        If P.Item("WHERE").IsInit Then
            Dim Code As String
            Code = "Tab temp._Stat;Ouvre " & P.Item("TABLE").Texte
            Code &= "; Keep " & P.Item("CLASS").Texte.Replace(",", " ") & " " & GetStringVarStatUsed()
            Code &= "; Where " & P.Item("WHERE").Texte
            Code &= "; Fintab ;"
            RaiseEvent Compile(Code, True, True)
        Else
            Dim Keepvars As String = ""
            If IsClassVar Then Keepvars &= P.Item("CLASS").Texte.Replace(",", " ")
            If IsVarNum Then Keepvars &= " " & GetStringVarStatUsed()
            ' With no columns to keep, the whole table file is copied as is; otherwise
            ' CopieFicSansDecomp keeps only the named columns.
            If Keepvars.Trim = "" Then
                File.Copy(RenvoiFichier(P.Item("TABLE").Texte), RenvoiFichier("temp._Stat"), True)
                File.Copy(RenvoiFichier("temp._Stat"), RenvoiFichier("temp._Stat2"), True)
            Else
                RaiseEvent CopieFicSansDecomp(P.Item("TABLE").Texte, "temp._Stat", Keepvars)
                File.Copy(RenvoiFichier("temp._Stat"), RenvoiFichier("temp._Stat2"), True)
            End If
        End If

        ' Execute deletes this working file once the results are written.
        Table = "TEMP._Stat"
        If P.Item("TABOUT").IsInit Then
            TableDeSortie = P.Item("TABOUT").Texte
        End If
        Execute()

        'Afichage des resultats dans la log'
        Dim Tab As New MyTable
        ' The output table is reopened only to report its row and column counts in the log.
        If P.Item("TABOUT").IsInit Then
            Tab.Fichier = RenvoiFichier(P.Item("TABOUT").GetString(""))
            RaiseEvent InfoLog("" & vbTab & vbTab & "CREATION DE LA TABLE : " & P.Item("TABOUT").GetString(""))
            RaiseEvent InfoLog("" & vbTab & vbTab & "NB OBS : " & Format(Tab.N, "# ##0") & "   ; NB VAR : " & Tab.P)
        Else
            Tab.Fichier = RenvoiFichier("TEMP._ResStat")
            RaiseEvent InfoLog("" & vbTab & vbTab & "CREATION DE LA TABLE : " & "TEMP._ResStat")
            RaiseEvent InfoLog("" & vbTab & vbTab & "NB OBS : " & Format(Tab.N, "# ##0") & "   ; NB VAR : " & Tab.P)
        End If

        RaiseEvent InfoLog("")
        Dim T3 As TimeSpan = Date.Now.Subtract(T2)
        RaiseEvent InfoLog("NOTE: Fin de la procédure GROUPBY, le traitement a pris : " & FormatIntervalTemps(T3))

        ' Without TABOUT, the results are shown by compiling an AFFICHE procedure on
        ' TEMP._ResStat.
        If Not P.Item("TABOUT").IsInit Then
            Dim Code As String
            Code = "Proc AFFICHE ; Table TEMP._ResStat ; Finproc ;"
            RaiseEvent Compile(Code, True, True)
        End If
    End Sub

    Public Event AffichePanel(ByVal NumPanel As Short, ByVal Texte As String)
    Public Event InfoLog(ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    ''' <summary>
    ''' Joins the non-empty statistic variables with spaces, in list order. For example, MEAN(AGE),
    ''' COUNT(*), MAX(AGE) gives "AGE AGE", so a variable used twice appears twice.
    ''' </summary>
    Private Function GetStringVarStatUsed() As String
        Dim Var As String = ""
        For i As Integer = 0 To ListeVariableStat.Count - 1
            If ListeVariableStat(i) <> "" Then
                Var &= ListeVariableStat(i) & " "
            End If
        Next
        Return Var.Trim
    End Function

    Private mNbrempli As Integer

    Public Sub Execute()
        Dim IndClasse As Integer
        Dim ClassePrec As New System.Text.StringBuilder
        Dim IndClassePrec As Integer

        ' Group 0 is created up front. Rows go there when there is no class list, and also when
        ' the first row's key equals the empty starting key, because IndClassePrec is still 0
        ' then.
        Gcl.Add(0)

        If ListeVariableStat.Count > 0 Then
            Dim ValChampsStat() As String = New String(ListeVariableStat.Count - 1) {}
            Dim IndVarNum As Integer
            For i = 0 To ListeVariableStat.Count - 1
                IndVarNum = mTa.mVariables.IndiceVariable(ListeVariableStat(i))
                ' An empty name from * is accepted even when no column matches it; CalculeFonc
                ' only counts rows for entries whose stored index is -1.
                If IndVarNum > -1 Or ListeVariableStat(i) = "" Then
                    IndiceVariableSTAT.Add(IndVarNum)
                Else
                    Throw New InvalidCastException("ERREUR :" & vbTab & "La variable " & ListeVariableStat(i).ToUpper & " n'existe pas.")
                End If
            Next
        End If

        If IsClassVar Then

            For i = 0 To ListeVariableClasse.Count - 1
                Dim IndVarClasse As Integer
                IndVarClasse = mTa.mVariables.IndiceVariable(ListeVariableClasse(i))
                If IndVarClasse > -1 Then
                    IndiceVariableCLASSE.Add(IndVarClasse)
                Else
                    Throw New InvalidCastException("ERREUR :" & vbTab & "La variable " & ListeVariableClasse(i).ToUpper & " n'existe pas.")
                End If
            Next

            Dim ValChampsClasse() As String = New String(IndiceVariableCLASSE.Count - 1) {}

            'Calcul des classes=============================================================
            Dim Classe As String
            Dim ValeursTriees As String = ""

            ' Rows are read in file order, and each key is compared only with the previous row's
            ' key. Consecutive rows with the same key reuse the previous group index without
            ' calling MyCl.Add. For example, keys A, A, B call MyCl.Add twice, putting rows 1-2 in
            ' A's group and row 3 in B's.
            For i = 1 To mTa.N
                ValChampsClasse = mTa.RecupLigneTexte(i)
                Classe = ""

                For j = 0 To ListeVariableClasse.Count - 1
                    ' The key joins class values with § between them, so values M and 30 give
                    ' "M§30" once the trailing separator is removed.
                    Classe = Classe & ValChampsClasse(IndiceVariableCLASSE(j)) & "§"
                Next
                Classe = Classe.Remove(Classe.Length - 1, 1)
                If Classe <> ValeursTriees Then
                    IndClasse = Gcl.MyCl.Add(Classe)
                    Gcl.Fcl.Add(IndClasse)
                    IndClassePrec = IndClasse
                    ValeursTriees = Classe
                Else
                    IndClasse = IndClassePrec
                End If

                Gcl.Fcl(IndClasse).AddLigne(i)
            Next
        Else
            'On ajoute toutes les lignes dans la classe 0 car pas de BY
            For i = 1 To mTa.N
                Gcl.Fcl(0).AddLigne(i)
            Next

        End If

        ' File.Delete does not raise when the file is absent, so a first run also works.
        If mFicOut = "" Then
            mFicOut = RenvoiFichier("TEMP._ResStat")
        End If
        File.Delete(mFicOut)
        Vars = New MyVariables

        'Table de sortie
        Dim VTA As MyVariables = mTa.VariablesAttributs
        ' Class columns are cloned from the input's attributes so they keep their type and label.
        ' Statistic columns are doubles named through GetValideVarName, with the requested text as
        ' their label.
        For i = 0 To ListeVariableClasse.Count - 1
            Dim VarC As MyVariable = CType(VTA.Variable(ListeVariableClasse(i)).Clone, MyVariable)
            Vars.Add(VarC)
            IndiceVariableCLASSEOut.Add(Vars.Count - 1)
        Next
        For i = 0 To ListeVariableSTATOut.Count - 1
            Dim VarS As New MyVariable
            VarS.Nom = Vars.GetValideVarName(ListeVariableSTATOut(i))
            VarS.mType = MyVariable.TypeDeVariable.tDouble
            VarS.Label = ListeVariableSTATOut(i)
            Vars.Add(VarS)
            ListeVariableSTATOut(i) = VarS.Nom
            IndiceVariableSTATOut.Add(Vars.Count - 1)
        Next

        TableSortie = New MyTable

        TableSortie.NouveauFichier = mFicOut

        ' The output uses the same text encoding as the input table.
        TableSortie.EncodeOUT = mTa.EncodeIN

        ' The page files must exist before CalculeFonc runs, since it reads rows only through
        ' mTPages.
        ExploseFichier()

        ' Writes one output row per group index, from 0 to Count - 1.
        For i = 0 To Gcl.Count - 1
            CalculeFonc(i)
        Next

        ' Page files are removed first, then the output is finished and the working table is
        ' closed and deleted.
        CloseAndDeletePages()

        TableSortie.RempliFin()
        TableSortie.CloseTable()
        mTa.CloseTable()
        File.Delete(mTa.Fichier)
    End Sub

    ' CALCUL FONDAMENTAL ========================================================================================
    Private Sub CalculeFonc(ByVal Index As Integer)
        ' VARIABLE QUI SONT UTILISEES POUR LES CALCULS
        Dim SommeN As New MyDoubleArray 'SUM()
        ' Accumulators indexed like ListeVariableStat. SommeN holds the running sum, or the
        ' running max or min; SommeNum holds the sum of squares. Somme3 and Somme4 hold the sums
        ' of cubes and fourth powers. NbLignes counts non-missing values (every row for *), and
        ' NbLignesStat counts missing ones.
        Dim SommeNum As New MyDoubleArray
        Dim NbLignes As New MyRowIDArray  'COUNT()
        Dim NbLignesStat As New MyRowIDArray 'MISSING()
        Dim Somme3 As New MyDoubleArray 'SKEWNESS()
        Dim Somme4 As New MyDoubleArray 'KURTOSIS()
        Dim Moyenne As New MyDoubleArray 'MEAN
        Dim STD As New MyDoubleArray 'STD

        'Initialisation des fonctions
        For i = 0 To ListeVariableSTATOut.Count - 1
            ' All accumulators start at 0, and a new set is built for each group.
            Somme3.Add(0)
            Somme4.Add(0)
            SommeN.Add(0)
            NbLignes.Add(0)
            NbLignesStat.Add(0)
            SommeNum.Add(0)
            Moyenne.Add(0)
            STD.Add(0)
        Next

        ' Each row number of the group is mapped to a page file and a row inside it. Page files
        ' carry the working table's header, so the working table's column indices apply to them.
        Dim Ch As MyFS = Gcl.Fcl(Index)
        Dim Vs() As String
        Dim IndexTable, Indexligne As Integer

        For i = 0 To Ch.Lignes.Count - 1
            Dim Lig As Integer = Ch.Lignes(i)
            GetTableLigne(Lig, IndexTable, Indexligne)
            Vs = mTPages(IndexTable).RecupLigneTexte(Indexligne)

            For v = 0 To ListeVariableStat.Count - 1
                If IndiceVariableSTAT(v) = -1 Then
                    ' CE CAS : La variable donnée est vide (*), donc on incrémente seulement le compteur de lignes
                    NbLignes(v) += 1
                Else
                    ' A field holding a single comma counts as missing; any other text is
                    ' converted with CType, which raises on text that is not numeric.
                    If Vs(IndiceVariableSTAT(v)) <> "," Then
                        Dim val As Double
                        val = CType(Vs(IndiceVariableSTAT(v)), Double)
                        Select Case ListeFonctions(v).ToUpper
                            Case "SUM", "MEAN", "VAR", "STD"
                                'Dans le cas du SUM ou MEAN ou STD ou VAR on calcule cela
                                ' SOMME X et X CARRE
                                SommeN(v) += val
                                SommeNum(v) += Math.Pow(val, 2)
                            Case "MAX"
                                ' The first non-missing value seeds the extreme while NbLignes is
                                ' still 0; without this, the starting 0 would win for an
                                ' all-negative MAX or an all-positive MIN.
                                If NbLignes(v) = 0 Then
                                    SommeN(v) = val
                                Else
                                    If SommeN(v) < val Then SommeN(v) = val
                                End If
                            Case "MIN"
                                If NbLignes(v) = 0 Then
                                    SommeN(v) = val
                                Else
                                    If SommeN(v) > val Then SommeN(v) = val
                                End If
                            Case "SKEWNESS"
                                'Le cube de X
                                Somme3(v) += Math.Pow(val, 3)
                                'X Normal
                                SommeN(v) += val
                                'X au Carré
                                SommeNum(v) += Math.Pow(val, 2)
                            Case "KURTOSIS"
                                'Le cube de X
                                Somme3(v) += Math.Pow(val, 3)
                                'X normal
                                SommeN(v) += val
                                'X puissance 4'
                                Somme4(v) += Math.Pow(val, 4)
                                ' X au carré
                                SommeNum(v) += Math.Pow(val, 2)
                        End Select
                        ' Only non-missing values are counted here, so this count is the divisor
                        ' used below.
                        NbLignes(v) += 1
                    Else
                        NbLignesStat(v) += 1
                    End If
                End If
            Next
        Next

        'Calculs statistiques
        For j = 0 To ListeVariableStat.Count - 1
            Select Case ListeFonctions(j).ToUpper
                Case "SUM", "MIN", "MAX"
                    Vars(IndiceVariableSTATOut(j)).Valeur = SommeN(j).ToString
                Case "MEAN"
                    ' With no non-missing value, NbLignes is 0 and the division yields NaN rather
                    ' than raising.
                    Moyenne(j) = SommeN(j) / NbLignes(j)
                    Vars(IndiceVariableSTATOut(j)).Valeur = Moyenne(j).ToString
                Case "VAR"
                    Moyenne(j) = SommeN(j) / NbLignes(j)
                    ' When the sum of squares is 0 (no non-missing value, or all zeros), the
                    ' output column gets the mean, which is then 0 or undefined.
                    If SommeNum(j) > 0 Then
                        ' Population variance: the sum of x^2 divided by n, minus mean^2. For
                        ' values 1, 2, 3 the sum of squares is 14 and the mean is 2, so the result
                        ' is 14/3 - 4, about 0.667; STD below takes its square root, about 0.816.
                        SommeNum(j) = ((1 / NbLignes(j)) * SommeNum(j)) - Math.Pow(Moyenne(j), 2)
                        Vars(IndiceVariableSTATOut(j)).Valeur = SommeNum(j).ToString
                    Else
                        Vars(IndiceVariableSTATOut(j)).Valeur = Moyenne(j).ToString
                    End If
                Case "STD"
                    Moyenne(j) = SommeN(j) / NbLignes(j)
                    If SommeNum(j) > 0 Then
                        SommeNum(j) = ((1 / NbLignes(j)) * SommeNum(j)) - Math.Pow(Moyenne(j), 2)
                        STD(j) = Math.Sqrt(SommeNum(j))
                        Vars(IndiceVariableSTATOut(j)).Valeur = STD(j).ToString
                    Else
                        Vars(IndiceVariableSTATOut(j)).Valeur = Moyenne(j).ToString
                    End If
                Case "SKEWNESS"
                    'Calcul de la moyenne'
                    Moyenne(j) = SommeN(j) / NbLignes(j)
                    'Calcul de skewness'
                    If SommeNum(j) > 0 Then
                        ' Third central moment, (sum x^3 - 3 mean sum x^2 + 2 n mean^3) / n, not
                        ' divided by the cubed standard deviation. For values 1, 2, 3 this is (36
                        ' - 84 + 48) / 3 = 0.
                        Somme3(j) = (1 / NbLignes(j)) * (Somme3(j) - 3 * Moyenne(j) * SommeNum(j) + 2 * NbLignes(j) * Math.Pow(Moyenne(j), 3))
                        Vars(IndiceVariableSTATOut(j)).Valeur = Somme3(j).ToString
                    Else
                        Vars(IndiceVariableSTATOut(j)).Valeur = Moyenne(j).ToString
                    End If
                Case "KURTOSIS"
                    'Calcul de la moyenne'
                    Moyenne(j) = SommeN(j) / NbLignes(j)
                    'On calcule le kurtosis'
                    If SommeNum(j) > 0 Then
                        ' Fourth central moment, sum x^4/n - 4 mean sum x^3/n + 6 mean^2 sum x^2/n
                        ' - 3 mean^4, not divided by the squared variance. For values 1, 2, 3 this
                        ' is 98/3 - 96 + 112 - 48, about 0.667, which matches (1 + 0 + 1) / 3.
                        Somme4(j) = ((1 / NbLignes(j)) * Somme4(j)) - ((4 / NbLignes(j)) * Moyenne(j) * Somme3(j)) + ((6 / NbLignes(j)) * Math.Pow(Moyenne(j), 2) * SommeNum(j)) - (3 * Math.Pow(Moyenne(j), 4))
                        Vars(IndiceVariableSTATOut(j)).Valeur = Somme4(j).ToString
                    Else
                        Vars(IndiceVariableSTATOut(j)).Valeur = Moyenne(j).ToString
                    End If
                ' COUNT reports non-missing values of the variable, or every row of the group for
                ' *.
                Case "COUNT"
                    Vars(IndiceVariableSTATOut(j)).Valeur = NbLignes(j).ToString
                Case "MISSING"
                    Vars(IndiceVariableSTATOut(j)).Valeur = NbLignesStat(j).ToString
            End Select
        Next

        'On range en premier les colonnes de classes puis celles des variables statistiques'
        For j = 0 To ListeVariableClasse.Count - 1
            ' Class values are taken from Vs, the last row read for this group; all rows of a
            ' group were given the same key.
            Vars(IndiceVariableCLASSEOut(j)).Valeur = Vs(IndiceVariableCLASSE(j))
        Next

        ' Appends the filled row; the next group overwrites the same Vars.
        TableSortie.RempliTab(Vars, True)
    End Sub

    ''' <summary>
    ''' Copies the working table's pages into files TEMP._STAT0, TEMP._STAT1 and so on, each
    ''' starting with the table's raw first line and holding up to NBPagesParFichier pages. For
    ''' example, with 10 pages file 0 gets pages 1-4, file 1 gets pages 5-8 and file 2 gets pages
    ''' 9-10.
    ''' </summary>
    Private Sub ExploseFichier()
        Dim NbPagesFic As Integer
        Dim i, k As Integer
        k = 0

        Dim PremiereLigne() As Byte = mTa.RecupPremiereLigneBrute
        i = 0
        NbPagesFic = 1
        InitFS(0, PremiereLigne)

        For k = 1 To mTa.NbPages
            Fil(i).Write(mTa.GetPage(k))
            ' sur le FS en cours on passe à la page suivante
            NbPagesFic = NbPagesFic + 1
            ' The counter passes the limit right after the fourth page of a file; the k < NbPages
            ' test avoids opening an empty file after the last page.
            If NbPagesFic > NBPagesParFichier And k < mTa.NbPages Then
                NbPagesFic = 1
                i = i + 1
                ' The last array slot is the file in use, because InitFS grows the arrays one slot
                ' at a time.
                Fil(Fil.Length - 1).Close()
                FS(FS.Length - 1).Close()
                InitFS(i, PremiereLigne)
            End If
        Next

        ' on vire le tampon et on close le fichier
        Fil(Fil.Length - 1).Close()
        FS(FS.Length - 1).Close()

        ' Reopens every page file as a readable table for CalculeFonc.
        InitPages()
    End Sub

    ''' <summary>
    ''' Grows FS and Fil to slot k and removes any leftover file so that CreateNew does not fail. It
    ''' then writes the header line so the page file reads with the working table's layout;
    ''' UBound(FS) equals k here.
    ''' </summary>
    Private Sub InitFS(ByVal k As Integer, ByVal PremiereLigne() As Byte)
        ReDim Preserve FS(k)
        ReDim Preserve Fil(k)
        Dim f As String = RenvoiFichier("TEMP._STAT" & k.ToString)
        File.Delete(f)
        FS(k) = New FileStream(f, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Fil(k) = New System.IO.BinaryWriter(FS(UBound(FS)), mTa.EncodeIN)
        Fil(k).Write(PremiereLigne)
    End Sub

    ''' <summary>
    ''' Creates one reader per page file, using the same index as FS.
    ''' </summary>
    Public Sub InitPages()
        ReDim mTPages(FS.Length - 1)
        For ii = 0 To FS.Length - 1
            mTPages(ii) = New MyTable
            mTPages(ii).Fichier = RenvoiFichier("TEMP._STAT" & ii.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Each page table is closed before its file is deleted, and the arrays are then released.
    ''' </summary>
    Private Sub CloseAndDeletePages()
        For i = mTPages.Length - 1 To 0 Step -1
            mTPages(i).CloseTable()
            mTPages(i).EffaceFichier()
        Next
        mTPages = Nothing
        FS = Nothing
        Fil = Nothing
    End Sub

    ''' <summary>
    ''' Maps a 1-based working-table row to its page file and its 1-based row there, with
    ''' NBPagesParFichier * NbObsPage rows per file. For example, with 100 rows per page a file
    ''' holds 400 rows, so row 400 is row 400 of file 0 and row 401 is row 1 of file 1.
    ''' </summary>
    Private Sub GetTableLigne(ByVal i As Integer, ByRef ITable As Integer, ByRef ILigne As Integer)
        Dim NObsParFichier As Integer = NBPagesParFichier * mTa.NbObsPage
        Dim b As Integer = CInt(Math.Floor((i - 1) / NObsParFichier))
        ITable = b
        ILigne = i - b * NObsParFichier
    End Sub

End Class
