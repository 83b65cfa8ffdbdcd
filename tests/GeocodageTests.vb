Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Data
Imports Selrazo.Geocodage
Imports Selrazo.Geocodage.Procedures
Imports Selrazo.Langage
Imports Selrazo.Parseur
Imports Xunit

''' <summary>
''' Geocoding in the TEMP library of a new data folder, in the fr-FR culture the program reads numbers in (Config
''' keeps its state in a shared module: these tests run one after another). The web services are answered by the
''' stand-in server (ServeurLocal).
''' </summary>
<Collection("Config")>
Public Class GeocodageTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "geocodage-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        ' The Temp folder Load makes: a TEMP folder beside it would be the same one under MONO_IOMAP.
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(Dossier, "Temp"))
        ' Its sorts and TAB steps go to the script language, as the program hands them on.
        LangageTests.DeclareBases()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = Culture
        Directory.Delete(Dossier, True)
    End Sub

    ''' <summary>
    ''' A table of text columns written with the program's table code.
    ''' </summary>
    Private Shared Sub Table(ByVal Nom As String, ByVal Colonnes() As String, ByVal ParamArray Lignes()() As String)
        Dim Vars As New MyVariables
        For Each C As String In Colonnes
            Vars.Add(C, MyVariable.TypeDeVariable.C, "", "", 40)
        Next
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier(Nom, ".selrazo", False)
        T.InitTab(Vars)
        For Each L As String() In Lignes
            Vars.SetValues(L)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' The rows of a table, each as column name → value.
    ''' </summary>
    Private Shared Function Lignes(ByVal Nom As String) As List(Of Dictionary(Of String, String))
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier(Nom, ".selrazo", False)
        Dim Vars As MyVariables = T.VariablesAttributs
        Dim L As New List(Of Dictionary(Of String, String))
        For i As Integer = 1 To T.N
            Dim Champs() As String = T.RecupLigneTexte(i)
            Dim D As New Dictionary(Of String, String)
            For j As Integer = 0 To Vars.Count - 1
                D(Vars.Item(j).Nom) = Champs(j)
            Next
            L.Add(D)
        Next
        T.CloseTable()
        Return L
    End Function

    Private Shared Function ProcGeocodage(ByVal ParamArray Options() As String) As ClasseProcGEOCODAGE
        Dim Proc As New ClasseProcGEOCODAGE
        AddHandler Proc.Compile, AddressOf TextPRG.Compile
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GEOCODAGE").Clone(), MyProc)
        P.AddLignes(Options)
        Proc.SetProcOptions(P)
        Return Proc
    End Function

    <Fact>
    Public Sub ProcGeocodageGivesEachTownTheCoordinatesOfTheTownTable()
        Table("TEMP.VILLES", {"VILLE", "CODE"}, {"Lyon", "69001"}, {"St-Étienne", "42000"}, {"Bordeaux", "33 000"}, {"Nulle-Part", "99999"})
        ProcGeocodage("Table Fichier='TEMP.VILLES'", "Type Commune_et_CodePostal", "Variables Commune=VILLE CodePostal=CODE",
                      "Sorties Geocode='TEMP.TROUVES' Rejets='TEMP.REJETES'")

        ' Sorted by postcode then name, as the join scans them.
        Dim Trouves = Lignes("TEMP.TROUVES")
        Assert.Equal({"Bordeaux", "St-Étienne", "Lyon"}, Trouves.Select(Function(L) L("VILLE")))
        Assert.Equal({"33063", "42218", "69123"}, Trouves.Select(Function(L) L("CODE_COMM")))
        Assert.Equal(4.3872, CDbl(Trouves(1)("LONGITUDE")), 4)
        Assert.Equal(45.4397, CDbl(Trouves(1)("LATITUDE")), 4)
        Assert.Equal({"Nulle-Part"}, Lignes("TEMP.REJETES").Select(Function(L) L("VILLE")))
    End Sub

    ''' <summary>
    ''' Without SORTIES the geocoded table takes the place of the input table.
    ''' </summary>
    <Fact>
    Public Sub ProcGeocodageWithoutSortiesGeocodesTheTableItself()
        Table("TEMP.VILLES", {"VILLE", "CODE"}, {"St-Étienne", "42000"})
        ProcGeocodage("Table Fichier='TEMP.VILLES'", "Type Commune_et_CodePostal", "Variables Commune=VILLE CodePostal=CODE")

        Dim Trouves = Lignes("TEMP.VILLES")
        Assert.Equal({"St-Étienne"}, Trouves.Select(Function(L) L("VILLE")))
        Assert.Equal(4.3872, CDbl(Trouves(0)("LONGITUDE")), 4)
    End Sub

    <Fact>
    Public Sub ProcGeocodageWithAnUnknownTypeStops()
        Table("TEMP.VILLES", {"VILLE"}, {"Lyon"})
        Dim Ex = Assert.Throws(Of InvalidCastException)(Sub() ProcGeocodage("Table Fichier='TEMP.VILLES'", "Type Canton", "Variables Commune=VILLE"))
        Assert.Contains("CANTON DE L'OPTION TYPE N'EXISTE PAS", Ex.Message.ToUpper)
    End Sub

    ''' <summary>
    ''' A postcode missing from the town table is rejected by the first pass; the second pass finds the town among
    ''' those of its department, as the geocoding window runs it.
    ''' </summary>
    <Fact>
    Public Sub SecondPassFindsTheTownInItsDepartment()
        Table("TEMP.ADRESSES", {"VILLE", "CODE"}, {"Paris", "75008"}, {"Nulle-Part", "99999"})
        Dim G As New MyGeocode
        AddHandler G.Compile, AddressOf TextPRG.Compile
        G.SetProperties(Fonctions.RenvoiFichier("TEMP.ADRESSES", ".selrazo", False), MyGeocode.TypeJoin.CommuneCP,
                        MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE, "", "", "VILLE", "CODE", "VILLE", "CODE", "", "", False)
        Assert.True(G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier))
        Assert.Equal(0, G.NbTrouves)
        ' The first pass's rejects lose their empty coordinates; the second pass gives them back.
        Assert.DoesNotContain("LONGITUDE", Lignes(MyGeocode.FICHIER_REJETS)(0).Keys)
        Assert.True(G.ExecuteGeocodeFile(MyGeocode.TypePassage.Deuxieme))

        Dim Trouves = Lignes(MyGeocode.FICHIER_OUT2)
        Assert.Equal({"Paris"}, Trouves.Select(Function(L) L("VILLE")))
        Assert.Equal(2.3522, CDbl(Trouves(0)("LONGITUDE")), 4)
        Assert.Equal({"Nulle-Part"}, Lignes(MyGeocode.FICHIER_REJETS).Select(Function(L) L("VILLE")))
    End Sub

    ''' <summary>
    ''' With the country SUISSE the towns are looked for in the Swiss town list.
    ''' </summary>
    <Fact>
    Public Sub SwissTownsAreFoundInTheSwissTownList()
        Table("TEMP.ADRESSES", {"VILLE", "CODE"}, {"Genève", "1201"}, {"Zurich", "8001"})
        Dim G As New MyGeocode
        AddHandler G.Compile, AddressOf TextPRG.Compile
        G.SetProperties(Fonctions.RenvoiFichier("TEMP.ADRESSES", ".selrazo", False), MyGeocode.TypeJoin.CommuneCP,
                        MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE, "", "", "VILLE", "CODE", "VILLE", "CODE", "SUISSE", "", False)
        Assert.True(G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier))

        Dim Trouves = Lignes(MyGeocode.FICHIER_OUT)
        Assert.Equal({"Genève", "Zurich"}, Trouves.Select(Function(L) L("VILLE")))
        Assert.Equal(6.1432, CDbl(Trouves(0)("LONGITUDE")), 4)
    End Sub

    <Fact>
    Public Sub ProcGeocodageFindsAnAddressThroughTheWebService()
        Using Serveur As New ServeurLocal
            Table("TEMP.CLIENTS", {"RUE", "CODE", "VILLE"}, {"12 rue de la République", "69001", "Lyon"})
            ProcGeocodage("Table Fichier='TEMP.CLIENTS'", "Type Adresse", "Variables Commune=VILLE CodePostal=CODE Adresse=RUE",
                          "Sorties Geocode='TEMP.CLIENTS_GEO'", "API Type=GOOGLE")

            Dim Trouves = Lignes("TEMP.CLIENTS_GEO")
            Assert.Equal(1, Trouves.Count)
            Assert.Equal(4.8357, CDbl(Trouves(0)("LONGITUDE")), 4)
            Assert.Equal(45.764, CDbl(Trouves(0)("LATITUDE")), 4)
            Assert.Contains("/maps/api/geocode/xml?address=12+rue+la+republique,+69001,+LYON,+FR", Serveur.Requetes())
        End Using
    End Sub

    ''' <summary>
    ''' The distance between two addresses, as the distance window and the intersection of two tables ask for it:
    ''' each address is one place of the request, and the bicycle mode is named as the service knows it.
    ''' </summary>
    <Fact>
    Public Sub DistanceSearchGivesTheDistanceBetweenTwoAddresses()
        Using Serveur As New ServeurLocal
            Dim N As New MyNetDistance
            N.ChercheTempsParcours("Lyon", "", "", "69001", "Paris", "", "", "75001", MyNetDistance.MyGeoDistance.ModeTransport.Velo)
            Assert.Contains("origins=69001,LYON,FRANCE&destinations=75001,PARIS,FRANCE&mode=bicycling", Serveur.Requetes())
            Assert.Equal(391499.0, N.BestPosition.Distance)
        End Using
    End Sub

    ''' <summary>
    ''' Eight points of a circle of radius 100, listed out of order: the shortest tour goes round the circle.
    ''' </summary>
    <Fact>
    Public Sub TourSearchFindsTheShortestTour()
        Dim Villes As New Tsp.Cities
        Dim Ordre() As Integer = {0, 3, 6, 1, 4, 7, 2, 5}
        For i As Integer = 0 To 7
            Villes.Add(New Tsp.City(i, 100 * Math.Cos(Ordre(i) * Math.PI / 4), 100 * Math.Sin(Ordre(i) * Math.PI / 4)))
        Next
        Dim Recherche As New Tsp.Tsp
        Recherche.maxGenerations = 20000
        Villes.CalculateCityDistances(Recherche.numberOfCloseCities)
        Dim Resultat As Tsp.TspEventArgs = Nothing
        AddHandler Recherche.foundNewBestTour, Sub(s, e) Resultat = e
        Recherche.Begin(Villes)

        Assert.True(Resultat.Complete)
        Assert.Equal(1600 * Math.Sin(Math.PI / 8), Resultat.BestTour.Fitness, 6)
    End Sub

    ''' <summary>
    ''' The road distances of the tour window: a matrix from the routing service, fed to the tour search.
    ''' </summary>
    <Fact>
    Public Sub RoadDistanceMatrixFeedsTheTourSearch()
        Using Serveur As New ServeurLocal
            Dim Points As New GeoProjections.MyTriPointArray
            For Each P As Double() In {New Double() {2.3522, 48.8566}, New Double() {4.8357, 45.764}, New Double() {5.3698, 43.2965}, New Double() {-0.5792, 44.8378}}
                Points.Add(New GeoProjections.MyTriPoint(P(0), P(1)))
            Next
            Dim M As MyNetRouteMatrixFactory = MyNetRouteMatrixFactory.GetInstance(MyNetRouteMatrixFactory.TypeGeocodeAPI.HERE)
            M.ChercheMatrix(Points, Points)
            Assert.True(M.IsOK)
            Assert.Equal(12, M.DistanceMatrix.Count)
            Assert.Equal(391.499, M.DistanceMatrix.GetDistanceMatrixResult(0, 1).Distance, 2)

            Dim Villes As New Tsp.Cities
            For i As Integer = 0 To 3
                Villes.Add(New Tsp.City(i, Points(i)))
            Next
            Dim Recherche As New Tsp.Tsp
            Recherche.maxGenerations = 1000
            Villes.SetDistanceMatrix(M.DistanceMatrix, Recherche.numberOfCloseCities)
            Dim Resultat As Tsp.TspEventArgs = Nothing
            AddHandler Recherche.foundNewBestTour, Sub(s, e) Resultat = e
            Recherche.Begin(Villes)
            ' Paris, Lyon, Marseille, Bordeaux and back.
            Dim D = Function(a As Integer, b As Integer) M.DistanceMatrix.GetDistanceMatrixResult(a, b).Distance
            Assert.Equal(D(0, 1) + D(1, 2) + D(2, 3) + D(3, 0), Resultat.BestTour.Fitness, 2)
        End Using
    End Sub

    ''' <summary>
    ''' Seventeen points half a degree apart on a meridian: the service is asked 15 start points at a time, and the
    ''' distances between the points of the second batch are found too.
    ''' </summary>
    <Fact>
    Public Sub RoadDistanceMatrixReadsTheSecondBatchOfStartPoints()
        Using Serveur As New ServeurLocal
            Dim Points As New GeoProjections.MyTriPointArray
            For i As Integer = 0 To 16
                Points.Add(New GeoProjections.MyTriPoint(2, 43 + i / 2))
            Next
            Dim M As MyNetRouteMatrixFactory = MyNetRouteMatrixFactory.GetInstance(MyNetRouteMatrixFactory.TypeGeocodeAPI.HERE)
            M.ChercheMatrix(Points, Points)
            Assert.True(M.IsOK)
            Assert.Equal(55.6, M.DistanceMatrix.GetDistanceMatrixResult(15, 16).Distance, 2)
        End Using
    End Sub

End Class
