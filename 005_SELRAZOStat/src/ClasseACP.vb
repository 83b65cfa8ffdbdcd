' Runs a principal component analysis as a script procedure. SetProcOptions checks the TABLE, IND
' and VAR options and extracts the analysed columns and the individuals' names into temporary
' tables. It then calls ACP, which fills shared result tables: covariance, correlation,
' eigenvalues, eigenvectors, individual and variable coordinates, Cos2, and optionally a
' clustering. GestionSORTIES and GestionGRAPHS read those tables, so they must run after ACP and
' before FermeACP closes them and the ACP_* temporary files are deleted. Outputs are copied out by
' raising Compile with small Tab scripts, and graphs are saved as .mmg files and raised through
' GraphProducted when display is asked.
Imports System.IO
Imports System.Drawing
Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions
Imports Selrazo.Data
Imports Selrazo.Data.Fonctions
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur
Imports Selrazo.Stat.Fonctions
Imports Selrazo.Graph
Imports Selrazo.Windows.Forms

Public Class ClasseACP
    Dim X As New MyTable     'variables continues
    Dim Indi As New MyTable  'variable d'indices (nom des individus
    Dim Y As New MyTable     'variables qualitatives (eventuelles)
    Dim CORR As New MyTable       'matrice des corrélations
    Dim Cov As New MyTable       'matrice de Covariance
    Dim Cos2 As New MyTable      'Cos2
    Dim ValP As New MyTable         'Valeurs propres
    Dim VectP As New MyTable     ' Vecteurs propres
    Dim CoordIndi As New MyTable     'Coordonnée des individus 
    Dim CoordVar As New MyTable      'Coorodonnée des variables
    ''' <summary>
    ''' Clustering result from Classification.Cluster_Table, filled only when IsClassif is set, and
    ''' read by the CLASSIF output and the dendrogram.
    ''' </summary>
    Dim ResClassif As New MyTable
    ''' <summary>
    ''' Set from the CLASSIF option; when true, ACP clusters the individuals and the dendrogram
    ''' graph is allowed.
    ''' </summary>
    Dim IsClassif As Boolean
    ''' <summary>
    ''' Linkage passed to Cluster_Table; Ward unless a CLASSIF argument picks another.
    ''' </summary>
    Dim TypeClassif As ClassifMethode = ClassifMethode.Ward
    ''' <summary>
    ''' Set from the NORMEE option; selects which branch of ACP runs.
    ''' </summary>
    Dim IsNormee As Boolean = False
    ''' <summary>
    ''' Receives log lines, each prefixed by NOTE: or ERREUR: and a tab, or empty for spacing.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)
    ''' <summary>
    ''' Raised with a Tab script for the host to compile and run; every call here passes True for
    ''' both flags.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' Raised when no WHERE filter is given, with the VAR or IND list as KeepVars, instead of
    ''' building the temporary tables through Compile.
    ''' </summary>
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event GraphProducted(ByVal GR As MyGraph)

    ''' <summary>
    ''' Forwards the AffichePanel event of every internal table to this class's own AffichePanel
    ''' event, so a listener only needs to subscribe here.
    ''' </summary>
    Public Sub New()
        IsClassif = False
        AddHandler X.AffichePanel, AddressOf AffichePanels
        AddHandler Indi.AffichePanel, AddressOf AffichePanels
        AddHandler Y.AffichePanel, AddressOf AffichePanels
        AddHandler CORR.AffichePanel, AddressOf AffichePanels
        AddHandler Cov.AffichePanel, AddressOf AffichePanels
        AddHandler Cos2.AffichePanel, AddressOf AffichePanels
        AddHandler ValP.AffichePanel, AddressOf AffichePanels
        AddHandler VectP.AffichePanel, AddressOf AffichePanels
        AddHandler CoordIndi.AffichePanel, AddressOf AffichePanels
        AddHandler CoordVar.AffichePanel, AddressOf AffichePanels
        AddHandler ResClassif.AffichePanel, AddressOf AffichePanels
    End Sub

    ''' <summary>
    ''' Binds X and Indi to the temporary tables built by SetProcOptions; ACP calls it first, so
    ''' those tables must already exist.
    ''' </summary>
    Private Sub Init()
        X.Fichier = RenvoiFichier("TEMP.ACP_X")
        Indi.Fichier = RenvoiFichier("TEMP.ACP_Individus")
    End Sub

    ''' <summary>
    ''' Entry point of the procedure. It throws InvalidCastException with an ERREUR message when the
    ''' table is missing, IND or VAR is absent, or a named variable is unknown. Otherwise it runs
    ''' the analysis, outputs and graphs, and logs the start time and the elapsed time. Without a
    ''' TABLE option it only logs a syntax error.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim Op As MyOption

        Dim TT As New MyTable
        Dim h As Date
        Dim i As Integer
        Dim LigneExec As String

        Dim Lst1 As String

        If P.OptionExistAndInit("TABLE") Then
            TT.Fichier = RenvoiFichier(P("TABLE", 1).GetString(""))
            ' N = 0 is treated as a missing table, so an existing but empty table is rejected the
            ' same way.
            If TT.N = 0 Then Throw New InvalidCastException("ERREUR:" & ControlChars.Tab & "La table " & P("TABLE", 1).GetString("") & " n'existe pas")
            If P.OptionExistAndInit("IND") = False Then
                Throw New InvalidCastException("ERREUR:" & ControlChars.Tab & "L'option IND est requise pour la Proc ACP")
            End If
            If P.OptionExistAndInit("VAR") = True Then
                ' _ALL_ replaces VAR with every column except the index column. Example: for
                ' columns NOM, A, B and an empty IND, IND becomes NOM and VAR becomes "A B "; with
                ' IND set to B, VAR becomes "NOM A ".
                If P("VAR", 1).GetString("").ToUpper = "_ALL_" Then
                    P("VAR", 1).Texte = ""
                    If P("IND", 1).GetString("") = "" Then
                        For i = 2 To TT.P
                            P("VAR", 1).Texte &= TT.NomVar(i) & " "
                        Next
                        P("IND", 1).Texte = TT.NomVar(1)
                    Else
                        For i = 1 To TT.P
                            If P("IND", 1).Texte.ToUpper <> TT.NomVar(i) Then
                                P("VAR", 1).Texte &= TT.NomVar(i) & " "
                            End If
                        Next
                    End If
                End If
            Else
                Throw New InvalidCastException("ERREUR:" & ControlChars.Tab & "L'option VAR est requise pour la Proc ACP")
            End If
            'Verification que les variables existent bien.
            TT.IsVarInTab(P("IND", 1).GetString("") & " " & P("VAR", 1).GetString(""), Lst1)
            If Lst1 <> "" Then Throw New InvalidCastException("ERREUR:" & ControlChars.Tab & "Les variables " & Lst1 & " n'appartiennent pas à la table " & P("TABLE", 1).Texte)

            'Effaces les eventuels reliquats d'executions précédentes.
            FermeACP()
            ' Dir with a relative pattern searches the current directory, hence the ChDir. Dir()
            ' without an argument returns the next match, and an empty string when none is left;
            ' that string equals Nothing in a VB string comparison.
            ChDir(Déclarations.RepTemp)
            Dim FicsTemp As String = Dir("ACP_*.*")
            Do While (FicsTemp <> Nothing)
                File.Delete(IO.Path.Combine(Déclarations.RepTemp, FicsTemp))
                FicsTemp = Dir()
            Loop
            h = Now()

            RaiseEvent InfoLog("NOTE:" & ControlChars.Tab & "Début de la Proc ACP, " & h.ToLongDateString & " " & h.ToLongTimeString)
            RaiseEvent InfoLog("")
            ' With WHERE, two scripts build temp.ACP_X from the VAR columns and temp.ACP_Individus
            ' from the IND column using the same filter. Row i of both tables therefore describes
            ' the same individual, which ACP relies on when it pairs names with coordinates.
            If P.OptionExistAndInit("WHERE") = True Then
                LigneExec = "Tab temp.ACP_X;Ouvre " & P("TABLE", 1).GetString("")
                LigneExec &= "; Keep " & P("VAR", 1).GetString("")
                LigneExec &= "; Where " & P("WHERE", 1).GetString("")
                LigneExec &= "; Fintab ;"
                RaiseEvent Compile(LigneExec, True, True)
                LigneExec = "Tab temp.ACP_Individus;Ouvre " & P("TABLE", 1).GetString("")
                LigneExec &= "; Keep " & P("IND", 1).GetString("")
                LigneExec &= "; Where " & P("WHERE", 1).GetString("")
                LigneExec &= "; Fintab ;"
                RaiseEvent Compile(LigneExec, True, True)
            Else
                ' Without a filter, both temporary tables are plain column copies of the source,
                ' so their rows stay aligned.
                RaiseEvent CopieFicSansDecomp(P("TABLE", 1).GetString(""), "temp.ACP_X", P("VAR", 1).GetString(""))
                RaiseEvent CopieFicSansDecomp(P("TABLE", 1).GetString(""), "temp.ACP_Individus", P("IND", 1).GetString(""))
            End If

            IsNormee = P.OptionExistAndInit("NORMEE")


            IsClassif = P.OptionExistAndInit("CLASSIF")
            If IsClassif = True Then
                ' The tests run in order and each argument found overwrites the previous choice,
                ' so WARD wins over all others; for example, CENTROID together with MAXIMUMLINKAGE
                ' gives Centroid.
                Op = P("CLASSIF", 1)
                If Op.Args("MINIMUMLINKAGE").IsInit = True Then TypeClassif = ClassifMethode.MinimumLinkage
                If Op.Args("MAXIMUMLINKAGE").IsInit = True Then TypeClassif = ClassifMethode.MaximumLinkage
                If Op.Args("AVERAGELINKAGE").IsInit = True Then TypeClassif = ClassifMethode.AverageLinkage
                If Op.Args("CENTROID").IsInit = True Then TypeClassif = ClassifMethode.Centroid
                If Op.Args("MEDIANLINKAGE").IsInit = True Then TypeClassif = ClassifMethode.MedianLinkage
                If Op.Args("WARD").IsInit = True Then TypeClassif = ClassifMethode.Ward
            End If
            ' A separate table object opened on the extracted file supplies the observation and
            ' variable counts for the log.
            Dim Tab As New MyTable
            Tab.Fichier = RenvoiFichier("Temp.ACP_X")
            RaiseEvent InfoLog("NOTE:" & ControlChars.Tab & "Variables de l'analyse:" & ControlChars.Tab & P("VAR", 1).GetString(""))
            RaiseEvent InfoLog("NOTE:" & ControlChars.Tab & "Nb OBS :" & ControlChars.Tab & Tab.N.ToString)
            RaiseEvent InfoLog("NOTE:" & ControlChars.Tab & "Nb VARS :" & ControlChars.Tab & Tab.P.ToString)
            ' ACP must run before the outputs and graphs, which read the result tables it fills.
            ACP()

            If P.OptionExistAndInit("SORTIES") = True Then
                GestionSORTIES(P("SORTIES", 1))
            End If

            If P.OptionExistAndInit("GRAPH") = True Then
                GestionGRAPHS(P)
            End If
            ' The outputs have already been copied under their own names, so the tables can be
            ' closed and the ACP_* temporaries deleted again.
            FermeACP()

            ChDir(Déclarations.RepTemp)
            FicsTemp = Dir("ACP_*.*")
            Do While (FicsTemp <> Nothing)
                Kill(IO.Path.Combine(Déclarations.RepTemp, FicsTemp))
                FicsTemp = Dir()
            Loop
            ' Elapsed time is measured from h, which was taken before the data extraction.
            Dim Span As TimeSpan = System.DateTime.Now.Subtract(h)
            RaiseEvent InfoLog("")
            RaiseEvent InfoLog("NOTE:" & ControlChars.Tab & "Fin de la procédure ACP, le traitement a pris : " & Fonctions.FonctionsStat.FormatIntervalTemps(Span))
        Else
            RaiseEvent InfoLog("ERREUR:" & ControlChars.Tab & "Vérifiez la synthaxe de la procédure ACP")
        End If
    End Sub

    ''' <summary>
    ''' Each SORTIES argument names an output table, and for each one present a Tab script copies
    ''' the matching temporary result under that name. The N &gt; 0 checks skip results that were
    ''' not produced, for example when ACP stopped on a singular matrix or no clustering was
    ''' requested.
    ''' </summary>
    Private Sub GestionSORTIES(ByVal Op As MyOption)
        Dim NewLigne As String
        If Op.Args("CLASSIF").IsInit = True Then
            If ResClassif.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("CLASSIF").GetString("") & " ;" & ControlChars.NewLine
                NewLigne &= "  Ouvre TEMP.Classif ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
        If Op.Args("COORDINDIV").IsInit = True Then
            If CoordIndi.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("COORDINDIV").GetString("") & " ;" & ControlChars.NewLine
                ' Individual coordinates are merged with TEMP.ACP_Individus so each row carries
                ' the individual's name, and _IN1 and _IN2 are dropped from the merged table.
                NewLigne &= "  FullMerge TEMP.ACP_Individus TEMP.ACP_CoordIndi ;" & ControlChars.NewLine
                NewLigne &= "  Drop _IN1 _IN2 ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
        If Op.Args("COS2").IsInit = True Then
            If Cos2.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("COS2").GetString("") & " ;" & ControlChars.NewLine
                NewLigne &= "  FullMerge TEMP.ACP_Individus TEMP.ACP_Cos2 ;" & ControlChars.NewLine
                NewLigne &= "  Drop _IN1 _IN2 ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
        If Op.Args("COORDVAR").IsInit = True Then
            If CoordVar.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("COORDVAR").GetString("") & " ;" & ControlChars.NewLine
                NewLigne &= "  Ouvre TEMP.ACP_CoordVar ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
        If Op.Args("VP").IsInit = True Then
            If ValP.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("VP").GetString("") & " ;" & ControlChars.NewLine
                NewLigne &= "  Ouvre TEMP.ACP_VP ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
        If Op.Args("VECTP").IsInit = True Then
            If VectP.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("VECTP").GetString("") & " ;" & ControlChars.NewLine
                NewLigne &= "  Ouvre TEMP.ACP_VectP ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
        If Op.Args("CORR").IsInit = True Then
            If CORR.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("CORR").GetString("") & " ;" & ControlChars.NewLine
                NewLigne &= "  Ouvre TEMP.ACP_CORR ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
        If Op.Args("COV").IsInit = True Then
            If Cov.N > 0 Then
                NewLigne = ""
                NewLigne &= "Tab " & Op.Args("COV").GetString("") & " ;" & ControlChars.NewLine
                NewLigne &= "  Ouvre TEMP.ACP_COV ;" & ControlChars.NewLine
                NewLigne &= "Fintab ;" & ControlChars.NewLine
                RaiseEvent Compile(NewLigne, True, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks the procedure's options in execution order and draws each initialised option whose
    ''' name starts with GRAPH, skipping GRAPHPARAMS, so several GRAPH lines each produce their own
    ''' graphs.
    ''' </summary>
    Private Sub GestionGRAPHS(ByVal P As MyProc)

        Dim Op As MyOption
        Dim i As Integer
        For i = 1 To P.GetNbLignesMultipleExecution()
            Op = P.GetItemByExecutionOrder(i)
            If (Op.Nom.StartsWith("GRAPH") And (Not Op.Nom.StartsWith("GRAPHPARAMS"))) AndAlso Op.IsInit Then
                GestionGRAPH(Op)
            End If
        Next

    End Sub

    ''' <summary>
    ''' AXE1 and AXE2 hold comma-separated axis numbers paired by position, and each pair gives one
    ''' plan. Example: AXE1 "1,3" with AXE2 "2,4" gives plans 1-2 and 3-4; with neither set, the
    ''' defaults give 1-2.
    ''' </summary>
    Private Sub GestionGRAPH(ByVal Op As MyOption)


        'cas Particulier PAIRES
        Dim ListeParam As String = Op.Args("AXE1").GetString("1")
        Dim Liste1() As String = ListeParam.Split(","c)
        ListeParam = Op.Args("AXE2").GetString("2")
        Dim Liste2() As String = ListeParam.Split(","c)

        Dim i, j, k As Integer
        For k = 0 To Liste1.Length - 1
            i = 1
            j = 1
            ' A pair is skipped when AXE2 has no entry at that position or either text is not an
            ' integer. Equal axes become consecutive ones: 2 and 2 give plan 2-3.
            If (Liste2.Length > k) AndAlso (Integer.TryParse(Liste1(k), i) And Integer.TryParse(Liste2(k), j)) Then
                If i = j Then
                    j = i + 1
                End If
                ' ISINDIV takes precedence over ISCORR within one option. SAVEAS replaces the
                ' default file name, and ISAFFICHE decides whether the graph is raised for
                ' display.
                If Op.Args("ISINDIV").IsInit Then
                    If Op.Args("SAVEAS").IsInit Then
                        VBGraphDesIndividus(i.ToString & "-" & j.ToString, Op.Args("SAVEAS").GetString(""), Op.Args("ISAFFICHE").IsInit)
                    Else
                        VBGraphDesIndividus(i.ToString & "-" & j.ToString, Op.Args("ISAFFICHE").IsInit)
                    End If
                ElseIf Op.Args("ISCORR").IsInit Then
                    If Op.Args("SAVEAS").IsInit Then
                        VBCercleDesCorrelations(i.ToString & "-" & j.ToString, Op.Args("SAVEAS").GetString(""), Op.Args("ISAFFICHE").IsInit)
                    Else
                        VBCercleDesCorrelations(i.ToString & "-" & j.ToString, Op.Args("ISAFFICHE").IsInit)
                    End If
                End If
            End If
        Next

        ' The dendrogram is drawn once per option, after the plans, and only when a clustering was
        ' computed.
        If Op.Args("ISDENDO").IsInit And IsClassif Then
            If Op.Args("SAVEAS").IsInit Then
                VBDendo(Op.Args("SAVEAS").GetString(""), Op.Args("ISAFFICHE").IsInit)
            Else
                VBDendo(Op.Args("ISAFFICHE").IsInit)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the result tables from X. Without NORMEE, the eigen decomposition runs on the
    ''' covar_Tab matrix; with NORMEE, it runs on the Corr_Tab matrix. Both branches still store
    ''' covariance and correlation. A, B, Us2 and U are reused scratch matrices, so each result is
    ''' saved to its table before its matrix is overwritten.
    ''' </summary>
    Public Sub ACP()
        Dim Sing As Integer
        Dim NormeOK As Boolean = True  ' est-ce que les variables sont normées
        Dim i As Integer
        Dim Indis() As String
        Dim A, B, Us2, U As ClasseMatrice
        Dim Tabi As New MyTable
        A = New ClasseMatrice
        B = New ClasseMatrice
        Us2 = New ClasseMatrice
        U = New ClasseMatrice
        ' Init must come first so that X and Indi point at the extracted temporary tables.
        Init()
        Select Case IsNormee
            Case False
                Put_TableDansMat(X, U)
                Centre(U, A)
                covar_Tab(A, B)
                Put_MatDansTable(B, Cov, "temp.ACP_COV", "0.000", "COV", "N")
                ' Val_Vect_Propre returns eigenvalues in A and eigenvectors in Us2. Sing = 1 is
                ' reported as a matrix that is not of full rank, and the method exits before any
                ' coordinate, Cos2 or clustering is computed.
                Val_Vect_Propre(B, A, Us2, Sing)
                If Sing = 1 Then
                    RaiseEvent InfoLog("ERREUR:" & ControlChars.Tab & "La matrice n'est pas de plein rang, une variable est")
                    RaiseEvent InfoLog("ERREUR:" & ControlChars.Tab & "probablement combinaison linéaire d'autres variables")
                    RaiseEvent InfoLog("ERREUR:" & ControlChars.Tab & "Le traitement est interrompu !")
                    Exit Sub
                End If
                Put_MatDansTable(A, ValP, "temp.ACP_VP", "0.000", "VP", "N")
                Put_MatDansTable(Us2, VectP, "temp.ACP_VectP", "0.000", "AXE", "N")
                ' A now holds the eigenvalues, so Centre rebuilds it from U before it is
                ' multiplied by the eigenvectors to give the individual coordinates.
                Centre(U, A)
                Prod_Tab(A, Us2, B)
                Put_MatDansTable(B, CoordIndi, "temp.ACP_CoordIndi", "0.000", "AXE", "N")
                ' Corr_Tab works from the raw data U, the same input as in the normed branch.
                Corr_Tab(U, A)
                Put_MatDansTable(A, CORR, "temp.ACP_CORR", "0.000", "CORR", "N")


            Case True '0 = faux, 1 = vrai
                Put_TableDansMat(X, U)
                Corr_Tab(U, B)
                Put_MatDansTable(B, CORR, "TEMP.ACP_CORR", "0.000", "CORR", "N")
                Sing = 0
                Val_Vect_Propre(B, A, Us2, Sing)
                If Sing = 1 Then
                    RaiseEvent InfoLog("ERREUR:" & ControlChars.Tab & "La matrice n'est pas de plein rang, une variable est")
                    RaiseEvent InfoLog("ERREUR:" & ControlChars.Tab & "probablement combinaison linéaire d'autres variables")
                    RaiseEvent InfoLog("ERREUR:" & ControlChars.Tab & "Le traitement est interrompu !")
                    Exit Sub
                End If
                Put_MatDansTable(A, ValP, "temp.ACP_VP", "0.000", "VP", "N")
                Put_MatDansTable(Us2, VectP, "temp.ACP_VectP", "0.000", "AXE", "N")
                ' In the normed branch, the individuals are projected from C_R_Tab's result rather
                ' than from Centre's.
                C_R_Tab(U, A)
                Prod_Tab(A, Us2, B)
                'B = C * Us2 : cette fonction gagne 1 sec/10000 valeurs !
                Put_MatDansTable(B, CoordIndi, "temp.ACP_CoordIndi", "0.000", "AXE", "N")
                Centre(U, A)
                covar_Tab(A, B)
                Put_MatDansTable(B, Cov, "temp.ACP_COV", "0.000", "COV", "N")
        End Select
        ' Cos2Coord and VarCoord read CoordIndi, VectP and ValP, so they must follow whichever
        ' branch ran.
        Cos2Coord()
        VarCoord()
        ' Indis is indexed from 1 like the table rows, and slot 0 stays empty. Row i of Indi,
        ' fetched with i formatted as text, labels individual i for the clustering.
        ReDim Indis(X.N)
        For i = 1 To X.N
            Indis(i) = Indi.Cell(Format(i, ""), 1)
        Next

        If IsClassif = True Then
            Classification.Cluster_Table(CoordIndi, ResClassif, Indis, TypeClassif)
        End If
        ' EcraseMat releases the scratch matrices once every result is stored.
        A.EcraseMat()
        B.EcraseMat()
        Us2.EcraseMat()
        U.EcraseMat()
        Indis = Nothing
    End Sub

    ''' <summary>
    ''' Closes all data and result tables; SetProcOptions calls it both before removing leftover
    ''' files and after the outputs are written.
    ''' </summary>
    Public Sub FermeACP()

        X.CloseTable()
        Indi.CloseTable()
        Y.CloseTable()
        CORR.CloseTable()
        Cov.CloseTable()
        Cos2.CloseTable()
        ValP.CloseTable()
        VectP.CloseTable()
        CoordIndi.CloseTable()
        CoordVar.CloseTable()
        ResClassif.CloseTable()
    End Sub

    ''' <summary>
    ''' For each individual, writes each axis's share of the sum of its squared coordinates, so a
    ''' row sums to 1. Example: coordinates 3 and 4 give CosT = 25 and Cos2 values 0.36 and 0.64.
    ''' </summary>
    Private Sub Cos2Coord()
        Dim i, j As Integer
        Dim CosT As Double
        Dim TabX As New ClasseMatrice

        Cos2.NouveauFichier = RenvoiFichier("temp.ACP_Cos2")
        ' The Cos2 table gets one column per CoordIndi column. VAR holds the row being written
        ' until RempliTab stores it, and RempliFin completes the table.
        InitTabRes(Cos2, CoordIndi.P)
        Dim VAR As MyVariables = Cos2.VariablesAttributs()
        Put_TableDansMat(CoordIndi, TabX)
        For i = 1 To X.N
            CosT = 0.0
            For j = 1 To X.P
                CosT += TabX.T(i, j) ^ 2.0
            Next
            For j = 1 To X.P
                VAR(j - 1).Valeur = TabX.T(i, j) ^ 2.0 / CosT
            Next
            Cos2.RempliTab(VAR, True)
        Next
        Cos2.RempliFin()
        TabX.EcraseMat()
    End Sub

    ''' <summary>
    ''' Gives variable coordinates by scaling column y1 of the eigenvector table by the square root
    ''' of the y1-th eigenvalue. Example: an entry of 0.5 with eigenvalue 4 gives 1.0. Math.Abs
    ''' keeps the square root defined if an eigenvalue comes out slightly negative.
    ''' </summary>
    Private Sub VarCoord()
        Dim x1, y1 As Long
        Dim TabVect, Tabval As New ClasseMatrice

        CoordVar.NouveauFichier = RenvoiFichier("TEMP.ACP_CoordVar")
        InitTabRes(CoordVar, VectP.P)
        Put_TableDansMat(VectP, TabVect)
        Put_TableDansMat(ValP, Tabval)

        Dim VAR As MyVariables = CoordVar.VariablesAttributs
        For x1 = 1 To VectP.N
            For y1 = 1 To X.P
                VAR(y1 - 1).Valeur = TabVect.T(x1, y1) * (Math.Sqrt(Math.Abs(Tabval.T(y1, 1))))
            Next
            CoordVar.RempliTab(VAR, True)
        Next
        CoordVar.RempliFin()
        TabVect.EcraseMat()
        Tabval.EcraseMat()
    End Sub

    ''' <summary>
    ''' Uses a default file name built from the plan, for example TEMP.ACPCercleDesCorrelations1-2.
    ''' </summary>
    Private Sub VBCercleDesCorrelations(ByVal Plan As String, ByVal IsAffiche As Boolean)
        VBCercleDesCorrelations(Plan, "TEMP.ACPCercleDesCorrelations" & Plan, IsAffiche)
    End Sub

    ''' <summary>
    ''' Draws the variables of a plan such as "1-2" with a unit circle. Points sit at their CoordVar
    ''' values on the two axes and are labelled with the variable names, and a line series joins the
    ''' origin to each point. The graph is saved as .mmg, its temporary bitmap is deleted, and it is
    ''' raised only when IsAffiche is set.
    ''' </summary>
    Private Sub VBCercleDesCorrelations(ByVal Plan As String, ByVal Fichier As String, ByVal IsAffiche As Boolean)
        Dim Corrs As New ArrayList
        Dim CorrX, CorrY As New ArrayList
        Dim Axe1, Axe2, i As Integer
        Dim ValX, ValY As Double
        Dim ligne As MyLigne
        Dim MonCadre As MyCadre
        Dim G As New MyGraph
        Dim T As MyLabelTitre
        Dim W As Single

        ' Axis numbers are read from the first and third characters of Plan, so "1-2" gives axes 1
        ' and 2.
        Axe1 = Int(Mid(Plan, 1, 1))
        Axe2 = Int(Mid(Plan, 3, 1))
        G.Clear()
        MonCadre = CType(G.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE), MyCadre)
        Dim Cercle As MyCercle = New MyCercle()
        ' The bounds exceed the circle's radius of 1 by 0.1 on every side.
        G.InitMinMax(-1.1F, -1.1F, 1.1F, 1.1F) 'cas particulier Il faut que le rapport X/Y soit constant pour que le cercle soit un rond
        Cercle.mSeries.mX.Clear()
        Cercle.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.[Double], "0", "", "0")
        Cercle.mSeries.mSeries.Clear()
        Cercle.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.[Double], "0", "", "0"))
        Cercle.Groupe = 1
        Cercle.Rayon = 1.0F
        Cercle.mBack = MyBackgrounds.Instance("Densite")
        Cercle.IsSchema = False
        G.AddItem(Cercle)
        G.Axes(0, 0)

        T = New MyLabelTitre()
        T.Texte.MacroTexte = "ACP: Corrélation des variables du Plan " & Plan
        G.AddItem(T)
        Dim P As New Graph.MyPoint
        P.Puce.Back = MyBackgrounds.Instance("BouleRouge")
        W = 4.0F
        P.Puce.Bounds = New Rectangle(CInt(-W / 2.0F), CInt(-W / 2.0F), CInt(W), CInt(W))

        P.Groupe = 1
        P.IsSchema = False
        P.mSeries.mX.Clear()
        ' The point series take whole CoordVar columns named after the chosen axes;
        ' VariablesAttributs is indexed from 0, hence Axe1 - 1.
        P.mSeries.mX = New MySerie(CoordVar, CoordVar.VariablesAttributs()(Axe1 - 1).Nom, False)
        P.mSeries.mSeries.Clear()
        P.mSeries.mSeries.Add(New MySerie(CoordVar, CoordVar.VariablesAttributs()(Axe2 - 1).Nom, False))

        ' Each variable adds the origin followed by its coordinates, so CorrX and CorrY alternate
        ' 0, value, 0, value, in the same order as the labels in Corrs.
        For i = 1 To CORR.P
            Corrs.Add(X.NomVar(i))
            ValX = CoordVar.Cell(i, Axe1)
            ValY = CoordVar.Cell(i, Axe2)
            CorrX.Add(0)
            CorrX.Add(ValX)
            CorrY.Add(0)
            CorrY.Add(ValY)
        Next
        ligne = New MyLigne
        ligne.Groupe = 1
        ligne.mSeries.mX.Clear()
        ligne.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.[Double], "0", "", CorrX)
        ligne.mSeries.mSeries.Clear()
        ligne.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.[Double], "0", "", CorrY))
        G.AddItem(ligne)
        P.mSeries.mLabel.Clear()
        P.mSeries.mLabel = New MySerie("LABEL", MyVariable.TypeDeVariable.C, "", "", Corrs)

        G.AddItem(P)
        G.EndGraph()
        G.SaveAs(RenvoiFichier(Fichier, ".mmg"))
        If File.Exists(G.mBMPTempFile) = True Then File.Delete(G.mBMPTempFile)
        If IsAffiche Then onGraphProducted(G)
    End Sub

    Private Sub VBGraphDesIndividus(ByVal Plan As String, ByVal IsAffiche As Boolean)
        VBGraphDesIndividus(Plan, "TEMP.ACPIndividus" & Plan, IsAffiche)
    End Sub

    ''' <summary>
    ''' Draws the individuals on a plan. The axis ranges come from CoordIndi's columns, the points
    ''' are labelled from Indi's first column, and each point is sized by its Cos2 on the plan;
    ''' saving and display work as for the correlation circle.
    ''' </summary>
    Private Sub VBGraphDesIndividus(ByVal Plan As String, ByVal Fichier As String, ByVal IsAffiche As Boolean)
        Dim XX, Axe1, Axe2 As Integer
        Dim MaxX, MaxY, MinX, MinY, R As Single
        Dim TabAxes As New ClasseMatrice
        Dim ValY As Single
        Dim G As MyGraph
        Dim Sup As Graph.MyPoint
        Dim T As MyLabelTitre
        Dim MonCadre As MyCadre
        Dim M2 As Single
        Dim ValX As Single
        Dim W As Single
        Dim ValeurCos2s As ArrayList

        G = New MyGraph()
        Axe1 = Int(Mid(Plan, 1, 1))
        Axe2 = Int(Mid(Plan, 3, 1))
        TabAxes.N = CoordIndi.N
        TabAxes.P = 1
        ' TabAxes is a one-column scratch matrix, filled once per axis to find that axis's
        ' extremes.
        For XX = 1 To TabAxes.N
            TabAxes.T(XX, 1) = CSng(CoordIndi.CellSansClose(XX, Axe1))
        Next XX
        MaxX = Max_Vec(TabAxes, 0)
        MinX = Min_Vec(TabAxes, 0)
        For XX = 1 To TabAxes.N
            TabAxes.T(XX, 1) = CSng(CoordIndi.CellSansClose(XX, Axe2))
        Next XX
        MaxY = Max_Vec(TabAxes, 0)
        MinY = Min_Vec(TabAxes, 0)
        G.Clear()

        ' Each range is widened by a twentieth on both sides; for example, a minimum of -2 and a
        ' maximum of 3 give R = 5 and bounds of -2.25 and 3.25.
        R = MaxX - MinX
        MaxX = MaxX + (R / 20.0F)
        MinX = MinX - (R / 20.0F)
        R = MaxY - MinY
        MaxY = MaxY + (R / 20.0F)
        MinY = MinY - (R / 20.0F)

        MonCadre = CType(G.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE), MyCadre)
        G.InitMinMax(MinX, MinY, MaxX, MaxY)

        G.Axes(0, 0)
        T = New MyLabelTitre()
        T.Texte.MacroTexte = "ACP: Individus du Plan " & Plan
        G.AddItem(T)
        Sup = New Graph.MyPoint()
        Sup.Puce.Back = MyBackgrounds.Instance("BouleRouge")
        Sup.IsSchema = False
        W = 4.0F
        Sup.Puce.Bounds = New Rectangle(CInt(-W / 2.0F), CInt(-W / 2.0F), CInt(W), CInt(W))
        Sup.Groupe = 1
        Sup.mSeries.mX.Clear()
        Sup.mSeries.mX = New MySerie(CoordIndi, CoordIndi.VariablesAttributs()(Axe1 - 1).Nom, False)
        Sup.mSeries.mSeries.Clear()

        Sup.mSeries.mSeries.Add(New MySerie(CoordIndi, CoordIndi.VariablesAttributs()(Axe2 - 1).Nom, False))


        Sup.mSeries.mLabel.Clear()
        Sup.mSeries.mLabel = New MySerie(Indi, Indi.VariablesAttributs()(0).Nom, False)
        ValeurCos2s = New ArrayList
        For XX = 1 To CoordIndi.N
            ValX = CSng(CoordIndi.CellSansClose(XX, Axe1))
            ValY = CSng(CoordIndi.CellSansClose(XX, Axe2))
            ' M2 sums the individual's Cos2 on both axes, and since a row's Cos2 values are shares
            ' of 1, M2 lies between 0 and 1. W therefore runs from 1 to 11; for example, 0.73
            ' gives Int(7.3) + 1 = 8.
            M2 = CSng(Cos2.CellSansClose(XX, Axe1)) + CSng(Cos2.CellSansClose(XX, Axe2))
            W = Int(M2 * 10.0F) + 1
            ValeurCos2s.Add(W)
        Next XX
        Sup.mSeries.mBounds.Clear()
        Sup.mSeries.mBounds = New MySerie("BOUNDS", MyVariable.TypeDeVariable.[Double], "0.0", "", ValeurCos2s)
        G.AddItem(Sup)
        G.EndGraph()
        G.SaveAs(RenvoiFichier(Fichier, ".mmg"))
        If File.Exists(G.mBMPTempFile) = True Then File.Delete(G.mBMPTempFile)
        If IsAffiche Then onGraphProducted(G)
    End Sub

    ''' <summary>
    ''' Classification.GrDendo_Table writes the dendrogram of ResClassif under Fichier. If the .mmg
    ''' file was written, it is reopened so its temporary bitmap can be removed and the graph raised
    ''' for display.
    ''' </summary>
    Private Sub VBDendo(ByVal Fichier As String, ByVal IsAffiche As Boolean)
        Classification.GrDendo_Table(ResClassif, Fichier)
        Dim FichierDendrogramme As String = RenvoiFichier(Fichier, ".mmg")
        If File.Exists(FichierDendrogramme) = True Then
            Dim G As MyGraph = MyGraph.Open(FichierDendrogramme, 200, 200, True)

            If File.Exists(G.mBMPTempFile) = True Then File.Delete(G.mBMPTempFile)
            If IsAffiche Then onGraphProducted(G)
        End If

    End Sub

    ''' <summary>
    ''' Uses the default file name TEMP.ACPDendogramme.
    ''' </summary>
    Private Sub VBDendo(ByVal IsAffiche As Boolean)
        VBDendo("TEMP.ACPDendogramme", IsAffiche)
    End Sub

    ''' <summary>
    ''' Relays a table's AffichePanel event unchanged; New wires it to every internal table.
    ''' </summary>
    Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub
    ''' <summary>
    ''' Called only for graphs whose option carries ISAFFICHE.
    ''' </summary>
    Protected Sub onGraphProducted(ByVal GR As MyGraph)
        RaiseEvent GraphProducted(GR)
    End Sub
End Class
