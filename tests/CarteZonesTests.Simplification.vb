Imports System.Globalization
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Xunit

''' <summary>
''' The simplification at a tolerance of 0, PROC MIFTOMSH of a MIF ending on a multiple polyline, through
''' the fixture of CarteZonesTests.
''' </summary>
Partial Public Class CarteZonesTests

    ''' <summary>
    ''' Zones > Simplification with a tolerance of 0 on a ring of 20 points in decimal degrees: every point is kept (the
    ''' search for the farthest point measured the first point too, a little above 0 by rounding: stack overflow).
    ''' </summary>
    <Fact>
    Public Sub SimplificationAToleranceNulle()
        Dim Anneau As String = String.Join("|", Enumerable.Range(0, 21).Select(Function(a) String.Format(CultureInfo.InvariantCulture, "{0:0.######} {1:0.######}", 7 + Math.Cos((a Mod 20) * 0.3), 47 + Math.Sin((a Mod 20) * 0.3))))
        MyMenuManager.MenuOuvreMSH(MSH("anneau", "CODE Char(4)", {"Region  1|  21|" & Anneau}, {"""A"""}))
        Reponses(GetType(Formes.Transformations.MyDouglasPeuker)) =
            Sub(F)
                Champ(Of Label)(F, "Fond").Text = System.IO.Path.Combine(Dossier, "anneau0.msh")
                Champ(Of Control)(F, "Tolerance").Text = "0"
                Champ(Of CheckBox)(F, "IsOuvre").Checked = True
                Champ(Of System.Windows.Forms.Button)(F, "Button1").PerformClick()
            End Sub
        CarteCouchesTests.Clic(MenuZones, 7)

        Assert.Empty(Messages)
        Assert.EndsWith("anneau0.msh", CC.mCarte.FichierSourceMSH)
        Assert.Equal(21, CType(CC.mCarte.Item(0), Base.MyCarte).mPts(0).mOp.Count)
    End Sub

    ''' <summary>
    ''' MIF to MSH of a polyline then a multiple polyline of two parts, the file's last object, without Pen lines: both
    ''' arcs are converted, the second with its two parts (the line after its last point was read past the end of the
    ''' file: Object reference).
    ''' </summary>
    <Fact>
    Public Sub MifToMshFinissantParUnePolyligneMultiple()
        MyMenuManager.MenuOuvreMSH(MSH("plm", "CODE Char(4)", {"Pline 3|2 47|3 47.5|4 47|Pen (1,2,0)", "Pline Multiple 2|  3|2 46|3 46.5|4 46|  2|5 46|6 46.5"}, {"""L1""", """L2"""}))

        Dim Couche = CType(CC.mCarte.mListeCouches("plm"), Couches.MyCoucheFactory)
        Assert.Equal(2, Couche.Count)
        Assert.Equal(2, CType(Couche(1), Couches.MyReseau).mPts.Count)
    End Sub

End Class
