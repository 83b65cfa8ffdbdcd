Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports SELRAZO.Config
Imports SELRAZO.Config.Configuration
Imports SELRAZO.Data
Imports SELRAZO.Data.Procedures
Imports SELRAZO.Parseur
Imports Xunit

''' <summary>
''' The data part as the program runs it: a new data folder (the libraries of a new install, TEMP
''' added as the start adds it), numbers read with a comma (fr-FR), the PROC option templates
''' loaded. Config keeps its state in a shared module: these tests run one after another.
''' </summary>
<Collection("Config")>
Public Class DataTests
    Protected ReadOnly D As String
    Protected ReadOnly Journal As New List(Of String)
    Private Shared ReadOnly Verrou As New Object

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture
        D = Path.Combine(Path.GetTempPath(), "SelrazoData_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        Directory.CreateDirectory(Path.Combine(D, "Temp"))
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(D, "Temp"))
        MyCONFIG.LoadProcedures()
        SyncLock Verrou
            If Déclarations.TabFonctions.Count = 0 Then MyCONFIG.LoadFonctions()
        End SyncLock
    End Sub

    ''' <summary>
    ''' Writes WORK.VILLES the way CreationTable writes a table: a header, then one RempliTab a row.
    ''' </summary>
    Protected Function Villes() As MyTable
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("VILLES", ".selrazo", False)
        Dim V As New MyVariables
        V.Add("NOM", "C", "", "Nom", 10)
        V.Add("POP", "N", "", "Population")
        T.InitTab(V)
        For Each L As String() In {New String() {"Lyon", "513,3"}, New String() {"Brest", "139"}, New String() {"Paris", "2133"}}
            V.SetValues(L)
            T.RempliTab(V, False)
        Next
        T.RempliFin()
        T.CloseTable()
        Return T
    End Function

    ''' <summary>
    ''' The options of a PROC as 006 ClasseLangage hands them on: a clone of the template, then the
    ''' option lines.
    ''' </summary>
    Protected Shared Function Options(ByVal NomProc As String, ParamArray Lignes() As String) As MyProc
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(NomProc).Clone(), MyProc)
        P.AddLignes(Lignes)
        Return P
    End Function

    Protected Shared Function Lit(ByVal Fichier As String) As List(Of String())
        Dim T As New MyTable
        T.Fichier = Fichier
        Dim R As New List(Of String())
        For i As Integer = 1 To T.N
            R.Add(T.RecupLigneTexte(i))
        Next
        T.CloseTable()
        Return R
    End Function

    <Fact>
    Public Sub TableEcriteRouverteModifiee()
        Dim F As String = Villes().Fichier
        Dim T As New MyTable
        T.Fichier = F
        Assert.Equal(3, T.N)
        Assert.Equal(2, T.P)
        Assert.Equal("Brest", T.CellCol("NOM", 2).Trim)
        Assert.Equal(513.3, CDbl(T.CellCol("POP", 1)))

        T.UpdateRow(2, New String() {"Brest", "140"})
        T.DeleteRow(1)
        T.AddRow(New String() {"Nantes", "318"})
        Dim V As New MyVariable
        V.Nom = "REGION" : V.mType = MyVariable.TypeDeVariable.C : V.Longueur = 5
        Assert.True(T.AddVariable(V, False, "NOM"))
        T.CloseTable()

        T = New MyTable
        T.Fichier = F
        Assert.Equal(3, T.N)
        Assert.Equal({"NOM", "REGION", "POP"}, Enumerable.Range(0, T.P).Select(Function(i) T.VariablesAttributs()(i).Nom).ToArray)
        Assert.Equal({"Brest", "Paris", "Nantes"}, Enumerable.Range(1, 3).Select(Function(i) T.CellCol("NOM", i).Trim).ToArray)
        Assert.Equal(140, CDbl(T.CellCol("POP", 1)))
        T.CloseTable()
    End Sub

    <Fact>
    Public Sub RechercheParValeurEtParCondition()
        Dim T As MyTable = Villes()
        T.Fichier = T.Fichier
        Assert.Equal({2}, T.Where("NOM", "bre", False, True, 0).Cast(Of Integer).ToArray)
        Assert.Empty(T.Where("NOM", "bre", True, True, 0))
        Assert.Equal({1, 3}, T.Where("POP > 500", 0).Cast(Of Integer).ToArray)
    End Sub

    ''' <summary>
    ''' PROC TRI as 006 runs it: the table is copied to TEMP.Tri, then ClasseTRI writes it sorted.
    ''' </summary>
    <Fact>
    Public Sub TriDescendantParPopulation()
        Dim F As String = Villes().Fichier
        File.Copy(F, Fonctions.RenvoiFichier("TEMP.Tri", ".selrazo", False))
        Dim Tri As New ClasseTRI
        Tri.VarsBy = "POP"
        Tri.Table = "TEMP.Tri"
        Tri.TableDeSortie = "WORK.TRIEE"
        Tri.OrdreDuTri = ClasseTRI.TypeDeTri.Descendant
        Tri.Execute()
        Assert.Equal({"Paris", "Lyon", "Brest"}, Lit(Fonctions.RenvoiFichier("WORK.TRIEE", ".selrazo", False)).Select(Function(L) L(0).Trim).ToArray)
    End Sub
End Class
