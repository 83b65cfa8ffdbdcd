Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports SELRAZO.Config
Imports SELRAZO.Config.Configuration
Imports SELRAZO.Data
Imports Selrazo.Langage
Imports Xunit

''' <summary>
''' The script language as the program runs it: TextPRG.Compile on the text of the program editor,
''' in a new data folder (the libraries of a new install, TEMP added as the start adds it), numbers
''' read with a comma (fr-FR), the PROC option templates and the function table loaded.
''' </summary>
<Collection("Config")>
Public Class LangageTests
    Implements IDisposable

    Private ReadOnly D As String
    Private ReadOnly Journal As New List(Of String)
    Private ReadOnly Ouvertes As New List(Of String)
    Private Shared ReadOnly Verrou As New Object

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture
        D = Path.Combine(Path.GetTempPath(), "SelrazoLangage_" & Guid.NewGuid().ToString("N"))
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
        ' The databases the program declares, as its start loads them.
        Declarations.DataBases = New SELRAZO.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        AddHandler TextPRG.InfoLog, AddressOf Journal.Add
        AddHandler TextPRG.OuvreDonnees, AddressOf Ouvertes.Add
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler TextPRG.InfoLog, AddressOf Journal.Add
        RemoveHandler TextPRG.OuvreDonnees, AddressOf Ouvertes.Add
    End Sub

    Private Shared Function Lit(ByVal Table As String) As List(Of String())
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier(Table, ".selrazo", False)
        Dim R As New List(Of String())
        For i As Integer = 1 To T.N
            R.Add(T.RecupLigneTexte(i).Select(Function(v) v.Trim).ToArray)
        Next
        T.CloseTable()
        Return R
    End Function

    Private Function Erreurs() As String()
        Return Journal.Where(Function(l) l IsNot Nothing AndAlso l.StartsWith("ERREUR")).ToArray
    End Function

    <Fact>
    Public Sub MacrosEtEtapeTab()
        TextPRG.Compile(
            "%Let N = 3 ;" & vbCrLf &
            "Tab Work.Carres ;" & vbCrLf &
            "%For I = 1 %To &N ;" & vbCrLf &
            "  X = &I ;" & vbCrLf &
            "  %If &I = 2 %Then ;" & vbCrLf &
            "    Y = 0 ;" & vbCrLf &
            "  %Else ;" & vbCrLf &
            "    Y = X * X ;" & vbCrLf &
            "  %EndIf ;" & vbCrLf &
            "  Stock ;" & vbCrLf &
            "%Next ;" & vbCrLf &
            "FinTab ;" & vbCrLf &
            "Tab Work.Suite ;" & vbCrLf &
            "  Ouvre Work.Carres ;" & vbCrLf &
            "  Z = X + Y ;" & vbCrLf &
            "  Where Y > 0 ;" & vbCrLf &
            "  Keep X Z ;" & vbCrLf &
            "FinTab ;")
        Assert.Empty(Erreurs())
        Assert.Equal({"1|1", "2|0", "3|9"}, Lit("Work.Carres").Select(Function(L) String.Join("|", L)).ToArray)
        Assert.Equal({"1|2", "3|12"}, Lit("Work.Suite").Select(Function(L) String.Join("|", L)).ToArray)
    End Sub

End Class
