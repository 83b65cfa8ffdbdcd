Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Data
Imports Selrazo.Geocodage
Imports Selrazo.Langage
Imports Selrazo.Parseur
Imports Xunit

''' <summary>
''' A table geocoded as the geocoding window runs it (MyGeocode with the window's arguments), against the
''' bundled town list, in the TEMP library of a new data folder, in the fr-FR culture. The web service is answered
''' by the stand-in server (ServeurLocal).
''' </summary>
<Collection("Config")>
Public Class GeocodageJointuresTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "geocodagem2-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(Dossier, "Temp"))
        LangageTests.DeclareBases()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = Culture
        Directory.Delete(Dossier, True)
    End Sub

    ''' <summary>
    ''' Geocodes TEMP.DONNEES, written from the rows given (first column A1, second A2), and gives the value of column
    ''' A1 in each row of the found and of the rejected table.
    ''' </summary>
    Private Shared Function Geocode(ByVal Joint As MyGeocode.TypeJoin, ByVal ParamArray Lignes()() As String) As String()()
        Dim Vars As New MyVariables
        Vars.Add("A1", MyVariable.TypeDeVariable.C, "", "", 40)
        Vars.Add("A2", MyVariable.TypeDeVariable.C, "", "", 40)
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("TEMP.DONNEES", ".selrazo", False)
        T.InitTab(Vars)
        For Each L As String() In Lignes
            Vars.SetValues(L)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()

        Dim G As New MyGeocode
        AddHandler G.Compile, AddressOf TextPRG.Compile
        G.SetProperties(T.Fichier, Joint, MyNetGeocodeFactory.TypeGeocodeAPI.GOOGLE, "", "", "A1", "A2", "A1", "A2", "", "", False)
        Assert.True(G.ExecuteGeocodeFile(MyGeocode.TypePassage.Premier))
        Return {Colonne(MyGeocode.FICHIER_OUT), Colonne(MyGeocode.FICHIER_REJETS)}
    End Function

    Private Shared Function Colonne(ByVal Nom As String) As String()
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier(Nom, ".selrazo", False)
        Dim i As Integer = T.VariablesAttributs.IndiceVariable("A1")
        Dim L As New List(Of String)
        For n As Integer = 1 To T.N
            L.Add(T.RecupLigneTexte(n)(i).Trim)
        Next
        T.CloseTable()
        Return L.ToArray
    End Function

    ''' <summary>
    ''' A town missing from the bundled list is looked for on the web.
    ''' </summary>
    <Fact>
    Public Sub CommuneJoinLooksForAnUnlistedTownOnTheWeb()
        Using Serveur As New ServeurLocal
            Dim R = Geocode(MyGeocode.TypeJoin.Commune, {"Lyon", ""}, {"Bruxelles", ""})
            Assert.Equal({"Bruxelles", "Lyon"}, R(0).OrderBy(Function(V) V))
        End Using
    End Sub

    ''' <summary>
    ''' A row whose town is empty is set aside while the table is prepared: it stays among the rejects.
    ''' </summary>
    <Fact>
    Public Sub CommuneJoinKeepsARowWithoutTownInTheRejects()
        Dim R = Geocode(MyGeocode.TypeJoin.Commune, {"Lyon", ""}, {"", ""})
        Assert.Equal({"Lyon"}, R(0))
        Assert.Equal({""}, R(1))
    End Sub

    <Fact>
    Public Sub CodeCommuneJoinFindsACorsicanCode()
        Dim R = Geocode(MyGeocode.TypeJoin.CodeCommune, {"2A004", ""}, {"06088", ""})
        Assert.Equal({"06088", "2A004"}, R(0).OrderBy(Function(V) V))
        Assert.Empty(R(1))
    End Sub

    <Fact>
    Public Sub DepartmentJoinFindsATownOfCorsica()
        Dim R = Geocode(MyGeocode.TypeJoin.CommuneDept, {"Ajaccio", "2A"}, {"Nice", "06"})
        Assert.Equal({"Ajaccio", "Nice"}, R(0).OrderBy(Function(V) V))
        Assert.Empty(R(1))
    End Sub

End Class
