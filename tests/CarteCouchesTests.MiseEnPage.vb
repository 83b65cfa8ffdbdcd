Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The map's layout and geometry jobs drawn where they belong, in the map window of
''' CarteCouchesTests (CartesControl hosted as 016 hosts it, its menus, its answered dialogs): the scale bar and the north
''' arrow at their anchors, the 3D view applied to the map, the superposed Voronoi layer.
''' </summary>
Partial Public Class CarteCouchesTests

    ''' <summary>
    ''' Zones > Voronoi on the towns, exported to a map and opened in superposition: the layer VILLES_VORONOI is drawn in
    ''' this session, its cell border between V1 (2,5 47,5) and V4 (4,5 47,5) at longitude 3,5, inside zone Z2.
    ''' </summary>
    <Fact>
    Public Sub VoronoiSuperposeDessine()
        OuvreVilles()
        ' The Zones menu beside the others, filled as 016's Cartes.CreeMenu fills it.
        Dim MenuZones As New ToolStripMenuItem
        Fenetre.Controls.OfType(Of MenuStrip).Single.Items.Add(MenuZones)
        MyMenuManager.SetMenuZones(MenuZones, CC)
        Reponses(GetType(Formes.Transformations.MyVoronoi)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of CheckBox)(F, "IsExport").Checked = True
                CynorelFenetresTests.Controle(Of Control)(F, "FondExport").Text = "ESSAI.cellules"
                CynorelFenetresTests.Controle(Of CheckBox)(F, "IsSuperpose").Checked = True
                CynorelFenetresTests.Controle(Of CheckBox)(F, "IsFermer").Checked = True
                Clique(F, "Button1")
            End Sub
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Clic(MenuZones, 5)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(File.Exists(Path.Combine(Dossier, "cellules.msh")))
        Dim Bord As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(3.5, 47.7))
        Assert.True(Differences(Avant, CC.mCarte.GetBitmap(False), New Rectangle(CInt(Bord.X) - 3, CInt(Bord.Y) - 3, 7, 7)) > 0)
    End Sub

    ''' <summary>
    ''' Carte > Échelle, the bar anchored BasDroite, and Carte > Flèche du nord, 40 high at its anchor HautGauche, on the
    ''' towns over the zones in longitude/latitude: each drawn at its anchor, inside the map (the bar stayed at the place
    ''' typed, the rose was centred on the map's corner).
    ''' </summary>
    <Fact>
    Public Sub EchelleEtFlecheDessineesAleurAncre()
        OuvreVilles()
        CC.mCarte.Projection = CType(Declarations.Projections.ProjByID(1000).Clone, IProjection)
        Dim Avant As Bitmap = CC.mCarte.GetBitmap(False)
        Reponses(GetType(Formes.Proprietes.DefEchelle)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of CheckBox)(F, "IsEchelle").Checked = True
                CynorelFenetresTests.Controle(Of Control)(F, "VMax").Text = "1"
                CynorelFenetresTests.Controle(Of Control)(F, "X").Text = "350"
                CynorelFenetresTests.Controle(Of Control)(F, "Y").Text = "300"
                CynorelFenetresTests.Controle(Of ComboBox)(F, "Ancrage").SelectedItem = "BasDroite"
                Clique(F, "Button3")
            End Sub
        Clic(MenuCarte, 15)
        Reponses(GetType(Formes.Transformations.FlecheNord)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of CheckBox)(F, "IsAffiche").Checked = True
                CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Hauteur").Value = 40
                Clique(F, "Button1")
            End Sub
        Clic(MenuCarte, 16)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Apres As Bitmap = CC.mCarte.GetBitmap(False)
        ' The bar's right end and its unit in the map's bottom right corner; the rose's lower right quarter, below and
        ' right of its centre, in the top left one.
        Assert.True(Differences(Avant, Apres, New Rectangle(CC.mCarte.mWidth - 60, CC.mCarte.mHeight - 40, 60, 40)) > 20)
        Assert.True(Differences(Avant, Apres, New Rectangle(64, 64, 40, 40)) > 20)
    End Sub

    ''' <summary>
    ''' Carte > Vue 3D on the zones in longitude/latitude, raised by their variable SURFACE, turned about X by one step of
    ''' 45° (XMoins held down), then Appliquer à la carte: the map's 3D layer shows the zones across the map, raised as
    ''' the view raises them (it drew one dot at its centre; raised by their values, their faces covered the map).
    ''' </summary>
    <Fact>
    Public Sub VueEn3DAppliqueeALaCarte()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        ' The zones' variable SURFACE (10000 to 10800) gives the heights.
        CC.mCarte.SetValeurIndex(2)
        Reponses(GetType(Formes.Transformations.MyVueRotation)) =
            Sub(F)
                CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Pas").Value = 45
                Dim Moins As Control = CynorelFenetresTests.Controle(Of Control)(F, "XMoins")
                Dim RX As Control = CynorelFenetresTests.Controle(Of Control)(F, "RX")
                CarteGeorefTests.Souris(Moins, "OnMouseDown", 1, 1, MouseButtons.Left)
                For i As Integer = 1 To 100
                    If RX.Text <> "0" Then Exit For
                    Application.DoEvents()
                    Threading.Thread.Sleep(20)
                Next
                CarteGeorefTests.Souris(Moins, "OnMouseUp", 1, 1, MouseButtons.Left)
                Clique(F, "Button3")
            End Sub
        Clic(MenuCarte, 20)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(CC.mCarte.mCarte3D.IsAffiche)
        ' The map's 3D layer alone, its tiles drawn side by side.
        Dim Calque = CType(CC.mCarte.ListeBMP("REPRESENTATION 3D"), Base.Divers.MyBMPCalque)
        Using B As New Bitmap(CC.mCarte.mWidth, CC.mCarte.mHeight), G As Graphics = Graphics.FromImage(B)
            For t As Integer = 0 To Calque.Fichier.Count - 1
                Calque.Draw(G, t, 0, 0)
            Next
            Dim Traits = Enumerable.Range(0, B.Width * B.Height).Where(Function(i) B.GetPixel(i Mod B.Width, i \ B.Width).A > 0).ToList
            ' Across more than half of the map's width; the zones, that fill its height when flat, turned about its
            ' centre: their top edge lower than an eighth of the height.
            Assert.True(Traits.Select(Function(i) i Mod B.Width).Distinct.Count > B.Width \ 2)
            Assert.True(Traits.Min \ B.Width > B.Height \ 8)
        End Using
    End Sub
End Class
