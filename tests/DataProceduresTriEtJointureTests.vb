Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports SELRAZO.Config
Imports SELRAZO.Config.Configuration
Imports SELRAZO.Data
Imports Selrazo.Langage
Imports Selrazo.Parseur
Imports Xunit

''' <summary>
''' PROC TRI, JOINTURE and ATTRIBUTS2 as a script runs them (TextPRG.Compile), on tables whose order,
''' keys or columns meet the cases that went wrong, in a new data folder as in DataProceduresTests.
''' </summary>
<Collection("Config")>
Public Class DataProceduresTriEtJointureTests
    Implements IDisposable

    Private ReadOnly D As String
    Private ReadOnly Journal As New List(Of String)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture
        D = Path.Combine(Path.GetTempPath(), "SelrazoProcs_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        Directory.CreateDirectory(Path.Combine(D, "Temp"))
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(D, "Temp"))
        Déclarations.RepTemp = Path.Combine(D, "Temp")
        MyCONFIG.LoadProcedures()
        LangageTests.DeclareBases()
        m_FonctionsDivers.TextPRG = New ClasseLangage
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
        Assert.Empty(Journal.Where(Function(l) l IsNot Nothing AndAlso l.StartsWith("ERREUR")))
    End Sub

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

    Private Shared Function Variables(ByVal Table As String) As MyVariables
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier(Table, ".selrazo", False)
        Dim V As MyVariables = T.VariablesAttributs()
        T.CloseTable()
        Return V
    End Function

    ''' <summary>
    ''' A table already in descending order comes out of a descending sort in that order.
    ''' </summary>
    <Fact>
    Public Sub TriDescendantDUneTableDejaDescendante()
        Execute("Tab Work.Villes ; Length NOM = 10 ;" &
                "  NOM = 'Paris' ; POP = 2133 ; Stock ; NOM = 'Lyon' ; POP = 513.3 ; Stock ; NOM = 'Brest' ; POP = 139 ; Stock ; FinTab ;" &
                "Proc Tri ; Table Work.Villes ; By POP ; Descendant ; FinProc ;")
        Assert.Equal({"Paris|2133", "Lyon|513,3", "Brest|139"}, Lignes("Work.Villes"))
    End Sub

    ''' <summary>
    ''' The last key of the first table is the first key of the second; the join type is written in
    ''' lower case.
    ''' </summary>
    <Fact>
    Public Sub JointureSurUneCleQueLesDeuxTablesPartagent()
        Execute("Tab Work.A ; K = 1 ; V = 10 ; Stock ; K = 2 ; V = 20 ; Stock ; FinTab ;" &
                "Tab Work.B ; K = 2 ; W = 200 ; Stock ; K = 3 ; W = 300 ; Stock ; FinTab ;" &
                "Proc Jointure ; Table1 Work.A ; Table2 Work.B ; By K ; TabOut Work.J ; Type innerjoin ; Finproc ;")
        Assert.Equal({"2|20|200"}, Lignes("Work.J").Select(Function(L) String.Join("|", L.Split("|"c).Take(3))).ToArray)
    End Sub

    ''' <summary>
    ''' The attribute wizards' PROC ATTRIBUTS2 on a table with a boolean column: two columns deleted,
    ''' another renamed to a deleted name, its length cut.
    ''' </summary>
    <Fact>
    Public Sub Attributs2SupprimeRenommeRaccourcit()
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("Work.Villes", ".selrazo", False)
        Dim V As New MyVariables
        V.Add("NOM", "C", "", "", 10)
        V.Add("OK", "Boolean", "", "")
        V.Add("DEP", "C", "", "", 3)
        V.Add("POP", "N", "", "")
        T.InitTab(V)
        For Each L As String() In {New String() {"Lyon", "1", "69", "513,3"}, New String() {"Brest", "0", "29", "139"}, New String() {"Paris", "1", "75", "2133"}}
            V.SetValues(L)
            T.RempliTab(V, False)
        Next
        T.RempliFin()
        T.CloseTable()
        Execute("Proc ATTRIBUTS2 ;" & vbCrLf & "  Table 'Work.Villes' ;" & vbCrLf & "  TabOut 'Work.Villes2' ;" & vbCrLf &
                "  Supprimer Vars = 'NOM,POP' ;" & vbCrLf &
                "  Renommer AncienNom = 'DEP' NouveauNom = 'NOM' ;" & vbCrLf &
                "  Longueur Nom = 'NOM' Longueur = 2 ;" & vbCrLf & "Finproc ;")
        Dim Vs As MyVariables = Variables("Work.Villes2")
        Assert.Equal({"OK", "NOM"}, {Vs(0).Nom, Vs(1).Nom})
        Assert.Equal({"1|69", "0|29", "1|75"}, Lignes("Work.Villes2"))
        Assert.Equal(2, Vs(1).Longueur)
    End Sub
End Class
