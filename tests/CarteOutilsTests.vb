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
''' The map's tools and transformations (distance palette, north arrow, custom datum).
''' CartesControl is hosted as 016's map window hosts it, on tests/data turned into MSH by the program's converter in a
''' new data folder that is a library, in the fr-FR culture. A job's own dialogs are answered by the test (Reponses);
''' any other modal window is closed and its text kept in Messages, as is an exception raised in a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteOutilsTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem40-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    Private ReadOnly MenuCarte, MenuCouches As New ToolStripMenuItem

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
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAIS", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        AddHandler Application.ThreadException, AddressOf Erreur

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
            If F IsNot Fenetre Then F.Dispose()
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

    Private Shared Function Controle(Of T As Control)(ByVal F As Control, ByVal Nom As String) As T
        Return CynorelFenetresTests.Controle(Of T)(F, Nom)
    End Function

    Private Shared Sub Clique(ByVal F As Control, ByVal Nom As String)
        Controle(Of System.Windows.Forms.Button)(F, Nom).PerformClick()
        Application.DoEvents()
    End Sub

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>
    ''' Carte > Flèche du nord, only "Afficher le texte" switched, then OK: the map's arrow takes the new setting (it
    ''' kept the old one).
    ''' </summary>
    <Fact>
    Public Sub FlecheDuNordGardeLeTexteSeulChange()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CC.mCarte.Projection = CType(Declarations.Projections.ProjByID(1000).Clone, IProjection)
        Dim Texte As Boolean = Not CC.mCarte.mFlecheNord.IsText
        Reponses(GetType(Formes.Transformations.FlecheNord)) =
            Sub(F)
                Controle(Of CheckBox)(F, "IsText").Checked = Texte
                Clique(F, "Button1")
            End Sub
        MenuCarte.ShowDropDown()
        MenuCarte.DropDownItems(16).PerformClick()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Texte, CC.mCarte.mFlecheNord.IsText)
    End Sub

    ''' <summary>
    ''' The distance palette with three measured points, its undo pressed twice: two points give a total, one point
    ''' none (the total of the removed segments stayed).
    ''' </summary>
    <Fact>
    Public Sub DistanceSansTotalQuandUnPointReste()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Formes.Tools.ToolWindowFactory.AfficherToolsDistance(CC)
        Dim D = Formes.Tools.ToolWindowFactory.DToolsDistance
        Try
            Dim Pts As New MyTriPointArray
            For Each X As Double In {2.2, 2.5, 2.8}
                Pts.Add(New MyTriPoint(X, 47.2))
            Next
            CC.DistancePts = Pts
            Clique(D, "Button1")
            Assert.NotEqual("", Controle(Of Control)(D, "DCum").Text)
            Clique(D, "Button1")
            Assert.Equal("", Controle(Of Control)(D, "DCum").Text)
            Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Finally
            Formes.Tools.ToolWindowFactory.CloseEvent(Formes.Tools.ToolWindowEnum.Distance)
            D.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' The map's toolbar Carte shown beside Outils as floating bars, then all of them closed at once: every bar is
    ''' closed and none is left (the first bar's close broke the loop over the others).
    ''' </summary>
    <Fact>
    Public Sub BarresXMLToutesFermees()
        CC.AfficherBarreOutils("Carte")
        Dim Barres = Formes.Tools.ToolWindowFactory.DToolsXML.Values.ToList
        Assert.Equal(2, Barres.Count)
        Formes.Tools.ToolWindowFactory.CloseEvent(Formes.Tools.ToolWindowEnum.XML)
        Assert.True(Barres.All(Function(B) B.IsDisposed))
        Assert.Empty(Formes.Tools.ToolWindowFactory.DToolsXML)
    End Sub

    ''' <summary>
    ''' A custom datum named as an ellipsoid that no datum bears, added: it stands among the datums (it was refused as
    ''' an existing one).
    ''' </summary>
    <Fact>
    Public Sub DatumNommeCommeUnEllipsoide()
        Dim Nom As String = Enumerable.Range(0, Declarations.Ellipses.Count).Select(Function(I) Declarations.Ellipses.Item(I).Nom).First(Function(N) Not Declarations.Datums.CleExiste(N))
        Try
            Using D As New Formes.Transformations.Geo.Datum
                D.Show()
                Application.DoEvents()
                Controle(Of Control)(D, "ENom").Text = Nom
                For Each C As String In {"dx", "dy", "dz", "rx", "ry", "rz", "ScaleFactor"}
                    Controle(Of Control)(D, C).Text = "0,5"
                Next
                Controle(Of ComboBox)(D, "LEllipses").Text = Nom
                Clique(D, "Button1")
            End Using
            Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
            Assert.True(Declarations.Datums.CleExiste(Nom))
        Finally
            If Declarations.Datums.CleExiste(Nom) Then Declarations.Datums.Remove(Nom)
        End Try
    End Sub
End Class
