Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Data.Formes.Database
Imports Xunit

''' <summary>
''' The database window's tree and the dialogs its menus open, on the main window started as Main starts it
''' (the fixture of CynorelFenetresTests): tables imported from the base's folder, names a base already uses, a foreign
''' key moved to another table.
''' </summary>
<Collection("Cynorel")>
Public Class DialoguesBasesDeDonneesTests
    Implements IDisposable

    Private ReadOnly Programme As New CynorelFenetresTests

    Public Sub Dispose() Implements IDisposable.Dispose
        Programme.Dispose()
    End Sub

    Private Shared Sub Script(ByVal Sql As String)
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; " & Sql & " ; FinDatabase ;", True)
    End Sub

    ''' <summary>The SOURCES base's node in the database window's tree.</summary>
    Private Shared Function Base() As TreeNode
        Return CynorelFenetresTests.Controle(Of DatabaseExplo)(Cynorel.Champs.Maman, "TreeBDD").TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "SOURCES")
    End Function

    ''' <summary>A right click on a node of the database tree, then an entry of its menu (or of that entry's submenu).</summary>
    Private Shared Sub Menu(ByVal N As TreeNode, ByVal Entree As Integer, Optional ByVal Sous As Integer = -1)
        N.EnsureVisible()
        Application.DoEvents()
        GetType(Control).GetMethod("OnMouseDown", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(N.TreeView, {New MouseEventArgs(MouseButtons.Right, 1, N.Bounds.X + 2, N.Bounds.Y + 2, 0)})
        Dim Item As ToolStripItem = N.TreeView.ContextMenuStrip.Items(Entree)
        If Sous >= 0 Then
            CType(Item, ToolStripMenuItem).ShowDropDown()
            Item = CType(Item, ToolStripMenuItem).DropDownItems(Sous)
        End If
        Item.PerformClick()
    End Sub

    ''' <summary>
    ''' Two .selrazo files in the base's folder: the Tables node's Liste des tables offers them under their names,
    ''' and both are imported (Importer, then Appliquer in the structure dialog).
    ''' </summary>
    <Fact>
    Public Sub LesTablesDuDossierDeLaBaseSImportent()
        Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Tab Sources.Extra1 ; X = 1 ; Stock ; FinTab ; Tab Sources.Extra2 ; Y = 2 ; Stock ; FinTab ;", True)
        Programme.Fenetre(4)
        Menu(Base(), 5)
        Dim Offertes As String = ""
        Programme.Reponses(GetType(ListeTables)) =
            Sub(F)
                Dim Liste As ComboBox = CynorelFenetresTests.Controle(Of ComboBox)(F, "ListeImport")
                Offertes = String.Join(" ", Liste.Items.Cast(Of String).Select(Function(S) S.ToUpper).Where(Function(S) S.StartsWith("EXTRA")).OrderBy(Function(S) S))
                For Each Nom As String In {"EXTRA1", "EXTRA2"}
                    Liste.SelectedIndex = Liste.Items.Cast(Of String).ToList.FindIndex(Function(S) S.ToUpper = Nom)
                    Programme.Reponses(GetType(CreateStructure)) = Sub(S) CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(S, "Appliquer").PerformClick()
                    CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                Next
                F.DialogResult = DialogResult.Cancel
            End Sub
        Menu(Base().Nodes(0), 1)
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Assert.Equal("EXTRA1 EXTRA2", Offertes)
        Assert.True(Selrazo.Data.Declarations.DataBases("SOURCES").TableExiste("Extra1"))
        Assert.True(Selrazo.Data.Declarations.DataBases("SOURCES").TableExiste("Extra2"))
    End Sub

    ''' <summary>
    ''' A new index, foreign key, view and query given the name of one the base has: each is refused with a message,
    ''' and the base keeps one of each name.
    ''' </summary>
    <Fact>
    Public Sub UnNomDejaPrisDansLaBaseEstRefuse()
        Script("CREATE TABLE LIVR (CODE VARCHAR(3), QTE DOUBLE, ZONE VARCHAR(12)) ; CREATE TABLE ZONES (ZONE VARCHAR(12)) ; " &
               "ALTER TABLE ZONES ADD PRIMARYKEY PK_ZONES (ZONE) ; ALTER TABLE LIVR ADD FOREIGNKEY FK_LIVR (ZONE) REFERENCE ZONES ; " &
               "ALTER TABLE LIVR ADD INDEX IDX_CODE (CODE) ; CREATE VIEW V_LIVR AS SELECT CODE FROM LIVR")
        Programme.Fenetre(4)
        Menu(Base(), 5)
        Dim Table = Function() Base().Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "LIVR")
        ' The name typed, the column ticked by a click on its box, the editor's text, Appliquer; a form left open is closed.
        Dim Remplit = Function(Nom As String, Colonne As String, Texte As String) Sub(F As Form)
                                                                                     CynorelFenetresTests.Controle(Of Control)(F, "NomCle").Text = Nom
                                                                                     For Each Ligne In F.Controls.Find("PanelCheck", True).Where(Function(P) CType(P.Parent, DatabaseVariableCheckCtrl).mVar.Nom = Colonne)
                                                                                         GetType(Control).GetMethod("OnClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Ligne, {EventArgs.Empty})
                                                                                     Next
                                                                                     If Texte <> "" Then CynorelFenetresTests.Controle(Of Selrazo.Editeur.DatabaseEditeurControl)(F, "RT").Text1.Text = Texte
                                                                                     Dim Liste = F.Controls.Find("Liste", True).OfType(Of ComboBox).FirstOrDefault
                                                                                     If Liste IsNot Nothing AndAlso Colonne = "ZONE" Then Liste.SelectedItem = "ZONES"
                                                                                     CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                                                                                     If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                                                                 End Sub
        Programme.Reponses(GetType(DatabaseRequete)) = Remplit("RQ_LIVR", "", "SELECT CODE FROM LIVR")
        Menu(Table(), 4)
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Programme.Reponses(GetType(DatabaseIndex)) = Remplit("IDX_CODE", "QTE", "")
        Menu(Table(), 3, 1)
        Programme.Reponses(GetType(DatabaseForeign)) = Remplit("FK_LIVR", "ZONE", "")
        Menu(Table(), 3, 2)
        Programme.Reponses(GetType(DatabaseVue)) = Remplit("V_LIVR", "", "SELECT QTE FROM LIVR")
        Menu(Base().Nodes(1), 1)
        Programme.Reponses(GetType(DatabaseRequete)) = Remplit("RQ_LIVR", "", "SELECT QTE FROM LIVR")
        Menu(Table(), 4)
        Assert.True(Programme.Messages.Count = 4, String.Join(vbLf, Programme.Messages))
        Dim DB = Selrazo.Data.Declarations.DataBases("SOURCES")
        Dim Nombre = Function(Objets As IEnumerable, Nom As String) Objets.Cast(Of DictionaryEntry).Count(Function(E) CStr(CObj(E.Value).KeyName) = Nom)
        Assert.Equal({1, 1, 1, 1}, {Nombre(DB.Indexs, "IDX_CODE"), Nombre(DB.ForeignKeys, "FK_LIVR"), Nombre(DB.Vues, "V_LIVR"), Nombre(DB.Requetes, "RQ_LIVR")})
    End Sub

    ''' <summary>
    ''' A foreign key's Modifier: another reference table chosen, Appliquer; once the bases are opened again, a row
    ''' goes in with a value of the new table and not of the old one.
    ''' </summary>
    <Fact>
    Public Sub UneCleEtrangereModifieeGardeSaNouvelleTable()
        Script("CREATE TABLE LIVR (CODE VARCHAR(3), ZONE VARCHAR(12)) ; CREATE TABLE ZONES (ZONE VARCHAR(12)) ; CREATE TABLE REGIONS (REGION VARCHAR(12)) ; " &
               "INSERT INTO ZONES (ZONE) VALUES ('Sud') ; INSERT INTO REGIONS (REGION) VALUES ('Nord') ; " &
               "ALTER TABLE ZONES ADD PRIMARYKEY PK_ZONES (ZONE) ; ALTER TABLE REGIONS ADD PRIMARYKEY PK_REGIONS (REGION) ; " &
               "ALTER TABLE LIVR ADD FOREIGNKEY FK_LIVR (ZONE) REFERENCE ZONES")
        Programme.Fenetre(4)
        Menu(Base(), 5)
        Programme.Reponses(GetType(DatabaseForeign)) = Sub(F)
                                                           CynorelFenetresTests.Controle(Of ComboBox)(F, "Liste").SelectedItem = "REGIONS"
                                                           CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
                                                           If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                                       End Sub
        Dim Livr As TreeNode = Base().Nodes(0).Nodes.Cast(Of TreeNode).Single(Function(N) N.Text = "LIVR")
        Menu(Livr.Nodes.Cast(Of MyTreeNode).Single(Function(N) N.TypeObjet = MyTreeNode.DatabaseType.RacineForeignKey).Nodes(0), 0)
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Selrazo.Data.Declarations.DataBases = New Selrazo.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Threading.Thread.Sleep(50)
        End While
        Script("INSERT INTO LIVR (CODE,ZONE) VALUES ('L01','Nord') ; INSERT INTO LIVR (CODE,ZONE) VALUES ('L02','Sud')")
        Dim Table As Selrazo.Data.MyTable = Selrazo.Data.Declarations.DataBases("SOURCES")("LIVR").Table
        Assert.Equal({"L01|Nord"}, Enumerable.Range(1, Table.N).Select(Function(I) String.Join("|", Table.RecupLigneTexte(I).Select(Function(X) X.Trim))).ToArray)
    End Sub
End Class
