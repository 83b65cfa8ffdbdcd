Imports System.Drawing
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
''' The map jobs (layers, layout, geometry, coordinates) through CartesControl hosted as 016's map window hosts
''' it, each started from its menu entry. The data are tests/data turned into MSH by the program's converter, in a new
''' data folder, in the fr-FR culture. The job's dialogs are answered by the test (Reponses); any other modal window
''' is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteGeometrieTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem2-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The map window's menus, filled as 016's Cartes.CreeMenu fills them.</summary>
    Private ReadOnly MenuFichier, MenuCarte, MenuCouches, MenuZones, MenuCoordonnees As New ToolStripMenuItem

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        ' The preset backgrounds of this data folder, as the program loads them once its folder is known.
        Selrazo.Utilities.MyInstanceFactory.Instance(Selrazo.Utilities.MyInstanceFactory.TypeXMLObject.Background).Load()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(Dossier, "Temp"))
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAIS", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()

        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.AddRange({MenuFichier, MenuCarte, MenuCouches, MenuZones, MenuCoordonnees})
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        ' The layer list, zoom and projection panels of the parent window, as 016's Mother holds them.
        Dim Cote As New System.Windows.Forms.Panel With {.Dock = DockStyle.Right, .Width = 200}
        Dim Calques As New Formes.Calques.CalqueControl With {.Dock = DockStyle.Fill}
        Cote.Controls.Add(Calques)
        Fenetre.Controls.Add(Cote)
        CC.AddCalqueControl(Calques)
        CC.AddProjectionZoomControl(New Formes.Transformations.Geo.ProjectionsControl, New Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        MyMenuManager.SetMenuFichier(MenuFichier, CC)
        MyMenuManager.SetMenuCarte(MenuCarte, CC)
        MyMenuManager.SetMenuCouches(MenuCouches, CC)
        MyMenuManager.SetMenuZones(MenuZones, CC)
        MyMenuManager.SetMenuCoordonnees(MenuCoordonnees, CC)
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        Fenetre.Close()
        Fenetre.Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            ' A window of another thread (the program's wait screen) closes itself.
            If F.InvokeRequired OrElse Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                ' Answered from the window's own message loop, so that a dialog the answer opens gets its turn.
                F.BeginInvoke(Sub() R(F))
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

    ''' <summary>Clicks the entry of a menu that MyMenuManager filled (Index as the handler counts it).</summary>
    Private Shared Sub Clic(ByVal Menu As ToolStripMenuItem, ByVal Index As Integer)
        Menu.ShowDropDown()
        Menu.DropDownItems(Index).PerformClick()
    End Sub

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>The zones of tests/data as the map, the towns as a layer over it.</summary>
    Private Sub OuvreZonesEtVilles()
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("villes")})
        Assert.Equal(9, CC.mCarte.Count)
    End Sub

    <Fact>
    Public Sub VoronoiDesVillesDonneUneZoneParVille()
        OuvreZonesEtVilles()
        Dim Villes = CType(CC.mCarte.Points.Item("VILLES"), Couches.MyCoucheFactory)
        Villes.ActiverCouche()
        Reponses(GetType(Formes.Transformations.MyVoronoi)) =
            Sub(F)
                Champ(Of CheckBox)(F, "IsExport").Checked = True
                Champ(Of CheckBox)(F, "IsSuperpose").Checked = True
                Champ(Of CheckBox)(F, "IsFermer").Checked = True
                Champ(Of Label)(F, "FondExport").Text = "TEMP.VORONOI"
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Clic(MenuZones, 5)

        Assert.Empty(Messages)
        Assert.Equal(5, CC.mCarte.Polygones.Item("VILLES_VORONOI").Count)
        ' The file written, read back as a map: each town lies in the one zone that bears its code.
        Dim Points As MyTriPointArray = CType(Villes, Couches.MyVilles).GetPoints
        CC.OuvreMSH(Config.Fonctions.RenvoiFichier("TEMP.VORONOI", ".msh", False), "", False)
        Assert.Equal(5, CC.mCarte.Count)
        For k As Integer = 0 To 4
            Dim Zones = Enumerable.Range(0, CC.mCarte.Count).Select(Function(i) CType(CC.mCarte.Item(i), Base.MyCarte)).
                Where(Function(Z) Z.mPts(0).mOp.IsVisible(Points(k))).Select(Function(Z) Z.Identifiant)
            Assert.Equal({"V" & (k + 1)}, Zones)
        Next
    End Sub

    ''' <summary>A square zone whose sides zigzag by 0.01 around straight lines, written as tests/data's MIF/MID.</summary>
    Private Function ZoneDentelee() As String
        Dim Pts As String = "2 45|2.5 45.01|3 44.99|3.5 45.01|4 45|4.01 45.5|3.99 46|4.01 46.5|4 47|3.5 47.01|3 46.99|2.5 47.01|2 47|1.99 46.5|2.01 46|1.99 45.5|2 45"
        File.WriteAllText(Path.Combine(Dossier, "dentelee.mif"), "Version 300" & vbCrLf & "Delimiter "","" " & vbCrLf & "Columns 1" & vbCrLf & "  CODE Char(4)" & vbCrLf &
                          "Data" & vbCrLf & vbCrLf & "Region  1" & vbCrLf & "  17" & vbCrLf & Pts.Replace("|", vbCrLf) & vbCrLf & "    Pen (1,2,0)" & vbCrLf)
        File.WriteAllText(Path.Combine(Dossier, "dentelee.mid"), """Z1""" & vbCrLf)
        Return MSH("dentelee")
    End Function

    <Fact>
    Public Sub DouglasPeukerRameneLaZoneASesCoins()
        MyMenuManager.MenuOuvreMSH(ZoneDentelee())
        Dim Sortie As String = Path.Combine(Dossier, "simplifiee.msh")
        Reponses(GetType(Formes.Transformations.MyDouglasPeuker)) =
            Sub(F)
                Champ(Of TextBox)(F, "Tolerance").Text = "10"
                Champ(Of Label)(F, "Fond").Text = Sortie
                Champ(Of CheckBox)(F, "IsOuvre").Checked = True
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Clic(MenuZones, 7)

        Assert.Empty(Messages)
        Assert.Equal(Sortie, CC.mCarte.FichierSourceMSH)
        Dim Contour As MyTriPointArray = CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp
        ' 17 points down to the corners; the ring is reduced open from its first point, so the one before it stays
        ' (as in ParseurTests' DouglasPeukerTests), and the file holds it clockwise.
        Assert.Equal({"2 45", "1.99 45.5", "2 47", "4 47", "4 45", "2 45"}, Enumerable.Range(0, Contour.Count).Select(
                     Function(i) Contour(i).X.ToString(CultureInfo.InvariantCulture) & " " & Contour(i).Y.ToString(CultureInfo.InvariantCulture)))
    End Sub

    ''' <summary>
    ''' The zones, in longitude/latitude (WGS84), turned into Lambert 93 from the Coordinates menu; the save dialog
    ''' is declined, so the map is written beside its source under the projection's number.
    ''' </summary>
    <Fact>
    Public Sub ChangementDeProjectionVersLambert93()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        ProjetteEnLambert93(Sub(F) F.DialogResult = DialogResult.Cancel)

        Assert.Empty(Messages)
        Assert.Equal("Lambert 93", CC.mCarte.Projection.Nom)
        Dim Fichier As String = Path.Combine(Dossier, "zones_1001.msh")
        Assert.Equal(Fichier, CC.mCarte.FichierSourceMSH)
        ' The corners (2 45) and (5 48), read back from the file: the Lambert 93 formulas give these metres.
        CC.OuvreMSH(Fichier, "", False)
        Dim Coins = Enumerable.Range(0, CC.mCarte.Count).SelectMany(Function(i) CType(CC.mCarte.Item(i), Base.MyCarte).mPts(0).mOp.Cast(Of MyTriPoint)).ToList
        Assert.Contains(Coins, Function(P) Math.Abs(P.X - 621202.73) < 0.05 And Math.Abs(P.Y - 6433917.95) < 0.05)
        Assert.Contains(Coins, Function(P) Math.Abs(P.X - 849143.23) < 0.05 And Math.Abs(P.Y - 6768512.58) < 0.05)
    End Sub

    ''' <summary>
    ''' Coordonnées > Projections > Projection...: the map in longitude/latitude (WGS84, Appliquer sans transformer),
    ''' then turned into Lambert 93 (Appliquer); the save dialog of the projected zones answered by Sauver.
    ''' </summary>
    Private Sub ProjetteEnLambert93(ByVal Sauver As Action(Of Form))
        Reponses(GetType(Formes.Transformations.ChoixProjection)) =
            Sub(F)
                Champ(Of ComboBox)(F, "ProjectionDestination").Text = "Longitude / Latitude (WGS84)"
                Champ(Of ComboBox)(F, "CoordDestination").Text = "LONGITUDES_LATITUDES"
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                Champ(Of ComboBox)(F, "ProjectionDestination").Text = "Lambert 93"
                Champ(Of ComboBox)(F, "CoordDestination").Text = "PROJECTION_EST_NORD"
                Champ(Of ComboBox)(F, "Unite").Text = "METRES"
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                Champ(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) = Sauver
        MenuCoordonnees.ShowDropDown()
        Clic(CType(MenuCoordonnees.DropDownItems(0), ToolStripMenuItem), 0)
    End Sub

    ''' <summary>
    ''' The zones turned into Lambert 93 and saved under a new name (zonesl93), then the map saved as .mic and
    ''' opened again: the .mic names zonesl93.msh and its zones come back (it named the degree file, outside the frame).
    ''' </summary>
    <Fact>
    Public Sub CarteProjeteeEnregistreeEnMICRouverteAvecSesZones()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim N As Integer = CC.mCarte.Count
        ProjetteEnLambert93(Sub(F)
                                Champ(Of Control)(F, "Nom").Text = "zonesl93"
                                Champ(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                            End Sub)
        Dim Fichier As String = Path.Combine(Dossier, "l93.mic")
        CC.mCarte.SavePathSELRAZO(False)
        CC.mCarte.SaveXML(Fichier)
        CC.mCarte = Nothing
        MyMenuManager.MenuOuvreCARTE(Fichier)

        Assert.Empty(Messages)
        Assert.Equal("zonesl93.msh", Path.GetFileName(CC.mCarte.FichierSourceMSH))
        Assert.Equal(N, CC.mCarte.Count)
        Assert.InRange(CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp(0).X, 100000.0, 1300000.0)
    End Sub

    ''' <summary>Pixels that differ between two images of the map, within a rectangle.</summary>
    Private Shared Function Differences(ByVal A As Bitmap, ByVal B As Bitmap, ByVal R As Rectangle) As Integer
        R.Intersect(New Rectangle(0, 0, A.Width, A.Height))
        Dim N As Integer = 0
        For x As Integer = R.Left To R.Right - 1
            For y As Integer = R.Top To R.Bottom - 1
                If A.GetPixel(x, y) <> B.GetPixel(x, y) Then N += 1
            Next
        Next
        Return N
    End Function

    ''' <summary>
    ''' The north arrow of a map in longitude/latitude, shown 40 pixels high from the Map menu: drawn where its bounds
    ''' say.
    ''' </summary>
    <Fact>
    Public Sub FlecheDuNordDessineeSurLaCarte()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CC.mCarte.Projection = CType(Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, IProjection)
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Reponses(GetType(Formes.Transformations.FlecheNord)) =
            Sub(F)
                Champ(Of CheckBox)(F, "IsAffiche").Checked = True
                Champ(Of NumericUpDown)(F, "Hauteur").Value = 40
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Clic(MenuCarte, 16)

        Assert.Empty(Messages)
        Dim Fleche = CC.mCarte.mFlecheNord
        Assert.True(Fleche.mIsAffiche)
        Assert.Equal(40, Fleche.Hauteur)
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), Fleche.Bounds) > 100)
    End Sub

    ''' <summary>
    ''' The scale bar (one unit of the map's coordinates), shown at a place of the map from the Map menu: drawn where
    ''' its bounds say.
    ''' </summary>
    <Fact>
    Public Sub EchelleDessineeSurLaCarte()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CC.mCarte.Projection = CType(Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, IProjection)
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Reponses(GetType(Formes.Proprietes.DefEchelle)) =
            Sub(F)
                Champ(Of CheckBox)(F, "IsEchelle").Checked = True
                Champ(Of Control)(F, "VMax").Text = "1"
                Champ(Of Control)(F, "X").Text = "300"
                Champ(Of Control)(F, "Y").Text = "300"
                Champ(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
            End Sub
        Clic(MenuCarte, 15)

        Assert.Empty(Messages)
        Dim Echelle = CC.mCarte.mEchelle
        Assert.True(Echelle.IsAffiche)
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), Echelle.Bounds) > 100)
    End Sub

    ''' <summary>
    ''' A towns layer from a table of coordinates (Layers > Points, open a table of longitudes and latitudes, as the
    ''' entry hands the chosen file on): one point per row, at its coordinates, drawn over the zones.
    ''' </summary>
    <Fact>
    Public Sub CoucheDePointsDepuisUneTableDeCoordonnees()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Vars As New Selrazo.Parseur.MyVariables
        Vars.Add("CODE", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 8)
        Vars.Add("LONGITUDE", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Vars.Add("LATITUDE", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Dim Table As String = Path.Combine(Dossier, "clients.selrazo")
        Dim T As New Selrazo.Data.MyTable
        T.NouveauFichier = Table
        T.InitTab(Vars)
        For Each L As String() In {New String() {"C1", "2,25", "47,75"}, New String() {"C2", "4,5", "45,5"}, New String() {"C3", "3,5", "46,5"}}
            Vars.SetValues(L)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)

        ' The new layer is saved under the name asked for, in the sources library the dialog opens on.
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                Champ(Of Control)(F, "Nom").Text = "clients"
                Champ(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        MyMenuManager.MenuAjouterVillesMMT(Table, True)

        Assert.Empty(Messages)
        Dim Clients = CType(CC.mCarte.Points.Item("CLIENTS"), Couches.MyVilles)
        Dim Points As MyTriPointArray = Clients.GetPoints
        Assert.Equal({"2.25 47.75", "4.5 45.5", "3.5 46.5"}, Enumerable.Range(0, Points.Count).Select(
                     Function(i) Points(i).X.ToString(CultureInfo.InvariantCulture) & " " & Points(i).Y.ToString(CultureInfo.InvariantCulture)))
        Dim Ecran As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(Points(0))
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), New Rectangle(CInt(Ecran.X) - 5, CInt(Ecran.Y) - 5, 10, 10)) > 10)
    End Sub

    ''' <summary>
    ''' The map written as SVG by PROC CARTE (SAUVER ... SVG), run by the script language for the active map window:
    ''' an SVG document with one polygon per zone, at the pixels the zone is drawn at.
    ''' </summary>
    <Fact>
    Public Sub ExporteLaCarteEnSVG()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Langage As Selrazo.Langage.ClasseLangage = Selrazo.Langage.m_FonctionsDivers.TextPRG
        Dim Active As Selrazo.Langage.ClasseLangage.GetActiveCarteControlEventHandler = Sub(ByRef C As CartesControl) C = CC
        Dim Journal As New List(Of String)
        AddHandler Langage.GetActiveCarteControl, Active
        AddHandler Langage.InfoLog, AddressOf Journal.Add
        Try
            ' A new install exports no picture over 600 x 450: refused at the window's size, written once the map is
            ' made 600 x 450.
            Langage.Compile("Proc Carte; Sauver Fichier = ESSAIS.carte Svg; FinProc;")
            Assert.False(File.Exists(Path.Combine(Dossier, "carte.SVG")))
            Assert.Contains("MessageBoxForm: Version limitée", Messages)
            Messages.Clear()
            Journal.Clear()
            Langage.Compile("Proc Carte; TailleCadre Width = 600 Height = 450; Sauver Fichier = ESSAIS.carte Svg; FinProc;")
        Finally
            RemoveHandler Langage.GetActiveCarteControl, Active
            RemoveHandler Langage.InfoLog, AddressOf Journal.Add
        End Try

        Assert.Empty(Messages)
        Assert.DoesNotContain(Journal, Function(L) L IsNot Nothing AndAlso (L.StartsWith("ERREUR") OrElse L.StartsWith("ATTENTION")))
        Dim Doc As New Xml.XmlDocument With {.XmlResolver = Nothing}
        Doc.Load(Path.Combine(Dossier, "carte.SVG"))
        Assert.Equal("svg", Doc.DocumentElement.LocalName)
        Dim Zones = Doc.GetElementsByTagName("polygon")
        Assert.Equal(9, Zones.Count)
        ' The first zone's first point, where the map draws it.
        Dim Premier As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp(0))
        Dim Point = Zones(0).Attributes("points").Value.Split({" "c, vbCr(0), vbLf(0)}, StringSplitOptions.RemoveEmptyEntries)(0).Split(","c)
        Assert.Equal(Premier.X, Single.Parse(Point(0), CultureInfo.InvariantCulture), 1)
        Assert.Equal(Premier.Y, Single.Parse(Point(1), CultureInfo.InvariantCulture), 1)
    End Sub

    ''' <summary>
    ''' Web tiles as a new map (File > Open > online rasters: OpenStreetMap at level 7 on 3.5 E 46.5 N) from the
    ''' stand-in tile server, reached through the proxy the dialog sets: the tiles are fetched into the IMAGES
    ''' library and drawn on the map; then the layer's own dialog (Layers > Rasters) draws them at half opacity.
    ''' </summary>
    <Fact>
    Public Sub FondDeTuilesOpenStreetMap()
        Dim Ouvrir = CType(MenuFichier.DropDownItems(1), ToolStripMenuItem)
        Using Serveur As New ServeurLocal
            Reponses(GetType(Formes.Dessin.Rasters.MyOpenStreetMapInit)) =
                Sub(F)
                    Champ(Of TextBox)(F, "Adresse").Text = CType(Net.WebRequest.DefaultWebProxy, Net.WebProxy).Address.ToString
                    Champ(Of ComboBox)(F, "TileType").Text = "OpenStreetMap"
                    Champ(Of ComboBox)(F, "ZoomLevel").Text = "7"
                    Champ(Of NumericUpDown)(F, "Lon1").Value = 3.5D
                    Champ(Of NumericUpDown)(F, "Lat1").Value = 46.5D
                    Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                End Sub
            Try
                MenuFichier.ShowDropDown()
                Clic(Ouvrir, 3)
            Finally
                Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = ""
            End Try
            Assert.Contains("c.tile.openstreetmap.org/7/", Serveur.Requetes())
        End Using
        Assert.Empty(Messages)
        Assert.NotEmpty(Directory.GetFiles(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("IMAGES"), "OpenStreetMap", "7"), "*.png", SearchOption.AllDirectories))
        ' The tiles' grey at the centre of the map.
        Dim Centre As New Point(CC.mCarte.GetWidth \ 2, CC.mCarte.GetHeight \ 2)
        Assert.Equal(Color.FromArgb(224, 224, 224).ToArgb, CC.mCarte.GetBitmap(False).GetPixel(Centre.X, Centre.Y).ToArgb)
        ' The pointer over a map of tiles alone, with no zone under it.
        Cursor.Position = CC.Picture.PointToScreen(Centre)
        For k As Integer = 1 To 10
            Application.DoEvents()
            Thread.Sleep(20)
        Next
        Assert.False(Fenetre.IsDisposed)

        Reponses(GetType(Formes.Dessin.Rasters.MyOpenStreetMap)) =
            Sub(F)
                Champ(Of NumericUpDown)(F, "Opac").Value = 50
                Champ(Of System.Windows.Forms.Button)(F, "Fermer").PerformClick()
            End Sub
        Dim Rasters = CType(MenuCouches.DropDownItems(7), ToolStripMenuItem)
        MenuCouches.ShowDropDown()
        Clic(Rasters, 2)
        Assert.Empty(Messages)
        ' Half of the grey over the white page.
        Assert.InRange(CC.mCarte.GetBitmap(False).GetPixel(Centre.X, Centre.Y).R, 235, 245)
    End Sub

    ''' <summary>
    ''' The zones' Dorling cartogram on SURFACE (Zones menu): one circle a zone, its area in proportion to the
    ''' zone's value, the circles pulled together until they touch without overlapping, saved as a layer of circles
    ''' and drawn over the zones.
    ''' </summary>
    <Fact>
    Public Sub CartogrammeDeDorling()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Reponses(GetType(Formes.Transformations.MyCartogram)) =
            Sub(F)
                Champ(Of ComboBox)(F, "ListVar").Text = "SURFACE"
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                Champ(Of Control)(F, "Nom").Text = "cartogramme"
                Champ(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        Clic(MenuZones, 6)

        Assert.Empty(Messages)
        Dim Couche = CType(CC.mCarte.mListeCouches("CARTE_CARTOGRAM"), Couches.MyCercles)
        Assert.True(File.Exists(Couche.FichierSourceMSH))
        Dim C = Enumerable.Range(0, Couche.Count).Select(Function(i) CType(Couche(i), Couches.MyCercle)).ToList
        Assert.Equal(9, C.Count)
        ' SURFACE runs from 10000 (Z1) to 10800 (Z9).
        Assert.Equal(1.08, (C(8).Rayon / C(0).Rayon) ^ 2, 6)
        For i As Integer = 0 To 8
            For j As Integer = i + 1 To 8
                Dim Distance As Double = MyTriPoint.Distance(C(i).Coord, C(j).Coord)
                Assert.True(Distance >= 0.99 * (C(i).Rayon + C(j).Rayon), C(i).Identifiant & " " & C(j).Identifiant)
            Next
        Next
        ' Neighbours touch: Z1 and Z2 side by side.
        Assert.Equal(1, MyTriPoint.Distance(C(0).Coord, C(1).Coord) / (C(0).Rayon + C(1).Rayon), 2)
        ' Halfway between Z1's centre and its edge, the circles' blue over the white zone (a thin black outline).
        Dim Milieu As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(C(0).Coord.X + C(0).Rayon / 2, C(0).Coord.Y))
        Dim Couleur As Color = CC.mCarte.GetBitmap(False).GetPixel(CInt(Milieu.X), CInt(Milieu.Y))
        Assert.True(Couleur.B > Couleur.R + 20, Couleur.ToString)
    End Sub

    ''' <summary>
    ''' The zones moved by 1 east and 2 north (Coordinates > Translate), written under a new name chosen when asked
    ''' and opened from it.
    ''' </summary>
    <Fact>
    Public Sub TranslationDesZones()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Reponses(GetType(MyAvertissement)) = Sub(F) F.DialogResult = DialogResult.Yes
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                Champ(Of Control)(F, "Nom").Text = "deplacees"
                Champ(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        Reponses(GetType(Formes.Transformations.Translation)) =
            Sub(F)
                Champ(Of Control)(F, "X").Text = "1"
                Champ(Of Control)(F, "Y").Text = "2"
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Clic(MenuCoordonnees, 7)

        Assert.Empty(Messages)
        Assert.EndsWith("deplacees.msh", CC.mCarte.FichierSourceMSH)
        Dim Contour As MyTriPointArray = CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp
        Assert.Equal({"3 49", "4 49", "4 50", "3 50", "3 49"}, Enumerable.Range(0, Contour.Count).Select(
                     Function(i) Contour(i).X.ToString(CultureInfo.InvariantCulture) & " " & Contour(i).Y.ToString(CultureInfo.InvariantCulture)))
    End Sub

    ''' <summary>
    ''' The zones turned half a turn (Coordinates > Rotate, Flip180) about the middle of the map: the north-west
    ''' zone comes to the south-east corner, and the map is fitted to the window again.
    ''' </summary>
    <Fact>
    Public Sub RotationDesZones()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Reponses(GetType(Formes.Transformations.Rotation)) =
            Sub(F)
                Champ(Of ComboBox)(F, "Rot").Text = "Flip180"
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Clic(MenuCoordonnees, 8)

        Assert.Empty(Messages)
        Dim Z1 As Base.MyCarte = Enumerable.Range(0, CC.mCarte.Count).Select(Function(i) CType(CC.mCarte.Item(i), Base.MyCarte)).Single(Function(Z) Z.Identifiant = "Z1")
        Assert.Equal("X = 4 ; Y = 45 ; Width = 1 ; Height = 1", Z1.mPts(0).mOp.Bounds.ToString)
        Dim Cadre As Rectangle = CC.mCarte.CadreDessin
        Dim Vue As RectangleF = CC.mCarte.GetBoundsPBoxFromReelCoordonnees(CC.mCarte.OrigineBounds)
        Assert.True(Cadre.Contains(Rectangle.Round(Vue)) AndAlso Vue.Height > Cadre.Height * 0.9, Vue.ToString)
    End Sub
End Class
