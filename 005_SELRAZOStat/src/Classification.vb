' Performs agglomerative hierarchical clustering on the rows of a numeric table and then draws the
' resulting tree as a dendrogram graph file. Cluster_Table parses the table, builds a Euclidean
' distance matrix with ClasseMatrice_Distance, and then repeats two steps: Search_Min_Dist finds
' the closest pair of clusters, and New_Dist_Classif shrinks the matrix by one row and column. It
' writes one output row per node, with leaves 1..N first and merges N+1..2N-1 after them.
' GrDendo_Table must be given that output table. It uses Position_Dendo on the last row's leaf
' list to order leaves along the X axis.
Option Strict Off
Option Explicit On

Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions
Imports Selrazo.Stat.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Graph
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Data
Imports System.Drawing
Imports System


#Region "Declaration"

''' <summary>
''' Chooses the Lance–Williams coefficients in New_Dist_Classif and whether Cluster_Table records a
''' cumulative height (Ward, Centroid) or the merge rank (all others) as each node's index.
''' </summary>
Public Enum ClassifMethode
    MinimumLinkage
    MaximumLinkage
    Centroid
    MedianLinkage
    AverageLinkage
    Ward
End Enum

#End Region

Public Module Classification

#Region "Methodes"

''' <summary>
''' Appends Code and a CRLF to the caller's string in place; repeated calls build a multi-line text.
''' </summary>
Public Sub AddCode(ByRef St As String, ByVal Code As String)
    St = St & Code & vbCrLf
End Sub

''' <summary>
''' A supplies N individuals as rows and P numeric columns; Individus is read from index 1 to N, so
''' index 0 is never used. B receives 2N-1 rows in node order, so a node's number is also its row
''' number.
''' </summary>
Public Sub Cluster_Table(ByVal A As MyTable,
                          ByRef B As MyTable,
                          ByVal Individus() As String,
                          ByVal Methode As ClassifMethode)
    '-------------------------------------------------------------------------------------------
    'Classification ascendante hiérarchique
    '-------------------------------------------------------------------------------------------
    Dim TabD As New ClasseMatrice
    Dim TabDP As New ClasseMatrice
    Dim TabX As New ClasseMatrice

    B.NouveauFichier = RenvoiFichier("TEMP.Classif", ".selrazo", False)

    ' Each output row has eight fields. Leaf rows set only NOEUD, NBELEM and NUMELEM, and clear
    ' the four fields from BENJAMIN through NOMAINE.
    Dim Vars As New MyVariables
    Vars.Add("NOEUD", MyVariable.TypeDeVariable.Numeric, "0", "Numéro du noeud")
    Vars.Add("BENJAMIN", MyVariable.TypeDeVariable.Numeric, "0", "")
    Vars.Add("AINE", MyVariable.TypeDeVariable.Numeric, "0", "")
    Vars.Add("INDICE", MyVariable.TypeDeVariable.Numeric, "0", "")
    Vars.Add("NOMBENJAMIN", MyVariable.TypeDeVariable.C, "", "", 256)
    Vars.Add("NOMAINE", MyVariable.TypeDeVariable.C, "", "", 256)
    Vars.Add("NBELEM", MyVariable.TypeDeVariable.C, "", "", 256)
    Vars.Add("NUMELEM", MyVariable.TypeDeVariable.C, "", "", 256)

    ' TabD is the N×N distance matrix and TabX holds the N×P parsed values.
    TabD.N = A.N
    TabX.N = A.N
    TabD.P = A.N
    TabX.P = A.P

    Dim St() As String

    For i As Integer = 1 To A.N
        St = A.RecupLigneTexte(i)
        For j As Integer = 1 To A.P
            Dim u As Double = 0
            ' Cells that cannot be parsed become NaN, and any distance computed from them is then
            ' NaN too.
            If Double.TryParse(St(j - 1), u) Then
                TabX.T(i, j) = u
            Else
                TabX.T(i, j) = Double.NaN
            End If
        Next
    Next

    dimensionne(TabD, TabDP)

    ' Node numbers reach 2N-1, so these arrays are sized 2N. NumeroNoeud maps a current matrix
    ' position to the node that occupies it.
    Dim NumeroNoeud(2 * A.N) As Integer
    Dim NoeudAine(2 * A.N) As Integer
    Dim NoeudBenjamin(2 * A.N) As Integer
    Dim NbIndiClasse(A.N) As Integer
    Dim VectR(2 * A.N) As Integer
    Dim Dist(2 * A.N) As Double
    Dim NomNoeud(2 * A.N) As String
    Dim NbElemNoeud(2 * A.N) As String
    Dim Dmin As Double
    Dim ii As Integer
    Dim jj As Integer

    ClasseMatrice_Distance(TabX, TabD)

    For i As Integer = 1 To A.N
        NumeroNoeud(i) = i
        Vars(0).Valeur = i
        Vars(1).Valeur = ""
        Vars(2).Valeur = ""
        Vars(3).Valeur = ""
        Vars(4).Valeur = ""
        Vars(5).Valeur = ""
        Dist(i) = 0
        NbIndiClasse(i) = 1
        NomNoeud(i) = Individus(i)
        ' Each leaf number gets a trailing space, so concatenating children gives a
        ' space-separated leaf list such as "3 1 2 ".
        NbElemNoeud(i) = "" & Format(i, "") & " "
        VectR(i) = 1
        Vars(6).Valeur = "1"
        Vars(7).Valeur = NbElemNoeud(i)
        B.RempliTab(Vars, True)
    Next

    ' On pass i, N+1-i clusters are active, and merge i creates node N+i.
    For i As Integer = 1 To A.N - 1

        '1- Recherche de la distance minimum
        Search_Min_Dist(TabD, A.N + 1 - i, ii, jj, Dmin)

        '2- Constitution de l'arbre a la distance dmin entre les classes ii et jj

        NoeudAine(A.N + i) = NumeroNoeud(ii)
        ' Search_Min_Dist always returns ii<jj, so the merged node can stay at position ii while
        ' position jj is removed.
        NoeudBenjamin(A.N + i) = NumeroNoeud(jj)
        NumeroNoeud(ii) = A.N + i
        ' Because NumeroNoeud(ii) now equals N+i, this adds the leaf counts of the two children.
        ' For example, merging nodes of size 2 and 1 gives 3.
        VectR(A.N + i) = VectR(NoeudAine(NumeroNoeud(ii))) + VectR(NoeudBenjamin(NumeroNoeud(ii)))

        '3- Calcul de la nouvelle matrice de distance

        For j As Integer = 1 To A.N - i
            ' Builds the reduced (N-i)×(N-i) matrix. New_Dist_Classif maps each reduced index past
            ' jj back to the old index.
            For k As Integer = 1 To A.N - i
                TabDP.T(j, k) = New_Dist_Classif(Methode, TabD, j, k, ii, jj, NbIndiClasse)
            Next
        Next

        ' Shifts node numbers left to close the gap left by jj. This matches the row and column
        ' removed from the matrix.
        For j As Integer = jj To A.N - i
            NumeroNoeud(j) = NumeroNoeud(j + 1)
        Next

        If Methode = ClassifMethode.Ward Or Methode = ClassifMethode.Centroid Then Dist(A.N + i) = Dist(A.N + i - 1) + (Dmin ^ 2) * ((NbIndiClasse(ii) * NbIndiClasse(jj)) / (NbIndiClasse(ii) + NbIndiClasse(jj)))
        ' For these methods the recorded index is simply the merge rank 1..N-1.
        If Methode = ClassifMethode.MinimumLinkage Or Methode = ClassifMethode.MaximumLinkage Or Methode = ClassifMethode.AverageLinkage Or Methode = ClassifMethode.MedianLinkage Then Dist(A.N + i) = i

        ' Counts must be merged and shifted in the same way as NumeroNoeud, or New_Dist_Classif
        ' would weight the wrong clusters on the next pass.
        NbIndiClasse(ii) = NbIndiClasse(ii) + NbIndiClasse(jj)
        For j As Integer = jj To A.N - i
            NbIndiClasse(j) = NbIndiClasse(j + 1)
        Next

        ' The next pass reads TabD, so the reduced matrix built in TabDP has to reach TabD here.
        permute(TabDP, TabD)

    Next

    ' Names that point to an internal node use the form "Classe n" rather than an individual's
    ' name.
    For i As Integer = A.N + 1 To (2 * A.N) - 1
        Vars(0).Valeur = i.ToString
        Vars(1).Valeur = NoeudAine(i).ToString
        Vars(2).Valeur = NoeudBenjamin(i).ToString
        Vars(3).Valeur = Dist(i).ToString
        NomNoeud(i) = NomNoeud(NoeudAine(i)) & " + " & NomNoeud(NoeudBenjamin(i))
        ' The root row 2N-1 ends up holding every leaf in tree order. GrDendo_Table uses this list
        ' to place leaves so that branches do not cross.
        NbElemNoeud(i) = NbElemNoeud(NoeudAine(i)) & NbElemNoeud(NoeudBenjamin(i))
        If NoeudAine(i) <= A.N Then
            Vars(4).Valeur = Individus(NoeudAine(i))
        Else
            Vars(4).Valeur = "" & "Classe " & Format(NoeudAine(i), "")
        End If
        If NoeudBenjamin(i) <= A.N Then
            Vars(5).Valeur = Individus(NoeudBenjamin(i))
        Else
            Vars(5).Valeur = "" & "Classe " & Format(NoeudBenjamin(i), "")
        End If
        Vars(6).Valeur = Format(VectR(i), "")
        Vars(7).Valeur = NbElemNoeud(i)
        B.RempliTab(Vars, True)
    Next
    B.RempliFin()

End Sub

''' <summary>
''' Returns the distance for reduced cell (k, L) after clusters Mini and minj merge. For cells that
''' touch row or column Mini, it uses the Lance–Williams update αi·d(i,m) + αj·d(j,m) + β·d(i,j) +
''' γ·|d(i,m) − d(j,m)|. For every other cell it copies the old distance.
''' </summary>
Private Function New_Dist_Classif(ByVal Methode As ClassifMethode, _
                                  ByVal Tabin As ClasseMatrice, _
                                  ByVal k As Integer, _
                                  ByVal L As Integer, _
                                  ByVal Mini As Integer, _
                                  ByVal minj As Integer, _
                                  ByVal Nind() As Integer _
                                  ) As Double
    Dim alpha_i As Double
    Dim alpha_j As Double
    Dim beta As Double
    Dim gamma As Double
    Dim ndij As Double

    Select Case Methode
        ' With d(i,m)=3 and d(j,m)=5, this gives 1.5 + 2.5 − 0.5·2 = 3, which is the minimum.
        Case ClassifMethode.MinimumLinkage
            alpha_i = 0.5
            alpha_j = 0.5
            beta = 0
            gamma = -0.5
        Case ClassifMethode.MaximumLinkage
            alpha_i = 0.5
            alpha_j = 0.5
            beta = 0
            gamma = 0.5
        Case ClassifMethode.Centroid
            alpha_i = Nind(Mini) / (Nind(Mini) + Nind(minj))
            alpha_j = Nind(minj) / (Nind(Mini) + Nind(minj))
            beta = (-Nind(Mini) * Nind(minj)) / ((Nind(Mini) + Nind(minj)) ^ 2)
            gamma = 0
        Case ClassifMethode.MedianLinkage
            alpha_i = 0.5
            alpha_j = 0.5
            beta = -0.25
            gamma = 0
        Case ClassifMethode.AverageLinkage
            alpha_i = Nind(Mini) / (Nind(Mini) + Nind(minj))
            alpha_j = Nind(minj) / (Nind(Mini) + Nind(minj))
            beta = 0
            gamma = 0
        Case ClassifMethode.Ward
            ' oL and oK are the old indices of the third cluster m, which supplies the size n_m
            ' used in the Ward weights.
            Dim oL As Integer = If(L >= minj, L + 1, L)
            Dim oK As Integer = If(k >= minj, k + 1, k)
            If k = Mini And k <> L Then
                alpha_i = (Nind(oL) + Nind(Mini)) / ((Nind(oL) + Nind(Mini)) + Nind(minj))
                alpha_j = (Nind(oL) + Nind(minj)) / ((Nind(oL) + Nind(Mini)) + Nind(minj))
                beta = (-Nind(oL)) / ((Nind(oL) + Nind(Mini)) + Nind(minj))
                gamma = 0
            End If
            If L = Mini And k <> L Then
                alpha_i = (Nind(oK) + Nind(Mini)) / ((Nind(oK) + Nind(Mini)) + Nind(minj))
                alpha_j = (Nind(oK) + Nind(minj)) / ((Nind(oK) + Nind(Mini)) + Nind(minj))
                beta = (-Nind(oK)) / ((Nind(oK) + Nind(Mini)) + Nind(minj))
                gamma = 0
            End If
    End Select

    ' Old indices skip the removed minj. For example, with minj=3, reduced cell (3,1) reads old
    ' cell (4,1).
    ndij = Tabin.T(k, L)

    If k >= minj And L < minj Then ndij = Tabin.T(k + 1, L)
    If k >= minj And L >= minj Then ndij = Tabin.T(k + 1, L + 1)
    If k < minj And L >= minj Then ndij = Tabin.T(k, L + 1)

    Dim ndikm As Double
    Dim ndjkm As Double

    ' On the diagonal (k=L=Mini) neither branch runs, and the copied old diagonal value is kept.
    If k = Mini And k <> L Then
        If L < minj Then
            ndikm = Tabin.T(Mini, L)
            ndjkm = Tabin.T(minj, L)
        End If
        If L >= minj Then
            ndikm = Tabin.T(Mini, L + 1)
            ndjkm = Tabin.T(minj, L + 1)
        End If
        ndij = (alpha_i * ndikm) + (alpha_j * ndjkm) + (beta * Tabin.T(Mini, minj)) + (gamma * Math.Abs(ndikm - ndjkm))
    End If
    If L = Mini And k <> L Then
        If k < minj Then
            ndikm = Tabin.T(Mini, k)
            ndjkm = Tabin.T(minj, k)
        End If
        If k >= minj Then
            ndikm = Tabin.T(Mini, k + 1)
            ndjkm = Tabin.T(minj, k + 1)
        End If
        ndij = (alpha_i * ndikm) + (alpha_j * ndjkm) + (beta * Tabin.T(Mini, minj)) + (gamma * Math.Abs(ndikm - ndjkm))
    End If

    New_Dist_Classif = ndij

End Function

''' <summary>
''' Scans only the upper triangle of the first na rows and needs na ≥ 2. Because the test is a
''' strict &lt;, ties keep the first pair in row-major order.
''' </summary>
Public Sub Search_Min_Dist(ByVal Tabin As ClasseMatrice, ByVal na As Integer, _
                           ByRef Mini As Integer, _
                           ByRef minj As Integer, _
                           ByRef Dist As Double)
    Mini = 1 : minj = 2 : Dist = Tabin.T(1, 2)

    For k As Integer = 1 To na - 1
        For L As Integer = k + 1 To na
            If Tabin.T(k, L) < Dist Then
                Mini = k : minj = L : Dist = Tabin.T(k, L)
            End If
        Next
    Next

End Sub

''' <summary>
''' Fills Tabres with pairwise Euclidean distances between rows. For example, rows (0,0) and (3,4)
''' give 5.
''' </summary>
Public Sub ClasseMatrice_Distance(ByVal Tabin As ClasseMatrice,
                                  ByRef Tabres As ClasseMatrice)

    For i As Integer = 1 To Tabin.N - 1
        For j As Integer = i + 1 To Tabin.N
            Tabres.T(i, j) = (Tabin.T(i, 1) - Tabin.T(j, 1)) ^ 2
            For k As Integer = 2 To Tabin.P
                Tabres.T(i, j) = Tabres.T(i, j) + (Tabin.T(i, k) - Tabin.T(j, k)) ^ 2
            Next
            Tabres.T(i, j) = Math.Sqrt(Tabres.T(i, j))
        Next
    Next

    ' Mirrors the upper triangle into the lower one and sets the diagonal to 0, giving a symmetric
    ' matrix.
    For i As Integer = 1 To Tabin.N
        For j As Integer = i To Tabin.N
            Tabres.T(j, i) = Tabres.T(i, j)
            If j = i Then
                Tabres.T(j, i) = 0
            End If
        Next
    Next

End Sub

''' <summary>
''' Expects the table written by Cluster_Table, with leaf rows first and merge rows after. Heights
''' are drawn as merge ranks, and the left axis labels show each merge's index value.
''' </summary>
Public Sub GrDendo_Table(ByVal ResClassif As MyTable, ByVal NomGraph As String)
    '--------------------------------------------------------------------------------------------
    ' Construction du graphique representant un dendogramme.
    '--------------------------------------------------------------------------------------------
    'ResClassif : Tableau contenant l'arborescence des noeuds.
    ' 0 - Numero du noeud
    ' 1 - Numero de Benjamin
    ' 2 - Numero d'Aine
    ' 3 - Indicateur d'arrangement
    ' 4 - Nom de Benjamin
    ' 5 - Nom d'Aine
    ' 6 - Nb elements
    ' 7 - Numero des elements
    '--------------------------------------------------------------------------------------------
    'NomGraph : Nom du graphique a creer

    Dim TabPdDendo(4, 2) As Single

    Dim ResCity As New MyGraph
    Dim NbIndiv As Integer
    Dim PositionNode() As Double
    Dim PositionNodeY() As Double

    ' The table has 2N-1 rows, so rounding half of that upward recovers N. For example, 9 rows
    ' gives Ceiling(4.5) = 5.
    NbIndiv = Math.Ceiling(ResClassif.N / 2)
    ReDim PositionNode(2 * NbIndiv), PositionNodeY(2 * NbIndiv)

    For i As Integer = 1 To NbIndiv
        ' Column 8 of the root row is the space-separated leaf list. Each leaf's 0-based place in
        ' that list becomes its X position.
        PositionNode(i) = Position_Dendo(i, ResClassif.Cell((2 * NbIndiv) - 1, 8))
    Next

    For i As Integer = NbIndiv + 1 To (2 * NbIndiv) - 1
        ' An internal node sits midway between its two children. Children always have smaller
        ' numbers, so they are already placed.
        PositionNode(i) = (PositionNode(ResClassif.Cell(i, 2)) + PositionNode(ResClassif.Cell(i, 3))) / 2
        PositionNodeY(i) = i
    Next

    ResCity.Clear()
    ResCity.InitMinMax(0, 0, NbIndiv + 1, NbIndiv)

    For i As Integer = NbIndiv + 1 To (2 * NbIndiv) - 1
        TabPdDendo(1, 1) = PositionNode(ResClassif.Cell(i, 2))
        TabPdDendo(1, 2) = PositionNodeY(ResClassif.Cell(i, 2))
        ' Leaves have Y 0. An internal child is drawn at its merge rank, which is its node number
        ' minus N.
        If TabPdDendo(1, 2) <= NbIndiv Then
            TabPdDendo(1, 2) = 0
        Else
            TabPdDendo(1, 2) = TabPdDendo(1, 2) - NbIndiv
        End If
        ' Each merge becomes a four-point line: up from the first child to the node's height,
        ' across to the second child, then down to it.
        TabPdDendo(2, 1) = TabPdDendo(1, 1)
        TabPdDendo(2, 2) = PositionNodeY(i)
        If TabPdDendo(2, 2) > NbIndiv Then
            TabPdDendo(2, 2) = TabPdDendo(2, 2) - NbIndiv
        End If
        TabPdDendo(3, 1) = PositionNode(ResClassif.Cell(i, 3))
        TabPdDendo(3, 2) = TabPdDendo(2, 2)
        TabPdDendo(4, 1) = PositionNode(ResClassif.Cell(i, 3))
        TabPdDendo(4, 2) = PositionNodeY(ResClassif.Cell(i, 3))
        If TabPdDendo(4, 2) <= NbIndiv Then
            TabPdDendo(4, 2) = 0
        Else
            TabPdDendo(4, 2) = TabPdDendo(4, 2) - NbIndiv
        End If
        Dim ilgn As New MyLigne
        ilgn.Groupe = i - NbIndiv
        ilgn.Puce.Bounds = New Rectangle(-2, -2, 4, 4)
        ilgn.IsSchema = False
        ilgn.IsPoint = True
        ilgn.mSeries.mX.Clear()
        Dim XX As New ArrayList
        Dim YY As New ArrayList
        For j As Integer = 0 To 3
            ' Shifts X by 1 so that leaves occupy 1..N inside the 0..N+1 range set by InitMinMax.
            XX.Add(TabPdDendo(j + 1, 1) + 1)
            YY.Add(TabPdDendo(j + 1, 2))
        Next
        ilgn.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0.0", "", XX)
        ilgn.mSeries.mSeries.Clear()
        ilgn.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0.0", "", YY))
        ilgn.Bord.Color1 = Color.Orange
        ResCity.AddItem(ilgn)
    Next

    Dim iPoint As New Graph.MyPoint
    iPoint.Puce.Back = MyBackgrounds.Instance("BouleRouge")
    Dim Ecartement As Single = 4

    iPoint.Puce.Bounds = New Rectangle(-Ecartement / 2, -Ecartement / 2, Ecartement, Ecartement)
    iPoint.IsSchema = False

    iPoint.mSeries.mX.Clear()
    iPoint.Groupe = 1

    Dim xlbl As New ArrayList
    Dim ylbl As New ArrayList
    Dim vlbl As New ArrayList

    xlbl.Add(0)
    ylbl.Add(0)
    vlbl.Add("0")

    For i As Integer = 1 To NbIndiv - 1
        xlbl.Add(0)
        ylbl.Add(i)
        ' Labels height i on the left axis with column 4 of node N+i, the index recorded for that
        ' merge.
        vlbl.Add(ResClassif.Cell((i + NbIndiv), 4))
    Next
    ResCity.AddLabel(1, xlbl, ylbl, vlbl, New MyTexte("Defaut"), MyVariable.TypeDeVariable.Numeric, "0.00")
    xlbl.Clear() : ylbl.Clear() : vlbl.Clear()
    ' Numbers the leaf slots 1..N along the bottom.
    For i As Integer = 1 To NbIndiv
        xlbl.Add(CDbl(i))
        ylbl.Add(0)
        vlbl.Add(i)
    Next
    ResCity.AddLabel(2, xlbl, ylbl, vlbl, New MyTexte("TraceInfo"), MyVariable.TypeDeVariable.Numeric, "0")


    xlbl.Clear() : ylbl.Clear() : vlbl.Clear()
    ' These node-position lists also feed the red point series below, so a marker is drawn at
    ' every internal node.
    For i As Integer = NbIndiv + 1 To (2 * NbIndiv) - 1
        xlbl.Add(PositionNode(i) + 1)
        ylbl.Add(PositionNodeY(i) - NbIndiv)
        vlbl.Add(i.ToString)
    Next
    ResCity.AddLabel(3, xlbl, ylbl, vlbl, New MyTexte("TraceInfo"), MyVariable.TypeDeVariable.C, "")

    iPoint.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0.0", "", xlbl)
    iPoint.mSeries.mSeries.Clear()
    iPoint.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0.0", "", ylbl))
    ResCity.AddItem(iPoint)
    ResCity.EndGraph()

    ResCity.SaveAs(Selrazo.Config.Fonctions.RenvoiFichier(NomGraph, ".mmg", False))

End Sub

''' <summary>
''' Returns the 0-based position of Indi in the space-separated list. For example, in "3 1 2 " the
''' value 1 is at position 1. If Indi is absent, the result is the element count of the split, which
''' includes the trailing empty entry.
''' </summary>
Public Function Position_Dendo(ByVal Indi As Integer, ByVal Serie As String) As Integer
    '----------------------------------------------------------------------------------------------------------------
    'Recherche de la position sur l'axe des X d'un individus
    '----------------------------------------------------------------------------------------------------------------
    'Indi  : Numero de l'individus
    Dim i As Integer
    Dim Tab() As String

    Tab = Split(Serie, " ")
    i = 0
    Do Until Tab(i) = CStr(Indi)
        i = i + 1
        If i = Tab.Length Then Exit Do
    Loop
    Position_Dendo = i
End Function
#End Region

End Module
