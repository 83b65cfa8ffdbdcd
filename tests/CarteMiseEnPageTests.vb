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
''' A .mic with a title, the scale bar and north arrow read back from a .mic, flows
''' whose ends share a longitude or a latitude. CartesControl is hosted as 016's map window hosts it, on a grid of six
''' square zones P1 to P6 (two rows of three, 1 degree a side) made by the program's MIF to MSH converter, in a new data
''' folder that is the library ESSAI, in the fr-FR culture. The job's dialogs are answered by the test (Reponses); any
''' other modal window is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteMiseEnPageTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem23-" & Guid.NewGuid.ToString("N"))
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
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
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

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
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
                F.BeginInvoke(Sub() R(F))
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

    ''' <summary>The zones P1, P2, P3 from (2, 47) eastward, P4, P5, P6 below them, opened as the map.</summary>
    Private Sub OuvreGrille()
        File.WriteAllLines(Path.Combine(Dossier, "grille.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 1", "  ID Char(4)", "Data", ""}.Concat(
            Enumerable.Range(0, 6).SelectMany(Function(i) String.Format(CultureInfo.InvariantCulture, "Region  1|  5|{0} {1}|{2} {1}|{2} {3}|{0} {3}|{0} {1}", 2 + i Mod 3, 47 - i \ 3, 3 + i Mod 3, 48 - i \ 3).Split("|"c))))
        File.WriteAllLines(Path.Combine(Dossier, "grille.mid"), Enumerable.Range(1, 6).Select(Function(i) """P" & i & """"))
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, "grille.mif"), Path.Combine(Dossier, "grille.msh"))
        MyMenuManager.MenuOuvreMSH(Path.Combine(Dossier, "grille.msh"))
    End Sub

    ''' <summary>The map saved as .mic (Fichier > Enregistrer > Enregistrer la carte) and opened again (Ctrl+O).</summary>
    Private Sub RouvreEnMIC()
        Dim Fichier As String = Path.Combine(Dossier, "grille.mic")
        CC.mCarte.SavePathSELRAZO(False)
        CC.mCarte.SaveXML(Fichier)
        CC.mCarte = Nothing
        MyMenuManager.MenuOuvreCARTE(Fichier)
    End Sub

    ''' <summary>
    ''' Carte > Titres..., Ajouter, the title made, Fermer; the map saved as .mic and opened again: no message, the title
    ''' stands with its text (the title read back had no text: "Object reference not set", and the map stayed empty).
    ''' </summary>
    <Fact>
    Public Sub MICAvecUnTitreRouverte()
        OuvreGrille()
        Reponses(GetType(Formes.Dessin.Titres.DessinTitres)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Titres.DessinTitre)) = Sub(T) Clique(T, "Button5")
                Clique(F, "Button1")
                Clique(F, "Button4")
            End Sub
        CarteCouchesTests.Clic(MenuCarte, 2)
        Assert.Single(CC.mCarte.mTitre2)
        RouvreEnMIC()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(6, CC.mCarte.Count)
        Assert.Equal({"Titre 1"}, CC.mCarte.mTitre2.Select(Function(T) T.mT.MacroTexte))
    End Sub

    ''' <summary>
    ''' Carte > Titres..., a title made, 200 x 40; Carte > Mise en page (behind its licence gate) on a preview of 420 x
    ''' 320: the title's handle dragged with the left button across two moves moves the title and keeps its size (each
    ''' move multiplied it by the page's ratio, until it overflowed).
    ''' </summary>
    <Fact>
    Public Sub MiseEnPageTitreDeplaceGardeSaTaille()
        OuvreGrille()
        Reponses(GetType(Formes.Dessin.Titres.DessinTitres)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Titres.DessinTitre)) = Sub(T) Clique(T, "Button5")
                Clique(F, "Button1")
                Clique(F, "Button4")
            End Sub
        CarteCouchesTests.Clic(MenuCarte, 2)
        CC.mCarte.mTitre2(0).ChangeSize(New Size(200, 40))
        ' The dialog as MyPrint.MiseEnPage opens it on the map, its page the map window's size (the map's print settings
        ' read the printer, and none is installed here).
        Using F As New Formes.Divers.MiseEnPage With {.Titre = CC.mCarte.Titres, .IsTitre = True}
            Dim P As Control = CynorelFenetresTests.Controle(Of PictureBox)(F, "P")
            P.Size = New Size(420, 320)
            For Each V As String() In {New String() {"X", "1600"}, New String() {"Y", "1200"}, New String() {"XC", "0"}, New String() {"YC", "0"}, New String() {"WC", "1600"}, New String() {"HC", "1200"}}
                CynorelFenetresTests.Controle(Of Control)(F, V(0)).Text = V(1)
            Next
            Dim Titre = F.Titre(0)
            ' The page at 4 frame pixels a preview pixel: the title's handle at 10 + its centre / 4.
            Dim Poignee As New Point(10 + CInt(Titre.Centre.X / 4), 10 + CInt(Titre.Centre.Y / 4))
            CarteGeorefTests.Souris(P, "OnMouseDown", Poignee.X, Poignee.Y, MouseButtons.Left)
            CarteGeorefTests.Souris(P, "OnMouseMove", Poignee.X + 20, Poignee.Y + 10, MouseButtons.Left)
            CarteGeorefTests.Souris(P, "OnMouseMove", Poignee.X + 40, Poignee.Y + 20, MouseButtons.Left)
            Assert.Equal(New RectangleF(4 * (Poignee.X + 40) - 20, 4 * (Poignee.Y + 20) - 20, 200, 40), Titre.mBounds)
        End Using
    End Sub

    ''' <summary>
    ''' PROC CARTE's TITRE AJOUTER TEXTE run by the script language for the active map window: the title is added with
    ''' its text (a title made there had no text object: "Object reference not set", no title).
    ''' </summary>
    <Fact>
    Public Sub ProcCarteAjouteUnTitre()
        OuvreGrille()
        If Selrazo.Langage.m_FonctionsDivers.TextPRG Is Nothing Then Selrazo.Langage.m_FonctionsDivers.TextPRG = New Selrazo.Langage.ClasseLangage
        Dim Langage As Selrazo.Langage.ClasseLangage = Selrazo.Langage.m_FonctionsDivers.TextPRG
        Dim Active As Selrazo.Langage.ClasseLangage.GetActiveCarteControlEventHandler = Sub(ByRef C As CartesControl) C = CC
        Dim Journal As New List(Of String)
        AddHandler Langage.GetActiveCarteControl, Active
        AddHandler Langage.InfoLog, AddressOf Journal.Add
        Try
            Langage.Compile("Proc Carte; Titre Ajouter Texte = 'Grille de six' PositionX = 300 PositionY = 40; FinProc;")
        Finally
            RemoveHandler Langage.GetActiveCarteControl, Active
            RemoveHandler Langage.InfoLog, AddressOf Journal.Add
        End Try
        Assert.DoesNotContain(Journal, Function(L) L IsNot Nothing AndAlso L.StartsWith("ATTENTION"))
        Assert.Equal({"Grille de six"}, CC.mCarte.mTitre2.Select(Function(T) T.mT.MacroTexte))
    End Sub

    ''' <summary>
    ''' A projection given to the map (Coordonnées > Projections, Appliquer sans transformer: Albers Europe, 1044), the
    ''' scale bar shown, 5 divisions up to 200, the north arrow shown; the map saved as .mic and opened again: both are
    ''' shown, the scale bar with its divisions and length, the map in its projection, which the arrow is drawn in (both
    ''' were left hidden, the scale at its defaults, and the map took its zones' file's projection, none).
    ''' </summary>
    <Fact>
    Public Sub EchelleEtFlecheDuNordDUneMICRouverte()
        OuvreGrille()
        CC.mCarte.Projection = Declarations.Projections.ProjByID(1044).Clone
        CC.mCarte.mEchelle.IsAffiche = True
        CC.mCarte.mEchelle.nValues = 5
        CC.mCarte.mEchelle.VFinal = 200
        CC.mCarte.mFlecheNord.IsAffiche = True
        RouvreEnMIC()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal({True, True}, {CC.mCarte.mEchelle.IsAffiche, CC.mCarte.mFlecheNord.IsAffiche})
        Assert.Equal({5.0, 200.0}, {CC.mCarte.mEchelle.nValues, CC.mCarte.mEchelle.VFinal})
        Assert.Equal(1044, CC.mCarte.Projection.ProjID)
    End Sub

    ''' <summary>
    ''' Couches > Flux > Ajouter des flux on V1 P2 to P5 (vertical), V2 P1 to P3 (horizontal), V3 P4 to P2 (diagonal),
    ''' their ends the map's zones: each is drawn on its way (only the diagonal one was: the others' bounds have no
    ''' width or no height, and met no tile of the map).
    ''' </summary>
    <Fact>
    Public Sub FluxVerticauxEtHorizontauxDessines()
        OuvreGrille()
        Dim Vars As New Selrazo.Parseur.MyVariables
        Vars.Add("ID", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Vars.Add("VOL", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Vars.Add("ORI", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Vars.Add("DEST", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Dim Table As New Selrazo.Data.MyTable With {.NouveauFichier = Path.Combine(Dossier, "flux.selrazo")}
        Table.InitTab(Vars)
        For Each Ligne As String() In {({"V1", "30", "P2", "P5"}), ({"V2", "20", "P1", "P3"}), ({"V3", "10", "P4", "P2"})}
            Vars.SetValues(Ligne)
            Table.RempliTab(Vars, False)
        Next
        Table.RempliFin()
        Table.CloseTable()
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Reponses(GetType(Formes.Variables.MMTChoixFlux)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of Control)(F, "Base").Text = "ESSAI.flux"
                Clique(F, "Suivant")
                Dim Liste = CynorelFenetresTests.Controle(Of Selrazo.Windows.Forms.ListView)(F, "ListVar")
                For Each Choix As String() In {({"ID", "AddID"}), ({"ORI", "AddIDOri"}), ({"DEST", "AddIDDest"}), ({"VOL", "AddValeur"})}
                    For Each L As ListViewItem In Liste.Items
                        L.Selected = L.Text = Choix(0)
                    Next
                    Clique(F, Choix(1))
                Next
                Clique(F, "Fin")
            End Sub
        CarteCouchesTests.Clic(MenuCouches, 4, 0)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(3, CType(CC.mCarte.mListeCouches("flux"), Couches.MyFlux).Count)
        ' A point on the way of V1, V2, V3 in turn, inside a zone, away from its borders.
        Dim Apres As Bitmap = CC.mCarte.GetBitmap(False)
        For Each P As Double() In {({3.5, 47.25}), ({3.25, 47.5}), ({2.75, 46.75})}
            Dim Ecran As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(P(0), P(1)))
            Assert.True(Avant.GetPixel(CInt(Ecran.X), CInt(Ecran.Y)) <> Apres.GetPixel(CInt(Ecran.X), CInt(Ecran.Y)), P(0) & " " & P(1))
        Next
    End Sub

End Class
