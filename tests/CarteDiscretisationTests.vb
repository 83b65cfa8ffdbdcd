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
''' The classes dialog (Analyses > Discrétisation > Discrétisation) on a page of value bounds past the tenth,
''' and a border set saved in its editor, then deleted. CartesControl is hosted as 016's map window hosts it, on
''' tests/data turned into MSH by the program's converter in a new data folder, in the fr-FR culture, on a new install
''' (the evaluation). The job's dialogs are answered by the test (Reponses); any other modal window is closed and its
''' text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteDiscretisationTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem37-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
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
                                  Repondus.Remove(F)
                              End Sub)
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    ''' <summary>
    ''' zones.mif turned into MSH and opened, SURFACE (10000 to 10800 by 100 in the nine zones) chosen in Analyses >
    ''' Discrétisation > Choix des variables; returns the Discrétisation item that opens the classes dialog.
    ''' </summary>
    Private Function ZonesParSurface() As ToolStripMenuItem
        Dim Fichier As String = Path.Combine(Dossier, "zones.msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, "zones.mif"), Fichier)
        MyMenuManager.MenuOuvreMSH(Fichier)
        Analyses.ShowDropDown()
        Dim Discretisation = CType(Analyses.DropDownItems(0), ToolStripMenuItem)
        Discretisation.ShowDropDown()
        Reponses(GetType(Formes.Discretisation.MMTChangeValeur)) =
            Sub(Choix)
                CarteDonneesTests.Coche(Choix, "SURFACE")
                Choix.Close()
            End Sub
        Discretisation.DropDownItems(1).PerformClick()
        Return CType(Discretisation.DropDownItems(0), ToolStripMenuItem)
    End Function

    Private Shared Function Bouton(ByVal F As Form, ByVal Nom As String) As System.Windows.Forms.Button
        Return CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, Nom)
    End Function

    ''' <summary>
    ''' Pas des intervalles 50 gives 17 classes of value bounds, 10000 to 10850; the next page (Dizaine 1) shows in its
    ''' first value field the eleventh bound, 10500, not the first page's 10000.
    ''' </summary>
    <Fact>
    Public Sub PageSuivanteMontreSesValeurs()
        Dim Classes = ZonesParSurface()
        Dim V0 As String = Nothing
        Reponses(GetType(Formes.Discretisation.NbClasses)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of Control)(F, "Pas").Text = "50"
                Bouton(F, "Button4").PerformClick()
                CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Dizaine").Value = 1
                V0 = CynorelFenetresTests.Controle(Of Control)(F, "V0").Text
                Bouton(F, "Button2").PerformClick()
            End Sub
        Classes.PerformClick()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("10500", V0)
    End Sub

    ''' <summary>
    ''' The border schemes editor (what CartesControl.SetSchema opens on a layer of borders): the shown set saved as
    ''' B37, then deleted (confirmed): the list and the name box no longer show B37 but the default set.
    ''' </summary>
    <Fact>
    Public Sub BorduresSupprimeesQuittentLaListe()
        Dim Liste, Nom As String
        Reponses(GetType(Formes.Discretisation.SchemaBords)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of Control)(F, "NomFic").Text = "B37"
                Bouton(F, "Button1").PerformClick()
                Reponses(GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")) = Sub(M) M.DialogResult = DialogResult.OK
                Bouton(F, "Button3").PerformClick()
                Liste = CynorelFenetresTests.Controle(Of Control)(F, "SchBords").Text
                Nom = CynorelFenetresTests.Controle(Of Control)(F, "NomFic").Text
                Bouton(F, "Button2").PerformClick()
            End Sub
        Using D As New Formes.Discretisation.SchemaBords(CC)
            D.ShowDialog()
        End Using

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.False(Selrazo.Utilities.Schemas.MySchemaBords.Instance.ContainsKey("B37"))
        Assert.Equal("Defaut", Liste, ignoreCase:=True)
        Assert.Equal("Defaut", Nom, ignoreCase:=True)
    End Sub
End Class
