Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' The map's layout and geometry jobs J8 and J9 drawn where they belong (issue 36, items 4 to 6), in the map window of
''' CarteCouchesM6 (CartesControl hosted as 016 hosts it, its menus, its answered dialogs): the scale bar and the north
''' arrow at their anchors, the 3D view applied to the map, the superposed Voronoi layer.
''' </summary>
Partial Public Class CarteCouchesM6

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
End Class
