Imports System.IO
Imports System.Xml.XPath
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Utilities.Tableaux
Imports Xunit

''' <summary>
''' Series, colour schemes, class bounds and tables of the styles part, as a map or a chart saves
''' and reads them. The presets live in the Config folder of AppRacine, shared state: these tests
''' run one after another with the other Config tests.
''' </summary>
<Collection("Config")>
Public Class UtilitiesStylesTests

    Private Shared Sub DossierVide()
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoUtilitiesM4_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
    End Sub

    <Fact>
    Public Sub SerieAvecEsperluetteEtDerniereValeurManquanteRelue()
        DossierVide()
        ' A chart series whose name and label hold & and <, and whose last value is missing.
        Dim S As New MySerie("R&D", MyVariable.TypeDeVariable.Numeric, "", "Dépenses <2020>", "1,2,")
        ' The values the chart's script gets back: no empty value after the last one.
        Assert.Equal("1,2", S.GetListeValues)

        Dim Doc As New XPathDocument(New StringReader("<Series>" & S.GetXML(1, "Serie") & "</Series>"))
        Dim Lu As New MySerie
        Lu.SetXML(Doc.CreateNavigator.SelectSingleNode("Series/Serie"))
        Assert.Equal("R&D", Lu.Nom)
        Assert.Equal("Dépenses <2020>", Lu.Label)
        Assert.Equal(3, Lu.Count)
        Assert.Equal(2.0, Lu.GetValue(1))
        Assert.True(Lu.IsMissing(2))
    End Sub

    <Fact>
    Public Sub SchemaDeCouleursSansCouleurEnregistre()
        DossierVide()
        ' A scheme saved before any colour is added to it: the previews of every scheme are drawn
        ' again, at once and at each start.
        MySchemaCouleurs.Instance.Add("Vide", New MySchemaCouleur(False))
        Try
            MySchemaCouleurs.Instance.Open()
            MySchemaCouleurs.Instance.GetListe(True)
            Assert.True(MySchemaCouleurs.Instance.ContainsKey("Vide"))
            Assert.Equal(MySchemaCouleurs.Instance.Count, MySchemaCouleurs.Instance.Images.Count)
        Finally
            MySchemaCouleurs.Instance.Remove("Vide")
        End Try
    End Sub

    <Fact>
    Public Sub NouvellesBornesEnPercentilesDonnentDesValeurs()
        DossierVide()
        ' A new set of 4 classes, its bounds all at percentile 0 until they are set, turned into
        ' values as the discretisation dialog's search does.
        Dim B As New MyBorne(False)
        B.Init(4)
        Dim Valeurs As Double() = {5, 1, 4, 2, 3}
        Assert.Equal(New Double() {1, 2, 2, 2, 6}, B.GetBornesVAL(Valeurs))
    End Sub

    <Fact>
    Public Sub TableauDeSeriesDeLongueursDifferentesDessine()
        DossierVide()
        ' A table of two series, the second one longer than the first.
        Dim T As New MyTableau
        T.AddSerie(New MySerie("A", MyVariable.TypeDeVariable.Numeric, "", "", "1,2"))
        T.AddSerie(New MySerie("B", MyVariable.TypeDeVariable.Numeric, "", "", "3,4,5"))
        T.Position = New Point(200, 150)
        Using Bm As New Bitmap(400, 300), g As Graphics = Graphics.FromImage(Bm)
            T.Draw(g)
        End Using
        Assert.Equal(3, T.HeightLignes.Count)
        Assert.Equal(T.Item(1).Item(2).Rect.Bottom, T.Item(1).Item(3).Rect.Top)
    End Sub

    <Fact>
    Public Sub StyleDesCellulesDUneColonneRelu()
        DossierVide()
        ' The cells of the first column in bold 14 points, the rest in the table's style, saved
        ' with the map and read back.
        Dim T As New MyTableau
        T.InitTableau(2, 2)
        Dim Gras As New Font("Arial", 14, FontStyle.Bold)
        T.Item(0).mTexteCellule.F = Gras
        For Each C As MyCellule In T.Item(0)
            C.mTexteCellule.F = CType(Gras.Clone, Font)
        Next

        Dim Doc As New XPathDocument(New StringReader(T.GetXML(False, 0)))
        Dim It As XPathNodeIterator = Doc.CreateNavigator.Select("Tableau")
        It.MoveNext()
        Dim Lu As New MyTableau
        Lu.SetXML(It)
        Assert.Equal(14.0F, Lu.Item(0).Item(2).mTexteCellule.F.Size)
        Assert.True(Lu.Item(0).Item(2).mTexteCellule.F.Bold)
        Assert.Equal(T.mTexteCellule.F.Size, Lu.Item(1).Item(2).mTexteCellule.F.Size)
    End Sub

End Class
