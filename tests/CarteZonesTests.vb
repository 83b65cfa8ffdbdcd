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
''' The georeferencing window's first click, equal-count classes, the Dorling cartogram on
''' a Lambert 93 map, the simplification tolerance in pixels, the maximum flow after its export. CartesControl is hosted
''' as 016's map window hosts it, on maps made by the program's MIF to MSH converter from the test's own MIF/MID, in a
''' new data folder, in the fr-FR culture. The job's dialogs are answered by the test (Reponses); any other modal window
''' is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteZonesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem17-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The map window's menus, filled as 016's Cartes.CreeMenu fills them.</summary>
    Private ReadOnly MenuCouches, MenuZones, Analyses As New ToolStripMenuItem

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Selrazo.Utilities.MyInstanceFactory.Instance(Selrazo.Utilities.MyInstanceFactory.TypeXMLObject.Background).Load()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("IMAGES", Dossier)
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()

        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.AddRange({MenuCouches, MenuZones, Analyses})
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        Dim Calques As New Formes.Calques.CalqueControl With {.Dock = DockStyle.Right}
        Fenetre.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        CC.AddProjectionZoomControl(New Formes.Transformations.Geo.ProjectionsControl, New Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        MyMenuManager.SetMenuFichier(New ToolStripMenuItem, CC)
        MyMenuManager.SetMenuCouches(MenuCouches, CC)
        MyMenuManager.SetMenuZones(MenuZones, CC)
        MyMenuManager.SetMenuAnalyses(Analyses, CC)
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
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
            If F.InvokeRequired OrElse Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                F.BeginInvoke(Sub() R(F))
            Else
                Messages.Add(F.GetType.Name & ": " & F.Text)
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function Champ(Of T As Control)(ByVal F As Form, ByVal Nom As String) As T
        Return CynorelFenetresTests.Controle(Of T)(F, Nom)
    End Function

    ''' <summary>
    ''' Nom.mif/.mid of the given objects (MIF lines, "|" between them), each with its MID line, made a layer file by the
    ''' program's converter (as PROC MIFTOMSH runs it).
    ''' </summary>
    Private Function MSH(ByVal Nom As String, ByVal Colonnes As String, ByVal Objets As String(), ByVal Lignes As String(), Optional ByVal Systeme As String = "Earth Projection 1, 104") As String
        File.WriteAllLines(Path.Combine(Dossier, Nom & ".mif"), {"Version 300", "Delimiter "",""", "CoordSys " & Systeme, "Columns " & Colonnes.Split(","c).Length} _
                           .Concat(Colonnes.Split(","c).Select(Function(C) "  " & C)).Concat({"Data", ""}).Concat(Objets.SelectMany(Function(O) O.Split("|"c))))
        File.WriteAllLines(Path.Combine(Dossier, Nom & ".mid"), Lignes)
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>A square zone of side C from (X, Y), as a MIF region.</summary>
    Private Shared Function Carre(ByVal X As Double, ByVal Y As Double, ByVal C As Double) As String
        Return String.Format(CultureInfo.InvariantCulture, "Region  1|  5|{0} {1}|{2} {1}|{2} {3}|{0} {3}|{0} {1}", X, Y, X + C, Y + C)
    End Function

    ''' <summary>Four 150 km zones in Lambert 93 (metres), POP 1000 to 4000.</summary>
    Private Const L93 As String = "Earth Projection 3, 33, ""m"", 3, 46.5, 44, 49, 700000, 6600000"

    Private Function Lambert() As String
        Return MSH("lambert", "CODE Char(4),POP Float", Enumerable.Range(0, 4).Select(Function(i) Carre(600000 + 150000 * (i Mod 2), 6500000 + 150000 * (i \ 2), 150000)).ToArray,
                                       Enumerable.Range(1, 4).Select(Function(i) """Z" & i & """," & 1000 * i).ToArray, L93)
    End Function

    ''' <summary>
    ''' Couches > Rasters > Géoréférencer une image, an image opened, "Afficher les messages" left ticked: the first
    ''' click on the image, before any map point, asks for the map point (it ended the program: Y of no point read).
    ''' </summary>
    <Fact>
    Public Sub GeoreferencementPremierClicSurLImage()
        MyMenuManager.MenuOuvreMSH(Lambert())
        Using B As New Bitmap(100, 100)
            B.Save(Path.Combine(Dossier, "photo.png"), Imaging.ImageFormat.Png)
        End Using
        CarteCouchesTests.Clic(MenuCouches, 7, 1)
        Dim F = Application.OpenForms.OfType(Of Formes.Dessin.Images.DessinImagesRasters).Last
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(D)
                Champ(Of Control)(D, "Nom").Text = "photo.png"
                Champ(Of System.Windows.Forms.Button)(D, "Button2").PerformClick()
            End Sub
        Champ(Of System.Windows.Forms.Button)(F, "Button6").PerformClick()
        CarteGeorefTests.Souris(Champ(Of Control)(F, "P"), "OnMouseMove", 10, 10, MouseButtons.None)
        CarteGeorefTests.Souris(Champ(Of Control)(F, "P"), "OnMouseUp", 10, 10, MouseButtons.Left)
        Assert.Equal({"MessageBoxForm: Géoréférencement"}, Messages)
        Assert.Equal("10", Champ(Of Control)(F, "XOri").Text)
    End Sub

    ''' <summary>
    ''' Analyses > Discrétisation on V (eight zones, 1 to 8 out of order), 4 classes by "Nombre d'éléments identiques",
    ''' the bounds saved and applied: two zones a class (the value of rank N x p opened the next class: 1, 2, 2, 3).
    ''' </summary>
    <Fact>
    Public Sub ClassesAEffectifsEgaux()
        MyMenuManager.MenuOuvreMSH(MSH("huit", "CODE Char(4),V Float", Enumerable.Range(0, 8).Select(Function(i) Carre(2 + i, 47, 1)).ToArray,
                                       {5, 3, 8, 1, 7, 2, 6, 4}.Select(Function(V, i) """Z" & i & """," & V).ToArray))
        Analyses.ShowDropDown()
        Dim Discretisation = CType(Analyses.DropDownItems(0), ToolStripMenuItem)
        Discretisation.ShowDropDown()
        Reponses(GetType(Formes.Discretisation.MMTChangeValeur)) =
            Sub(Choix)
                CarteDonneesTests.Coche(Choix, "V")
                Choix.Close()
            End Sub
        Discretisation.DropDownItems(1).PerformClick()
        Reponses(GetType(Formes.Discretisation.NbClasses)) =
            Sub(F)
                Champ(Of NumericUpDown)(F, "Nb").Value = 4
                Champ(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
                Champ(Of Control)(F, "NomFic").Text = "EGAUX4"
                Champ(Of System.Windows.Forms.Button)(F, "Button6").PerformClick()
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Discretisation.ShowDropDown()
        Discretisation.DropDownItems(0).PerformClick()

        Assert.Empty(Messages)
        Dim Classes = CC.mCarte.Intervals
        Assert.Equal({2, 2, 2, 2}, Enumerable.Range(0, Classes.Count).Select(Function(k) Classes(k).Stat.N))
    End Sub

    ''' <summary>
    ''' Zones > Cartogramme de Dorling on POP of a Lambert 93 map, saved: the circles drawn on the map, blue at their
    ''' centres (the tiles, in pixels, were compared with the circles' bounds in metres: none drawn).
    ''' </summary>
    <Fact>
    Public Sub CartogrammeDeDorlingEnLambert93()
        MyMenuManager.MenuOuvreMSH(Lambert())
        Reponses(GetType(Formes.Transformations.MyCartogram)) =
            Sub(F)
                Champ(Of ComboBox)(F, "ListVar").Text = "POP"
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                Champ(Of Control)(F, "Nom").Text = "dorling"
                Champ(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        CarteCouchesTests.Clic(MenuZones, 6)

        Assert.Empty(Messages)
        Dim Couche = CType(CC.mCarte.mListeCouches("CARTE_CARTOGRAM"), Couches.MyCercles)
        Dim Image As Bitmap = CC.mCarte.GetBitmap(False)
        ' The circles whose centre is on the image.
        Dim Centres = Enumerable.Range(0, Couche.Count).Select(Function(i) CC.mCarte.GetPTPBoxFromReelCoordonnees(CType(Couche(i), Couches.MyCercle).Coord)).
            Where(Function(P) New RectangleF(PointF.Empty, Image.Size).Contains(P)).ToList
        Assert.NotEmpty(Centres)
        For Each P As PointF In Centres
            Dim Couleur As Color = Image.GetPixel(CInt(P.X), CInt(P.Y))
            Assert.True(Couleur.B > Couleur.R + 20, P.ToString & " " & Couleur.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Zones > Simplification on a map without projection, the default tolerance "10 (en pixels)": the points off its
    ''' sides by 0,0001 go, the 2-degree square keeps its corners (10 was taken as 10 degrees: its east half went).
    ''' </summary>
    <Fact>
    Public Sub SimplificationEnPixels()
        MyMenuManager.MenuOuvreMSH(MSH("carre", "CODE Char(4)", {"Region  1|  9|4 44|5 44.0001|6 44|6 45|6 46|5 46|4 46|4 45.0001|4 44", Carre(6, 44, 2)}, {"""A""", """B"""}))
        Dim Sortie As String = Path.Combine(Dossier, "simple.msh")
        Reponses(GetType(Formes.Transformations.MyDouglasPeuker)) =
            Sub(F)
                Champ(Of Label)(F, "Fond").Text = Sortie
                Champ(Of CheckBox)(F, "IsOuvre").Checked = True
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        CarteCouchesTests.Clic(MenuZones, 7)

        Assert.Empty(Messages)
        Assert.Equal(Sortie, CC.mCarte.FichierSourceMSH)
        Dim Contour As MyTriPointArray = CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp
        Dim Points = Enumerable.Range(0, Contour.Count).Select(Function(i) Contour(i).X.ToString(CultureInfo.InvariantCulture) & " " & Contour(i).Y.ToString(CultureInfo.InvariantCulture)).ToList
        Assert.Equal({"4 44", "4 46", "6 44", "6 46"}, Points.Distinct.Where(Function(P) Not P.Contains(".")).OrderBy(Function(P) P))
    End Sub

    ''' <summary>
    ''' Couches > Réseaux > Flot maximal from V1 to V3 on the roads' COUT (47), exported to the layer's table, then
    ''' searched again: 47 (the capacities were read with the table's old row layout: 0).
    ''' </summary>
    <Fact>
    Public Sub FlotMaximalApresSonExport()
        Dim Routes = {"650000 6750000 750000 6650000", "750000 6650000 850000 6550000", "650000 6750000 850000 6750000", "850000 6750000 850000 6550000",
                      "650000 6750000 650000 6550000", "650000 6550000 850000 6550000", "750000 6650000 850000 6750000"}
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {Lambert(), MSH("routes", "ORIGINE Char(4),DESTINATION Char(4),COUT Float", Routes.Select(Function(R) "Line " & R).ToArray,
                                        {"""V1"",""V2"",10", """V2"",""V3"",10", """V1"",""V4"",30", """V4"",""V3"",25", """V1"",""V5"",12", """V5"",""V3"",40", """V2"",""V4"",11"}, L93)})
        CType(CC.mCarte.mListeCouches("routes"), Couches.MyCoucheFactory).ActiverCouche()
        CC.SetIDORIVar("ORIGINE")
        CC.SetIDDESTVar("DESTINATION")
        CarteCouchesTests.Clic(MenuCouches, 2, 9)
        Application.DoEvents()
        Dim F = Application.OpenForms.OfType(Of Formes.Dessin.Reseaux.FordFulkerson).Single
        Champ(Of ComboBox)(F, "NoeudA").Text = "V1"
        Champ(Of System.Windows.Forms.Button)(F, "AddA").PerformClick()
        Champ(Of ComboBox)(F, "NoeudB").Text = "V3"
        Champ(Of System.Windows.Forms.Button)(F, "AddB").PerformClick()
        Champ(Of ComboBox)(F, "VariableAversB").Text = "COUT"
        Champ(Of ComboBox)(F, "VariableBversA").Text = "COUT"
        Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.Contains("47", Champ(Of Label)(F, "Resultat").Text)
        Champ(Of System.Windows.Forms.Button)(F, "ExportFlot").PerformClick()
        Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()

        Assert.Empty(Messages)
        Assert.Contains("47", Champ(Of Label)(F, "Resultat").Text)
    End Sub

End Class
