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
        DeclareBases()
        ' The language of a new process: a program started earlier in this test process keeps its windows on the old one.
        m_FonctionsDivers.TextPRG = New ClasseLangage
        AddHandler TextPRG.InfoLog, AddressOf Journal.Add
        AddHandler TextPRG.OuvreDonnees, AddressOf Ouvertes.Add
    End Sub

    ''' <summary>
    ''' The databases the program declares, as its start loads them: every TAB step looks its output up among them.
    ''' </summary>
    Friend Shared Sub DeclareBases()
        Declarations.DataBases = New SELRAZO.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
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

    Private Carte As Selrazo.Carte.CartesControl

    ''' <summary>
    ''' The host's answer to GetActiveCarteControl: the control of the active map window.
    ''' </summary>
    Private Sub DonneCarte(ByRef CC As Selrazo.Carte.CartesControl)
        CC = Carte
    End Sub

    ''' <summary>
    ''' A map window as 016 makes it (the control on a shown window, LoadControle with the data panel, the line editor, layer and zoom controls), handed
    ''' to the language; the zones and towns of tests/data made base maps Work.zones and Work.villes by PROC MIFTOMSH.
    ''' </summary>
    Private Function FenetreCarte() As Form
        ' tests/data is a library, so that the scripts name its files LIB.name.ext: a full path through a folder whose
        ' name holds a dot would read as LIB.sub\name.
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        Dim Fenetre As New Form
        Carte = New Selrazo.Carte.CartesControl With {.Dock = DockStyle.Fill}
        Fenetre.Controls.Add(Carte)
        Fenetre.Show()
        Dim Panel As New SELRAZO.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New DonneeControl
        Panel.AddControl(DC)
        Carte.LoadControle(Fenetre, Panel, DC, True, False)
        Dim PanelEditeur As New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Dim ED As New Selrazo.Data.Formes.MyLigneEditeurCtrl
        PanelEditeur.AddControl(ED)
        Carte.AddEditeurLigneControl(PanelEditeur, ED)
        Dim PanelCalque As New SELRAZO.Windows.Forms.MyDockFormPanelNew
        Dim Calques As New Selrazo.Carte.Formes.Calques.CalqueControl
        PanelCalque.Panel1.Controls.Add(Calques)
        Carte.AddCalqueControl(Calques)
        Carte.AddProjectionZoomControl(New Selrazo.Carte.Formes.Transformations.Geo.ProjectionsControl, New Selrazo.Carte.Formes.Zoom.ZoomControl, New SELRAZO.Windows.Forms.MySplitterHorizontal)
        AddHandler Carte.Compile, AddressOf TextPRG.Compile
        AddHandler TextPRG.GetActiveCarteControl, AddressOf DonneCarte
        ' A message box the map opens goes to the journal as an error, and is closed (the program's wait screen, of
        ' another thread, closes itself).
        Dim Gardien As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler Gardien.Tick,
            Sub()
                For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not x.InvokeRequired).ToArray
                    Journal.Add("ERREUR:" & vbTab & String.Join(" ", Controles(F).Select(Function(c) c.Text)))
                    F.Close()
                Next
            End Sub
        Gardien.Start()
        AddHandler Fenetre.Disposed,
            Sub()
                Gardien.Dispose()
                RemoveHandler TextPRG.GetActiveCarteControl, AddressOf DonneCarte
            End Sub
        TextPRG.Compile(
            "Proc MifToMsh ; FichierMif Essai.zones.mif ; FichierMsh Work.zones.msh ; FinProc ;" &
            "Proc MifToMsh ; FichierMif Essai.villes.mif ; FichierMsh Work.villes.msh ; FinProc ;")
        Return Fenetre
    End Function

    ''' <summary>
    ''' PROC COUCHEMSH opens the zones as the base map of the active map window and adds the towns as a layer.
    ''' </summary>
    <Fact>
    Public Sub ProcCoucheMshOuvreUnFondDeCarte()
        Using FenetreCarte()
            TextPRG.Compile(
                "Proc CoucheMsh ; Ouvre Fichier=Work.zones IsFondCarte ; FinProc ;" &
                "Proc CoucheMsh ; Ouvre Fichier=Work.villes NomCouche=Villes ; FinProc ;")
            Assert.Empty(Erreurs())
            Assert.Equal(9, Carte.mCarte.Count)
            Assert.Equal(5, Carte.mCarte.mListeCouches("Villes").Count)
        End Using
    End Sub

    ''' <summary>
    ''' PROC CARTE opens the base map, joins a table's values to its zones by their code and makes four classes of
    ''' them (bounds preset Q4); PROC RAPPORTSTAT adds to the map a report of that variable's statistics.
    ''' </summary>
    <Fact>
    Public Sub ProcCarteJointDiscretiseEtRapporte()
        Using FenetreCarte()
            TextPRG.Compile(
                "Tab Work.V ; Length CODE = 4 ; %For I = 1 %To 9 ; CODE = ""Z&I"" ; POP = &I * 100 ; Stock ; %Next ; FinTab ;" &
                "Proc Carte ; FondDeCarte Fichier=Work.zones ; JointureFichier Fichier=Work.V VarId=CODE Carte ;" &
                "  SetVarAnalyse Var=POP Carte ; Analyse Q4 Carte ; FinProc ;" &
                "Proc RapportStat ; Rapport Ajouter ID=R1 ; Var POP ; FinProc ;")
            Assert.Empty(Erreurs())
            Dim Classes = Carte.mCarte.Intervals
            Assert.Equal(4, Classes.Count)
            Assert.Equal(100.0, Classes(0).Stat.VraiMin)
            Assert.Equal(901.0, Classes(3).Stat.VraiMax)
            Dim Rapport = Carte.mCarte.RapportStatistiques("R1").Stat
            Assert.Equal(9, Rapport.N)
            Assert.Equal(500.0, Rapport.Moyenne)
        End Using
    End Sub

    ''' <summary>
    ''' PROC IMPORTPOINTS makes a layer of points from a table of coordinates; PROC OURSINS draws flows from zone to
    ''' zone read from a table of origins and destinations.
    ''' </summary>
    <Fact>
    Public Sub ProcImportPointsEtOursins()
        Using FenetreCarte()
            TextPRG.Compile(
                "Proc CoucheMsh ; Ouvre Fichier=Work.zones IsFondCarte ; FinProc ;" &
                "Tab Work.P ; X = 2.5 ; Y = 47.5 ; Stock ; X = 3.5 ; Y = 46.5 ; Stock ; X = 4 ; Y = 45 ; Stock ; FinTab ;" &
                "Proc ImportPoints ; Table Work.P ; FichierMsh Work.pts ; VarX X ; VarY Y ; FinProc ;" &
                "Tab Work.F ; Length O = 4 ; Length D = 4 ; O = 'Z1' ; D = 'Z5' ; Stock ; O = 'Z9' ; D = 'Z5' ; Stock ; FinTab ;" &
                "Proc Oursins ; Table Work.F ; IdOrigine Var=O Carte ; IdDestination Var=D Carte ; FinProc ;")
            Assert.Empty(Erreurs())
            Assert.Equal(3, CType(Carte.mCarte.mListeCouches("PTS"), Selrazo.Carte.Couches.MyVilles).Count)
            Assert.Equal(2, CType(Carte.mCarte.mListeCouches("F"), Selrazo.Carte.Couches.MyFlux).Count)
        End Using
    End Sub

    ''' <summary>
    ''' PROC REGROUPE merges the zones that share a value into a new base map; PROC TRIMSH writes the base map
    ''' sorted by a variable.
    ''' </summary>
    <Fact>
    Public Sub ProcRegroupeEtTriMsh()
        Using FenetreCarte()
            TextPRG.Compile(
                "Tab Work.zones ; Ouvre Work.zones ; Length REG = 3 ; REG = Substr(NOM, 1, 3) ; FinTab ;" &
                "Proc Regroupe ; Groupe Var=REG CreeGroupe ; FichierMsh Nom=Work.zones ; SaveAs Nom=Work.reg ; FinProc ;" &
                "Proc TriMsh ; Source Nom=Work.zones ; By Vars=NOM ; SaveAs Nom=Work.zt ; FinProc ;")
            Assert.Empty(Erreurs())
            Assert.Equal({"Nor", "Oue", "Cen", "Est", "Sud"}, Lit("Work.reg").Select(Function(L) L(0)).ToArray)
            Assert.Equal({"Centre", "Est", "Nord"}, Lit("Work.zt").Select(Function(L) L(1)).Take(3).ToArray)
            TextPRG.Compile("Proc CoucheMsh ; Ouvre Fichier=Work.reg IsFondCarte ; FinProc ;")
            Assert.Equal(5, Carte.mCarte.Count)
        End Using
    End Sub

    ''' <summary>
    ''' PROC GOOGLEMAPJS writes the zones of the base map and their data as a Google Maps script.
    ''' </summary>
    <Fact>
    Public Sub ProcGoogleMapJs()
        Using FenetreCarte()
            TextPRG.Compile(
                "Proc CoucheMsh ; Ouvre Fichier=Work.zones IsFondCarte ; FinProc ;" &
                "Proc GoogleMapJs ; Javascript ; SaveAs Nom=Work.gm ; Datas ListeVars=NOM ; FinProc ;")
            Assert.Empty(Erreurs())
            Dim Script As String = File.ReadAllText(Fonctions.RenvoiFichier("Work.gm", ".js"))
            Assert.Equal(9, Script.Split({"polys.push("}, StringSplitOptions.None).Length - 1)
            Assert.Contains("NOM:""Sud-Est""", Script)
        End Using
    End Sub

    ''' <summary>
    ''' The drawing presets (008): a background, its fill and border read from the options, saved under its
    ''' name, then a colour scheme made of it.
    ''' </summary>
    <Fact>
    Public Sub ProcBackgroundEtSchema()
        TextPRG.Compile(
            "Proc Background ; Nom Langage ; ArrierePlan Color1=Red ; Bordure IsBord Color1=Blue Width1=3 ; FinProc ;" &
            "Proc Schema ; Nom Langage ; Background Nom=Langage ; Background Nom=Langage ; FinProc ;")
        Assert.Empty(Erreurs())
        Dim B = CType(Selrazo.Utilities.Dessin.MyBackgrounds.Instance("Langage"), Selrazo.Utilities.Dessin.MyBackground)
        Assert.Equal(Color.Red.ToArgb, B.Interieur.Col1.ToArgb)
        Assert.True(B.Bord.IsBord)
        Assert.Equal(3, B.Bord.DWidth1)
        Assert.Equal(2, CType(Selrazo.Utilities.Schemas.MySchemaCouleurs.Instance("Langage"), Selrazo.Utilities.Schemas.MySchemaCouleur).Count)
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

    ''' <summary>
    ''' PROC REG on category columns (MOD) whose values hold a space, an apostrophe or a decimal
    ''' separator: one indicator a value, the first value of each column the reference.
    ''' </summary>
    <Fact>
    Public Sub ProcRegModalitesAvecEspaceApostropheEtDecimale()
        TextPRG.Compile(
            "Tab Work.T ; Length V = 10 ;" &
            "  V = 'Paris' ; N = 1 ; Y = 1 ; Stock ; V = 'Le Mans' ; N = 2.5 ; Y = 3 ; Stock ; V = 'L\'Isle' ; N = 1 ; Y = 6 ; Stock ;" &
            "  V = 'Paris' ; N = 2.5 ; Y = 1 ; Stock ; V = 'Le Mans' ; N = 1 ; Y = 3 ; Stock ; V = 'L\'Isle' ; N = 2.5 ; Y = 6 ; Stock ; FinTab ;" &
            "Proc Reg ; Table Work.T ; Y Y ; Mod V N ; Sorties Estimes=Work.E ; FinProc ;")
        Assert.Empty(Erreurs())
        Assert.Equal({"VLE_MANS|2", "VL_ISLE|5", "N2_5|0", "_CSTE_|1"}, Lit("Work.E").Select(Function(L) L(0) & "|" & Math.Round(CDbl(L(1)), 6)).ToArray)
    End Sub

End Class
