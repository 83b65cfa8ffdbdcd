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
''' The point, object and image jobs of the map window: points counted per zone, a tour
''' exported, a group of objects deleted, an image cut into tiles. CartesControl is hosted as 016's map window hosts it,
''' on the zones of tests/data as the map (turned into MSH by the program's converter) in a new data folder that is a
''' library, in the fr-FR culture. A job's own dialogs are answered by the test (Reponses); any other modal window is
''' closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CartePointsTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem35-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The map window's Couches menu, filled as 016's Cartes.CreeMenu fills it.</summary>
    Private ReadOnly MenuCouches As New ToolStripMenuItem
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
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        Déclarations.CONFIG.GENERAL.mLibs.Add("IMAGES", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        ' The licence checked as the program's start checks it, on a new install: the evaluation (its warning closed).
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Cynorel", False)
        Déclarations.AccesCynorel = CType(System.ComponentModel.LicenseManager.Validate(GetType(Cynorel.ONE_INSTANCE_APP.MyStart), Nothing), MyLicenceProvider.MyLicence).AccesCynorel
        Messages.Clear()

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

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(O) O IsNot Fenetre).ToArray
            F.Dispose()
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
            If Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                ' Answered from the window's own loop, so that a message it shows is answered too; a window the answer
                ' leaves open is closed at the next tick.
                F.BeginInvoke(Sub()
                                  R(F)
                                  Repondus.Remove(F)
                              End Sub)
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

    Private Shared Sub Clique(ByVal F As Form, ByVal Nom As String)
        Champ(Of System.Windows.Forms.Button)(F, Nom).PerformClick()
    End Sub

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
    ''' A copy of tests/data's Nom.mif/.mid of whole coordinates named Nom + "m", its coordinates multiplied by 100 000:
    ''' a map in metres, as a projected one is (Mono finds no point inside an outline a few units wide).
    ''' </summary>
    Private Function EnMetres(ByVal Nom As String) As String
        Dim Lignes = File.ReadAllLines(Path.Combine(Dossier, Nom & ".mif")).Select(
            Function(L)
                Dim Mots() As String = L.Trim.Split(" "c)
                If Mots.Length < 2 OrElse Not Mots.All(Function(M) IsNumeric(M)) Then Return L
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

    ''' <summary>
    ''' Couches > Points > Compter les points, by number, on places that have only text columns: each zone gets the
    ''' number of places inside it (the count stopped at "La variable  n'existe pas", there being no weight to choose).
    ''' </summary>
    <Fact>
    Public Sub PointsSansVariableNumeriqueComptesParZone()
        File.WriteAllLines(Path.Combine(Dossier, "lieux.mif"), {"Version 300", "Charset ""WindowsLatin1""", "Delimiter "","" ",
            "CoordSys Earth Projection 1, 104", "Columns 2", "  CODE Char(4)", "  NOM Char(20)", "Data", "",
            "Point 320000 4620000", "Point 350000 4650000", "Point 380000 4680000", "Point 250000 4750000"})
        File.WriteAllLines(Path.Combine(Dossier, "lieux.mid"), {"""L1"",""Gare""", """L2"",""Halle""", """L3"",""Poste""", """L4"",""Moulin"""})
        Ouvre("lieux", EnMetres("zones"))
        Dim Poids As Integer = -1
        Reponses(GetType(Formes.Dessin.Points.NPointsZones)) =
            Sub(F)
                Poids = Champ(Of ComboBox)(F, "VPoids").Items.Count
                Champ(Of ComboBox)(F, "ListePolysCibles").Text = "CARTE"
                Champ(Of RadioButton)(F, "BY_N").Checked = True
                Clique(F, "Appliquer")
            End Sub
        Clic(MenuCouches, 3, 15)
        Assert.Equal(0, Poids)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Zones As Selrazo.Data.MyTable = CC.mCarte.TableSELRAZO
        Assert.Equal("COMPTE_POINTS", Zones.VariablesAttributs()(3).Nom)
        ' Z5 (300 to 400 km, 4 600 to 4 700 km) holds three places, Z1 (200 to 300 km, 4 700 to 4 800 km) one.
        Assert.Equal(3, Double.Parse(Zones.RecupLigneTexte(5)(3)))
        Assert.Equal(1, Double.Parse(Zones.RecupLigneTexte(1)(3)))
    End Sub

    ''' <summary>
    ''' Couches > Points > Optimisation de tournée on the towns, then the tour exported as straight segments: each leg of
    ''' the network saved carries the distance between its own two towns (from the second leg on, it carried the
    ''' distance from another town).
    ''' </summary>
    <Fact>
    Public Sub TourneeExporteeAvecLaDistanceDeChaqueEtape()
        Ouvre("villes")
        Clic(MenuCouches, 3, 13)
        Dim F = Outil(Of Formes.Dessin.Points.OptimisationTournee)()
        Champ(Of RadioButton)(F, "IsVolOiseau").Checked = True
        Champ(Of TextBox)(F, "maxGenerationTextBox").Text = "1000"
        Clique(F, "StartButton")
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(S)
                Champ(Of Control)(S, "Nom").Text = "tournee"
                Clique(S, "Button2")
            End Sub
        Clique(F, "Button5")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Villes As New Dictionary(Of String, PointF) From {
            {"V1", New PointF(2.5, 47.5)}, {"V2", New PointF(3.5, 46.5)}, {"V3", New PointF(4.5, 45.5)},
            {"V4", New PointF(4.5, 47.5)}, {"V5", New PointF(2.5, 45.5)}}
        Dim Etapes As Selrazo.Data.MyTable = CC.mCarte.mListeCouches("tournee").TableSELRAZO
        Assert.Equal(5, Etapes.N)
        Dim Total As Double = 0
        For L As Integer = 1 To Etapes.N
            ' The last three columns: the origin, the destination and the distance of the leg.
            Dim Ligne() As String = Etapes.RecupLigneTexte(L).Reverse.Take(3).Reverse.ToArray
            Dim A As PointF = Villes(Ligne(0).Trim)
            Dim B As PointF = Villes(Ligne(1).Trim)
            Dim Distance As Double = Double.Parse(Ligne(2))
            Assert.Equal(Math.Sqrt((A.X - B.X) ^ 2 + (A.Y - B.Y) ^ 2), Distance, 3)
            Total += Distance
        Next
        Assert.Equal(6 + 2 * Math.Sqrt(2), Total, 3)
    End Sub

    ''' <summary>
    ''' Couches > Objets > Dessin: two groups added, the current one deleted, then an identifier added: it goes to the
    ''' group left, which the window selects (it selected none, and every action said that no group existed).
    ''' </summary>
    <Fact>
    Public Sub ObjetsApresUnGroupeSupprime()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Clic(MenuCouches, 6, 3)
        Dim Objets = Outil(Of Formes.Dessin.Objets.DessinObjets)()
        Champ(Of CheckBox)(Objets, "IsMessage").Checked = False
        For Each Groupe As String In {"OBJ1", "OBJ2"}
            Reponses(GetType(Formes.Dessin.Objets.DessinObjetsProprietes)) = Sub(D) D.DialogResult = DialogResult.OK
            Champ(Of Control)(Objets, "AddGR").Text = Groupe
            Clique(Objets, "Button1")
        Next
        Assert.Equal("OBJ2", Champ(Of Control)(Objets, "SelGR").Text)
        Reponses(GetType(MyAvertissement)) = Sub(D) D.DialogResult = DialogResult.OK
        Clique(Objets, "Button6")
        Champ(Of Control)(Objets, "AddID").Text = "A1"
        Clique(Objets, "Button2")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal({"OBJ1"}, CType(CC.mCarte.mObjets, IDictionary).Keys.Cast(Of String))
        Assert.Equal("OBJ1", Champ(Of Control)(Objets, "SelGR").Text)
        Assert.True(CC.mCarte.mObjets("OBJ1").ObjetExiste("A1"))
    End Sub

    ''' <summary>
    ''' The georeferencing window (as Couches > Rasters opens it): a 400-pixel image set on two points, then cut into
    ''' 200-pixel tiles: four tiles, each with the map points of its own corners (an extra row and column of blank tiles
    ''' was cut at the image's edges, and each tile's points were a pixel off and spanned two pixels more).
    ''' </summary>
    <Fact>
    Public Sub ImageGeoreferenceeDecoupeeEnDalles()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Using B As New Bitmap(400, 400)
            B.Save(Path.Combine(Dossier, "plan.png"), Imaging.ImageFormat.Png)
        End Using
        CC.GeoReferencerImage()
        Dim F = Outil(Of Formes.Dessin.Images.DessinImagesRasters)()
        Champ(Of CheckBox)(F, "msg").Checked = False
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(D)
                Champ(Of Control)(D, "Nom").Text = "plan.png"
                Clique(D, "Button2")
            End Sub
        Clique(F, "Button6")
        ' Pixel (40, 40) at (2.1 47.9), pixel (360, 360) at (2.9 47.1): the image spans 2 to 3 and 47 to 48.
        Dim P As Control = Champ(Of Control)(F, "P")
        For Each Paire In {({40, 40}, "2,1", "47,9"), ({360, 360}, "2,9", "47,1")}
            CarteGeorefTests.Souris(P, "OnMouseMove", Paire.Item1(0), Paire.Item1(1), MouseButtons.None)
            CarteGeorefTests.Souris(P, "OnMouseUp", Paire.Item1(0), Paire.Item1(1), MouseButtons.Left)
            Champ(Of Control)(F, "XDest").Text = Paire.Item2
            Champ(Of Control)(F, "YDest").Text = Paire.Item3
            Clique(F, "Button1")
        Next
        Champ(Of NumericUpDown)(F, "DalleX").Value = 200
        Champ(Of NumericUpDown)(F, "DalleY").Value = 200
        Clique(F, "Button8")

        Dim Dalles = Directory.GetFiles(Dossier, "plan_*.png", SearchOption.AllDirectories).Select(Function(D) Path.GetFileName(D)).OrderBy(Function(D) D)
        Assert.Equal({"plan_00-00.png", "plan_00-01.png", "plan_01-00.png", "plan_01-01.png"}, Dalles)
        ' The tile at pixel (200, 0): its corner (0, 0) at (2.5 48), its corner (200, 200) at (3 47.5).
        Dim Mir As String = Directory.GetFiles(Dossier, "plan_01-00.mir", SearchOption.AllDirectories).Single
        Dim Points = File.ReadAllLines(Mir).Where(Function(L) L.Contains("Label")).Select(
            Function(L) L.Trim.Split({"("c, ")"c, ","c}, StringSplitOptions.RemoveEmptyEntries).Take(5).Where(Function(M) M.Trim <> "").Select(
                Function(M) Double.Parse(M, CultureInfo.InvariantCulture)).ToArray).ToArray
        Assert.Equal(2, Points.Length)
        Dim Attendu = {New Double() {2.5, 48, 0, 0}, New Double() {3, 47.5, 200, 200}}
        For i As Integer = 0 To 1
            For k As Integer = 0 To 3
                Assert.Equal(Attendu(i)(k), Points(i)(k), 4)
            Next
        Next
    End Sub

End Class
