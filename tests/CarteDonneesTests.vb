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
''' The map jobs through CartesControl, hosted as 016's map window hosts it: a shown window, the shared data
''' panel, data grid and line editor handed in by LoadControle, the menus filled by MyMenuManager. The data are
''' tests/data (MIF/MID turned into MSH by the program's converter), copied into a new data folder; the culture is
''' fr-FR. A warning or question box the job opens is answered (closed) and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteDonneesTests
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
            ' A window is answered at the tick after it is seen: its Load has then finished. A window of another
            ' thread (the program's wait screen) closes itself.
            If F.InvokeRequired OrElse Not F.Modal OrElse Not F.Visible OrElse Vues.Add(F) OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                ' Answered from the window's own message loop, so that a box the answer opens gets its turn;
                ' a window the answer leaves open is closed at a later tick.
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
        ' As 016's map window holds it: not docked, the size the opened map gives it.
        CC.Dock = DockStyle.None
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Taille As Size = CC.Size
        Dim Fichier As String = Path.Combine(Sources, "zones.mic")
        ' What ExportImage.Exporter runs for a .mic behind its licence gate (a new install here is not Complet).
        CC.mCarte.SavePathSELRAZO(False)
        CC.mCarte.SaveXML(Fichier)
        Assert.True(File.Exists(Fichier))

        ' Fichier > Ouvrir > Carte on an open map: "save the current one?" answered No.
        Reponses(GetType(MyAvertissement)) = Sub(F) F.DialogResult = DialogResult.No
        ' The size of a new map window's control.
        CC.Size = New Size(680, 557)
        MyMenuManager.MenuOuvreCARTE(Fichier)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Taille, CC.Size)
        Assert.Equal(9, CC.mCarte.Count)
        Assert.Equal(Path.Combine(Sources, "zones.selrazo"), CC.mCarte.TableSELRAZO.Fichier)
    End Sub

    <Fact>
    Public Sub ExporteLaCarteEnPNG()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        ' Fichier > Enregistrer > Image: PNG in SOURCES, 600 pixels wide (the size a new install may export).
        Reponses(GetType(Selrazo.Carte.Formes.Divers.ExportImage)) =
            Sub(F)
                Ctrl(Of ComboBox)(F, "FiltreItem").SelectedIndex = 4
                Ctrl(Of Control)(F, "X").Text = "600"
                Ctrl(Of Control)(F, "Nom").Text = "carte"
                Ctrl(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        MyMenuManager.MenuEnregistreImage()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Using B As New Bitmap(Path.Combine(Sources, "carte.png"))
            Assert.Equal(600, B.Width)
            Assert.InRange(B.Height, 400, 450)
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
    Private Sub JointLesValeurs(Optional ByVal Fichier As String = "valeurs.csv")
        Reponses(GetType(Selrazo.Carte.Formes.Variables.DonneesImportCSV)) =
            Sub(F)
                CliqueColonne(Ctrl(Of Selrazo.Data.DonneeControl)(F, "DCarte"), "CODE")
                CliqueColonne(Ctrl(Of Selrazo.Data.DonneeControl)(F, "DDBF"), "CODE")
                Ctrl(Of System.Windows.Forms.Button)(F, "Jointure").PerformClick()
                F.DialogResult = DialogResult.OK
            End Sub
        MyMenuManager.AssistantImportCSVDirect(Path.Combine(Sources, Fichier), True)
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
    Public Sub JointUnCSVAuxIdentifiantsRepetesEnAgregeant()
        ' Two rows for Z1: CODE is no identifier of the CSV, so the join sums POP by CODE.
        File.WriteAllLines(Path.Combine(Sources, "doublons.csv"), {"CODE;POP", "Z1;1000", "Z1;200", "Z5;15000"})
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        ' "Aggregate the rows that share an identifier?" answered OK; then POP summed in the aggregation window.
        Reponses(GetType(MyAvertissement)) = Sub(F) F.DialogResult = DialogResult.OK
        Reponses(GetType(Selrazo.Utilities.Formes.Tableaux.ValeursFonction)) =
            Sub(F)
                Ctrl(Of Selrazo.Windows.Forms.ListView)(F, "ListVar").Items.Cast(Of ListViewItem).Single(Function(L) L.Text = "POP").Selected = True
                Ctrl(Of System.Windows.Forms.Button)(F, "AddValeur").PerformClick()
                Ctrl(Of RadioButton)(F, "SUM").Checked = True
                Ctrl(Of System.Windows.Forms.Button)(F, "Button3").PerformClick()
            End Sub
        JointLesValeurs("doublons.csv")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim T = CC.mCarte.TableSELRAZO
        Dim Pop As Integer = T.VariablesAttributs.IndiceVariable("POP")
        Dim Code As Integer = T.VariablesAttributs.IndiceVariable("CODE")
        Dim Valeurs = Enumerable.Range(1, T.N).ToDictionary(Function(i) T.Cell(i, Code + 1).Trim, Function(i) T.Cell(i, Pop + 1).Trim)
        Assert.Equal(1200.0, CDbl(Valeurs("Z1")))
        Assert.Equal(15000.0, CDbl(Valeurs("Z5")))
    End Sub

    ''' <summary>
    ''' After the join: Discrétisation > Choix des variables (POP ticked in its dialog), then Discrétisation >
    ''' Discrétisation, whose window the test answers.
    ''' </summary>
    Private Sub DiscretisePOP(ByVal Reponse As Action(Of Form))
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        JointLesValeurs()
        Analyses.ShowDropDown()
        Dim Discretisation = CType(Analyses.DropDownItems(0), ToolStripMenuItem)
        Discretisation.ShowDropDown()
        Reponses(GetType(Selrazo.Carte.Formes.Discretisation.MMTChangeValeur)) =
            Sub(Choix)
                Coche(Choix, "POP")
                Choix.Close()
            End Sub
        Discretisation.DropDownItems(1).PerformClick()
        Reponses(GetType(Selrazo.Carte.Formes.Discretisation.NbClasses)) = Reponse
        Discretisation.ShowDropDown()
        Discretisation.DropDownItems(0).PerformClick()
        Assert.Equal("POP", CC.mCarte.Variables(CC.mCarte.ValeurIndex).Nom)
    End Sub

    ''' <summary>The number of zones in each class of the map.</summary>
    Private Function Effectifs() As Integer()
        Return Enumerable.Range(0, CC.mCarte.Intervals.Count).Select(Function(k) CC.mCarte.Intervals(k).Stat.N).ToArray
    End Function

    <Fact>
    Public Sub DiscretiseUneVariableEnClasses()
        ' The quintiles preset (Q5), then Appliquer.
        DiscretisePOP(Sub(F)
                          Dim Bornes = Ctrl(Of ComboBox)(F, "SchBornes")
                          Bornes.SelectedIndex = Bornes.Items.Cast(Of Object).Select(Function(B) B.ToString).ToList.IndexOf("Q5")
                          Ctrl(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                      End Sub)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' The quintiles of the nine zones: two zones a class, the largest value (Z5) alone in the last.
        Assert.Equal({2, 2, 2, 2, 1}, Effectifs)
        Assert.Equal(15000.0, CC.mCarte.Intervals(4).Stat.Max)
        ' A new install's legend gives each class its bounds.
        Assert.Equal("15000 - 15001", CC.mCarte.Intervals.mLegends(4).GetTexte(False, True))
    End Sub

    <Fact>
    Public Sub DiscretiseParPasConstantApresEnregistrementDesBornes()
        ' Pas constant of 4800 (bounds on the values), Appliquer refused until the bounds are saved under a name.
        DiscretisePOP(Sub(F)
                          Ctrl(Of Control)(F, "Pas").Text = "4800"
                          Ctrl(Of System.Windows.Forms.Button)(F, "Button4").PerformClick()
                          Ctrl(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                          Ctrl(Of Control)(F, "NomFic").Text = "PAS4800"
                          Ctrl(Of System.Windows.Forms.Button)(F, "Button6").PerformClick()
                          Ctrl(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                      End Sub)
        Assert.Equal({"MessageBoxForm: Réessayez"}, Messages)
        ' 600, 5400, 10200, 15000, 19800: Z2 (5400) and Z9 (9800) in the second class, Z5 (15000) alone in the last.
        Assert.Equal({6, 2, 0, 1}, Effectifs)
        Assert.Equal(600.0, CC.mCarte.Intervals(0).Stat.VraiMin)
    End Sub

    ''' <summary>Ticks a variable in a window's list of variables (the parser's or the map's), as a click on its box.</summary>
    Friend Shared Sub Coche(ByVal F As Control, ByVal Nom As String)
        Dim Ligne = Controles(F).Single(Function(L) L.GetType.Name = "MyVariableCheckCtrl" AndAlso CObj(L).mVar.Nom = Nom)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ligne.Controls.Find("PanelCheck", True)(0), New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' What Analyses > Diagrammes > (a type) runs behind its licence gate (CartesControl.Analyse: a new install is
    ''' refused): the diagrams window of the selected layer, the variables ticked, then OK.
    ''' </summary>
    Private Sub DessineDesDiagrammes(ByVal Type As Selrazo.Carte.Couches.Diagrammes.MyGraphs.TypeDiagramme, ByVal ParamArray Noms() As String)
        Reponses(GetType(Selrazo.Carte.Formes.Dessin.Diagrammes.DiagrammeVSUP)) =
            Sub(F)
                For Each Nom As String In Noms
                    Coche(F, Nom)
                Next
                Ctrl(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        CC.GetCoucheFactorySelected.SetDiagrammes(Type)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    <Fact>
    Public Sub DessineDesCerclesProportionnels()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        JointLesValeurs()
        DessineDesDiagrammes(Selrazo.Carte.Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques, "POP")
        Dim G = CC.mCarte.Graphs
        Assert.Equal(Selrazo.Carte.Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques, G.TypeGraph)
        Assert.Equal({"POP"}, Enumerable.Range(0, G.Vars.Count).Select(Function(k) G.Vars(k).Nom).ToArray)
    End Sub

    <Fact>
    Public Sub DessineDesDiagrammesEnSecteurs()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        JointLesValeurs()
        DessineDesDiagrammes(Selrazo.Carte.Couches.Diagrammes.MyGraphs.TypeDiagramme.Secteurs, "POP", "REVENU")
        Dim G = CC.mCarte.Graphs
        Assert.Equal(Selrazo.Carte.Couches.Diagrammes.MyGraphs.TypeDiagramme.Secteurs, G.TypeGraph)
        Assert.Equal({"POP", "REVENU"}, Enumerable.Range(0, G.Vars.Count).Select(Function(k) G.Vars(k).Nom).ToArray)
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
