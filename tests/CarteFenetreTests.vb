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
''' The map window's jobs through CartesControl hosted as 016's map window hosts it (CarteDonneesTests'
''' fixture): a map saved as .mic and opened again, a click selection on it, the statistics report and labels, the
''' line editor with the selection's data window open. Data: tests/data turned into MSH by the program's converter.
''' </summary>
<Collection("Config")>
Public Class CarteFenetreTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem4-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Sources As String
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>The map window's Analyses menu, filled as 016's Cartes.CreeMenu fills it.</summary>
    Private ReadOnly Analyses As New ToolStripMenuItem
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The main window's data grid and line editor, which 016 hands to each map window.</summary>
    Private ReadOnly DC As New Selrazo.Data.DonneeControl
    Private ReadOnly ED As New Selrazo.Data.Formes.MyLigneEditeurCtrl

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        ' The text styles of this data folder, as the program loads them once its folder is known.
        Selrazo.Utilities.MyInstanceFactory.Instance(Selrazo.Utilities.MyInstanceFactory.TypeXMLObject.Texte).Load()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.RepTemp = Déclarations.CONFIG.GENERAL.mLibs("TEMP")
        If Déclarations.TabFonctions.Count = 0 Then MyCONFIG.LoadFonctions()
        Selrazo.Data.Declarations.DataBases = New Selrazo.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        Sources = Déclarations.CONFIG.GENERAL.mLibs("SOURCES")
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Sources, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()

        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.Add(Analyses)
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        Dim PanelEditeur As New Selrazo.Windows.Forms.MyDockFormPanelNew
        PanelEditeur.AddControl(ED)
        CC.AddEditeurLigneControl(PanelEditeur, ED)
        Dim PanelCalque As New Selrazo.Windows.Forms.MyDockFormPanelNew
        Dim Calques As New Formes.Calques.CalqueControl
        PanelCalque.Panel1.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        CC.AddProjectionZoomControl(New Formes.Transformations.Geo.ProjectionsControl, New Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        ' The map's table shown in the data grid, as 016's map window shows it.
        AddHandler CC.AfficheDonnees, Sub(Sender, Chemin) DC.OuvreDonnees(Chemin)
        AddHandler CC.Compile, Sub(Code, Silencieux, Force) Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile(Code, Silencieux, Force)
        MyMenuManager.SetMenuAnalyses(Analyses, CC)
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        Fenetre.Close()
        Fenetre.Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>Answers a modal window: the test's answer for its type, else closes it and keeps its text.</summary>
    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If F.InvokeRequired OrElse Not F.Modal OrElse Not F.Visible OrElse Repondus.Contains(F) Then Continue For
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

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Sources, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Sources, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>
    ''' The map saved as .mic (what ExportImage.Exporter runs for it), then opened by Fichier > Ouvrir > Carte in a map
    ''' window that holds no map yet (a new window whose base-map dialog was closed).
    ''' </summary>
    Private Sub RouvreEnMIC()
        Dim Fichier As String = Path.Combine(Sources, "carte.mic")
        CC.mCarte.SavePathSELRAZO(False)
        CC.mCarte.SaveXML(Fichier)
        CC.mCarte = Nothing
        MyMenuManager.MenuOuvreCARTE(Fichier)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    Private Shared Function Ctrl(Of T As Control)(ByVal F As Control, ByVal Nom As String) As T
        Return CType(F.Controls.Find(Nom, True)(0), T)
    End Function

    ''' <summary>The pixels of the map's picture that differ from Avant's in Zone.</summary>
    Private Function Ecart(ByVal Avant As Bitmap, ByVal Zone As Rectangle) As Integer
        Dim n As Integer = 0
        Using Apres As Bitmap = CC.mCarte.GetBitmap(False)
            For x As Integer = Math.Max(Zone.Left, 0) To Math.Min(Zone.Right, Avant.Width) - 1
                For y As Integer = Math.Max(Zone.Top, 0) To Math.Min(Zone.Bottom, Avant.Height) - 1
                    If Avant.GetPixel(x, y) <> Apres.GetPixel(x, y) Then n += 1
                Next
            Next
        End Using
        Return n
    End Function

    <Fact>
    Public Sub MICRouverteGardeLeRemplissageDesPointsEtLaLegende()
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("villes")})
        CType(CC.mCarte.Points.Item("VILLES"), Couches.MyCoucheFactory).Puce.mPuce.Back.Interieur.Col1 = Color.Blue
        CC.mCarte.mListeCouches.Legende.Titre.mTexte.MacroTexte = "POINTS"
        ' Classes on SURFACE (Valeurs), their chart legend set to 7 classes.
        CC.SetValeurVar("SURFACE")
        CC.mCarte.Intervals.mGraphLegend.mGraphParams.NbClasses = 7
        RouvreEnMIC()
        Assert.Equal(7, CC.mCarte.Intervals.mGraphLegend.mGraphParams.NbClasses)
        Assert.Equal(Color.Blue.ToArgb, CType(CC.mCarte.Points.Item("VILLES"), Couches.MyCoucheFactory).Puce.mPuce.Back.Interieur.Col1.ToArgb)
        Assert.Equal("POINTS", CC.mCarte.mListeCouches.Legende.Titre.mTexte.MacroTexte)
    End Sub

    <Fact>
    Public Sub ClicSurUneZoneDUneMICRouverteLaSelectionne()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        RouvreEnMIC()
        ' Outils > Sélection > au clic, then a click on the centre zone.
        CC.PassageModeSelection()
        Dim Ecran As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New Selrazo.Parseur.GeoProjections.MyTriPoint(3.5, 46.5))
        GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(CC.Picture, New Object() {New MouseEventArgs(MouseButtons.Left, 1, CInt(Ecran.X), CInt(Ecran.Y), 0)})
        Assert.Equal(1, CC.mCarte.SelectedIDs.Count)
    End Sub

    <Fact>
    Public Sub RapportStatistiqueEtEtiquettesSontDessines()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        ' The data grid's Rapport statistique... on SURFACE, which 016 hands to the map.
        CC.CreerRapportStatistique(CC.mCarte.TableSELRAZO.VariablesAttributs.Variable("SURFACE"))
        Dim Rapport As Couches.Rapports.MyRapportStatistique = CC.mCarte.RapportStatistiques(0)
        Assert.True(Ecart(Avant, Rapport.GetBounds) > 200)
        ' Analyses > Étiquettes, Ajouter: NOM picked, OK; then Appliquer.
        Reponses(GetType(Formes.Dessin.Etiquettes.DessinEtiquettesProprietes)) =
            Sub(F)
                Ctrl(Of ComboBox)(F, "ListVar").SelectedItem = "NOM"
                Ctrl(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        Reponses(GetType(Formes.Dessin.Etiquettes.DessinEtiquettesModify)) =
            Sub(F)
                Ctrl(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                Ctrl(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
            End Sub
        Analyses.ShowDropDown()
        Analyses.DropDownItems(3).PerformClick()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("&nom", CType(CC.mCarte.mEtiquettes("ETIQUETTES 1"), Couches.MyEtiquette).MacroTexte)
        ' The centre zone's name written at its centre.
        Dim Centre As Point = CType(CC.mCarte.Item(4), Base.MyCarte).GetPositionCarte
        Assert.True(Ecart(Avant, New Rectangle(Centre.X - 30, Centre.Y - 10, 60, 20)) > 50)
    End Sub

    <Fact>
    Public Sub LigneEnregistreeAvecLesDonneesDeLaSelectionOuvertes()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Table As String = CC.mCarte.TableSELRAZO.Fichier
        ' The centre zone selected, its data shown (Sélection > Données), then its row in the line editor.
        CC.mCarte.SelectedIDs.Add(4)
        CC.mCarte.VisualiserDonneesSelection()
        Try
            ED.Open(DC, 5)
            Dim Nom = Ctrl(Of Control)(ED, "Panel1").Controls.OfType(Of Selrazo.Data.Formes.MyVariableValeurCtrl).Single(Function(C) C.mVar.Nom = "NOM")
            Ctrl(Of Control)(Nom, "VValue").Text = "Milieu"
            ' Enregistrer la ligne.
            Ctrl(Of System.Windows.Forms.Button)(ED, "Button4").PerformClick()
        Finally
            Formes.Tools.ToolWindowFactory.DToolsDonnees.Close()
        End Try
        Dim T As New Selrazo.Data.MyTable With {.Fichier = Table}
        Assert.Equal(9, T.N)
        Assert.Equal({"Z5", "Milieu"}, T.RecupLigneTexte(5).Take(2))
        T.CloseTable()
    End Sub

End Class

''' <summary>
''' Fichier > Nouvelle carte of the map window, in the program started as Champs.Main starts it (CynorelFenetresTests'
''' start, whose map window is the active one).
''' </summary>
<Collection("Cynorel")>
Public Class CarteProgrammeTests

    <Fact>
    Public Sub NouvelleCarteDuMenuFichierOuvreUneFenetreDeCarte()
        Using Programme As New CynorelFenetresTests
            Programme.Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
                Sub(F)
                    CynorelFenetresTests.Controle(Of Control)(F, "Nom").Text = "zones.msh"
                    CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                End Sub
            Programme.Clic(Déclarations.NEWLANG.GetItemByNumber("Carte.1").ToString, 0)
            Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
            Assert.Equal(2, Cynorel.Champs.CC.Count)
            Assert.Equal(9, CynorelFenetresTests.Controle(Of CartesControl)(Cynorel.Champs.CC(1), "CartesControl1").mCarte.Count)
        End Using
    End Sub

End Class
