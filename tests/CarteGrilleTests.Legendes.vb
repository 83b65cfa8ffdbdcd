Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Xunit

''' <summary>
''' The legends of a map's classes, in the grid map of CarteGrilleTests (TYPE: A, B, A, B, A and one empty value).
''' </summary>
Partial Public Class CarteGrilleTests

    ''' <summary>
    ''' The legend of the classes of TYPE sorted by category, its missing-value entry last: it draws, in list order (the
    ''' entry with no category turned the sort off, and the categories, compared with the list positions, threw).
    ''' </summary>
    <Fact>
    Public Sub LegendeTrieeParCategorieAvecValeurManquante()
        Dim Classes As New Base.Discretisation.MyIntervals(CC.mCarte, "TYPE", False)
        Dim Legende As Legendes.MyLegends = Classes.mLegends
        Legende.Tri = Legendes.MyLegends.TypeDeTri.Categorie
        Using B As New Bitmap(400, 300), G As Graphics = Graphics.FromImage(B)
            Legende.Draw(G)
        End Using
        Assert.Equal({0, 1, 2}, Legende.OrderDraw.Cast(Of Integer))
    End Sub

    ''' <summary>
    ''' A legend chart saved as the chart editor saves it on OK, taken up by a legend of the classes of TYPE that holds no
    ''' chart yet (a copy of the legend, or one read from a map file): the legend reads the saved chart and draws it (the
    ''' chart it read was dropped, and the redraw threw).
    ''' </summary>
    <Fact>
    Public Sub GraphiqueDeLegendeEnregistreRelu()
        Dim Classes As New Base.Discretisation.MyIntervals(CC.mCarte, "TYPE", False)
        Dim Enregistre As New Selrazo.Graph.MyGraph With {.BMP_WIDTH = 200, .BMP_HEIGHT = 100}
        Classes.mGraphLegend.mFile = Path.Combine(Dossier, "radar.mmg")
        Enregistre.SaveAs(Classes.mGraphLegend.mFile)
        Classes.mGraphLegend.SetGraph(Classes)
        Assert.NotNull(Classes.mGraphLegend.MyGr)
        Assert.NotNull(Classes.mGraphLegend.mBMPGraph)
    End Sub

    ''' <summary>
    ''' The legend's background taken from the first background scheme, then its fill made red, and its properties
    ''' opened (the legend properties dialog): the dialog keeps the red fill that OK hands back (it selected the scheme
    ''' by its name, and the selection put the scheme's fill back).
    ''' </summary>
    <Fact>
    Public Sub ProprietesDeLegendeGardentLeFondModifie()
        Selrazo.Utilities.MyInstanceFactory.Instance(Selrazo.Utilities.MyInstanceFactory.TypeXMLObject.Background).Load()
        Dim Classes As New Base.Discretisation.MyIntervals(CC.mCarte, "TYPE", False)
        Dim Fond As Selrazo.Utilities.Dessin.MyBackground = Classes.mLegends.mLeg.Back
        Dim Schemas As Selrazo.Utilities.Dessin.MyBackgrounds = Selrazo.Utilities.Dessin.MyBackgrounds.Instance
        Fond.GetProprietesFromBackground(CType(Schemas.Item(Schemas.ToStrings(0)), Selrazo.Utilities.Dessin.MyBackground))
        Fond.Interieur.Col1 = Color.Red
        Using F As New Formes.Proprietes.LegendesProprietes(Classes, Classes.mLegends)
            F.Show()
            Assert.Equal(Schemas.ToStrings(0), CynorelFenetresTests.Controle(Of Control)(F, "SchCoul").Text)
            Assert.Equal(Color.Red.ToArgb, F.mLegend.mLeg.Back.Interieur.Col1.ToArgb)
        End Using
    End Sub

End Class
