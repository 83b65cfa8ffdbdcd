' Runs a discriminant factor analysis on a table: it resolves the variable, label and group
' columns, writes them to temporary AFD_ tables, and then calls AFD, which performs the whole
' computation. AFD first builds a 0/1 group membership table and the weighted group means. It then
' builds the between matrix B and the total matrix V, and extracts the eigenvectors of V⁻¹B. From
' these it projects groups, individuals and variables, and stores squared cosines. All
' intermediate results live in the shared MyTable fields and ClasseMatrice locals, so each step
' depends on what the previous one left behind. Each graph is handed out through GraphProducted.
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data.Fonctions
Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Graph
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Stat.Fonctions.FonctionsStat
Imports Selrazo.Windows.Forms
Imports System.Drawing
Public Class ClasseAFD

    ''' <summary>
    ''' Shared state for one run. X holds the analysed variables, Indi the row labels, Moda the
    ''' group column and Vars the variable names. The other tables are results written in sequence
    ''' by AFD and its helpers, and FermeAFD closes every one of them.
    ''' </summary>
    Private X As New MyTable, Indi As New MyTable, Vars As New MyTable, Moda As New MyTable
    Private XCentre As New MyTable, Y As New MyTable, A As New MyTable
    Private VP As New MyTable, VectP As New MyTable
    Private AtA As New MyTable
    Private B As New MyTable, G As New MyTable, V As New MyTable, W As New MyTable
    Private CoordG As New MyTable, Cos2G As New MyTable, CoordInd As New MyTable, CoordVar As New MyTable, Cos2Ind As New MyTable
    Private Classe As New MyTable
    ''' <summary>
    ''' Number of distinct groups, set by NB_Modalité. It sizes A and the sum in B, and the graph
    ''' methods use it to skip axis 3.
    ''' </summary>
    Private Nb As Integer

    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event GraphProducted(ByVal GR As MyGraph)

    ''' <summary>
    ''' Forwards the AffichePanel event of every result table through this class, so a caller needs
    ''' only one handler.
    ''' </summary>
    Public Sub New()
        AddHandler X.AffichePanel, AddressOf AffichePanels
        AddHandler Indi.AffichePanel, AddressOf AffichePanels
        AddHandler Vars.AffichePanel, AddressOf AffichePanels
        AddHandler Moda.AffichePanel, AddressOf AffichePanels
        AddHandler XCentre.AffichePanel, AddressOf AffichePanels
        AddHandler Y.AffichePanel, AddressOf AffichePanels
        AddHandler A.AffichePanel, AddressOf AffichePanels
        AddHandler VP.AffichePanel, AddressOf AffichePanels
        AddHandler VectP.AffichePanel, AddressOf AffichePanels
        AddHandler AtA.AffichePanel, AddressOf AffichePanels
        AddHandler B.AffichePanel, AddressOf AffichePanels
        AddHandler G.AffichePanel, AddressOf AffichePanels
        AddHandler V.AffichePanel, AddressOf AffichePanels
        AddHandler W.AffichePanel, AddressOf AffichePanels
        AddHandler CoordG.AffichePanel, AddressOf AffichePanels
        AddHandler Cos2G.AffichePanel, AddressOf AffichePanels
        AddHandler CoordInd.AffichePanel, AddressOf AffichePanels
        AddHandler CoordVar.AffichePanel, AddressOf AffichePanels
        AddHandler Cos2Ind.AffichePanel, AddressOf AffichePanels
        AddHandler Classe.AffichePanel, AddressOf AffichePanels
    End Sub

    Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

    ''' <summary>
    ''' Resolves the TABLE, VAR, IND, GROUPE and WHERE options, copies the needed columns into
    ''' temporary tables, runs AFD and deletes the temporary files. When TABLE is not set, it only
    ''' logs a syntax error.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)

        Dim T As New MyTable, ResT As String, FicsTrav() As String, FicTrav As String
        Dim i As Integer
        Dim DateDebut As DateTime, TempsTraitement As TimeSpan

        Dim Cmde As String

        If P.Item("TABLE").IsInit Then
            T.Fichier = RenvoiFichier(P.Item("TABLE").Texte, ".selrazo", False)
            If T.N = 0 Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & P.Item("TABLE").Texte & " n'existe pas")
            End If
            ' With _ALL_ and no IND, column 1 becomes IND, column 2 becomes GROUPE and the rest
            ' become VAR. For example, columns ID, CL, V1, V2 give VAR "V1 V2 ". When IND is
            ' given, every column except IND and GROUPE goes to VAR.
            If P.Item("VAR").Texte.ToUpper = "_ALL_" Then
                P.Item("VAR").Texte = ""
                If P.Item("IND").Texte = "" Then
                    For i = 3 To T.P
                        P.Item("VAR").Texte &= T.NomVar(i) & " "
                    Next
                    P.Item("IND").Texte = T.NomVar(1)
                    P.Item("GROUPE").Texte = T.NomVar(2)
                Else
                    For i = 1 To T.P
                        If P.Item("IND").Texte.ToUpper <> T.NomVar(i) And P.Item("GROUPE").Texte.ToUpper <> T.NomVar(i) Then
                            P.Item("VAR").Texte &= T.NomVar(i) & " "
                        End If
                    Next
                End If
            End If
            ' IsVarInTab returns in ResT the names not found in T, so an empty ResT means every
            ' requested column exists.
            T.IsVarInTab(P.Item("IND").Texte & " " & P.Item("VAR").Texte & " " & P.Item("GROUPE").Texte, ResT)
            If ResT <> "" Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables " & ResT & " n'appartiennent pas à la table " & P.Item("TABLE").Texte)
            End If

            ' Tables left open by an earlier run are closed before their AFD_ files are deleted.
            FermeAFD()

            'A1 - Si des fichiers temporaires existent --> on les supprimmes
            ChDir(RepTemp)
            FicTrav = Dir("AFD_*.*")
            ' Dir with no argument returns the next match of the earlier pattern and returns an
            ' empty string when none is left.
            Do While FicTrav <> vbNullString
                ' Until the end of this loop, a file that cannot be deleted is skipped.
                On Error Resume Next
                Kill(IO.Path.Combine(RepTemp, FicTrav))
                FicTrav = Dir()
            Loop
            ' Restores normal error handling, so later failures raise again.
            On Error GoTo 0

            'A2 - Début de la proc AFD
            DateDebut = Now()
            RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc AFD, " & DateDebut.ToLongDateString & " " & DateDebut.ToLongTimeString)
            RaiseEvent InfoLog("")

            'A3 - Si l'utilisateur a demandé une restriction sur le fichier
            If P.Item("WHERE").IsInit Then
                ' ---> On la fait sur X
                Cmde = "Tab temp.AFD_X;Ouvre " & P.Item("TABLE").Texte
                ' The same WHERE filter is applied to three separate extracts, so row i of AFD_X,
                ' AFD_Ind and AFD_Modalites refers to the same observation.
                Cmde &= "; Keep " & P.Item("VAR").Texte
                Cmde &= "; Where " & P.Item("WHERE").Texte
                Cmde &= "; Fintab ;"
                RaiseEvent Compile(Cmde, True, True)
                ' ---> On la fait sur Ind
                Cmde = "Tab temp.AFD_Ind;Ouvre " & P.Item("TABLE").Texte
                Cmde &= "; Keep " & P.Item("IND").Texte
                Cmde &= "; Where " & P.Item("WHERE").Texte
                Cmde &= "; Fintab ;"
                RaiseEvent Compile(Cmde, True, True)
                ' ---> On la fait sur Moda
                Cmde = "Tab temp.AFD_Modalites;Ouvre " & P.Item("TABLE").Texte
                Cmde &= "; Keep " & P.Item("GROUPE").Texte
                Cmde &= "; Where " & P.Item("WHERE").Texte
                Cmde &= "; Fintab ;"
                RaiseEvent Compile(Cmde, True, True)
            Else
                ' Without a filter, each column set is copied unchanged into its own temporary
                ' table.
                RaiseEvent CopieFicSansDecomp(P.Item("TABLE").Texte, "temp.AFD_X", P.Item("VAR").Texte)
                RaiseEvent CopieFicSansDecomp(P.Item("TABLE").Texte, "temp.AFD_Ind", P.Item("IND").Texte)
                RaiseEvent CopieFicSansDecomp(P.Item("TABLE").Texte, "temp.AFD_Modalites", P.Item("GROUPE").Texte)
            End If

            'Ouverture du fichier Temp.AFD_X
            Dim ficX As New MyTable
            ' Opened only to log the observation and variable counts, then closed before AFD
            ' reopens it in Init.
            ficX.Fichier = RenvoiFichier("Temp.AFD_X", ".selrazo", False)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Variables de l'analyse:" & vbTab & P.Item("VAR").Texte)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Nb OBS :" & vbTab & ficX.N.ToString)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Nb VARS :" & vbTab & ficX.P.ToString)
            ficX.CloseTable()
            '-------------------
            'Appel de la Procedure AFD
            '-------------------
            AFD()

            'B1 - Suppression des fichier temporaires
            FicsTrav = IO.Directory.GetFiles(RepTemp, "AFD_*.*")
            ChDir(RepTemp)
            FicTrav = Dir("AFD_*.*")
            ' Errors are not suppressed in this loop, so a file that cannot be deleted stops the
            ' procedure.
            Do While FicTrav <> vbNullString
                Kill(IO.Path.Combine(RepTemp, FicTrav))
                FicTrav = Dir()
            Loop


            'B2 - Fin de la Proc AFD
            TempsTraitement = Now.Subtract(DateDebut)
            RaiseEvent InfoLog("")
            RaiseEvent InfoLog("NOTE:" & vbTab & "Fin de la procédure AFD, le traitement a pris : " & Fonctions.FonctionsStat.FormatIntervalTemps(TempsTraitement))
            Exit Sub
        End If
        ' Reached only when TABLE was not set.
        RaiseEvent InfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure AFD")
    End Sub

    ''' <summary>
    ''' Opens the three extracted tables and writes AFD_VARS with one row per column name of X. The
    ''' correlation circle uses these rows as labels.
    ''' </summary>
    Public Sub Init()

        X.Fichier = RenvoiFichier("TEMP.AFD_X", ".selrazo", False)
        Indi.Fichier = RenvoiFichier("TEMP.AFD_Ind", ".selrazo", False)
        Moda.Fichier = RenvoiFichier("TEMP.AFD_Modalites", ".selrazo", False)

        Vars.NouveauFichier = RenvoiFichier("TEMP.AFD_VARS", ".selrazo", False)
        InitTabRes(Vars, 1, "_VARS", "", "", "C", 256)
        Dim lvarres As MyVariables = Vars.VariablesAttributs
        For i As Integer = 1 To X.P
            lvarres(0).Valeur = X.NomVar(i)
            Vars.RempliTab(lvarres, True)
        Next
        Vars.RempliFin()
    End Sub


    ''' <summary>
    ''' The order of the steps matters: M1, M2 and M3 are reused, and several steps read what an
    ''' earlier product left in them.
    ''' </summary>
    Public Sub AFD()
        Dim VPropres As Integer, i As Integer, j As Integer, k As Integer

        Dim T1 As New MyTable, T2 As New MyTable
        Dim M1 As New ClasseMatrice, M2 As New ClasseMatrice, M3 As New ClasseMatrice

        ' Init must come first, because NB_Modalité reads X and Moda.
        Init()

        '   LE NOMBRE DE MODALITES
        NB_Modalité()

        '   CALCUL:  B = N.t(G1).G1
        Put_TableDansMat(A, M1)
        covar_Tab_Non_Centrée(M1, M2)
        ' Scales the uncentred cross-product of A by X.N and stores the result as AtA. Its
        ' diagonal entries later weight each group in B.
        cXTab(Format(X.N), M2, M3)
        Put_MatDansTable(M3, AtA, "temp._AtA", "", "COL", "N")
        ' Inverting requires AtA to be invertible. Every group listed in Classe has at least one
        ' row by construction.
        Inv_Tab(M3, M2, False)
        Transpo_Tab(M1, M3)
        ' M1 becomes inverse(AtA)·transpose(A), which averages rows by group when multiplied by
        ' data.
        Prod_Tab(M2, M3, M1)

        Put_TableDansMat(X, M2)
        Centre(M2, M3)
        Put_MatDansTable(M3, XCentre, "TEMP.AFD_XCentre", "", "COL", "N")

        ' G has one row per group (Nb rows) and one column per variable.
        Prod_Tab(M1, M3, M2)
        Put_MatDansTable(M2, G, "TEMP.AFD_G", "", "COL", "N")

        '---------------------------
        '   CALCUL DE B R1.t(G1)G1.R1
        '---------------------------
        Put_TableDansMat(AtA, M1)
        B.NouveauFichier = RenvoiFichier("TEMP.AFD_B", ".selrazo", False)
        InitTabRes(B, X.P, "COL", "", "0.000", "N", 256)
        Dim VarRes As MyVariables = B.VariablesAttributs
        Dim Val As Double
        For j = 1 To X.P
            For k = 1 To X.P
                Val = 0
                For l As Integer = 1 To Nb
                    Val += M1.T(l, l) * M2.T(l, j) * M2.T(l, k)
                Next
                VarRes(k - 1).Valeur = Val / X.N
            Next
            B.RempliTab(VarRes, True)
        Next
        B.RempliFin()

        '   CALCUL:   V  =  G1.t(G1)
        covar_Tab_Non_Centrée(M3, M2)
        Put_MatDansTable(M2, V, "temp.AFD_V", "", "COL", "N")

        '   CALCUL:   W  =  V - B
        Dif_Table(V, B, W, "temp._Diff", "COL", "")

        '   CALCUL:      COORDONNEES DES INDIVIDUS et de CEUX QUI REPRESENTENT LES VARIABLES
        '   -----------------------------------------------------------------------
        Inv_Tab(M2, M1, False)
        Put_MatDansTable(M1, T1, "temp._temp1", "", "COL", "N")
        Put_TableDansMat(B, M3)
        ' M2 becomes inverse(V)·B. Its eigenvalues go to VP and its eigenvectors to VectP.
        Prod_Tab(M1, M3, M2)
        Put_MatDansTable(M2, T2, "temp._temp1", "", "COL", "N")
        Val_Vect_Propre_Table(T2, VP, VectP, VPropres, "temp.AFD_VP", "temp.AFD_VectP")

        '   Calcul des Coordonnees des G
        Put_TableDansMat(G, M1)
        Put_TableDansMat(VectP, M2)
        Prod_Tab(M1, M2, M3)
        Put_MatDansTable(M3, CoordG, "temp.AFD_CoordG", "", "COL", "N")
        ' Must run after CoordG is written, because it reads that table.
        Cos2_G_DISC()

        '   ---------------------------
        '   Coordonnees des Individus
        '   ---------------------------
        Put_TableDansMat(XCentre, M1)
        Prod_Tab(M1, M2, M3)
        Put_MatDansTable(M3, CoordInd, "temp.AFD_CoordIndi", "", "COL", "N")
        Cos2_Indi_DISC()

        '   ----------------------------------------
        '   Coordonnées des Variables
        '   ----------------------------------------
        Coord_Var_DISC()

        ' Frees the working matrices before the graphs are built.
        M1.EcraseMat()
        M2.EcraseMat()
        M3.EcraseMat()

        ' For planes 1-3 and 2-3, the graph methods return without drawing when Nb is 2 or less.
        VBCercleDesCorrelations()
        VBGraphDesIndividus()
        VBCercleDesCorrelations("1-3")
        VBGraphDesIndividus("1-3")
        VBCercleDesCorrelations("2-3")
        VBGraphDesIndividus("2-3")

        FermeAFD()
    End Sub

    Public Sub FermeAFD()
        X.CloseTable()
        Indi.CloseTable()
        Vars.CloseTable()
        Moda.CloseTable()
        XCentre.CloseTable()
        Y.CloseTable()
        A.CloseTable()
        VP.CloseTable()
        VectP.CloseTable()
        AtA.CloseTable()
        B.CloseTable()
        G.CloseTable()
        V.CloseTable()
        W.CloseTable()
        CoordG.CloseTable()
        Cos2G.CloseTable()
        CoordInd.CloseTable()
        CoordVar.CloseTable()
        Cos2Ind.CloseTable()
        Classe.CloseTable()
    End Sub

    ''' <summary>
    ''' Each row's squared coordinates are divided by that row's sum of squares, so every row sums
    ''' to 1. For example, coordinates (3, 4) give 9/25 = 0.36 and 16/25 = 0.64. A row of all zeros
    ''' yields 0/0, which is NaN in Double arithmetic.
    ''' </summary>
    Private Sub Cos2_G_DISC()
        Dim M As New ClasseMatrice, i As Integer, j As Integer, Tot As Double

        Cos2G.NouveauFichier = RenvoiFichier("TEMP.AFD_Cos2G", ".selrazo", False)
        InitTabRes(Cos2G, CoordG.P, "AXE", "", "0.000", "N", 256)
        Dim VarRes As MyVariables = Cos2G.VariablesAttributs

        Put_TableDansMat(CoordG, M)
        For i = 1 To CoordG.N
            Tot = 0
            For j = 1 To CoordG.P
                Tot += M.T(i, j) ^ 2
            Next
            For j = 1 To CoordG.P
                VarRes(j - 1).Valeur = CStr((M.T(i, j) ^ 2) / Tot)
            Next
            Cos2G.RempliTab(VarRes, True)
        Next
        Cos2G.RempliFin()
        ' Resets the matrix dimensions once its values have been copied into the result table.
        M.N = 0 : M.P = 0
    End Sub

    ''' <summary>
    ''' Same squared-cosine computation as Cos2_G_DISC, applied to the projected individuals. Its
    ''' rows give the point sizes in VBGraphDesIndividus.
    ''' </summary>
    Private Sub Cos2_Indi_DISC()
        Dim M As New ClasseMatrice, i As Integer, j As Integer, Tot As Double, LabInd() As String
        ReDim LabInd(CoordInd.P)

        Cos2Ind.NouveauFichier = RenvoiFichier("TEMP.AFD_Cos2Ind", ".selrazo", False)
        InitTabRes(Cos2Ind, CoordInd.P, "AXE", "", "0.000", "N", 256)
        Dim VarRes As MyVariables = Cos2Ind.VariablesAttributs

        Put_TableDansMat(CoordInd, M)
        For i = 1 To CoordInd.N
            Tot = 0
            For j = 1 To CoordInd.P
                Tot += M.T(i, j) ^ 2
            Next
            For j = 1 To CoordInd.P
                VarRes(j - 1).Valeur = CStr((M.T(i, j) ^ 2) / Tot)
            Next

            Cos2Ind.RempliTab(VarRes, True)
        Next
        Cos2Ind.RempliFin()
        M.N = 0 : M.P = 0
    End Sub

    ''' <summary>
    ''' Scales each eigenvector component by the square root of its eigenvalue. VP holds eigenvalue
    ''' j in row j, column 1. For example, a component of 0.5 with an eigenvalue of 0.64 gives
    ''' 0.5·0.8 = 0.4. Abs keeps Sqrt defined when an eigenvalue is negative.
    ''' </summary>
    Private Sub Coord_Var_DISC()
        Dim i As Integer, j As Integer, M1 As New ClasseMatrice, M2 As New ClasseMatrice, LabInd() As String
        ReDim LabInd(VectP.P)

        CoordVar.NouveauFichier = RenvoiFichier("TEMP.AFD_CoordVar", ".selrazo", False)
        InitTabRes(CoordVar, VectP.P, "AXE", "", "0.000", "N", 256)
        Dim VarRes As MyVariables = CoordVar.VariablesAttributs

        Put_TableDansMat(VectP, M1)
        Put_TableDansMat(VP, M2)
        For i = 1 To VectP.N
            For j = 1 To VectP.P
                VarRes(j - 1).Valeur = CStr(M1.T(i, j) * Math.Sqrt(Math.Abs(M2.T(j, 1))))
            Next
            CoordVar.RempliTab(VarRes, True)
        Next
        CoordVar.RempliFin()
        M1.N = 0 : M1.P = 0
        M2.N = 0 : M2.P = 0
    End Sub

    ''' <summary>
    ''' Collects the distinct group values in order of first appearance, then writes A as a 0/1
    ''' membership table. For example, groups a, b, a, c give Classe a, b, c, Nb = 3, and the row
    ''' for "a" becomes 1,0,0.
    ''' </summary>
    Private Sub NB_Modalité()

        Dim k As Integer, j As Integer, i As Integer
        Dim Tac() As String

        Classe.NouveauFichier = RenvoiFichier("TEMP.AFD_Classes", ".selrazo", False)
        InitTabRes(Classe, 1, "COL", "", "", "C", 256)
        Dim VarRes As MyVariables = Classe.VariablesAttributs
        ' Tac is used from index 1 and grows by one slot for each new group.
        ReDim Tac(1)
        VarRes(0).Valeur = Moda.Cell(1, 1)
        Tac(1) = Moda.Cell(1, 1)
        Classe.RempliTab(VarRes, True)
        Nb = 1

        ' Loops over X.N, so Moda must have as many rows as X. The three extracts guarantee this.
        For i = 2 To X.N
            k = 1
            For j = 1 To Nb
                ' k drops to 0 as soon as the value matches an already known group. The search is
                ' linear over the Nb groups found so far.
                If Moda.Cell(i, 1) = Tac(j) Then k = 0
            Next
            If k = 1 Then
                Nb += 1
                ReDim Preserve Tac(Nb)
                Tac(Nb) = Moda.Cell(i, 1)
                VarRes(0).Valeur = Tac(Nb)
                Classe.RempliTab(VarRes, True)
            End If
        Next
        Classe.RempliFin()

        A.NouveauFichier = RenvoiFichier("TEMP.AFD_A", ".selrazo", False)
        InitTabRes(A, Nb, "COL", "", "", "N", 256)
        VarRes = A.VariablesAttributs

        'Ecriture de A
        For i = 1 To X.N
            For j = 1 To Nb
                If Classe.Cell(j, 1) = Moda.Cell(i, 1) Then
                    VarRes(j - 1).Valeur = "1"
                Else
                    VarRes(j - 1).Valeur = "0"
                End If
            Next
            A.RempliTab(VarRes, True)
        Next
        A.RempliFin()

    End Sub

    ''' <summary>
    ''' Plan is read as single characters at positions 1 and 3, so "1-3" selects axes 1 and 3. Only
    ''' axes 1 to 9 can be named.
    ''' </summary>
    Private Sub VBCercleDesCorrelations(Optional ByVal Plan As String = "1-2")
        Dim Axe1 As Integer, Axe2 As Integer, i As Integer
        Dim TabGRAPH As New MyGraph, Cercle As MyCercle, XCor As Double, YCor As Double
        Dim Ligne As MyLigne, PP As Graph.MyPoint, LabVar As String, LabCarac As MyLabelTitre

        Axe1 = Int(Mid(Plan, 1, 1)) : Axe2 = Int(Mid(Plan, 3, 1))
        If Axe2 > 2 And Nb <= 2 Then
            Exit Sub
        End If

        TabGRAPH.Clear()

        ' The bounds are fixed just outside the unit circle, because the variable coordinates are
        ' drawn against a circle of radius 1.
        TabGRAPH.InitMinMax(-1.1F, -1.1F, 1.1F, 1.1F)

        'Création du Cercle
        Cercle = New MyCercle
        Cercle.Coord1 = New PointF(0, 0) : Cercle.Groupe = 1 : Cercle.Rayon = 1
        Cercle.Bord.Color1 = Color.Black : Cercle.Bord.DWidth1 = 1 : Cercle.Bord.IsBord = True
        TabGRAPH.AddItem(Cercle)
        TabGRAPH.Axes(0, 0)

        'Titre de l'Analyse
        LabCarac = New MyLabelTitre
        LabCarac.Texte.MacroTexte = "AFD: Corrélation des variables du Plan " & Plan

        TabGRAPH.AddItem(LabCarac)

        ' Draws a line from the origin, a point and a name for each variable.
        For i = 1 To CoordVar.P
            XCor = CSng(CoordVar.Cell(i, Axe1)) : YCor = CSng(CoordVar.Cell(i, Axe2))
            'Création de la ligne représentant la Variable
            Ligne = New MyLigne
            Ligne.Groupe = 1
            Ligne.Coord1 = New PointF(0, 0) : Ligne.Coord2 = New PointF(XCor, YCor)
            Ligne.Bord.Color1 = Color.Orange
            TabGRAPH.AddItem(Ligne)
            'Création du Point de la Variable
            PP = New Graph.MyPoint
            PP.Coord1 = New PointF(XCor, YCor)
            PP.Puce.Back.Bord.Color1 = Color.Gold : PP.Puce.Bounds = New Rectangle(-5, -5, 10, 10)
            PP.Groupe = 1
            TabGRAPH.AddItem(PP)
            'Création du Label de cette Variable
            LabVar = Vars.Cell(i, 1)
            TabGRAPH.AddLabel(XCor, YCor, LabVar, "", Color.Black, 1, "Arial", 12, 0, 0, Color.Transparent, 0)

        Next
        TabGRAPH.EndGraph()

        ' The graph is saved before its temporary bitmap is removed and before it is handed on.
        TabGRAPH.SaveAs(RenvoiFichier("TEMP.AFDCercleDesCorrelations" & Plan & ".MMG", ".selrazo", False))
        If IO.File.Exists(TabGRAPH.mBMPTempFile) Then
            IO.File.Delete(TabGRAPH.mBMPTempFile)
        End If

        onGraphProducted(TabGRAPH)
    End Sub

    ''' <summary>
    ''' Plots each individual and each group projection on the chosen plane. Point size grows with
    ''' the squared cosines on the two axes.
    ''' </summary>
    Private Sub VBGraphDesIndividus(Optional ByVal Plan As String = "1-2")
        Dim Axe1 As Integer, Axe2 As Integer, i As Integer, Pas As Double, Val As Single, Coeff As Double
        Dim XMin As Double, XMax As Double, YMin As Double, YMax As Double, sXMin As String, sXMAX As String, sYMin As String, sYMAX As String
        Dim TM As New ClasseMatrice, TabGRAPH As New MyGraph, PP As Graph.MyPoint, LabInd As String, LabCarac As MyLabelTitre

        Axe1 = Int(Mid(Plan, 1, 1)) : Axe2 = Int(Mid(Plan, 3, 1))
        If Axe2 > 2 And Nb <= 2 Then
            Exit Sub
        End If

        ' TM is used as a one-column vector only to get the minimum and maximum of each axis.
        TM.N = CoordInd.N : TM.P = 1
        For i = 1 To TM.N
            TM.T(i, 1) = CSng(CoordInd.Cell(i, Axe1))
        Next
        XMax = Max_Vec(TM, 0) : XMin = Min_Vec(TM, 0)
        For i = 1 To TM.N
            TM.T(i, 1) = CSng(CoordInd.Cell(i, Axe2))
        Next
        YMax = Max_Vec(TM, 0) : YMin = Min_Vec(TM, 0)
        TabGRAPH.Clear()

        ' Widens each range by 5% of its span on both sides. For example, X from −2 to 4 has a
        ' span of 6, so the range becomes −2.3 to 4.3.
        Pas = XMax - XMin
        XMax += Pas / 20 : XMin -= Pas / 20
        Pas = YMax - YMin
        YMax += Pas / 20 : YMin -= Pas / 20

        TabGRAPH.InitMinMax(XMin, YMin, XMax, YMax)

        TabGRAPH.Axes(0, 0)

        'Titre de l'Analyse
        LabCarac = New MyLabelTitre
        LabCarac.Texte.MacroTexte = "AFD: Individus du Plan " & Plan

        TabGRAPH.AddItem(LabCarac)

        For i = 1 To CoordInd.N
            Dim XInd As Double = CSng(CoordInd.Cell(i, Axe1)), YInd As Double = CSng(CoordInd.Cell(i, Axe2))
            ' Coeff is the sum of two squared cosines, between 0 and 1 when both are defined. Val
            ' = Int(Coeff·10)+1 gives 1 to 11 pixels. For example, 0.73 gives 8.
            Coeff = CSng(Cos2Ind.Cell(i, Axe1)) + CSng(Cos2Ind.Cell(i, Axe2))
            PP = New Graph.MyPoint
            PP.Coord1 = New PointF(XInd, YInd)
            PP.Puce.Back.Bord.Color1 = Color.Gold
            Val = Int(Coeff * 10) + 1
            PP.Puce.Bounds = New Rectangle(-Val / 2, -Val / 2, Val, Val)
            PP.Groupe = 1
            TabGRAPH.AddItem(PP)
            ' Création du label lié a cette puce
            LabInd = Indi.Cell(i, 1)
            TabGRAPH.AddLabel(XInd, YInd, LabInd, "", Color.Black, 1, "Arial", 12, 0, 0, Color.Transparent, 0)
        Next
        ' Group projections use the same sizing rule and are labelled "G(name)", taking the name
        ' from the group's row in Classe.
        For i = 1 To CoordG.N
            Dim XInd As Double = CSng(CoordG.Cell(i, Axe1)), YInd As Double = CSng(CoordG.Cell(i, Axe2))
            Coeff = CSng(Cos2G.Cell(i, Axe1)) + CSng(Cos2G.Cell(i, Axe2))
            PP = New Graph.MyPoint
            PP.Coord1 = New PointF(XInd, YInd)
            PP.Puce.Back.Bord.Color1 = Color.Gold
            Val = Int(Coeff * 10) + 1
            PP.Puce.Bounds = New Rectangle(-Val / 2, -Val / 2, Val, Val)
            PP.Groupe = 1
            TabGRAPH.AddItem(PP)
            ' Création du label lié a cette puce
            LabInd = Classe.Cell(i, 1)
            TabGRAPH.AddLabel(XInd, YInd, "G(" & LabInd & ")", "", Color.OrangeRed, 5, "Arial", 12, 0, 0, Color.Transparent, 0)
        Next

        TabGRAPH.EndGraph()

        TabGRAPH.SaveAs(RenvoiFichier("TEMP.AFDIndividus" & Plan & ".mmg", ".selrazo", False))
        If IO.File.Exists(TabGRAPH.mBMPTempFile) Then
            IO.File.Delete(TabGRAPH.mBMPTempFile)
        End If
        onGraphProducted(TabGRAPH)
    End Sub

    ''' <summary>
    ''' Raises GraphProducted for each saved graph, so the caller receives every plot as it is
    ''' produced.
    ''' </summary>
    Protected Sub onGraphProducted(ByVal GR As MyGraph)
        RaiseEvent GraphProducted(GR)
    End Sub

End Class
