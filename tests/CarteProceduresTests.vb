Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Langage
Imports Xunit

''' <summary>
''' Map procedures run from a script as the program runs them, in a map window as 016 makes it, on the
''' zones of tests/data made a base map Work.zones by PROC MIFTOMSH, numbers read with a comma (fr-FR). A message box
''' the map opens goes to the journal as an error and is closed.
''' </summary>
<Collection("Config")>
Public Class CarteProceduresTests
    Implements IDisposable

    Private ReadOnly D As String = Path.Combine(Path.GetTempPath(), "cartem42-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Journal As New List(Of String)
    Private ReadOnly Fenetre As New Form
    Private ReadOnly Carte As New Selrazo.Carte.CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 200}
    Private ReadOnly Calques As New Selrazo.Carte.Formes.Calques.CalqueControl With {.Dock = DockStyle.Right}

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        Déclarations.RepTemp = Directory.CreateDirectory(Path.Combine(D, "Temp")).FullName
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Déclarations.RepTemp)
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
        MyCONFIG.LoadProcedures()
        LangageTests.DeclareBases()
        m_FonctionsDivers.TextPRG = New ClasseLangage
        AddHandler TextPRG.InfoLog, AddressOf Journal.Add

        Fenetre.Controls.Add(Carte)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        Carte.LoadControle(Fenetre, Panel, DC, True, False)
        Fenetre.Controls.Add(Calques)
        Carte.AddCalqueControl(Calques)
        Carte.AddProjectionZoomControl(New Selrazo.Carte.Formes.Transformations.Geo.ProjectionsControl, New Selrazo.Carte.Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        AddHandler Carte.Compile, AddressOf TextPRG.Compile
        AddHandler TextPRG.GetActiveCarteControl, AddressOf DonneCarte
        AddHandler Gardien.Tick,
            Sub()
                For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not x.InvokeRequired).ToArray
                    Journal.Add("ERREUR:" & vbTab & F.Text)
                    F.Close()
                Next
            End Sub
        Gardien.Start()
        TextPRG.Compile("Proc MifToMsh ; FichierMif Essai.zones.mif ; FichierMsh Work.zones.msh ; FinProc ;")
    End Sub

    Private Sub DonneCarte(ByRef CC As Selrazo.Carte.CartesControl)
        CC = Carte
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Dispose()
        RemoveHandler TextPRG.InfoLog, AddressOf Journal.Add
        RemoveHandler TextPRG.GetActiveCarteControl, AddressOf DonneCarte
        Fenetre.Dispose()
    End Sub

    ''' <summary>
    ''' PROC COUCHEMSH's SETVARANALYSE with SUPPRIMER alone clears the map's analysis of SURFACE and ends there: no variable is
    ''' looked up (an empty name was, and reported missing from the table).
    ''' </summary>
    <Fact>
    Public Sub SetVarAnalyseSupprimerSeul()
        TextPRG.Compile(
            "Proc CoucheMsh ; Ouvre Fichier=Work.zones IsFondCarte ; SetVarAnalyse Var=SURFACE ; SetVarAnalyse Supprimer ; FinProc ;")
        Assert.DoesNotContain(Journal, Function(l) l IsNot Nothing AndAlso (l.StartsWith("ERREUR") OrElse l.Contains("n'existe pas")))
    End Sub

    ''' <summary>
    ''' The layers panel on the zones: CADRE moved up by its arrow, over the zones' inside, then the zones' outlines
    ''' hidden by their check box: the inside's row, now another row of the panel, shows it hidden too (after the
    ''' move, no row followed the inside's changes).
    ''' </summary>
    <Fact>
    Public Sub RangeeDeplaceeSuitSaCouche()
        TextPRG.Compile("Proc CoucheMsh ; Ouvre Fichier=Work.zones IsFondCarte ; FinProc ;")
        Calques.SetCarteControl(Carte)
        Dim Rangee = Function(Nom As String) Calques.Controls.OfType(Of Selrazo.Carte.MyCalque).Single(Function(R) R.BMPCalque.Nom = Nom)
        Dim Interieur As Selrazo.Carte.MyCalque = Rangee("INTERIEUR DES ZONES")
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(Rangee("CADRE"), {New MouseEventArgs(MouseButtons.Left, 1, 40, 10, 0)})
        Assert.NotSame(Interieur, Rangee("INTERIEUR DES ZONES"))
        Rangee("CONTOURS DES ZONES").IsVisible = False
        Assert.False(Rangee("INTERIEUR DES ZONES").IsVisible)
    End Sub

    ''' <summary>
    ''' PROC TRIMSH sorting by a variable the zones' table lacks: the log names the variable and the BY option (the
    ''' missing GROUPE option was named, and its null reference lost the message).
    ''' </summary>
    <Fact>
    Public Sub TriMshSurUneVariableAbsente()
        TextPRG.Compile("Proc TriMsh ; Source Nom=Work.zones ; By Vars=POPULATION ; SaveAs Nom=Work.tri ; FinProc ;")
        Dim Texte As String = String.Join(vbLf, Journal.Where(Function(l) l IsNot Nothing))
        Assert.Contains("Option BY", Texte)
        Assert.Contains("La variable POPULATION n'est pas dans la table", Texte)
        Assert.False(File.Exists(Fonctions.RenvoiFichier("Work.tri", ".msh", False)))
    End Sub

    ''' <summary>
    ''' PROC COUCHEMSH's AJOUTERFLUX without VARID, on a table of four flows: the flows' layer is made, on an identifier
    ''' column added to the table (VARID was demanded, so the column was never added and no layer made).
    ''' </summary>
    <Fact>
    Public Sub AjouterFluxSansVarId()
        CarteCouchesTests.TableDeFlux(Déclarations.RepTemp, "60", "30", "20", "10")
        TextPRG.Compile("Proc CoucheMsh ; Ouvre Fichier=Work.zones IsFondCarte ; AjouterFlux Fichier=TEMP.flux VarIdOri=ORI VarIdDest=DEST ; FinProc ;")
        Assert.DoesNotContain(Journal, Function(l) l IsNot Nothing AndAlso l.StartsWith("ERREUR"))
        Assert.Equal(4, CType(Carte.mCarte.mListeCouches("flux"), Selrazo.Carte.Couches.MyFlux).Count)
        Dim Table As New Selrazo.Data.MyTable With {.Fichier = Path.Combine(Déclarations.RepTemp, "flux.selrazo")}
        Assert.Equal(5, Table.VariablesAttributs.Count)
        Table.CloseTable()
    End Sub
End Class
