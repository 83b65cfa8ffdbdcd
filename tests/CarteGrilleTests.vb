Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Xunit

''' <summary>
''' Smoothing, a discrete variable with a missing value, the layer list saved and read back, zones
''' looked up after a removal. CartesControl is hosted as 016's map window hosts it, on a grid of six square zones (two
''' rows of three, 1 degree a side) made by the program's MIF to MSH converter, in a new data folder, in the fr-FR
''' culture. Their table's columns, TYPE (A, B, A, B, A, empty) and RANG (N, N, N, S, S, S), have no unique value, so
''' the zones are named by their place, 0 to 5, and the map has no identifier index. Any modal window is closed and its
''' text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteGrilleTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem24-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}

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
        File.WriteAllLines(Path.Combine(Dossier, "grille.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 2", "  TYPE Char(4)", "  RANG Char(4)", "Data", ""}.Concat(
            Enumerable.Range(0, 6).SelectMany(Function(i) String.Format(CultureInfo.InvariantCulture, "Region  1|  5|{0} {1}|{2} {1}|{2} {3}|{0} {3}|{0} {1}", 2 + i Mod 3, 47 - i \ 3, 3 + i Mod 3, 48 - i \ 3).Split("|"c))))
        File.WriteAllLines(Path.Combine(Dossier, "grille.mid"), {"""A"",""N""", """B"",""N""", """A"",""N""", """B"",""S""", """A"",""S""", """"",""S"""})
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
            F.DialogResult = DialogResult.Cancel
        Next
    End Sub

    Private Function Zone(ByVal ID As String) As Base.MyCarte
        Return CType(CC.mCarte.Item(ID), Base.MyCarte)
    End Function

    ''' <summary>
    ''' Colour smoothing (Lissage, fluid, immediate neighbours) with zone 0 red and the others white: zones 1 and 3,
    ''' which share an edge with it, take some of its red, zone 0 some of their white, zones 2 and 5, away from it, stay
    ''' white (the boxes of zones that only share an edge were not taken as touching, and no colour moved).
    ''' </summary>
    <Fact>
    Public Sub LissageMeleLesZonesVoisines()
        For Each C As Base.MyCarte In CC.mCarte
            C.CouleurInterieure = If(C.Identifiant = "0", Color.Red, Color.White)
        Next
        CC.mCarte.LissageCouleurs(Base.Discretisation.MyLissageCouleurs.TypeDeLissage.FluideOnePass, Base.Discretisation.MyLissageCouleurs.RayonLissage.VoisinsImmediats, 50)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.NotEqual(Color.Red.ToArgb, Zone("0").CouleurInterieure.ToArgb)
        Assert.NotEqual(Color.White.ToArgb, Zone("1").CouleurInterieure.ToArgb)
        Assert.NotEqual(Color.White.ToArgb, Zone("3").CouleurInterieure.ToArgb)
        Assert.Equal({Color.White.ToArgb, Color.White.ToArgb}, {Zone("2").CouleurInterieure.ToArgb, Zone("5").CouleurInterieure.ToArgb})
    End Sub

    ''' <summary>
    ''' Classes of the discrete variable TYPE (A, B, and zone 5's empty value): a class for the missing value comes
    ''' last, marked as missing (the empty category was refused, and zone 5 had no class).
    ''' </summary>
    <Fact>
    Public Sub VariableDiscreteAvecUneValeurManquante()
        Dim Classes As New Base.Discretisation.MyIntervals(CC.mCarte, "TYPE", False)
        Assert.Equal({"A", "B", ""}, Enumerable.Range(0, Classes.Count).Select(Function(i) Classes.Item(i).Categorie))
        Assert.True(Classes.mLegends.Item(2).IsManquant)
    End Sub

    ''' <summary>
    ''' The map's layer list saved and read back, as a .mic keeps it, with a hidden layer named "Vue d'ensemble": the XML
    ''' reads, and the layer is hidden again (the quote broke the XML; the name, saved as given, matched no layer).
    ''' </summary>
    <Fact>
    Public Sub CalqueAuNomAvecApostropheRelu()
        Dim Liste As Base.Divers.MyBMPCalques = CC.mCarte.ListeBMP
        Liste.Add("Vue d'ensemble", New Base.Divers.MyBMPCalque(False, Nothing))
        Liste("Vue d'ensemble").IsVisible = False
        Dim XML As String = Liste.GetXML(True, 0)
        Liste("Vue d'ensemble").IsVisible = True
        Liste.SetXML(New XPathDocument(New StringReader(XML)).CreateNavigator.Select("/Calques/Calque"))
        Assert.False(Liste("Vue d'ensemble").IsVisible)
    End Sub

    ''' <summary>
    ''' Zone 5 looked up (the lookup remembers its place), the last zone removed, then an ID that is not on the map
    ''' looked up and removed: nothing found, nothing removed, no error (the lookup read past the last zone and failed).
    ''' </summary>
    <Fact>
    Public Sub ZoneAbsenteChercheeApresUneSuppression()
        Assert.True(CC.mCarte.IDExiste("5"))
        CC.mCarte.Remove(5, False)
        Assert.Null(CC.mCarte.Item("9"))
        CC.mCarte.Remove("9", False)
        Assert.Equal(5, CC.mCarte.Count)
    End Sub

End Class
