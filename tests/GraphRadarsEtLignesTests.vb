Imports System.IO
Imports Selrazo.Graph
Imports Xunit

''' <summary>
''' Charts: radars, lines and points as PROC GRAPH and the chart window use them, and the style files of the
''' COULEURS library they are named after.
''' </summary>
<Collection("Config")>
Public Class GraphRadarsEtLignesTests

    ''' <summary>
    ''' A second series shorter than the axes (YValues2 is not counted against XValues) is drawn, its missing values
    ''' at the centre.
    ''' </summary>
    <Fact>
    Public Sub RadarAvecUneSerieCourteEstDessine()
        Dim D As String = GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "Series Type=Radar XValues=A,B,C,D,E YValues=4,3,2,5,1 YValues2=1,2,3",
                             "SaveAs Fichier=WORK.radar PNG Width=300 Height=300")
        Assert.True(File.Exists(Path.Combine(D, "radar.png")))
    End Sub

    ''' <summary>
    ''' A user style file that is not XML is no style of that name: the list of styles goes on without it.
    ''' </summary>
    <Fact>
    Public Sub UnFichierDeStyleIllisibleNEstPasUnStyle()
        Dim D As String = GraphTests.Bibliotheque()
        For Each Espace As String In {"Graph.Ligne.", "Graph.Axe.", "Graph.Point.", "Graph.Radar.", "Graph.Slice."}
            File.WriteAllText(Path.Combine(D, Espace & "Casse.xml"), "<Ligne><Back>")
        Next
        Assert.False(MyLigne.NomExist("Casse"))
        Assert.False(MyOrdonnee.NomExist("Casse"))
        Assert.False(MyPoint.NomExist("Casse"))
        Assert.False(MyRadar.NomExist("Casse"))
        Assert.False(MySlice.NomExist("Casse"))
    End Sub

    ''' <summary>
    ''' Every point of a drawn line can be picked, the first one too; once the mouse has left it, a move measures from
    ''' (0,0) rather than failing.
    ''' </summary>
    <Fact>
    Public Sub LePremierPointDUneLigneSeChoisit()
        GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10", "Series Type=Ligne XValues=1,2,3 YValues=2,5,3", "GrilleY Values=2,5",
                             "SaveAs Fichier=WORK.ligne PNG Width=400 Height=300")
        Dim L As MyLigne = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne)
        Assert.True(L.IsOnObject((L.CoordX(1) + L.RectCentre.X) / L.Rapport.X, (L.CoordY(2) + L.RectCentre.Y) / L.Rapport.Y))
        Assert.False(L.IsOnObject(0, 0))
        Assert.Equal(New PointF, L.GetFirstPoint())
        Dim O As MyOrdonnee = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ordonnee, 0), MyOrdonnee)
        Assert.False(O.IsOnObject(0, 0))
        Assert.Equal(New PointF, O.GetFirstPoint())
    End Sub

    ''' <summary>
    ''' A point item made by its style's name, before any series is set, is drawn.
    ''' </summary>
    <Fact>
    Public Sub UnPointSansSerieEstDessine()
        Dim D As String = GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        Dim P As New MyPoint("Defaut")
        P.IsValuesLabel = True
        GR.Graph.AddItem(P)
        GraphTests.ProcGraph(GR, "SaveAs Fichier=WORK.point PNG Width=300 Height=300")
        Assert.True(File.Exists(Path.Combine(D, "point.png")))
    End Sub

    ''' <summary>
    ''' Undo gives the line back with its labels switched off, as they were.
    ''' </summary>
    <Fact>
    Public Sub AnnulerRendUneLigneAvecSesEtiquettes()
        GraphTests.Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        GraphTests.ProcGraph(GR, "Series Type=Ligne XValues=1,2 YValues=3,4")
        Dim L As MyLigne = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne)
        L.IsValuesLabel = False
        L.IsAbscisseLabel = False
        GR.Graph.SaveSnapshot()
        GraphTests.ProcGraph(GR, "Series Type=Barre YValues=1,2")
        GR.Graph.SaveSnapshot()
        GR.Undo()
        L = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne)
        Assert.False(L.IsValuesLabel)
        Assert.False(L.IsAbscisseLabel)
    End Sub

End Class
