Imports System.Drawing
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Parseur.GeoProjections
Imports Xunit

''' <summary>
''' Icons, a symbol used as bullet and titles drawn on the map, read from the drawn map's
''' pixels where they must be: CartesControl hosted as 016's map window hosts it, the zones and towns of tests/data
''' turned into MSH by the program's converter, in a new data folder, in the fr-FR culture, behind the licence check
''' of a new install. A job's dialogs are answered by the test (Reponses); any other modal window is closed and its
''' text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteIconesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem8-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    ''' <summary>The map window's menus, filled as 016's Cartes.CreeMenu fills them.</summary>
    Private ReadOnly MenuCarte, MenuCouches As New ToolStripMenuItem
    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Acces As Déclarations.TypeAcces = Déclarations.AccesCynorel
    ''' <summary>The centres of the four zones that the map's image shows whole (the top left ones).</summary>
    Private Shared ReadOnly Centres As MyTriPoint() = {New MyTriPoint(2.5, 47.5), New MyTriPoint(3.5, 47.5), New MyTriPoint(2.5, 46.5), New MyTriPoint(3.5, 46.5)}
    ''' <summary>The towns of tests/data/villes.mif among them (V1, V2); each lies at the centre of its zone.</summary>
    Private Shared ReadOnly Villes As MyTriPoint() = {Centres(0), Centres(3)}

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Selrazo.Utilities.MyInstanceFactory.Instance(Selrazo.Utilities.MyInstanceFactory.TypeXMLObject.Background).Load()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        ' The licence checked as the program's start checks it, on a new install: the evaluation (its warning closed).
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\Cynorel", False)
        Déclarations.AccesCynorel = CType(System.ComponentModel.LicenseManager.Validate(GetType(Cynorel.ONE_INSTANCE_APP.MyStart), Nothing), MyLicenceProvider.MyLicence).AccesCynorel
        Messages.Clear()

        Fenetre.Controls.Add(CC)
        Dim Barre As New MenuStrip
        Barre.Items.AddRange({MenuCarte, MenuCouches})
        Fenetre.Controls.Add(Barre)
        Fenetre.Show()
        Dim Panel As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew
        Dim DC As New Selrazo.Data.DonneeControl
        Panel.AddControl(DC)
        CC.LoadControle(Fenetre, Panel, DC, True, False)
        Dim Calques As New Formes.Calques.CalqueControl With {.Dock = DockStyle.Right}
        Fenetre.Controls.Add(Calques)
        CC.AddCalqueControl(Calques)
        CC.AddProjectionZoomControl(New Formes.Transformations.Geo.ProjectionsControl, New Formes.Zoom.ZoomControl, New Selrazo.Windows.Forms.MySplitterHorizontal)
        MyMenuManager.SetMenuCarte(MenuCarte, CC)
        MyMenuManager.SetMenuCouches(MenuCouches, CC)
        ' The zones as the map, the towns over them, made the active layer.
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("villes")})
        CType(CC.mCarte.mListeCouches("villes"), Couches.MyVilles).ActiverCouche()
        Application.DoEvents()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            F.Close()
        Next
        Fenetre.Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
        Déclarations.AccesCynorel = Acces
        Cle.Dispose()
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If F.InvokeRequired OrElse Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                Repondus.Add(F)
                F.BeginInvoke(Sub() R(F))
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Sub Clique(ByVal F As Control, ByVal Nom As String)
        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, Nom).PerformClick()
    End Sub

    ''' <summary>Clicks an entry of a menu that MyMenuManager filled (Index as the handler counts it).</summary>
    Private Shared Sub Clic(ByVal Menu As ToolStripMenuItem, ByVal Index As Integer)
        Menu.ShowDropDown()
        Menu.DropDownItems(Index).PerformClick()
    End Sub

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>The drawn map's pixels around a point of the map, within Cote pixels, that are of the given colour.</summary>
    Private Function Pixels(ByVal Lieu As MyTriPoint, ByVal Cote As Integer, ByVal Couleur As Func(Of Color, Boolean)) As Integer
        Dim Pt As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(Lieu)
        Return Pixels(New Rectangle(CInt(Pt.X) - Cote \ 2, CInt(Pt.Y) - Cote \ 2, Cote, Cote), Couleur)
    End Function

    ''' <summary>The drawn map's pixels within R that are of the given colour.</summary>
    Private Function Pixels(ByVal R As Rectangle, ByVal Couleur As Func(Of Color, Boolean)) As Integer
        Using B As Bitmap = CC.mCarte.GetBitmap(False)
            R.Intersect(New Rectangle(0, 0, B.Width, B.Height))
            Return Enumerable.Range(0, R.Width * R.Height).Count(Function(i) Couleur(B.GetPixel(R.X + i Mod R.Width, R.Y + i \ R.Width)))
        End Using
    End Function

    Private Shared Function Rouge(ByVal C As Color) As Boolean
        Return C.R > 200 And C.G < 80 And C.B < 80
    End Function

    ''' <summary>
    ''' Couches > Icônes, a new group ICO1 of a 16-pixel magenta badge: on the map (objects Carte) it stands at the
    ''' centre of each zone; given to the towns' layer (objects Point) and applied, at each town, and no more at the
    ''' centre of a zone without town.
    ''' </summary>
    <Fact>
    Public Sub IconesSurLesZonesPuisSurLesVilles()
        Dim Badge As String = Path.Combine(Dossier, "badge.png")
        Using B As New Bitmap(16, 16)
            Using G As Graphics = Graphics.FromImage(B)
                G.Clear(Color.Magenta)
            End Using
            B.Save(Badge, Imaging.ImageFormat.Png)
        End Using
        ' Magenta under the evaluation's watermark too.
        Dim Magenta As Func(Of Color, Boolean) = Function(C) C.R > 150 And C.G < 100 And C.B > 150
        Clic(MenuCouches, 8)
        Dim F = Application.OpenForms.OfType(Of Formes.Dessin.Icones.DessinIcones).Single
        CynorelFenetresTests.Controle(Of Control)(F, "AddGR").Text = "ICO1"
        CynorelFenetresTests.Controle(Of Control)(F, "Fic").Text = Badge
        Clique(F, "Button1")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(100D, CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Opac").Value)
        For Each C As MyTriPoint In Centres
            Assert.True(Pixels(C, 6, Magenta) = 36, C.ToString)
        Next

        CynorelFenetresTests.Controle(Of ComboBox)(F, "IconeDest").Text = "Point"
        CynorelFenetresTests.Controle(Of ComboBox)(F, "NomGroupe").Text = "villes"
        Clique(F, "Button3")
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        For Each V As MyTriPoint In Villes
            Assert.True(Pixels(V, 6, Magenta) = 36, V.ToString)
        Next
        Assert.Equal(0, Pixels(Centres(1), 6, Magenta) + Pixels(Centres(2), 6, Magenta))
    End Sub

    ''' <summary>
    ''' Carte > Puces on the towns: a symbol (a red disc with a black border) opened, Symbole checked, width and
    ''' height 30, applied: each town shows a red disc of about 30 pixels, as the bullet without symbol is drawn.
    ''' </summary>
    <Fact>
    Public Sub SymboleEnPuceALaTailleDeLaPuce()
        Dim Disque As New Selrazo.Utilities.Symboles.MySymboleItemEllipse
        Disque.Points = New Selrazo.Utilities.Dessin.MyPoint
        Disque.Points.AddPoint(0, 0, False)
        Disque.Points.AddPoint(100, 100, False)
        Disque.Points.mOp.CalculBounds()
        Disque.Back = New Selrazo.Utilities.Dessin.MyBackground(False)
        Disque.Back.Interieur.Col1 = Color.Red
        Disque.Back.Bord.Color1 = Color.Black
        Disque.Back.Bord.DWidth1 = 1
        Dim Symbole As New Selrazo.Utilities.Symboles.MySymbole
        Symbole.Add(Disque)
        Call New Selrazo.Utilities.Formats.MIS.MyMIS().SaveSymbol(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("SOURCES"), "blason.mis"), Symbole)
        Reponses(GetType(Selrazo.Utilities.Formes.Proprietes.Puces)) =
            Sub(F)
                Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
                    Sub(O)
                        CynorelFenetresTests.Controle(Of Control)(O, "Nom").Text = "blason.mis"
                        Clique(O, "Button2")
                    End Sub
                Clique(F, "Button3")
                CynorelFenetresTests.Controle(Of CheckBox)(F, "IsSymbole").Checked = True
                CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Largeur").Value = 30
                CynorelFenetresTests.Controle(Of NumericUpDown)(F, "Hauteur").Value = 30
                Clique(F, "Button1")
            End Sub
        Clic(MenuCarte, 5)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' A disc 30 pixels wide covers about 700 pixels; one drawn in the map's units covered the whole square.
        For Each V As MyTriPoint In Villes
            Assert.InRange(Pixels(V, 60, AddressOf Rouge), 450, 900)
        Next
    End Sub

    ''' <summary>
    ''' Carte > Titres on a map without title: Ajouter, "Parcelles" typed in the editor's top box, placed, applied,
    ''' closed: the map shows the title where it was placed, in black. Carte > Titres again: Modifier, its text button
    ''' given red, applied, closed: the map shows it in red.
    ''' </summary>
    <Fact>
    Public Sub TitreAjoutePuisSaCouleurDessines()
        Reponses(GetType(Formes.Dessin.Titres.DessinTitres)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Titres.DessinTitre)) =
                    Sub(T)
                        CynorelFenetresTests.Controle(Of Control)(T, "Libelle").Text = "Parcelles"
                        CynorelFenetresTests.Controle(Of ComboBox)(T, "TAncre").SelectedItem = "Flottant"
                        For Each Valeur In {Tuple.Create("Largeur", 300), Tuple.Create("Hauteur", 60), Tuple.Create("OffsetX", 300), Tuple.Create("OffsetY", 40)}
                            CynorelFenetresTests.Controle(Of NumericUpDown)(T, Valeur.Item1).Value = Valeur.Item2
                        Next
                        Clique(T, "Button5")
                    End Sub
                Clique(F, "Button1")
                Clique(F, "Button4")
            End Sub
        Clic(MenuCarte, 2)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Titre = CC.mCarte.mTitre2.Single
        Assert.Equal("Parcelles", Titre.mT.MacroTexte)
        Dim Cadre As Rectangle = Titre.GetBounds
        Assert.Equal(New Rectangle(150, 10, 300, 60), Cadre)
        Assert.True(Pixels(Cadre, Function(C) C.GetBrightness < 0.3) > 50)

        Reponses(GetType(Formes.Dessin.Titres.DessinTitres)) =
            Sub(F)
                Reponses(GetType(Formes.Dessin.Titres.DessinTitre)) =
                    Sub(T)
                        Reponses(GetType(Selrazo.Utilities.Formes.Proprietes.TexteSimple)) =
                            Sub(S)
                                Reponses(GetType(Cyotek.Windows.Forms.ColorPickerDialog)) =
                                    Sub(C)
                                        CType(C, Cyotek.Windows.Forms.ColorPickerDialog).Color = Color.Red
                                        C.DialogResult = DialogResult.OK
                                    End Sub
                                Clique(S, "Button2")
                                Clique(S, "Button3")
                            End Sub
                        Clique(T, "Button2")
                        Clique(T, "Button5")
                    End Sub
                Clique(F, "Button5")
                Clique(F, "Button4")
            End Sub
        Clic(MenuCarte, 2)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.True(Pixels(Cadre, AddressOf Rouge) > 50)
    End Sub
End Class
