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

    ''' <summary>
    ''' The smallest and largest value of a numeric column whose first row is missing, in a table of the old format
    ''' (the .mmt that MMTTOMIG reads) and in a table.
    ''' </summary>
    <Fact>
    Public Sub MinEtMaxPassentUnePremiereValeurManquante()
        Dim Ancienne As New ClasseTable_old
        Ancienne.FichierSansCalcul = Fonctions.RenvoiFichier("WORK.ANCIENNE", ".mmt", False)
        Dim V As New Selrazo.Parseur.MyVariables_old
        V.Add(New Selrazo.Parseur.MyVariable_old With {.Nom = "POP", .mType = Selrazo.Parseur.MyVariable_old.TypeDeVariable.N})
        Ancienne.InitTab(V)
        For Each Valeur As String In {"", "513,3", "139"}
            Ancienne.RempliTabF(Valeur)
        Next
        Ancienne.RempliFin()
        Ancienne.Fichier = Ancienne.Fichier
        Assert.Equal({"139", "513,3"}, {Ancienne.MinVar("POP"), Ancienne.MaxVar("POP")})
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("WORK.MANQUE", ".selrazo", False)
        Dim Vars As New MyVariables
        Vars.Add("POP", "N", "", "Population")
        T.InitTab(Vars)
        For Each Valeur As String In {"", "513,3", "139"}
            Vars.SetValues({Valeur})
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.Fichier = T.Fichier
        Assert.Equal({"139", "513,3"}, {T.MinVar("POP"), T.MaxVar("POP")})
    End Sub

    Private Base As SELRAZO.Data.Database.MyDatabase
    Private ReadOnly Codes As New List(Of String)

    ''' <summary>
    ''' The code a procedure hands back to the script language. PROC TRI (the ORDER BY of a SELECT)
    ''' runs as 006 ProcTRI runs it: the table is copied to TEMP.Tri and sorted back in place; the
    ''' PROC SQL of IMPORT TABLE as Executer runs it.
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
        ElseIf L(0).ToUpper = "PROC SQL" Then
            Executer(Code)
        End If
    End Sub

    ''' <summary>
    ''' Each statement of a DATABASE step goes alone to a new ClasseProcDATABASE, on the base the
    ''' last USE chose, as 006 ExecuteDatabaseStr hands it on.
    ''' </summary>
    Friend Sub Sql(ParamArray Instructions() As String)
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
    Friend Function Resultat() As List(Of String())
        Dim Code As String = Codes.Last(Function(c) c.StartsWith("Proc AFFICHE"))
        Return Lit(Fonctions.RenvoiFichier(Code.Split(";"c)(1).Substring(6), ".selrazo", False))
    End Function

    Friend Sub NouvellesBases()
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

    ''' <summary>
    ''' A UTF-8 dump whose text holds a character outside the basic plane, restored: the base is left unlocked.
    ''' </summary>
    <Fact>
    Public Sub UnDumpInterrompuLaisseSaBaseDeverrouillee()
        NouvellesBases()
        Dim Dossier As String = Path.Combine(D, "Notes")
        Directory.CreateDirectory(Dossier)
        File.WriteAllBytes(Fonctions.RenvoiFichier("WORK.notes", ".sql", False), BitConverter.GetBytes(65001).Concat(Text.Encoding.UTF8.GetBytes(
            "CREATE TABLE NOTES (TEXTE VARCHAR(10));INSERT INTO NOTES (TEXTE) VALUES ('a" & Char.ConvertFromUtf32(&H1F600) & "');")).ToArray)
        Sql("RESTORE DATABASE NOTES PATH '" & Dossier & "' DUMP 'WORK.notes'")
        Assert.False(Declarations.DataBases.Item("NOTES").LockChange)
    End Sub

    ''' <summary>
    ''' A script template of 004 filled as its wizard fills it (pairs of marker and value).
    ''' </summary>
    Protected Shared Function Modele(ByVal Nom As String, ParamArray Valeurs() As String) As String
        Dim S As String
        Using R As New StreamReader(GetType(MyTable).Assembly.GetManifestResourceStream("Selrazo.Data.PGM." & Nom & ".mat"))
            S = R.ReadToEnd
        End Using
        For i As Integer = 0 To Valeurs.Length - 1 Step 2
            S = S.Replace(Valeurs(i), Valeurs(i + 1))
        Next
        Return S
    End Function

    ''' <summary>
    ''' One PROC block run as 006 ClasseLangage runs it: the code cleaned, cut at each ';', a clone of
    ''' the procedure's option template given the option lines, then SetProcOptions.
    ''' </summary>
    Protected Sub Executer(ByVal Script As String)
        Dim Code As String = MyCodeFonctions.ReplaceChaine(MyCodeFonctions.NettoyeCode(Script), ";", CStr(Chr(252)))
        Dim T() As String = Code.Split(Chr(252)).Select(Function(x) x.Trim).ToArray
        Dim Nom As String = T(0).Split(" "c)(1).ToUpper
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(Nom).Clone(), MyProc)
        P.AddLignes(T, 1, UBound(T) - 2)
        Select Case Nom
            Case "IMPORT"
                Dim C As New ClasseProcIMPORT
                AddHandler C.InfoLog, AddressOf Journal.Add
                C.SetProcOptions(P)
            Case "EXPORT"
                Dim C As New ClasseProcEXPORT
                AddHandler C.InfoLog, AddressOf Journal.Add
                AddHandler C.Compile, AddressOf Compile
                C.SetProcOptions(P)
            Case "SQL"
                Dim C As New ClasseProcSQL
                AddHandler C.InfoLog, AddressOf Journal.Add
                C.SetProcOptions(P)
            Case "ATTRIBUTS2"
                Dim C As New ClasseProcAttributs2
                AddHandler C.Infolog, AddressOf Journal.Add
                AddHandler C.CopieFicSansDecomp, Sub(De, Vers, Keep) File.Copy(De, Vers, True)
                C.SetProcOptions(P)
        End Select
    End Sub

    Private Shared Function Textes(ByVal Lignes As List(Of String())) As String()
        Return Lignes.Select(Function(L) String.Join("|", L.Select(Function(x) x.Trim))).ToArray
    End Function

    <Fact>
    Public Sub ImportCsvCommeLAssistant()
        Dim Csv As String = Fonctions.RenvoiFichier("WORK.villes", ".csv", False)
        File.WriteAllText(Csv, "Nom;Pop" & vbCrLf & "Lyon;513,3" & vbCrLf & "Brest;139" & vbCrLf, Text.Encoding.GetEncoding("iso-8859-1"))
        Executer(Modele("CreationTable", "##SORTIE##", "WORK.VILLES", "##SOURCE##", Fonctions.Get_Librairie_Dot_Nom_FromFile(Csv),
                        "##SEPVAR##", "  SeparateurVar = 'COMMA'", "##LVARS##", "  NomsDansFichier", "##LTYPES##", "", "##LSCAN##", " LongueurScan = 1000"))
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier("WORK.VILLES", ".selrazo", False)
        Assert.Equal({"NOM", "POP"}, {T.VariablesAttributs()(0).Nom, T.VariablesAttributs()(1).Nom})
        Assert.True(MyVariable.IsTypeNumeric(T.VariablesAttributs()(1).mType))
        Assert.Equal({"Lyon|513,3", "Brest|139"}, Textes(Lit(T.Fichier)))
    End Sub

    <Fact>
    Public Sub ExportCsvCommeLAssistant()
        Villes()
        Executer(Modele("ExportTable", "##NOM##", "villes", "##LIBRAIRIE##", "WORK", "##TABLE##", "WORK.VILLES", "##EXTENSION##", "CSV",
                        "##SEPARATEUR##", "  Separateur = 'TAB'", "##HEADER##", "", "##KEEP##", "", "##BY##", ""))
        Assert.Equal({"NOM" & vbTab & "POP", "Lyon" & vbTab & "513,3", "Brest" & vbTab & "139", "Paris" & vbTab & "2133"},
                     File.ReadAllLines(Fonctions.RenvoiFichier("WORK.villes", ".csv", False)).Select(Function(L) L.Replace(" ", "")).ToArray)
    End Sub

    ''' <summary>
    ''' BY sorts the exported copy through PROC TRI; KEEP and NOHEADER choose what is written.
    ''' </summary>
    <Fact>
    Public Sub ExportTrieSansEnteteNiVariablesOtees()
        Villes()
        Executer("Proc EXPORT; Table WORK.VILLES; Fichier Nom = 'tri' NoHeader; By POP; Keep NOM; Finproc;")
        Assert.Equal({"Brest", "Lyon", "Paris"}, File.ReadAllLines(Fonctions.RenvoiFichier("WORK.tri", ".txt", False)).Select(Function(L) L.Trim).ToArray)
        Assert.True(File.Exists(Fonctions.RenvoiFichier("WORK.VILLES", ".selrazo", False)))
        Assert.Equal("Lyon", Lit(Fonctions.RenvoiFichier("WORK.VILLES", ".selrazo", False))(0)(0).Trim)
    End Sub

    <Fact>
    Public Sub DbfExporteePuisImporteeCommeLAssistant()
        Villes()
        Executer("Proc EXPORT; Table WORK.VILLES; Fichier Nom = 'villes' Librairie = WORK Extension = DBF; Finproc;")
        Dim Dbf As String = Fonctions.RenvoiFichier("WORK.villes", ".dbf", False)
        Executer(Modele("ImportDBF", "##SORTIE##", "WORK.RELUE", "##SOURCE##", Fonctions.Get_Librairie_Dot_Nom_FromFile(Dbf)))
        Assert.Equal({"Lyon|513,3", "Brest|139", "Paris|2133"}, Textes(Lit(Fonctions.RenvoiFichier("WORK.RELUE", ".selrazo", False))))
    End Sub

    ''' <summary>
    ''' A negative number and an accented name, written in code page 1252 by the export, come back whole.
    ''' </summary>
    <Fact>
    Public Sub DbfRelueGardeLesNegatifsEtLesAccents()
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("VILLES", ".selrazo", False)
        Dim V As New MyVariables
        V.Add("NOM", "C", "", "Nom", 10)
        V.Add("SOLDE", "N", "", "Solde")
        T.InitTab(V)
        V.SetValues({"Évry", "-3,5"})
        T.RempliTab(V, False)
        T.RempliFin()
        T.CloseTable()
        Executer("Proc EXPORT; Table WORK.VILLES; Fichier Nom = 'villes' Librairie = WORK Extension = DBF; Finproc;")
        Dim Dbf As String = Fonctions.RenvoiFichier("WORK.villes", ".dbf", False)
        Executer(Modele("ImportDBF", "##SORTIE##", "WORK.RELUE", "##SOURCE##", Fonctions.Get_Librairie_Dot_Nom_FromFile(Dbf)))
        Assert.Equal({"Évry|-3,5"}, Textes(Lit(Fonctions.RenvoiFichier("WORK.RELUE", ".selrazo", False))))
    End Sub

    <Fact>
    Public Sub XlsExporteePuisRelueParExcelDataReader()
        Villes()
        Executer("Proc EXPORT; Table WORK.VILLES; Fichier Nom = 'villes' Librairie = WORK Extension = XLS; Finproc;")
        Dim Xls As String = Fonctions.RenvoiFichier("WORK.villes", ".xls", False)
        Dim Feuille As String = SELRAZO.Data.Access.MyDataAccessExcel.AssistantImportExcel(Xls).Feuille
        Executer(Modele("ImportExcel", "##SORTIE##", "WORK.RELUE", "##SOURCE##", Fonctions.Get_Librairie_Dot_Nom_FromFile(Xls),
                        "##NOMS##", "NomsDansPremiereLigne", "##FEUILLE##", "Feuille = '" & Feuille & "'"))
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier("WORK.RELUE", ".selrazo", False)
        Assert.Equal("NOM", T.VariablesAttributs()(0).Nom)
        Assert.Equal({"Lyon|513,3", "Brest|139", "Paris|2133"}, Textes(Lit(T.Fichier)))
    End Sub

    ''' <summary>
    ''' The connection to the local MariaDB: tests/mariadb.env, which .ci/run also reads.
    ''' </summary>
    Friend Shared Function MariaDB() As Dictionary(Of String, String)
        Return File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mariadb.env")).Where(Function(L) L.Contains("=") And Not L.StartsWith("#")).
            ToDictionary(Function(L) L.Substring(0, L.IndexOf("=")), Function(L) L.Substring(L.IndexOf("=") + 1))
    End Function

    <Fact>
    Public Sub RequeteSqlSurMariaDBCommeLAssistantEtDansUneBase()
        Dim M As Dictionary(Of String, String) = MariaDB()
        Using Cn As New MySql.Data.MySqlClient.MySqlConnection("Server=" & M("SERVEUR") & ";Database=" & M("BASE") & ";Uid=" & M("UTILISATEUR") & ";Pwd=" & M("MOTDEPASSE"))
            Cn.Open()
            Dim Cmd As MySql.Data.MySqlClient.MySqlCommand = Cn.CreateCommand
            Cmd.CommandText = "DROP TABLE IF EXISTS villes" : Cmd.ExecuteNonQuery()
            Cmd.CommandText = "CREATE TABLE villes (nom VARCHAR(20), pop DOUBLE)" : Cmd.ExecuteNonQuery()
            Cmd.CommandText = "INSERT INTO villes VALUES (@nom, @pop)"
            For Each V As Object() In {New Object() {"Lyon", 513.3}, New Object() {"Brest", 139.0}, New Object() {"Paris", 2133.0}}
                Cmd.Parameters.Clear()
                Cmd.Parameters.AddWithValue("@nom", V(0))
                Cmd.Parameters.AddWithValue("@pop", V(1))
                Cmd.ExecuteNonQuery()
            Next
        End Using

        Executer(Modele("SQL", "##SORTIE##", "WORK.MYSQL", "##PILOTE##", "MYSQL", "##HEADER##", "", "##BASE##", "Nom = '" & M("BASE") & "'",
                        "##SERVEUR##", "Serveur = '" & M("SERVEUR") & "'", "##USER##", "Utilisateur = '" & M("UTILISATEUR") & "'", "##PWD##", "MotDePasse = '" & M("MOTDEPASSE") & "'",
                        "##CONNEXION##", "", "##TABLE##", "", "##TEXTE##", "Texte = 'Select nom, pop From villes Where nom <> \'Brest\' Order By pop'"))
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier("WORK.MYSQL", ".selrazo", False)
        Assert.Equal({"NOM", "POP"}, {T.VariablesAttributs()(0).Nom, T.VariablesAttributs()(1).Nom})
        Assert.Equal({"Lyon|513,3", "Paris|2133"}, Textes(Lit(T.Fichier)))

        ' IMPORT TABLE of a DATABASE step hands the same query to PROC SQL.
        NouvellesBases()
        Dim Dossier As String = Path.Combine(D, "Geo")
        Directory.CreateDirectory(Dossier)
        Sql("CREATE DATABASE GEO PATH '" & Dossier & "'", "USE GEO",
            "IMPORT TABLE GRANDES SELECT nom FROM villes WHERE pop > 200 DRIVER MYSQL SERVER " & M("SERVEUR") & " BASE " & M("BASE") &
            " USER '" & M("UTILISATEUR") & "' PASSWORD '" & M("MOTDEPASSE") & "'", "SELECT NOM FROM GRANDES ORDER BY NOM")
        Assert.Equal({"Lyon", "Paris"}, Resultat().Select(Function(L) L(0).Trim).ToArray)

        ' A refused connection stops the procedure with its message.
        Dim Ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Executer("Proc SQL; CreateTable WORK.X; Pilote MYSQL; Serveur " & M("SERVEUR") &
            "; Base " & M("BASE") & "; Utilisateur " & M("UTILISATEUR") & "; MotDePasse faux; Select *; From villes; Finproc;"))
        Assert.Contains("connexion", Ex.Message)
    End Sub

    ''' <summary>
    ''' The columns of a table that the MariaDB base of tests/mariadb.env does not hold: none.
    ''' </summary>
    <Fact>
    Public Sub LesColonnesDUneTableMySQLAbsenteSontVides()
        Dim M As Dictionary(Of String, String) = MariaDB()
        Dim Bdd As New Access.MyDataAccessMySQL With {.Server = M("SERVEUR"), .Base = M("BASE"), .User = M("UTILISATEUR"), .PassWord = M("MOTDEPASSE")}
        Assert.Empty(Bdd.ListeColonnes("absente"))
    End Sub

    ''' <summary>
    ''' A connection to an Oracle base where its data provider is not installed: refused, and the program goes on.
    ''' </summary>
    <Fact>
    Public Sub UneConnexionOracleSansSonPiloteEstRefusee()
        Assert.False(New Access.MyDataAccessOracle With {.Base = "XE"}.Connexion())
    End Sub

    ''' <summary>
    ''' my.ini written from its template my_saved.ini for the bundled MySQL server: every line, the section first, with
    ''' basedir under the program's folder.
    ''' </summary>
    <Fact>
    Public Sub MyIniGardeChaqueLigneDeSonModele()
        Directory.CreateDirectory(Path.Combine(D, "mysql"))
        File.WriteAllLines(Path.Combine(D, "my_saved.ini"), {"[mysqld]", "basedir=C:/Selrazo/mysql/", "port=3306"})
        Declarations.MySQL.CreateFileMyINI()
        Assert.Equal({"[mysqld]", "basedir=" & D & "/mysql/", "port=3306"}, File.ReadAllLines(Path.Combine(D, "mysql", "my.ini")))
    End Sub

    ''' <summary>
    ''' The code the attribute wizards (AssistMMT, AssistMMT2) write: PROC ATTRIBUTS2.
    ''' </summary>
    <Fact>
    Public Sub Attributs2CommeLAssistant()
        Villes()
        Executer("Proc ATTRIBUTS2 ;" & vbCrLf & "  Table 'WORK.VILLES' ;" & vbCrLf & "  TabOut 'WORK.VILLES2' ;" & vbCrLf &
                 "  Label Nom = 'POP' Label = 'Habitants (milliers)' ;" & vbCrLf &
                 "  Renommer AncienNom = 'NOM' NouveauNom = 'VILLE' ;" & vbCrLf &
                 "  Ajouter Nom = 'PAYS' Type = C Longueur = 2 Label = 'Pays' ValeurDefaut = 'FR' ;" & vbCrLf & "Finproc ;")
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier("WORK.VILLES2", ".selrazo", False)
        Dim V As MyVariables = T.VariablesAttributs()
        Assert.Equal({"VILLE", "POP", "PAYS"}, {V(0).Nom, V(1).Nom, V(2).Nom})
        Assert.Equal("Habitants (milliers)", V(1).Label)
        Assert.Equal({"Lyon|513,3|FR", "Brest|139|FR", "Paris|2133|FR"}, Textes(Lit(T.Fichier)))
    End Sub

    ''' <summary>
    ''' A file or table that is not there stops IMPORT and EXPORT with a message naming it.
    ''' </summary>
    <Fact>
    Public Sub ImportEtExportRefusentCeQuiManque()
        Dim Ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() Executer("Proc IMPORT; Table WORK.X; Fichier Nom = 'WORK.absent.csv'; Finproc;"))
        Assert.Contains("absent.csv", Ex.Message)
        Ex = Assert.ThrowsAny(Of Exception)(Sub() Executer("Proc EXPORT; Table WORK.ABSENTE; Fichier Nom = 'x'; Finproc;"))
        Assert.Contains("ABSENTE", Ex.Message)
        Assert.Throws(Of InvalidCastException)(Sub() Executer("Proc IMPORT; Table WORK.X; Feuille 1; Finproc;"))
    End Sub
End Class
