Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Carte
Imports Selrazo.Carte.MenuCarte
Imports Xunit

''' <summary>The data panel of a map whose layer has no table, on the host of CarteAnalysesTests.</summary>
Partial Public Class CarteAnalysesTests

    ''' <summary>
    ''' Table attributaire > Panneau des données on a map opened from a network alone, without its table: the data
    ''' view, which has opened no table yet, moves into the panel (its name was read as a path joined from nothing).
    ''' </summary>
    <Fact>
    Public Sub PanneauDesDonneesDUnReseauSansTable()
        Dim Reseau As String = MSH("reseau")
        File.Delete(Path.ChangeExtension(Reseau, "selrazo"))
        MyMenuManager.MenuOuvreMSH(New List(Of String) From {Reseau})
        Dim MenuAttributs As New ToolStripMenuItem
        Fenetre.Controls.OfType(Of MenuStrip).Single.Items.Add(MenuAttributs)
        MyMenuManager.SetMenuAttributs(MenuAttributs, CC)
        Clic(MenuAttributs, 13)
        Dim F = Outil(Of Formes.Tools.DonneesPanel)()
        Assert.Empty(Messages)
        Assert.Single(F.Controls.OfType(Of Selrazo.Data.DonneeControl))
    End Sub
End Class

''' <summary>The GPS window opened after the map's layer list was shown in its own tool window.</summary>
Partial Public Class CynorelFenetresTests

    ''' <summary>
    ''' Calques on a map window's toolbar, clicked three times: the shared layer list goes into the Calques tool
    ''' window, back to its docked panel as that window closes (it was disposed with it), into it again; Fenêtre > GPS
    ''' then opens and binds the list where it stands (the GPS window took its grandparent for the docked panel).
    ''' </summary>
    <Fact>
    Public Sub GPSOuvreApresLaFenetreDesCalques()
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(F)
                Controle(Of Control)(F, "Nom").Text = "zones.msh"
                Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        FermeFenetres()
        Fenetre(0)
        Dim Erreur As ThreadExceptionEventHandler = Sub(S, E) Messages.Add(E.Exception.ToString)
        AddHandler Application.ThreadException, Erreur
        Try
            Dim Calques = Barre("ToolBarCarte").SelectMany(Function(B) B.Items.Cast(Of ToolStripItem)).First(Function(I) CStr(I.Tag) = "C_TOOLS_CALQUES")
            For i As Integer = 1 To 3
                Calques.PerformClick()
                Application.DoEvents()
            Next
            Dim Liste = Descendants(Application.OpenForms.OfType(Of Formes.Tools.Calques).Single).OfType(Of Formes.Calques.CalqueControl).Single
            Fenetre(1)
            Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
            Assert.Equal(1, Cynorel.Champs.GPSC.Count)
            Assert.Same(Controle(Of Control)(Cynorel.Champs.GPSC(0), "CartesControl1"), Liste.CC)
        Finally
            RemoveHandler Application.ThreadException, Erreur
        End Try
    End Sub

    ''' <summary>
    ''' Modes > Zoom on a map window whose Sélection palette was saved as shown (it opens with the map), then Fenêtre >
    ''' GPS: the window opens (both palettes were handed the GPS window as a map); Zoom follows it, Sélection, which works
    ''' on a map's layers, is hidden and keeps its map; back on the map window both stand for it again.
    ''' </summary>
    <Fact>
    Public Sub GPSOuvreApresLesPalettesDeLaCarte()
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(F)
                Controle(Of Control)(F, "Nom").Text = "zones.msh"
                Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        Selrazo.Config.Déclarations.CONFIG.CARTE.ToolSelectionVisible = True
        FermeFenetres()
        Fenetre(0)
        Dim Erreur As ThreadExceptionEventHandler = Sub(S, E) Messages.Add(E.Exception.ToString)
        AddHandler Application.ThreadException, Erreur
        Try
            Barre("ToolBarCarte").SelectMany(Function(B) B.Items.Cast(Of ToolStripItem)).First(Function(I) CStr(I.Tag) = "C_TOOLS_ZOOM").PerformClick()
            Application.DoEvents()
            Dim Zoom = Formes.Tools.ToolWindowFactory.DToolsZoom, Selection = Formes.Tools.ToolWindowFactory.DToolsSelection
            Dim Carte = Controle(Of CartesControl)(Cynorel.Champs.CC(0), "CartesControl1")
            Fenetre(1)
            Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
            Assert.Equal(1, Cynorel.Champs.GPSC.Count)
            Assert.Same(Controle(Of Control)(Cynorel.Champs.GPSC(0), "CartesControl1"), Zoom.ICarteControl)
            Assert.False(Selection.Visible)
            Assert.Same(Carte, Selection.CarteControl)
            Cynorel.Champs.CC(0).Activate()
            Application.DoEvents()
            Assert.Same(Carte, Zoom.ICarteControl)
            Assert.True(Selection.Visible)
        Finally
            RemoveHandler Application.ThreadException, Erreur
            ' The Zoom palette only hides as it closes: disposed, so that no later test's Application.Exit closes it again.
            Dim Palette = Formes.Tools.ToolWindowFactory.DToolsZoom
            Formes.Tools.ToolWindowFactory.CloseEvent(Formes.Tools.ToolWindowEnum.Zoom)
            Palette?.Dispose()
            Formes.Tools.ToolWindowFactory.CloseEvent(Formes.Tools.ToolWindowEnum.Selection)
        End Try
    End Sub
End Class
