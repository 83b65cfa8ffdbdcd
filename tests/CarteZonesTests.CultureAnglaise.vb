Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The simplification's tolerance in the en-US culture, through the fixture of CarteZonesTests; GPS points
''' imported from a table of the program, through the fixture of CartePointsTests.
''' </summary>
Partial Public Class CarteZonesTests

    ''' <summary>
    ''' Zones > Simplification in the en-US culture, a tolerance of "1.5" pixels, on a 2-degree square whose south side
    ''' bends in by about 5 pixels: the bend is kept (the dot became a comma, read there as a thousands separator:
    ''' 15 pixels, and the bend went).
    ''' </summary>
    <Fact>
    Public Sub SimplificationToleranceDecimaleEnCultureAnglaise()
        MyMenuManager.MenuOuvreMSH(MSH("coude", "CODE Char(4)", {"Region  1|  6|4 44|5 44.012|6 44|6 46|4 46|4 44"}, {"""A"""}))
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Reponses(GetType(Formes.Transformations.MyDouglasPeuker)) =
            Sub(F)
                Champ(Of Label)(F, "Fond").Text = System.IO.Path.Combine(Dossier, "coude1.msh")
                Champ(Of Control)(F, "Tolerance").Text = "1.5"
                Champ(Of CheckBox)(F, "IsOuvre").Checked = True
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        CarteCouchesTests.Clic(MenuZones, 7)

        Assert.Empty(Messages)
        Assert.EndsWith("coude1.msh", CC.mCarte.FichierSourceMSH)
        Dim Contour As MyTriPointArray = CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp
        Assert.Contains(Enumerable.Range(0, Contour.Count), Function(i) Contour(i).Y > 44.005 AndAlso Contour(i).Y < 44.02)
    End Sub

End Class

Partial Public Class CartePointsTests

    ''' <summary>
    ''' GPS > Importer des points GPS from releves.selrazo, the table the converter made of a MIF of LONGITUDE and
    ''' LATITUDE: the points' layer is named "releves" (the last four characters were cut: "releves.sel").
    ''' </summary>
    <Fact>
    Public Sub PointsGPSImportesDUneTableSelrazo()
        File.WriteAllLines(Path.Combine(Dossier, "releves.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 2",
                           "  LONGITUDE Float", "  LATITUDE Float", "Data", "", "Point 2.5 47.5", "Point 3.5 46.5"})
        File.WriteAllLines(Path.Combine(Dossier, "releves.mid"), {"2.5,47.5", "3.5,46.5"})
        MSH("releves")
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        ' Longitudes and latitudes, as the Coordinates menu sets them.
        CC.mCarte.Projection = CType(Declarations.Projections.ProjByID(1000).Clone, IProjection)
        CC.mCarte.Projection.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        Reponses(GetType(Formes.Transformations.MyImportGPS)) =
            Sub(F)
                Champ(Of Control)(F, "Fichier").Text = Path.Combine(Dossier, "releves.selrazo")
                Champ(Of Control)(F, "Longitude").Text = "LONGITUDE"
                Champ(Of Control)(F, "Latitude").Text = "LATITUDE"
                Clique(F, "Button6")
                Clique(F, "Button2")
            End Sub
        Dim Propose As String = Nothing
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                Propose = Champ(Of Control)(F, "Nom").Text
                Clique(F, "Button2")
            End Sub
        CC.ImportGPS()

        Assert.Empty(Messages)
        Assert.Equal("releves", Propose)
        Assert.Equal(2, CType(CC.mCarte.mListeCouches("releves"), Couches.MyCoucheFactory).Count)
    End Sub

End Class
