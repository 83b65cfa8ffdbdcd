Imports System.Drawing.Imaging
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
''' A pie of PROC GRAPH without MinMax, from an own table, with a title, saved as .mmg and named on the command line:
''' the program started as Main starts it opens it in the main window's Load (see GraphAnnulerEtExportTests). Each test then uses it
''' from the chart window; the modal windows are answered as the user answers them, and their titles kept.
''' </summary>
<Collection("Cynorel")>
Public Class GraphCamembertTests
    Implements IDisposable

    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Donnees As String = Path.Combine(Path.GetTempPath(), "graph-m3-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Repondus As New HashSet(Of Form)
    Private ReadOnly Titres As New List(Of String)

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
        GraphTests.ProcGraph(Source, "Series Type=Pie Table=WORK.ventes Vars=A VarX=X", "Titre Texte='Parts'", "SaveAs Fichier=WORK.parts MMG")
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
                        Titres.Add(F.Text)
                        CynorelFenetresTests.Controle(Of Control)(F, "Nom").Text = "graphique" & Titres.Count
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                        Return
                    ElseIf TypeOf F Is Selrazo.Windows.Forms.Librairies.OpenFile AndAlso Cynorel.Champs.Graph Is Nothing Then
                        ' The command line, handled next in Load, names the chart.
                        Dim Liste = CType(GetType(Cynorel.MyParent).GetField("ArrayCommandLineExterne", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Cynorel.Champs.Maman), ArrayList)
                        Liste.Add(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "parts.mmg"))
                        GetType(Cynorel.MyParent).GetMethod("TraiteLigneDeCommande", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Cynorel.Champs.Maman, Nothing)
                    End If
                    F.DialogResult = DialogResult.Cancel
                End Sub)
        Next
    End Sub

    ''' <summary>The chart window's chart.</summary>
    Private Shared Function GR() As GraphControl
        Return CynorelFenetresTests.Controle(Of GraphControl)(Cynorel.Champs.Graph, "GR")
    End Function

    ''' <summary>
    ''' The pie, centred on 0;0, is drawn in the middle of the chart (PROC GRAPH gave a pie the range of its table's
    ''' values, 2001..2003 by 10..12, as to a bar, and a slice only the square around its radius: the pie fell outside).
    ''' </summary>
    <Fact>
    Public Sub CamembertSansMinMaxEstDessine()
        Dim G As MyGraph = GR().Graph
        Dim Fichier As String = Path.Combine(Donnees, "camembert.png")
        G.SaveBMP(Fichier, ImageFormat.Png, 400, 400)
        Using B As New Bitmap(Fichier)
            Assert.NotEqual(Color.White.ToArgb, B.GetPixel(200, 220).ToArgb)
        End Using
    End Sub

    ''' <summary>
    ''' The title selected in Propriétés graphiques, IsVisible set to False: its layer is no longer drawn (the item's
    ''' flag was changed and nothing that draws reads it).
    ''' </summary>
    <Fact>
    Public Sub TitreMasqueParLesProprietes()
        CynorelFenetresTests.Controle(Of ToolStrip)(Cynorel.Champs.Maman, "ToolStripFenetre").Items.Cast(Of ToolStripItem).First(Function(I) I.Text.StartsWith("Graphique")).PerformClick()
        Attendre(500)
        Dim Grille As PropertyGrid = CynorelFenetresTests.Controle(Of PropertyGrid)(Cynorel.Champs.Maman, "PG")
        Dim Titre As MyLabelTitre = CType(GR().Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre, 0), MyLabelTitre)
        Grille.SelectedObject = Titre
        Dim Racine As GridItem = Grille.SelectedGridItem
        While Racine.Parent IsNot Nothing
            Racine = Racine.Parent
        End While
        Dim Visible As GridItem = Racine.GridItems.Cast(Of GridItem).SelectMany(Function(C) C.GridItems.Cast(Of GridItem)).First(Function(I) I.Label = "IsVisible")
        Titre.IsVisible = False
        GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Grille, {New PropertyValueChangedEventArgs(Visible, True)})
        Assert.False(GR().Graph.ListeBMP.Item("Titre 0").IsVisible)
    End Sub

    ''' <summary>
    ''' Fichier > Exporter l'image > Format PNG, then Fichier > Enregistrer sous: each dialog is titled by its own filter
    ''' (the second one took the title of the first from the window's language file, written as the first was shown).
    ''' </summary>
    <Fact>
    Public Sub EnregistrerSousApresUnExportGardeSonTitre()
        Cynorel.Champs.Graph.ExporterGRAPH("PNG")
        Cynorel.Champs.Graph.SaveATTRIBUTSSous()
        Assert.Equal({"Graphique (*.png)", "Fichier Bitmap (*.mmg)"}, Titres)
    End Sub

End Class
