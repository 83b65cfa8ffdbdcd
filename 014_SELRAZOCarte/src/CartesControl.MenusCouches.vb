' Builds and handles the map control's context menus: stored queries, layer-group selection,
' drawing-tool launchers, the legend, diagram, scale and title entries, and their docking
' positions. The click handlers identify the clicked entry by its position among its siblings
' (IndexOf in the parent's Items), not by its text or tag, so inserting or reordering menu entries
' changes which Case runs. Docking commands from several handlers all go through
' MenuDockableManager. It compares dock bounds before and after the change and queues only the
' moved areas for a partial redraw. Property edits call mDockManager.Redraw, then either a full or
' a partial rebuild of the final bitmap, then Invalidate. Title handlers share the onTitre field,
' fill it from mPoint and clear it after each use.
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Carte.Couches
Imports Selrazo.Windows.Forms
Imports Selrazo.Data
Imports Selrazo.Data.Database
Imports Selrazo.Data.Formes
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Formes.Tools
Imports Selrazo.Carte.Formes.Variables
Imports Selrazo.Carte.Formes.Proprietes
Imports Selrazo.Carte.Formes.Dessin.Points
Imports Selrazo.Carte.Formes.Dessin.Cercles
Imports Selrazo.Carte.Formes.Dessin.Flux
Imports Selrazo.Carte.Formes.Dessin.Polygones
Imports Selrazo.Carte.Formes.Dessin.Reseaux
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Utilities
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Windows.DockForms

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl

#Region "Menu contextuel"

#Region "Legende Graphiques"

    ''' <summary>
    ''' Builds the diagram context menu with four top-level entries, labelled from NEWLANG and all
    ''' wired to MenuGraphIA_Click. That handler dispatches by position and has no Case 0, so the
    ''' first entry does nothing when clicked itself. The first entry instead holds two submenus
    ''' whose docking items SetDockMenu wires to the diagram-legend and diagram-graph docking
    ''' handlers. The finished strip is assigned as P's ContextMenuStrip.
    ''' </summary>
    Friend Sub ContexteMenuGraphIA()
        Dim handlerdock1 As EventHandler = AddressOf MenuAncrageDockableDiagrammeLegende_Click
        Dim handlerdock2 As EventHandler = AddressOf MenuAncrageDockableDiagrammeGraph_Click
        Dim handler As EventHandler = AddressOf MenuGraphIA_Click
        Dim contextmenu As New ContextMenuStrip
        contextmenu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.IA.1"), handler, Keys.None))
        ' Each submenu is added and then fetched back by index (0, then 1), so every SetDockMenu
        ' call must come after the Add it refers to.
        CType(contextmenu.Items(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.IA.1.1"), Nothing, Keys.None))
        SetDockMenu(CType(CType(contextmenu.Items(0), MyToolStripMenuItem).DropDownItems(0), MyToolStripMenuItem), handlerdock1)
        CType(contextmenu.Items(0), MyToolStripMenuItem).DropDownItems.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.IA.1.2"), Nothing, Keys.None))
        SetDockMenu(CType(CType(contextmenu.Items(0), MyToolStripMenuItem).DropDownItems(1), MyToolStripMenuItem), handlerdock2)
        contextmenu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.IA.2"), handler, Keys.None))
        contextmenu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.IA.3"), handler, Keys.None))
        contextmenu.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.IA.4"), handler, Keys.None))
        P.ContextMenuStrip = contextmenu
    End Sub

#End Region

#Region "Requetes menu contextuel"

    ''' <summary>
    ''' Position 0 opens the query settings. Any other position is matched to a stored query by its
    ''' displayed text and then run with an argument that depends on how many objects are selected.
    ''' Any exception in this block, including the conversion to IRequetable, ends in a warning
    ''' message instead of propagating out of the click.
    ''' </summary>
    Public Sub MenuRequetes_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        If CF IsNot Nothing Then
            Try
                ' The conversion is inside the Try, so an object that does not implement
                ' IRequetable produces a warning rather than an unhandled error.
                Dim mObj As IRequetable = CF
                Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
                Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
                Select Case tme_index
                    Case 0
                        mObj.SetProprietesRequetes()
                    Case Else
                        Dim mTxt As String = Item.Text
                        ' When no stored query carries this caption the lookup gives Nothing and
                        ' the click does nothing.
                        Dim RequeteID As MyDatabaseRequete = mObj.Requetes.Item(mTxt)

                        If RequeteID IsNot Nothing Then
                            ' One selected ID is translated through mCarte into its position in
                            ' the file and passed alone. Several selected IDs are passed as the
                            ' row array from GetArrayFichierIndexSelection. An empty selection
                            ' runs the query with no object argument.
                            If CF.SelectedIDs.Count = 1 Then
                                Dim ObjectDescriptif As Integer = mCarte(CF.SelectedIDs(0)).IndexPostionDansFichier
                                mObj.ExecuteQueury(RequeteID.ID_OBJECT, ObjectDescriptif)
                            ElseIf CF.SelectedIDs.Count > 1 Then
                                Dim TabFichierIndex As Config.Index.MyRowIDArray = CF.GetArrayFichierIndexSelection
                                mObj.ExecuteQueury(RequeteID.ID_OBJECT, TabFichierIndex)
                            Else
                                mObj.ExecuteQueury(RequeteID.ID_OBJECT)
                            End If
                        End If
                End Select

            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
            End Try
        End If
    End Sub

#End Region

#Region "Données et calques menu contextuel"

    ''' <summary>
    ''' In module mode a new standalone DonneesPanel is opened on every call. Otherwise
    ''' ToolWindowFactory is asked to show the data tool window. This control is passed in both
    ''' cases.
    ''' </summary>
    Public Sub AfficherPanelDonnees()
        If IsModule Then
            Dim PD As New Formes.Variables.DonneesPanel(Me)
            PD.Show()
        Else
            Selrazo.Carte.Formes.Tools.ToolWindowFactory.AfficherToolsDonneesPanel(Me)
        End If
    End Sub

    ''' <summary>
    ''' Module mode builds a MyEditLigne from AppliForm, mPanelEditeurLigne and mED. Otherwise
    ''' display goes through ToolWindowFactory.
    ''' </summary>
    Public Sub AfficherEditeurLigne()
        If IsModule Then
            Dim PD As New Data.Formes.MyEditLigne(Me.AppliForm, mPanelEditeurLigne, Me.mED)
            PD.Show()
        Else
            Selrazo.Carte.Formes.Tools.ToolWindowFactory.AfficherToolsDonneesEditeurLigne(Me)
        End If

    End Sub

    ''' <summary>
    ''' Same split as the data panel: a new CalquesPanel in module mode, the tool window factory
    ''' otherwise.
    ''' </summary>
    Public Sub AfficherCalques()
        If IsModule Then
            Dim PD As New Formes.Variables.CalquesPanel(Me)
            PD.Show()
        Else
            Selrazo.Carte.Formes.Tools.ToolWindowFactory.AfficherToolsCalques(Me)
        End If

    End Sub

    ''' <summary>
    ''' Unlike the other Afficher methods, both branches create a new form. Module mode uses
    ''' ProjectionsPanel; otherwise a ProjectionsPanelDialog is given AppliForm and this control.
    ''' </summary>
    Public Sub AfficherProjections()
        If IsModule Then
            Dim PD As New Formes.Variables.ProjectionsPanel(Me)
            PD.Show()
        Else
            Dim PD As New Formes.Variables.ProjectionsPanelDialog(Me.AppliForm, Me)
            PD.Show()
        End If
    End Sub

#End Region

#End Region

#Region "Objets de menu"


#Region "Points"

    ''' <summary>
    ''' Points menu. Only positions 0, 2, 3, 5, 7, 8 and 9 act; positions 1, 4, 6 and any beyond 9
    ''' fall through doing nothing. Position 2 imports points through a hidden DessinVilles form.
    ''' Position 7 switches the group list to the map-level type name. Position 8 counts points and
    ''' position 9 opens the data panel.
    ''' </summary>
    Private Sub MenuPOINTS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 0
                DessinGestionVilles()
            Case 2
                ' The drawing form is created only while the field is empty. Show followed by
                ' Visible = False creates its window and runs its load without leaving it on
                ' screen. Only this variant hooks Compile to onCompile and calls SetCarteControl;
                ' the other drawing forms receive the control through their constructor.
                If DVilles Is Nothing Then
                    DVilles = New DessinVilles(Me.AppliForm)
                    AddHandler DVilles.Compile, AddressOf onCompile
                    DVilles.SetCarteControl(Me)
                    DVilles.Show()
                    DVilles.Visible = False
                End If
                ' The import runs on the hidden form, and Close is called as soon as it returns.
                DVilles.OuvrePointsMSH()
                DVilles.Close()
            Case 3
                EnregistrerGroupePointsSelectionne()
            Case 5
                OuvreValeursPointsGroupeSelectionne()
            Case 7
                ' Selects the map-level entry by writing the name of TypeDeParent.Carte into the
                ' group list of mPanelDC.
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                CompterPoints()
            Case 9
                AfficherPanelDonnees()
        End Select
    End Sub

#End Region

#Region "Cercles"

    ''' <summary>
    ''' Same layout as the points menu, except position 8 opens the data panel and there is no count
    ''' entry. DessinCercles takes AppliForm and this control in its constructor.
    ''' </summary>
    Private Sub MenuCERCLES_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 0
                DessinCercles()
            Case 2
                ' Created hidden on first use, as in the points menu, then closed right after
                ' OuvreCerclesMSH.
                If DCercles Is Nothing Then
                    DCercles = New Selrazo.Carte.Formes.Dessin.Cercles.DessinCercles(Me.AppliForm, Me)
                    DCercles.Show()
                    DCercles.Visible = False
                End If
                DCercles.OuvreCerclesMSH()
                DCercles.Close()
            Case 3
                EnregistrerGroupeCerclesSelectionne()
            Case 5
                OuvreValeursCerclesGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub

#End Region

#Region "Reseaux"

    ''' <summary>
    ''' Network menu, with the same position mapping as the circles menu: 0 draw, 2 import through a
    ''' hidden DessinReseaux, 3 save, 5 values, 7 map level, 8 data panel.
    ''' </summary>
    Private Sub MenuRESEAUX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 0
                DessinDeReseaux()
            Case 2
                If DReseaux Is Nothing Then
                    DReseaux = New DessinReseaux(Me.AppliForm, Me)
                    DReseaux.Show()
                    DReseaux.Visible = False
                End If
                DReseaux.OuvreReseauxMSH()
                DReseaux.Close()
            Case 3
                EnregistrerGroupeReseauxSelectionne()
            Case 5
                OuvreValeursReseauxGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub

#End Region

#Region "Flux"

    ''' <summary>
    ''' Flow menu, with the same position mapping; the import call on the hidden form is OuvreFlux.
    ''' </summary>
    Private Sub MenuFLUX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 0
                DessinFlux()
            Case 2
                If DFlux Is Nothing Then
                    DFlux = New Selrazo.Carte.Formes.Dessin.Flux.DessinFlux(Me.AppliForm, Me)
                    DFlux.Show()
                    DFlux.Visible = False
                End If
                DFlux.OuvreFlux()
                DFlux.Close()
            Case 3
                EnregistrerGroupeFluxSelectionne()
            Case 5
                OuvreValeursFluxGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub
#End Region

#Region "Polygones"

    ''' <summary>
    ''' Polygon menu, with the same position mapping; the import goes through a hidden
    ''' DessinPolygones and OuvrePolysMSH.
    ''' </summary>
    Private Sub MenuPOLYS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 0
                DessinPolygones()
            Case 2
                If DPolys Is Nothing Then
                    DPolys = New Selrazo.Carte.Formes.Dessin.Polygones.DessinPolygones(Me.AppliForm, Me)
                    DPolys.Show()
                    DPolys.Visible = False
                End If

                DPolys.OuvrePolysMSH()
                DPolys.Close()
            Case 3
                EnregistrerGroupePolygonesSelectionne()
            Case 5
                OuvreValeursPolygonesGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub

#End Region


#Region "Proprietes des couches : menus contextuels"

    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' DEBUT Couche POLYS
    ' ########################################################
    Private Sub MenuCouchePolys_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Maps a clicked layer entry to a polygon group by position. The empty check and the Count
        ' > index check end the handler before the walk could run past the collection. The
        ' enumerator is then advanced until the running counter equals the entry's position.
        ' Example: with three groups and a click on the third entry (index 2), two entries are
        ' skipped, the list is set to Polygone, and the third key goes into NomGroupe. This only
        ' matches when the menu entries are in the collection's enumeration order.
        If Not mCarte.Polygones.Count > 0 Then Exit Sub

        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        If Not mCarte.Polygones.Count > tme_index Then Exit Sub

        Dim m_enum As Collections.IDictionaryEnumerator = mCarte.Polygones.GetEnumerator
        Dim index As Integer = 0
        Dim entry As DictionaryEntry
        While m_enum.MoveNext
            entry = m_enum.Current
            If index = tme_index Then
                mPanelDC.ListeGroupe.Text = TypeDeParent.Polygone.ToString
                ' DictionaryEntry.Key is typed Object and is converted to the string shown in
                ' NomGroupe.
                mPanelDC.NomGroupe.Text = entry.Key
                Exit Sub
            End If
            index += 1
        End While
    End Sub
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' FIN Couche POLYS
    ' ########################################################
#End Region

#Region "Proprietes des couches : menus contextuels"

    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' DEBUT Couche POINTS
    ' ########################################################
    Private Sub MenuCouchePoints_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same position-to-key walk as the polygon handler, over mCarte.Points, labelling the
        ' group type as Point.
        If Not mCarte.Points.Count > 0 Then Exit Sub

        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        If Not mCarte.Points.Count > tme_index Then Exit Sub

        Dim m_enum As Collections.IDictionaryEnumerator = mCarte.Points.GetEnumerator
        Dim index As Integer = 0
        Dim entry As DictionaryEntry
        While m_enum.MoveNext
            entry = m_enum.Current
            If index = tme_index Then
                mPanelDC.ListeGroupe.Text = TypeDeParent.Point.ToString
                mPanelDC.NomGroupe.Text = entry.Key
                Exit Sub
            End If
            index += 1
        End While
    End Sub
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' FIN Couche POINTS
    ' ########################################################
#End Region

#Region "Proprietes des couches : menus contextuels"

    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' DEBUT Couche CERCLES
    ' ########################################################
    Private Sub MenuCoucheCercles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same position-to-key walk over mCarte.Cercles, labelling the group type as Cercle.
        If Not mCarte.Cercles.Count > 0 Then Exit Sub

        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        If Not mCarte.Cercles.Count > tme_index Then Exit Sub

        Dim m_enum As Collections.IDictionaryEnumerator = mCarte.Cercles.GetEnumerator
        Dim index As Integer = 0
        Dim entry As DictionaryEntry
        While m_enum.MoveNext
            entry = m_enum.Current
            If index = tme_index Then
                mPanelDC.ListeGroupe.Text = TypeDeParent.Cercle.ToString
                mPanelDC.NomGroupe.Text = entry.Key
                Exit Sub
            End If
            index += 1
        End While
    End Sub
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' FIN Couche CERCLES
    ' ########################################################
#End Region

#Region "Proprietes des couches : menus contextuels"

    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' DEBUT Couche FLUX
    ' ########################################################
    Private Sub MenuCoucheFlux_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same position-to-key walk over mCarte.Flux, labelling the group type as Flux.
        If Not mCarte.Flux.Count > 0 Then Exit Sub

        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        If Not mCarte.Flux.Count > tme_index Then Exit Sub

        Dim m_enum As Collections.IDictionaryEnumerator = mCarte.Flux.GetEnumerator
        Dim index As Integer = 0
        Dim entry As DictionaryEntry
        While m_enum.MoveNext
            entry = m_enum.Current
            If index = tme_index Then
                mPanelDC.ListeGroupe.Text = TypeDeParent.Flux.ToString
                mPanelDC.NomGroupe.Text = entry.Key
                Exit Sub
            End If
            index += 1
        End While
    End Sub
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' FIN Couche FLUX
    ' ########################################################
#End Region

#Region "Proprietes des couches : menus contextuels"

    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' DEBUT Couche RESEAUX
    ' ########################################################
    Private Sub MenuCoucheReseaux_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Same position-to-key walk over mCarte.Reseaux, labelling the group type as Reseau.
        If Not mCarte.Reseaux.Count > 0 Then Exit Sub

        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        If Not mCarte.Reseaux.Count > tme_index Then Exit Sub

        Dim m_enum As Collections.IDictionaryEnumerator = mCarte.Reseaux.GetEnumerator
        Dim index As Integer = 0
        Dim entry As DictionaryEntry
        While m_enum.MoveNext
            entry = m_enum.Current
            If index = tme_index Then
                mPanelDC.ListeGroupe.Text = TypeDeParent.Reseau.ToString
                mPanelDC.NomGroupe.Text = entry.Key
                Exit Sub
            End If
            index += 1
        End While
    End Sub
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' FIN Couche RESEAUX
    ' ########################################################
#End Region

#Region "Graph : menus contextuels"

    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' DEBUT Graph
    ' ########################################################
    Private Sub MenuGraphIA_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Position 0 is the entry holding the docking submenu and has no Case here. Positions 1
        ' and 2 edit the diagram legend or the graph legend. Position 3 opens the dock manager
        ' settings.
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 1
                ' FilesID is emptied first, so the partial redraw covers only the rectangles
                ' queued below.
                mCarte.FilesID.Clear()
                ' The legend's bounds are queued both before and after SetProprietes. This way the
                ' area it covered before the edit is redrawn along with the area it covers after.
                ' Example: a legend that shrinks from 150x80 to 100x50 still has its old 150x80
                ' area included.
                mCarte.AddFilesID(CF.Graphs.Legend.GetBounds)
                CF.Graphs.Legend.SetProprietes()
                mCarte.AddFilesID(CF.Graphs.Legend.GetBounds)
                mCarte.mDockManager.Redraw(mCarte, CF.Graphs.Legend)
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()
            Case 2
                ' Same before-and-after queuing for the graph legend; FilesID is not cleared in
                ' this branch.
                mCarte.AddFilesID(CF.Graphs.GraphLegend.GetBounds)
                CF.Graphs.GraphLegend.SetProprietes()
                mCarte.AddFilesID(CF.Graphs.GraphLegend.GetBounds)
                mCarte.mDockManager.Redraw(mCarte, CF.Graphs.GraphLegend)
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()
            Case 3
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

#End Region

#Region "LegendeCarte : menus contextuels"

    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' ########################################################
    ' DEBUT LegendeCarte
    ' ########################################################
    Private Sub MenuLegendeIA_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Actions for the layer legend. Position 1 renames the layer label, 2 edits legend
        ' properties, 3 hides the legend, 4 opens the drawing tool for the layer's type, and 5
        ' opens the dock manager settings. Each visible change redraws the legend in the dock
        ' manager and then rebuilds the whole final bitmap, not a partial region.
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Dim mDocka As ILegendable = Me.mCarte.mListeCouches
        Dim mLegende As IDockable = Me.mCarte.mListeCouches.Legende
        Select Case tme_index
            Case 1
                Dim _Form As New LabelCouche(CF.LabelCouche)
                ' Only an OK result stores the dialog's text as the new label and redraws; any
                ' other result leaves the label as it was.
                If _Form.ShowDialog = DialogResult.OK Then
                    CF.LabelCouche = _Form.LibelleCouche.Text
                    mCarte.mDockManager.Redraw(Me.mCarte, mLegende)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            Case 2
                ' The legend is converted to MyLegends to reach SetProprietes. The redraw runs
                ' only when that call returns True.
                Dim OKLegende As Boolean = CType(mLegende, Legendes.MyLegends).SetProprietes()
                If OKLegende Then
                    mCarte.mDockManager.Redraw(Me.mCarte, mLegende)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            Case 3 'Masquer
                ' Hiding only clears IsAffiche; the redraw and the full rebuild that follow make
                ' the change visible.
                mLegende.IsAffiche = False
                mCarte.mDockManager.Redraw(Me.mCarte, mLegende)
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            Case 4
                ' A TypeParent value without a Case here, such as Carte, opens no drawing tool.
                Select Case CF.TypeParent
                    Case TypeDeParent.Polygone
                        Me.DessinPolygones()
                    Case TypeDeParent.Reseau
                        Me.DessinDeReseaux()
                    Case TypeDeParent.Point
                        Me.DessinGestionVilles()
                    Case TypeDeParent.Flux
                        Me.DessinFlux()
                    Case TypeDeParent.Cercle
                        Me.DessinCercles()
                End Select

            Case 5
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

#End Region

#Region "Titre : menus contextuels"

    ''' <summary>
    ''' Each docking handler picks one dockable and forwards the clicked position to
    ''' MenuDockableManager. Every docking submenu must therefore list its actions in that method's
    ''' order: front, back, floating, then the eight anchors.
    ''' </summary>
    Private Sub MenuAncrageDockableLegende_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim mID As IDockable = CF.Intervals.mLegends
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        MenuDockableManager(tme_index, mID)
    End Sub

    ''' <summary>
    ''' Same forwarding, for the graph legend held by the Intervals object of the selected factory.
    ''' </summary>
    Private Sub MenuAncrageDockableGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim mID As IDockable = CF.Intervals.mGraphLegend
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        MenuDockableManager(tme_index, mID)
    End Sub

    ''' <summary>
    ''' Runs only when a layer legend exists and the selected factory's type is not Carte. Both
    ''' operands of And are evaluated.
    ''' </summary>
    Private Sub MenuAncrageDockableLegendeIA_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim mID As IDockable = Me.mCarte.mListeCouches.Legende
        If mID IsNot Nothing And Not CF.TypeParent = Fonctions.TypeDeParent.Carte Then
            Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
            MenuDockableManager(tme_index, mID)
        End If
    End Sub

    ''' <summary>
    ''' Forwards to the docking logic for the diagram legend of the selected factory.
    ''' </summary>
    Private Sub MenuAncrageDockableDiagrammeLegende_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim mID As IDockable = CF.Graphs.Legend
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        MenuDockableManager(tme_index, mID)
    End Sub

    ''' <summary>
    ''' Forwards to the docking logic for the diagram graph legend of the selected factory.
    ''' </summary>
    Private Sub MenuAncrageDockableDiagrammeGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim CF As Couches.MyCoucheFactory = Me.GetCoucheFactorySelected
        Dim mID As IDockable = CF.Graphs.GraphLegend
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        MenuDockableManager(tme_index, mID)
    End Sub

    ''' <summary>
    ''' The scale object is passed directly, with no factory lookup.
    ''' </summary>
    Private Sub MenuAncrageEchelle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        MenuDockableManager(tme_index, mCarte.mEchelle)
    End Sub

    ''' <summary>
    ''' Applies a docking action chosen by menu position to one dockable, then queues for a partial
    ''' redraw only the areas whose bounds changed. Position 0 brings the element to the front and 1
    ''' sends it to the back. Positions 2 to 10 set the anchor: floating, top, top-right, top-left,
    ''' bottom, bottom-right, bottom-left, left, right. Any other position changes nothing; FilesID
    ''' is still cleared and the partial redraw still runs.
    ''' </summary>
    Public Sub MenuDockableManager(ByVal index As Integer, ByVal ID As IDockable)

        ' Bounds are captured before the action so they can be compared with the bounds
        ' afterwards.
        Dim m_oldbounds As List(Of Rectangle) = Me.mCarte.mDockManager.GetListeBounds
        Select Case index
            Case 0
                mCarte.mDockManager.BringTofront(ID)
                ' After a z-order change, the block of the element's current anchor is redrawn
                ' immediately. Anchor changes rely only on the bounds comparison below.
                mCarte.mDockManager.RedrawByBlock(ID.Ancre)
            Case 1
                mCarte.mDockManager.SendToBack(ID)
                mCarte.mDockManager.RedrawByBlock(ID.Ancre)
            Case 2
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Flottant)
            Case 3
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Haut)
            Case 4
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.HautDroite)
            Case 5
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.HautGauche)
            Case 6
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Bas)
            Case 7
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.BasDroite)
            Case 8
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.BasGauche)
            Case 9
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Gauche)
            Case 10
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Droite)
        End Select

        ' The comparison pairs old and new rectangles by position in the list, so GetListeBounds
        ' must return the same number of elements in the same order before and after the action.
        Dim m_newbounds As List(Of Rectangle) = Me.mCarte.mDockManager.GetListeBounds
        mCarte.FilesID.Clear()
        ' For every element whose rectangle changed, both the old and the new rectangle are
        ' queued. Example: an element moved from the top edge to the bottom edge adds its top
        ' rectangle and its bottom rectangle, and unchanged elements add nothing.
        For i As Integer = 0 To m_oldbounds.Count - 1
            If Not m_oldbounds(i).Equals(m_newbounds(i)) Then
                mCarte.AddFilesID(m_oldbounds(i))
                mCarte.AddFilesID(m_newbounds(i))
            End If
        Next
        ' The wait cursor is shown only while the partial rebuild runs, and is reset before
        ' Invalidate.
        P.Cursor = Cursors.WaitCursor
        mCarte.RedrawBMPFinalPartiel()
        P.Cursor = Cursors.Default
        P.Invalidate()

    End Sub

    ''' <summary>
    ''' Scale menu. Position 1 opens the scale settings through Echelle, 2 toggles the scale's
    ''' visibility, and 3 opens the dock manager settings. Position 0 has no action.
    ''' </summary>
    Private Sub MenuEchelle_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 1
                Me.Echelle()
            Case 2
                ' Each click flips IsAffiche, so the same entry both shows and hides the scale; a
                ' full rebuild follows.
                mCarte.mEchelle.IsAffiche = Not mCarte.mEchelle.IsAffiche
                mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            Case 3
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    ''' <summary>
    ''' Title menu. The title is looked up at mPoint, and nothing happens when no title is found
    ''' there. Position 1 edits the title's properties, 2 removes it, and 3 opens the dock manager
    ''' settings.
    ''' </summary>
    Private Sub MenuTitre_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
        Select Case tme_index
            Case 1
                ' onTitre is a shared field. It holds the found title only while this action runs
                ' and is reset to Nothing once the action is done.
                onTitre = mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
                If onTitre IsNot Nothing Then
                    ' The redraw happens only when SetProprietes returns True.
                    If onTitre.SetProprietes Then
                        mCarte.mDockManager.Redraw(mCarte, onTitre)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If
                    onTitre = Nothing
                End If
            Case 2
                onTitre = mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
                If onTitre IsNot Nothing Then
                    ' The title is removed by its Calque. The block redraw then uses the same
                    ' Calque value, read from onTitre after the removal.
                    mCarte.mTitre2.Remove(onTitre.Calque)
                    mCarte.mDockManager.RedrawByBlock(onTitre.Calque)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                    onTitre = Nothing
                End If
            Case 3
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    Private Sub MenuAncrageTitre_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The title under mPoint must be found before the clicked position is forwarded to the
        ' docking logic. On an empty spot the click does nothing.
        onTitre = mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
        If onTitre IsNot Nothing Then
            Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            Dim tme_index As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
            MenuDockableManager(tme_index, onTitre)
            onTitre = Nothing
        End If
    End Sub

#End Region

#End Region

End Class
