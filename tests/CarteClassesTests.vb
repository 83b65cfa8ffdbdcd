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
''' Classes and the zone and network merges in a map window: equal-step classes applied, the classes of a flow
''' layer, the merge dialogs, their drawing and the map file after their Appliquer. CartesControl is hosted as 016's map window
''' hosts it, on tests/data turned into MSH by the program's converter in a new data folder, in the fr-FR culture,
''' on a new install (the evaluation). The job's dialogs are answered by the test (Reponses); any other modal
''' window is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteClassesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem10-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The map window's menus, filled as 016's Cartes.CreeMenu fills them.</summary>
    Private ReadOnly MenuCouches, Analyses As New ToolStripMenuItem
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
        ' The licence checked as the program's start checks it, on a new install: the evaluation (its warning closed).
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Cynorel", False)
        Déclarations.AccesCynorel = CType(System.ComponentModel.LicenseManager.Validate(GetType(Cynorel.ONE_INSTANCE_APP.MyStart), Nothing), MyLicenceProvider.MyLicence).AccesCynorel
        Messages.Clear()

        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.AddRange({MenuCouches, Analyses})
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
                                  ' A window the answer leaves open is closed at a later tick.
                                  Repondus.Remove(F)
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
    ''' Analyses > Discrétisation > Choix des variables (SURFACE, 10000 to 10800 by 100 in the nine zones), then
    ''' Discrétisation: Pas des intervalles 300, Pas constant, the bounds saved under a name and applied: three
    ''' classes of three zones, the last one up to the maximum.
    ''' </summary>
    <Fact>
    Public Sub ClassesAPasConstantAppliquees()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Analyses.ShowDropDown()
        Dim Discretisation = CType(Analyses.DropDownItems(0), ToolStripMenuItem)
        Discretisation.ShowDropDown()
        Reponses(GetType(Formes.Discretisation.MMTChangeValeur)) =
            Sub(Choix)
                CarteDonneesTests.Coche(Choix, "SURFACE")
                Choix.Close()
            End Sub
        Discretisation.DropDownItems(1).PerformClick()
        Reponses(GetType(Formes.Discretisation.NbClasses)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of Control)(F, "Pas").Text = "300"
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button4").PerformClick()
                CynorelFenetresTests.Controle(Of Control)(F, "NomFic").Text = "PAS300"
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button6").PerformClick()
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Discretisation.ShowDropDown()
        Discretisation.DropDownItems(0).PerformClick()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Classes = CC.mCarte.Intervals
        Assert.Equal({3, 3, 3}, Enumerable.Range(0, Classes.Count).Select(Function(k) Classes(k).Stat.N))
        Assert.Equal(10800.0, Classes(2).Stat.Max)
    End Sub

    ''' <summary>
    ''' Couches > Flux > Ajouter des flux on four flows between the towns, VOLUME 120, 300, 75, 500 (the minimum not in
    ''' the first row), in classes; then the layer's properties applied, which build its classes again: they start at
    ''' the minimum, and each flow lies in one of them.
    ''' </summary>
    <Fact>
    Public Sub FluxClassesDepuisLeMinimum()
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("villes")})
        CType(CC.mCarte.mListeCouches("villes"), Couches.MyVilles).ActiverCouche()
        CarteCouchesTests.TableDeFlux(Dossier, "120", "300", "75", "500")
        Reponses(GetType(Formes.Variables.MMTChoixFlux)) = CarteCouchesTests.ChoixFlux()
        CarteCouchesTests.Clic(MenuCouches, 4, 0)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Couche = CType(CC.mCarte.mListeCouches("flux"), Couches.MyFlux)
        Reponses(GetType(Formes.Dessin.Flux.DessinFluxProprietes)) = Sub(F) CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
        Assert.True(Couche.SetProprietes())
        Dim Classes = Couche.Intervals
        Assert.Equal(75.0, Classes(0).Stat.VraiMin)
        For Each V As Double In {120, 300, 75, 500}
            Assert.Equal(1, Enumerable.Range(0, Classes.Count).Count(Function(k) Classes(k).Stat.VraiMin <= V And V < Classes(k).Stat.VraiMax))
        Next
    End Sub

    ''' <summary>
    ''' The zones-to-regroup dialog on the map: a zone added twice to the group, then taken out of it: it is no longer
    ''' in the group (one of its two tags stayed).
    ''' </summary>
    <Fact>
    Public Sub ZoneAjouteeDeuxFoisPuisRetireeQuitteLeGroupe()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Using F As New Formes.Duplication.ZonesARegrouper
            GetType(Formes.Duplication.ZonesARegrouper).GetMethod("SetCarteControl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(F, {CC})
            F.Show()
            Dim Bouton = Function(Nom As String) CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, Nom)
            Bouton("Button5").PerformClick()
            Bouton("Button5").PerformClick()
            Assert.True(CC.mCarte.GRExiste("TEMPORAIRE"))
            Bouton("Button1").PerformClick()
            Assert.False(CC.mCarte.GRExiste("TEMPORAIRE"))
        End Using
    End Sub

    ''' <summary>
    ''' The merge dialog on Z1 (Retoucher > Regrouper) of the zones in degrees: Z1 filled in the selection's green, its
    ''' neighbour Z2 in blue, a disc on the vertex the four zones share; Appliquer, confirmed: the map drawn again at once,
    ''' fitted to its frame.
    ''' </summary>
    <Fact>
    Public Sub FusionDeZonesDessineEtRedessineLaCarte()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Vert, Bleu, Sommet, Arete As Color
        Reponses(GetType(Formes.Transformations.MyFusionZones)) =
            Sub(F)
                Dim D = CType(F, Formes.Transformations.MyFusionZones)
                ' The drawing the dialog shows (its picture paints this image), read once the redraw the dialog starts on a
                ' thread of its own as it opens has ended.
                Dim Champ = Function(Nom As String) GetType(Formes.Transformations.MyFusionZones).GetField(Nom, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(F)
                Do
                    FenetresDuProgramme.Attendre(100)
                Loop While CBool(Champ("LockBMP"))
                Dim B = CType(Champ("mBmp"), Bitmap)
                Dim Pixel = Function(Lon As Double, Lat As Double)
                                Dim Pt As PointF = D.GetPTPBoxFromReelCoordonnees(New MyTriPoint(Lon, Lat))
                                Return B.GetPixel(CInt(Pt.X), CInt(Pt.Y))
                            End Function
                Vert = Pixel(2.2, 47.8)
                Bleu = Pixel(3.8, 47.2)
                Sommet = Pixel(3, 47)
                Arete = Pixel(3, 47.25)
                ' Appliquer, and "enregistrer la modification dans le fond de carte ?": OK.
                Reponses(GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")) = Sub(M) M.DialogResult = DialogResult.OK
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        CarteGeorefTests.Retoucher(CC, 3)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(Vert.G > Vert.R + 50 And Vert.G > Vert.B + 50, Vert.ToString)
        Assert.True(Bleu.B > Bleu.R + 50 And Bleu.B > Bleu.G + 50, Bleu.ToString)
        Assert.NotEqual(Arete, Sommet)
        ' The outline between Z1 and Z4 drawn again, along its length.
        Dim Apres As Bitmap = CC.mCarte.GetBitmap(False)
        For Lon As Double = 2.1 To 2.9 Step 0.1
            Dim Bord As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(Lon, 47))
            Assert.True(Enumerable.Range(-1, 3).Any(Function(d) Apres.GetPixel(CInt(Bord.X), CInt(Bord.Y) + d).R < 200), Bord.ToString)
        Next
    End Sub

    ''' <summary>
    ''' The network merge dialog (Sélection > Regrouper) on R1, a network closed on its first point, beside R2 and away
    ''' from R3, closed too; Appliquer, confirmed: the three networks are written back to their file closed.
    ''' </summary>
    <Fact>
    Public Sub FusionDeReseauxLesGardeFermes()
        File.WriteAllLines(Path.Combine(Dossier, "anneaux.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104",
                           "Columns 1", "  NOM Char(4)", "Data", "Pline 5", "2 46", "3 46", "3 47", "2 47", "2 46",
                           "Pline 5", "3 46", "4 46", "4 47", "3 47", "3 46", "Pline 5", "4 45", "5 45", "5 46", "4 46", "4 45"})
        File.WriteAllLines(Path.Combine(Dossier, "anneaux.mid"), {"""R1""", """R2""", """R3"""})
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("anneaux")})
        CC.mCarte.Reseaux("anneaux").ActiverCouche()
        Reponses(GetType(Formes.Transformations.MyFusionReseaux)) =
            Sub(F)
                Reponses(GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")) = Sub(M) M.DialogResult = DialogResult.OK
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        RegrouperLeReseau()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Octets As Byte() = File.ReadAllBytes(Path.Combine(Dossier, "anneaux.msh"))
        Dim Msx As Byte() = File.ReadAllBytes(Path.Combine(Dossier, "anneaux.msx"))
        For k As Integer = 0 To 2
            ' A record, at the offset the .msx gives: type, 32 flags, parts, points (at 40), one start a part, then
            ' X and Y of each point (from 48).
            Dim Debut As Integer = BitConverter.ToInt32(Msx, 8 * k + 4)
            Assert.Equal(5, BitConverter.ToInt32(Octets, Debut + 40))
            Assert.Equal(BitConverter.ToDouble(Octets, Debut + 48), BitConverter.ToDouble(Octets, Debut + 48 + 64))
            Assert.Equal(BitConverter.ToDouble(Octets, Debut + 56), BitConverter.ToDouble(Octets, Debut + 56 + 64))
        Next
    End Sub

    ''' <summary>
    ''' The merge dialog on Z1, a zone of two squares (the second one north of the first), beside Z2: the first square
    ''' deleted (Supprimer, confirmed), then Appliquer, confirmed: Z1 is written back to the map file as the second
    ''' square alone.
    ''' </summary>
    <Fact>
    Public Sub FusionDeZonesSansLaPartieSupprimee()
        File.WriteAllLines(Path.Combine(Dossier, "iles.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104",
                           "Columns 1", "  NOM Char(4)", "Data", "Region 2", "5", "2 46", "3 46", "3 47", "2 47", "2 46",
                           "5", "2 47", "3 47", "3 48", "2 48", "2 47", "Region 1", "5", "3 46", "4 46", "4 47", "3 47", "3 46"})
        File.WriteAllLines(Path.Combine(Dossier, "iles.mid"), {"""Z1""", """Z2"""})
        MyMenuManager.MenuOuvreMSH(MSH("iles"))
        Dim Boite As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")
        Reponses(GetType(Formes.Transformations.MyFusionZones)) =
            Sub(F)
                Reponses(Boite) = Sub(M) M.DialogResult = DialogResult.OK
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
                Reponses(Boite) = Sub(M) M.DialogResult = DialogResult.OK
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        CarteGeorefTests.Retoucher(CC, 3)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' Z1's record, at the offset the .msx gives: type, 32 flags, parts (at 36), points, one start a part, then X
        ' and Y of each point.
        Dim Octets As Byte() = File.ReadAllBytes(Path.Combine(Dossier, "iles.msh"))
        Dim Debut As Integer = BitConverter.ToInt32(File.ReadAllBytes(Path.Combine(Dossier, "iles.msx")), 4)
        Assert.Equal(1, BitConverter.ToInt32(Octets, Debut + 36))
        Assert.Equal(47.0, BitConverter.ToDouble(Octets, Debut + 48 + 8))
    End Sub

    ''' <summary>Sélection > Regrouper les zones sélectionnées (the context menu's last entry) on the active layer's first network.</summary>
    Private Sub RegrouperLeReseau()
        Dim Ligne As New Selrazo.Data.Database.Index.MyRowIDArray
        Ligne.Add(1)
        CC.SelectLignes(Ligne)
        CC.ContexteMenuSELECTION()
        Dim Contexte As ContextMenuStrip = CC.Picture.ContextMenuStrip
        Contexte.Show(CC.Picture, New Point(50, 50))
        Contexte.Items(Contexte.Items.Count - 1).PerformClick()
        Contexte.Close()
    End Sub

    ''' <summary>
    ''' The network merge dialog on R1, of a closed part and a line, beside R2: the line deleted (its entry in Zone,
    ''' Supprimer, confirmed), then Appliquer, confirmed: R1 is written back to the map file as its closed part alone.
    ''' </summary>
    <Fact>
    Public Sub FusionDeReseauxSansLaPartieSupprimee()
        File.WriteAllLines(Path.Combine(Dossier, "lignes.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104",
                           "Columns 1", "  NOM Char(4)", "Data", "Pline 5", "2 46", "3 46", "3 47", "2 47", "2 46",
                           "Pline 2", "3 46", "4 47"})
        File.WriteAllLines(Path.Combine(Dossier, "lignes.mid"), {"""R1""", """R2"""})
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("lignes")})
        CC.mCarte.Reseaux("lignes").ActiverCouche()
        ' R1's line, its second part.
        CC.mCarte.Reseaux("lignes")(0).mPts.Add(New Base.MyPoint With {.mOp = New MyTriPointArray From {New MyTriPoint(2, 47), New MyTriPoint(3, 48)}})
        Dim Boite As Type = GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")
        Reponses(GetType(Formes.Transformations.MyFusionReseaux)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of ComboBox)(F, "Zone").SelectedIndex = 1
                Reponses(Boite) = Sub(M) M.DialogResult = DialogResult.OK
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
                Reponses(Boite) = Sub(M) M.DialogResult = DialogResult.OK
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        RegrouperLeReseau()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' R1's record, at the offset the .msx gives: type, 32 flags, parts (at 36), points (at 40).
        Dim Octets As Byte() = File.ReadAllBytes(Path.Combine(Dossier, "lignes.msh"))
        Dim Debut As Integer = BitConverter.ToInt32(File.ReadAllBytes(Path.Combine(Dossier, "lignes.msx")), 4)
        Assert.Equal(1, BitConverter.ToInt32(Octets, Debut + 36))
        Assert.Equal(5, BitConverter.ToInt32(Octets, Debut + 40))
    End Sub
End Class
