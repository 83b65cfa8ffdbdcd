Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

Partial Public Class DataProceduresTests

    ''' <summary>
    ''' PROC MIFTOMSH of a MIF whose regions have no Pen and Brush lines (the format lets them out): both
    ''' zones are converted, as with those lines.
    ''' </summary>
    <Fact>
    Public Sub MifToMshDeRegionsSansStyle()
        File.WriteAllLines(Fonctions.RenvoiFichier("Work.nu", ".mif", False),
                           {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 1", "  CODE Char(4)", "Data",
                            "Region  1", "  5", "2 47", "3 47", "3 48", "2 48", "2 47",
                            "Region  1", "  5", "3 47", "4 47", "4 48", "3 48", "3 47"})
        File.WriteAllLines(Fonctions.RenvoiFichier("Work.nu", ".mid", False), {"""A1""", """A2"""})
        Execute("Proc MIFTOMSH ; FichierMIF Work.nu.mif ; FichierMSH Work.nu.msh ; Finproc ;")
        Dim Lecteur As New Selrazo.Carte.Formats.MSH.MyMSH
        Lecteur.Lance(Fonctions.RenvoiFichier("Work.nu", ".msh", False), "", False)
        Assert.Equal(2, Lecteur.Cs.Count)
        Assert.Equal({"A1", "A2"}, Lignes("Work.nu"))
    End Sub

End Class

Partial Public Class CarteIconesTests

    ''' <summary>
    ''' Couches > Icônes, "Dessiner l'intersection uniquement" checked, a group of 60-pixel magenta badges on the
    ''' map: each stands at the centre of its zone, and what would pass the map's zones (left of the top left
    ''' zone) is cut off.
    ''' </summary>
    <Fact>
    Public Sub IconesDessineesALIntersectionDesZones()
        Dim Badge As String = Path.Combine(Dossier, "badge.png")
        Using B As New Bitmap(16, 16)
            Using G As Graphics = Graphics.FromImage(B)
                G.Clear(Color.Magenta)
            End Using
            B.Save(Badge, Imaging.ImageFormat.Png)
        End Using
        Dim Magenta As Func(Of Color, Boolean) = Function(C) C.R > 150 And C.G < 100 And C.B > 150
        Clic(MenuCouches, 8)
        Dim F = Application.OpenForms.OfType(Of Selrazo.Carte.Formes.Dessin.Icones.DessinIcones).Single
        CynorelFenetresTests.Controle(Of CheckBox)(F, "IsDrawOnlyIntersect").Checked = True
        CynorelFenetresTests.Controle(Of NumericUpDown)(F, "L").Value = 60
        CynorelFenetresTests.Controle(Of NumericUpDown)(F, "H").Value = 60
        CynorelFenetresTests.Controle(Of Control)(F, "AddGR").Text = "ICO1"
        CynorelFenetresTests.Controle(Of Control)(F, "Fic").Text = Badge
        Clique(F, "Button1")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        For Each C As MyTriPoint In Centres
            Assert.True(Pixels(C, 6, Magenta) = 36, C.ToString)
        Next
        ' Moved 130 pixels to the left (as dragged in the layout box) and redrawn: the top left zone's badge passes the
        ' zones' left edge, and is cut there.
        CC.mCarte.mIcones("ICO1").Relative = New Point(-130, 0)
        Clique(F, "Button4")
        Dim Bord As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(2, 47.5))
        Assert.Equal(0, Pixels(New Rectangle(CInt(Bord.X) - 9, CInt(Bord.Y) - 3, 6, 6), Magenta))
        Assert.Equal(36, Pixels(New Rectangle(CInt(Bord.X) + 3, CInt(Bord.Y) - 3, 6, 6), Magenta))
    End Sub

End Class
