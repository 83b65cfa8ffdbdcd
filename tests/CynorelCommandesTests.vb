Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Microsoft.Win32
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Xunit

''' <summary>
''' The main window as Main makes it (MyStart.Suite, then shown), on a data folder recorded in the
''' registry as the installers record it. Each test gives it a command as the user gives it: files
''' named on the command line, the Aide menu, the options dialog. Its modal dialogs are answered from
''' a timer, as the user would answer them.
''' </summary>
<Collection("Cynorel")>
Public Class CynorelCommandesTests
    Implements IDisposable

    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Donnees As String = Path.Combine(Path.GetTempPath(), "cynorel-commandes-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly CultureUI As CultureInfo = Thread.CurrentThread.CurrentUICulture
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Maman As Cynorel.MyParent

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Donnees)
        Using K As RegistryKey = Registry.CurrentUser.CreateSubKey(MyLicenceProvider.MyLicence.GetCheminCleLicence())
            K.SetValue("DataPath", Donnees)
        End Using
        Déclarations.CONFIG = New MyCONFIG()
        ' A new language, whose events only this start handles.
        Selrazo.Langage.m_FonctionsDivers.TextPRG = New Selrazo.Langage.ClasseLangage
        Dim Demarrage As New Cynorel.ONE_INSTANCE_APP.MyStart
        Demarrage.Suite()
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        Maman = Cynorel.Champs.Maman
        Maman.Show()
        ' The databases' end of loading looks for the main window each second, then fills the explorer:
        ' done before the test, so that it never meets the next test's window.
        Attendre(2500)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Maman.Close()
        ' A chart window only hides itself when asked to close, which keeps the main window open.
        Maman.Dispose()
        Attendre(500)
        OublieLesMenus()
        ' As in a new process: the databases' end of loading waits for the next main window; no chart window.
        Cynorel.Champs.Maman = Nothing
        Cynorel.Champs.Graph = Nothing
        Gardien.Stop()
        Thread.CurrentThread.CurrentCulture = Culture
        Thread.CurrentThread.CurrentUICulture = CultureUI
        Cle.Dispose()
        Try
            Directory.Delete(Donnees, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            ' The waiting screen of a run belongs to its own thread, which closes it.
            If Not F.Modal OrElse Not F.Visible OrElse F.InvokeRequired OrElse F.Tag Is Me Then Continue For
            F.Tag = Me
            Dim T = F.Controls.Find("Texte", True)
            Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                F.BeginInvoke(Sub() R(F))
            Else
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function Champ(Of T As Control)(ByVal F As Control, ByVal Nom As String) As T
        Return CType(F.Controls.Find(Nom, True)(0), T)
    End Function

    ''' <summary>The arguments as the command line hands them to the main window.</summary>
    Private Sub LigneDeCommande(ByVal ParamArray Arguments() As String)
        Dim Liste As ArrayList = CType(GetType(Cynorel.MyParent).GetField("ArrayCommandLineExterne", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Maman), ArrayList)
        Liste.Clear()
        Liste.AddRange(Arguments)
        GetType(Cynorel.MyParent).GetMethod("TraiteLigneDeCommande", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Maman, Nothing)
        Application.DoEvents()
    End Sub

    ''' <summary>A table of two rows written by a script: the .mat file that does it, run or not.</summary>
    Private Function Script() As String
        Dim Fichier As String = Path.Combine(Donnees, "carres.mat")
        File.WriteAllText(Fichier, "Tab Work.Carres ;" & vbCrLf & " X = 3 ; Y = X * X ; Stock ;" & vbCrLf & " X = 4 ; Y = X * X ; Stock ;" & vbCrLf & "FinTab ;" & vbCrLf)
        Return Fichier
    End Function

    ''' <summary>The Aide menu of the menu bar, which every child window builds.</summary>
    Private Function MenuAide() As ToolStripMenuItem
        Return Maman.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).Last
    End Function

    ''' <summary>An entry of the Aide menu, clicked in the opened menu.</summary>
    Private Sub Aide(ByVal Position As Integer)
        MenuAide().ShowDropDown()
        MenuAide().DropDownItems(Position).PerformClick()
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub ScriptAndTableNamedOnTheCommandLineOpenAndTheScriptRunsWith1()
        Dim Carres As String = Path.Combine(Donnees, "WORK", "Carres.selrazo")
        LigneDeCommande(Script())
        Assert.Equal(1, Cynorel.Champs.PGM.Count)
        Assert.False(File.Exists(Carres))

        LigneDeCommande(Script(), "1")
        Assert.Equal(2, Cynorel.Champs.PGM.Count)
        Assert.True(File.Exists(Carres))
        ' The run leaves the main window usable.
        Assert.True(Maman.Enabled)

        LigneDeCommande(Carres)
        Assert.Equal(1, Cynorel.Champs.DonC.Count)
        Dim Tableau As Selrazo.Data.DonneeControl = Champ(Of Selrazo.Data.DonneeControl)(Cynorel.Champs.DonC(0), "DC")
        Assert.Equal(Carres, Tableau.Fichier())
        Assert.Equal(2, Tableau.Table.N)
        ' The grid draws its rows: the picture it paints holds the text of Y on row 2 (16,00).
        Application.DoEvents()
        Dim Image As Bitmap = CType(GetType(Selrazo.Data.DonneeControl).GetField("mBMP", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Tableau), Bitmap)
        Dim Cellule As Selrazo.Data.Cellule = Tableau.mTabs.mCols("Y").cells.Cast(Of Selrazo.Data.Cellule).Single(Function(C) C.NumLigne = 2)
        Assert.Equal("16,00", Cellule.TextF)
        Dim Encre As Integer = 0
        For x As Integer = Cellule.Rect.Left + 2 To Cellule.Rect.Right - 3
            For y As Integer = Cellule.Rect.Top + 2 To Cellule.Rect.Bottom - 3
                If Image.GetPixel(x, y).GetBrightness < 0.3 Then Encre += 1
            Next
        Next
        Assert.True(Encre > 10, "row 2 of the grid is blank")
    End Sub

    <Fact>
    Public Sub ExportAssistantOfTheFichierMenuWritesTheFileWhoseNameIsTyped()
        LigneDeCommande(Script(), "1")
        LigneDeCommande(Path.Combine(Donnees, "WORK", "Carres.selrazo"))
        Reponses(GetType(Selrazo.Data.AssistEXPORTER)) = Sub(F)
                                                             Champ(Of System.Windows.Forms.Button)(F, "Suivant").PerformClick()
                                                             Champ(Of Control)(F, "Base").Text = "WORK.carres.csv"
                                                             Champ(Of System.Windows.Forms.Button)(F, "Fin").PerformClick()
                                                         End Sub
        ' Fichier > Exporter of the data window, in the main window's menu bar.
        Dim Fichier As ToolStripMenuItem = Maman.MainMenuStrip.Items.OfType(Of ToolStripMenuItem).First
        Fichier.ShowDropDown()
        Fichier.DropDownItems(4).PerformClick()
        Application.DoEvents()
        Assert.Contains(Messages, Function(m) m.StartsWith("AssistEXPORTER:"))
        Assert.Equal({"X,Y", "3,9", "4,16"}, File.ReadAllLines(Path.Combine(Donnees, "WORK", "carres.csv")).Select(Function(L) L.Replace(" ", "")).ToArray)
    End Sub

    ''' <summary>The bars of the chart shown in the chart window.</summary>
    Private Shared Function Barres() As SELRAZO.Graph.MyBarre
        Return CType(Champ(Of SELRAZO.Graph.GraphControl)(Cynorel.Champs.Graph, "GR").Graph.mItems.GetGraphItem(SELRAZO.Graph.IGraphItem.TypeItem.Barre, 0), SELRAZO.Graph.MyBarre)
    End Function

    <Fact>
    Public Sub ChartOfAScriptRunWith1OpensTheChartWindowAndItsMmgOpensInIt()
        Dim Fichier As String = Path.Combine(Donnees, "graphique.mat")
        File.WriteAllText(Fichier, "Tab Work.P ; A = 1 ; B = 2 ; C = 3 ; Stock ; A = 2 ; B = 1 ; C = 5 ; Stock ; FinTab ;" & vbCrLf &
                          "Proc Graph ; Graph New ; Series Type=Barre Table=Work.P Vars=A,B VarX=C ; SaveAs Fichier=WORK.ventes MMG ; FinProc ;" & vbCrLf)
        Assert.Null(Cynorel.Champs.Graph)
        LigneDeCommande(Fichier, "1")
        Assert.NotNull(Cynorel.Champs.Graph)
        Assert.Equal(2, Barres().mSeries.mSeries.Count)

        ' The saved chart reads its series again from the table.
        LigneDeCommande(Path.Combine(Donnees, "WORK", "ventes.mmg"))
        Assert.Equal(2, Champ(Of SELRAZO.Graph.GraphControl)(Cynorel.Champs.Graph, "GR").GraphCollec.Count)
        Assert.Equal(2, Barres().mSeries.mSeries.Count)
        Assert.Equal("2,1", Barres().mSeries.mSeries.Item("B").GetListeValues)
    End Sub

    <Fact>
    Public Sub MapSavedAsMicOpensInANewMapWindow()
        Dim Sources As String = Déclarations.CONFIG.GENERAL.mLibs("SOURCES")
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Sources, Path.GetFileName(F)), True)
        Next
        Dim Conversion As New Selrazo.Carte.Formats.Externes.MyMIFtoMSH(Path.Combine(Sources, "zones.mif"), Path.Combine(Sources, "zones.msh"))
        LigneDeCommande(Path.Combine(Sources, "zones.msh"))
        Dim Carte As Selrazo.Carte.CartesControl = Champ(Of Selrazo.Carte.CartesControl)(Cynorel.Champs.CC(Cynorel.Champs.CC.Count - 1), "CartesControl1")
        ' What ExportImage.Exporter runs for a .mic behind its licence gate (a new install here is not Complet).
        Carte.mCarte.SavePathSELRAZO(False)
        Carte.mCarte.SaveXML(Path.Combine(Sources, "zones.mic"))
        Dim Fenetres As Integer = Cynorel.Champs.CC.Count

        LigneDeCommande(Path.Combine(Sources, "zones.mic"))
        Assert.Equal(Fenetres + 1, Cynorel.Champs.CC.Count)
        Assert.Equal(9, Champ(Of Selrazo.Carte.CartesControl)(Cynorel.Champs.CC(Cynorel.Champs.CC.Count - 1), "CartesControl1").mCarte.Count)
    End Sub

    <Fact>
    Public Sub ProjectSavedAsMipOpensInANewProjectWindowAndRunsWith1()
        Dim Mip As String = Path.Combine(Donnees, "projet.mip")
        Dim Carres As String = Path.Combine(Donnees, "WORK", "Carres.selrazo")
        ' A Code tool on a new project's canvas, its script typed in its editor.
        Maman.NouvelleFENETREProjet()
        Dim Canevas = Champ(Of Selrazo.Projet.Formes.Controls.MyOrganControl)(Cynorel.Champs.ProjetC(0), "MyOrganControl1")
        Canevas.AddOutil(Selrazo.Projet.TypeOutil.Code)
        Reponses(GetType(Selrazo.Projet.Formes.Code)) = Sub(F)
                                                           CType(F, Selrazo.Projet.Formes.Code).Editeur.Text1.Text = File.ReadAllText(Script())
                                                           F.DialogResult = DialogResult.OK
                                                       End Sub
        Canevas.mSelOutil.SetProprietes()
        Canevas.EnregistrerSous(Mip)

        LigneDeCommande(Mip, "1")
        Assert.Equal(2, Cynorel.Champs.ProjetC.Count)
        Assert.Equal(1, Champ(Of Selrazo.Projet.Formes.Controls.MyOrganControl)(Cynorel.Champs.ProjetC(1), "MyOrganControl1").mOutils.Count)
        Assert.True(File.Exists(Carres))
    End Sub

    <Fact>
    Public Sub OptionsOkSavesWhatTheDialogShows()
        Reponses(GetType(Cynorel.FOptions)) = Sub(F)
                                                    Champ(Of Control)(F, "AutoFile").Text = Path.Combine(Donnees, "auto.mat")
                                                    Champ(Of Control)(F, "Serveur").Text = "serveur-sql"
                                                    Champ(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                                                End Sub
        Maman.OuvreOPTIONS()
        Dim Texte As String = File.ReadAllText(Path.Combine(Donnees, "Cynorel.Config.xml"))
        Assert.Contains(Path.Combine(Donnees, "auto.mat"), Texte)
        Assert.Contains("serveur-sql", Texte)
    End Sub

    <Fact>
    Public Sub UpdateCheckFindsTheServersNewerVersion()
        Dim Update As String = Path.Combine(Application.StartupPath, "Update")
        Dim Cree As Boolean = Not Directory.Exists(Update)
        Directory.CreateDirectory(Update)
        File.Copy(GetType(SolbeZo.MyMain).Assembly.Location, Path.Combine(Update, "SolbeZo.exe"), True)
        Try
            Using Serveur As New ServeurLocal
                ' The proxy setting of the options points the program's host names at the stand-in server.
                Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = CType(Net.WebRequest.DefaultWebProxy, Net.WebProxy).Address.ToString
                File.WriteAllText(Path.Combine(Serveur.Site, "version.txt"), "10.0.10" & vbCrLf)
                LigneDeCommande(Script())
                ' The answer Cancel leaves the update for later: the updater is not started.
                Aide(5)
                Assert.Contains("GET https://updates.example/fichiers/install/version.txt", Serveur.Requetes())
            End Using
            Assert.Contains(Messages, Function(m) m.StartsWith("MajDispo:") AndAlso m.Contains("La mise à jour 10.0.10 est disponible"))
        Finally
            If Cree Then Directory.Delete(Update, True) Else File.Delete(Path.Combine(Update, "SolbeZo.exe"))
        End Try
    End Sub

    <Fact>
    Public Sub EnglishChosenInTheAideMenuIsSavedInTheConfiguration()
        LigneDeCommande(Script())
        Aide(8)
        Assert.Contains("<Culture>en-US</Culture>", File.ReadAllText(Path.Combine(Donnees, "Cynorel.Config.xml")))
        ' The menus built from now on are in English.
        LigneDeCommande(Script())
        Assert.Equal("Help", MenuAide().Text)
    End Sub

    <Fact>
    Public Sub MissingHelpFileIsReportedAndAKeyTypedInTheLicenceFormLeavesTheEvaluation()
        LigneDeCommande(Script())
        Aide(0)
        Assert.Contains(Messages, Function(m) m.StartsWith("MyAvertissement:") AndAlso m.Contains(Déclarations.LANGMESSAGES.GetStringByNumber("Config.20")))

        Reponses(GetType(Cynorel.Formes.SaisieLicence)) = Sub(F)
                                                              Champ(Of Control)(F, "User").Text = "Jeanne"
                                                              Champ(Of Control)(F, "T1").Text = "ABCD1234EFGH5678IJKL9012"
                                                              Champ(Of System.Windows.Forms.Button)(F, "Button5").PerformClick()
                                                          End Sub
        Aide(4)
        Assert.Equal("ABCD1234EFGH5678IJKL9012", MyLicenceProvider.MyLicence.GetLicenceKey())
        ' The next start finds the key invalid: the program stays in its evaluation.
        Dim Demarrage As New Cynorel.ONE_INSTANCE_APP.MyStart
        Dim Licence = CType(System.ComponentModel.LicenseManager.Validate(GetType(Cynorel.ONE_INSTANCE_APP.MyStart), Demarrage), MyLicenceProvider.MyLicence)
        Assert.Equal(Déclarations.TypeAcces.Evaluation, Licence.AccesCynorel)
    End Sub

End Class
