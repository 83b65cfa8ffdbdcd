Imports System.Drawing.Imaging
Imports System.IO
Imports Selrazo.Graph
Imports Xunit

''' <summary>
''' Charts of PROC GRAPH: removing graphs, unreadable style files, bars sized by their bounds, copy and paste, a preset
''' named with an ampersand, and moving an item after a press beside it.
''' </summary>
<Collection("Config")>
Public Class GraphStylesEtObjetsTests

    ''' <summary>
    ''' Removing the active graph, or one before it, leaves the active index on a graph of the list (the index was
    ''' kept, so reading the selection threw or gave another graph).
    ''' </summary>
    <Fact>
    Public Sub SupprimerUnGraphiqueGardeUnGraphiqueActif()
        GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        Dim Graphes As New List(Of MyGraph)
        For i As Integer = 1 To 3
            GR.NouveauGraph()
            Graphes.Add(GR.Graph)
        Next
        GR.GraphCollec.Remove(2)
        Assert.Same(Graphes(1), GR.GraphCollec.SelectGraph)
        GR.GraphCollec.Remove(0)
        Assert.Equal(0S, GR.GraphCollec.ActiveIndex)
        Assert.Same(Graphes(1), GR.GraphCollec.SelectGraph)
    End Sub

    ''' <summary>
    ''' A style file of the library that is not well-formed XML counts as absent: the lists are built and the names
    ''' looked up (the parse error escaped, or the list read the Nothing that Open gave).
    ''' </summary>
    <Fact>
    Public Sub UnStyleIllisiblePasseCommeAbsent()
        Dim D As String = GraphTests.Bibliotheque()
        For Each Prefixe As String In {"Graph.Cadre.", "Legende.", "Graph.Barre.", "Graph.Axe.", "Graph.Cercle.", "Graph.Label.", "Graph.LabelAxe.", "Graph.Titre."}
            File.WriteAllText(Path.Combine(D, Prefixe & "Casse.xml"), "<Casse>")
        Next
        Assert.Contains("Casse", MyCadre.GetListe(True))
        Assert.Contains("Casse", MyLegend.GetListe(True))
        Assert.Contains("Casse", MyBarre.GetListe(True))
        Assert.False(MyAbscisse.NomExist("Casse"))
        Assert.False(MyCercle.NomExist("Casse"))
        Assert.False(MyLabel.NomExist("Casse"))
        Assert.False(MyLabelOrdonnee.NomExist("Casse"))
        Assert.False(MyLabelTitre.NomExist("Casse"))
        For Each F As String In Directory.GetFiles(D, "*Casse.xml")
            File.Delete(F)
        Next
        MyCadre.GetListe(True)
        MyLegend.GetListe(True)
        MyBarre.GetListe(True)
    End Sub

    ''' <summary>
    ''' Two series of bars side by side, each point given a width by BoundsValues, share the slot equally (the left
    ''' edge took the style's width and the right edge the bound, so the second bar covered most of the first).
    ''' </summary>
    <Fact>
    Public Sub BarresAvecLargeursSePartagentLaPlace()
        Dim D As String = GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "MinMax XMin=0 XMax=3 YMin=0 YMax=10", "Series Type=Barre XValues=1,2 YValues=9,9 YValues2=9,9 BoundsValues=1,1", "Barres Width=0.5")
        Dim Fichier As String = Path.Combine(D, "largeurs.png")
        GR.Graph.SaveBMP(Fichier, ImageFormat.Png, 400, 300)
        Dim Premiere, Seconde As Integer
        Using Image As New Bitmap(Fichier)
            For x As Integer = 0 To Image.Width - 1
                For y As Integer = 0 To Image.Height - 1
                    ' The fills of the first and second series in the built-in scheme.
                    Dim Couleur As Integer = Image.GetPixel(x, y).ToArgb
                    If Couleur = Color.FromArgb(251, 180, 174).ToArgb Then Premiere += 1
                    If Couleur = Color.FromArgb(179, 205, 227).ToArgb Then Seconde += 1
                Next
            Next
        End Using
        Assert.True(Premiere > 10000 And Math.Abs(Premiere - Seconde) < Premiere / 10, Premiere & " / " & Seconde)
    End Sub

    ''' <summary>
    ''' Copy and paste keep the bars' 3D ratio and the circles' value labels (the copies took the defaults).
    ''' </summary>
    <Fact>
    Public Sub CopierCollerGardeLeStyle()
        GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10", "Series Type=Barre YValues=4,6,8", "Series Type=Cercle XValues=1,2 YValues=3,5 BoundsValues=0.5,0.5")
        Dim Barres As MyBarre = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre)
        Dim Cercles As MyCercle = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Cercle, 0), MyCercle)
        Barres.Rapport3D = 20
        Cercles.IsValuesLabel = Not Cercles.IsValuesLabel
        For Each Objet As MyGraphItemFactory In New MyGraphItemFactory() {Barres, Cercles}
            GR.Graph.SelectedObject = Objet
            GR.CopierLesObjets()
            GR.CollerLesObjets()
        Next
        Assert.Equal(20, CType(GR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.Barre)(1), MyBarre).Rapport3D)
        Assert.Equal(Cercles.IsValuesLabel, CType(GR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.Cercle)(1), MyCercle).IsValuesLabel)
    End Sub

    ''' <summary>
    ''' A chart whose frame takes a preset saved as "Rouge &amp; Noir" is saved as .mmg and reopened (the name was
    ''' written unescaped, and the file could not be read back).
    ''' </summary>
    <Fact>
    Public Sub CadreNommeAvecEsperluetteRelu()
        Dim D As String = GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10", "Series Type=Barre YValues=4,6,8")
        CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre, 0), MyCadre).SaveXML("Rouge & Noir")
        Dim Fichier As String = Path.Combine(D, "nomme.mmg")
        GR.Graph.SaveAs(Fichier)
        Dim Relu As New GraphControl
        Relu.OuvrirGraph(Fichier)
        Assert.Equal("Rouge & Noir", CType(Relu.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Cadre, 0), MyCadre).Nom)
        Assert.Equal(3, CType(Relu.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre).mSeries.mSeries.Item("Serie_1").Count)
    End Sub

    ''' <summary>
    ''' An axis grid or a label series selected, then a press beside it: the move's translation is measured from
    ''' the empty point (the press left no item hit, and its index -1 was read).
    ''' </summary>
    <Fact>
    Public Sub DeplacerApresUnClicACoteNeLevePas()
        Dim D As String = GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10", "GrilleX Values=1,2,3", "Series Type=Label XValues=1,2 YValues=3,5 LabelValues=A,B")
        GR.Graph.SaveBMP(Path.Combine(D, "grille.png"), ImageFormat.Png, 400, 300)
        For Each Type As IGraphItem.TypeItem In {IGraphItem.TypeItem.Abscisse, IGraphItem.TypeItem.Label}
            Dim Objet As MyGraphItemFactory = GR.Graph.mItems.GetGraphItem(Type, 0)
            Assert.False(Objet.IsOnObject(-500, -500))
            GR.Graph.SelectedObject = Objet
            GR.GetTranslationObjet()
        Next
    End Sub

End Class
