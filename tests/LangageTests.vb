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
        Déclarations.RepTemp = Path.Combine(D, "Temp")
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
        T.Fichier = If(File.Exists(Table), Table, Fonctions.RenvoiFichier(Table, ".selrazo", False))
        Dim R As New List(Of String())
        For i As Integer = 1 To T.N
            R.Add(T.RecupLigneTexte(i).Select(Function(v) v.Trim).ToArray)
        Next
        T.CloseTable()
        Return R
    End Function

    Private Shared Iterator Function Controles(ByVal Parent As Control) As IEnumerable(Of Control)
        For Each C As Control In Parent.Controls
            Yield C
            For Each E As Control In Controles(C)
                Yield E
            Next
        Next
    End Function

    Private Function Erreurs() As String()
        Return Journal.Where(Function(l) l IsNot Nothing AndAlso l.StartsWith("ERREUR")).ToArray
    End Function

    ''' <summary>
    ''' %INCLU of a .mat file (its %LET), %FOR, %IF/%ELSE inside the loop, a %SUB called in the step,
    ''' then a TAB step that reads the table, computes, filters and keeps.
    ''' </summary>
    <Fact>
    Public Sub MacrosEtEtapeTab()
        File.WriteAllText(Fonctions.RenvoiFichier("Work.inclus", ".mat", False), "%Let N = 3 ;")
        TextPRG.Compile(
            "%Inclu(Work.inclus) ;" & vbCrLf &
            "%Sub Ligne(V) ; X = &V ; Y = &V * 2 ; Stock ; %FinSub ;" & vbCrLf &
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
            "%Ligne(5) ;" & vbCrLf &
            "FinTab ;" & vbCrLf &
            "Tab Work.Suite ;" & vbCrLf &
            "  Ouvre Work.Carres ;" & vbCrLf &
            "  Z = X + Y ;" & vbCrLf &
            "  Where Y > 0 ;" & vbCrLf &
            "  Keep X Z ;" & vbCrLf &
            "FinTab ;")
        Assert.Empty(Erreurs())
        Assert.Equal({"1|1", "2|0", "3|9", "5|10"}, Lit("Work.Carres").Select(Function(L) String.Join("|", L)).ToArray)
        Assert.Equal({"1|2", "3|12", "5|15"}, Lit("Work.Suite").Select(Function(L) String.Join("|", L)).ToArray)
    End Sub

    ''' <summary>
    ''' The inverse of a 2×2 matrix read from a table, by a MATRIX step and by PROC INVERSE, which
    ''' writes that step itself.
    ''' </summary>
    <Fact>
    Public Sub EtapeMatrixEtProcInverse()
        TextPRG.Compile(
            "Tab Work.M ; A = 4 ; B = 7 ; Stock ; A = 2 ; B = 6 ; Stock ; FinTab ;" &
            "Matrix ; TabInMat Work.M,A ; B = Inv(A) ; MatInTab B,Work.MI ; FinMatrix ;" &
            "Proc Inverse ; Table Work.M ; TabOut Work.MI2 ; FinProc ;")
        Assert.Empty(Erreurs())
        For Each T As String In {"Work.MI", "Work.MI2"}
            Assert.Equal({"0,6|-0,7", "-0,2|0,4"}, Lit(T).Select(Function(L) String.Join("|", L.Select(Function(v) Math.Round(CDbl(v), 6)))).ToArray)
        Next
    End Sub

    ''' <summary>
    ''' Database statements: the base is created and filled, and the result of a SELECT is handed to
    ''' the host to be shown (OuvreDonnees), sorted by the PROC TRI the statement writes.
    ''' </summary>
    <Fact>
    Public Sub EtapeDatabase()
        Dim Dossier As String = Path.Combine(D, "Geo")
        Directory.CreateDirectory(Dossier)
        TextPRG.Compile(
            "Create Database GEO Path '" & Dossier & "' ;" &
            "Use GEO ;" &
            "Create Table VILLES (NOM VARCHAR(20), POP DOUBLE) ;" &
            "Insert Into VILLES (NOM,POP) Values ('Paris',2133) ;" &
            "Insert Into VILLES (NOM,POP) Values ('Brest',139) ;" &
            "Insert Into VILLES (NOM,POP) Values ('Lyon',513.3) ;" &
            "Select NOM, POP From VILLES Where POP > 200 Order By POP ;")
        Assert.Empty(Erreurs())
        Assert.True(File.Exists(Path.Combine(Dossier, "VILLES.selrazo")))
        Assert.Equal({"Lyon|513,3", "Paris|2133"}, Lit(Ouvertes.Single).Select(Function(L) String.Join("|", L)).ToArray)
    End Sub

    ''' <summary>
    ''' PROC reaches the procedures of the parts: COPIE and MANAGE (this part), TRI (data), CONFIG
    ''' (configuration), GEOCODAGE (geocoding, whose sorts come back through the language).
    ''' </summary>
    <Fact>
    Public Sub ProcAtteintLesProcedures()
        Dim Fond As String = Path.Combine(D, "France.msh")
        File.WriteAllText(Fond, "")
        TextPRG.Compile(
            "Tab Work.S ; X = 5 ; Stock ; X = 7 ; Stock ; FinTab ;" &
            "Proc Copie ; TabIn Work.S ; TabOut Work.S2 ; FinProc ;" &
            "Proc Tri ; Table Work.S2 ; By X ; Descendant ; FinProc ;" &
            "Proc Manage ; Fichier Source=Work.S.selrazo Destination=Work.S3.selrazo Delete ; FinProc ;" &
            "Proc Config ; Carte FondCarte='" & Fond & "' ; FinProc ;" &
            "Tab Temp.Villes ; Length VILLE = 20 ; Length CODE = 5 ;" &
            "  VILLE = 'Lyon' ; CODE = '69001' ; Stock ; VILLE = 'Nulle-Part' ; CODE = '99999' ; Stock ; FinTab ;" &
            "Proc Geocodage ; Table Fichier='Temp.Villes' ; Type Commune_et_CodePostal ;" &
            "  Variables Commune=VILLE CodePostal=CODE ; Sorties Geocode='Temp.Trouves' Rejets='Temp.Rejetes' ; FinProc ;")
        Assert.Empty(Erreurs())
        Assert.Equal({"7", "5"}, Lit("Work.S2").Select(Function(L) L(0)).ToArray)
        Assert.False(File.Exists(Fonctions.RenvoiFichier("Work.S", ".selrazo", False)))
        Assert.Equal({"5", "7"}, Lit("Work.S3").Select(Function(L) L(0)).ToArray)
        Assert.Equal(Fond, Déclarations.CONFIG.CARTE.FondCarteDefaut)
        Dim Trouve() As String = Lit("Temp.Trouves").Single
        Assert.Equal("Lyon", Trouve(0))
        Assert.Equal(45.764, CDbl(Trouve(5)), 3)
        Assert.Equal("Nulle-Part", Lit("Temp.Rejetes").Single()(0))
    End Sub

    Private ReadOnly Graphique As New SELRAZO.Graph.GraphControl

    ''' <summary>
    ''' The host's answer to GraphStart: the chart window's control PROC GRAPH draws into.
    ''' </summary>
    Private Sub DonneGraphique(ByRef GR As SELRAZO.Graph.GraphControl)
        GR = Graphique
    End Sub

    ''' <summary>
    ''' PROC reaches the statistics (STAT by class, ACP of a normed table whose eigenvalues add up
    ''' to its number of variables) and the chart the host hands in (GRAPH).
    ''' </summary>
    <Fact>
    Public Sub ProcStatistiquesEtGraphique()
        AddHandler TextPRG.GraphStart, AddressOf DonneGraphique
        Graphique.NouveauGraph()
        TextPRG.Compile(
            "Tab Work.P ; Length NOM = 5 ;" &
            "  NOM = 'a' ; A = 1 ; B = 2 ; C = 3 ; Stock ; NOM = 'b' ; A = 2 ; B = 1 ; C = 5 ; Stock ;" &
            "  NOM = 'c' ; A = 3 ; B = 4 ; C = 4 ; Stock ; NOM = 'd' ; A = 4 ; B = 3 ; C = 8 ; Stock ;" &
            "  NOM = 'e' ; A = 5 ; B = 6 ; C = 6 ; Stock ; FinTab ;" &
            "Tab Work.V ; Length G = 1 ; G = 'x' ; A = 1 ; Stock ; G = 'x' ; A = 3 ; Stock ; G = 'y' ; A = 10 ; Stock ; FinTab ;" &
            "Proc Stat ; Table Work.V ; Var A ; Class G ; Fonctions N Mean ; TabOut Work.R ; FinProc ;" &
            "Proc Acp ; Table Work.P ; Ind NOM ; Var A B C ; Normee ; Sorties VP=Work.VP CoordIndiv=Work.CI ; FinProc ;" &
            "Proc Graph ; Series Type=Barre Table=Work.P Vars=A,B VarX=C ; Titre Texte='Essai' ; FinProc ;")
        RemoveHandler TextPRG.GraphStart, AddressOf DonneGraphique
        Assert.Empty(Erreurs())
        Assert.Equal({"x|2|N", "x|2|MEAN", "y|1|N", "y|10|MEAN"}, Lit("Work.R").Select(Function(L) String.Join("|", L)).ToArray)
        Assert.Equal(3.0, Lit("Work.VP").Sum(Function(L) CDbl(L(0))), 6)
        Assert.Equal(5, Lit("Work.CI").Count)
        Dim Barres = CType(Graphique.Graph.mItems.GetGraphItem(SELRAZO.Graph.IGraphItem.TypeItem.Barre, 0), SELRAZO.Graph.MyBarre)
        Assert.Equal(2, Barres.mSeries.mSeries.Count)
    End Sub

    ''' <summary>
    ''' PROC DIALOG builds its window from the script, and the answers typed in it come back as
    ''' macro variables (here typed by a timer, as a user would, then Appliquer).
    ''' </summary>
    <Fact>
    Public Sub ProcDialog()
        Dim Fenetre As SELRAZO.Windows.Forms.MyDialog = Nothing
        Dim Minuterie As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler Minuterie.Tick,
            Sub()
                Fenetre = Application.OpenForms.OfType(Of SELRAZO.Windows.Forms.MyDialog).FirstOrDefault
                If Fenetre Is Nothing Then Return
                Minuterie.Stop()
                Dim Saisie = Controles(Fenetre).OfType(Of SELRAZO.Windows.Forms.IControlDialog).Single(Function(c) c.ControlName = "VILLE")
                Saisie.ControlText = "Brest"
                Fenetre.DialogResult = DialogResult.OK
            End Sub
        Minuterie.Start()
        TextPRG.Compile(
            "Proc Dialog ; Fenetre Texte='Choix' Width=300 ; AddControl Nom=VILLE Type=Texte Label='Ville' ValeurDefaut=Lyon ; FinProc ;" &
            "Tab Work.Choix ; Length V = 10 ; V = ""&VILLE"" ; C = &_DialogCancel ; Stock ; FinTab ;")
        Assert.Empty(Erreurs())
        Assert.Equal("Choix", Fenetre.Text)
        Assert.Equal({"Brest", "0"}, Lit("Work.Choix").Single)
    End Sub

    ''' <summary>
    ''' A wrong program goes to the journal and stops the run: an option the procedure's template
    ''' lacks, a procedure that does not exist, each named in the error.
    ''' </summary>
    <Fact>
    Public Sub ErreursAuJournal()
        TextPRG.Compile("Proc Copie ; TabIn Work.S ; Vers Work.S2 ; FinProc ; Tab Work.T ; X = 1 ; Stock ; FinTab ;")
        Assert.Contains(Erreurs(), Function(l) l.Contains("L'option VERS n'appartient pas à la procédure COPIE"))
        Assert.False(File.Exists(Fonctions.RenvoiFichier("Work.T", ".selrazo", False)))
        Journal.Clear()
        TextPRG.Compile("Proc Inconnue ; FinProc ;")
        Assert.Contains(Erreurs(), Function(l) l.Contains("La procédure INCONNUE n'existe pas"))
    End Sub

End Class
