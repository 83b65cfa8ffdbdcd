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
''' Polygons and networks drawn and their groups deleted, a zone cut and a zone of two parts
''' split, a network edited, a raster's opacity, a report chart's law parameters. CartesControl is hosted as 016's map
''' window hosts it, on tests/data turned into MSH by the program's converter in a new data folder that is a library,
''' in the fr-FR culture. A job's own dialogs are answered by the test (Reponses); any other modal window is closed and
''' its text kept in Messages, as is an exception raised in a window's event.
''' </summary>
<Collection("Config")>
Public Class CarteEditionTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem36-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Fenetre As New Form With {.Size = New Size(900, 700)}
    Private ReadOnly CC As New CartesControl With {.Dock = DockStyle.Fill}
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}
    Private ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    Private ReadOnly MenuCarte, MenuCouches As New ToolStripMenuItem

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
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAIS", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        AddHandler Application.ThreadException, AddressOf Erreur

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
        MyMenuManager.SetMenuFichier(New ToolStripMenuItem, CC)
        MyMenuManager.SetMenuCarte(MenuCarte, CC)
        MyMenuManager.SetMenuCouches(MenuCouches, CC)
        Application.DoEvents()
    End Sub

    Private Sub Erreur(ByVal sender As Object, ByVal e As ThreadExceptionEventArgs)
        Messages.Add(e.Exception.ToString)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        RemoveHandler Application.ThreadException, AddressOf Erreur
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If F IsNot Fenetre Then F.Dispose()
        Next
        Fenetre.Dispose()
        Thread.CurrentThread.CurrentCulture = Culture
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
                F.BeginInvoke(Sub()
                                  Try
                                      R(F)
                                  Catch ex As Exception
                                      Messages.Add(F.GetType.Name & ": " & ex.ToString)
                                      F.DialogResult = DialogResult.Cancel
                                  End Try
                              End Sub)
            Else
                Dim T = F.Controls.Find("Texte", True)
                Messages.Add(F.GetType.Name & ": " & If(T.Length > 0, T(0).Text, F.Text))
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Private Shared Function Controle(Of T As Control)(ByVal F As Control, ByVal Nom As String) As T
        Return CynorelFenetresTests.Controle(Of T)(F, Nom)
    End Function

    Private Shared Sub Clique(ByVal F As Control, ByVal Nom As String)
        Controle(Of System.Windows.Forms.Button)(F, Nom).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The tool window of that type the job opened (not modal).</summary>
    Private Shared Function Outil(Of T As Form)() As T
        Application.DoEvents()
        Return Application.OpenForms.OfType(Of T).Last
    End Function

    ''' <summary>A left click on the map at that place, as the map's picture raises it.</summary>
    Private Sub Clic(ByVal Lon As Double, ByVal Lat As Double)
        Dim Pt As PointF = CC.mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(Lon, Lat))
        CarteGeorefTests.Souris(CC.Picture, "OnMouseUp", CInt(Pt.X), CInt(Pt.Y), MouseButtons.Left)
    End Sub

    Private Function MSH(ByVal Nom As String) As String
        Dim Fichier As String = Path.Combine(Dossier, Nom & ".msh")
        Dim Conv As New Formats.Externes.MyMIFtoMSH(Path.Combine(Dossier, Nom & ".mif"), Fichier)
        Return Fichier
    End Function

    ''' <summary>A group added in a drawing window (its name, Ajouter, its properties dialog confirmed).</summary>
    Private Sub AjouteGroupe(ByVal D As Form, ByVal Nom As String, ByVal Proprietes As Type)
        Controle(Of Control)(D, "AddGR").Text = Nom
        Reponses(Proprietes) = Sub(P) Clique(P, "Button1")
        Clique(D, "Button1")
    End Sub

    ''' <summary>
    ''' Couches > Polygones > Dessin: group G added, Identifiant, P1 typed and three points clicked, then the zone number
    ''' set to 1: P1 stands in G with its ring closed, drawn in zone 0 (the drawing of a polygon not yet in the group was
    ''' dropped when the zone changed).
    ''' </summary>
    <Fact>
    Public Sub PolygoneNouveauGardeQuandLaZoneChange()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CarteCouchesTests.Clic(MenuCouches, 1, 6)
        Dim D = Outil(Of Formes.Dessin.Polygones.DessinPolygones)()
        AjouteGroupe(D, "G", GetType(Formes.Dessin.Polygones.DessinPolygonesProprietes))
        Clique(D, "Button2")
        Dim F = Outil(Of Formes.Dessin.Polygones.DessinPolygonesIdentifiant)()
        Controle(Of Control)(F, "AddID").Text = "P1"
        Clic(2.2, 47.2)
        Clic(2.8, 47.2)
        Clic(2.5, 47.8)
        Controle(Of NumericUpDown)(F, "NumZone").Value = 1

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim G = CType(CC.mCarte.mListeCouches("G"), Couches.MyPolygones)
        Assert.True(G.ItemExiste("P1"))
        Assert.Equal(4, CType(G("P1"), Couches.MyPolygone).mPts("0").mOp.Count)
    End Sub

    ''' <summary>
    ''' Couches > Réseaux > Dessin, network groups RA and RB added, then RB (the one selected) deleted, and the same for
    ''' polygon groups PA and PB in Couches > Polygones > Dessin: the first group left is the one selected, in the list
    ''' and in the group field (the field stayed empty, and every action said the group was missing).
    ''' </summary>
    <Fact>
    Public Sub SuppressionDUnGroupeSelectionneLeGroupeRestant()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CarteCouchesTests.Clic(MenuCouches, 2, 6)
        Dim R = Outil(Of Formes.Dessin.Reseaux.DessinReseaux)()
        CarteCouchesTests.Clic(MenuCouches, 1, 6)
        Dim P = Outil(Of Formes.Dessin.Polygones.DessinPolygones)()
        For Each D As Tuple(Of Form, Type, String) In {Tuple.Create(Of Form, Type, String)(R, GetType(Formes.Dessin.Reseaux.DessinReseauxProprietes), "R"),
                                                        Tuple.Create(Of Form, Type, String)(P, GetType(Formes.Dessin.Polygones.DessinPolygonesProprietes), "P")}
            AjouteGroupe(D.Item1, D.Item3 & "A", D.Item2)
            AjouteGroupe(D.Item1, D.Item3 & "B", D.Item2)
            Assert.Equal(D.Item3 & "B", Controle(Of Control)(D.Item1, "SelGR").Text)
            Reponses(GetType(MyAvertissement)) = Sub(A) A.DialogResult = DialogResult.OK
            Clique(D.Item1, "Button6")
            Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
            Assert.Equal(D.Item3 & "A", Controle(Of ComboBox)(D.Item1, "ListeGR").Text)
            Assert.Equal(D.Item3 & "A", Controle(Of Control)(D.Item1, "SelGR").Text)
        Next
    End Sub

    ''' <summary>
    ''' Retoucher > Découper on Z1: a click on corner (2 47), one inside, Dernier point, and a click on (2 47) again:
    ''' the cut is refused (both halves were empty and the click raised an error).
    ''' </summary>
    <Fact>
    Public Sub DecoupeRefuseeSurUnMemeSommet()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        CarteGeorefTests.Retoucher(CC, 1)
        Dim F = Outil(Of Formes.Dessin.Polygones.DessinPolygonesScinder)()
        Clique(F, "Button5")
        Clic(2, 47)
        Clic(2.5, 47.5)
        Clique(F, "Button1")
        Clic(2, 47)

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
    End Sub

    ''' <summary>
    ''' A map whose zone Z1 has two parts, its square and a small square beside it; Retoucher > Scinder les zones, part 0
    ''' (the first left beside the major one), Appliquer, saved under a new name: the map written holds Z1's two parts
    ''' as two zones (an area of two parts could not be split, nor part 0 chosen).
    ''' </summary>
    <Fact>
    Public Sub ZoneDeDeuxPartiesScindee()
        Dim Lignes As List(Of String) = File.ReadAllLines(Path.Combine(Dossier, "zones.mif")).ToList
        Dim i As Integer = Lignes.IndexOf("Region  1")
        Lignes(i) = "Region  2"
        Lignes.InsertRange(i + 1, {"  5", "1 47", "1.5 47", "1.5 47.5", "1 47.5", "1 47"})
        File.WriteAllLines(Path.Combine(Dossier, "deux.mif"), Lignes)
        File.Copy(Path.Combine(Dossier, "zones.mid"), Path.Combine(Dossier, "deux.mid"))
        MyMenuManager.MenuOuvreMSH(MSH("deux"))
        CarteGeorefTests.Retoucher(CC, 2)
        Dim F = Outil(Of Formes.Dessin.Polygones.DessinPolygonesScinderZones)()
        Reponses(GetType(MyAvertissement)) = Sub(A) A.DialogResult = DialogResult.Yes
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(S)
                Controle(Of Control)(S, "Nom").Text = "scindees"
                Clique(S, "Button2")
            End Sub
        Clique(F, "Button2")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.EndsWith("scindees.msh", CC.mCarte.FichierSourceMSH)
        Dim Lecteur As New Formats.MSH.MyMSH
        Lecteur.Lance(CC.mCarte.FichierSourceMSH, "", False)
        Assert.True(10 = Lecteur.Cs.Count, String.Join(" ", Enumerable.Range(0, Lecteur.Cs.Count).Select(Function(k) Lecteur.Cs.Item(k).Identifiant & ":" & CType(Lecteur.Cs.Item(k), Base.MyCarte).mPts.Count & ":" & CType(Lecteur.Cs.Item(k), Base.MyCarte).mPts(0).mOp.Bounds.ToString)))
        Dim Parties = Enumerable.Range(0, 10).Select(Function(k) CType(Lecteur.Cs.Item(k), Base.MyCarte)).Where(Function(Z) Not Z.Identifiant.StartsWith("Z")).ToArray
        Assert.Equal({"X = 2 ; Y = 47 ; Width = 1 ; Height = 1", "X = 1 ; Y = 47 ; Width = 0,5 ; Height = 0,5"}, Parties.Select(Function(Z) Z.mPts(0).mOp.Bounds.ToString))
    End Sub

    ''' <summary>
    ''' Couches > Réseaux > Dessin on the network layer, its first network modified (Modifier), a point clicked, Finaliser:
    ''' the network holds the new point and no other network is made (the identifier was left empty, so a network
    ''' without a name took the drawing, and the network's points were read again from its file). The same in Couches >
    ''' Polygones > Dessin on a polygon layer, its polygon Z1 modified: Z1 holds the new point, its ring closed again.
    ''' </summary>
    <Fact>
    Public Sub ReseauEtPolygoneModifiesGardentLeursPoints()
        File.Copy(Path.Combine(Dossier, "zones.mif"), Path.Combine(Dossier, "couche.mif"))
        File.Copy(Path.Combine(Dossier, "zones.mid"), Path.Combine(Dossier, "couche.mid"))
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {MSH("zones"), MSH("reseau"), MSH("couche")})
        ' Finaliser, in the drawing window's toolbar.
        Dim Finaliser = Sub(F As Form) GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Controle(Of Control)(F, "HGButton119"), {EventArgs.Empty})

        CarteCouchesTests.Clic(MenuCouches, 2, 6)
        Dim D As Form = Outil(Of Formes.Dessin.Reseaux.DessinReseaux)()
        Controle(Of ComboBox)(D, "ListeGR").Text = "reseau"
        Dim ID As String = Controle(Of Control)(D, "SelID").Text
        Dim Avant As Integer = CType(CC.mCarte.mListeCouches("reseau")(ID), Couches.MyReseau).mPts(0).mOp.Count
        Clique(D, "Button2")
        Clic(3.1, 47.1)
        Finaliser(Outil(Of Formes.Dessin.Reseaux.DessinReseauxIdentifiant)())
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim Reseaux = CType(CC.mCarte.mListeCouches("reseau"), Couches.MyReseaux)
        Assert.Equal(7, Reseaux.Count)
        Assert.Equal(Avant + 1, CType(Reseaux(ID), Couches.MyReseau).mPts(0).mOp.Count)

        CarteCouchesTests.Clic(MenuCouches, 1, 6)
        D = Outil(Of Formes.Dessin.Polygones.DessinPolygones)()
        Controle(Of ComboBox)(D, "ListeGR").Text = "couche"
        Controle(Of ComboBox)(D, "ListeID").Text = "Z1"
        Clique(D, "Button15")
        Clic(2.5, 47.9)
        Finaliser(Outil(Of Formes.Dessin.Polygones.DessinPolygonesIdentifiant)())
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        ' The square's five points, the one clicked and the first one again.
        Assert.Equal(7, CType(CC.mCarte.mListeCouches("couche")("Z1"), Couches.MyPolygone).mPts(0).mOp.Count)
    End Sub

    ''' <summary>
    ''' Couches > Rasters > Gestion, a raster's properties, its opacity set to 40, then the window closed by its frame:
    ''' the raster takes 40 and the raster list shows again (the opacity was never written, and the list stayed hidden).
    ''' </summary>
    <Fact>
    Public Sub OpaciteDUnRaster()
        MyMenuManager.MenuOuvreMSH(MSH("zones"))
        Dim Fonds As String = Directory.CreateDirectory(Path.Combine(Dossier, "fonds")).FullName
        Using B As New Bitmap(100, 100)
            B.Save(Path.Combine(Fonds, "fond.png"), Imaging.ImageFormat.Png)
        End Using
        File.WriteAllLines(Path.Combine(Fonds, "fond.pgw"), {"0.01", "0", "0", "-0.01", "2", "48"})
        CC.mCarte.Rasters.Open(Fonds, CC.mCarte, True, "")
        CarteCouchesTests.Clic(MenuCouches, 7, 0)
        Dim D = Outil(Of Formes.Dessin.Rasters.DessinRasters)()
        Controle(Of ListBox)(D, "LRasters").SelectedIndex = 0
        Clique(D, "ProprietesRaster")
        Dim F = Outil(Of Formes.Dessin.Rasters.DessinRastersProprietes)()
        Controle(Of NumericUpDown)(F, "Opac").Value = 40
        F.Close()
        Application.DoEvents()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(40, CType(CC.mCarte.Rasters, IDictionary).Values.Cast(Of Couches.Rasters.MyRasters).Single()(0).Opacite)
        Assert.True(D.Visible)
    End Sub

    ''' <summary>
    ''' A box plot's chart settings (the report's Graphique dialog) in an English culture, the law's parameters typed
    ''' 2.5 and 0.5: they read 2.5 and 0.5 (the point became a comma, read as a group separator: 25 and 5).
    ''' </summary>
    <Fact>
    Public Sub ParametresDeLoiEnCultureAnglaise()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Dim P As New Couches.Rapports.MyRapportBoxPlot.MyParamGraph
        Reponses(GetType(Formes.Dessin.Rapports.DessinRapportGraph)) =
            Sub(F)
                Controle(Of Control)(F, "ParamLoi1").Text = "2.5"
                Controle(Of Control)(F, "ParamLoi2").Text = "0.5"
                Clique(F, "Button1")
            End Sub
        P.SetGraphParam()

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal({2.5, 0.5}, {P.ParamLoi1, P.ParamLoi2})
    End Sub

    ''' <summary>A sample of 50 drawn from the uniform law holds 50 values, all above 0 (a 51st slot stayed 0).</summary>
    <Fact>
    Public Sub EchantillonGenereDeLaTailleDemandee()
        Dim E As New Couches.Rapports.ClasseECH(New Base.Variables.MyStat With {.TVal = {1.0, 2.0}})
        E.Taille = 50
        E.LoiDeProba = Selrazo.Stat.NomLoiProba.UNIF
        E.GenereLoi()
        Dim S = CType(GetType(Couches.Rapports.ClasseECH).GetField("Stat", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(E), Base.Variables.MyStat)
        Assert.Equal(50, S.N)
        Assert.True(S.Min > 0)
    End Sub

    ''' <summary>Classes given as 0.5 for a uniform sample: three bounds, low end, 0.5 and high end (a fourth stayed 0).</summary>
    <Fact>
    Public Sub ClassesDonneesSansBorneNulle()
        Dim E As New Couches.Rapports.ClasseECH(New Base.Variables.MyStat With {.TVal = {1.0, 2.0}})
        E.Classes = "0.5"
        E.Taille = 50
        E.LoiDeProba = Selrazo.Stat.NomLoiProba.UNIF
        E.GenereLoi()
        Dim T = CType(GetType(Couches.Rapports.ClasseECH).GetField("mTClasses", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(E), Double())
        Assert.Equal(3, T.Length)
        Assert.True(T(0) < 0.5 And T(2) > 0.5)
    End Sub

    ''' <summary>
    ''' Couches > Réseaux > Plus court chemin on the network, then Etiquettes des noeuds d'origine, confirmed: the label
    ''' dialog opens on the layer's origin label (it had no layer to list the labels of, and its opening raised an error).
    ''' </summary>
    <Fact>
    Public Sub EtiquettesDesNoeudsDuPlusCourtChemin()
        MyMenuManager.MenuOuvreMSH(MSH("reseau"))
        CarteCouchesTests.Clic(MenuCouches, 2, 8)
        Dim D = Outil(Of Formes.Dessin.Reseaux.Dijkstra)()
        Reponses(GetType(Formes.Dessin.Etiquettes.DessinEtiquettesProprietes)) = Sub(P) P.DialogResult = DialogResult.OK
        Clique(D, "Button5")

        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Empty(Reponses)
    End Sub

End Class
