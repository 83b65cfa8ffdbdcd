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
''' The statistical procedures on inputs that the first cases of StatTests leave aside: a missing
''' value at the head of a group, an analysis with two axes only, several series at once, and the
''' hierarchical classification after its first merges. The procedures run as in StatTests.
''' </summary>
<Collection("Config")>
Public Class StatCasParticuliersTests

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoStatM2_" & Guid.NewGuid().ToString("N"))
        For Each L As String In {"WORK", "TEMP", "COULEURS"}
            Directory.CreateDirectory(Path.Combine(D, L))
            Déclarations.CONFIG.GENERAL.Libs.Add(L, Path.Combine(D, L))
        Next
        Déclarations.RepTemp = Path.Combine(D, "TEMP")
        If Déclarations.CONFIG.GENERAL.mProcs.Count = 0 Then MyCONFIG.LoadProcedures()
        If Déclarations.CONFIG.CARTE.ImageResolution = 0 Then Déclarations.CONFIG.CARTE.ImageResolution = 96
        Déclarations.CONFIG.GRAPH.SchemaDefaut = "Pastels"
    End Sub

    ''' <summary>
    ''' Writes WORK.Nom as StatTests does ("NOM:C" text, "NOM:D" dates as OLE numbers); a value
    ''' "." is left missing.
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
                Vs(i).Valeur = If(V(i) = ".", "", V(i))
            Next
            T.RempliTab(Vs, True)
        Next
        T.RempliFin()
        T.CloseTable()
    End Sub

    Private Shared Function Lignes(ByVal Nom As String) As List(Of String())
        Dim T As New MyTable, R As New List(Of String())
        T.Fichier = Fonctions.RenvoiFichier(Nom, ".selrazo", False)
        For i As Integer = 1 To T.N
            R.Add(T.RecupLigneTexte(i).Select(Function(S) S.Trim).ToArray)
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

    Private Shared Function Options(ByVal Nom As String, ByVal ParamArray Lignes() As String) As MyProc
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(Nom).Clone(), MyProc)
        P.AddLignes(Lignes)
        Return P
    End Function

    Private Shared Function Nombre(ByVal S As String) As Double
        Return Double.Parse(S, CultureInfo.GetCultureInfo("fr-FR"))
    End Function

    ''' <summary>
    ''' GROUPBY: in group A the first value is missing and the others negative, so MAX and MIN
    ''' start from -3; group B, all zeros, comes after a group with a spread and has variance 0.
    ''' </summary>
    <Fact>
    Public Sub GroupByPremiereValeurManquanteEtGroupeSansEcart()
        Table("NOTES", "CLASSE:C X", "A .", "A -3", "A -1", "B 0", "B 0")
        Dim Proc As New ClassGROUPBY
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        Proc.SetProcOptions(Options("GROUPBY", "Table WORK.NOTES", "Class CLASSE", "Stats MAX(X) AS HAUT, MIN(X) AS BAS, VAR(X) AS V", "TabOut WORK.RES"))
        Dim R = Lignes("WORK.RES")
        Assert.Equal(2, R.Count)
        Assert.Equal({-1.0, -3.0, 1.0}, R(0).Skip(1).Select(AddressOf Nombre).ToArray)
        Assert.Equal({0.0, 0.0, 0.0}, R(1).Skip(1).Select(Function(S) If(S = ",", 0.0, Nombre(S))).ToArray)
    End Sub

    ''' <summary>
    ''' AFC of a table of three columns: two axes, so one factorial plane is drawn, and the two
    ''' eigenvalues add up to the total inertia, chi² / n = 0.240114.
    ''' </summary>
    <Fact>
    Public Sub AfcDeTroisColonnesUnSeulPlan()
        Table("CONTINGENCE3", "ID:C A B C", "r1 20 10 5", "r2 10 20 10", "r3 5 10 20", "r4 2 5 10")
        Dim Proc As New ClasseAFC, VP() As Double = Nothing, Graphes As Integer
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        AddHandler Proc.GraphProducted, Sub(G As Selrazo.Graph.MyGraph)
                                            Graphes += 1
                                            If VP Is Nothing Then VP = Lignes("TEMP.AFC_VPS").Select(Function(L) If(L(0) = ",", 0.0, Nombre(L(0)))).ToArray
                                        End Sub
        Proc.SetProcOptions(Options("AFC", "Table WORK.CONTINGENCE3", "Var A B C", "Ind ID"))
        Assert.Equal(1, Graphes)
        Assert.Equal(0.240114, VP(0) + VP(1), 4)
    End Sub

    ''' <summary>
    ''' PREVISION of two series at once: each keeps its own column in the tables that the outputs
    ''' merge (COL1 for Y, COL2 for Z), both straight lines, adjusted to themselves.
    ''' </summary>
    <Fact>
    Public Sub PrevisionDeDeuxSeries()
        Dim L As New List(Of String)
        For t As Integer = 1 To 24
            L.Add(CStr(DateSerial(2000, t, 1).ToOADate) & " " & CStr(10 + 2 * t) & " " & CStr(5 + t))
        Next
        Table("SERIES", "MOIS:D Y Z", L.ToArray)
        Dim Proc As New ClasseKRO
        AddHandler Proc.CopieFicSansDecomp, AddressOf Copie
        Proc.SetProcOptions(Options("PREVISION", "Table Fichier=WORK.SERIES Vars=Y,Z VarDate=MOIS", "PrevOptions Type=RegressionLineaire Periode=4 Horizon=4 Interval=Month", "NoGraph"))
        Dim C = Lignes("TEMP.KRO_CVS2")
        Assert.Equal(24, C.Count)
        Assert.Equal({12.0, 6.0}, C(0).Select(Function(S) Math.Round(Nombre(S), 6)).ToArray)
        Assert.Equal({58.0, 29.0}, C(23).Select(Function(S) Math.Round(Nombre(S), 6)).ToArray)
        ' The forecasts too, one column a series: the lines go on, 60 and 30 in the first month.
        Dim P = Lignes("TEMP.KRO_Previ")
        Assert.Equal(28, P.Count)
        Assert.Equal({60.0, 30.0}, P(24).Select(Function(S) Math.Round(Nombre(S), 6)).ToArray)
    End Sub

    ''' <summary>
    ''' Ward classification of 0, 4, 9, 20 and 21: after 20+21 and 0+4 merge, the pair {20, 21}
    ''' sits after the removed class, so its size must follow it. Heights from the Lance-Williams
    ''' update on the distances: 0.5, 8.5, 51.1667, 1389.8387.
    ''' </summary>
    <Fact>
    Public Sub ClassificationWardHauteursApresPlusieursFusions()
        Table("POINTS", "X", "0", "4", "9", "20", "21")
        Dim A As New MyTable, B As New MyTable
        A.Fichier = Fonctions.RenvoiFichier("WORK.POINTS", ".selrazo", False)
        Classification.Cluster_Table(A, B, {"", "a", "b", "c", "d", "e"}, ClassifMethode.Ward)
        A.CloseTable()
        B.CloseTable()
        Dim R = Lignes("TEMP.Classif")
        Assert.Equal(9, R.Count)
        Assert.Equal({0.5, 8.5, 51.166667, 1389.838667}, R.Skip(5).Select(Function(V) Math.Round(Nombre(V(3)), 6)).ToArray)
    End Sub
End Class
