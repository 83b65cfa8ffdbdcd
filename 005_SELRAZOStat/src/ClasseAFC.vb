' Runs a correspondence analysis on a contingency table and draws its factorial planes.
' SetProcOptions checks the procedure's TABLE, VAR, IND and WHERE options, builds the temporary
' tables TEMP.AFC_X (analysed columns) and TEMP.AFC_Indi (row labels), calls AFC, then deletes the
' AFC_* files in the temporary folder. AFC fills the table fields in a fixed order: frequencies
' and profiles, diagonal weight matrices, the symmetric matrix S and its eigen-decomposition,
' column coordinates Psi, row coordinates Phi, then Cos2_AFC, Contrib_AFC and VBGraphDesIndividus,
' each reading tables written before it. Data moves back and forth between table files and
' ClasseMatrice objects, and every table's AffichePanel event is forwarded through this class.
Imports System.Drawing
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Matrice.Fonctions.m_OperationsClasseMatrices
Imports Selrazo.Data.Fonctions.m_VP_tables
Imports Selrazo.Data.Fonctions.m_OperationsTables
Imports Selrazo.Data.Fonctions.m_VariablesDisponibles
Imports Selrazo.Parseur.Fonctions.m_Comparaisons
Imports Selrazo.Data
Imports Selrazo.Stat.Fonctions.FonctionsStat


Public Class ClasseAFC
    ''' <summary>
    ''' The analysed N x P table read from TEMP.AFC_X; its N and P set the size of every result
    ''' table below.
    ''' </summary>
    Dim X As New MyTable ' Tableau de travail
    ''' <summary>
    ''' One-column table of row labels, read in the same row order as X so that label j matches row
    ''' j of Phi.
    ''' </summary>
    Dim Indi As New MyTable ' Table des individus
    Dim Vars As New MyTable ' Table des Variables
    Dim F As New MyTable ' Table des Fréquences
    Dim ProfilL As New MyTable ' Table des Profils Lignes
    Dim ProfilC As New MyTable ' Table des Profils Colonnes
    ''' <summary>
    ''' N x N diagonal table whose entry (i,i) is 1 divided by the sum of row i of the frequency
    ''' matrix; off-diagonal cells are 0.
    ''' </summary>
    Dim Dn As New MyTable
    ''' <summary>
    ''' P x P diagonal counterpart of Dn, built from column sums of the frequency matrix.
    ''' </summary>
    Dim DP As New MyTable
    ''' <summary>
    ''' Square roots of the DP diagonal, applied on both sides when S is built.
    ''' </summary>
    Dim Dp2 As New MyTable
    ''' <summary>
    ''' Dp2 times the eigenvectors of S; scaled by the square root of each eigenvalue it gives Psi.
    ''' </summary>
    Dim VectPS As New MyTable
    ''' <summary>
    ''' Eigenvalues of S, one per row in column 1; read by Psi, Phi and the contribution formulas.
    ''' </summary>
    Dim VPS As New MyTable
    ''' <summary>
    ''' Coordinates of the P columns on axes AXE1 to AXE(P-1).
    ''' </summary>
    Dim Psi As New MyTable
    Dim Cos2Psi As New MyTable
    Dim ContribPsi As New MyTable
    ''' <summary>
    ''' Eigenvectors of S, one per column, as returned by Val_Vect_Propre_AFC_Table.
    ''' </summary>
    Dim VectPT As New MyTable
    Dim VPT As New MyTable
    ''' <summary>
    ''' Coordinates of the N rows on the same P-1 axes as Psi.
    ''' </summary>
    Dim Phi As New MyTable
    Dim Cos2Phi As New MyTable
    Dim ContribPhi As New MyTable

    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal Index As Short, ByVal Info As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event GraphProducted(ByVal GR As Graph.MyGraph)

    ''' <summary>
    ''' Each result table raises AffichePanel on its own; wiring them all to AffichePanels lets
    ''' listeners subscribe to this class alone.
    ''' </summary>
    Public Sub New()
        AddHandler X.AffichePanel, AddressOf AffichePanels
        AddHandler Indi.AffichePanel, AddressOf AffichePanels
        AddHandler Vars.AffichePanel, AddressOf AffichePanels
        AddHandler F.AffichePanel, AddressOf AffichePanels
        AddHandler ProfilL.AffichePanel, AddressOf AffichePanels
        AddHandler ProfilC.AffichePanel, AddressOf AffichePanels
        AddHandler Dn.AffichePanel, AddressOf AffichePanels
        AddHandler DP.AffichePanel, AddressOf AffichePanels
        AddHandler Dp2.AffichePanel, AddressOf AffichePanels
        AddHandler VectPS.AffichePanel, AddressOf AffichePanels
        AddHandler VPS.AffichePanel, AddressOf AffichePanels
        AddHandler Psi.AffichePanel, AddressOf AffichePanels
        AddHandler Cos2Psi.AffichePanel, AddressOf AffichePanels
        AddHandler ContribPsi.AffichePanel, AddressOf AffichePanels
        AddHandler VectPT.AffichePanel, AddressOf AffichePanels
        AddHandler VPT.AffichePanel, AddressOf AffichePanels
        AddHandler Phi.AffichePanel, AddressOf AffichePanels
        AddHandler Cos2Phi.AffichePanel, AddressOf AffichePanels
        AddHandler ContribPhi.AffichePanel, AddressOf AffichePanels
    End Sub

    Public Sub AffichePanels(ByVal Index As Short, ByVal Info As String)
        RaiseEvent AffichePanel(Index, Info)
    End Sub

    ''' <summary>
    ''' Requires the TABLE option; VAR is a list of columns or _ALL_, IND names the label column,
    ''' WHERE is optional. A bad table or unknown variable is thrown as InvalidCastException with an
    ''' "ERREUR:" message, while a missing TABLE option is only logged.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As Config.MyProc)
        Dim T As New MyTable
        Dim NomVar, Err As String
        Dim TbTemp As String
        Dim Hdeb As Date
        Dim i As Integer
        If P.Item("TABLE").IsInit Then
            ' ******************* Emplisonnement de la Table en cours ********************
            T.Fichier = RenvoiFichier(P.Item("TABLE").Texte, ".selrazo", False)
            ' A table that is empty or cannot be resolved has N = 0.
            If T.N = 0 Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & P.Item("TABLE").Texte & " n'existe pas")
                Exit Sub
            End If
            ' ******************* Verification de la bonne affectation des variables ********************
            If P.Item("VAR").Texte.ToUpper = "_ALL_" Then
                P.Item("VAR").Texte = ""
                ' With no IND given, the first column becomes the label column and columns 2..P
                ' are analysed. Example: columns ID, A, B give VAR "A B " and IND "ID".
                If P.Item("IND").Texte = "" Then
                    For i = 2 To T.P
                        P.Item("VAR").Texte &= T.NomVar(i) & " "
                    Next
                    P.Item("IND").Texte = T.NomVar(1)

                Else ' on regarde le nom de la variable retenue pour l'Individus
                    ' IND is upper-cased before being compared with each stored column name, so a
                    ' column is dropped from VAR only when its name equals that upper-cased text.
                    For i = 1 To T.P
                        If P.Item("IND").Texte.ToUpper <> T.NomVar(i) Then
                            P.Item("VAR").Texte &= T.NomVar(i) & " "
                        End If
                    Next
                End If
            End If
            ' Verification que toutes les variables de la procédure appartiennent à la table de référence
            Call T.IsVarInTab(P.Item("IND").Texte & " " & P.Item("VAR").Texte, Err)
            If Err <> "" Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "Les variables " & Err & " n'appartiennent pas à la table " & P.Item("TABLE").Texte)
                Exit Sub
            End If
            ' Tables left open by an earlier run are closed before their AFC_* files are deleted
            ' from RepTemp.
            Call FermeAFC()
            ' Dir with a pattern starts the listing, each Dir() with no argument returns the next
            ' match, and an empty result ends the loop.
            ChDir(RepTemp) : NomVar = Dir("AFC_*.*")
            While NomVar <> Nothing
                ' On Error Resume Next stays in force until the end of this loop, so a file that
                ' cannot be deleted is skipped.
                On Error Resume Next
                Kill(IO.Path.Combine(RepTemp, NomVar))
                NomVar = Dir()
            End While
            On Error GoTo 0
            ' ******************* Gestion de la clause WHERE ********************
            Hdeb = Now
            RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc AFC" & ", " & Hdeb.ToLongDateString & " " & Hdeb.ToLongTimeString)
            RaiseEvent InfoLog("")
            ' Both temporary tables get the same WHERE filter so that X and Indi keep the same
            ' rows in the same order.
            If P.Item("WHERE").IsInit Then ' Creation des tables temporaires par comprehension du langage de manipulation de données
                ' Script in the program's own data language: create temp.AFC_X from TABLE, keep
                ' only the VAR columns and filter with WHERE; it is compiled silently and forced.
                TbTemp = "Tab temp.AFC_X" & ";Ouvre " & P.Item("TABLE").Texte
                TbTemp &= "; Keep " & P.Item("VAR").Texte
                TbTemp &= "; Where " & P.Item("WHERE").Texte
                TbTemp &= "; Fintab ;"
                RaiseEvent Compile(TbTemp, True, True) ' copie du fichier en memoire
                TbTemp = "Tab temp.AFC_Indi" & ";Ouvre " & P.Item("TABLE").Texte
                TbTemp &= "; Keep " & P.Item("IND").Texte
                TbTemp &= "; Where " & P.Item("WHERE").Texte
                TbTemp &= "; Fintab ;"
                RaiseEvent Compile(TbTemp, True, True) ' copie du fichier variable en memoire
            Else
                ' Without WHERE, the chosen columns are copied directly into the two temporary
                ' tables.
                RaiseEvent CopieFicSansDecomp(P.Item("TABLE").Texte, "temp.AFC_X", P.Item("VAR").Texte)
                RaiseEvent CopieFicSansDecomp(P.Item("TABLE").Texte, "temp.AFC_Indi", P.Item("IND").Texte)
            End If

            ' Opened only to log the row and column counts of the data to be analysed, then closed
            ' before Init reopens it.
            Dim TC As New MyTable
            TC.Fichier = RenvoiFichier("Temp.AFC_X", ".selrazo", False)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Variables de l'analyse:" & vbTab & P.Item("VAR").Texte)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Nb OBS :" & vbTab & "" & TC.N.ToString)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Nb VARS :" & vbTab & "" & TC.P.ToString)
            TC.CloseTable()
            Call AFC()
            ' Removes the AFC_* files written during AFC; no On Error trap is active in this loop,
            ' so a failed Kill propagates to the caller.
            ChDir(RepTemp) : NomVar = Dir("AFC_*.*")
            While NomVar <> Nothing
                Kill(IO.Path.Combine(RepTemp, NomVar))
                NomVar = Dir()
            End While
            ' Hdeb was taken before the temporary tables were built, so the logged time covers
            ' filtering as well as the analysis.
            Dim HfV As Date = Date.Now
            Dim IntervalLW As TimeSpan = HfV.Subtract(Hdeb)
            RaiseEvent InfoLog("")
            RaiseEvent InfoLog("NOTE:" & vbTab & "Fin de la procédure AFC, le traitement a pris : " & Fonctions.FonctionsStat.FormatIntervalTemps(IntervalLW))
        Else
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure AFC")
        End If

    End Sub

    ''' <summary>
    ''' Opens the two temporary tables built by SetProcOptions and writes TEMP.AFC_VARS, a single
    ''' 256-character column listing X's column names in order. Must run before AFC reads X.N and
    ''' X.P.
    ''' </summary>
    Private Sub Init()
        X.Fichier = RenvoiFichier("TEMP.AFC_X", ".selrazo", False)
        Indi.Fichier = RenvoiFichier("TEMP.AFC_Indi", ".selrazo", False)
        Vars.NouveauFichier = "TEMP.AFC_VARS"
        InitTabRes(Vars, 1, "_VARS", "", "", "C", 256)
        Dim i As Integer
        Dim VT As Parseur.MyVariables = Vars.VariablesAttributs
        ' V refers to the first attribute of VT, so setting V.Valeur before each RempliTab writes
        ' that name as a new row.
        Dim V As Parseur.MyVariable = VT(0)
        For i = 1 To X.P
            V.Valeur = X.NomVar(i)
            Vars.RempliTab(VT, True)
        Next
        Vars.RempliFin()
    End Sub

    ''' <summary>
    ''' M1, M2 and M3 change meaning at almost every step, so the order of the calls below must be
    ''' kept. With F the frequency matrix, Dn = diag(1/row sums) and Dp = diag(1/column sums), it
    ''' computes S = Dp^(1/2) F' Dn F Dp^(1/2), its eigenvalues and vectors, then Psi and Phi.
    ''' </summary>
    Public Sub AFC()

        Dim k As Integer
        Dim Freq, TTemp As New MyTable
        Dim M1, M2, M3 As New Matrice.ClasseMatrice

        Call Init()

        Put_TableDansMat(X, M1)
        ' M3 holds the frequency matrix F until the Dn and DP loops have read it; M1 keeps the raw
        ' counts for the profile calls.
        Freq_Tab(M1, M3)
        Put_MatDansTable(M3, F, "TEMP.AFC_Freq", "", "COL", "N")

        Profil_Ligne_Tab(M1, M2)
        Put_MatDansTable(M2, ProfilL, "temp.AFC_ProfilL", "", "COL", "N")
        Profil_Colonne_Tab(M1, M2)
        Put_MatDansTable(M2, ProfilC, "temp.AFC_ProfilC", "", "COL", "N")

        ' Creation de la matrice Dn
        Dn.NouveauFichier = RenvoiFichier("TEMP.AFC_Dn", ".selrazo", False)
        InitTabRes(Dn, X.N, "AXE", "", "0.000", "N", 256)

        Dim VT As Parseur.MyVariables = Dn.VariablesAttributs
        Dim V As Parseur.MyVariable
        Dim i, j As Integer
        ' Each row is written by setting one cell, writing the row, then resetting that cell to 0,
        ' so every row has one nonzero value on the diagonal. Example: row sums 0.25 and 0.75 give
        ' rows (4, 0) and (0, 1.333). A zero row sum gives Infinity, since / works in floating
        ' point.
        For i = 1 To X.N : VT(i - 1).Valeur = 0 : Next

        For i = 1 To X.N
            VT(i - 1).Valeur = 1 / Sum_Ligne_Tab(M3, i)
            Dn.RempliTab(VT, True)
            VT(i - 1).Valeur = 0
        Next
        Dn.RempliFin()

        ' Creation de la table Dp
        DP.NouveauFichier = RenvoiFichier("TEMP.AFC_Dp", ".selrazo", False)
        InitTabRes(DP, X.P, "AXE", "", "0.000", "N", 256)

        VT = DP.VariablesAttributs
        For j = 1 To X.P : VT(j - 1).Valeur = 0 : Next

        For j = 1 To X.P
            VT(j - 1).Valeur = 1 / Sum_Col_Tab(M3, j)
            DP.RempliTab(VT, True)
            VT(j - 1).Valeur = 0
        Next
        DP.RempliFin()

        ' Creation de la Table Dp2
        Dp2.NouveauFichier = RenvoiFichier("TEMP.AFC_Dp2", ".selrazo", False)
        InitTabRes(Dp2, X.P, "AXE", "", "0.000", "N", 256)
        VT = Dp2.VariablesAttributs
        For j = 1 To X.P : VT(j - 1).Valeur = 0 : Next
        For j = 1 To X.P
            ' Reads back the diagonal of DP, so DP must be closed with RempliFin before this loop.
            ' Example: DP(j,j) = 4 gives 2.
            VT(j - 1).Valeur = Math.Sqrt(DP.Cell(j, j))
            Dp2.RempliTab(VT, True)
            VT(j - 1).Valeur = 0
        Next
        Dp2.RempliFin()

        ' Creation de la table de  F Transposée
        Transpo_Tab(M3, M2)
        Put_MatDansTable(M2, TTemp, "temp.AFC_Ft", "", "COL", "N")
        ' Creation de la matrice F Transposée
        Put_TableDansMat(Dp2, M1)
        Prod_Tab(M1, M2, M3)

        ' Creation de la matrice S
        Put_TableDansMat(ProfilL, M2)
        Prod_Tab(M3, M2, M1)
        Put_TableDansMat(Dp2, M2)
        Prod_Tab(M1, M2, M3)
        Put_MatDansTable(M3, Freq, "temp.AFC_S", "", "COL", "N")
        ' End Creation de la matrice S

        ' Recuperation des valeurs et vecteurs propres de S
        Val_Vect_Propre_AFC_Table(Freq, VPS, VectPT, k, "temp.AFC_VPS", "temp.AFC_VectPT")

        ' Creation du vecteur propre de S
        Put_TableDansMat(VectPT, M1)
        ' M2 still holds Dp2 here, so M3 = Dp2 · eigenvectors (P x P).
        Prod_Tab(M2, M1, M3)
        Put_MatDansTable(M3, VectPS, "temp.AFC_VectPS", "", "COL", "N")

        ' Creation de la matrice Psi
        Psi.NouveauFichier = RenvoiFichier("TEMP.AFC_Psi", ".selrazo", False)
        ' Only the first P-1 eigenvectors are kept as axes.
        InitTabRes(Psi, X.P - 1, "AXE", "", "0.000", "N", 256)
        VT = Psi.VariablesAttributs
        Put_TableDansMat(VPS, M1)
        Put_TableDansMat(VectPS, M2)
        Dim l As Integer
        ' psi(k,l) = VectPS(k,l) · sqrt(|λl|). Example: 0.5 with λ = 0.16 gives 0.5 · 0.4 = 0.2.
        ' Math.Abs keeps Sqrt from returning NaN on a slightly negative eigenvalue.
        For k = 1 To X.P
            For l = 1 To X.P - 1
                V = VT(l - 1)
                V.Valeur = M2.T(k, l) * Math.Sqrt(Math.Abs(M1.T(l, 1)))
            Next
            Psi.RempliTab(VT, True)
        Next
        Psi.RempliFin()

        ' Creation de la matrice Phi
        Put_TableDansMat(ProfilL, M1)
        Put_TableDansMat(Psi, M2)
        Prod_Tab(M1, M2, M3)
        Phi.NouveauFichier = RenvoiFichier("TEMP.AFC_Phi", ".selrazo", False)
        InitTabRes(Phi, X.P - 1, "AXE", "", "0.000", "N", 256)
        VT = Phi.VariablesAttributs
        Put_TableDansMat(VPS, M1)
        For k = 1 To X.N
            For l = 1 To X.P - 1
                VT(l - 1).Valeur = M3.T(k, l) / Math.Sqrt(Math.Abs(M1.T(l, 1)))
            Next
            Phi.RempliTab(VT, True)
        Next
        Phi.RempliFin()

        ' Both read the finished Phi and Psi tables; the graphs then read the cos² tables for
        ' label sizes.
        Call Cos2_AFC()
        Call Contrib_AFC()

        '_____________________________Graph des Individus
        Call VBGraphDesIndividus("1-2")
        ' Planes 1-3 and 2-3 need a third axis, which exists only when P-1 is at least 3.
        If X.P > 3 Then
            Call VBGraphDesIndividus("1-3")
            Call VBGraphDesIndividus("2-3")
        End If

        ' FermeAFC closes every table field; the work matrices are cleared afterwards.
        Freq.CloseTable() : TTemp.CloseTable()
        Call FermeAFC()
        M1.EcraseMat() : M2.EcraseMat() : M3.EcraseMat()
    End Sub

    Public Sub FermeAFC()
        X.CloseTable() : Indi.CloseTable() : Vars.CloseTable() : F.CloseTable() : ProfilL.CloseTable() : ProfilC.CloseTable()
        Dn.CloseTable() : DP.CloseTable() : Dp2.CloseTable() : VectPS.CloseTable() : VPS.CloseTable() : Psi.CloseTable()
        Cos2Psi.CloseTable() : ContribPsi.CloseTable() : VectPT.CloseTable() : VPT.CloseTable() : Phi.CloseTable()
        Cos2Phi.CloseTable() : ContribPhi.CloseTable()
    End Sub

    ''' <summary>
    ''' Squared cosine of each point on each axis: its squared coordinate divided by the sum of its
    ''' squared coordinates over the P-1 kept axes, so each row sums to 1. Example: coordinates (3,
    ''' 4, 0) give 0.36, 0.64 and 0. A point at 0 on every axis gives 0/0, which is NaN for Double.
    ''' </summary>
    Private Sub Cos2_AFC()
        Dim j, k As Integer
        Dim SumColCos2 As Double
        Dim VT As Parseur.MyVariables
        Dim M4 As New Matrice.ClasseMatrice
        Cos2Phi.NouveauFichier = RenvoiFichier("TEMP.AFC_Cos2Phi", ".selrazo", False)
        InitTabRes(Cos2Phi, X.P - 1, "AXE", "", "0.000", "N", 256)
        VT = Cos2Phi.VariablesAttributs
        Put_TableDansMat(Phi, M4)
        For j = 1 To X.N
            SumColCos2 = 0
            For k = 1 To X.P - 1
                SumColCos2 += M4.T(j, k) ^ 2
            Next
            For k = 1 To X.P - 1
                VT(k - 1).Valeur = M4.T(j, k) ^ 2 / SumColCos2
            Next
            Cos2Phi.RempliTab(VT, True)
        Next
        Cos2Phi.RempliFin()

        ' Same computation for the P column points of Psi.
        Cos2Psi.NouveauFichier = RenvoiFichier("TEMP.AFC_Cos2Psi", ".selrazo", False)
        InitTabRes(Cos2Psi, X.P - 1, "AXE", "", "0.000", "N", 256)
        VT = Cos2Psi.VariablesAttributs
        Put_TableDansMat(Psi, M4)
        For j = 1 To X.P
            SumColCos2 = 0
            For k = 1 To X.P - 1
                SumColCos2 += M4.T(j, k) ^ 2
            Next
            For k = 1 To X.P - 1
                VT(k - 1).Valeur = M4.T(j, k) ^ 2 / SumColCos2
            Next
            Cos2Psi.RempliTab(VT, True)
        Next
        Cos2Psi.RempliFin()
        M4.EcraseMat()
    End Sub

    ''' <summary>
    ''' Contribution in percent of each point to an axis: 100 · mass · coordinate² / λk, where a
    ''' row's mass is its sum in F and a column's mass is its column sum. Example: mass 0.2,
    ''' coordinate 0.5 and λ = 0.1 give 100 · 0.2 · 0.25 / 0.1 = 50.
    ''' </summary>
    Private Sub Contrib_AFC()
        Dim j, k As Integer
        Dim VT As Parseur.MyVariables
        Dim M4, M5, M6 As New Matrice.ClasseMatrice
        ContribPhi.NouveauFichier = RenvoiFichier("TEMP.AFC_ContribPhi", ".selrazo", False)
        InitTabRes(ContribPhi, X.P - 1, "AXE", "", "0.000", "N", 256)
        VT = ContribPhi.VariablesAttributs
        Put_TableDansMat(Phi, M4)
        Put_TableDansMat(VPS, M5)
        ' M6 holds F, the frequency table written at the start of AFC, so masses come from
        ' frequencies and not raw counts.
        Put_TableDansMat(F, M6)
        For j = 1 To X.N
            For k = 1 To X.P - 1
                VT(k - 1).Valeur = 100 * M4.T(j, k) ^ 2 * Sum_Ligne_Tab(M6, j) / M5.T(k, 1)
            Next
            ContribPhi.RempliTab(VT, True)
        Next
        ContribPhi.RempliFin()

        ContribPsi.NouveauFichier = RenvoiFichier("TEMP.AFC_ContribPsi", ".selrazo", False)
        InitTabRes(ContribPsi, X.P - 1, "AXE", "", "0.000", "N", 256)
        VT = ContribPsi.VariablesAttributs
        Put_TableDansMat(Psi, M4)
        For j = 1 To X.P
            For k = 1 To X.P - 1
                VT(k - 1).Valeur = 100 * M4.T(j, k) ^ 2 * Sum_Col_Tab(M6, j) / M5.T(k, 1)
            Next
            ContribPsi.RempliTab(VT, True)
        Next
        ContribPsi.RempliFin()
        M4.EcraseMat() : M5.EcraseMat() : M6.EcraseMat()
    End Sub

    ''' <summary>
    ''' Plan holds two single-digit axis numbers separated by one character; "1-3" gives k1 = 1 and
    ''' k2 = 3.
    ''' </summary>
    Private Sub VBGraphDesIndividus(Optional ByVal Plan As String = "1-2")
        Dim j, k1, k2 As Integer
        Dim Dist As Double
        Dim M1 As New Matrice.ClasseMatrice
        Dim Xmin, Ymin, XR, YR As Double
        Dim GR As New Graph.MyGraph

        k1 = Int(Mid(Plan, 1, 1))
        k2 = Int(Mid(Plan, 3, 1))

        ' One-column vector of the N row coordinates followed by the P column coordinates, filled
        ' once for axis k1 and once for k2, so the window bounds fit both point sets.
        M1.N = X.N + X.P
        M1.P = 1

        For j = 1 To M1.N
            If j <= X.N Then M1.T(j, 1) = CSng(Phi.Cell(j, k1))
            If j > X.N Then M1.T(j, 1) = CSng(Psi.Cell(j - X.N, k1))
        Next
        XR = Max_Vec(M1, 0) : Xmin = Min_Vec(M1, 0)
        For j = 1 To M1.N
            If j <= X.N Then M1.T(j, 1) = CSng(Phi.CellSansClose(j, k2))
            If j > X.N Then M1.T(j, 1) = CSng(Psi.CellSansClose(j - X.N, k2))
        Next
        YR = Max_Vec(M1, 0) : Ymin = Min_Vec(M1, 0)

        GR.Clear()
        ' Each range is widened by 1/20 of its width on both sides; x from -1 to 1 becomes -1.1 to
        ' 1.1.
        Dist = XR - Xmin
        XR += Dist / 20 : Xmin -= Dist / 20
        Dist = YR - Ymin
        YR += Dist / 20 : Ymin -= Dist / 20

        GR.InitMinMax(Xmin, Ymin, XR, YR)

        ' Axes cross at the origin.
        GR.Axes(0, 0)
        Dim Titre As New Graph.MyLabelTitre
        Titre.Texte.MacroTexte = "AFC: Plan Factoriel " & Plan
        GR.AddItem(Titre)

        Dim PosX, PosY, TC As Double
        Dim TLB As String
        ' **************** Graph des Individus
        For j = 1 To X.N
            PosX = CSng(Phi.CellSansClose(j, k1)) : PosY = CSng(Phi.CellSansClose(j, k2))
            ' Font size is 12 times the point's quality of representation in this plane: cos² 0.5
            ' on k1 plus 0.3 on k2 gives 9.6, so poorly represented points shrink toward 0.
            TC = CSng(Cos2Phi.CellSansClose(j, k1)) + CSng(Cos2Phi.CellSansClose(j, k2))
            ' Label j of Indi belongs to row j, which holds as long as both temporary tables were
            ' filtered alike.
            TLB = Indi.Cell(j, 1)
            GR.AddLabel(PosX, PosY, TLB, "", Color.Black, 1, "Arial", 12 * TC, 0, 0, Color.Transparent, 0)
        Next
        '**************** Graph des Variables
        For j = 1 To X.P
            PosX = CSng(Psi.CellSansClose(j, k1))
            PosY = CSng(Psi.CellSansClose(j, k2))
            TC = CSng(Cos2Psi.CellSansClose(j, k1)) + CSng(Cos2Psi.CellSansClose(j, k2))
            ' Column points use X's variable names, drawn in SteelBlue to set them apart from the
            ' black row labels.
            GR.AddLabel(PosX, PosY, X.NomVar(j), "", Color.SteelBlue, 2, "Arial", 12 * TC, 0, 0, Color.Transparent, 0)
        Next

        GR.EndGraph()
        ' The file name includes the plane, so each plane drawn gets its own file; the bitmap
        ' temporary file is removed before the graph is handed to listeners.
        GR.SaveAs(RenvoiFichier("TEMP.AFCIndividus" & Plan & ".mmg", ".selrazo", False))
        If System.IO.File.Exists(GR.mBMPTempFile) Then
            System.IO.File.Delete(GR.mBMPTempFile)
        End If
        onGraphProducted(GR)
    End Sub

    Protected Sub onGraphProducted(ByVal GR As Graph.MyGraph)
        RaiseEvent GraphProducted(GR)
    End Sub

End Class
