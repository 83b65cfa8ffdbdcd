Imports System.IO
Imports System.Threading
Imports System.Xml
Imports System.Xml.Linq
Imports Selrazo.Config
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Formats.Externes
Imports Xunit

''' <summary>
''' Label macros, bound sets, SVG export and text presets as the map and its style dialogs use
''' them. The bound sets and the presets live in the program's folder and libraries, shared
''' state: these tests run one after another with the other Config tests.
''' </summary>
<Collection("Config")>
Public Class UtilitiesBornesEtTextesTests

    Private Shared Function Bibliotheque() As String
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoUtilitiesM2_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Déclarations.CONFIG.GENERAL.mLibs.Remove("COULEURS")
        Déclarations.CONFIG.GENERAL.mLibs.Add("COULEURS", D)
        Return D
    End Function

    <Fact>
    Public Sub EtiquetteQuiCommenceParUnFormatVide()
        ' "#" writes nothing for 0, so the text then starts with the second macro.
        For Each Remplace As Func(Of String, String) In {New Func(Of String, String)(AddressOf Selrazo.Utilities.Fonctions.RemplaceFormat), New Func(Of String, String)(AddressOf Selrazo.Carte.Fonctions.RemplaceFormat)}
            Dim R As Tasks.Task(Of String) = Tasks.Task.Run(Function() Remplace("%FORMAT(0,#)%FORMAT(2,0) hab."))
            Assert.True(R.Wait(10000), "the expansion does not end")
            Assert.Equal("2 hab.", R.Result)
        Next
    End Sub

    <Fact>
    Public Sub BornesEnValeursNommeesEnregistreesPuisRelues()
        Bibliotheque()
        Dim B As New MyBorne(False)
        B.SetBornesValeur(New Double() {0, 10, 20, 30})
        MyBornes.Instance.Add("Ventes & parts", B)

        ' Read back from the file, as the next start of the program does, then taken by a
        ' discretisation.
        MyBornes.Instance.Open()
        Dim Lu As New MyBorne("Ventes & parts")
        Assert.Equal(MyBorne.TypeIntervalleEnum.Valeur, Lu.TypeIntervalle)
        Assert.Equal(New Double() {0, 10, 20, 30}, Lu.GetBornes())

        ' A map's classes name their bound set in the map file.
        Dim Classes As New Selrazo.Carte.Base.Discretisation.MyIntervals
        Classes.mBornes = "Ventes & parts"
        Dim Nav As XPath.XPathNodeIterator = New XPath.XPathDocument(New StringReader(Classes.GetXML(True, 0))).CreateNavigator.Select("Intervalles")
        Nav.MoveNext()
        Dim Relues As New Selrazo.Carte.Base.Discretisation.MyIntervals
        Relues.SetXML(Nav, False)
        Assert.Equal("Ventes & parts", Relues.mBornes)
        Assert.True(MyBornes.Instance.Remove("Ventes & parts"), "remove")
    End Sub

    <Fact>
    Public Sub SvgDUnTitreEtDUnTexteAvecEsperluette()
        Dim Svg As String = MySVG.Entete(200, 100, "Ventes & parts") &
            MySVG.GetTEXT("Nord & Sud" & Chr(10) & "a < b", Color.Black, New Font("Arial", 10, FontStyle.Underline Or FontStyle.Strikeout), New RectangleF(0, 0, 200, 100)) &
            MySVG.EndSVG()

        Dim Doc As XDocument = XDocument.Load(XmlReader.Create(New StringReader(Svg), New XmlReaderSettings With {.DtdProcessing = DtdProcessing.Ignore}))
        Dim ns As XNamespace = "http://www.w3.org/2000/svg"
        Assert.Equal("Ventes & parts", Doc.Root.Element(ns + "desc").Value)
        Dim Lignes As String() = Doc.Root.Descendants(ns + "tspan").Select(Function(T) T.Value).ToArray
        Assert.Equal(New String() {"Nord & Sud", "a < b"}, Lignes)
        Assert.Contains("text-decoration:underline line-through", Doc.Root.Element(ns + "g").Attribute("style").Value)
    End Sub

    <Fact>
    Public Sub ListeDesTextesPredefinisAvecUnFichierAbime()
        Dim D As String = Bibliotheque()
        File.WriteAllText(Path.Combine(D, "TexteSimple.Abime.xml"), "<TexteSimple><Nom>Abime</")
        Try
            Dim Liste As List(Of String) = MyTexteSimple.GetListe(True)
            Assert.Contains("Abime", Liste)
            Assert.Equal(Liste.Count, MyTexteSimple.GetListeImages().Count)
        Finally
            File.Delete(Path.Combine(D, "TexteSimple.Abime.xml"))
            MyTexteSimple.GetListe(True)
        End Try
    End Sub

    <Fact>
    Public Sub TitreAvecUneDateRedessineGardeSaMacro()
        ' A chart title drawn at its place keeps its placeholder for the next draw and for saving; a text handed in is drawn.
        Dim T As New MyTexte(False) With {.MacroTexte = "Annee &annee"}
        Using B As New Bitmap(200, 100), G As Graphics = Graphics.FromImage(B)
            T.DrawTitre(G, 100, 50)
            Assert.Equal("Annee &annee", T.MacroTexte)
            Assert.Equal("Annee " & Now.Year, T.Texte)
            T.DrawTitre(G, "Autre", 100, 50)
            Assert.Equal("Autre", T.Texte)
        End Using
    End Sub

End Class
