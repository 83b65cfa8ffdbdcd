Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports System.Xml.XPath
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Xunit

''' <summary>
''' A selection by several rectangles, a saved map reapplied as a style, a label named with an apostrophe saved
''' with the map. CartesControl is hosted as in CarteGrilleTests, on its grid of six square zones (two rows of three, 1 degree
''' a side) made by the program's MIF to MSH converter, in a new data folder, in the fr-FR culture.
''' </summary>
<Collection("Config")>
Public Class CarteSelectionTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem30-" & Guid.NewGuid.ToString("N"))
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
            F.DialogResult = DialogResult.Cancel
        Next
    End Sub

    Private Function Zone(ByVal ID As String) As Base.MyCarte
        Return CType(CC.mCarte.Item(ID), Base.MyCarte)
    End Function

    ''' <summary>
    ''' Zones 0 and 2 (the ends of the first row) selected by two small rectangles on their centres: only they are
    ''' selected, and the caller's first rectangle is unchanged (it grew into the union of both and took zone 1).
    ''' </summary>
    <Fact>
    Public Sub SelectionParDeuxRectanglesSansLaZoneEntreEux()
        Dim Rects As New List(Of Selrazo.Parseur.GeoProjections.MyRectangleF)
        For Each ID As String In {"0", "2"}
            Dim C As Selrazo.Parseur.GeoProjections.MyTriPoint = Zone(ID).Bounds.Centre
            Rects.Add(New Selrazo.Parseur.GeoProjections.MyRectangleF(C.X - 0.1, C.Y - 0.1, 0.2, 0.2))
        Next
        Dim Rows As Config.Index.MyRowIDArray = CC.mCarte.SelectRegion(Rects, Selrazo.Carte.Fonctions.TypeIntersection.Centroid)
        Assert.Equal({Zone("0").Row, Zone("2").Row}, Enumerable.Range(0, Rows.Count).Select(Function(i) CInt(Rows(i))).OrderBy(Function(r) r))
        Assert.True(Rects(0).Width < 0.5)
    End Sub

    ''' <summary>
    ''' The map saved with an arrow scheme and its layer legend hidden, both then changed, and the saved map opened as a
    ''' style (Fichier > Ouvrir un style): the arrow scheme and the hidden legend come back (the style reader skipped the
    ''' arrow scheme, and read the legend's settings from the layer list's node instead of its Legendes element).
    ''' </summary>
    <Fact>
    Public Sub StyleRelitSchemaDeFlechesEtLegendeDesCouches()
        Dim Fichier As String = Path.Combine(Dossier, "style.mic")
        CC.mCarte.SchemaDeFleches = "Fleches bleues"
        CC.mCarte.mListeCouches.Legende.IsMasquer = True
        CC.mCarte.SaveXML(Fichier)
        CC.mCarte.SchemaDeFleches = ""
        CC.mCarte.mListeCouches.Legende.IsMasquer = False
        MyMenuManager.MenuOuvreStyleCARTE(Fichier)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal("Fleches bleues", CC.mCarte.SchemaDeFleches)
        Assert.True(CC.mCarte.mListeCouches.Legende.IsMasquer)
    End Sub

    ''' <summary>
    ''' A label of the map named "Nom d'usage" (its zones show their TYPE), the map saved: the file reads as XML and
    ''' names the label as given (the quote was written bare into the attribute, and the saved map could not be read).
    ''' </summary>
    <Fact>
    Public Sub EtiquetteAuNomAvecApostropheEnregistree()
        Dim Fichier As String = Path.Combine(Dossier, "etiquette.mic")
        Dim E As Couches.IEtiquettes = Couches.MyEtiquettes.GetNewEtiquettes(CC.mCarte)
        E.MacroTexte = "&type"
        CC.mCarte.mEtiquettes.Add("Nom d'usage", E)
        CC.mCarte.SaveXML(Fichier)
        Dim Noms = New XPathDocument(Fichier).CreateNavigator.Select("//Etiquettes/Etiquette").Cast(Of XPathNavigator).Select(Function(N) N.GetAttribute("Nom", "")).Distinct
        Assert.Equal({"NOM D'USAGE"}, Noms)
    End Sub

End Class
