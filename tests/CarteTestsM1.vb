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
''' The map jobs J4-J6 through CartesControl, hosted as 016's map window hosts it: a shown window, the shared data
''' panel, data grid and line editor handed in by LoadControle, the menus filled by MyMenuManager. The data are
''' tests/data (MIF/MID turned into MSH by the program's converter), copied into a new data folder; the culture is
''' fr-FR. A warning or question box the job opens is answered (closed) and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteTestsM1
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "carte-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Sources As String
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>The map window's Analyses menu, filled as 016's Cartes.CreeMenu fills it.</summary>
    Private ReadOnly Analyses As New ToolStripMenuItem
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    ''' <summary>The answer to the next dialog of a given type (set by the test).</summary>
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Vues As New HashSet(Of Form)
    Private ReadOnly Repondus As New HashSet(Of Form)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        ' The session's TEMP library, as 012's InitialisationRepertoires makes it at the program's start.
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.RepTemp = Déclarations.CONFIG.GENERAL.mLibs("TEMP")
        If Déclarations.TabFonctions.Count = 0 Then MyCONFIG.LoadFonctions()
        ' The databases the program declares, as its start loads them.
        Selrazo.Data.Declarations.DataBases = New Selrazo.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        ' The data in a library (SOURCES), as the map asks for its tables' folders.
        Sources = Déclarations.CONFIG.GENERAL.mLibs("SOURCES")
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Sources, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()

        ' As 016's Cartes window: the control on a shown window, then LoadControle with the parent's panels.
        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.Add(Analyses)
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        Dim PanelEditeur As New Selrazo.Windows.Forms.MyDockFormPanelNew
        Dim ED As New Selrazo.Data.Formes.MyLigneEditeurCtrl
        PanelEditeur.AddControl(ED)
        CC.AddEditeurLigneControl(PanelEditeur, ED)
        Dim PanelCalque As New Selrazo.Windows.Forms.MyDockFormPanelNew
        Dim Calques As New Selrazo.Carte.Formes.Calques.CalqueControl
        PanelCalque.Panel1.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        CC.AddProjectionZoomControl(New Selrazo.Carte.Formes.Transformations.Geo.ProjectionsControl, New Selrazo.Carte.Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        ' The scripts the map writes run in the script language, as 016's map window hands them on.
        AddHandler CC.Compile, Sub(Code, Silencieux, Force) Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile(Code, Silencieux, Force)
        MyMenuManager.SetMenuFichier(New ToolStripMenuItem, CC)
        MyMenuManager.SetMenuValeur(New ToolStripMenuItem, CC)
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

    ''' <summary>Answers the modal window on top: the test's answer for its type, else closes it and keeps its text.</summary>
    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            ' A window is answered at the tick after it is seen: its Load has then finished.
            If Not F.Modal OrElse Not F.Visible OrElse Vues.Add(F) OrElse Not Repondus.Add(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                ' Answered from the window's own message loop, so that a box the answer opens gets its turn.
                F.BeginInvoke(Sub() R(F))
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    ''' <summary>A layer file of tests/data made by the program's MIF to MSH converter.</summary>
    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Sources, Nom & ".msh")
        Dim Conv As New Selrazo.Carte.Formats.Externes.MyMIFtoMSH(Path.Combine(Sources, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    <Fact>
    Public Sub OuvreUnFondDeCarteMSH()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.NotNull(CC.mCarte)
        Assert.Equal(9, CC.mCarte.Count)
    End Sub

    ''' <summary>A control of a dialog by its designer name.</summary>
    Private Shared Function Ctrl(Of T As Control)(ByVal F As Form, ByVal Nom As String) As T
        Return CType(F.Controls.Find(Nom, True)(0), T)
    End Function

    <Fact>
    Public Sub EnregistreLaCarteEnMICEtLaRouvre()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Fichier As String = Path.Combine(Sources, "zones.mic")
        ' What ExportImage.Exporter runs for a .mic behind its licence gate (a new install here is not Complet).
        CC.mCarte.SavePathSELRAZO(False)
        CC.mCarte.SaveXML(Fichier)
        Assert.True(File.Exists(Fichier))

        ' Fichier > Ouvrir > Carte on an open map: "save the current one?" answered No.
        Reponses(GetType(MyAvertissement)) = Sub(F) F.DialogResult = DialogResult.No
        MyMenuManager.MenuOuvreCARTE(Fichier)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(9, CC.mCarte.Count)
        Assert.Equal(Path.Combine(Sources, "zones.selrazo"), CC.mCarte.TableSELRAZO.Fichier)
    End Sub

    <Fact>
    Public Sub ExporteLaCarteEnPNG()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        ' Fichier > Enregistrer > Image: PNG in SOURCES, 450 pixels high (the size a new install may export).
        Reponses(GetType(Selrazo.Carte.Formes.Divers.ExportImage)) =
            Sub(F)
                Ctrl(Of ComboBox)(F, "FiltreItem").SelectedIndex = 4
                Ctrl(Of Control)(F, "Y").Text = "450"
                Ctrl(Of Control)(F, "Nom").Text = "carte"
                Ctrl(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        MyMenuManager.MenuEnregistreImage()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Using B As New Bitmap(Path.Combine(Sources, "carte.png"))
            Assert.Equal(450, B.Height)
            Assert.InRange(B.Width, 590, 600)
        End Using
    End Sub

    ''' <summary>
    ''' A click on the header of a grid's column (its picture box), as the user picks a column.
    ''' </summary>
    Private Shared Sub CliqueColonne(ByVal Grille As Selrazo.Data.DonneeControl, ByVal Nom As String)
        Dim Choisie As String = ""
        Dim Choix As Selrazo.Data.DonneeControl.SelectedColonneEventHandler = Sub(N) Choisie = N
        AddHandler Grille.SelectedColonne, Choix
        Dim Image As Control = Grille.Controls.Find("Pold", True)(0)
        Image.Refresh()
        Application.DoEvents()
        Dim Souris = GetType(Control).GetMethod("OnMouseDown", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        For y As Integer = 2 To 40 Step 6
            For x As Integer = 2 To Image.Width Step 6
                Souris.Invoke(Image, New Object() {New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)})
                If Choisie = Nom Then Exit For
            Next
            If Choisie = Nom Then Exit For
        Next
        RemoveHandler Grille.SelectedColonne, Choix
        Assert.Equal(Nom, Choisie)
    End Sub

    ''' <summary>Valeurs > Importer: the CODE columns picked in the map's grid and in the CSV's, then Jointure.</summary>
    Private Sub JointLesValeurs()
        Reponses(GetType(Selrazo.Carte.Formes.Variables.DonneesImportCSV)) =
            Sub(F)
                CliqueColonne(Ctrl(Of Selrazo.Data.DonneeControl)(F, "DCarte"), "CODE")
                CliqueColonne(Ctrl(Of Selrazo.Data.DonneeControl)(F, "DDBF"), "CODE")
                Ctrl(Of System.Windows.Forms.Button)(F, "Jointure").PerformClick()
                F.DialogResult = DialogResult.OK
            End Sub
        MyMenuManager.AssistantImportCSVDirect(Path.Combine(Sources, "valeurs.csv"), True)
    End Sub

    <Fact>
    Public Sub JointUnCSVParIdentifiant()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        JointLesValeurs()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim T = CC.mCarte.TableSELRAZO
        Dim Pop As Integer = T.VariablesAttributs.IndiceVariable("POP")
        Assert.True(Pop >= 0)
        Dim Code As Integer = T.VariablesAttributs.IndiceVariable("CODE")
        For i As Integer = 1 To T.N
            If T.Cell(i, Code + 1).Trim = "Z5" Then Assert.Equal(15000.0, CDbl(T.Cell(i, Pop + 1)))
        Next
    End Sub

    <Fact>
    Public Sub DiscretiseUneVariableEnClasses()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        JointLesValeurs()
        Analyses.ShowDropDown()
        Dim Discretisation = CType(Analyses.DropDownItems(0), ToolStripMenuItem)
        ' Discrétisation > Choix des variables: POP ticked in the tool window.
        Discretisation.ShowDropDown()
        Discretisation.DropDownItems(1).PerformClick()
        Dim Choix As Form = Application.OpenForms.OfType(Of Selrazo.Carte.Formes.Discretisation.MMTChangeValeur).Single
        Application.DoEvents()
        Dim Ligne = Controles(Choix).OfType(Of Selrazo.Parseur.Formes.MyVariableCheckCtrl).Single(Function(L) L.mVar.Nom = "POP")
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ligne.Controls.Find("PanelCheck", True)(0), New Object() {EventArgs.Empty})
        Choix.Close()
        ' Discrétisation > Discrétisation: the quintiles preset (Q5), then Appliquer.
        Reponses(GetType(Selrazo.Carte.Formes.Discretisation.NbClasses)) =
            Sub(F)
                Dim Bornes = Ctrl(Of ComboBox)(F, "SchBornes")
                Bornes.SelectedIndex = Bornes.Items.Cast(Of Object).Select(Function(B) B.ToString).ToList.IndexOf("Q5")
                Ctrl(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        Discretisation.ShowDropDown()
        Discretisation.DropDownItems(0).PerformClick()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("POP", CC.mCarte.Variables(CC.mCarte.ValeurIndex).Nom)
        Assert.Equal(5, CC.mCarte.Intervals.Count)
    End Sub

    Private Shared Iterator Function Controles(ByVal C As Control) As IEnumerable(Of Control)
        For Each E As Control In C.Controls
            Yield E
            For Each S As Control In Controles(E)
                Yield S
            Next
        Next
    End Function

End Class
