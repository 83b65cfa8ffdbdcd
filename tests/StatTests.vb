Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Stat
Imports Xunit

''' <summary>
''' The statistical procedures, run the way the script language runs PROC name ... FINPROC: the
''' option template of the procedure is cloned from the catalogue, the lines of the block are
''' added, and SetProcOptions runs with the table copy wired to CopieFicSansDecomp. Results are
''' worked out by hand or with numpy. Config keeps its state in Déclarations, hence the collection.
''' </summary>
<Collection("Config")>
Public Class StatTests

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoStat_" & Guid.NewGuid().ToString("N"))
        For Each L As String In {"WORK", "TEMP", "COULEURS"}
            Directory.CreateDirectory(Path.Combine(D, L))
            Déclarations.CONFIG.GENERAL.Libs.Add(L, Path.Combine(D, L))
        Next
        Déclarations.RepTemp = Path.Combine(D, "TEMP")
        If Déclarations.CONFIG.GENERAL.mProcs.Count = 0 Then MyCONFIG.LoadProcedures()
        ' The graphs' resolution and colour scheme of a new install (other tests change the scheme).
        If Déclarations.CONFIG.CARTE.ImageResolution = 0 Then Déclarations.CONFIG.CARTE.ImageResolution = 96
        Déclarations.CONFIG.GRAPH.SchemaDefaut = "Pastels"
    End Sub

    ''' <summary>
    ''' Writes WORK.Nom: Colonnes names the columns, "NOM:C" for text, "NOM:D" for dates given as
    ''' OLE Automation numbers, and each line holds the
    ''' values of one row separated by spaces.
    ''' </summary>
    Private Shared Sub Table(ByVal Nom As String, ByVal Colonnes As String, ByVal ParamArray Lignes() As String)
        Dim Vs As New MyVariables
        For Each C As String In Colonnes.Split(" "c)
            If C.EndsWith(":C") Then
                Vs.Add(C.Substring(0, C.Length - 2), MyVariable.TypeDeVariable.C, "", "", 20)
            ElseIf C.EndsWith(":D") Then
                Vs.Add(C.Substring(0, C.Length - 2), MyVariable.TypeDeVariable.Datetime, "", "")
            Else
                Vs.Add(C, MyVariable.TypeDeVariable.Numeric, "", "")
            End If
        Next
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("WORK." & Nom, ".selrazo", False)
        T.InitTab(Vs)
        For Each L As String In Lignes
            Dim V() As String = L.Split(" "c)
            For i As Integer = 0 To V.Length - 1
                Vs(i).Valeur = V(i)
            Next
            T.RempliTab(Vs, True)
        Next
        T.RempliFin()
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' The rows of a table as text, one array per row.
    ''' </summary>
    Private Shared Function Lignes(ByVal Nom As String) As List(Of String())
        Dim T As New MyTable, R As New List(Of String())
        T.Fichier = Fonctions.RenvoiFichier(Nom, ".selrazo", False)
        For i As Integer = 1 To T.N
            R.Add(T.RecupLigneTexte(i))
        Next
        T.CloseTable()
        Return R
    End Function

    ''' <summary>
    ''' What the script language does for CopieFicSansDecomp: copies the kept columns of a table.
    ''' </summary>
    Private Shared Sub Copie(ByVal Source As String, ByVal Dest As String, ByVal Garde As String)
        Dim Ts As New MyTable, Td As New MyTable
        Ts.Fichier = Fonctions.RenvoiFichier(Source, ".selrazo", False)
        Dim Attr As MyVariables = Ts.VariablesAttributs
        For i As Integer = 0 To Attr.Count - 1
            Attr(i).IsKeep = Array.IndexOf(Garde.ToUpper.Split(" "c), Attr(i).Nom) >= 0
            Attr(i).IsDrop = Not Attr(i).IsKeep
        Next
        Td.NouveauFichier = Fonctions.RenvoiFichier(Dest, ".selrazo", False)
        Td.EncodeOUT = Ts.EncodeIN
        Td.InitTab(Attr.GetKeepVars)
        Td.RempliBrutFromTable(Ts, True)
        Td.CloseTable()
        Ts.CloseTable()
    End Sub

    ''' <summary>
    ''' What the script language does for the data steps these procedures ask for: "Tab D ; Ouvre
    ''' S ; NOM = 1 ; Fintab ;" copies S into D, with a constant column for each NOM = 1.
    ''' </summary>
    Private Shared Sub Etape(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Dim I() As String = Code.Split(";"c).Select(Function(S) S.Trim).Where(Function(S) S <> "").ToArray
        Dim Ts As New MyTable, Td As New MyTable
        Ts.Fichier = Fonctions.RenvoiFichier(I(1).Substring(6).Trim, ".selrazo", False)
        Dim Vs As MyVariables = Ts.VariablesAttributs, P As Integer = Vs.Count
        For Each C As String In I.Where(Function(S) S.EndsWith("= 1")).Select(Function(S) S.Split("="c)(0).Trim)
            Vs.Add(C, MyVariable.TypeDeVariable.Numeric, "", "")
        Next
        Td.NouveauFichier = Fonctions.RenvoiFichier(I(0).Substring(4).Trim, ".selrazo", False)
        Td.InitTab(Vs)
        For r As Integer = 1 To Ts.N
            Dim L() As String = Ts.RecupLigneTexte(r)
            For k As Integer = 0 To Vs.Count - 1
                Vs(k).Valeur = If(k < P, L(k), "1")
            Next
            Td.RempliTab(Vs, True)
        Next
        Td.RempliFin()
        Td.CloseTable()
        Ts.CloseTable()
    End Sub

    Private Shared Function Options(ByVal Nom As String, ByVal ParamArray Lignes() As String) As MyProc
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(Nom).Clone(), MyProc)
        P.AddLignes(Lignes)
        Return P
    End Function

    Private Shared Function Nombre(ByVal S As String) As Double
        Return Double.Parse(S, CultureInfo.GetCultureInfo("fr-FR"))
    End Function

    <Fact>
    Public Sub StatMoyenneVarianceEtQuartilesParClasse()
        Table("NOTES", "CLASSE:C X", "A 1", "A 2", "A 3", "A 4", "B 10", "B 20")
        Dim Proc As New ClasseSTAT
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        Proc.SetProcOptions(Options("STAT", "Table WORK.NOTES", "Class CLASSE", "Var X", "Fonctions Mean Var Skewness", "Quantile 25 50 75", "TabOut WORK.RES"))
        ' One row per function, then per quantile, for each class. Variances divide by N and
        ' quantiles take the value of rank ceiling(p N), as numpy's inverted_cdf does.
        Dim R = Lignes("WORK.RES")
        Dim Attendu = {({"A", "MEAN", 2.5}), ({"A", "VAR", 1.25}), ({"A", "SKEWNESS", 0.0}), ({"A", "Q25", 1.0}), ({"A", "Q50", 2.0}), ({"A", "Q75", 3.0}),
                       ({"B", "MEAN", 15.0}), ({"B", "VAR", 25.0}), ({"B", "SKEWNESS", 0.0}), ({"B", "Q25", 10.0}), ({"B", "Q50", 10.0}), ({"B", "Q75", 20.0})}
        Assert.Equal(Attendu.Length, R.Count)
        For i As Integer = 0 To Attendu.Length - 1
            Assert.Equal(CStr(Attendu(i)(0)), R(i)(0).Trim)
            Assert.Equal(CStr(Attendu(i)(1)), R(i)(2).Trim)
            Assert.Equal(CDbl(Attendu(i)(2)), Nombre(R(i)(1)), 6)
        Next
    End Sub

    <Fact>
    Public Sub GroupByFonctionsNommeesParClasse()
        Table("NOTES", "CLASSE:C X", "A 1", "A 2", "A 3", "A 4", "B 10", "B 20")
        Dim Proc As New ClassGROUPBY
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        Proc.SetProcOptions(Options("GROUPBY", "Table WORK.NOTES", "Class CLASSE", "Stats MEAN(X) AS MX, COUNT(*) AS NB, STD(X) AS SX, MAX(X) AS HAUT", "TabOut WORK.RES"))
        Dim R = Lignes("WORK.RES")
        Assert.Equal(2, R.Count)
        Assert.Equal({"A", "2,5", "4", CStr(Math.Sqrt(1.25)), "4"}, R(0).Select(Function(S) S.Trim).ToArray, New NombreOuTexte)
        Assert.Equal({"B", "15", "2", "5", "20"}, R(1).Select(Function(S) S.Trim).ToArray, New NombreOuTexte)
    End Sub

    ''' <summary>
    ''' GROUPBY without an output table writes its result to TEMP._ResStat, the table it shows.
    ''' </summary>
    <Fact>
    Public Sub GroupBySansTableDeSortieMontreSonResultat()
        Table("NOTES", "CLASSE:C X", "A 1", "A 3", "B 10")
        Dim Proc As New ClassGROUPBY, Montre As String = ""
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.Compile, Sub(Code As String, Silent As Boolean, Forced As Boolean) Montre = Code
        Proc.SetProcOptions(Options("GROUPBY", "Table WORK.NOTES", "Class CLASSE", "Stats MEAN(X) AS MX"))
        Assert.Contains("Table TEMP._ResStat", Montre)
        Assert.Equal({"A", "2"}, Lignes("TEMP._ResStat")(0).Select(Function(S) S.Trim).ToArray)
    End Sub

    ''' <summary>
    ''' Compares numbers to 6 decimals and text as it is.
    ''' </summary>
    Private Class NombreOuTexte
        Implements IEqualityComparer(Of String)
        Public Overloads Function Equals(ByVal A As String, ByVal B As String) As Boolean Implements IEqualityComparer(Of String).Equals
            Dim x, y As Double
            If Double.TryParse(A, x) AndAlso Double.TryParse(B, y) Then Return Math.Abs(x - y) < 0.000001
            Return A = B
        End Function
        Public Overloads Function GetHashCode(ByVal A As String) As Integer Implements IEqualityComparer(Of String).GetHashCode
            Return 0
        End Function
    End Class

    <Fact>
    Public Sub RegCoefficientsEtR2DUneRelationExacte()
        ' Y = 2 + 3 X1 - X2 exactly.
        Table("MESURES", "ID:C X1 X2 Y", "a 1 2 3", "b 2 1 7", "c 3 4 7", "d 4 3 11", "e 5 6 11", "f 6 5 15")
        Dim Proc As New ClasseREG
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.Compile, AddressOf Etape
        Proc.SetProcOptions(Options("REG", "Table WORK.MESURES", "Ind ID", "Y Y", "X X1 X2", "Sorties Residus=WORK.RESIDUS Estimes=WORK.ESTIMES"))
        Dim E = Lignes("WORK.ESTIMES")
        Assert.Equal(3, E.Count)
        Dim Coeff As New Dictionary(Of String, Double)
        For Each L In E
            Coeff(L(0).Trim) = Nombre(L(1))
        Next
        Assert.Equal(2.0, Coeff("_CSTE_"), 6)
        Assert.Equal(3.0, Coeff("X1"), 6)
        Assert.Equal(-1.0, Coeff("X2"), 6)
        Dim R = Lignes("WORK.RESIDUS")
        Assert.Equal(6, R.Count)
        Assert.Equal(1.0, Nombre(R(0)(8)), 6)
    End Sub

    <Fact>
    Public Sub RegToutesLesColonnesSaufYEnRegresseurs()
        ' Y = 2 + 3 X1 - X2 exactly; _ALL_ with no IND: ID is the index, X1 and X2 the regressors.
        Table("MESURES", "ID:C X1 X2 Y", "a 1 2 3", "b 2 1 7", "c 3 4 7", "d 4 3 11", "e 5 6 11", "f 6 5 15")
        Dim Proc As New ClasseREG
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.Compile, AddressOf Etape
        Proc.SetProcOptions(Options("REG", "Table WORK.MESURES", "Y Y", "X _ALL_", "Sorties Estimes=WORK.ESTIMES"))
        Dim E = Lignes("WORK.ESTIMES")
        Assert.Equal({"X1", "X2", "_CSTE_"}, E.Select(Function(L) L(0).Trim).ToArray)
        Assert.Equal(3.0, Nombre(E(0)(1)), 6)
    End Sub

    ''' <summary>
    ''' Reads the first column of a table while the procedure still holds it: the temporary tables
    ''' of ACP, AFC and AFD are deleted when the procedure ends.
    ''' </summary>
    Private Shared Function Colonne(ByVal Nom As String) As Double()
        Return Lignes(Nom).Select(Function(L) If(L(0) = ",", 0.0, Nombre(L(0)))).ToArray
    End Function

    <Fact>
    Public Sub AcpNormeeValeursPropresDeLaMatriceDesCorrelations()
        Table("ACPT", "ID:C X1 X2 X3", "a 1 2 3", "b 2 1 4", "c 3 4 2", "d 4 3 5", "e 5 6 1")
        Dim Proc As New ClasseACP
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.Compile, AddressOf Etape
        Proc.SetProcOptions(Options("ACP", "Table WORK.ACPT", "Ind ID", "Var X1 X2 X3", "Normee", "Sorties VP=WORK.VP"))
        ' numpy.linalg.eigvalsh(numpy.corrcoef(X.T)): 2.265427, 0.701940, 0.032632 (sum 3).
        Dim VP = Colonne("WORK.VP")
        Assert.Equal(3, VP.Length)
        Assert.Equal(2.265427, VP(0), 3)
        Assert.Equal(0.70194, VP(1), 3)
        Assert.Equal(0.032632, VP(2), 3)
    End Sub

    <Fact>
    Public Sub AfcValeursPropresDUnTableauDeContingence()
        Table("CONTINGENCE", "ID:C A B C D", "r1 20 10 5 5", "r2 10 20 10 5", "r3 5 10 20 10", "r4 2 5 10 25")
        Dim Proc As New ClasseAFC, VP() As Double = Nothing, Graphes As Integer
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.GraphProducted, Sub(G As Selrazo.Graph.MyGraph)
                                            Graphes += 1
                                            If VP Is Nothing Then VP = Colonne("TEMP.AFC_VPS")
                                        End Sub
        Proc.SetProcOptions(Options("AFC", "Table WORK.CONTINGENCE", "Var A B C D", "Ind ID"))
        ' Squared singular values of (P - r c') / sqrt(r c'): 0.264300, 0.089094, 0.030240.
        Assert.Equal(3, Graphes)
        Assert.Equal(0.2643, VP(0), 4)
        Assert.Equal(0.089094, VP(1), 4)
        Assert.Equal(0.03024, VP(2), 4)
    End Sub

    <Fact>
    Public Sub AfdRapportsDeCorrelationDeTroisGroupes()
        Table("GROUPES", "ID:C G:C X1 X2 X3", "a G1 1 2 1", "b G1 2 1 2", "c G1 1,5 1,5 2,5", "d G2 4 5 2", "e G2 5 4 3",
              "f G2 4,5 5,5 1", "g G3 1 6 6", "h G3 2 7 5", "i G3 1,5 6,5 7")
        Dim Proc As New ClasseAFD, VP() As Double = Nothing
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.GraphProducted, Sub(G As Selrazo.Graph.MyGraph)
                                            If VP Is Nothing Then VP = Colonne("TEMP.AFD_VP")
                                        End Sub
        Proc.SetProcOptions(Options("AFD", "Table WORK.GROUPES", "Var X1 X2 X3", "Ind ID", "Groupe G"))
        ' Eigenvalues of V^-1 B (total and between-group covariances): 0.988326, 0.940592, 0.
        Assert.Equal(0.988326, VP(0), 4)
        Assert.Equal(0.940592, VP(1), 4)
    End Sub

    <Fact>
    Public Sub EchantillonHistogrammeEtRepartition()
        Table("ECH", "V", "3", "1", "2", "4", "5", "6", "7", "8", "9", "10")
        Dim Proc As New ClasseECH
        Proc.SetProcOptions(Options("ECHANTILLON", "Table Fichier=WORK.ECH Var=V", "Loi", "Classes N=3", "Sorties Histogramme=WORK.HISTO Repartition=WORK.REPART"))
        ' Three classes of width 3 from 1 to 10 holding 3, 3 and 4 values: densities n / (10 × 3).
        Dim H = Lignes("WORK.HISTO")
        Assert.Equal(3, H.Count)
        Assert.Equal({1.0, 4.0, 7.0}, H.Select(Function(L) Nombre(L(0))).ToArray)
        Assert.Equal(0.1, Nombre(H(0)(2)), 3)
        Assert.Equal(0.1, Nombre(H(1)(2)), 3)
        Assert.Equal(4 / 30, Nombre(H(2)(2)), 3)
        ' The sorted sample against i / n.
        Dim R = Lignes("WORK.REPART")
        Assert.Equal(10, R.Count)
        Assert.Equal(3.0, Nombre(R(2)(0)))
        Assert.Equal(0.3, Nombre(R(2)(1)), 3)
    End Sub

    <Fact>
    Public Sub EchantillonClassesDonneesParValeurs()
        Table("ECH", "V", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10")
        Dim Proc As New ClasseECH
        Proc.SetProcOptions(Options("ECHANTILLON", "Table Fichier=WORK.ECH Var=V", "Loi", "Classes Values=4,7", "Sorties Histogramme=WORK.HISTO"))
        ' Bounds 4 and 7 between the ends 1 and 10: three classes, the last holding 4 values.
        Dim H = Lignes("WORK.HISTO")
        Assert.Equal({"1-4", "4-7", "7-10"}, H.Select(Function(L) Nombre(L(0)) & "-" & Nombre(L(1))).ToArray)
        Assert.Equal(4 / 30, Nombre(H(2)(2)), 3)
    End Sub

    <Fact>
    Public Sub EchantillonGenereUneLoiDeParametreDecimal()
        Dim Proc As New ClasseECH
        Proc.SetProcOptions(Options("ECHANTILLON", "Loi Nom=Bernouilli P1=0.3 Taille=1000 Genere", "Sorties Histogramme=WORK.HISTO Repartition=WORK.REPART"))
        ' A Bernoulli sample of probability 0.3: about 300 ones among 1000 draws.
        Dim Uns As Integer = Lignes("WORK.REPART").Where(Function(L) Nombre(L(0)) = 1).Count
        Assert.InRange(Uns, 200, 400)
    End Sub

    <Fact>
    Public Sub PrevisionLineaireProlongeLaDroite()
        ' Y = 10 + 2 t, one value a month from January 2000: the adjusted series is Y itself and the
        ' linear forecast goes on along the line.
        Dim L As New List(Of String)
        For t As Integer = 1 To 24
            L.Add(CStr(DateSerial(2000, t, 1).ToOADate) & " " & CStr(10 + 2 * t))
        Next
        Table("SERIE", "MOIS:D Y", L.ToArray)
        Dim Proc As New ClasseKRO, Graphes As Integer
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.GraphProducted, Sub(G As Selrazo.Graph.MyGraph) Graphes += 1
        Proc.SetProcOptions(Options("PREVISION", "Table Fichier=WORK.SERIE Vars=Y VarDate=MOIS", "PrevOptions Type=RegressionLineaire Periode=4 Horizon=4 Interval=Month"))
        Dim P = Colonne("TEMP.KRO_Previ")
        Assert.Equal(28, P.Length)
        Assert.Equal({60.0, 62.0, 64.0, 66.0}, P.Skip(24).Select(Function(V) Math.Round(V, 6)).ToArray)
        ' Raw and adjusted, differenced, smoothed, seasonal coefficients.
        Assert.Equal(4, Graphes)
    End Sub
End Class
