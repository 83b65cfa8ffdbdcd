Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Graph
Imports Selrazo.Parseur
Imports Xunit

''' <summary>
''' A bar chart of PROC GRAPH from an own table of fruits (ABRICOTS, POMME, POIRE by year), with its
''' series legend, saved as .mmg and named on the command line: the program started as Main starts it opens it in the
''' main window's Load (see GraphAnnulerEtExportTests). The modal windows are answered as the user answers them.
''' </summary>
<Collection("Cynorel")>
Public Class GraphSourceEtLegendeTests
    Implements IDisposable

    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Donnees As String = Path.Combine(Path.GetTempPath(), "graph-m4-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Repondus As New HashSet(Of Form)
    Private ReadOnly Messages As New List(Of String)
    ''' <summary>The table the Source de données window shows, as LIB.table.</summary>
    Private Source As String

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Donnees)
        Using R As RegistryKey = Registry.CurrentUser.CreateSubKey(MyLicenceProvider.MyLicence.GetCheminCleLicence())
            R.SetValue("DataPath", Donnees)
        End Using
        Déclarations.CONFIG = New Configuration.MyCONFIG()
        Selrazo.Langage.m_FonctionsDivers.TextPRG = New Selrazo.Langage.ClasseLangage
        Dim Demarrage As New Cynorel.ONE_INSTANCE_APP.MyStart
        Demarrage.Suite()
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        Dim Vars As New MyVariables
        For Each Nom As String In {"X", "ABRICOTS", "POMME", "POIRE"}
            Vars.Add(Nom, MyVariable.TypeDeVariable.[Double], "0", "")
        Next
        Dim T As New MyTable
        T.NouveauFichier = Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "fruits.selrazo")
        For Each Ligne As String() In {New String() {"2001", "6", "10", "4"}, New String() {"2002", "3", "12", "7"}}
            Vars.SetValues(Ligne)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
        Dim Graphique As New GraphControl
        Graphique.NouveauGraph()
        GraphTests.ProcGraph(Graphique, "MinMax XMin=2000 XMax=2003 YMin=0 YMax=14", "Series Type=Barre Table=WORK.fruits Vars=ABRICOTS,POMME,POIRE VarX=X",
                             "SeriesLegend IsLegende X=300 Y=40", "SaveAs Fichier=WORK.fruits MMG")
        AddHandler Gardien.Tick, AddressOf Repondre
        AddHandler Application.ThreadException, AddressOf Erreur
        Gardien.Start()
        Cynorel.Champs.Maman.Show()
        Attendre(2500)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Cynorel.Champs.Maman.Close()
        Cynorel.Champs.Maman.Dispose()
        Attendre(500)
        OublieLesMenus()
        Gardien.Stop()
        RemoveHandler Application.ThreadException, AddressOf Erreur
        Cynorel.Champs.Maman = Nothing
        Cynorel.Champs.Graph = Nothing
        Thread.CurrentThread.CurrentCulture = Culture
        Cle.Dispose()
        Try
            Directory.Delete(Donnees, True)
        Catch ex As IOException
        End Try
    End Sub

    ''' <summary>An exception raised in a window's event, which the program reports in its fatal-error window.</summary>
    Private Sub Erreur(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Messages.Add(e.Exception.ToString)
    End Sub

    ''' <summary>
    ''' The bar's properties: Données; the series' window: Source de données; that window: its table kept, then
    ''' closed. Each is then closed by Annuler, once the window its button opened is closed.
    ''' </summary>
    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not F.Modal OrElse Not F.Visible OrElse Repondus.Contains(F) Then Continue For
            Repondus.Add(F)
            F.BeginInvoke(
                Sub()
                    If TypeOf F Is Formes.Proprietes.MyBarreProprietes Then
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                    ElseIf TypeOf F Is Formes.Proprietes.MyDataSourceProprietes Then
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button6").PerformClick()
                    ElseIf TypeOf F Is Selrazo.Utilities.Formes.Proprietes.DataSource Then
                        Dim Table As TableDrop = CType(F, Selrazo.Utilities.Formes.Proprietes.DataSource).TableDrop1
                        Source = Table.NomLib.Text & "." & Table.NomTab.Text
                    ElseIf TypeOf F Is Selrazo.Windows.Forms.Librairies.OpenFile AndAlso Cynorel.Champs.Graph Is Nothing Then
                        ' The command line, handled next in Load, names the chart.
                        Dim Liste = CType(GetType(Cynorel.MyParent).GetField("ArrayCommandLineExterne", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Cynorel.Champs.Maman), ArrayList)
                        Liste.Add(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "fruits.mmg"))
                        GetType(Cynorel.MyParent).GetMethod("TraiteLigneDeCommande", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Cynorel.Champs.Maman, Nothing)
                    End If
                    F.DialogResult = DialogResult.Cancel
                End Sub)
        Next
    End Sub

    ''' <summary>The bars of the chart window's chart.</summary>
    Private Shared Function Barres() As MyBarre
        Dim GR As GraphControl = CynorelFenetresTests.Controle(Of GraphControl)(Cynorel.Champs.Graph, "GR")
        Return CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre)
    End Function

    ''' <summary>
    ''' The bars selected, Objets > Propriétés..., Données, Source de données: the window shows the chart's
    ''' table, WORK.fruits (TableDrop split the table's path at its last backslash, which a path of this machine has not:
    ''' ArgumentOutOfRangeException in the window's Load, the program ended).
    ''' </summary>
    <Fact>
    Public Sub SourceDeDonneesMontreLaTableDesBarres()
        CynorelFenetresTests.Controle(Of ToolStrip)(Cynorel.Champs.Maman, "ToolStripFenetre").Items.Cast(Of ToolStripItem).First(Function(I) I.Text.StartsWith("Graphique")).PerformClick()
        Attendre(500)
        CynorelFenetresTests.Controle(Of GraphControl)(Cynorel.Champs.Graph, "GR").Graph.mSelectedObj = Barres()
        Dim Menu As ToolStripMenuItem = CynorelFenetresTests.Controle(Of MenuStrip)(Cynorel.Champs.Maman, "MenuStrip1").Items.OfType(Of ToolStripMenuItem).First(Function(I) I.Text = NEWLANG.GetStringByNumber("GRAPH.4"))
        Menu.ShowDropDown()
        Menu.DropDownItems(8).PerformClick()
        Menu.HideDropDown()
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("WORK.fruits", Source)
    End Sub

    ''' <summary>
    ''' The series legend, as the opened chart drew it, is as wide as its bullet and its longest label,
    ''' ABRICOTS (each label was measured by the text drawn last, so the box was as wide as that one).
    ''' </summary>
    <Fact>
    Public Sub LegendeDesSeriesALaLargeurDuPlusLongLibelle()
        Dim Legende As MyLegend = Barres().mLegend
        Using B As New Bitmap(1, 1), G As Graphics = Graphics.FromImage(B)
            Dim Libelle As Single = G.MeasureString("ABRICOTS", Legende.mT.F).Width
            Assert.True(Legende.GetBounds.Width >= Legende.mSizePuce.Width + 10 + Libelle, Legende.GetBounds.Width & " < " & Libelle)
        End Using
    End Sub

End Class
