Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Selrazo.Carte
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The imports of the map part. Each PROC runs as the script language runs
''' PROC name ... FINPROC, a trace opens as Fichier > Ouvrir GPX opens it, on files written in a new data folder that is a
''' library, in the fr-FR culture; a result is read back with the program's own MSH reader.
''' </summary>
<Collection("Config")>
Public Class CarteImportsTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem33-" & Guid.NewGuid.ToString("N"))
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

    ''' <summary>
    ''' Runs PROC Nom with the given lines on another thread, its journal kept in Journal; False when it has not ended
    ''' within 30 seconds.
    ''' </summary>
    Private Function Proc(ByVal Nom As String, ByVal ParamArray Lignes() As String) As Boolean
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(Nom).Clone(), MyProc)
        P.AddLignes(Lignes)
        Return Tasks.Task.Run(
            Sub()
                Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
                If Nom = "E00TOMSH" Then
                    Dim C As New Procedures.ClasseProcE00TOMSH
                    AddHandler C.Infolog, AddressOf Journal.Add
                    C.SetProcOptions(P)
                Else
                    Dim C As New Procedures.ClasseProcAITOMSH
                    AddHandler C.Infolog, AddressOf Journal.Add
                    C.SetProcOptions(P)
                End If
            End Sub).Wait(30000)
    End Function

    ''' <summary>A layer file read as a layer of a new map whose bounds come from the file's header.</summary>
    Private Shared Function Couche(ByVal Msh As String) As Couches.MyCoucheFactory
        Dim Info As New MyMSHInfo
        Info.Lance(Msh)
        Dim Cs As New Base.MyCartes
        Cs.OrigineBounds = Info.Bounds
        Cs.Bounds = Info.Bounds
        Dim Lecteur As New MyMSH
        Lecteur.Lance(Cs, Msh, "")
        Return Cs.mListeCouches(Path.GetFileNameWithoutExtension(Msh))
    End Function

    ''' <summary>
    ''' An Illustrator layer of two towns, its file ending after the last one with no end-of-layer line: the import
    ''' ends, and each town is stored once with its place and its name (each move-to line added the town once more, and
    ''' the end of the file was read again and again).
    ''' </summary>
    <Fact>
    Public Sub AIDeVillesSansFinDeCalque()
        File.WriteAllLines(Fichier("villes.ai"), {
            "%!PS-Adobe-3.0", "%%Creator: Adobe Illustrator(R) 8.0", "%%EndComments",
            "%AI5_BeginLayer", "1 1 1 1 0 0 0 79 128 255 0 50 Lb", "(Villes) Ln",
            "%AI3_Note:V1", "5 5 m", "S",
            "%AI3_Note:V2", "15 8 m", "S"})
        Directory.CreateDirectory(Fichier("ai"))
        Assert.True(Proc("AITOMSH", "FICHIERAI " & Fichier("villes.ai"), "REPDEST " & Fichier("ai")), "the import does not end")
        Dim Villes As Couches.MyCoucheFactory = Couche(Path.Combine(Fichier("ai"), "Villes.msh"))
        Assert.Equal(2, Villes.Count)
        Assert.Equal(2, Villes.TableSELRAZO.N)
        Assert.Equal("V2", Villes.TableSELRAZO.RecupLigneTexte(2)(0))
        Assert.Equal(15.0, CType(Villes.Item(1), Couches.MyVille).Coord.X, 6)
    End Sub

    ''' <summary>
    ''' An E00 of two arcs with their attribute table of two items: the import keeps each arc's row (the line after the
    ''' items was read as a third item, and the import failed); an E00 that holds a grid and no arc, label or polygon
    ''' section is refused in the journal (the import never ended).
    ''' </summary>
    <Fact>
    Public Sub E00AvecTableEtE00SansArcs()
        File.WriteAllLines(Fichier("arcs.e00"), {
            "EXP  0 /ESSAI/ARCS.E00",
            "ARC  2",
            "         1         1         0         0         1         2         3",
            " 2.0000000E+00 4.7000000E+01 3.0000000E+00 4.7000000E+01",
            " 4.0000000E+00 4.7000000E+01",
            "         2         2         0         0         2         3         2",
            " 4.0000000E+00 4.7000000E+01 4.0000000E+00 4.6000000E+01",
            "        -1         0         0         0         0         0         0",
            "IFO  2",
            "ARCS.AAT                  XX   2   2  19         2",
            "ARCS#             4-1   14-1  5-1 50-1  -1  -1-1                   1-",
            "NOM               8-1   22-1  8-1 20-1  -1  -1-1                   2-",
            "          1Nord    ",
            "          2Sud     ",
            "EOI",
            "EOS"})
        Assert.True(Proc("E00TOMSH", "FICHIERE00 " & Fichier("arcs.e00"), "FICHIERMSH " & Fichier("arcs.msh")))
        Dim Arcs As Couches.MyCoucheFactory = Couche(Fichier("arcs.msh"))
        Assert.Equal(2, Arcs.Count)
        Assert.Equal({"2", "Sud"}, Arcs.TableSELRAZO.RecupLigneTexte(2))

        File.WriteAllLines(Fichier("grille.e00"), {
            "EXP  0 /ESSAI/GRILLE.E00",
            "GRD  2",
            "         2         2         1-0.2147484E+10",
            " 1.0000000E+00 1.0000000E+00",
            " 0.0000000E+00 0.0000000E+00",
            " 2.0000000E+00 2.0000000E+00",
            " 1.0000000E+00 2.0000000E+00",
            " 3.0000000E+00 4.0000000E+00",
            "EOG",
            "EOS"})
        Journal.Clear()
        Assert.True(Proc("E00TOMSH", "FICHIERE00 " & Fichier("grille.e00"), "FICHIERMSH " & Fichier("grille.msh")), "the import does not end")
        Assert.Contains(Journal, Function(L) L.StartsWith("ERREUR:") AndAlso L.Contains("grille.e00"))
        Assert.False(File.Exists(Fichier("grille.msh")))
    End Sub

    ''' <summary>
    ''' A GPX track whose points have no elevation loads with every point, at elevation 0, its times beside them; on a
    ''' machine whose culture writes numbers with a dot, its coordinates are read as written (no trace was loaded, and
    ''' there "2.35" was read as 235).
    ''' </summary>
    <Fact>
    Public Sub GpxSansAltitude()
        File.WriteAllLines(Fichier("plat.gpx"), {
            "<?xml version=""1.0"" encoding=""UTF-8""?>",
            "<gpx version=""1.1"" creator=""tests"" xmlns=""http://www.topografix.com/GPX/1/1"">",
            "  <trk><name>Plat</name><trkseg>",
            "    <trkpt lat=""48.80"" lon=""2.30""><time>2020-05-01T10:00:00Z</time></trkpt>",
            "    <trkpt lat=""48.90"" lon=""2.35""><time>2020-05-01T10:06:00Z</time></trkpt>",
            "    <trkpt lat=""49.00"" lon=""2.40""><time>2020-05-01T10:12:00Z</time></trkpt>",
            "  </trkseg></trk>",
            "</gpx>"})
        For Each Nom As String In {"fr-FR", "en-US"}
            Thread.CurrentThread.CurrentCulture = New CultureInfo(Nom)
            Dim Traces As New Couches.Traces.MyTracesGPS
            Assert.True(Traces.Open(Fichier("plat.gpx"), Formats.Externes.MyMGP.TypeFichier.GPX), Nom)
            Dim Trace As Couches.Traces.MyTraceGPS = Traces(0)
            Assert.Equal(3, Trace.mOp.Count)
            Assert.Equal(2.35, Trace.mOp(1).X, 6)
            Assert.Equal(48.9, Trace.mOp(1).Y, 6)
            Assert.Equal(0.0, Trace.mOp(1).Z, 6)
            Assert.Equal(3, Trace.mAttributeSeries("HEURE").Count)
        Next
    End Sub

    ''' <summary>
    ''' The altitude of a place on an elevation tile, whose 2-byte cells are written high byte first: cell 10 of the first
    ''' row holds 1234 (the byte after the cell's first one was read, with the next cell's, in the machine's order).
    ''' </summary>
    <Fact>
    Public Sub AltitudeDUneTuileDEM()
        Dim Octets(23) As Byte
        Octets(20) = &H4 : Octets(21) = &HD2
        Octets(22) = &H1 : Octets(23) = &H2C
        File.WriteAllBytes(Fichier("tuile.dem"), Octets)
        Dim Dem As New Formats.Externes.MyDEM(Fichier("tuile.dem"))
        Assert.Equal(1234S, Dem.GetAltitude(New MyTriPoint(Dem.ULXMAP + 10 * Dem.XDIM, Dem.ULYMAP)))
    End Sub

End Class
