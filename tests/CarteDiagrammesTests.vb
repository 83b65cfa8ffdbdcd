Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The diagrams window, a zone drawn on a shape, a layer of circles drawn. CartesControl is hosted
''' as 016's map window hosts it: the zones of tests/data as the map, in a new data folder that is a library, in the
''' fr-FR culture. A job's own dialogs are answered by the test (Reponses); any other modal window is closed and its text
''' kept in Messages, as is an exception raised in a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteDiagrammesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem34-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    Private ReadOnly MenuZones As New ToolStripMenuItem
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
        Barre.Items.Add(MenuZones)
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
        MyMenuManager.SetMenuZones(MenuZones, CC)
        Application.DoEvents()
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, "zones.mif"), Path.Combine(Dossier, "zones.msh"))
        MyMenuManager.MenuOuvreMSH(Path.Combine(Dossier, "zones.msh"))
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

    ''' <summary>A click on a tool window's toolbar button, as the control raises it.</summary>
    Private Shared Sub Bouton(ByVal F As Control, ByVal Nom As String)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(CynorelFenetresTests.Controle(Of Control)(F, Nom), {EventArgs.Empty})
    End Sub

    ''' <summary>A left click released on the map at a point of its picture, as the picture raises it.</summary>
    Private Sub ClicSurLaCarte(ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod("OnMouseUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(CC.P, {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
    End Sub

    ''' <summary>The tool window of that type the job opened.</summary>
    Private Shared Function Outil(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T).Single
    End Function

    ''' <summary>
    ''' The zones labelled with CODE and with NOM, the second labels chosen for the diagrams, then Analyses > Diagrammes >
    ''' Bâtons on SURFACE through its window: the diagrams keep the same height and the chosen labels (opening the window
    ''' turned the same height off, and chose the first labels).
    ''' </summary>
    <Fact>
    Public Sub FenetreDesDiagrammesGardeSesReglages()
        For Each Nom As String In {"CODE", "NOM"}
            CC.SetEtiquettes(CC.mCarte.TableSELRAZO.VariablesAttributs.Variable(Nom))
        Next
        Dim Etiquettes As List(Of String) = CC.mCarte.ListeEtiquettes
        Assert.Equal(2, Etiquettes.Count)
        CC.mCarte.Graphs.EtiquetteID = Etiquettes(1)
        Assert.True(CC.mCarte.Graphs.IsSameHeight)
        Reponses(GetType(Formes.Dessin.Diagrammes.DiagrammeVSUP)) =
            Sub(F)
                CarteDonneesTests.Coche(F, "SURFACE")
                Clique(F, "Button1")
            End Sub
        CC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Batons)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(CC.mCarte.Graphs.IsSameHeight)
        Assert.Equal(Etiquettes(1), CC.mCarte.Graphs.EtiquetteID)
    End Sub

    ''' <summary>
    ''' Zones > Dessiner une zone on the zone Z5, its zone 2 drawn by three clicks inside it, then OK: zone 2 holds those
    ''' three points, closed, and zone 1 keeps its own (the list reloaded zone 1 and wrote its points into zone 2).
    ''' </summary>
    <Fact>
    Public Sub DeuxiemeZoneDessineeGardeSesPoints()
        Dim Z5 As Base.MyCarte = Enumerable.Range(0, CC.mCarte.Count).Select(Function(i) CType(CC.mCarte.Item(i), Base.MyCarte)).Single(Function(Z) Z.Identifiant = "Z5")
        Dim Contour As New List(Of MyTriPoint)(Z5.mPts(0).mOp.Cast(Of MyTriPoint).Select(Function(P) CType(P.Clone, MyTriPoint)))
        CarteCouchesTests.Clic(MenuZones, 1)
        Dim F = Outil(Of Formes.Dessin.Cartes.DessinZonesIdentifiant)()
        CynorelFenetresTests.Controle(Of Control)(F, "AddID").Text = "Z5"
        CynorelFenetresTests.Controle(Of NumericUpDown)(F, "NumZone").Value = 2
        Dim Coin As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(Contour(0))
        Dim Oppose As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(Contour(2))
        Dim Clics As New List(Of Point)
        For Each Part In {({0.3, 0.3}), ({0.7, 0.3}), ({0.5, 0.7})}
            Clics.Add(New Point(CInt(Coin.X + Part(0) * (Oppose.X - Coin.X)), CInt(Coin.Y + Part(1) * (Oppose.Y - Coin.Y))))
            ClicSurLaCarte(Clics.Last.X, Clics.Last.Y)
        Next
        Clique(F, "Button1")
        Application.DoEvents()
        Dim Zone2 As MyTriPointArray = Z5.mPts("2").mOp
        Assert.Equal(4, Zone2.Count)
        For k As Integer = 0 To 3
            Dim P As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(Zone2(k))
            Assert.Equal(Clics(k Mod 3), New Point(CInt(P.X), CInt(P.Y)))
        Next
        Assert.Equal(Contour.Count, Z5.mPts("1").mOp.Count)
    End Sub

    ''' <summary>
    ''' A new layer of circles from the toolbar, named and given its style: in its drawing window, longitudes and latitudes
    ''' ticked before any point is clicked, then a click on the map gives the point's longitude and latitude (the tick
    ''' rewrote a point that did not exist and threw).
    ''' </summary>
    <Fact>
    Public Sub CerclesEnLongitudesLatitudesAvantLePremierPoint()
        ' Longitudes and latitudes, as the Coordinates menu sets them.
        CC.mCarte.Projection = CType(Declarations.Projections.ProjByID(1000).Clone, IProjection)
        CC.mCarte.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        Reponses(GetType(Formes.Dessin.Cercles.AddGroupe)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of Control)(F, "NomGR").Text = "RONDS"
                Clique(F, "Appliquer")
            End Sub
        Reponses(GetType(Formes.Dessin.Cercles.DessinCerclesProprietes)) = Sub(F) Clique(F, "Button1")
        CC.SymboleButtonBand_IndexClick(73)
        Dim Dessin = Outil(Of Formes.Dessin.Cercles.DessinCerclesIdentifiant)()
        CynorelFenetresTests.Controle(Of CheckBox)(Dessin, "IsLongLat").Checked = True
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Centre As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(3.5, 46.5))
        Bouton(Dessin, "HoverGradientButton3")
        ClicSurLaCarte(CInt(Centre.X), CInt(Centre.Y))
        Assert.Equal(3.5, Double.Parse(CynorelFenetresTests.Controle(Of Control)(Dessin, "TX").Text), 1)
        Assert.Equal(46.5, Double.Parse(CynorelFenetresTests.Controle(Of Control)(Dessin, "TY").Text), 1)
        Clique(Dessin, "Button2")
    End Sub

End Class
