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
''' Copying and pasting a zone's style, a split by zones that is refused, an unreadable MSH file opened over a
''' map. CartesControl is hosted as 016's map window hosts it, on a grid of six square zones (two rows of three, 1 degree
''' a side) made by the program's MIF to MSH converter, in a new data folder, in the fr-FR culture. Their table's CODE
''' (Z0 to Z5) is unique, so the map has an identifier index. Any modal window is closed and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteCopieStyleTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem28-" & Guid.NewGuid.ToString("N"))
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
        File.WriteAllLines(Path.Combine(Dossier, "grille.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 2", "  CODE Char(4)", "  TYPE Char(4)", "Data", ""}.Concat(
            Enumerable.Range(0, 6).SelectMany(Function(i) String.Format(CultureInfo.InvariantCulture, "Region  1|  5|{0} {1}|{2} {1}|{2} {3}|{0} {3}|{0} {1}", 2 + i Mod 3, 47 - i \ 3, 3 + i Mod 3, 48 - i \ 3).Split("|"c))))
        File.WriteAllLines(Path.Combine(Dossier, "grille.mid"), Enumerable.Range(0, 6).Select(Function(i) """Z" & i & """,""" & If(i Mod 2 = 0, "A", "B") & """"))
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
            Messages.Add(F.GetType.Name & ": " & F.Text & " " & String.Join(" ", Textes(F)))
            F.DialogResult = DialogResult.Cancel
        Next
    End Sub

    Private Shared Function Textes(ByVal C As Control) As IEnumerable(Of String)
        Return C.Controls.Cast(Of Control).SelectMany(Function(E) {E.Text}.Concat(Textes(E)))
    End Function

    Private Function Zone(ByVal Index As Integer) As Base.MyCarte
        Return CType(CC.mCarte.Item(Index), Base.MyCarte)
    End Function

    ''' <summary>Only the zone at Index selected, as a click on it leaves the map.</summary>
    Private Sub Selectionne(ByVal Index As Integer)
        CC.ClearSelected(True)
        CC.mCarte.SelectedIDs.Add(Index)
    End Sub

    ''' <summary>Ctrl and a letter typed on the map, raised as the control raises them.</summary>
    Private Sub CtrlEt(ByVal Lettre As Keys)
        Dim Touche = Sub(Methode As String, Code As Keys) GetType(Control).GetMethod(Methode, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(CC, {New KeyEventArgs(Code)})
        Touche("OnKeyDown", Keys.ControlKey)
        Touche("OnKeyDown", Lettre Or Keys.Control)
        Touche("OnKeyUp", Lettre Or Keys.Control)
        Touche("OnKeyUp", Keys.ControlKey)
    End Sub

    ''' <summary>
    ''' The zones labelled with TYPE (as 016's data grid asks), zone 0 painted red, its style copied with Ctrl+C and pasted
    ''' on zone 1 with Ctrl+V: zone 1 turns red (the paste read the labels as labels, not as the dictionary's entries, and
    ''' threw).
    ''' </summary>
    <Fact>
    Public Sub StyleColleSurUneZoneEtiquetee()
        CC.SetEtiquettes(CC.mCarte.TableSELRAZO.VariablesAttributs.Variable("TYPE"))
        Assert.NotEqual(0, Zone(1).Etiquettes.Count)
        Zone(0).CouleurInterieure = Color.Red
        Selectionne(0)
        CtrlEt(Keys.C)
        Selectionne(1)
        CtrlEt(Keys.V)
        Assert.Equal(Color.Red.ToArgb, Zone(1).CouleurInterieure.ToArgb)
    End Sub

    ''' <summary>
    ''' Zone 0, which has one part, selected, then the selection menu's Découper en zones: the refusal is shown and the map
    ''' stays in its normal mode (it was left in cutting mode, with no window to end it).
    ''' </summary>
    <Fact>
    Public Sub DecoupeEnZonesRefuseeLaisseLeModeNormal()
        Selectionne(0)
        Dim Menu As New ContextMenuStrip
        CC.SetItemsMenuSELECTION(Menu.Items, True)
        Dim Dessin As ToolStripMenuItem = CType(Menu.Items(12), ToolStripMenuItem)
        Menu.Show(CC, New Point(10, 10))
        Dessin.ShowDropDown()
        Dessin.DropDownItems(2).PerformClick()
        Assert.Contains(Messages, Function(M) M.Contains("qu'une partie"))
        Assert.Equal(Selrazo.Carte.Fonctions.ModificationMode.Normal, CC.mMode)
    End Sub

    ''' <summary>
    ''' An MSH file of points cut after its header, opened over the grid: its reading fails and is reported, and the grid
    ''' stays on screen (it had been disposed and replaced by an empty map before the reading).
    ''' </summary>
    <Fact>
    Public Sub FichierDePointsIlliseibleGardeLaCarte()
        File.WriteAllLines(Path.Combine(Dossier, "points.mif"), {"Version 300", "Delimiter "",""", "CoordSys Earth Projection 1, 104", "Columns 1", "  NOM Char(8)", "Data", "", "Point 2.5 46.5", "Point 3.5 46.5"})
        File.WriteAllLines(Path.Combine(Dossier, "points.mid"), {"""P1""", """P2"""})
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, "points.mif"), Path.Combine(Dossier, "points.msh"))
        Dim Octets As Byte() = File.ReadAllBytes(Path.Combine(Dossier, "points.msh"))
        File.WriteAllBytes(Path.Combine(Dossier, "points.msh"), Octets.Take(100).ToArray)
        CC.OuvreMSH(Path.Combine(Dossier, "points.msh"), "", True)
        Assert.NotEmpty(Messages)
        Assert.Equal(6, CC.mCarte.Count)
        Assert.Equal("Z0", Zone(0).Identifiant)
    End Sub

End Class
