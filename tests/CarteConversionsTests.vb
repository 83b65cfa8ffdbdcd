Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The format conversions: each PROC runs the way the script language runs PROC name ... FINPROC (the
''' option template cloned from the catalogue, the block's lines added, SetProcOptions), on tests/data copied into
''' a new data folder, and the result is read back with the program's own MSH reader as CartesControl.OuvreMSH
''' reads it. The culture is fr-FR.
''' </summary>
<Collection("Config")>
Public Class CarteConversionsTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "carte-m3-" & Guid.NewGuid.ToString("N"))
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
        ' The data folder is a library, as the program asks before it uses a table of another folder.
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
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

    ''' <summary>Runs PROC Nom with the given lines, its journal kept in Journal.</summary>
    Private Sub Proc(ByVal Nom As String, ByVal ParamArray Lignes() As String)
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(Nom).Clone(), MyProc)
        P.AddLignes(Lignes)
        Select Case Nom
            Case "MIFTOMSH"
                Dim C As New Procedures.ClasseProcMIFTOMSH
                AddHandler C.Infolog, AddressOf Journal.Add
                C.SetProcOptions(P)
            Case "SHPTOMSH"
                Dim C As New Procedures.ClasseProcSHPTOMSH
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
                C.SetProcOptions(P)
        End Select
    End Sub

    ''' <summary>
    ''' An MSH file read as CartesControl.OuvreMSH reads it: a zones file is the map itself, another shape is a
    ''' layer of a new map whose bounds come from the file's header.
    ''' </summary>
    Private Shared Function Lit(ByVal Msh As String) As Base.MyCartes
        Dim Info As New MyMSHInfo
        Info.Lance(Msh)
        Dim Lecteur As New MyMSH
        If Info.Shape = MyMSHInfo.ShapesEnum.Polygon Then
            Lecteur.Lance(Msh, "", False)
            Return Lecteur.Cs
        End If
        Dim Cs As New Base.MyCartes
        Cs.OrigineBounds = Info.Bounds
        Cs.Bounds = Info.Bounds
        Lecteur.Lance(Cs, Msh, "")
        Return Cs
    End Function

    <Fact>
    Public Sub MifEnMsh()
        Proc("MIFTOMSH", "FICHIERMIF " & Fichier("zones.mif"), "FICHIERMSH " & Fichier("zones.msh"))
        Dim Cs As Base.MyCartes = Lit(Fichier("zones.msh"))
        Assert.Equal(9, Cs.Count)
        Assert.Equal(9, Cs.TableSELRAZO.N)
        Assert.Equal({"Z5", "Centre"}, Cs.TableSELRAZO.RecupLigneTexte(5).Take(2))

        ' A MIF of lines gives a network layer, one arc per line with its row.
        Proc("MIFTOMSH", "FICHIERMIF " & Fichier("reseau.mif"), "FICHIERMSH " & Fichier("reseau.msh"))
        Dim Rs As Couches.MyCoucheFactory = Lit(Fichier("reseau.msh")).mListeCouches("reseau")
        Assert.Equal(Selrazo.Carte.Fonctions.TypeDeParent.Reseau, Rs.TypeParent)
        Assert.Equal(7, Rs.Count)
        Assert.Equal(7, Rs.TableSELRAZO.N)
    End Sub

    ''' <summary>A big-endian Int32, as the shapefile's file code, lengths and offsets are written.</summary>
    Private Shared Sub GrosBout(ByVal W As BinaryWriter, ByVal V As Integer)
        Dim B() As Byte = BitConverter.GetBytes(V)
        Array.Reverse(B)
        W.Write(B)
    End Sub

    ''' <summary>The 100-byte header of a .shp or .shx of polygons: code, length in 16-bit words, version, type, box.</summary>
    Private Shared Sub EnTeteShp(ByVal W As BinaryWriter, ByVal Octets As Integer, ByVal Boite() As Double)
        GrosBout(W, 9994)
        W.Write(New Byte(19) {})
        GrosBout(W, Octets \ 2)
        W.Write(1000)
        W.Write(5)
        For Each D As Double In Boite
            W.Write(D)
        Next
        W.Write(New Byte(31) {})
    End Sub

    ''' <summary>
    ''' Writes Nom.shp, .shx and .dbf: one square polygon (one ring of five points) of side 1 per code, side by side
    ''' from (0, 0), and a dBase table with the text column CODE.
    ''' </summary>
    Private Sub EcritShapefile(ByVal Nom As String, ByVal ParamArray Codes() As String)
        Const Contenu As Integer = 44 + 4 + 5 * 16
        Dim Boite() As Double = {0, 0, Codes.Length, 1}
        Using Shp As New BinaryWriter(File.Create(Fichier(Nom & ".shp"))), Shx As New BinaryWriter(File.Create(Fichier(Nom & ".shx")))
            EnTeteShp(Shp, 100 + Codes.Length * (8 + Contenu), Boite)
            EnTeteShp(Shx, 100 + Codes.Length * 8, Boite)
            For i As Integer = 0 To Codes.Length - 1
                GrosBout(Shx, (100 + i * (8 + Contenu)) \ 2)
                GrosBout(Shx, Contenu \ 2)
                GrosBout(Shp, i + 1)
                GrosBout(Shp, Contenu \ 2)
                Shp.Write(5)
                For Each D As Double In {i, 0, i + 1, 1}
                    Shp.Write(D)
                Next
                Shp.Write(1)
                Shp.Write(5)
                Shp.Write(0)
                For Each Pt() As Double In {New Double() {i, 0}, New Double() {i, 1}, New Double() {i + 1, 1}, New Double() {i + 1, 0}, New Double() {i, 0}}
                    Shp.Write(Pt(0))
                    Shp.Write(Pt(1))
                Next
            Next
        End Using
        Using Dbf As New BinaryWriter(File.Create(Fichier(Nom & ".dbf")))
            Dbf.Write(New Byte() {3, 124, 1, 1})
            Dbf.Write(Codes.Length)
            Dbf.Write(CShort(32 + 32 + 1))
            Dbf.Write(CShort(1 + 4))
            Dbf.Write(New Byte(19) {})
            Dbf.Write(Text.Encoding.ASCII.GetBytes("CODE".PadRight(11, ChrW(0))))
            Dbf.Write(CByte(AscW("C"c)))
            Dbf.Write(New Byte(3) {})
            Dbf.Write(New Byte() {4, 0})
            Dbf.Write(New Byte(13) {})
            Dbf.Write(CByte(&HD))
            For Each C As String In Codes
                Dbf.Write(Text.Encoding.ASCII.GetBytes(" " & C.PadRight(4)))
            Next
            Dbf.Write(CByte(&H1A))
        End Using
    End Sub

    <Fact>
    Public Sub ShpEnMsh()
        EcritShapefile("carres", "S1", "S2")
        Proc("SHPTOMSH", "FICHIERSHP " & Fichier("carres.shp"), "FICHIERMSH " & Fichier("carres.msh"))
        Dim Cs As Base.MyCartes = Lit(Fichier("carres.msh"))
        Assert.Equal(2, Cs.Count)
        Assert.Equal("S2", Cs.TableSELRAZO.RecupLigneTexte(2)(0))
        Dim Carre As Base.MyCarte = CType(Cs.Item(1), Base.MyCarte)
        Carre.OpenPTS()
        Assert.Equal(5, Carre.mPts(0).mOp.Length)
        Assert.Equal(2.0, Carre.mPts.GetBounds.Right, 6)
    End Sub

    <Fact>
    Public Sub MshEnShp()
        Proc("MIFTOMSH", "FICHIERMIF " & Fichier("zones.mif"), "FICHIERMSH " & Fichier("zones.msh"))
        Proc("MSHTOSHP", "FICHIERMSH " & Fichier("zones.msh"), "FICHIERSHP " & Fichier("zones.shp"))
        Dim Shp() As Byte = File.ReadAllBytes(Fichier("zones.shp"))
        Assert.Equal(New Byte() {0, 0, &H27, &HA}, Shp.Take(4))
        Assert.Equal(5, BitConverter.ToInt32(Shp, 32))
        Assert.Equal(9, (New FileInfo(Fichier("zones.shx")).Length - 100) \ 8)
        ' The dBase table holds the nine rows of the zones' attribute table.
        Dim Dbf() As Byte = File.ReadAllBytes(Fichier("zones.dbf"))
        Assert.Equal(9, BitConverter.ToInt32(Dbf, 4))
        Assert.Contains(" Z5  Centre", Text.Encoding.ASCII.GetString(Dbf))
    End Sub

    <Fact>
    Public Sub E00EnMsh()
        ' An ARC section in single precision: two arcs of three and two points.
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
        Proc("E00TOMSH", "FICHIERE00 " & Fichier("arcs.e00"), "FICHIERMSH " & Fichier("arcs.msh"))
        Dim Rs As Couches.MyCoucheFactory = Lit(Fichier("arcs.msh")).mListeCouches("arcs")
        Assert.Equal(Selrazo.Carte.Fonctions.TypeDeParent.Reseau, Rs.TypeParent)
        Assert.Equal(2, Rs.Count)
        Assert.Equal(2, Rs.TableSELRAZO.N)
    End Sub

    <Fact>
    Public Sub AIEnMsh()
        ' One Illustrator layer "Zones" holding two filled squares named A1 and A2.
        File.WriteAllLines(Fichier("plan.ai"), {
            "%!PS-Adobe-3.0", "%%Creator: Adobe Illustrator(R) 8.0", "%%EndComments",
            "%AI5_BeginLayer", "1 1 1 1 0 0 0 79 128 255 0 50 Lb", "(Zones) Ln",
            "%AI3_Note:A1", "0 0 m", "10 0 l", "10 10 l", "0 10 l", "f",
            "%AI3_Note:A2", "10 0 m", "20 0 l", "20 10 l", "10 10 l", "f",
            "LB", "%AI5_EndLayer--", "%%EOF"})
        Directory.CreateDirectory(Fichier("ai"))
        Proc("AITOMSH", "FICHIERAI " & Fichier("plan.ai"), "REPDEST " & Fichier("ai"))
        Dim Cs As Base.MyCartes = Lit(Path.Combine(Fichier("ai"), "Zones.msh"))
        Assert.Equal(2, Cs.Count)
        Assert.Equal("A2", Cs.TableSELRAZO.RecupLigneTexte(2)(0))
    End Sub

    <Fact>
    Public Sub FusionDeFondsMsh()
        Directory.CreateDirectory(Fichier("fonds"))
        Déclarations.CONFIG.GENERAL.mLibs.Add("FONDS", Fichier("fonds"))
        For Each N As String In {"nord", "sud"}
            Proc("MIFTOMSH", "FICHIERMIF " & Fichier("zones.mif"), "FICHIERMSH " & Path.Combine(Fichier("fonds"), N & ".msh"))
        Next
        Proc("FUSIONMSH", "FICHIERS LIBRAIRIE=FONDS PATTERN=*.msh", "SORTIE FICHIER=" & Fichier("fusion.msh"))
        ' The zones of both files, the second file's identifiers made free again.
        Dim Cs As Base.MyCartes = Lit(Fichier("fusion.msh"))
        Assert.Equal(18, Cs.Count)
        Assert.Equal(18, Enumerable.Range(0, 18).Select(Function(i) Cs.Item(i).Identifiant).Distinct.Count)
    End Sub

    <Fact>
    Public Sub MifAbsentDansLeJournal()
        Proc("MIFTOMSH", "FICHIERMIF " & Fichier("absent.mif"), "FICHIERMSH " & Fichier("absent.msh"))
        Assert.Contains(Journal, Function(L) L.StartsWith("ERREUR:") AndAlso L.Contains("absent.mif"))
        Assert.False(File.Exists(Fichier("absent.msh")))
    End Sub

End Class

''' <summary>
''' The network and point analyses through CartesControl hosted as 016's map window hosts it, each started from
''' its menu entry: the zones of tests/data as the map, the network and towns as layers (turned into MSH by the
''' program's converter), in a new data folder that is a library, in the fr-FR culture. A job's own dialogs are answered
''' by the test (Reponses); any other modal window is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteAnalysesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem3-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Drawing.Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    ''' <summary>The map window's menus, filled as 016's Cartes.CreeMenu fills them.</summary>
    Private ReadOnly MenuAnalyses, MenuCouches As New ToolStripMenuItem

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
        Barre.Items.AddRange({MenuAnalyses, MenuCouches})
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        ' The layer list of the parent window, as 016's Mother holds it.
        Dim Calques As New Formes.Calques.CalqueControl With {.Dock = DockStyle.Right}
        Fenetre.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        MyMenuManager.SetMenuFichier(New ToolStripMenuItem, CC)
        MyMenuManager.SetMenuAnalyses(MenuAnalyses, CC)
        MyMenuManager.SetMenuCouches(MenuCouches, CC)
        Application.DoEvents()
    End Sub

    ''' <summary>An exception raised in a window's event, which the program reports in a dialog.</summary>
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
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                R(F)
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function Champ(Of T As Control)(ByVal F As Form, ByVal Nom As String) As T
        Return CType(F.Controls.Find(Nom, True)(0), T)
    End Function

    ''' <summary>Clicks an entry of a menu that MyMenuManager filled, through its submenus (indexes as the handlers count).</summary>
    Private Shared Sub Clic(ByVal Menu As ToolStripMenuItem, ByVal ParamArray Index() As Integer)
        For Each i As Integer In Index
            Menu.ShowDropDown()
            Menu = CType(Menu.DropDownItems(i), ToolStripMenuItem)
        Next
        Menu.PerformClick()
    End Sub

    ''' <summary>The one tool window of that type the job opened.</summary>
    Private Shared Function Outil(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T).Single
    End Function

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>
    ''' A copy of tests/data's Nom.mif/.mid named Nom + "m", its coordinates multiplied by 100 000: a map in metres, as
    ''' a projected one is (the labels of a map a few units wide would be drawn thousands of points high).
    ''' </summary>
    Private Function EnMetres(ByVal Nom As String) As String
        Dim Lignes = File.ReadAllLines(Path.Combine(Dossier, Nom & ".mif")).Select(
            Function(L)
                Dim Mots() As String = L.Trim.Split(" "c)
                If Mots.Length < 2 OrElse Not Mots.Skip(If(Mots(0) = "Line", 1, 0)).All(Function(M) IsNumeric(M)) Then Return L
                Return String.Join(" ", Mots.Select(Function(M) If(IsNumeric(M), (Double.Parse(M, CultureInfo.InvariantCulture) * 100000).ToString(CultureInfo.InvariantCulture), M)))
            End Function)
        File.WriteAllLines(Path.Combine(Dossier, Nom & "m.mif"), Lignes)
        File.Copy(Path.Combine(Dossier, Nom & ".mid"), Path.Combine(Dossier, Nom & "m.mid"))
        Return Nom & "m"
    End Function

    ''' <summary>The zones of tests/data as the map, the given layer over it, made the active layer.</summary>
    Private Function Ouvre(ByVal Couche As String, Optional ByVal Zones As String = "zones") As Couches.MyCoucheFactory
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH(Zones), MSH(Couche)})
        Dim C As Couches.MyCoucheFactory = CC.mCarte.mListeCouches(Couche)
        C.ActiverCouche()
        Return C
    End Function

    <Fact>
    Public Sub DijkstraDonneLeCheminLePlusCourt()
        Ouvre("reseau")
        ' The map's projection as the Coordinates menu sets it: Lambert 93, in metres (the MIF gives none).
        CC.mCarte.Projection = CType(Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1001).Clone, IProjection)
        Clic(MenuCouches, 2, 8)
        Dim F = Outil(Of Formes.Dessin.Reseaux.Dijkstra)()
        ' The vertices are the network's points, from town V1 (2.5, 47.5) to V3 (4.5, 45.5), the roads weighed by their length.
        Champ(Of ComboBox)(F, "Variables").Text = "COUT"
        Champ(Of ComboBox)(F, "NoeudA").Text = New MyTriPoint(2.5, 47.5).ToString
        Champ(Of ComboBox)(F, "NoeudB").Text = New MyTriPoint(4.5, 45.5).ToString
        Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.Empty(Messages)
        Dim Chemin As ListViewItem = Champ(Of Selrazo.Windows.Forms.ListView)(F, "ListeChemin").Items(0)
        ' V1 - V2 - V3, the diagonal (2 x 1.41 m against 4 m by V4 or V5), in minutes at the default 90, with its decimals.
        Dim Villes = {New MyTriPoint(2.5, 47.5), New MyTriPoint(3.5, 46.5), New MyTriPoint(4.5, 45.5)}
        Assert.Equal(String.Join("->", Villes.Select(Function(V) V.ToString)), Chemin.SubItems(2).Text)
        Assert.Equal("1,89", Chemin.SubItems(1).Text)
    End Sub

    <Fact>
    Public Sub FordFulkersonDonneLeFlotMaximum()
        Ouvre(EnMetres("reseau"), EnMetres("zones"))
        ' The node columns chosen in the data panel, as the main window hands them on.
        CC.SetIDORIVar("ORIGINE")
        CC.SetIDDESTVar("DESTINATION")
        Clic(MenuCouches, 2, 9)
        Dim F = Outil(Of Formes.Dessin.Reseaux.FordFulkerson)()
        Champ(Of ComboBox)(F, "NoeudA").Text = "V1"
        Champ(Of System.Windows.Forms.Button)(F, "AddA").PerformClick()
        Champ(Of ComboBox)(F, "NoeudB").Text = "V3"
        Champ(Of System.Windows.Forms.Button)(F, "AddB").PerformClick()
        Champ(Of ComboBox)(F, "VariableAversB").Text = "COUT"
        Champ(Of ComboBox)(F, "VariableBversA").Text = "COUT"
        Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.Empty(Messages)
        ' From V1 to V3, the roads' COUT both ways as capacities: the cut {V2-V3, V4-V3, V1-V5} holds 10 + 25 + 12.
        Assert.Contains("47", Champ(Of Label)(F, "Resultat").Text)
    End Sub

    <Fact>
    Public Sub OptimisationDeTourneeDesVilles()
        Ouvre("villes")
        Clic(MenuCouches, 3, 13)
        Dim F = Outil(Of Formes.Dessin.Points.OptimisationTournee)()
        Champ(Of RadioButton)(F, "IsVolOiseau").Checked = True
        Champ(Of TextBox)(F, "maxGenerationTextBox").Text = "1000"
        Champ(Of System.Windows.Forms.Button)(F, "StartButton").PerformClick()
        Assert.Empty(Messages)
        ' The four corner towns of a 2 x 2 square and V2 at its centre: the square's round with one side (2) replaced by
        ' the two half-diagonals to the centre (2 x 1.41).
        Assert.Equal((6 + 2 * Math.Sqrt(2)).ToString("0.00"), Champ(Of Label)(F, "lastFitnessValue").Text)
    End Sub

    <Fact>
    Public Sub BarycentreDesVillesPondereParLaPopulation()
        Dim Villes = CType(Ouvre("villes"), Couches.MyVilles)
        Clic(MenuCouches, 3, 14)
        Dim F = Outil(Of Formes.Dessin.Points.Barycentre)()
        Assert.Equal("POP", Champ(Of ComboBox)(F, "VPoids").Text)
        Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Champ(Of System.Windows.Forms.Button)(F, "AddPt").PerformClick()
        Assert.Empty(Messages)
        ' The point added to the towns: sum(POP x coordinate) / sum(POP) over the five towns (91 000 people).
        Dim B As Couches.MyVille = Villes.Item(5)
        Assert.Equal("Barycentre1", B.Identifiant)
        Assert.Equal(334500 / 91000, B.Coord.X, 4)
        Assert.Equal(4255500 / 91000, B.Coord.Y, 4)
        Assert.Equal(6, Villes.TableSELRAZO.N)
    End Sub

    <Fact>
    Public Sub PotentielDesZonesPourChaqueVille()
        Dim Villes = Ouvre("villes")
        ' Each town's potential: the sum over the zones of SURFACE / distance between the town and the zone's centre.
        Reponses(GetType(Formes.Dessin.Points.PotentielPoints)) =
            Sub(F)
                Champ(Of RadioButton)(F, "BY_Var").Checked = True
                Champ(Of RadioButton)(F, "Somme").Checked = True
                Champ(Of CheckBox)(F, "IsRayon").Checked = False
                Champ(Of Control)(F, "Synt").Text = "SURFACE/_D_"
                Champ(Of System.Windows.Forms.Button)(F, "Appliquer").PerformClick()
            End Sub
        Clic(MenuAnalyses, 6)
        Assert.Empty(Messages)
        ' V2 stands at the centre of zone Z5: distance 0 (counted as 1) to Z5, 1 to Z2, Z4, Z6, Z8, and 1.41 to the corners.
        Dim V2() As String = Villes.TableSELRAZO.RecupLigneTexte(2)
        Dim Attendu As Double = 10400 + 10100 + 10300 + 10500 + 10700 + (10000 + 10200 + 10600 + 10800) / Math.Sqrt(2)
        Assert.Equal("_POTENTIEL_", Villes.TableSELRAZO.VariablesAttributs()(3).Nom)
        Assert.Equal(Attendu, Double.Parse(V2(3)), 1)
    End Sub
End Class

''' <summary>
''' The program as Champs.Main starts it (MyStart.Suite) on a new data folder, its main window shown, then
''' Fenêtres > GPS (MyParent.AfficheGPS: a 016 GPS window hosting a GPSControl), once for the GPS tests. Web tiles come
''' from the stand-in server. Dialogs are answered from Reponses; any other modal window is closed and its text kept in
''' Messages.
''' </summary>
Public Class ProgrammeGPS
    Implements IDisposable

    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Tuiles As New ServeurLocal
    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "gpsm3-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Public ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    Public ReadOnly Fenetre As Cynorel.GPS
    Public ReadOnly Sources As String

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Using R As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(MyLicenceProvider.MyLicence.GetCheminCleLicence())
            R.SetValue("DataPath", Dossier)
        End Using
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        ' A new process holds no libraries: the configuration of the new data folder makes them.
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        ' and a new language, whose events only this start handles.
        Selrazo.Langage.m_FonctionsDivers.TextPRG = New Selrazo.Langage.ClasseLangage
        Call New Cynorel.ONE_INSTANCE_APP.MyStart().Suite()
        ' The databases end their loading on another thread, into this main window.
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        ' The trace in the SOURCES library, where the open dialog starts.
        Sources = Directory.CreateDirectory(Déclarations.CONFIG.GENERAL.mLibs("SOURCES")).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "trace.gpx"), Path.Combine(Sources, "trace.gpx"))
        Cynorel.Champs.Maman.Show()
        Attendre(100)
        ' Fenêtres, the main window's own menu (MergeIndex 31 in MyParent.AddParentMenu), entry 1: GPS.
        Dim Fen = CType(Barre().Items.Cast(Of ToolStripItem).Single(Function(M) M.MergeIndex = 31), ToolStripMenuItem)
        Fen.DropDown.PerformLayout()
        Fen.DropDownItems(1).PerformClick()
        Application.DoEvents()
        Fenetre = Cynorel.Champs.GPSC.SelectedGPS
        ' A new install's map window, opened at the start, asks for a map: cancelled.
        Messages.Remove("OpenFile: Ouverture de fichier")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program ends as its main window closes, once its windows' messages are handled (as the other starts'
        ' tests end it).
        Attendre(500)
        Cynorel.Champs.Maman.Close()
        Cynorel.Champs.Maman.Dispose()
        Attendre(500)
        OublieLesMenus()
        ' As in a new process: the databases' end of loading waits for the next main window.
        Cynorel.Champs.Maman = Nothing
        Gardien.Stop()
        Thread.CurrentThread.CurrentCulture = Culture
        Tuiles.Dispose()
        Cle.Dispose()
        ' The next start makes its own libraries, as in a new process.
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                F.BeginInvoke(Sub() R(F))
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    ''' <summary>The main window's menu strip, where the GPS window puts its menus.</summary>
    Public Shared Function Barre() As MenuStrip
        Return CType(Cynorel.Champs.Maman.Controls.Find("MenuStrip1", True)(0), MenuStrip)
    End Function
End Class

''' <summary>The GPS window's jobs, each started from the window's own menus (GPS.CreeMenu on the main menu strip).</summary>
<Collection("Cynorel")>
Public Class CarteGPSTests
    Implements IClassFixture(Of ProgrammeGPS)

    Private ReadOnly Prog As ProgrammeGPS

    Public Sub New(ByVal Prog As ProgrammeGPS)
        Me.Prog = Prog
        Prog.Messages.Clear()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
    End Sub

    ''' <summary>Clicks an entry of the GPS window's menus (the five first of the strip; indexes as the handlers count).</summary>
    Friend Shared Sub Clic(ByVal Menu As Integer, ByVal ParamArray Index() As Integer)
        Dim M As ToolStripMenuItem = ProgrammeGPS.Barre().Items.OfType(Of ToolStripMenuItem).Where(Function(I) I.GetType Is GetType(ToolStripMenuItem)).ElementAt(Menu)
        For Each i As Integer In Index
            M.DropDown.PerformLayout()
            M = CType(M.DropDownItems(i), ToolStripMenuItem)
        Next
        M.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Fichier > Ouvrir GPX: the open dialog answered with a file of the SOURCES library.</summary>
    Private Sub OuvreGPX(ByVal Nom As String)
        Prog.Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(F)
                F.Controls.Find("Nom", True)(0).Text = Nom
                CType(F.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
            End Sub
        Clic(0, 1)
    End Sub

    Private ReadOnly Property GPS As Couches.Traces.GPSControl
        Get
            Return CType(Prog.Fenetre.Controls.Find("CartesControl1", True)(0), Couches.Traces.GPSControl)
        End Get
    End Property

    ''' <summary>
    ''' The trace of tests/data runs 0.2 degree north and 0.1 degree east from 2.3 E 48.8 N, in the view a new install opens:
    ''' 23.4 km on the ellipsoid. Opened, it is the selected trace.
    ''' </summary>
    <Fact>
    Public Sub OuvreUneTraceGPXEtLitSaLongueur()
        OuvreGPX("trace.gpx")
        Assert.Empty(Prog.Messages)
        Dim Trace As Couches.Traces.MyTraceGPS = GPS.SelectedTrace
        Assert.Same(GPS.mCarte.mTracesGPS(GPS.mCarte.mTracesGPS.Count - 1), Trace)
        Assert.Equal("Montee", Trace.mLibelle)
        Assert.Equal(3, Trace.mOp.Count)
        Assert.Equal(23.4, Trace.InfosParcours.DistTot, 1)
        Assert.Equal(" Km", Trace.InfosParcours.Unite)
        Dim Cadre As Drawing.RectangleF = Trace.GetCarteBounds.ToRectangleF
        Assert.True(New Drawing.RectangleF(0, 0, GPS.P.Width, GPS.P.Height).Contains(Cadre), Cadre.ToString)
    End Sub

    ''' <summary>Fichier > Sauver trace in the program's own format (.mgp), then the saved file opened again: the same trace.</summary>
    <Fact>
    Public Sub EnregistreLesTracesEtLesRouvre()
        OuvreGPX("trace.gpx")
        Dim Trace As Couches.Traces.MyTraceGPS = GPS.SelectedTrace
        Prog.Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                CType(F.Controls.Find("FiltreItem", True)(0), ComboBox).SelectedIndex = 0
                F.Controls.Find("Nom", True)(0).Text = "sauvee"
                CType(F.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
            End Sub
        Clic(0, 3)
        Assert.True(File.Exists(Path.Combine(Prog.Sources, "sauvee.mgp")))
        OuvreGPX("sauvee.mgp")
        Assert.Empty(Prog.Messages)
        Dim Relue As Couches.Traces.MyTraceGPS = GPS.SelectedTrace
        Assert.NotSame(Trace, Relue)
        Assert.Equal("Montee", Relue.mLibelle)
        Assert.Equal(3, Relue.mOp.Count)
        Assert.Equal(Trace.InfosParcours.DistTot, Relue.InfosParcours.DistTot, 6)
    End Sub

    ''' <summary>
    ''' Traces > Profil of the opened trace: the elevation chart is on the screen, read back from the display (a
    ''' 24-bit chart image filling the box drew nothing under Mono).
    ''' </summary>
    <Fact>
    Public Sub ProfilDeLaTraceAfficheLeGraphique()
        OuvreGPX("trace.gpx")
        Dim Couleurs As Integer = 0
        Prog.Reponses(GetType(Formes.Dessin.Traces.ProfilTraceGPS)) =
            Sub(F)
                Dim P As Control = F.Controls.Find("P", True)(0)
                For i As Integer = 1 To 10
                    Application.DoEvents()
                    Thread.Sleep(50)
                Next
                Using B As New Drawing.Bitmap(P.Width, P.Height), G As Drawing.Graphics = Drawing.Graphics.FromImage(B)
                    G.CopyFromScreen(P.PointToScreen(Drawing.Point.Empty), Drawing.Point.Empty, P.Size)
                    Couleurs = Enumerable.Range(0, P.Width * P.Height).Select(Function(i) B.GetPixel(i Mod P.Width, i \ P.Width)).Distinct.Count
                End Using
                F.DialogResult = DialogResult.Cancel
            End Sub
        Clic(1, 1)
        Assert.Empty(Prog.Messages)
        Assert.True(Couleurs > 10, Couleurs.ToString)
    End Sub
End Class

''' <summary>The GPS window of a new start, with no trace open.</summary>
<Collection("Cynorel")>
Public Class CarteGPSSansTrace
    Implements IClassFixture(Of ProgrammeGPS)

    Private ReadOnly Prog As ProgrammeGPS

    Public Sub New(ByVal Prog As ProgrammeGPS)
        Me.Prog = Prog
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
    End Sub

    ''' <summary>
    ''' Fichier > Nouvelle trace with no trace: the traces window shows the GPS window's view, in degrees (its tile
    ''' map once took the view in metres for degrees, the shared projection 1019 changed under it).
    ''' </summary>
    <Fact>
    Public Sub GestionDesTracesMontreLaVueDeLaFenetre()
        Dim Vue As MyRectangleF = Nothing
        Dim Centre As MyTriPoint = Nothing
        Prog.Reponses(GetType(Formes.Dessin.Traces.DessinTraces)) =
            Sub(F)
                Dim D = CType(F, Formes.Dessin.Traces.DessinTraces)
                Dim P As Control = F.Controls.Find("P", True)(0)
                Vue = D.DefaultOrigineBounds
                Centre = D.GetReelCoordonneesFromPTPBox(P.Width \ 2, P.Height \ 2)
                F.DialogResult = DialogResult.Cancel
            End Sub
        CarteGPSTests.Clic(0, 2)
        Assert.Empty(Prog.Messages)
        Assert.InRange(Centre.X, Vue.X, Vue.X + Vue.Width)
        Assert.InRange(Centre.Y, Vue.Y, Vue.Y + Vue.Height)
    End Sub
End Class
