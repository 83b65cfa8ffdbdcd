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
''' The map jobs met in a map window: the coordinates read-out and points placed from an address,
''' rasters beside their world file, an image georeferenced and imported, the rotation dialog, a zone split (the
''' merge dialog is in CarteClassesTests). CartesControl is hosted as 016's map window hosts it, on tests/data turned into
''' MSH by the program's converter in a new data folder, in the fr-FR culture. The job's dialogs are answered by the
''' test (Reponses); any other modal window is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteGeorefTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem7-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The map window's Coordinates menu, filled as 016's Cartes.CreeMenu fills it.</summary>
    Private ReadOnly MenuCoordonnees As New ToolStripMenuItem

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
        Barre.Items.Add(MenuCoordonnees)
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        CC.AddProjectionZoomControl(New Formes.Transformations.Geo.ProjectionsControl, New Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        MyMenuManager.SetMenuCoordonnees(MenuCoordonnees, CC)
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(O) O.Owner Is Fenetre).ToArray
            F.Dispose()
        Next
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
                F.BeginInvoke(Sub() R(F))
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    ''' <summary>Clicks the entry of a menu that MyMenuManager filled (Index as the handler counts it).</summary>
    Private Shared Sub Clic(ByVal Menu As ToolStripMenuItem, ByVal Index As Integer)
        Menu.ShowDropDown()
        Menu.DropDownItems(Index).PerformClick()
    End Sub

    ''' <summary>Raises the mouse event as the control does, through its protected On... method.</summary>
    Friend Shared Sub Souris(ByVal C As Control, ByVal Methode As String, ByVal x As Integer, ByVal y As Integer, ByVal Bouton As MouseButtons)
        Dim e As New MouseEventArgs(Bouton, If(Bouton = MouseButtons.None, 0, 1), x, y, 0)
        GetType(Control).GetMethod(Methode, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, {e})
    End Sub

    ''' <summary>The tool window of that type the job opened (not modal).</summary>
    Private Shared Function Outil(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T).Last
    End Function

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>A 100 x 100 image in a folder of its own, its pixels at the given colour.</summary>
    Private Function Image(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Dossier, "fonds")).FullName, Nom)
        Using B As New Bitmap(100, 100)
            Using G As Graphics = Graphics.FromImage(B)
                G.Clear(Color.Orange)
            End Using
            B.Save(Fichier, Imaging.ImageFormat.Png)
        End Using
        Return Fichier
    End Function

    ''' <summary>
    ''' The status bar's second field in degrees where the mouse is over (2,5 ; 47,5); Lille, found by the web
    ''' geocoder (the stand-in server), made a layer of points (Recherche d'adresse > Créer une couche de points) at
    ''' its longitude and latitude.
    ''' </summary>
    <Fact>
    Public Sub LongLatEnDegresEtPointDepuisUneAdresse()
        ' The map's projection given as the user gives it (Coordonnées > Projection).
        Reponses(GetType(Formes.Transformations.ChoixProjection)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of ComboBox)(F, "ProjectionDestination").Text = "Longitude / Latitude (WGS84)"
                CynorelFenetresTests.Controle(Of ComboBox)(F, "CoordDestination").Text = "LONGITUDES_LATITUDES"
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        MenuCoordonnees.ShowDropDown()
        Clic(CType(MenuCoordonnees.DropDownItems(0), ToolStripMenuItem), 0)
        Dim Panneau As String = ""
        AddHandler CC.AffichePanel, Sub(C, N, T, M)
                                        If N = 2 Then Panneau = T
                                    End Sub
        Dim Ecran As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(2.5, 47.5))
        CType(CC, Base.Divers.ICarteControl).AfficheDonnesPanel(CC.mCarte, CInt(Ecran.X), CInt(Ecran.Y))
        Dim Lu = System.Text.RegularExpressions.Regex.Match(Panneau, "Long= (\S+) ; Lat= (\S+)")
        Assert.True(Lu.Success, Panneau)
        Assert.Equal(2.5, CDbl(Lu.Groups(1).Value), 1)
        Assert.Equal(47.5, CDbl(Lu.Groups(2).Value), 1)

        Using Serveur As New ServeurLocal
            CC.RechercherAdresses()
            Dim F = Outil(Of Formes.Geocodage.RechercheAdresse)()
            CynorelFenetresTests.Controle(Of Control)(F, "Ville").Text = "Lille"
            ' No isoline: HERE's asks for the user's own codes.
            CynorelFenetresTests.Controle(Of CheckBox)(F, "IsIsoline").Checked = False
            Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
                Sub(S)
                    CynorelFenetresTests.Controle(Of Control)(S, "Nom").Text = "lille"
                    CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(S, "Button2").PerformClick()
                End Sub
            CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button5").PerformClick()
        End Using
        Assert.Empty(Messages)
        Dim Point As MyTriPoint = CType(CC.mCarte.mListeCouches("POINTS"), Couches.MyVilles).GetPoints(0)
        Assert.Equal(3.0573, Point.X, 4)
        Assert.Equal(50.6292, Point.Y, 4)
    End Sub

    ''' <summary>
    ''' A folder holding fond.png and its world file fond.pgw in lower case, opened as a group of rasters (Couches >
    ''' Rasters > Ajouter): the image placed on (2 47)-(3 48), as the world file says.
    ''' </summary>
    <Fact>
    Public Sub RasterAuFichierDeMondeEnMinuscules()
        Dim Png As String = Image("fond.png")
        File.WriteAllLines(Path.ChangeExtension(Png, ".pgw"), {"0.01", "0", "0", "-0.01", "2", "48"})
        CC.mCarte.Rasters.Open(Path.GetDirectoryName(Png), CC.mCarte, True, "")

        Assert.Empty(Messages)
        Dim Groupe As Couches.Rasters.MyRasters = CType(CC.mCarte.Rasters, IDictionary).Values.Cast(Of Couches.Rasters.MyRasters).Single
        Assert.Equal(Png, Groupe(0).ImageFile.FullName)
        Assert.Equal("X = 2 ; Y = 47 ; Width = 1 ; Height = 1", Groupe.GetBounds.ToString)
    End Sub

    ''' <summary>
    ''' An image and its world-less copy georeferenced in the raster dialog (Couches > Rasters > Géoréférencer): three
    ''' pairs of points, the last removed, the new referencing applied under the name asked for (fondgeo.mir
    ''' beside the copy) and imported at once: the image placed on the map where its two points say.
    ''' </summary>
    <Fact>
    Public Sub ImageGeoreferenceeEtImportee()
        Dim Png As String = Image("fond.png")
        Déclarations.CONFIG.GENERAL.mLibs.Add("IMAGES", Path.GetDirectoryName(Png))
        CC.GeoReferencerImage()
        Dim F = Outil(Of Formes.Dessin.Images.DessinImagesRasters)()
        CynorelFenetresTests.Controle(Of CheckBox)(F, "msg").Checked = False
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(D)
                CynorelFenetresTests.Controle(Of Control)(D, "Nom").Text = "fond.png"
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(D, "Button2").PerformClick()
            End Sub
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button6").PerformClick()
        ' A click on the image, the map point typed, then Ajouter: a pair.
        Dim P As Control = CynorelFenetresTests.Controle(Of Control)(F, "P")
        For Each Paire In {({10, 10}, "2,1", "47,9"), ({90, 90}, "2,9", "47,1"), ({50, 20}, "2,7", "47,5")}
            Souris(P, "OnMouseMove", Paire.Item1(0), Paire.Item1(1), MouseButtons.None)
            Souris(P, "OnMouseUp", Paire.Item1(0), Paire.Item1(1), MouseButtons.Left)
            CynorelFenetresTests.Controle(Of Control)(F, "XDest").Text = Paire.Item2
            CynorelFenetresTests.Controle(Of Control)(F, "YDest").Text = Paire.Item3
            CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Next
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(S)
                CynorelFenetresTests.Controle(Of Control)(S, "Nom").Text = "fondgeo"
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(S, "Button2").PerformClick()
            End Sub
        ' "Le raster est créé, souhaitez-vous l'importer maintenant ?": Oui.
        Reponses(GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")) = Sub(M) M.DialogResult = DialogResult.Yes
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button5").PerformClick()

        Assert.Empty(Messages)
        Dim Mir As String = Path.Combine(Path.GetDirectoryName(Png), "fondgeo.mir")
        Assert.Equal({"Fichier ""fondgeo.png""", "(2.1,47.9) (10,10) Label ""Pt 0""", "(2.9,47.1) (90,90) Label ""Pt 1"""}, File.ReadAllLines(Mir))
        Dim Groupe As Couches.Rasters.MyRasters = CType(CC.mCarte.Rasters, IDictionary).Values.Cast(Of Couches.Rasters.MyRasters).Single
        Assert.Equal(Path.ChangeExtension(Mir, ".png"), Groupe(0).ImageFile.FullName)
        Dim Place As MyRectangleF = Groupe.GetBounds
        Assert.Equal(2, Place.X, 6)
        Assert.Equal(47, Place.Y, 6)
        Assert.Equal(1, Place.Width, 6)
        Assert.Equal(1, Place.Height, 6)
    End Sub

    ''' <summary>
    ''' The zones turned half a turn (Coordonnées > Rotation): the dialog ends and gives the map window back (enabled,
    ''' as its menus and clicks need).
    ''' </summary>
    <Fact>
    Public Sub RotationRendLaFenetre()
        Reponses(GetType(Formes.Transformations.Rotation)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of ComboBox)(F, "Rot").Text = "Flip180"
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Clic(MenuCoordonnees, 8)

        Assert.Empty(Messages)
        Assert.True(Fenetre.Enabled)
        Assert.Empty(Application.OpenForms.OfType(Of Formes.Transformations.Rotation))
    End Sub

    ''' <summary>
    ''' The entry of the selection's context menu, Retoucher (its last menu) > Index, on zone Z1 selected from the data
    ''' panel's first row.
    ''' </summary>
    Friend Shared Sub Retoucher(ByVal CC As CartesControl, ByVal Index As Integer)
        Dim Ligne As New Selrazo.Data.Database.Index.MyRowIDArray
        Ligne.Add(1)
        CC.SelectLignes(Ligne)
        CC.ContexteMenuSELECTION()
        Dim Contexte As ContextMenuStrip = CC.Picture.ContextMenuStrip
        Contexte.Show(CC.Picture, New Point(50, 50))
        Clic(CType(Contexte.Items(Contexte.Items.Count - 1), ToolStripMenuItem), Index)
        Contexte.Close()
    End Sub

    ''' <summary>
    ''' Z1 split along its diagonal (Retoucher > Découper: a click on corner (2 47), one inside, Dernier point, a click
    ''' on corner (3 48), Appliquer, saved under a new name): the map written holds both halves, and draws the new
    ''' outline at once.
    ''' </summary>
    <Fact>
    Public Sub ZoneDecoupeeRedessinee()
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Retoucher(CC, 1)
        Dim F = Outil(Of Formes.Dessin.Polygones.DessinPolygonesScinder)()
        Dim Clique = Sub(Lon As Double, Lat As Double)
                         Dim Pt As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(Lon, Lat))
                         Souris(CC.Picture, "OnMouseUp", CInt(Pt.X), CInt(Pt.Y), MouseButtons.Left)
                     End Sub
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button5").PerformClick()
        Clique(2, 47)
        Clique(2.5, 47.5)
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Clique(3, 48)
        Reponses(GetType(MyAvertissement)) = Sub(A) A.DialogResult = DialogResult.Yes
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(S)
                CynorelFenetresTests.Controle(Of Control)(S, "Nom").Text = "decoupees"
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(S, "Button2").PerformClick()
            End Sub
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()

        Assert.Empty(Messages)
        ' The map written under the new name holds the two halves of Z1 beside the other eight zones.
        Assert.EndsWith("decoupees.msh", CC.mCarte.FichierSourceMSH)
        Dim Lecteur As New Formats.MSH.MyMSH
        Lecteur.Lance(CC.mCarte.FichierSourceMSH, "", False)
        Assert.Equal({"Z2", "Z3", "Z4", "Z5", "Z6", "Z7", "Z8", "Z9", "01", "02"}, Enumerable.Range(0, 10).Select(Function(i) Lecteur.Cs.Item(i).Identifiant))
        Assert.Equal("X = 3 ; Y = 47 ; Width = 1 ; Height = 1", CType(Lecteur.Cs.Item(0), Base.MyCarte).mPts(0).mOp.Bounds.ToString)
        ' On the cut, a quarter of the way: the new outline over the zone's white.
        Dim Coupe As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(2.25, 47.25))
        Dim Apres As Bitmap = CC.mCarte.GetBitmap(False)
        Dim x As Integer = CInt(Coupe.X), y As Integer = CInt(Coupe.Y)
        Assert.True(Enumerable.Range(-1, 3).Any(Function(d) Apres.GetPixel(x + d, y) <> Avant.GetPixel(x + d, y)))
    End Sub
End Class
