Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Data.Formes.Database
Imports Xunit

''' <summary>
''' Cynorel's windows used as a user uses them, on the main window started as Main starts it (the fixture of
''' CynorelFenetresTests): switching windows, the data folder, the data window's sort, the database tree's menu,
''' the chart editor and its .mmg, the project window's shortcuts.
''' </summary>
<Collection("Cynorel")>
Public Class CynorelUsageTests
    Implements IDisposable

    Private ReadOnly Fenetres As New CynorelFenetresTests

    Public Sub Dispose() Implements IDisposable.Dispose
        Fenetres.Dispose()
    End Sub

    ''' <summary>
    ''' The project window's Explorateur tab chosen and the explorer's list of files clicked, then another window is
    ''' activated from the window bar: the main window changes its tab pages for that window's own.
    ''' </summary>
    <Fact>
    Public Sub WindowSwitchedWithTheFocusInTheProjectsExplorerTab()
        Fenetres.Fenetre(3)
        Fenetres.Fenetre(6)
        Dim Maman As Cynorel.MyParent = Cynorel.Champs.Maman
        CynorelFenetresTests.Controle(Of Selrazo.Windows.Forms.MyDockFormPanelNew)(Maman, "PanelExplo").Agrandit()
        Dim Onglets = CynorelFenetresTests.Controle(Of TabControl)(Maman, "TabControl3")
        Onglets.SelectedIndex = 1
        Maman.ActiveControl = CynorelFenetresTests.Controle(Of Control)(Maman, "ListView1")
        ' What the window bar's click raises, the focus still in the list as the click leaves it.
        GetType(Form).GetMethod("OnMdiChildActivate", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Maman, {EventArgs.Empty})
        Assert.Equal(0, Onglets.SelectedIndex)
        CynorelFenetresTests.Controle(Of ToolStrip)(Maman, "ToolStripFenetre").Items.Cast(Of ToolStripItem).First(Function(I) I.Text.StartsWith("Programme")).PerformClick()
        Application.DoEvents()
        Assert.Same(Cynorel.Champs.PGM(0), Maman.ActiveMdiChild)
        Assert.Equal({"Explorateur"}, Onglets.TabPages.Cast(Of TabPage).Select(Function(P) P.Text))
        Assert.Equal(0, Onglets.SelectedIndex)
    End Sub

    ''' <summary>Options > Parcourir beside the configuration file: the data folder changed for a folder named in mixed case.</summary>
    <Fact>
    Public Sub DataFolderChangedInTheOptionsIsTakenAsChosen()
        Dim Nouveau As String = Path.Combine(Path.GetTempPath(), "Cynorel-NouvellesDonnees-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Nouveau)
        Fenetres.Reponses(GetType(Cynorel.FOptions)) = Sub(F)
                                                          CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                                                          F.DialogResult = DialogResult.Cancel
                                                      End Sub
        Fenetres.Reponses(GetType(Cynorel.ChangeDataPath)) = Sub(F)
                                                                 CynorelFenetresTests.Controle(Of Control)(F, "NewDataPath").Text = Nouveau
                                                                 CynorelFenetresTests.Controle(Of CheckBox)(F, "IsCopier").Checked = True
                                                                 Try
                                                                     CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                                                                 Catch ex As Exception
                                                                     Fenetres.Messages.Add(ex.Message)
                                                                     F.Close()
                                                                 End Try
                                                             End Sub
        Fenetres.Reponses(GetType(MyAvertissement)) = Sub(F) F.DialogResult = DialogResult.OK
        Cynorel.Champs.Maman.OuvreOPTIONS()
        Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
        Assert.Equal(Nouveau, Déclarations.AppRacine)
        Assert.Equal(Nouveau, MyLicenceProvider.MyLicence.GetDataPath())
        Assert.Equal(Path.Combine(Nouveau, "DonneesSources"), Déclarations.CONFIG.GENERAL.mLibs("SOURCES"))
        Assert.True(File.Exists(Path.Combine(Nouveau, "Cynorel.Config.xml")))
        Assert.True(File.Exists(Path.Combine(Nouveau, "DonneesSources", "zones.mif")))
    End Sub

    ''' <summary>The data window's context menu, Trier...: the table sorted by the variable chosen in the sort dialog.</summary>
    <Fact>
    Public Sub TrierInTheDataWindowSortsTheTableByTheChosenVariable()
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Tab Work.Tri ; X = 3 ; Stock ; X = 1 ; Stock ; X = 2 ; Stock ; FinTab ;", True)
        Fenetres.Fenetre(2)
        Cynorel.Champs.DonC(0).OuvreDONNEES(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "Tri.selrazo"))
        Fenetres.Reponses(GetType(Selrazo.Carte.Formes.Variables.MMTChoixByVars)) = Sub(F)
                                                                                        CynorelFenetresTests.Controle(Of Selrazo.Windows.Forms.ListView)(F, "ListVar").Items(0).Selected = True
                                                                                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                                                                                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                                                                                    End Sub
        ' The grid's context menu as a right click builds it.
        Dim DC = CynorelFenetresTests.Controle(Of Selrazo.Data.DonneeControl)(Cynorel.Champs.DonC(0), "DC")
        DC.ContexteMenu()
        Dim Menu As ContextMenuStrip = CynorelFenetresTests.Controle(Of Control)(DC, "Pold").ContextMenuStrip
        Menu.Show(DC, Point.Empty)
        Menu.Items(5).PerformClick()
        Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
        Assert.Equal({"1", "2", "3"}, Enumerable.Range(1, 3).Select(Function(I) DC.Table.RecupLigneTexte(I)(0).Trim))
    End Sub

    ''' <summary>
    ''' The database window's tree: a right click on the base (Actualiser shows the table a script created), then on
    ''' the table (Ouvrir la table opens its view).
    ''' </summary>
    <Fact>
    Public Sub TableViewOpensFromTheDatabaseTreesMenu()
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; CREATE TABLE VILLES (NOM VARCHAR(20), POP DOUBLE) ; INSERT INTO VILLES (NOM,POP) VALUES ('Lyon',513.3) ; FinDatabase ;", True)
        Fenetres.Fenetre(4)
        Dim Base As TreeNode = MenuDeLArbre(ArbreDesBases.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "SOURCES"), 5)
        MenuDeLArbre(Base.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "VILLES"), 1)
        Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
        Assert.Equal(1, Cynorel.Champs.BDDData.Count)
        Assert.Equal("SOURCES.VILLES", Cynorel.Champs.BDDData(0).Text)
    End Sub

    ''' <summary>The database window's tree.</summary>
    Private Shared Function ArbreDesBases() As TreeView
        Return CynorelFenetresTests.Controle(Of DatabaseExplo)(Cynorel.Champs.Maman, "TreeBDD").TreeView1
    End Function

    ''' <summary>A right click on a node of the database tree, then an entry of its menu (or of that entry's submenu).</summary>
    Private Shared Function MenuDeLArbre(ByVal N As TreeNode, ByVal Entree As Integer, Optional ByVal Sous As Integer = -1) As TreeNode
        N.EnsureVisible()
        Application.DoEvents()
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(N.TreeView, {New MouseEventArgs(MouseButtons.Right, 1, N.Bounds.X + 2, N.Bounds.Y + 2, 0)})
        Dim Item As ToolStripItem = N.TreeView.ContextMenuStrip.Items(Entree)
        If Sous >= 0 Then
            CType(Item, ToolStripMenuItem).ShowDropDown()
            Item = CType(Item, ToolStripMenuItem).DropDownItems(Sous)
        End If
        Item.PerformClick()
        Return N
    End Function

    ''' <summary>
    ''' On a table of the database tree, Contraintes > Valeur par défaut... and Contrainte de vérification...
    ''' act on the next insert of the same session; Supprimer on their nodes (and on a foreign key's and a
    ''' stored query's) lasts once the bases are opened again.
    ''' </summary>
    <Fact>
    Public Sub ConstraintsMadeInTheDatabaseTreeActAtOnceAndTheirDeletionLasts()
        Dim Script = Sub(Sql As String) Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; " & Sql & " ; FinDatabase ;", True)
        Script("CREATE TABLE LIVR (CODE VARCHAR(3), QTE DOUBLE, ZONE VARCHAR(12)) ; CREATE TABLE ZONES (ZONE VARCHAR(12)) ; INSERT INTO ZONES (ZONE) VALUES ('Sud') ; " &
               "ALTER TABLE ZONES ADD PRIMARYKEY PK_ZONES (ZONE) ; ALTER TABLE LIVR ADD FOREIGNKEY FK_LIVR (ZONE) REFERENCE ZONES")
        Fenetres.Fenetre(4)
        Dim Base = Function() ArbreDesBases.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "SOURCES")
        MenuDeLArbre(Base(), 5)
        Dim Table = Function() Base().Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "LIVR")
        ' The form filled as typed (the column ticked by a click on its box), Appliquer; a form left open is closed.
        Dim Remplit = Function(Texte As String, Colonne As String) Sub(F As Form)
                                                                       CynorelFenetresTests.Controle(Of Control)(F, "Valeurdefaut").Text = Texte
                                                                       For Each Ligne In F.Controls.Find("PanelCheck", True).Where(Function(P) CType(P.Parent, DatabaseVariableCheckCtrl).mVar.Nom = Colonne)
                                                                           GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ligne, {EventArgs.Empty})
                                                                       Next
                                                                       CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                                                                       If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                                                   End Sub
        Fenetres.Reponses(GetType(DatabaseDefault)) = Remplit("'Sud'", "ZONE")
        MenuDeLArbre(Table(), 3, 3)
        Fenetres.Reponses(GetType(DatabaseCheck)) = Remplit("QTE >= 0", "")
        MenuDeLArbre(Table(), 3, 4)
        Fenetres.Reponses(GetType(DatabaseRequete)) = Sub(F As Form)
                                                           CynorelFenetresTests.Controle(Of Control)(F, "NomCle").Text = "RQ_LIVR"
                                                           CynorelFenetresTests.Controle(Of Selrazo.Editeur.DatabaseEditeurControl)(F, "RT").Text1.Text = "SELECT CODE FROM LIVR"
                                                           CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                                                       End Sub
        MenuDeLArbre(Table(), 4)
        Script("INSERT INTO LIVR (CODE,QTE) VALUES ('L04',6) ; INSERT INTO LIVR (CODE,QTE) VALUES ('L05',-3)")
        Dim Lignes = Function()
                         Dim Livr As Selrazo.Data.MyTable = Selrazo.Data.Declarations.DataBases("SOURCES")("LIVR").Table
                         Return Enumerable.Range(1, Livr.N).Select(Function(I) String.Join("|", Livr.RecupLigneTexte(I).Select(Function(X) X.Trim))).ToArray
                     End Function
        Assert.Equal({"L04|6|Sud"}, Lignes())
        ' Supprimer (OK to the question) on the default's node, the CHECK's, the foreign key's and the query's; the bases opened again.
        For Each Racine In {MyTreeNode.DatabaseType.RacineDefaultValue, MyTreeNode.DatabaseType.RacineCheckConstraint, MyTreeNode.DatabaseType.RacineForeignKey, MyTreeNode.DatabaseType.RacineRequete}
            Fenetres.Reponses(GetType(Form).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm")) = Sub(M) M.DialogResult = DialogResult.OK
            MenuDeLArbre(Table().Nodes.Cast(Of MyTreeNode).Single(Function(N) N.TypeObjet = Racine).Nodes(0), If(Racine = MyTreeNode.DatabaseType.RacineRequete, 2, 1))
        Next
        Selrazo.Data.Declarations.DataBases = New Selrazo.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Threading.Thread.Sleep(50)
        End While
        Script("INSERT INTO LIVR (CODE,QTE) VALUES ('L06',-2)")
        Assert.Equal("L06|-2|", Lignes().Last)
        Script("INSERT INTO LIVR (CODE,QTE,ZONE) VALUES ('L07',1,'Nord')")
        Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
        Assert.Equal("L07|1|Nord", Lignes().Last)
        Assert.False(Selrazo.Data.Declarations.DataBases("SOURCES").Requetes.KeyNameExiste("RQ_LIVR"))
    End Sub

    ''' <summary>
    ''' The chart window of a PROC GRAPH: a click on the chart selects its item; the pie saved as .mmg opens with its
    ''' radius and its series legend where they were saved.
    ''' </summary>
    <Fact>
    Public Sub ChartItemClickedAndAPieAndItsLegendSavedAsMmgOpenAsSaved()
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Tab Work.Parts ; A = 1 ; C = 1 ; Stock ; A = 3 ; C = 2 ; Stock ; FinTab ;" &
            "Proc Graph ; Graph New ; Series Type=Pie Table=Work.Parts Vars=A VarX=C ; Pie Rayon=25 ; SeriesLegend X=40 Y=60 IsLegende ; SaveAs Fichier=WORK.camembert MMG ; FinProc ;", True)
        Dim GR = CynorelFenetresTests.Controle(Of SELRAZO.Graph.GraphControl)(Cynorel.Champs.Graph, "GR")
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(GR.P, {New MouseEventArgs(MouseButtons.Left, 1, GR.P.Width \ 2, GR.P.Height \ 2, 0)})
        Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
        Cynorel.Champs.Graph.LoadATTRIBUTS(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "camembert.mmg"))
        Dim Pie = CType(GR.Graph.mItems.GetGraphItem(SELRAZO.Graph.IGraphItem.TypeItem.Pie, 0), SELRAZO.Graph.MyPie)
        Assert.Equal(2, GR.GraphCollec.Count)
        Assert.Equal(25.0F, Pie.Rayon)
        Assert.Equal(New Point(40, 60), Pie.mLegend.mPosition)
    End Sub

    ''' <summary>The project window's Fichier shortcuts, as the message loop hands the keys to its canvas.</summary>
    <Fact>
    Public Sub ProjectWindowsCtrlNMakesANewProjectAndCtrlOOpensOne()
        Fenetres.Fenetre(6)
        Dim Touche = Sub(K As Keys)
                         Dim Canevas = CynorelFenetresTests.Controle(Of Control)(Cynorel.Champs.Maman.ActiveMdiChild, "MyOrganControl1")
                         Dim Arguments() As Object = {Message.Create(Canevas.Handle, &H100, New IntPtr(K And Keys.KeyCode), IntPtr.Zero), K}
                         Assert.True(CBool(GetType(Control).GetMethod("ProcessCmdKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Canevas, Arguments)))
                         Application.DoEvents()
                     End Sub
        Touche(Keys.Control Or Keys.N)
        Assert.Equal(2, Cynorel.Champs.ProjetC.Count)
        Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
        Touche(Keys.Control Or Keys.O)
        Assert.Equal(2, Cynorel.Champs.ProjetC.Count)
        Assert.Contains(Fenetres.Messages, Function(M) M.StartsWith("OpenFile:"))
    End Sub

End Class
