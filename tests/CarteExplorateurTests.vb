Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Xunit

''' <summary>
''' A table checked and unchecked in the explorer, a direct import of points from a table
''' without coordinates, a rotation closed without a choice, the automation asked for with no map, the selection moved
''' with the mouse. CartesControl is hosted as 016's map window hosts it, on a grid of six square zones (two rows of
''' three, 1 degree a side) made by the program's MIF to MSH converter, in a new data folder, in the fr-FR culture. Any
''' modal window is closed and its text kept in Messages; a rotation window is first set to a quarter turn.
''' </summary>
<Collection("Config")>
Public Class CarteExplorateurTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem27-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        AddHandler Gardien.Tick, AddressOf Fermer
        Gardien.Start()
        Fenetre.Controls.Add(CC)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        Dim Calques As New Formes.Calques.CalqueControl With {.Dock = DockStyle.Right}
        Fenetre.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        CC.AddProjectionZoomControl(New Formes.Transformations.Geo.ProjectionsControl, New Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        MyMenuManager.SetMenuFichier(New ToolStripMenuItem, CC)
        Application.DoEvents()
        File.WriteAllLines(Path.Combine(Dossier, "grille.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 2", "  TYPE Char(4)", "  RANG Char(4)", "Data", ""}.Concat(
            Enumerable.Range(0, 6).SelectMany(Function(i) String.Format(CultureInfo.InvariantCulture, "Region  1|  5|{0} {1}|{2} {1}|{2} {3}|{0} {3}|{0} {1}", 2 + i Mod 3, 47 - i \ 3, 3 + i Mod 3, 48 - i \ 3).Split("|"c))))
        File.WriteAllLines(Path.Combine(Dossier, "grille.mid"), {"""A"",""N""", """B"",""N""", """A"",""N""", """B"",""S""", """A"",""S""", """"",""S"""})
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, "grille.mif"), Path.Combine(Dossier, "grille.msh"))
        MyMenuManager.MenuOuvreMSH(Path.Combine(Dossier, "grille.msh"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            F.Close()
        Next
        Fenetre.Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Fermer(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If F.InvokeRequired OrElse Not F.Modal Then Continue For
            Messages.Add(F.GetType.Name & ": " & F.Text)
            If TypeOf F Is Formes.Transformations.Rotation Then F.Controls.Find("Rot", True)(0).Text = "Flip90"
            F.DialogResult = DialogResult.Cancel
        Next
    End Sub

    ''' <summary>
    ''' The grid's table unchecked in the explorer, which hands on its .selrazo path, then checked again: the map is
    ''' hidden, then shown (the .msh path was made by swapping the last three letters, "grille.selrmsh", so no layer
    ''' was found and a warning came up instead).
    ''' </summary>
    <Fact>
    Public Sub TableDecocheePuisCocheeDansLExplorateur()
        Dim Table As String = Path.Combine(Dossier, "grille.selrazo")
        CC.CacheCouche(Table)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.False(CC.mCarte.IsCoucheVisible(False))
        CC.AjouteCouche(Table)
        Assert.True(CC.mCarte.IsCoucheVisible(False))
        Assert.Empty(Messages)
    End Sub

    ''' <summary>
    ''' Points imported directly from a table of values with no longitude or latitude column: refused with a warning, no
    ''' layer made (the first column, numeric, was taken as both coordinates).
    ''' </summary>
    <Fact>
    Public Sub PointsImportesDUneTableSansCoordonnees()
        Dim Vars As New Selrazo.Parseur.MyVariables
        Vars.Add("POP", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Vars.Add("CODE", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 8)
        Dim Table As String = Path.Combine(Dossier, "valeurs.selrazo")
        Dim T As New Selrazo.Data.MyTable
        T.NouveauFichier = Table
        T.InitTab(Vars)
        For Each L As String() In {New String() {"1200", "Z1"}, New String() {"5400", "Z2"}}
            Vars.SetValues(L)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
        MyMenuManager.MenuAjouterVillesMMT(Table, True)
        Assert.Single(Messages)
        Assert.Equal(0, CC.mCarte.Points.Count)
    End Sub

    ''' <summary>
    ''' Map > Rotate, a quarter turn chosen, then the window closed without OK: the zones stay where they were (the turn
    ''' was made all the same).
    ''' </summary>
    <Fact>
    Public Sub RotationFermeeSansValider()
        Dim Avant As Selrazo.Parseur.GeoProjections.MyRectangleF = CC.mCarte.OrigineBounds
        CC.Rotate()
        Assert.Contains(Messages, Function(m) m.StartsWith("Rotation"))
        Assert.Equal({Avant.X, Avant.Y, Avant.Width, Avant.Height}, {CC.mCarte.OrigineBounds.X, CC.mCarte.OrigineBounds.Y, CC.mCarte.OrigineBounds.Width, CC.mCarte.OrigineBounds.Height})
    End Sub

    ''' <summary>
    ''' The automation asked for in a map window with no map yet: the warning only (the automation window was built on
    ''' the missing map and threw).
    ''' </summary>
    <Fact>
    Public Sub AutomatisationSansCarte()
        Dim Vide As New CartesControl
        Vide.Automatisation()
        Assert.Single(Messages)
        Vide.Dispose()
    End Sub

    ''' <summary>
    ''' Zone 0 selected, Move chosen in its menu, then dragged with the left button from its centre to zone 1's: while
    ''' the button is held the selection is drawn over zone 1, and zone 0 is as unselected (the offset was added to a
    ''' copy of the transform and the selection stayed on zone 0).
    ''' </summary>
    <Fact>
    Public Sub SelectionDeplaceeALaSouris()
        Dim P As Control = CC.P
        Dim Centre0 As Point = Point.Round(CC.mCarte.GetPTPBoxFromReelCoordonnees(New Selrazo.Parseur.GeoProjections.MyTriPoint(2.5, 47.5)))
        Dim Centre1 As Point = Point.Round(CC.mCarte.GetPTPBoxFromReelCoordonnees(New Selrazo.Parseur.GeoProjections.MyTriPoint(3.5, 47.5)))
        Dim Zone1 As New Rectangle(Centre1.X - 5, Centre1.Y - 5, 10, 10)
        Dim Zone0 As New Rectangle(Centre0.X - 5, Centre0.Y - 5, 10, 10)
        Dim SansSelection As Bitmap = Peint(P)
        CC.mCarte.SelectedIDs.Add(0)
        Dim Menu As New ToolStrip
        Fenetre.Controls.Add(Menu)
        Menu.Items.AddRange({New ToolStripMenuItem("Enregistrer"), New ToolStripMenuItem("Déplacer")})
        CC.MenuSelZones_Click(Menu.Items(1), EventArgs.Empty)
        Dim Selection As Bitmap = Peint(P)
        Assert.True(Differences(SansSelection, Selection, Zone0) > 50)
        CarteGeorefTests.Souris(P, "OnMouseDown", Centre0.X, Centre0.Y, MouseButtons.Left)
        CarteGeorefTests.Souris(P, "OnMouseMove", Centre1.X, Centre1.Y, MouseButtons.Left)
        Dim Deplacee As Bitmap = Peint(P)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(0, Differences(SansSelection, Deplacee, Zone0))
        Assert.True(Differences(SansSelection, Deplacee, Zone1) > 50)
    End Sub

    Friend Shared Function Peint(ByVal P As Control) As Bitmap
        Dim B As New Bitmap(P.Width, P.Height)
        Using g As Graphics = Graphics.FromImage(B)
            GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(P, {New PaintEventArgs(g, New Rectangle(0, 0, P.Width, P.Height))})
        End Using
        Return B
    End Function

    Private Shared Function Differences(ByVal A As Bitmap, ByVal B As Bitmap, ByVal R As Rectangle) As Integer
        Dim N As Integer = 0
        For x As Integer = R.Left To R.Right - 1
            For y As Integer = R.Top To R.Bottom - 1
                If A.GetPixel(x, y) <> B.GetPixel(x, y) Then N += 1
            Next
        Next
        Return N
    End Function

End Class
