Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Selrazo.Config
Imports Selrazo.Graph
Imports Xunit

''' <summary>
''' A chart of PROC GRAPH from an own table (bars, a line over them, a title), saved as .mmg and named on the command
''' line: the program started as Main starts it (Suite, then the main window shown) opens it in the main window's
''' Load, here where a new install's map window has just asked for its map. Each test then uses it from the chart
''' window; the modal windows are answered as the user answers them.
''' </summary>
<Collection("Cynorel")>
Public Class GraphAnnulerEtExportTests
    Implements IDisposable

    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Donnees As String = Path.Combine(Path.GetTempPath(), "graph-m2-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The main window's area for its windows, less the chart window's scroll bar, as the chart was opened.</summary>
    Private Zone As Size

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
        GraphTests.TableVentes(Déclarations.CONFIG.GENERAL.mLibs("WORK"))
        Dim Source As New GraphControl
        Source.NouveauGraph()
        GraphTests.ProcGraph(Source, "MinMax XMin=2000 XMax=2004 YMin=0 YMax=14", "Series Type=Barre Table=WORK.ventes Vars=A VarX=X",
                             "Series Type=Ligne Table=WORK.ventes Vars=B VarX=X", "Titre Texte='Ventes'", "SaveAs Fichier=WORK.ventes MMG")
        AddHandler Gardien.Tick, AddressOf Repondre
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
        Cynorel.Champs.Maman = Nothing
        Cynorel.Champs.Graph = Nothing
        Thread.CurrentThread.CurrentCulture = Culture
        Cle.Dispose()
        Try
            Directory.Delete(Donnees, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not F.Modal OrElse Not F.Visible OrElse Repondus.Contains(F) Then Continue For
            Repondus.Add(F)
            F.BeginInvoke(
                Sub()
                    If TypeOf F Is Selrazo.Windows.Forms.Librairies.SaveFile Then
                        CynorelFenetresTests.Controle(Of Control)(F, "Nom").Text = "export"
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                        Return
                    ElseIf TypeOf F Is Selrazo.Windows.Forms.Librairies.OpenFile AndAlso Cynorel.Champs.Graph Is Nothing Then
                        ' The command line, handled next in Load, names the chart.
                        Dim Liste = CType(GetType(Cynorel.MyParent).GetField("ArrayCommandLineExterne", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Cynorel.Champs.Maman), ArrayList)
                        Liste.Add(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "ventes.mmg"))
                        GetType(Cynorel.MyParent).GetMethod("TraiteLigneDeCommande", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Cynorel.Champs.Maman, Nothing)
                        Dim Mdi As MdiClient = Cynorel.Champs.Maman.Controls.OfType(Of MdiClient).First
                        Zone = New Size(Mdi.ClientSize.Width - CynorelFenetresTests.Controle(Of Control)(Cynorel.Champs.Graph, "VS").Width, Mdi.ClientSize.Height)
                    End If
                    F.DialogResult = DialogResult.Cancel
                End Sub)
        Next
    End Sub

    ''' <summary>The chart window's chart.</summary>
    Private Shared Function GR() As GraphControl
        Return CynorelFenetresTests.Controle(Of GraphControl)(Cynorel.Champs.Graph, "GR")
    End Function

    ''' <summary>An entry of the chart window's Objets menu in the main window's menu bar.</summary>
    Private Shared Sub Objets(ByVal Index As Integer)
        Dim Menu As ToolStripMenuItem = CynorelFenetresTests.Controle(Of MenuStrip)(Cynorel.Champs.Maman, "MenuStrip1").Items.OfType(Of ToolStripMenuItem).First(Function(I) I.Text = NEWLANG.GetStringByNumber("GRAPH.4"))
        Menu.ShowDropDown()
        Menu.DropDownItems(Index).PerformClick()
        Menu.HideDropDown()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The chart window's tab clicked, the bars' width changed in the properties grid, then Objets > Annuler and
    ''' Rétablir: each keeps the items' order, the line over the bars, and Annuler the legends as drawn (the state kept
    ''' as the chart was opened was taken before it was drawn, and the order kept by a state, which names the legends'
    ''' layers too, was dropped for the Hashtable's order of the items).
    ''' </summary>
    <Fact>
    Public Sub AnnulerEtRetablirGardentLOrdreDesObjets()
        CynorelFenetresTests.Controle(Of ToolStrip)(Cynorel.Champs.Maman, "ToolStripFenetre").Items.Cast(Of ToolStripItem).First(Function(I) I.Text.StartsWith("Graphique")).PerformClick()
        Attendre(500)
        Dim Ordre = Function() GR().Graph.ListeBMP.OrderDraw.Cast(Of String).ToArray
        Dim Ouvert As String() = Ordre()
        Dim Legende = Function() CType(GR().Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyGraphItemSerie).mLegend.GetBounds
        Dim LegendeOuverte As Rectangle = Legende()
        Assert.Equal({"Cadre 0", "Barre 0", "Legende Barre 0", "Ligne 0", "Legende Ligne 0", "Titre 0"}, Ouvert)
        Dim Grille As PropertyGrid = CynorelFenetresTests.Controle(Of PropertyGrid)(Cynorel.Champs.Maman, "PG")
        Grille.SelectedObject = GR().Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0)
        CType(Grille.SelectedObject, MyBarre).Largeur = 0.2
        GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grille, {New PropertyValueChangedEventArgs(Grille.SelectedGridItem, 0.0)})
        Objets(5)
        Assert.NotEqual(0.2, CType(GR().Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre).Largeur)
        Assert.Equal(Ouvert, Ordre())
        Assert.Equal(LegendeOuverte, Legende())
        Objets(6)
        Assert.Equal(0.2, CType(GR().Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre).Largeur, 3)
        Assert.Equal(Ouvert, Ordre())
    End Sub

    ''' <summary>
    ''' Fichier > Exporter l'image > Format PNG: the image has the size of the main window's area the chart was opened
    ''' in (it had that of a chart window not laid out yet, 110 x 1).
    ''' </summary>
    <Fact>
    Public Sub GraphiqueDeLaLigneDeCommandeExporteALaTailleDeLaFenetre()
        Cynorel.Champs.Graph.ExporterGRAPH("PNG")
        Using B As New Bitmap(Directory.GetFiles(Donnees, "export.png", SearchOption.AllDirectories).Single)
            Assert.Equal(Zone, B.Size)
        End Using
    End Sub

End Class
