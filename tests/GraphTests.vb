Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Data
Imports Selrazo.Graph
Imports Selrazo.Parseur
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Charts: PROC GRAPH through ClasseGPLOT, .mmg files, image export and undo. The graphs keep
''' their libraries and styles in the shared module Déclarations, hence the Config collection.
''' </summary>
<Collection("Config")>
Public Class GraphTests

    ''' <summary>
    ''' Points the program's folder and the WORK, TEMP and COULEURS libraries at a new empty
    ''' folder, in the culture the program runs in.
    ''' </summary>
    Friend Shared Function Bibliotheque() As String
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoGraph_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        For Each L As String In New String() {"WORK", "TEMP", "COULEURS"}
            Déclarations.CONFIG.GENERAL.mLibs.Remove(L)
            Déclarations.CONFIG.GENERAL.mLibs.Add(L, D)
        Next
        Return D
    End Function

    ''' <summary>
    ''' WORK.ventes: a year X and two sales columns A and B.
    ''' </summary>
    Friend Shared Sub TableVentes(ByVal D As String)
        Dim Vars As New MyVariables
        Vars.Add("X", MyVariable.TypeDeVariable.[Double], "0", "")
        Vars.Add("A", MyVariable.TypeDeVariable.[Double], "0", "")
        Vars.Add("B", MyVariable.TypeDeVariable.[Double], "0", "")
        Dim T As New MyTable
        T.NouveauFichier = Path.Combine(D, "ventes.selrazo")
        For Each Ligne As String() In New String()() {New String() {"2001", "10", "4"}, New String() {"2002", "12", "7"}, New String() {"2003", "9", "11"}}
            Vars.SetValues(Ligne)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' The lines of a PROC GRAPH block, run as ClasseLangage.ProcGRAPH runs them.
    ''' </summary>
    Friend Shared Sub ProcGraph(ByVal GR As GraphControl, ByVal ParamArray Lignes As String())
        MyCONFIG.LoadProcedures()
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GRAPH").Clone(), MyProc)
        Options.AddLignes(Lignes)
        Dim Proc As New ClasseGPLOT(GR)
        Proc.SetProcOptions(Options)
    End Sub

    <Fact>
    Public Sub ProcGraphConstruitEtEnregistreLeGraphique()
        Dim D As String = Bibliotheque()
        TableVentes(D)
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "MinMax XMin=2000 XMax=2004 YMin=0 YMax=14",
                      "Series Type=Barre Table=WORK.ventes Vars=A,B VarX=X",
                      "Barres Width=0.4 IsValueLabel",
                      "SeriesLegend IsLegende X=300 Y=40",
                      "Titre Texte='Ventes' X=200 Y=20",
                      "SaveAs Fichier=WORK.ventes PNG MMG Width=400 Height=300")
        Dim Barres As MyBarre = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre)
        Assert.Equal(2, Barres.mSeries.mSeries.Count)
        Assert.Equal(0.4, Barres.mWidth, 3)
        Assert.True(Barres.IsValuesLabel)
        Assert.Equal(New Point(300, 40), Barres.mLegend.mPosition)
        Assert.Equal("Ventes", CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre, 0), MyLabelTitre).Texte.MacroTexte)
        Using Image As New Bitmap(Path.Combine(D, "ventes.png"))
            Assert.Equal(New Size(400, 300), Image.Size)
        End Using
        Assert.True(File.Exists(Path.Combine(D, "ventes.mmg")))
    End Sub

    ''' <summary>
    ''' A point chart of PROC GRAPH in the built-in Point style draws its points (the style's markers were 0 by 0).
    ''' </summary>
    <Fact>
    Public Sub ProcGraphDessineLesPoints()
        Dim D As String = Bibliotheque()
        TableVentes(D)
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "MinMax XMin=2000 XMax=2004 YMin=0 YMax=14", "Series Type=Point Table=WORK.ventes Vars=A,B VarX=X",
                      "SaveAs Fichier=WORK.points PNG Width=400 Height=300")
        Dim Points As Integer = 0
        Using Image As New Bitmap(Path.Combine(D, "points.png"))
            ' The second series' fill of the built-in scheme, counted right of the legend, inside the frame.
            For x As Integer = 100 To Image.Width - 1
                For y As Integer = 0 To Image.Height - 1
                    If Image.GetPixel(x, y).ToArgb = Color.FromArgb(179, 205, 227).ToArgb Then Points += 1
                Next
            Next
        End Using
        Assert.True(Points > 150, Points.ToString)
    End Sub

    <Fact>
    Public Sub MmgEnregistrePuisRelu()
        Dim D As String = Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10",
                      "Series Type=Ligne XValues=1,2,3 YValues=2,5,3",
                      "Series Type=Barre YValues=4,6,8",
                      "Titre Texte='Essai'")
        Dim Fichier As String = Path.Combine(D, "essai.mmg")
        GR.Graph.SaveAs(Fichier)

        Dim Relu As New GraphControl
        Relu.OuvrirGraph(Fichier)
        Dim G As MyGraph = Relu.Graph
        Assert.Equal(New PointF(0, 0), G.Min)
        Assert.Equal(New PointF(4, 10), G.Max)
        Dim L As MyLigne = CType(G.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne)
        Assert.Equal("2,5,3", CType(L.mSeries.mSeries.Item("Serie_1"), Selrazo.Utilities.MySerie).GetListeValues)
        Assert.Equal("1,2,3", L.mSeries.mX.GetListeValues)
        Assert.Equal(3, CType(G.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre).mSeries.mSeries.Item("Serie_1").Count)
        Assert.Equal("Essai", CType(G.mItems.GetGraphItem(IGraphItem.TypeItem.Titre, 0), MyLabelTitre).Texte.MacroTexte)
    End Sub

    ''' <summary>
    ''' A series' colour, border and marker schemes come back from the .mmg file as they were saved (the colours
    ''' came after the default ones, the borders and markers were not read).
    ''' </summary>
    <Fact>
    Public Sub MmgRelitLesSchemasDeLaSerie()
        Dim D As String = Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10", "Series Type=Point XValues=1,2,3 YValues=2,5,3")
        Dim P As MyPoint = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Point, 0), MyPoint)
        P.Schema = New Selrazo.Utilities.Schemas.MySchemaCouleur("Mosaique")
        Dim Bords As New Selrazo.Utilities.Schemas.MySchemaBord(False)
        Dim Bord As New Selrazo.Utilities.Dessin.MyBord
        Bord.Color1 = Color.Red
        Bords.Add(Bord)
        P.SchemaBordure = Bords
        Dim Puces As New Selrazo.Utilities.Schemas.MySchemaPuce(False)
        Puces.Add(CType(Selrazo.Utilities.Dessin.MyPuces.Instance("Vierge").Clone, Selrazo.Utilities.Dessin.MyPuce))
        P.SchemaPuce = Puces
        Dim Fichier As String = Path.Combine(D, "schemas.mmg")
        GR.Graph.SaveAs(Fichier)

        Dim Relu As New GraphControl
        Relu.OuvrirGraph(Fichier)
        P = CType(Relu.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Point, 0), MyPoint)
        Assert.Equal(8, P.Schema.Count)
        Assert.Equal(Color.FromArgb(141, 211, 199).ToArgb, P.GetBack(0).Interieur.Col1.ToArgb)
        Assert.True(P.SchemaBordure.Egale(Bords))
        Assert.True(P.SchemaPuce.Egale(Puces))
    End Sub

    ''' <summary>
    ''' A pie narrower than a pixel (a radius of 0,01) hands the graphics back as it found them, so what is drawn after it
    ''' is neither shifted nor clipped (it left them moved to its frame and clipped to it).
    ''' </summary>
    <Fact>
    Public Sub CamembertMinusculeRendLeDessinIntact()
        TableVentes(Bibliotheque())
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "Series Type=Pie Table=WORK.ventes Vars=A VarX=X", "Pie Rayon=0.01")
        Dim Pie As MyPie = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Pie, 0), MyPie)
        Using B As New Bitmap(400, 300), G As Graphics = Graphics.FromImage(B)
            Pie.Draw(G)
            Assert.True(G.Transform.IsIdentity)
            Assert.True(G.Clip.IsInfinite(G))
        End Using
    End Sub

    <Fact>
    Public Sub ExportPngALaTailleDemandee()
        Dim D As String = Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10", "Series Type=Barre YValues=9,9,9")
        Dim G As MyGraph = GR.Graph
        Dim Taille As New Size(G.BMP_WIDTH, G.BMP_HEIGHT)
        Dim Fichier As String = Path.Combine(D, "export.png")
        G.SaveBMP(Fichier, ImageFormat.Png, 320, 200)
        Using Image As New Bitmap(Fichier)
            Assert.Equal(New Size(320, 200), Image.Size)
            ' The middle bar stands in the middle of the picture, drawn in its scheme colour.
            Assert.NotEqual(Color.White.ToArgb, Image.GetPixel(160, 120).ToArgb)
        End Using
        Assert.Equal(Taille, New Size(G.BMP_WIDTH, G.BMP_HEIGHT))
    End Sub

    <Fact>
    Public Sub UneOptionFautiveArreteLaProcedure()
        Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        Dim Ex As InvalidCastException = Assert.Throws(Of InvalidCastException)(Sub() ProcGraph(GR, "Series Type=Barre YValues=1,2", "Select Type=Barre Groupe=3", "Series Type=Ligne YValues=3,4"))
        Assert.Contains("Option SELECT", Ex.Message)
        Assert.Contains("N°3 n'existent pas", Ex.Message)
        ' The options before the faulty one were applied, the ones after it were not.
        Assert.True(GR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Barre, 0))
        Assert.False(GR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Ligne, 0))
        ' A series needs values, from a table or given in the option.
        Ex = Assert.Throws(Of InvalidCastException)(Sub() ProcGraph(GR, "Series Type=Ligne"))
        Assert.Contains("VAR", Ex.Message)
    End Sub

    ''' <summary>
    ''' Automatic axis labels without GROUPE are selected, as the labels of FROM and TO are, so the option
    ''' that follows styles them and not the bars before them.
    ''' </summary>
    <Fact>
    Public Sub EtiquettesAutomatiquesSelectionnees()
        Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=50", "Series Type=Barre YValues=10,20,30",
                      "LabelAxe Type=LabelOrdonnee IsAuto", "SeriesBack Color1=Red")
        Dim Labels As MyGraphItems = GR.Graph.mItems.GetGraphItems(IGraphItem.TypeItem.LabelOrdonnee)
        Assert.Equal(Color.Red.ToArgb, Labels(Labels.Count - 1).ArrierePlan.Interieur.Col1.ToArgb)
        Assert.NotEqual(Color.Red.ToArgb, GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0).ArrierePlan.Interieur.Col1.ToArgb)
    End Sub

    <Fact>
    Public Sub AnnulerPuisRetablir()
        Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "Series Type=Barre YValues=1,2")
        GR.Graph.SaveSnapshot()
        ProcGraph(GR, "Series Type=Ligne XValues=1,2 YValues=3,4")
        GR.Graph.SaveSnapshot()
        GR.Undo()
        Assert.False(GR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Ligne, 0))
        Assert.True(GR.Graph.mItems.GroupeExiste(IGraphItem.TypeItem.Barre, 0))
        Assert.True(GR.Graph.RedoEnabled)
        GR.Redo()
        Dim L As MyLigne = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne)
        Assert.Equal("3,4", CType(L.mSeries.mSeries.Item("Serie_1"), Selrazo.Utilities.MySerie).GetListeValues)
    End Sub

    ''' <summary>
    ''' A line whose markers went from a symbol back to a disc keeps the symbol aside, and one whose symbol box is
    ''' ticked has none loaded: saved as .mmg, the line is reopened (it was left out of the file), and an undo brings
    ''' back the line and the title after it (the symbol's bytes were written under the other flag, and the records
    ''' after them were read at a wrong place).
    ''' </summary>
    <Fact>
    Public Sub PucesSansSymboleEnregistreesEtAnnulees()
        Dim D As String = Bibliotheque()
        Dim Mis As New Selrazo.Utilities.Formats.MIS.MyMIS
        Mis.SaveSymbol(Path.Combine(D, "marque.mis"), Selrazo.Utilities.Symboles.MySymbole.Open("MissingFile", True))
        For Each Puce As String In New String() {"Puces Puce=Disque", "Puces Symbole=WORK.marque"}
            Dim GR As New GraphControl
            GR.NouveauGraph()
            ProcGraph(GR, "MinMax XMin=0 XMax=4 YMin=0 YMax=10", "Series Type=Ligne XValues=1,2,3 YValues=2,5,3",
                          "Puces Symbole=WORK.marque", Puce, "Titre Texte='Essai'")
            Dim Ligne As MyLigne = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne)
            If Ligne.Puce.IsSymbol Then Ligne.Puce.Symbol = Nothing
            GR.Graph.SaveAs(Path.Combine(D, "puces.mmg"))
            Dim Enregistre As New GraphControl
            Enregistre.OuvrirGraph(Path.Combine(D, "puces.mmg"))
            Assert.Equal(Ligne.Puce.IsSymbol, CType(Enregistre.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne).Puce.IsSymbol)
            GR.Graph.SaveSnapshot()
            ProcGraph(GR, "Series Type=Barre YValues=1,2")
            GR.Graph.SaveSnapshot()
            GR.Undo()
            Dim Relue As MyLigne = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Ligne, 0), MyLigne)
            Assert.Equal(Ligne.Puce.IsSymbol, Relue.Puce.IsSymbol)
            Assert.Equal("Essai", CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre, 0), MyLabelTitre).Texte.MacroTexte)
        Next
    End Sub

    <Fact>
    Public Sub EditeurEnregistreParSonMenuFichier()
        Dim D As String = Bibliotheque()
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "Series Type=Barre YValues=2,3")
        Dim F As New Formes.Proprietes.GraphEditeur(GR.Graph)
        F.Show()
        Dim Fichier As String = Path.Combine(D, "editeur.mmg")
        F.GR.Graph.Fichier = Fichier
        Dim Menu As ToolStripMenuItem = CType(F.MainMenuStrip.Items(0), ToolStripMenuItem)
        ' Enregistrer sits at the position MenuFichier_Click saves on, the export formats under
        ' Exporter.
        Menu.ShowDropDown()
        Menu.DropDownItems(2).PerformClick()
        Assert.True(File.Exists(Fichier))
        Assert.Equal(5, CType(Menu.DropDownItems(5), ToolStripMenuItem).DropDownItems.Count)
        F.Close()
    End Sub

    <Fact>
    Public Sub ProprietesDesPointsMontrentLeurApercu()
        Bibliotheque()
        Dim F As New Formes.Proprietes.MyPointProprietes(New MyPoint)
        F.Show()
        Dim P As Control = F.Controls.Find("P", True)(0)
        Using B As New Bitmap(P.Width, P.Height)
            P.DrawToBitmap(B, New Rectangle(0, 0, P.Width, P.Height))
            Dim Couleurs As New HashSet(Of Integer)
            For x As Integer = 0 To B.Width - 1 Step 4
                For y As Integer = 0 To B.Height - 1 Step 4
                    Couleurs.Add(B.GetPixel(x, y).ToArgb)
                Next
            Next
            ' The sample series are drawn in the scheme's colours over the frame.
            Assert.True(Couleurs.Count > 3)
        End Using
        F.Close()
    End Sub

End Class
