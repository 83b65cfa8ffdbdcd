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
''' Selected zones moved with the mouse, Rétablir with nothing to redo. CartesControl is hosted as 016's map window hosts it, on a grid of six
''' square zones (two rows of three, 1 degree a side) made by the program's MIF to MSH converter, in a new data folder,
''' in the fr-FR culture. Any modal window is answered with Reponse and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteDeplacementTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem25-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private Reponse As DialogResult = DialogResult.Cancel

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
        AddHandler Gardien.Tick, AddressOf Fermer
        Gardien.Start()
        Fenetre.Controls.Add(CC)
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
        Application.DoEvents()
        File.WriteAllLines(Path.Combine(Dossier, "grille.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 1", "  NOM Char(4)", "Data", ""}.Concat(
            Enumerable.Range(0, 6).SelectMany(Function(i) String.Format(CultureInfo.InvariantCulture, "Region  1|  5|{0} {1}|{2} {1}|{2} {3}|{0} {3}|{0} {1}", 2 + i Mod 3, 47 - i \ 3, 3 + i Mod 3, 48 - i \ 3).Split("|"c))))
        File.WriteAllLines(Path.Combine(Dossier, "grille.mid"), Enumerable.Range(0, 6).Select(Function(i) """Z" & i & """"))
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, "grille.mif"), Path.Combine(Dossier, "grille.msh"))
        MyMenuManager.MenuOuvreMSH(Path.Combine(Dossier, "grille.msh"))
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

    Private Sub Fermer(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If F.InvokeRequired OrElse Not F.Modal Then Continue For
            Messages.Add(F.GetType.Name & ": " & F.Text)
            F.DialogResult = Reponse
        Next
    End Sub

    ''' <summary>
    ''' The zone at (2.5, 47.5) selected with a click, Déplacer chosen from the selection's menu, the zone dragged 40
    ''' pixels right and 30 down and the move confirmed: the zone moves by those 40 and 30 pixels and its bounds follow,
    ''' its neighbour stays (the offset was read as a position on the map, so the zone jumped by the map's origin, and
    ''' its bounds kept their old place).
    ''' </summary>
    <Fact>
    Public Sub ZoneSelectionneeDeplaceeALaSouris()
        CC.PassageModeSelection()
        Dim Depart As Point = Point.Round(CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(2.5, 47.5)))
        CarteGeorefTests.Souris(CC.Picture, "OnMouseUp", Depart.X, Depart.Y, MouseButtons.Left)
        Assert.Equal(1, CC.mCarte.SelectedIDs.Count)
        Dim Zone As Base.MyCarte = CType(CC.mCarte.Item(CC.mCarte.SelectedIDs(0)), Base.MyCarte)
        Dim Voisine As Base.MyCarte = CType(CC.mCarte.Item(If(CC.mCarte.SelectedIDs(0) = 0, 1, 0)), Base.MyCarte)
        Dim Voisin As MyRectangleF = Voisine.Bounds.Clone
        Dim Coin As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(Zone.Bounds.X, Zone.Bounds.Y))
        Dim Attendu As MyTriPoint = CC.mCarte.GetReelCoordonneesFromPTPBox(Coin.X + 40, Coin.Y + 30)
        ' Sélection > Déplacer sets this mode; the press, the drag and the release on the map follow.
        CC.Mode = Selrazo.Carte.Fonctions.ModificationMode.DeplacementSelection
        Reponse = DialogResult.Yes
        CarteGeorefTests.Souris(CC.Picture, "OnMouseDown", Depart.X, Depart.Y, MouseButtons.Left)
        CarteGeorefTests.Souris(CC.Picture, "OnMouseMove", Depart.X + 40, Depart.Y + 30, MouseButtons.Left)
        CarteGeorefTests.Souris(CC.Picture, "OnMouseUp", Depart.X + 40, Depart.Y + 30, MouseButtons.Left)
        Assert.Contains(Messages, Function(M) M.StartsWith("MyAvertissement"))
        Assert.Equal(Attendu.X, Zone.Bounds.X, 6)
        Assert.Equal(Attendu.Y, Zone.Bounds.Y, 6)
        Assert.Equal({Voisin.X, Voisin.Y}, {Voisine.Bounds.X, Voisine.Bounds.Y})
        ' The map is fitted to the drawing frame again (it shrank to its size in degrees, a few pixels).
        Assert.True(CC.mCarte.Bounds.Width > 100, CC.mCarte.Bounds.Width.ToString)
    End Sub

    ''' <summary>
    ''' Outils > Rétablir on a map just opened, with nothing to redo, leaves the map as it is (the history was never
    ''' created, so the program ended on a NullReferenceException).
    ''' </summary>
    <Fact>
    Public Sub RetablirSansHistorique()
        Dim Avant As MyRectangleF = CC.mCarte.Bounds.Clone
        CC.Redo()
        CC.Undo()
        Assert.Equal({Avant.X, Avant.Width}, {CC.mCarte.Bounds.X, CC.mCarte.Bounds.Width})
    End Sub

End Class
