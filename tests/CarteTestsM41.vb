Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' Issue 79: the simplification's tolerance in the en-US culture, through the fixture of CarteTestsM17.
''' </summary>
Partial Public Class CarteTestsM17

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
        CarteCouchesM6.Clic(MenuZones, 7)

        Assert.Empty(Messages)
        Assert.EndsWith("coude1.msh", CC.mCarte.FichierSourceMSH)
        Dim Contour As MyTriPointArray = CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp
        Assert.Contains(Enumerable.Range(0, Contour.Count), Function(i) Contour(i).Y > 44.005 AndAlso Contour(i).Y < 44.02)
    End Sub

End Class
