Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Xunit

''' <summary>
''' The diagrams' legends and the titles of a map placed by the dock manager, in
''' the map window of CarteCouchesTests: the diagram legend of a reopened .mic, the circles' size legend and a title at
''' their anchors.
''' </summary>
Partial Public Class CarteCouchesTests

    ''' <summary>Analyses > Diagrammes > Cercles proportionnels on the zones, SURFACE ticked.</summary>
    Private Sub CerclesDeLaSurface()
        Reponses(GetType(Formes.Dessin.Diagrammes.DiagrammeVSUP)) =
            Sub(F)
                CarteDonneesTests.Coche(F, "SURFACE")
                Clique(F, "Button1")
            End Sub
        CC.Analyse(Couches.Diagrammes.MyGraphs.TypeDiagramme.Disques)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    ''' <summary>
    ''' Proportional circles saved as .mic and opened again (Fichier > Ouvrir > Ouvrir une carte): the diagram legend at
    ''' the map's top right is drawn again as it was (the map's redraw drew the diagrams, not their legends).
    ''' </summary>
    <Fact>
    Public Sub LegendeDesDiagrammesDUneMICRouverte()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CerclesDeLaSurface()
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Dim Fichier As String = Path.Combine(Dossier, "carte9.mic")
        CC.mCarte.SavePathSELRAZO(False)
        CC.mCarte.SaveXML(Fichier)
        CC.mCarte = Nothing
        MyMenuManager.MenuOuvreCARTE(Fichier)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim R As Rectangle = CC.mCarte.Graphs.Legend.GetBounds
        Assert.True(Differences(New Bitmap(Avant.Width, Avant.Height), Avant, R) > 50)
        Assert.Equal(0, Differences(Avant, CC.mCarte.GetBitmap(False), R))
    End Sub

    ''' <summary>
    ''' The circles' size legend, anchored HautGauche, drawn whole against the map's top left corner (it was centred on
    ''' the corner, three quarters off the map).
    ''' </summary>
    <Fact>
    Public Sub LegendeDesCerclesAsonAncre()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        CerclesDeLaSurface()
        Dim R As Rectangle = CC.mCarte.Graphs.GraphLegend.GetBounds
        Assert.Equal(Point.Empty, R.Location)
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), New Rectangle(R.Width \ 2, R.Height \ 2, R.Width \ 2, R.Height \ 2)) > 50)
    End Sub

    ''' <summary>
    ''' Carte > Titres, Ajouter: 500 by 60, Ancrage HautDroite, applied and closed: the title against the map's top right
    ''' corner, drawn there (it was centred on the corner 0,0, whatever its anchor).
    ''' </summary>
    <Fact>
    Public Sub TitreAsonAncre()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Reponses(GetType(Formes.Dessin.Titres.DessinTitres)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Titres.DessinTitre)) =
                    Sub(T)
                        CynorelFenetresTests.Controle(Of ComboBox)(T, "TAncre").SelectedItem = "HautDroite"
                        CynorelFenetresTests.Controle(Of NumericUpDown)(T, "Largeur").Value = 500
                        CynorelFenetresTests.Controle(Of NumericUpDown)(T, "Hauteur").Value = 60
                        Clique(T, "Button5")
                    End Sub
                Clique(F, "Button1")
                Clique(F, "Button4")
            End Sub
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Clic(MenuCarte, 2)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Cadre As Rectangle = CC.mCarte.mTitre2.Single.GetBounds
        Assert.Equal(New Rectangle(CC.mCarte.mWidth - 500, 0, 500, 60), Cadre)
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), Cadre) > 100)
    End Sub
End Class
