Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Xunit

''' <summary>
''' The map's layers and layout added from the map window's menus, through CartesControl hosted as 016's map
''' window hosts it: the zones of tests/data as the map, the towns as a layer, in a new data folder that is a library,
''' in the fr-FR culture. A job's own dialogs are answered by the test (Reponses); any other modal window is closed and
''' its text kept in Messages, as is an exception raised in a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteCouchesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem6-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The map window's menus, filled as 016's Cartes.CreeMenu fills them.</summary>
    Private ReadOnly MenuCarte, MenuCouches As New ToolStripMenuItem
    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Acces As Déclarations.TypeAcces = Déclarations.AccesCynorel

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
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        AddHandler Application.ThreadException, AddressOf Erreur
        ' The licence checked as the program's start checks it, on a new install: the evaluation (its warning closed).
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Cynorel", False)
        Déclarations.AccesCynorel = CType(System.ComponentModel.LicenseManager.Validate(GetType(Cynorel.ONE_INSTANCE_APP.MyStart), Nothing), MyLicenceProvider.MyLicence).AccesCynorel
        Messages.Clear()

        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.AddRange({MenuCarte, MenuCouches})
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
        MyMenuManager.SetMenuCarte(MenuCarte, CC)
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
        Déclarations.AccesCynorel = Acces
        Cle.Dispose()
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
                ' An answer that fails closes its window, so that the test goes on to its asserts.
                F.BeginInvoke(Sub()
                                  Try
                                      R(F)
                                  Catch ex As Exception
                                      Messages.Add(F.GetType.Name & ": " & ex.ToString)
                                      F.DialogResult = DialogResult.Cancel
                                  End Try
                              End Sub)
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Sub Clique(ByVal F As Control, ByVal Nom As String)
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, Nom).PerformClick()
    End Sub

    ''' <summary>Clicks an entry of a menu that MyMenuManager filled, through its submenus (indexes as the handlers count).</summary>
    Friend Shared Sub Clic(ByVal Menu As ToolStripMenuItem, ByVal ParamArray Index() As Integer)
        For Each i As Integer In Index
            Menu.ShowDropDown()
            Menu = CType(Menu.DropDownItems(i), ToolStripMenuItem)
        Next
        Menu.PerformClick()
    End Sub

    ''' <summary>The tool windows of that type the job opened.</summary>
    Private Shared Function Outils(Of T As Form)() As T()
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T).ToArray
    End Function

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>The zones as the map, the towns over them, made the active layer.</summary>
    Private Function OuvreVilles() As Couches.MyVilles
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("villes")})
        Dim C As Couches.MyVilles = CType(CC.mCarte.mListeCouches("villes"), Couches.MyVilles)
        C.ActiverCouche()
        Return C
    End Function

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
    ''' The table flux.selrazo of the data folder, written as the data window writes one: four flows between the towns (F1 V1
    ''' to V3, F2 V2 to V4, F3 V4 to V5, F4 V5 to V2) and their VOLUME.
    ''' </summary>
    Friend Shared Sub TableDeFlux(ByVal Dossier As String, ByVal ParamArray Volumes() As String)
        Dim Vars As New Selrazo.Parseur.MyVariables
        Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Vars.Add("ORI", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Vars.Add("DEST", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Vars.Add("VOLUME", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Dim T As New Selrazo.Data.MyTable
        T.NouveauFichier = Path.Combine(Dossier, "flux.selrazo")
        T.InitTab(Vars)
        Dim Bouts = {({"F1", "V1", "V3"}), ({"F2", "V2", "V4"}), ({"F3", "V4", "V5"}), ({"F4", "V5", "V2"})}
        For i As Integer = 0 To 3
            Vars.SetValues(Bouts(i).Concat({Volumes(i)}).ToArray)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' The answer to Couches > Flux > Ajouter des flux on flux.selrazo of the ESSAI library: the flows' ends taken from the
    ''' towns layer, VOLUME as their value, in classes.
    ''' </summary>
    Friend Shared Function ChoixFlux() As Action(Of Form)
        Return Sub(F)
                   CynorelFenetresTests.Controle(Of Control)(F, "Base").Text = "ESSAI.flux"
                   Clique(F, "Suivant")
                   For Each Bout As String In {"ORI", "DEST"}
                       CynorelFenetresTests.Controle(Of ComboBox)(F, "Parent" & Bout).Text = "Point"
                   Next
                   CynorelFenetresTests.Controle(Of ComboBox)(F, "GRORI").Text = "villes"
                   CynorelFenetresTests.Controle(Of ComboBox)(F, "GRDest").Text = "villes"
                   ' Each column picked in the list of variables, then given its part by its button.
                   Dim Liste = CynorelFenetresTests.Controle(Of Selrazo.Windows.Forms.ListView)(F, "ListVar")
                   For Each Choix As String() In {New String() {"ID", "AddID"}, New String() {"ORI", "AddIDOri"}, New String() {"DEST", "AddIDDest"}, New String() {"VOLUME", "AddValeur"}}
                       For Each L As ListViewItem In Liste.Items
                           L.Selected = L.Text = Choix(0)
                       Next
                       Clique(F, Choix(1))
                   Next
                   CynorelFenetresTests.Controle(Of RadioButton)(F, "Discretisation").Checked = True
                   Clique(F, "Fin")
               End Sub
    End Function

    ''' <summary>
    ''' Couches > Flux > Ajouter des flux on a table of four flows between the towns, their ends taken from the towns
    ''' layer: a line drawn between V1 and V3, and each flow, the biggest (60) too, in a class of the legend.
    ''' </summary>
    <Fact>
    Public Sub FluxEntreLesVillesDessines()
        OuvreVilles()
        TableDeFlux(Dossier, "60", "30", "20", "10")
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Reponses(GetType(Formes.Variables.MMTChoixFlux)) = ChoixFlux()
        Clic(MenuCouches, 4, 0)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Flux = CType(CC.mCarte.mListeCouches("flux"), Couches.MyFlux)
        Assert.Equal(4, Flux.Count)
        ' On the way from V1 (2.5, 47.5) to V3 (4.5, 45.5), away from the towns, the line over the map drawn before.
        Dim Milieu As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New Selrazo.Parseur.GeoProjections.MyTriPoint(3.75, 46.25))
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), New Rectangle(CInt(Milieu.X) - 3, CInt(Milieu.Y) - 3, 6, 6)) > 3)
        Assert.Equal(4, Enumerable.Range(0, Flux.Intervals.Count).Sum(Function(k) Flux.Intervals(k).Stat.N))
        Assert.Equal(60.0, Enumerable.Range(0, Flux.Intervals.Count).Max(Function(k) Flux.Intervals(k).Stat.Max))
    End Sub

    ''' <summary>Couches > Icônes... opens the icons window, Couches > Rasters does not.</summary>
    <Fact>
    Public Sub EntreeIconesOuvreLaFenetreDesIcones()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        MenuCouches.ShowDropDown()
        MenuCouches.DropDownItems(7).PerformClick()
        Assert.Empty(Outils(Of Formes.Dessin.Icones.DessinIcones))
        Clic(MenuCouches, 8)
        Assert.Single(Outils(Of Formes.Dessin.Icones.DessinIcones))
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    ''' <summary>
    ''' Couches > Encarts, a new inset named and added: its window opens on it, its size and place are typed, and
    ''' closed, the inset is kept and drawn on the map where it was placed.
    ''' </summary>
    <Fact>
    Public Sub EncartAjouteDepuisSaFenetre()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Clic(MenuCouches, 13)
        Dim Liste = Outils(Of Formes.Dessin.Duplication.DessinEncarts).Single
        CynorelFenetresTests.Controle(Of Control)(Liste, "AddGR").Text = "Paris"
        Clique(Liste, "Button1")
        ' Its size and place typed in its window, then closed.
        Dim Encart = Outils(Of Formes.Dessin.Duplication.DessinEncart).Single
        For Each Valeur In {Tuple.Create("L", 200), Tuple.Create("H", 150), Tuple.Create("X", 300), Tuple.Create("Y", 250)}
            CynorelFenetresTests.Controle(Of NumericUpDown)(Encart, Valeur.Item1).Value = Valeur.Item2
        Next
        Clique(Encart, "Button2")
        Application.DoEvents()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(1, CC.mCarte.mEncart.Count)
        Assert.Equal("X = 300 ; Y = 250 ; Width = 200 ; Height = 150", CC.mCarte.mEncart(0).ScreenBounds.ToString)
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), CC.mCarte.mEncart(0).ScreenBounds.ToRectangle) > 100)
    End Sub

    ''' <summary>
    ''' Carte > Titres, Ajouter with no title yet: the title's dialog opens on "Titre 1", its size and place typed, and
    ''' OK adds it, drawn where it was placed.
    ''' </summary>
    <Fact>
    Public Sub PremierTitreAjoute()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Libelle As String = Nothing
        Reponses(GetType(Formes.Dessin.Titres.DessinTitres)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Titres.DessinTitre)) =
                    Sub(T)
                        Libelle = CynorelFenetresTests.Controle(Of Control)(T, "Libelle").Text
                        ' Its size and centre typed.
                        CynorelFenetresTests.Controle(Of ComboBox)(T, "TAncre").SelectedItem = "Flottant"
                        For Each Valeur In {Tuple.Create("Largeur", 300), Tuple.Create("Hauteur", 60), Tuple.Create("OffsetX", 350), Tuple.Create("OffsetY", 200)}
                            CynorelFenetresTests.Controle(Of NumericUpDown)(T, Valeur.Item1).Value = Valeur.Item2
                        Next
                        Clique(T, "Button5")
                    End Sub
                Clique(F, "Button1")
                Clique(F, "Button4")
            End Sub
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Clic(MenuCarte, 2)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("Titre 1", Libelle)
        Assert.Equal(1, CC.mCarte.mTitre2.Count)
        Dim Cadre As Rectangle = CC.mCarte.mTitre2(0).GetBounds
        Assert.Equal(New Rectangle(200, 170, 300, 60), Cadre)
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), Cadre) > 100)
    End Sub

    ''' <summary>
    ''' Couches > Points > Exporter les points vers des cercles, radius POP, saved under a name: a layer of circles,
    ''' bound to its table, its radius variable POP.
    ''' </summary>
    <Fact>
    Public Sub CerclesDepuisLesPoints()
        OuvreVilles()
        Reponses(GetType(Formes.Dessin.Points.PointsVersCercles)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of ComboBox)(F, "VPoids").Text = "POP"
                Clique(F, "Appliquer")
            End Sub
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of Control)(F, "Nom").Text = "cercles"
                Clique(F, "Button2")
            End Sub
        Clic(MenuCouches, 3, 16)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Cercles = CType(CC.mCarte.mListeCouches("villes_CERCLES1"), Couches.MyCercles)
        Assert.Equal(5, Cercles.Count)
        Assert.Equal("POP", Cercles.TableSELRAZO.VariablesAttributs()(Cercles.mRayonIndex).Nom)
    End Sub

    ''' <summary>
    ''' Couches > Graphiques, Ajouter on a chart saved as .mmg (bars, by PROC GRAPH): the chart is drawn in its place
    ''' on the map as soon as the window is closed.
    ''' </summary>
    <Fact>
    Public Sub GraphiqueDessineDesSonAjout()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim GR As New Selrazo.Graph.GraphControl
        GR.NouveauGraph()
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GRAPH").Clone(), MyProc)
        Options.AddLignes({"MinMax XMin=0 XMax=4 YMin=0 YMax=10", "Series Type=Barre YValues=4,6,8"})
        Call New Selrazo.Graph.ClasseGPLOT(GR).SetProcOptions(Options)
        GR.Graph.SaveAs(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("SOURCES"), "barres.mmg"))
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Reponses(GetType(Formes.Dessin.Graphiques.DessinGraphiques)) =
            Sub(F)
                Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
                    Sub(O)
                        CynorelFenetresTests.Controle(Of Control)(O, "Nom").Text = "barres.mmg"
                        Clique(O, "Button2")
                    End Sub
                Clique(F, "Ajouter")
                Clique(F, "Fermer")
            End Sub
        Clic(MenuCouches, 12)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Cadre As Rectangle = CC.mCarte.mGraphiques(0).GetBounds
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), Cadre) > 1000)
    End Sub

    ''' <summary>
    ''' Couches > Zones de chalandise from one town at the centre of Z5, bounds 60 and 120 minutes, on the map's zones
    ''' (the stand-in isoline service draws the circle driven at 80 km/h): the centres of Z4, Z5 and Z6 (76 km at most)
    ''' lie within 60 minutes, those of the other zones (111 to 134 km away) within 120, and each zone takes the class
    ''' of its isoline.
    ''' </summary>
    <Fact>
    Public Sub ZonesDeChalandiseDansLaClasseDeLeurIsochrone()
        File.WriteAllText(Path.Combine(Dossier, "centre.mif"), "Version 300" & vbCrLf & "Delimiter "",""" & vbCrLf & "CoordSys Earth Projection 1, 104" & vbCrLf &
                          "Columns 1" & vbCrLf & "  CODE Char(4)" & vbCrLf & "Data" & vbCrLf & vbCrLf & "Point 3.5 46.5" & vbCrLf & "    Symbol (35,0,12)" & vbCrLf)
        File.WriteAllText(Path.Combine(Dossier, "centre.mid"), """C1""" & vbCrLf)
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("centre")})
        ' Longitudes and latitudes, as the Coordinates menu sets them; the service's codes, as the address search sets them.
        CC.mCarte.Projection = CType(Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, Selrazo.Parseur.GeoProjections.IProjection)
        CC.mCarte.Projection.TypeCoord = Selrazo.Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        Dim Codes() As String = {Déclarations.CONFIG.CARTE.HereApiID, Déclarations.CONFIG.CARTE.HereApiCode}
        Déclarations.CONFIG.CARTE.HereApiID = "essai"
        Déclarations.CONFIG.CARTE.HereApiCode = "essai"
        Reponses(GetType(Formes.Dessin.Isochrones.DessinIsochrones)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Isochrones.DessinIsochrone)) =
                    Sub(D)
                        CynorelFenetresTests.Controle(Of ComboBox)(D, "ListeVilles").Text = "centre"
                        CynorelFenetresTests.Controle(Of ComboBox)(D, "ListePolysCibles").Text = "CARTE"
                        CynorelFenetresTests.Controle(Of CheckBox)(D, "IsPolysCible").Checked = True
                        CynorelFenetresTests.Controle(Of Control)(D, "Bornes").Text = "60;120"
                        Clique(D, "Button1")
                    End Sub
                CynorelFenetresTests.Controle(Of Control)(F, "AddGR").Text = "Chalandise"
                Clique(F, "Button1")
                Clique(F, "Button3")
                Clique(F, "Fermer")
            End Sub
        Using Serveur As New ServeurLocal
            Try
                Clic(MenuCouches, 14)
            Finally
                Déclarations.CONFIG.CARTE.HereApiID = Codes(0)
                Déclarations.CONFIG.CARTE.HereApiCode = Codes(1)
            End Try
            Assert.Contains("calculateisoline", Serveur.Requetes())
        End Using
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim T = CC.mCarte.TableSELRAZO
        Dim Code As Integer = T.VariablesAttributs.IndiceVariable("CODE")
        Dim Mini As Integer = T.VariablesAttributs.IndiceVariable("MINI")
        Dim Classes = Enumerable.Range(1, T.N).ToDictionary(Function(i) T.Cell(i, Code + 1).Trim, Function(i) T.Cell(i, Mini + 1).Trim)
        Assert.Equal({"120", "120", "120", "60", "60", "60", "120", "120", "120"}, Enumerable.Range(1, 9).Select(Function(k) Classes("Z" & k)))
    End Sub

    ''' <summary>
    ''' Carte > Vue 3D on the zones in longitude/latitude: the view shows the nine zones' outlines across its picture,
    ''' read back from the screen (it drew the coordinates as pixels, one dot).
    ''' </summary>
    <Fact>
    Public Sub VueEn3DMontreLesZones()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Traits As Integer = -1
        Dim Colonnes As Integer = 0
        Reponses(GetType(Formes.Transformations.MyVueRotation)) =
            Sub(F)
                Dim P As Control = F.Controls.Find("P", True)(0)
                For i As Integer = 1 To 10
                    Application.DoEvents()
                    Thread.Sleep(50)
                Next
                Using B As New Bitmap(P.Width, P.Height), G As Graphics = Graphics.FromImage(B)
                    G.CopyFromScreen(P.PointToScreen(Point.Empty), Point.Empty, P.Size)
                    Dim Sombres = Enumerable.Range(0, P.Width * P.Height).Where(Function(i) B.GetPixel(i Mod P.Width, i \ P.Width).GetBrightness < 0.8).ToList
                    Traits = Sombres.Count
                    Colonnes = Sombres.Select(Function(i) i Mod P.Width).Distinct.Count
                End Using
                Clique(F, "Button1")
            End Sub
        Clic(MenuCarte, 20)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' The outlines, grey over white, across more than a third of the picture's width.
        Assert.True(Traits > 500, Traits.ToString)
        Assert.True(Colonnes > 200, Colonnes.ToString)
    End Sub
End Class
