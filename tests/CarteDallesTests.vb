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
''' Flows drawn over several tiles and labelled, meridians and parallels at a small step, an inset with
''' its caption on its side. CartesControl is hosted as 016's map window hosts it, wide enough for the map to take two
''' tiles: the zones of tests/data as the map, the towns as a layer, in a new data folder that is a library, in the fr-FR
''' culture. A job's own dialogs are answered by the test (Reponses); any other modal window is closed and its text kept
''' in Messages, as is an exception raised in a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteDallesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem29-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(1800, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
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

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>
    ''' The zones as the map, the towns over them, and Couches > Flux > Ajouter des flux on flux.selrazo: four flows
    ''' between the towns (F1 V1 to V3 ...), their VOLUME 60, 30, 20, 10, each its zone code IDZONE (Z1 ...) and a code
    ''' VOL (A ...).
    ''' </summary>
    Private Function AjouteFlux() As Couches.MyFlux
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("villes")})
        CType(CC.mCarte.mListeCouches("villes"), Couches.MyVilles).ActiverCouche()
        Dim Vars As New Selrazo.Parseur.MyVariables
        For Each Nom As String In {"ID", "ORI", "DEST", "IDZONE"}
            Vars.Add(Nom, Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Next
        Vars.Add("VOLUME", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Vars.Add("VOL", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Dim T As New Selrazo.Data.MyTable
        T.NouveauFichier = Path.Combine(Dossier, "flux.selrazo")
        T.InitTab(Vars)
        For Each Ligne As String() In {({"F1", "V1", "V3", "Z1", "60", "A"}), ({"F2", "V2", "V4", "Z2", "30", "B"}), ({"F3", "V4", "V5", "Z3", "20", "C"}), ({"F4", "V5", "V2", "Z4", "10", "D"})}
            Vars.SetValues(Ligne)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
        Reponses(GetType(Formes.Variables.MMTChoixFlux)) = CarteCouchesTests.ChoixFlux()
        CarteCouchesTests.Clic(MenuCouches, 4, 0)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Return CType(CC.mCarte.mListeCouches("flux"), Couches.MyFlux)
    End Function

    ''' <summary>
    ''' Flows drawn only within the map's outline, on a map that takes two tiles: redrawn, each tile is clipped to the
    ''' outline and no error is raised (the outline was released after the first tile, and the second one failed).
    ''' </summary>
    <Fact>
    Public Sub FluxLimitesALaCarteSurDeuxDalles()
        Dim Flux As Couches.MyFlux = AjouteFlux()
        Assert.True(Base.Divers.MyBMPCalques.GetNbImages(CC.mCarte.mWidth, CC.mCarte.mHeight) > 1)
        CC.mCarte.mListeCouches.IsDrawOnlyIntersect = True
        Flux.RedrawIABase()
        Assert.Equal(4, Flux.Count)
    End Sub

    ''' <summary>
    ''' A flow's label "&amp;idzone / &amp;volume" shows its zone code and its volume, "Z1 / 60" (the flow's ID ate the
    ''' start of "&amp;idzone", giving "F1zone", and VOL's value the start of "&amp;volume", giving "Aume").
    ''' </summary>
    <Fact>
    Public Sub EtiquetteDeFluxAvecUneVariableCommencantParId()
        Dim Flux As Couches.MyFlux = AjouteFlux()
        Dim F1 As Couches.MyFlu = Enumerable.Range(0, Flux.Count).Select(Function(i) Flux(i)).Single(Function(F) F.Identifiant = "F1")
        Assert.Equal("Z1 / 60", F1.GetTexte("&idzone / &volume"))
    End Sub

    ''' <summary>
    ''' Meridians and parallels shown at a step of 0,3 degree, which their setters take: each is drawn and the drawing
    ''' ends (the step, rounded to 0, never moved the loop on, and the drawing hung).
    ''' </summary>
    <Fact>
    Public Sub MeridiensEtParallelesAuPasDe3Dixiemes()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Carte As Base.MyCartes = CC.mCarte
        ' The map in longitudes and latitudes, as the projections panel sets it.
        Carte.Projection = CType(Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, Selrazo.Parseur.GeoProjections.IProjection)
        Carte.mMeridiens.Pas = 0.3
        Carte.mParalleles.Pas = 0.3
        Assert.Equal({0.3F, 0.3F}, {Carte.mMeridiens.Pas, Carte.mParalleles.Pas})
        Carte.mMeridiens.IsAffiche = True
        Carte.mParalleles.IsAffiche = True
        For Each Dessin As Action(Of Graphics) In {Sub(g) Carte.mMeridiens.Draw(g, Carte), Sub(g) Carte.mParalleles.Draw(g, Carte)}
            Dim Fil As New Thread(Sub()
                                      Using B As New Bitmap(200, 200), g As Graphics = Graphics.FromImage(B)
                                          Dessin(g)
                                      End Using
                                  End Sub) With {.IsBackground = True}
            Fil.Start()
            Assert.True(Fil.Join(TimeSpan.FromSeconds(60)))
        Next
    End Sub

    ''' <summary>
    ''' Couches > Encarts, an inset added with its caption shown on its left side and its source marker filled red: drawn,
    ''' it leaves the map's graphics unturned (the caption's turn and move stayed on it); its insets saved and read back, the
    ''' marker is red again (its fill was written but not read); copied, the inset still shows its caption.
    ''' </summary>
    <Fact>
    Public Sub EncartAvecSaLegendeAGauche()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CarteCouchesTests.Clic(MenuCouches, 13)
        Application.DoEvents()
        Dim Liste = Application.OpenForms.OfType(Of Formes.Dessin.Duplication.DessinEncarts).Single
        CynorelFenetresTests.Controle(Of Control)(Liste, "AddGR").Text = "Paris"
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(Liste, "Button1").PerformClick()
        Application.DoEvents()
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(Application.OpenForms.OfType(Of Formes.Dessin.Duplication.DessinEncart).Single, "Button2").PerformClick()
        Application.DoEvents()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Encart As Couches.Duplication.MyEncart = CC.mCarte.mEncart(0)
        Encart.IsTexte = True
        Encart.mPositionTexte = Selrazo.Utilities.Dessin.MyTexte.TypePositionTexte.Gauche
        Encart.BackOrigine.Interieur.Col1 = Color.Red

        Using B As New Bitmap(CC.mCarte.mWidth, CC.mCarte.mHeight), g As Graphics = Graphics.FromImage(B)
            Encart.DrawCalque(g)
            Assert.True(g.Transform.IsIdentity)
        End Using

        Dim Relues As New Couches.Duplication.MyEncarts
        Dim It As XPathNodeIterator = New XPathDocument(New StringReader(CC.mCarte.mEncart.GetXML(True, 0))).CreateNavigator.Select("/Encarts")
        Assert.True(It.MoveNext)
        Relues.SetXML(It)
        Assert.Equal(Color.Red.ToArgb, Relues.Item(0).BackOrigine.Interieur.Col1.ToArgb)

        Assert.True(CType(CC.mCarte.mEncart.Clone, Couches.Duplication.MyEncarts).Item(0).IsTexte)
    End Sub

End Class
