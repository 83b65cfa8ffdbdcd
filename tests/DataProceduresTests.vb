' Every test here gets its own empty data folder under the temp path, with the thread culture set
' to fr-FR and the configuration reloaded for that folder. A new language object is created, and
' its InfoLog messages are collected in Journal. Tests build tables with scripts through Execute,
' which fails as soon as any logged line starts with "ERREUR". Tests then read the results back
' through Lignes and Noms. Dispose removes the log handler so that a later instance's scripts no
' longer add to this journal.
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports SELRAZO.Config
Imports SELRAZO.Config.Configuration
Imports SELRAZO.Data
Imports Selrazo.Langage
Imports Xunit

''' <summary>
''' The data procedures as a script runs them (TextPRG.Compile, as `Cynorel.exe file.mat 1` does),
''' and the controls of the data, query and export windows, in a new data folder (the libraries of
''' a new install, TEMP added as the start adds it), numbers read with a comma (fr-FR).
''' </summary>
<Collection("Config")>
Public Class DataProceduresTests
    Implements IDisposable

    ''' <summary>
    ''' Root of this instance's data folder; the Guid makes it unique, so tests never see each
    ''' other's tables.
    ''' </summary>
    Private ReadOnly D As String
    ''' <summary>
    ''' Collects every InfoLog line for the whole test; it is never cleared, so an error logged by
    ''' an earlier script also fails every later Execute in the same test.
    ''' </summary>
    Private ReadOnly Journal As New List(Of String)

    Public Sub New()
        ' Both the current thread and threads created later use fr-FR, which is why a script's POP
        ' = 513.3 reads back as "513,3".
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture
        D = Path.Combine(Path.GetTempPath(), "SelrazoProcs_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        ' Both root fields point at the new folder, and the library list is emptied, before the
        ' configuration is loaded.
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        ' The Temp directory must exist before it is registered both as the TEMP library and as
        ' RepTemp.
        Directory.CreateDirectory(Path.Combine(D, "Temp"))
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(D, "Temp"))
        Déclarations.RepTemp = Path.Combine(D, "Temp")
        MyCONFIG.LoadProcedures()
        LangageTests.DeclareBases()
        m_FonctionsDivers.TextPRG = New ClasseLangage
        ' Subscribing after the language object is replaced hooks the log of the object the
        ' scripts will run on.
        AddHandler TextPRG.InfoLog, AddressOf Journal.Add
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler TextPRG.InfoLog, AddressOf Journal.Add
    End Sub

    ''' <summary>
    ''' Runs a script and checks that it logged no error.
    ''' </summary>
    Private Sub Execute(ByVal Script As String)
        TextPRG.Compile(Script)
        ' Lines that are Nothing are skipped before StartsWith is called on them.
        Assert.Empty(Journal.Where(Function(l) l IsNot Nothing AndAlso l.StartsWith("ERREUR")))
    End Sub

    ''' <summary>
    ''' Reads rows 1 to N and joins each row's trimmed values with "|", so a padded value still
    ''' compares equal; the Lyon row gives "Lyon|513,3".
    ''' </summary>
    Private Shared Function Lignes(ByVal Table As String) As String()
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier(Table, ".selrazo", False)
        Dim R As New List(Of String)
        For i As Integer = 1 To T.N
            R.Add(String.Join("|", T.RecupLigneTexte(i).Select(Function(v) v.Trim)))
        Next
        T.CloseTable()
        Return R.ToArray
    End Function

    ''' <summary>
    ''' The variable list is kept after the table is closed and only its names are returned, in
    ''' column order.
    ''' </summary>
    Private Shared Function Noms(ByVal Table As String) As String()
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier(Table, ".selrazo", False)
        Dim V As Selrazo.Parseur.MyVariables = T.VariablesAttributs()
        T.CloseTable()
        Return Enumerable.Range(0, V.Count).Select(Function(i) V(i).Nom).ToArray
    End Function

    ''' <summary>
    ''' Builds Work.Villes with three rows, in the order Lyon, Brest, Paris.
    ''' </summary>
    Private Sub Villes()
        Execute("Tab Work.Villes ; Length NOM = 10 ;" &
                "  NOM = 'Lyon' ; POP = 513.3 ; Stock ; NOM = 'Brest' ; POP = 139 ; Stock ; NOM = 'Paris' ; POP = 2133 ; Stock ; FinTab ;")
    End Sub

    <Fact>
    Public Sub ProcSqlPiloteTexteLitUnCsv()
        ' Semicolon separator and comma decimals, with a header line that the Header option on the
        ' connection reads as column names.
        File.WriteAllText(Fonctions.RenvoiFichier("Work.villes", ".csv", False), "NOM;POP" & vbCrLf & "Lyon;513,3" & vbCrLf & "Brest;139" & vbCrLf)
        ' The connection names the file with its library prefix, while the query names it by its
        ' bare file name.
        Execute("Proc SQL ; CreateTable Work.Lue ; Pilote TEXT ; Connexion Nom = 'Work.villes.csv' Header ;" &
                "  Requete Texte = 'select * from [villes.csv]' ; Finproc ;")
        Assert.Equal({"NOM", "POP"}, Noms("Work.Lue"))
        Assert.Equal({"Lyon|513,3", "Brest|139"}, Lignes("Work.Lue"))
    End Sub

    ''' <summary>
    ''' The CSV that the export assistant writes (comma separator) read back by the import
    ''' assistant's PROC IMPORT (separator ',', names in the file).
    ''' </summary>
    <Fact>
    Public Sub CsvExporteePuisImporteeDonneLesMemesLignes()
        Villes()
        Execute("Proc EXPORT ; Table WORK.Villes ; Fichier Nom = 'villes' Librairie = WORK Extension = CSV" & vbCrLf & "  Separateur = 'COMMA' ; Finproc ;")
        ' The separator ',' matches the COMMA separator that the export used, so the three rows
        ' come back unchanged.
        Execute("Proc IMPORT ; Table WORK.Relue ; Fichier Nom = 'WORK.villes.csv'" & vbCrLf & "  SeparateurVar =','" & vbCrLf & "  NomsDansFichier" & vbCrLf & " LongueurScan = 1000 ; Finproc ;")
        Assert.Equal({"NOM", "POP"}, Noms("Work.Relue"))
        Assert.Equal({"Lyon|513,3", "Brest|139", "Paris|2133"}, Lignes("Work.Relue"))
    End Sub

    ''' <summary>
    ''' A name typed letter by letter in the export assistant's file box sets what Parcourir sets.
    ''' </summary>
    <Fact>
    Public Sub NomTapeDansLAssistantExport()
        Using S As New EXCELSauve
            Dim Base As Control = S.Controls.Find("Base", True).Single
            Dim Nom As String = "WORK.carres.csv"
            ' Setting each prefix in turn raises a text change for every typed letter, as typing
            ' would, before the final split into library, name and extension is checked.
            For i As Integer = 1 To Nom.Length
                Base.Text = Nom.Substring(0, i)
            Next
            Assert.Equal({"WORK", "carres", "csv"}, {S.Librairie, S.Nom, S.Ext})
        End Using
    End Sub

    <Fact>
    Public Sub ProcCreationTableAvecSesLignes()
        Execute("Proc CreationTable ;" & vbCrLf & "  Nom Villes ;" & vbCrLf & "  Lib Work ;" & vbCrLf & "  ListeVars NOM POP ;" & vbCrLf &
                "  Tableau ;" & vbCrLf & "  Lyon 513,3 ;" & vbCrLf & "  Brest 139 ;" & vbCrLf & "  FinTableau ;" & vbCrLf & "Finproc ;")
        Assert.Equal({"NOM", "POP"}, Noms("Work.Villes"))
        Assert.Equal({"Lyon|513,3", "Brest|139"}, Lignes("Work.Villes"))
    End Sub

    <Fact>
    Public Sub ProcAttributsRenommeEtAjoute()
        Villes()
        Execute("Proc Attributs ; Table Fichier = 'Work.Villes' ; Sortie Fichier = 'Work.Villes2' ;" &
                "  Renommer AncienNom = 'NOM' NouveauNom = 'VILLE' ;" &
                "  Ajouter Nom = 'PAYS' Type = C Longueur = 2 ValeurDefaut = 'FR' ; Finproc ;")
        Assert.Equal({"VILLE", "POP", "PAYS"}, Noms("Work.Villes2"))
        Assert.Equal({"Lyon|513,3|FR", "Brest|139|FR", "Paris|2133|FR"}, Lignes("Work.Villes2"))
    End Sub

    ''' <summary>
    ''' The query assistant (Données > Requête SQL, shown as a dialog) on a MySQL base, the base of
    ''' tests/mariadb.env that .ci/run makes: Connexion lists its tables, Lancer runs the query it
    ''' writes and gives the window under it back.
    ''' </summary>
    <Fact>
    Public Sub AssistantRequeteMySQLListeLesTablesEtLance()
        ' Keeps lines that contain "=" and don't start with "#". The key is the text before the
        ' first "=" and the value is everything after it, so "MOTDEPASSE=a=b" gives "a=b".
        Dim M As Dictionary(Of String, String) = File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mariadb.env")).
            Where(Function(L) L.Contains("=") And Not L.StartsWith("#")).ToDictionary(Function(L) L.Split("="c)(0), Function(L) L.Substring(L.IndexOf("=") + 1))
        Using Cn As New MySql.Data.MySqlClient.MySqlConnection("Server=" & M("SERVEUR") & ";Database=" & M("BASE") & ";Uid=" & M("UTILISATEUR") & ";Pwd=" & M("MOTDEPASSE"))
            Cn.Open()
            Dim Cmd As MySql.Data.MySqlClient.MySqlCommand = Cn.CreateCommand
            ' Drops and recreates the communes table with one row, so the expected result doesn't
            ' depend on earlier runs.
            Cmd.CommandText = "DROP TABLE IF EXISTS communes" : Cmd.ExecuteNonQuery()
            Cmd.CommandText = "CREATE TABLE communes (nom VARCHAR(20))" : Cmd.ExecuteNonQuery()
            Cmd.CommandText = "INSERT INTO communes VALUES ('Lyon')" : Cmd.ExecuteNonQuery()
        End Using
        Dim Tables As String() = Nothing
        ' ShowDialog blocks, so the form is filled from a timer whose tick runs inside the
        ' dialog's message loop.
        Using Maman As New Form, R As New AssistREQ, Minuteur As New System.Windows.Forms.Timer With {.Interval = 200}
            AddHandler R.Compile, Sub(Code) TextPRG.Compile(Code)
            AddHandler Minuteur.Tick, Sub()
                                          ' Stopped first so the tick runs only once.
                                          Minuteur.Stop()
                                          Dim T As Control = R.Controls.Find("TabSQL1", True).Single
                                          Dim Champ = Function(Nom As String) T.Controls.Find(Nom, True).Single
                                          Champ("Pilote").Text = "MYSQL"
                                          Champ("Serveur").Text = M("SERVEUR")
                                          Champ("Base").Text = M("BASE")
                                          Champ("ID").Text = M("UTILISATEUR")
                                          Champ("PWD").Text = M("MOTDEPASSE")
                                          DirectCast(Champ("Button3"), System.Windows.Forms.Button).PerformClick()
                                          ' The table list is captured right after Button3 is
                                          ' clicked, while the dialog is still open.
                                          Tables = DirectCast(Champ("Liste"), Selrazo.Windows.Forms.ListView).Items.Cast(Of ListViewItem).Select(Function(I) I.Text).ToArray
                                          Champ("From").Text = "communes"
                                          Champ("TableSELRAZO").Text = "Work.Communes"
                                          ' More than one Button2 exists; only the one outside
                                          ' TabSQL1 is clicked, and Single fails if there is not
                                          ' exactly one.
                                          R.Controls.Find("Button2", True).OfType(Of System.Windows.Forms.Button).Single(Function(B) Not T.Contains(B)).PerformClick()
                                      End Sub
            ' The owner-like form is shown first so the test can check that it is enabled again
            ' after the dialog closes.
            Maman.Show()
            Minuteur.Start()
            R.ShowDialog()
            Assert.Contains("communes", Tables)
            Assert.True(Maman.Enabled)
        End Using
        Assert.Equal({"NOM"}, Noms("Work.Communes"))
        Assert.Equal({"Lyon"}, Lignes("Work.Communes"))
    End Sub

    ''' <summary>
    ''' The table of a GPS trace's attributes opens in the light data control (from a Linux path).
    ''' </summary>
    <Fact>
    Public Sub ControleDeDonneesOuvreUneTable()
        Villes()
        Dim F As String = Fonctions.RenvoiFichier("Work.Villes", ".selrazo", False)
        Using C As New DonneeControlLight
            ' The control must report back exactly the path it was given.
            C.OuvreDonnees(F)
            Assert.Equal(F, C.Fichier())
            C.Close()
        End Using
    End Sub
End Class
