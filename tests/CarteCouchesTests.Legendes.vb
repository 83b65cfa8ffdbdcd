Imports System.Drawing
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The legends and the anchored items of a map placed by the dock manager,
''' in the map window of CarteCouchesTests: a legend at its anchor, below the one before it at that anchor, and the block
''' an item leaves drawn again without the group's box.
''' </summary>
Partial Public Class CarteCouchesTests

    ''' <summary>The box of the pixels a legend paints, drawn alone on a transparent image twice the map's width.</summary>
    Private Function Trace(ByVal L As Legendes.MyLegends) As Rectangle
        Using B As New Bitmap(2 * CC.mCarte.mWidth, CC.mCarte.mHeight), G As Graphics = Graphics.FromImage(B)
            L.Draw(G)
            Dim P = Enumerable.Range(0, B.Width * B.Height).Where(Function(i) B.GetPixel(i Mod B.Width, i \ B.Width).A > 0).ToList
            Return Rectangle.FromLTRB(P.Min(Function(i) i Mod B.Width), P.Min \ B.Width, P.Max(Function(i) i Mod B.Width) + 1, P.Max \ B.Width + 1)
        End Using
    End Function

    ''' <summary>
    ''' Couches > Flux > Ajouter des flux on the towns: the flows' legend and the layers' legend, both anchored HautDroite,
    ''' drawn against the map's right edge, the flows' one below the other (both were drawn at the top left, the layers'
    ''' legend over the first flow classes); the map shows the flows' legend where it draws itself.
    ''' </summary>
    <Fact>
    Public Sub LegendesEmpileesAleurAncre()
        OuvreVilles()
        TableDeFlux(Dossier, "60", "30", "20", "10")
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Reponses(GetType(Formes.Variables.MMTChoixFlux)) = ChoixFlux()
        Clic(MenuCouches, 4, 0)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim LegCouches As Rectangle = Trace(CC.mCarte.mListeCouches.Legende)
        Dim LegFlux As Rectangle = Trace(CType(CC.mCarte.mListeCouches("flux"), Couches.MyFlux).Intervals.mLegends)
        ' Against the right edge, inside the map; one under the other.
        For Each R As Rectangle In {LegCouches, LegFlux}
            Assert.InRange(R.Right, CC.mCarte.mWidth - 30, CC.mCarte.mWidth)
        Next
        Assert.InRange(LegCouches.Top, 0, 5)
        Assert.True(LegFlux.Top >= LegCouches.Bottom, LegCouches.ToString & " " & LegFlux.ToString)
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), LegFlux) > LegFlux.Width)
    End Sub

    ''' <summary>
    ''' The scale bar and the north arrow at HautGauche, then Carte > Échelle made floating: the arrow goes up to the
    ''' corner the bar left, drawn alone (it was left in place in a group layer of the anchor, inside the group's box).
    ''' </summary>
    <Fact>
    Public Sub EchelleQuitteSonAncreSansBoite()
        OuvreVilles()
        CC.mCarte.Projection = CType(Declarations.Projections.ProjByID(1000).Clone, IProjection)
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Dim Echelle = Sub(A As String)
                          Reponses(GetType(Formes.Proprietes.DefEchelle)) =
                              Sub(F)
                                  CynorelFenetresTests.Controle(Of CheckBox)(F, "IsEchelle").Checked = True
                                  CynorelFenetresTests.Controle(Of Control)(F, "VMax").Text = "1"
                                  CynorelFenetresTests.Controle(Of ComboBox)(F, "Ancrage").SelectedItem = A
                                  Clique(F, "Button3")
                              End Sub
                          Clic(MenuCarte, 15)
                      End Sub
        Echelle("HautGauche")
        Reponses(GetType(Formes.Transformations.FlecheNord)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of CheckBox)(F, "IsAffiche").Checked = True
                CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Hauteur").Value = 40
                Clique(F, "Button1")
            End Sub
        Clic(MenuCarte, 16)
        Echelle("Flottant")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' The rose's lower right quarter, centred in the 126 px corner; below it, where the rose and the box were, the
        ' map as it was.
        Dim Apres As Bitmap = CC.mCarte.GetBitmap(False)
        Assert.True(Differences(Avant, Apres, New Rectangle(64, 64, 40, 40)) > 20)
        Assert.Equal(0, Differences(Avant, Apres, New Rectangle(0, 130, 140, 50)))
    End Sub
End Class
