Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports SELRAZO.Config
Imports SELRAZO.Config.Configuration
Imports SELRAZO.Data
Imports Selrazo.Langage
Imports Xunit

''' <summary>
''' The branches of the script language that LangageTests leaves aside: SELECT whose first CASE
''' matches and DELETE of the first row in a TAB step, ElseIf in a MATRIX step. The language runs as
''' in LangageTests: TextPRG.Compile in a new data folder, numbers read with a comma.
''' </summary>
<Collection("Config")>
Public Class LangageBranchesTests
    Implements IDisposable

    Private ReadOnly Journal As New List(Of String)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoLangageM2_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        Directory.CreateDirectory(Path.Combine(D, "Temp"))
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(D, "Temp"))
        Déclarations.RepTemp = Path.Combine(D, "Temp")
        MyCONFIG.LoadProcedures()
        If Déclarations.TabFonctions.Count = 0 Then MyCONFIG.LoadFonctions()
        LangageTests.DeclareBases()
        m_FonctionsDivers.TextPRG = New ClasseLangage
        AddHandler TextPRG.InfoLog, AddressOf Journal.Add
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler TextPRG.InfoLog, AddressOf Journal.Add
    End Sub

    Private Shared Function Lit(ByVal Table As String) As String()
        Dim T As New MyTable
        T.Fichier = Fonctions.RenvoiFichier(Table, ".selrazo", False)
        Dim R As New List(Of String)
        For i As Integer = 1 To T.N
            R.Add(String.Join("|", T.RecupLigneTexte(i).Select(Function(v) v.Trim)))
        Next
        T.CloseTable()
        Return R.ToArray
    End Function

    Private Function Erreurs() As String()
        Return Journal.Where(Function(l) l IsNot Nothing AndAlso l.StartsWith("ERREUR")).ToArray
    End Function

    ''' <summary>
    ''' A TAB step reads 1, 2, 3: CASE 1, the first of the SELECT, deletes the first row, and the
    ''' rows after it are still written, with the value their CASE gives or the one before.
    ''' </summary>
    <Fact>
    Public Sub EtapeTabSelectPremierCasEtDeleteDeLaPremiereLigne()
        TextPRG.Compile(
            "Tab Work.A ; X = 1 ; Stock ; X = 2 ; Stock ; X = 3 ; Stock ; FinTab ;" & vbCrLf &
            "Tab Work.B ;" & vbCrLf &
            "  Ouvre Work.A ;" & vbCrLf &
            "  Y = X * 10 ;" & vbCrLf &
            "  Select X ;" & vbCrLf &
            "  Case 1 ;" & vbCrLf &
            "    Delete ;" & vbCrLf &
            "  Case 2 ;" & vbCrLf &
            "    Y = 21 ;" & vbCrLf &
            "  EndSelect ;" & vbCrLf &
            "FinTab ;")
        Assert.Empty(Erreurs())
        Assert.Equal({"2|21", "3|30"}, Lit("Work.B"))
    End Sub

    ''' <summary>
    ''' A MATRIX step: the If is false and the ElseIf true, so B takes the ElseIf branch.
    ''' </summary>
    <Fact>
    Public Sub EtapeMatrixElseIf()
        TextPRG.Compile(
            "Matrix ;" & vbCrLf &
            "  A = 1 ;" & vbCrLf &
            "  B = 0 ;" & vbCrLf &
            "  If A = 2 Then ;" & vbCrLf &
            "    B = 10 ;" & vbCrLf &
            "  ElseIf A = 1 Then ;" & vbCrLf &
            "    B = 20 ;" & vbCrLf &
            "  Else ;" & vbCrLf &
            "    B = 30 ;" & vbCrLf &
            "  EndIf ;" & vbCrLf &
            "  MatInTab B,Work.R ;" & vbCrLf &
            "FinMatrix ;")
        Assert.Empty(Erreurs())
        Assert.Equal(20.0, CDbl(Lit("Work.R").Single))
    End Sub

    ''' <summary>
    ''' A run with no program text still ends, so the next run is not refused as busy.
    ''' </summary>
    <Fact>
    Public Sub CompileSansProgrammeNeBloquePasLaSuite()
        Dim Fins As Integer
        AddHandler TextPRG.FinProgramme, Sub() Fins += 1
        TextPRG.Compile()
        TextPRG.Compile("Tab Work.Apres ; X = 1 ; Stock ; FinTab ;")
        Assert.Equal(2, Fins)
        Assert.Equal({"1"}, Lit("Work.Apres"))
    End Sub

    ''' <summary>
    ''' An %IF body of several statements whose last one stands before %ENDIF: each statement before
    ''' it runs, and the last is joined to the text after the block (here, a KEEP list).
    ''' </summary>
    <Fact>
    Public Sub EtapeTabCorpsDeSiFiniAvantEndIf()
        TextPRG.Compile(
            "Tab Work.Si ;" & vbCrLf &
            "  X = 1 ;" & vbCrLf &
            "  %If 1 = 1 %Then ;" & vbCrLf &
            "    Y = 2 ; Keep X %EndIf ;" & vbCrLf &
            "  Y ;" & vbCrLf &
            "  Stock ;" & vbCrLf &
            "FinTab ;")
        Assert.Empty(Erreurs())
        Assert.Equal({"1|2"}, Lit("Work.Si"))
    End Sub

    ''' <summary>
    ''' An empty %THEN branch, then an empty %ELSE branch, expands to nothing: the script is not run
    ''' again from its start, so &N, which each run lengthens by one digit, stays 11.
    ''' </summary>
    <Fact>
    Public Sub BrancheVideAvantEndIfNeRelancePasLeScript()
        For Each Si As String In {"%If &N = 11 %Then ; %Else ; %Out Non ; %EndIf ;", "%If &N = 111 %Then ; %Out Non ; %Else ; %EndIf ;"}
            TextPRG.Compile("%Let N = 1 ;")
            TextPRG.Compile("%Let N = 1&N ;" & Si & "Tab Work.N ; X = &N ; Stock ; FinTab ;")
            Assert.Empty(Erreurs())
            Assert.Equal({"11"}, Lit("Work.N"))
        Next
    End Sub
End Class
