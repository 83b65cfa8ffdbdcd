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

    Private Base As SELRAZO.Data.Database.MyDatabase
    Private ReadOnly Codes As New List(Of String)

    ''' <summary>
    ''' The code a procedure hands back to the script language. PROC TRI (the ORDER BY of a SELECT)
    ''' runs as 006 ProcTRI runs it: the table is copied to TEMP.Tri and sorted back in place.
    ''' </summary>
    Protected Sub Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Codes.Add(Code)
        Dim L() As String = Code.Split(";"c).Select(Function(x) x.Trim).ToArray
        If L(0).ToUpper = "PROC TRI" Then
            Dim Table As String = L(1).Substring(6)
            File.Copy(Fonctions.RenvoiFichier(Table, ".selrazo", False), Fonctions.RenvoiFichier("TEMP.Tri", ".selrazo", False), True)
            Dim Tri As New ClasseTRI
            Tri.VarsBy = L(2).Substring(3)
            Tri.Table = "TEMP.Tri"
            Tri.TableDeSortie = Table
            Tri.Execute()
        End If
    End Sub

    ''' <summary>
    ''' Each statement of a DATABASE step goes alone to a new ClasseProcDATABASE, on the base the
    ''' last USE chose, as 006 ExecuteDatabaseStr hands it on.
    ''' </summary>
    Private Sub Sql(ParamArray Instructions() As String)
        For Each I As String In Instructions
            Dim P As New SELRAZO.Data.Database.ClasseProcDATABASE
            P.Database = Base
            AddHandler P.InfoLog, AddressOf Journal.Add
            AddHandler P.UseDatabase, Sub(B) Base = B
            AddHandler P.Compile, AddressOf Compile
            P.SetDatabase({I, ""})
        Next
    End Sub

    ''' <summary>
    ''' Rows of the last SELECT, which the step shows through PROC AFFICHE.
    ''' </summary>
    Private Function Resultat() As List(Of String())
        Dim Code As String = Codes.Last(Function(c) c.StartsWith("Proc AFFICHE"))
        Return Lit(Fonctions.RenvoiFichier(Code.Split(";"c)(1).Substring(6), ".selrazo", False))
    End Function

    Private Sub NouvellesBases()
        Declarations.DataBases = New SELRAZO.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
    End Sub

    <Fact>
    Public Sub BaseCreeeRemplieInterrogeeSauveeRestauree()
        NouvellesBases()
        Dim Dossier As String = Path.Combine(D, "Geo")
        Directory.CreateDirectory(Dossier)
        Sql("CREATE DATABASE GEO PATH '" & Dossier & "'", "USE GEO",
            "CREATE TABLE VILLES (NOM VARCHAR(20), POP DOUBLE, DEP VARCHAR(3))",
            "CREATE TABLE DEPS (DEP VARCHAR(3), REGION VARCHAR(20))",
            "ALTER TABLE VILLES ADD INDEX IDX_NOM (NOM)",
            "INSERT INTO VILLES (NOM,POP,DEP) VALUES ('Lyon',513.3,'69')",
            "INSERT INTO VILLES (NOM,POP,DEP) VALUES ('Brest',139,'29')",
            "INSERT INTO VILLES (NOM,POP,DEP) VALUES ('Paris',2133,'75')",
            "INSERT INTO DEPS (DEP,REGION) VALUES ('69','Rhone-Alpes')",
            "INSERT INTO DEPS (DEP,REGION) VALUES ('29','Bretagne')")
        Assert.NotNull(Base)
        Assert.True(File.Exists(Path.Combine(Dossier, "VILLES.selrazo")))

        Sql("SELECT NOM, POP FROM VILLES WHERE POP > 200 ORDER BY POP")
        Assert.Equal({"Lyon", "Paris"}, Resultat().Select(Function(L) L(0).Trim).ToArray)

        Sql("SELECT V.NOM, D.REGION FROM VILLES AS V INNER JOIN DEPS AS D ON V.DEP = D.DEP ORDER BY V.NOM")
        Assert.Equal({"Brest|Bretagne", "Lyon|Rhone-Alpes"}, Resultat().Select(Function(L) L(0).Trim & "|" & L(1).Trim).ToArray)

        Sql("UPDATE VILLES SET POP = 140 WHERE NOM = 'Brest'", "DELETE FROM VILLES WHERE NOM = 'Paris'")
        Sql("SELECT NOM, POP FROM VILLES ORDER BY NOM")
        Assert.Equal({"Brest|140", "Lyon|513,3"}, Resultat().Select(Function(L) L(0).Trim & "|" & L(1).Trim).ToArray)

        Sql("DUMP DATABASE GEO INTO 'WORK.geo' NODATABASE")
        Assert.True(File.Exists(Fonctions.RenvoiFichier("WORK.geo", ".sql", False)))
        Dim Dossier2 As String = Path.Combine(D, "Geo2")
        Directory.CreateDirectory(Dossier2)
        Sql("RESTORE DATABASE GEO2 PATH '" & Dossier2 & "' DUMP 'WORK.geo'", "USE GEO2", "SELECT NOM, POP FROM VILLES ORDER BY NOM")
        Assert.Equal({"Brest|140", "Lyon|513,3"}, Resultat().Select(Function(L) L(0).Trim & "|" & L(1).Trim).ToArray)
    End Sub
End Class
