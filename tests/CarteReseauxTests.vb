Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The network analyses and the Google Maps page on the maps of tests/data converted from MIF, through
''' CartesControl hosted as 016's map window hosts it, each started from its menu entry or run as the script language
''' runs its PROC, in a new data folder that is a library, in the fr-FR culture. Any modal window is closed and its text
''' kept in Messages, as is an exception of a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteReseauxTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem5-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Drawing.Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly MenuCouches As New ToolStripMenuItem

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        AddHandler Application.ThreadException, AddressOf Erreur
        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.Add(MenuCouches)
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        Dim Calques As New Formes.Calques.CalqueControl With {.Dock = DockStyle.Right}
        Fenetre.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        MyMenuManager.SetMenuFichier(New ToolStripMenuItem, CC)
        MyMenuManager.SetMenuCouches(MenuCouches, CC)
        Application.DoEvents()
    End Sub

    Private Sub Erreur(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Messages.Add(e.Exception.ToString)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        RemoveHandler Application.ThreadException, AddressOf Erreur
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            F.Close()
        Next
        Fenetre.Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not F.Modal Then Continue For
            Dim T = F.Controls.Find("Texte", True)
            Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
            F.DialogResult = DialogResult.Cancel
        Next
    End Sub

    ''' <summary>Couches > Réseaux > entry Index (as MenuReseaux_Click counts).</summary>
    Private Sub Reseaux(ByVal Index As Integer)
        MenuCouches.ShowDropDown()
        Dim M = CType(MenuCouches.DropDownItems(2), ToolStripMenuItem)
        M.ShowDropDown()
        M.DropDownItems(Index).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The zones and the network of tests/data, converted by the program's MIF converter and opened.</summary>
    Private Function Ouvre() As Couches.MyReseaux
        For Each N As String In {"zones", "reseau"}
            Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, N & ".mif"), Path.Combine(Dossier, N & ".msh"))
        Next
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {Path.Combine(Dossier, "zones.msh"), Path.Combine(Dossier, "reseau.msh")})
        Dim C As Couches.MyReseaux = CC.mCarte.Reseaux("reseau")
        C.ActiverCouche()
        Return C
    End Function

    ''' <summary>Réseaux > Dijkstra on the network as converted: its MIF gives no projection the program reads.</summary>
    <Fact>
    Public Sub DijkstraSurUnReseauSansProjection()
        Ouvre()
        Reseaux(8)
        Dim F = Application.OpenForms.OfType(Of Formes.Dessin.Reseaux.Dijkstra).Single
        CynorelFenetresTests.Controle(Of ComboBox)(F, "Variables").Text = "COUT"
        CynorelFenetresTests.Controle(Of ComboBox)(F, "NoeudA").Text = New MyTriPoint(2.5, 47.5).ToString
        CynorelFenetresTests.Controle(Of ComboBox)(F, "NoeudB").Text = New MyTriPoint(4.5, 45.5).ToString
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.Empty(Messages)
        Dim Chemin As ListViewItem = CynorelFenetresTests.Controle(Of Selrazo.Windows.Forms.ListView)(F, "ListeChemin").Items(0)
        Dim Villes = {New MyTriPoint(2.5, 47.5), New MyTriPoint(3.5, 46.5), New MyTriPoint(4.5, 45.5)}
        Assert.Equal(String.Join("->", Villes.Select(Function(V) V.ToString)), Chemin.SubItems(2).Text)
    End Sub

    ''' <summary>
    ''' Réseaux > Créer les noeuds, then Ford-Fulkerson on the network as converted (in degrees): the window opens on the
    ''' five numbered ends, named on the map, and gives the maximal flow from V1 (node 1) to V3 (node 3).
    ''' </summary>
    <Fact>
    Public Sub FordFulkersonSurLesNoeudsCrees()
        Ouvre()
        Reseaux(11)
        Reseaux(9)
        Dim F = Application.OpenForms.OfType(Of Formes.Dessin.Reseaux.FordFulkerson).Single
        Assert.Equal(5, CynorelFenetresTests.Controle(Of ComboBox)(F, "NoeudA").Items.Count)
        CynorelFenetresTests.Controle(Of ComboBox)(F, "NoeudA").Text = "1"
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "AddA").PerformClick()
        CynorelFenetresTests.Controle(Of ComboBox)(F, "NoeudB").Text = "3"
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "AddB").PerformClick()
        CynorelFenetresTests.Controle(Of ComboBox)(F, "VariableAversB").Text = "COUT"
        CynorelFenetresTests.Controle(Of ComboBox)(F, "VariableBversA").Text = "COUT"
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' The cut {V2-V3, V4-V3, V1-V5} holds 10 + 25 + 12.
        Assert.Contains("47", CynorelFenetresTests.Controle(Of Label)(F, "Resultat").Text)
    End Sub
    ''' <summary>An edge whose end vertex repeats its central one is placed between its two distinct vertices.</summary>
    <Fact>
    Public Sub PositionDUnTronconAuSommetRepete()
        Dim R = CType(Ouvre()(0), Couches.MyReseau)
        R.mPts(0).mOp = New MyTriPointArray From {New MyTriPoint(2.5, 47.5), New MyTriPoint(3.5, 46.5), New MyTriPoint(3.5, 46.5)}
        Assert.Equal(New MyTriPoint(3, 47).ToString, R.GetPosition.ToString)
    End Sub
    ''' <summary>
    ''' PROC GOOGLEMAPJS on the zones map, as ClasseLangage.ProcGOOGLEMAPJS runs it: the page's numbers are written with a
    ''' decimal point; a variable of LISTEVARS that the table lacks is named in the journal.
    ''' </summary>
    <Fact>
    Public Sub PageGoogleMapsDesZones()
        Dim Journal As New List(Of String)
        Dim Page As String = Path.Combine(Dossier, "zones.js")
        Dim Lance = Sub(Variables As String)
                        Dim Proc As New Procedures.ClasseProcGOOGLEMAPJS(CC)
                        AddHandler Proc.InfoLog, AddressOf Journal.Add
                        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GOOGLEMAPJS").Clone(), MyProc)
                        Options.AddLignes({"JAVASCRIPT OPACITE=50", "SAVEAS NOM=ESSAI.zones", "DATAS LISTEVARS=" & Variables})
                        Try
                            Proc.SetProcOptions(Options)
                        Catch ex As Exception
                            Journal.Add(ex.Message)
                        End Try
                    End Sub
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, "zones.mif"), Path.Combine(Dossier, "zones.msh"))
        MyMenuManager.MenuOuvreMSH(Path.Combine(Dossier, "zones.msh"))
        Lance("CODE")
        Dim Texte As String = File.ReadAllText(Page)
        ' Minified: the script parsed (the minifier hands back a script that does not parse as it is).
        Assert.DoesNotContain("Création du polygone", Texte)
        Assert.Matches("strokeWeight:\d*\.\d+,", Texte)
        Assert.Contains("fillOpacity:.5", Texte)
        Lance("ABSENTE")
        Assert.Contains(Journal, Function(L) L.Contains("La variable ABSENTE n'existe pas"))
    End Sub
End Class

''' <summary>
''' The format conversions, each PROC run as the script language runs PROC name ... FINPROC (the option template
''' cloned from the catalogue, the block's lines added, SetProcOptions), on tests/data copied into a new data folder that
''' is a library, in the fr-FR culture.
''' </summary>
<Collection("Config")>
Public Class CarteFormatsTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem5f-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Journal As New List(Of String)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        ' The databases the program declares at its start, which the TAB step looks its output up in.
        If Selrazo.Data.Declarations.DataBases Is Nothing Then Selrazo.Data.Declarations.DataBases = New Selrazo.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Function Fichier(ByVal Nom As String) As String
        Return Path.Combine(Dossier, Nom)
    End Function

    ''' <summary>A file of the data folder as a script names it, in its library.</summary>
    Private Shared Function Essai(ByVal Nom As String) As String
        Return "ESSAI." & Nom
    End Function

    ''' <summary>Runs PROC Nom with the given lines, its journal kept in Journal.</summary>
    Private Sub Proc(ByVal Nom As String, ByVal ParamArray Lignes() As String)
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(Nom).Clone(), MyProc)
        P.AddLignes(Lignes)
        Select Case Nom
            Case "MIFTOMSH"
                Dim C As New Procedures.ClasseProcMIFTOMSH
                AddHandler C.Infolog, AddressOf Journal.Add
                C.SetProcOptions(P)
            Case "MSHTOSHP"
                Dim C As New Procedures.ClasseProcMSHTOSHP
                AddHandler C.Infolog, AddressOf Journal.Add
                C.SetProcOptions(P)
            Case "E00TOMSH"
                Dim C As New Procedures.ClasseProcE00TOMSH
                AddHandler C.Infolog, AddressOf Journal.Add
                C.SetProcOptions(P)
            Case "AITOMSH"
                Dim C As New Procedures.ClasseProcAITOMSH
                AddHandler C.Infolog, AddressOf Journal.Add
                C.SetProcOptions(P)
            Case "FUSIONMSH"
                Dim C As New Procedures.ClasseProcFUSIONMSH
                AddHandler C.Infolog, AddressOf Journal.Add
                ' The script it writes runs in the language, as ClasseLangage.ProcFUSIONMSH hands it on.
                AddHandler C.Compile, Sub(Code, Silencieux, Force) Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile(Code, Silencieux, Force)
                C.SetProcOptions(P)
        End Select
    End Sub

    ''' <summary>The box of a .msh header (four doubles from byte 36) or of a .shp header (from byte 36 too).</summary>
    Private Function Boite(ByVal Nom As String) As Double()
        Dim B() As Byte = File.ReadAllBytes(Fichier(Nom))
        Return Enumerable.Range(0, 4).Select(Function(i) BitConverter.ToDouble(B, 36 + 8 * i)).ToArray
    End Function

    <Fact>
    Public Sub FusionDeDeuxFichiersMsh()
        For Each N As String In {"nord", "sud"}
            Proc("MIFTOMSH", "FICHIERMIF " & Essai("zones.mif"), "FICHIERMSH " & Essai(N & ".msh"))
        Next
        Proc("FUSIONMSH", "FICHIER1MSH " & Essai("nord.msh"), "FICHIER2MSH " & Essai("sud.msh"), "SORTIE FICHIER=" & Essai("fusion.msh"))
        Assert.DoesNotContain(Journal, Function(L) L.Contains("Object reference"))
        Dim Lecteur As New Formats.MSH.MyMSH
        Lecteur.Lance(Fichier("fusion.msh"), "", False)
        ' The zones of both files, the second file's identifiers made free again, and their rows.
        Assert.Equal(18, Lecteur.Cs.Count)
        Assert.Equal(18, Enumerable.Range(0, 18).Select(Function(i) Lecteur.Cs.Item(i).Identifiant).Distinct.Count)
        Assert.Equal(18, Lecteur.Cs.TableSELRAZO.N)
    End Sub

    ''' <summary>MIF, E00 and AI to MSH, then MSH to SHP: each header holds the shapes' box (the zones span 2-5 E, 45-48 N).</summary>
    <Fact>
    Public Sub BoitesDesEnTetesConverties()
        Proc("MIFTOMSH", "FICHIERMIF " & Essai("zones.mif"), "FICHIERMSH " & Essai("zones.msh"))
        Assert.Equal({2.0, 45, 5, 48}, Boite("zones.msh"))
        Proc("MSHTOSHP", "FICHIERMSH " & Essai("zones.msh"), "FICHIERSHP " & Essai("zones.shp"))
        Assert.Equal({2.0, 45, 5, 48}, Boite("zones.shp"))
        File.WriteAllLines(Fichier("arcs.e00"), {
            "EXP  0 /ESSAI/ARCS.E00",
            "ARC  2",
            "         1         1         0         0         1         2         3",
            " 2.0000000E+00 4.7000000E+01 3.0000000E+00 4.7000000E+01",
            " 4.0000000E+00 4.7000000E+01",
            "         2         2         0         0         2         3         2",
            " 4.0000000E+00 4.7000000E+01 4.0000000E+00 4.6000000E+01",
            "        -1         0         0         0         0         0         0",
            "EOS"})
        Proc("E00TOMSH", "FICHIERE00 " & Essai("arcs.e00"), "FICHIERMSH " & Essai("arcs.msh"))
        Assert.Equal({2.0, 46, 4, 47}, Boite("arcs.msh"))
        File.WriteAllLines(Fichier("plan.ai"), {
            "%!PS-Adobe-3.0", "%%Creator: Adobe Illustrator(R) 8.0", "%%EndComments",
            "%AI5_BeginLayer", "1 1 1 1 0 0 0 79 128 255 0 50 Lb", "(Zones) Ln",
            "%AI3_Note:A1", "0 0 m", "10 0 l", "10 10 l", "0 10 l", "f",
            "%AI3_Note:A2", "10 0 m", "20 0 l", "20 10 l", "10 10 l", "f",
            "LB", "%AI5_EndLayer--", "%%EOF"})
        Directory.CreateDirectory(Fichier("ai"))
        Proc("AITOMSH", "FICHIERAI " & Essai("plan.ai"), "REPDEST " & Fichier("ai"))
        Assert.Equal({0.0, 0, 20, 10}, Boite(Path.Combine("ai", "Zones.msh")))
    End Sub
End Class

''' <summary>The GPS window's trace editor and profile, started from the window's own menus, on the trace of tests/data.</summary>
<Collection("Cynorel")>
Public Class CarteEditeurGPSTests
    Implements IClassFixture(Of ProgrammeGPS)

    Private ReadOnly Prog As ProgrammeGPS

    Public Sub New(ByVal Prog As ProgrammeGPS)
        Me.Prog = Prog
        Prog.Messages.Clear()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        ' The border library of this start's data folder, as a new process reads it (a test of another class may have
        ' read the one of another folder first).
        Selrazo.Utilities.Dessin.MyBords.Instance.Load()
    End Sub

    Private ReadOnly Property GPS As Couches.Traces.GPSControl
        Get
            Return CType(Prog.Fenetre.Controls.Find("CartesControl1", True)(0), Couches.Traces.GPSControl)
        End Get
    End Property

    ''' <summary>Fichier > Ouvrir GPX on the trace of tests/data.</summary>
    Private Sub OuvreTrace()
        Prog.Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(F)
                F.Controls.Find("Nom", True)(0).Text = "trace.gpx"
                CType(F.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
            End Sub
        CarteGPSTests.Clic(0, 1)
    End Sub

    ''' <summary>The pixels of a window's control as it paints them.</summary>
    Private Shared Function Image(ByVal C As Control) As Drawing.Bitmap
        Application.DoEvents()
        Thread.Sleep(50)
        Dim B As New Drawing.Bitmap(C.Width, C.Height)
        C.DrawToBitmap(B, New Drawing.Rectangle(0, 0, C.Width, C.Height))
        Return B
    End Function

    ''' <summary>A click of the left button on a control, at a pixel.</summary>
    Private Shared Sub Clique(ByVal C As Control, ByVal Pt As Drawing.PointF)
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, {New MouseEventArgs(MouseButtons.Left, 1, CInt(Pt.X), CInt(Pt.Y), 0)})
    End Sub

    ''' <summary>
    ''' Fichier > Nouvelle trace, Modifier on the opened trace: its middle point moved with the mouse keeps its elevation
    ''' (250 m), then the last point is deleted (the attributes were rebuilt over the old point count).
    ''' </summary>
    <Fact>
    Public Sub EditeurDeplaceEtSupprimeDesPoints()
        OuvreTrace()
        Dim Trace As Couches.Traces.MyTraceGPS = GPS.SelectedTrace
        Prog.Reponses(GetType(Formes.Dessin.Traces.EditTraceGPS)) =
            Sub(F)
                Dim E = CType(F, Formes.Dessin.Traces.EditTraceGPS)
                Dim P2 As Control = F.Controls.Find("P2", True)(0)
                Dim Points = CType(GetType(Formes.Dessin.Traces.EditTraceGPS).GetField("mSelPoints", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F), MyTriPointArray)
                Dim Bouton = Sub(Tag As String) CType(F.Controls.Find("HBBand1", True)(0).Controls.Cast(Of Control).Single(Function(B) CStr(B.Tag) = Tag), Selrazo.Windows.Forms.HoverGradientButton).PerformClick()
                Try
                    Bouton("C_DEPLACER")
                    Dim Milieu As Drawing.PointF = E.GetPTPBoxFromReelCoordonnees(Points(1))
                    Clique(P2, Milieu)
                    Clique(P2, New Drawing.PointF(Milieu.X + 20, Milieu.Y))
                    Bouton("C_SUPPRPT")
                    Clique(P2, E.GetPTPBoxFromReelCoordonnees(Points(2)))
                    CType(F.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
                Catch ex As Exception
                    Prog.Messages.Add(ex.ToString)
                    F.DialogResult = DialogResult.Cancel
                End Try
            End Sub
        Prog.Reponses(GetType(Formes.Dessin.Traces.DessinTraces)) =
            Sub(F)
                CType(F.Controls.Find("Button4", True)(0), System.Windows.Forms.Button).PerformClick()
                CType(F.Controls.Find("Fermer", True)(0), System.Windows.Forms.Button).PerformClick()
            End Sub
        CarteGPSTests.Clic(0, 2)
        Assert.True(Prog.Messages.Count = 0, String.Join(vbLf, Prog.Messages))
        Assert.Equal({200.0, 250}, Trace.mOp.Cast(Of MyTriPoint).Select(Function(P) Math.Round(P.Z, 3)))
        Assert.True(Trace.mOp(1).X > 2.35, Trace.mOp(1).X.ToString)
    End Sub

    ''' <summary>
    ''' Trace active > Profil: the map pane beside the chart draws the trace's line (its default style Rouge2 was no
    ''' border of the library, so only the points' dots were drawn).
    ''' </summary>
    <Fact>
    Public Sub ProfilMontreLaTraceSurSaCarte()
        OuvreTrace()
        Dim Traces As Integer = 0
        Prog.Reponses(GetType(Formes.Dessin.Traces.ProfilTraceGPS)) =
            Sub(F)
                ' The pane is drawn by a thread of its own: looked at until the line shows, for 10 seconds at most.
                Dim Fin As Date = Now.AddSeconds(10)
                While Traces <= 300 And Now < Fin
                    Using B As Drawing.Bitmap = Image(F.Controls.Find("P2", True)(0))
                        ' Above the zoom buttons of the pane's foot.
                        Dim Fond As Drawing.Color = B.GetPixel(0, 0)
                        Traces = Enumerable.Range(0, B.Width * (B.Height - 40)).Count(Function(i) B.GetPixel(i Mod B.Width, i \ B.Width) <> Fond)
                    End Using
                End While
                F.DialogResult = DialogResult.Cancel
            End Sub
        CarteGPSTests.Clic(1, 1)
        Assert.Empty(Prog.Messages)
        Assert.True(Traces > 300, Traces.ToString)
    End Sub
End Class
