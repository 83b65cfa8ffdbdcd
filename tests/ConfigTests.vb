' Exercises the configuration held in the shared Déclarations module: round trips of the config
' XML, procedure options, macros and symbol files, plus message lookup by culture, value
' splitting, path checks and licence-key refusal. Tests that write files first call DossierVide,
' so that Load, Save and the subroutine calls work inside a fresh temporary folder. The "Config"
' collection keeps xUnit from running these tests in parallel over that shared state.
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Config.Formats.MIS
Imports Selrazo.Config.Symboles
Imports Xunit

''' <summary>
''' Config keeps its state in the shared module Déclarations: these tests run one after another.
''' </summary>
<Collection("Config")>
Public Class ConfigTests

    ''' <summary>
    ''' Points the program's folder (AppRacine) and its data folder at a new empty folder.
    ''' </summary>
    Private Shared Function DossierVide() As String
        ' The "N" format gives 32 hex digits without hyphens, so each call makes a distinct folder
        ' and no test sees another's files.
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoConfig_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        ' Both roots must name D: the config file and the DonneesSources folder that the tests
        ' check are expected under it.
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Return D
    End Function

    <Fact>
    Public Sub LoadEcritLesDefautsPuisLesRelit()
        Dim D As String = DossierVide()
        Dim C As MyCONFIG = Déclarations.CONFIG
        ' Emptied so that the SOURCES entry checked below can only come from this Load.
        C.GENERAL.mLibs.Clear()
        ' In an empty folder, Load writes Cynorel.Config.xml with its defaults and creates
        ' DonneesSources, as the next assertions check.
        MyCONFIG.Load()
        Assert.True(File.Exists(Path.Combine(D, "Cynorel.Config.xml")))
        Assert.True(Directory.Exists(Path.Combine(D, "DonneesSources")))
        Dim Sources As String = C.GENERAL.mLibs("SOURCES")
        Assert.Equal(Path.Combine(D, "DonneesSources"), Sources)

        ' Changed before Save, so the reload must return "serveur", while the values changed after
        ' Save must come back as they were written.
        C.GENERAL.Server = "serveur"
        MyCONFIG.Save()

        ' Every section is read back, the last one (EDITEUR) included.
        C.GENERAL.Server = "autre"
        C.GENERAL.mLibs.Clear()
        C.GENERAL.LastDirectoryVisited = "ailleurs"
        C.GENERAL.JournalHeight = 1
        C.CARTE.ToolZoomLocation = New Point(1, 2)
        C.GRAPH.SchemaDefaut = "autre"
        C.EDITEUR.mIsNum = False
        MyCONFIG.Load()
        Assert.Equal(Sources, C.GENERAL.mLibs("SOURCES"))
        Assert.Equal(Sources, C.GENERAL.LastDirectoryVisited)
        Assert.Equal("serveur", C.GENERAL.Server)
        ' The in-memory value 1 is replaced by the saved 200, which shows the file wins over
        ' memory.
        Assert.Equal(200, C.GENERAL.JournalHeight)
        Assert.Equal(Point.Empty, C.CARTE.ToolZoomLocation)
        Assert.Equal("Pastels", C.GRAPH.SchemaDefaut)
        Assert.True(C.EDITEUR.mIsNum)
    End Sub

    <Fact>
    Public Sub ProcConfigChangeLesStylesEtEnregistre()
        Dim D As String = DossierVide()
        MyCONFIG.LoadProcedures()
        ' Cloned so that AddLignes does not change the CONFIG template kept in mProcs; the second
        ' check clones it again for a clean copy.
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("CONFIG").Clone(), MyProc)
        ' The quoted value keeps its space and loses its quotes, giving "Barres rouges" below.
        Options.AddLignes(New String() {"GRAPH SCHEMA=Automne BARRES='Barres rouges'", "CARTE LEGENDE=Sobre"})
        ' SetProcOptions applies the options and also writes them to the config file, which is why
        ' "Automne" appears in the XML.
        Déclarations.CONFIG.SetProcOptions(Options)
        Assert.Equal("Automne", Déclarations.CONFIG.GRAPH.SchemaDefaut)
        Assert.Equal("Barres rouges", Déclarations.CONFIG.GRAPH.Barres)
        Assert.Equal("Sobre", Déclarations.CONFIG.CARTE.Legende)
        Assert.Contains("Automne", File.ReadAllText(Path.Combine(D, "Cynorel.Config.xml")))

        ' An argument the template does not hold is refused.
        Options = CType(Déclarations.CONFIG.GENERAL.mProcs("CONFIG").Clone(), MyProc)
        Assert.Throws(Of InvalidCastException)(Sub() Options.AddLignes(New String() {"GRAPH COULEUR=Rouge"}))
    End Sub

    <Fact>
    Public Sub MacrosCopieesPuisEnregistrees()
        Dim D As String = DossierVide()
        MyCONFIG.LoadSubroutines()
        Assert.True(File.Exists(Path.Combine(D, "Config", "Subroutines.xml")))
        Dim Macros As MySubRoutines = Déclarations.CONFIG.EDITEUR.FoncMacros
        ' Added as "Carre" but read back as "carre" below, so the lookup ignores case.
        Macros.Add("Carre", "x*x", New String() {"x"}, "carré de x")
        Macros.Clear()
        ' Clear empties the collection in memory, so the body found afterwards can only have come
        ' from Subroutines.xml.
        MyCONFIG.OpenSubroutines()
        Assert.Equal("x*x", Macros("carre").CorpsDeLaSubroutine)
        ' Removed because the macros collection is shared with later tests.
        Macros.Remove("Carre")
    End Sub

    <Fact>
    Public Sub TextesSelonLaLangue()
        ' Saved here and restored in Finally, so a failing assertion cannot leave later tests in
        ' another language.
        Dim Culture As String = Déclarations.CONFIG.GENERAL.Culture
        Try
            Déclarations.CONFIG.GENERAL.Culture = "en-US"
            Assert.Equal("Yes", Déclarations.LANGMESSAGES.GetStringByNumber("Oui"))
            Déclarations.CONFIG.GENERAL.Culture = "fr-FR"
            Assert.Equal("Oui", Déclarations.LANGMESSAGES.GetStringByNumber("Oui"))
            ' A missing item shows its key.
            Assert.Equal("Config.999", Déclarations.LANGMESSAGES.GetStringByNumber("Config.999"))
        Finally
            Déclarations.CONFIG.GENERAL.Culture = Culture
        End Try
    End Sub

    ''' <summary>
    ''' The messages of a first start (licence key, licence level, update, databases) and of the
    ''' CSV join read as sentences in both languages, not as their keys.
    ''' </summary>
    <Fact>
    Public Sub MessagesDuPremierDemarrageRedigesDansLesDeuxLangues()
        Dim Culture As String = Déclarations.CONFIG.GENERAL.Culture
        ' A separate manager of message type also follows GENERAL.Culture.
        Dim Messages As New MyLangueManager(MyLangueManager.TypeLang.Message)
        Try
            For Each Id As String In {"Config.9", "Config.1", "Config.2", "Mother.10", "Mother.11", "Config.22", "Carte.126"}
                Déclarations.CONFIG.GENERAL.Culture = "fr-FR"
                Dim Fr As String = Messages.GetStringByNumber(Id)
                Déclarations.CONFIG.GENERAL.Culture = "en-US"
                Dim En As String = Messages.GetStringByNumber(Id)
                Assert.NotEqual(Id, Fr)
                Assert.NotEqual(Id, En)
                Assert.NotEqual(Fr, En)
            Next
            ' The loop ends in en-US; the extra arguments "n","2" put 2 into the message, giving
            ' "step 2".
            Assert.Equal("Error while loading the databases (step 2)", Messages.GetStringByNumber("Mother.14", "n", "2"))
        Finally
            Déclarations.CONFIG.GENERAL.Culture = Culture
        End Try
    End Sub

    <Fact>
    Public Sub DecoupageHorsGuillemetsEtParentheses()
        ' Commas inside quotes or parentheses do not split, and the quotes stay: a | 'x,y' |
        ' f(b,c) | d.
        Dim T As MyStringArray = MyCodeFonctions.GetArrayValues("a,'x,y',f(b,c),d", ",")
        Assert.Equal(4, T.Count)
        Assert.Equal("'x,y'", T(1))
        Assert.Equal("f(b,c)", T(2))
    End Sub
    <Fact>
    Public Sub CheminsDeTablesEtDeCartesAcceptes()
        Dim D As String = Path.GetTempPath()
        ' A digit inside the name is accepted, while the rejection of "2France.msh" below shows a
        ' leading digit is not.
        Assert.True(Fonctions.IsValidePathMSHorSELRAZO(Path.Combine(D, "Communes_2.selrazo")))
        Assert.True(Fonctions.IsValidePathMSHorSELRAZO(Path.Combine(D, "France.msh")))
        Assert.False(Fonctions.IsValidePathMSHorSELRAZO(Path.Combine(D, "2France.msh")))
        ' Without a folder, the name alone is refused.
        Assert.False(Fonctions.IsValidePathMSHorSELRAZO("France.msh"))
    End Sub

    <Fact>
    Public Sub SymboleEnregistreReluEtDessine()
        Dim D As String = DossierVide()
        Dim S As New MySymbole
        Dim P As New MySymboleItemPolygone
        P.Points.AddPoint(0, 0, False)
        P.Points.AddPoint(40, 0, False)
        P.Points.AddPoint(40, 40, False)
        P.Back.Back.Col1 = Color.FromArgb(200, 10, 20)
        P.Back.Back.IsDegrade = True
        P.Back.Back.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Radial
        S.Add(P)
        Dim T As New MySymboleItemTexte
        T.Points.AddPoint(20, 30, False)
        T.Texte.MacroTexte = "Nord"
        T.Texte.ForeColor = Color.Blue
        T.Texte.IsArc = True
        S.Add(T)
        Dim Fichier As String = Path.Combine(D, "essai.mis")
        Dim W As New MyMIS
        ' Written by one MyMIS and read by a fresh one, so the checks below can only pass on what
        ' was saved to the file.
        W.SaveSymbol(Fichier, S)

        Dim R As New MyMIS
        R.Lance(Fichier)
        Assert.Equal(2, R.Symbol.Count)
        Dim P2 As MySymboleItemPolygone = DirectCast(R.Symbol(0), MySymboleItemPolygone)
        Assert.Equal(3, P2.Points.mOp.Count)
        ' Compared by ARGB, because Color equality also compares the known-color name, which a
        ' read-back color may lack.
        Assert.Equal(Color.FromArgb(200, 10, 20).ToArgb, P2.Back.Back.Col1.ToArgb)
        Assert.Equal(MyBackground.MyInterieur.TypeDegrade.Radial, P2.Back.Back.BackDegrade)
        Dim T2 As MySymboleItemTexte = DirectCast(R.Symbol(1), MySymboleItemTexte)
        ' The text set through MacroTexte is read back as Texte.
        Assert.Equal("Nord", T2.Texte.Texte)
        Assert.Equal(Color.Blue.ToArgb, T2.Texte.ForeColor.ToArgb)
        Assert.True(T2.Texte.IsArc)

        ' The text, drawn along its arc, leaves blue pixels.
        Using B As New Bitmap(100, 100), G As Graphics = Graphics.FromImage(B)
            G.Clear(Color.White)
            T2.Draw(G)
            Dim Bleus As Integer = 0
            For x As Integer = 0 To 99
                For y As Integer = 0 To 99
                    Dim C As Color = B.GetPixel(x, y)
                    ' B above 150 with R below 100 counts blue and anti-aliased bluish pixels; the
                    ' white background (R = 255) never counts.
                    If C.B > 150 AndAlso C.R < 100 Then Bleus += 1
                Next
            Next
            Assert.True(Bleus > 0)
        End Using
    End Sub
    <Fact>
    Public Sub UneCleInventeeEstRefusee()
        Assert.False(MyLicenceProvider.IsValidCompletIllimite("ABCDEFGHIJKLMNOPQRSTUVWXYZ"))
        ' The empty string is refused too.
        Assert.False(MyLicenceProvider.IsValidCompletIllimite(""))
        Assert.False(MyLicenceProvider.IsValidModuleGeocodage("ABCDEFGHIJKLMNOPQRSTUVWXYZ"))
    End Sub
End Class
