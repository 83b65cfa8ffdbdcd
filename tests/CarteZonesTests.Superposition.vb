Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Xunit

''' <summary>
''' The toolbar's Données palette of a superposed layer, through the fixture of CarteZonesTests; legends
''' anchored at the map's right edge, through the fixture of CarteCouchesTests.
''' </summary>
Partial Public Class CarteZonesTests

    ''' <summary>
    ''' The map window left inactive (as 016's Cartes_Deactivate leaves it when the script window that made the maps opens
    ''' over it), a map on zonesv (with VAL), zones8 (without) opened over it, chosen in the toolbar's Couche list, then
    ''' the toolbar's Données palette: its grid shows zones8's table (it kept the map's, only the title changed).
    ''' </summary>
    <Fact>
    Public Sub DonneesDUneCoucheEnSuperposition()
        Dim Zones = Enumerable.Range(0, 4).Select(Function(i) Carre(2 + i, 47, 1)).ToArray
        Dim Fond = MSH("zonesv", "IDZ Char(4),HAB Float,VAL Float", Zones, Enumerable.Range(1, 4).Select(Function(i) """Z" & i & """," & i & ",10000").ToArray)
        Dim Couche = MSH("zones8", "IDZ Char(4),HAB Float", Zones.Take(2).ToArray, {"""K1"",1", """K2"",2"})
        CC.DeActivate()
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {Fond, Couche})
        CC.mCarte.mListeCouches("zones8").ActiverCouche()
        CC.AfficherPanelDonnees()
        Application.DoEvents()

        Dim Grille = Application.OpenForms.OfType(Of Formes.Tools.DonneesPanel).Single.Controls.OfType(Of Selrazo.Data.DonneeControl).Single
        Assert.Empty(Messages)
        Assert.EndsWith("zones8.selrazo", Grille.Fichier, StringComparison.OrdinalIgnoreCase)
        Assert.False(Grille.mTabs.Variables.VariableExiste("VAL"))
    End Sub

End Class

Partial Public Class CarteCouchesTests

    ''' <summary>
    ''' The zones with the towns over them, then Analyses > Diagrammes > Bâtons on SURFACE: the layers' legend and the
    ''' diagrams' legend, framed at the map's top right, paint their box whole on the map, its right border on the map's
    ''' last column (a pen's rectangle covers one column more than its width: the border was drawn past the map).
    ''' </summary>
    <Fact>
    Public Sub LegendesAncreesADroiteDansLaCarte()
        OuvreVilles()
        CType(CC.mCarte, Couches.MyCoucheFactory).ActiverCouche()
        Reponses(GetType(Formes.Dessin.Diagrammes.DiagrammeVSUP)) =
            Sub(F)
                CarteDonneesTests.Coche(F, "SURFACE")
                Clique(F, "Button1")
            End Sub
        CC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Batons)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        For Each L As Legendes.MyLegends In {CC.mCarte.mListeCouches.Legende, CC.mCarte.Graphs.Legend}
            Assert.Equal(Base.Divers.AncreEnum.HautDroite, L.Ancre)
            Assert.Equal(L.GetBounds, Trace(L))
            Assert.Equal(CC.mCarte.mWidth, L.GetBounds.Right)
        Next
    End Sub
End Class
