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
''' Rasters placed by a GeoTIFF's own tags and by reference files read in a culture whose decimal
''' separator is a dot, a route along a road that crosses another. CartesControl is hosted as 016's map window hosts it,
''' on tests/data turned into MSH by the program's converter in a new data folder that is a library, in the fr-FR
''' culture. Any modal window is closed and its text kept in Messages, as is an exception raised in a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteRastersTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem31-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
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
        ' The layer list of the parent window, as 016's Mother holds it.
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
            If F.InvokeRequired OrElse Not F.Modal Then Continue For
            Dim T = F.Controls.Find("Texte", True)
            Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
            F.DialogResult = DialogResult.Cancel
        Next
    End Sub

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>
    ''' The zones as the map, then the group of rasters read from each folder (Couches > Rasters > Ajouter): each placed on
    ''' (2 47)-(3 48).
    ''' </summary>
    Private Sub OuvreSurLeCarre(ByVal Fichiers As IEnumerable(Of String))
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        For Each Fichier As String In Fichiers
            CC.mCarte.Rasters.Open(Path.GetDirectoryName(Fichier), CC.mCarte, True, "")
        Next
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Groupes = CType(CC.mCarte.Rasters, IDictionary).Values.Cast(Of Couches.Rasters.MyRasters).ToList
        Assert.Equal(Fichiers.Count, Groupes.Count)
        For Each Groupe As Couches.Rasters.MyRasters In Groupes
            Dim Place As MyRectangleF = Groupe.GetBounds
            Assert.Equal(2, Place.X, 6)
            Assert.Equal(47, Place.Y, 6)
            Assert.Equal(1, Place.Width, 6)
            Assert.Equal(1, Place.Height, 6)
        Next
    End Sub

    ''' <summary>
    ''' A GeoTIFF of Cote x Cote grey pixels in a folder of its own, its directory after the pixels: its pixel scale
    ''' (1 / Cote) and tie point (pixel 0 0 at 2 48) put it on (2 47)-(3 48).
    ''' </summary>
    Private Function GeoTiff(ByVal Cote As Integer) As String
        Dim Fichier As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Dossier, "geotiff" & Cote)).FullName, "fond.tif")
        Dim Pixels As Integer = Cote * Cote + Cote * Cote Mod 2
        Dim Repertoire As Integer = 8 + Pixels
        Dim Doubles As Integer = Repertoire + 2 + 11 * 12 + 4
        Using W As New BinaryWriter(File.Create(Fichier))
            W.Write(New Byte() {&H49, &H49, 42, 0})
            W.Write(Repertoire)
            W.Write(Enumerable.Repeat(CByte(128), Pixels).ToArray)
            W.Write(CShort(11))
            ' Code, type (3 short, 4 long, 12 double), count, value or offset.
            For Each Entree As Integer() In {({256, 3, 1, Cote}), ({257, 3, 1, Cote}), ({258, 3, 1, 8}), ({259, 3, 1, 1}), ({262, 3, 1, 1}), ({273, 4, 1, 8}),
                                            ({277, 3, 1, 1}), ({278, 3, 1, Cote}), ({279, 4, 1, Cote * Cote}), ({33550, 12, 3, Doubles}), ({33922, 12, 6, Doubles + 24})}
                W.Write(CUShort(Entree(0)))
                W.Write(CShort(Entree(1)))
                W.Write(Entree(2))
                W.Write(Entree(3))
            Next
            W.Write(0)
            For Each D As Double In {1 / Cote, 1 / Cote, 0, 0, 0, 0, 2, 48, 0}
                W.Write(D)
            Next
        End Using
        Return Fichier
    End Function

    ''' <summary>
    ''' Two GeoTIFFs opened as groups of rasters: one of a few hundred bytes, one of 40 000 whose directory lies past the
    ''' first 32 000 bytes read. Each is placed by its tags (the short one's directory was looked for at the wrong place
    ''' and it was no raster; the long one's doubles were looked for at their file offset in the chunk read, and it
    ''' failed).
    ''' </summary>
    <Fact>
    Public Sub GeoTiffPlaceParSesEtiquettes()
        OuvreSurLeCarre({GeoTiff(10), GeoTiff(200)})
    End Sub

    ''' <summary>A 100 x 100 image in a folder of its own.</summary>
    Private Function Image(ByVal Sousdossier As String) As String
        Dim Fichier As String = Path.Combine(Directory.CreateDirectory(Path.Combine(Dossier, Sousdossier)).FullName, "fond.png")
        Using B As New Bitmap(100, 100)
            B.Save(Fichier, Imaging.ImageFormat.Png)
        End Using
        Return Fichier
    End Function

    ''' <summary>
    ''' In a culture that writes its decimals with a dot (en-US), an image beside its world file and another beside the
    ''' .mir the georeferencing writes, each opened as a group of rasters: each placed as its file says (0.01 was read as
    ''' 1 and 2.1 as 21, their dot turned into a comma that culture skips).
    ''' </summary>
    <Fact>
    Public Sub RastersPlacesDansUneCultureAuPointDecimal()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Dim Monde As String = Image("monde")
        File.WriteAllLines(Path.ChangeExtension(Monde, ".pgw"), {"0.01", "0", "0", "-0.01", "2", "48"})
        Dim Mir As String = Image("mir")
        File.WriteAllLines(Path.ChangeExtension(Mir, ".mir"), {"Fichier ""fond.png""", "(2.1,47.9) (10,10) Label ""Pt 0""", "(2.9,47.1) (90,90) Label ""Pt 1"""})
        OuvreSurLeCarre({Monde, Mir})
    End Sub

    ''' <summary>
    ''' An image beside its .tab in longitudes and latitudes, opened as a group of rasters on the zones in Mercator: the
    ''' .mir written beside it keeps the .tab's points (they were taken for the map's metres and projected once more).
    ''' </summary>
    <Fact>
    Public Sub MirEcritGardeLesPointsDeSaProjection()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CC.mCarte.Projection = CType(Projections.ProjByID(1019).Clone, IProjection)
        Dim Png As String = Image("tab")
        ' A .tab's file name is read in capitals.
        File.Move(Png, Path.Combine(Path.GetDirectoryName(Png), "FOND.PNG"))
        Dim Points As String() = {"(2.1,47.9) (10,10) Label ""Pt 0""", "(2.9,47.1) (90,90) Label ""Pt 1"""}
        File.WriteAllLines(Path.ChangeExtension(Png, ".tab"), {"CoordSys Earth Projection 1000,DEGRESDECIMAUX,METRES,LONGITUDES_LATITUDES", "File ""fond.png""", "Type ""RASTER"""}.Concat(Points))
        CC.mCarte.Rasters.Open(Path.GetDirectoryName(Png), CC.mCarte, True, "")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Points, File.ReadAllLines(Path.ChangeExtension(Png, ".mir")).Skip(2))
    End Sub

    ''' <summary>
    ''' Réseaux > Dijkstra on the roads of tests/data and one more, V6 (2,5 46,5) - V7 (3,5 47,5), that crosses V1 - V2 as
    ''' the other diagonal of their square: the route from V6 to V7 takes it (an edge was known by its bounds, so the
    ''' second diagonal was taken for the first, left out, and no route was found).
    ''' </summary>
    <Fact>
    Public Sub DijkstraSuitLaRouteQuiCroiseUneAutre()
        File.WriteAllLines(Path.Combine(Dossier, "croise.mif"), File.ReadAllLines(Path.Combine(Dossier, "reseau.mif")).Concat({"Line 2.5 46.5 3.5 47.5", "    Pen (1,2,0)"}))
        File.WriteAllLines(Path.Combine(Dossier, "croise.mid"), File.ReadAllLines(Path.Combine(Dossier, "reseau.mid")).Concat({"""V6"",""V7"",5"}))
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("croise")})
        CC.mCarte.mListeCouches("croise").ActiverCouche()
        Dim Menu As ToolStripMenuItem = MenuCouches
        For Each i As Integer In {2, 8}
            Menu.ShowDropDown()
            Menu = CType(Menu.DropDownItems(i), ToolStripMenuItem)
        Next
        Menu.PerformClick()
        Application.DoEvents()
        Dim F = Application.OpenForms.OfType(Of Formes.Dessin.Reseaux.Dijkstra).Single
        Dim V6 As New MyTriPoint(2.5, 46.5), V7 As New MyTriPoint(3.5, 47.5)
        CynorelFenetresTests.Controle(Of ComboBox)(F, "Variables").Text = "COUT"
        CynorelFenetresTests.Controle(Of ComboBox)(F, "NoeudA").Text = V6.ToString
        CynorelFenetresTests.Controle(Of ComboBox)(F, "NoeudB").Text = V7.ToString
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Chemins As ListView.ListViewItemCollection = CynorelFenetresTests.Controle(Of Selrazo.Windows.Forms.ListView)(F, "ListeChemin").Items
        Assert.Equal(1, Chemins.Count)
        Assert.Equal(V6.ToString & "->" & V7.ToString, Chemins(0).SubItems(2).Text)
    End Sub

End Class
