Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Xunit

''' <summary>
''' An icon group filtered on a text variable and the catchment classes of several points,
''' in the map window of CarteCouchesTests.
''' </summary>
Partial Public Class CarteCouchesTests

    ''' <summary>
    ''' Couches > Icônes: a group on the towns filtered CODE = V2, added: V2 gets its icon, V1 not; the filter made
    ''' CODE &lt;&gt; V2, Appliquer: V1 does, V2 not (a text value was never matched: the filter's value stayed Nothing).
    ''' </summary>
    <Fact>
    Public Sub IconesFiltreesSurUnTexte()
        OuvreVilles()
        Dim Badge As String = Path.Combine(Dossier, "badge.png")
        Using B As New Bitmap(16, 16), G As Graphics = Graphics.FromImage(B)
            G.Clear(Color.Red)
            B.Save(Badge, Imaging.ImageFormat.Png)
        End Using
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        ' Of V1 and V2, the two towns in the window's picture, those (by index) whose place on the map changed since.
        Dim Villes = {({2.5, 47.5}), ({3.5, 46.5})}
        Dim Dessinees = Function() Enumerable.Range(0, 2).Where(
            Function(k)
                Dim Ecran As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New Selrazo.Parseur.GeoProjections.MyTriPoint(Villes(k)(0), Villes(k)(1)))
                Return Differences(Avant, CC.mCarte.GetBitmap(False), New Rectangle(CInt(Ecran.X) - 8, CInt(Ecran.Y) - 8, 16, 16)) > 100
            End Function).ToArray
        Clic(MenuCouches, 8)
        Dim Icones = Outils(Of Formes.Dessin.Icones.DessinIcones).Single
        CynorelFenetresTests.Controle(Of ComboBox)(Icones, "IconeDest").Text = "Point"
        CynorelFenetresTests.Controle(Of Control)(Icones, "FiltreVar").Text = "CODE"
        CynorelFenetresTests.Controle(Of ComboBox)(Icones, "FiltreOp").Text = "="
        CynorelFenetresTests.Controle(Of Control)(Icones, "FiltreValue").Text = "V2"
        CynorelFenetresTests.Controle(Of NumericUpDown)(Icones, "L").Value = 20
        CynorelFenetresTests.Controle(Of NumericUpDown)(Icones, "H").Value = 20
        CynorelFenetresTests.Controle(Of Control)(Icones, "AddGR").Text = "ICO1"
        CynorelFenetresTests.Controle(Of Control)(Icones, "Fic").Text = Badge
        Clique(Icones, "Button1")
        Assert.Equal({1}, Dessinees())
        CynorelFenetresTests.Controle(Of ComboBox)(Icones, "FiltreOp").Text = "<>"
        Clique(Icones, "Button3")
        Assert.Equal({0}, Dessinees())
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    ''' <summary>
    ''' Couches > Zones de chalandise from two towns, at the centres of Z5 and Z3 (the latter listed last), bounds 60
    ''' and 120 minutes, on the map's zones (the stand-in isoline service draws the circle driven at 80 km/h): the centre
    ''' of Z6, 76 km from the first and 111 km from the second, is classed 60, the smallest level whose isoline holds it
    ''' (it took the class of the last town's isoline, 120); every other zone takes its shortest time too.
    ''' </summary>
    <Fact>
    Public Sub ZonesDeChalandiseDePlusieursPointsALeurPlusPetitNiveau()
        File.WriteAllText(Path.Combine(Dossier, "deux.mif"), "Version 300" & vbCrLf & "Delimiter "",""" & vbCrLf & "CoordSys Earth Projection 1, 104" & vbCrLf &
                          "Columns 1" & vbCrLf & "  CODE Char(4)" & vbCrLf & "Data" & vbCrLf & vbCrLf & "Point 3.5 46.5" & vbCrLf & "Point 4.5 47.5" & vbCrLf)
        File.WriteAllText(Path.Combine(Dossier, "deux.mid"), """C1""" & vbCrLf & """C2""" & vbCrLf)
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("deux")})
        CC.mCarte.Projection = CType(Selrazo.Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone, Selrazo.Parseur.GeoProjections.IProjection)
        CC.mCarte.Projection.TypeCoord = Selrazo.Parseur.GeoProjections.IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        Dim Codes() As String = {Déclarations.CONFIG.CARTE.HereApiID, Déclarations.CONFIG.CARTE.HereApiCode}
        Déclarations.CONFIG.CARTE.HereApiID = "essai"
        Déclarations.CONFIG.CARTE.HereApiCode = "essai"
        Reponses(GetType(Formes.Dessin.Isochrones.DessinIsochrones)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Isochrones.DessinIsochrone)) =
                    Sub(D)
                        CynorelFenetresTests.Controle(Of ComboBox)(D, "ListeVilles").Text = "deux"
                        CynorelFenetresTests.Controle(Of ComboBox)(D, "ListePolysCibles").Text = "CARTE"
                        CynorelFenetresTests.Controle(Of CheckBox)(D, "IsPolysCible").Checked = True
                        CynorelFenetresTests.Controle(Of Control)(D, "Bornes").Text = "60;120"
                        Clique(D, "Button1")
                    End Sub
                CynorelFenetresTests.Controle(Of Control)(F, "AddGR").Text = "Chalandise"
                Clique(F, "Button1")
                Clique(F, "Button3")
                Clique(F, "Fermer")
            End Sub
        Using Serveur As New ServeurLocal
            Try
                Clic(MenuCouches, 14)
            Finally
                Déclarations.CONFIG.CARTE.HereApiID = Codes(0)
                Déclarations.CONFIG.CARTE.HereApiCode = Codes(1)
            End Try
        End Using
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim T = CC.mCarte.TableSELRAZO
        Dim Code As Integer = T.VariablesAttributs.IndiceVariable("CODE")
        Dim Mini As Integer = T.VariablesAttributs.IndiceVariable("MINI")
        Dim Classes = Enumerable.Range(1, T.N).ToDictionary(Function(i) T.Cell(i, Code + 1).Trim, Function(i) T.Cell(i, Mini + 1).Trim)
        Assert.Equal({"120", "60", "60", "60", "60", "60", "120", "120", "120"}, Enumerable.Range(1, 9).Select(Function(k) Classes("Z" & k)))
    End Sub

End Class
