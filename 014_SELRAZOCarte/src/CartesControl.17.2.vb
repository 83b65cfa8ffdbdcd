' Context-menu click handlers for the map control, each reading the clicked MenuItem's Index and
' acting on the shared map object mCarte, the side panel mPanelDC and the drawing surface P. Group
' menus load, save or edit point, circle, network, flow and polygon groups. Layer menus pick a
' group by its position in the map's collections. Legend, graph, scale, title, inset, image and
' north-arrow menus change properties or anchoring and then repaint. Most repaints follow one
' order: queue the element's old bounds in FilesID, apply the change, queue the new bounds, call
' RedrawBMPFinalPartiel, then Invalidate P so the control repaints.
Imports System.Windows.Forms
Imports System.Collections
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO.Path
Imports System.Drawing.Imaging
Imports SELRAZO.Carte.Formes.Dessin.Points
Imports SELRAZO.Carte.Formes.Dessin.Flux
Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Carte.Formes.Dessin.Cercles
Imports SELRAZO.Carte.Formes.Dessin.Reseaux
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes.Dessin.Polygones
Imports SELRAZO.Carte.Formes.Proprietes

Partial Public Class CartesControl
    Inherits UserControl
    Implements ICarteControl
#Region "Déclarations des variables"

    'Ces pointeurs sont propres au mode Mouse Down sur les titres et les images en déplacement

#End Region

#Region "Procédures et Méthodes publiques"
    ''' <summary>
    ''' Exécute une requete sur la table attributaire d'un groupe
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Public Sub MenuRequetes_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The handler acts on the attributable group returned by GetIAttributableSelected; when
        ' that is Nothing the click does nothing.
        Dim IA As IAttributable = GetIAttributableSelected()
        If IA IsNot Nothing Then
            Dim IR As IRequetable
            Try
                ' Any exception raised in this block is caught below and ends the handler with
                ' a message. This includes a failed conversion of IA to IRequetable and a failure
                ' while running the query.
                IR = IA
                'Cas pour la sélection de la requete depuis  liste du groupe
                Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
                    ' Index 0 is the first item of the query menu and opens the query property
                    ' editor instead of running a query, so named queries must start at index 1.
                    Case 0
                        'Le 0 correspond au lien pour utilier le panel des variables 
                        IR.SetProprietesRequetes()
                    Case Else
                        ' The clicked item's caption is the key into IR.Requetes, so a menu
                        ' caption must match the stored query name exactly; if the lookup gives
                        ' Nothing, no query runs.
                        Dim msg As String = (DirectCast(sender, System.Windows.Forms.MenuItem)).Text
                        Dim ARequete As SELRAZO.Data.Database.MyDatabaseRequete = IR.Requetes(msg)
                        If ARequete IsNot Nothing Then
                            'This enables to manage query in obejcts
                            If mSelectedIDs.Count = 1 Then
                                ' With exactly one selected object, its ID is mapped through
                                ' mCarte to the object's position in the file, and that single
                                ' integer restricts the query.
                                Dim f As Integer = mCarte(mSelectedIDs.Item(0)).IndexPostionDansFichier
                                IR.ExecuteQueury(ARequete.ID_OBJECT, f)
                            ElseIf mSelectedIDs.Count > 1 Then
                                ' With several selected objects, the file positions from
                                ' GetArrayFichierIndexSelection are copied in order, one by one,
                                ' into the row-ID array type that ExecuteQueury expects. For
                                ' example, a selection holding positions 4, 9 and 12 yields a
                                ' three-element MyRowIDArray holding 4, 9 and 12.
                                Dim list As ArrayList = GetArrayFichierIndexSelection()
                                Dim newList As New SELRAZO.Data.Database.Index.MyRowIDArray()
                                For i As Integer = 0 To list.Count - 1
                                    newList.Add(list.Item(i))
                                Next
                                IR.ExecuteQueury(ARequete.ID_OBJECT, newList)
                            Else
                                ' With nothing selected, the overload without a row argument is
                                ' called.
                                IR.ExecuteQueury(ARequete.ID_OBJECT)
                            End If
                        End If
                End Select
            Catch ex As Exception
                ' Only the exception text is shown; the error goes no further, so a caller never
                ' sees the failure.
                MessageBox.Show(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' IsModule chooses which data panel to build: a panel that takes only this control, or a
    ''' dialog variant that also takes AppliForm. Either is opened with Show, so this returns at
    ''' once and does not wait for the user.
    ''' </summary>
    Public Sub AfficherPanelDonnees()
        If IsModule Then
            Dim frmDonnees As New Formes.Variables.DonneesPanel(Me)
            frmDonnees.Show()
        Else
            Dim frmDonnees As New Carte.Formes.Variables.DonneesPanelDialog(AppliForm, Me)
            frmDonnees.Show()
        End If
    End Sub

    ''' <summary>
    ''' Layer panel, chosen the same way as the data panel: IsModule picks the single-argument
    ''' panel, otherwise a dialog built with AppliForm; Show does not block.
    ''' </summary>
    Public Sub AfficherCalques()
        If IsModule Then
            Dim frmCalques As New Formes.Variables.CalquesPanel(Me)
            frmCalques.Show()
        Else
            Dim frmCalques As New Carte.Formes.Variables.CalquesPanelDialog(AppliForm, Me)
            frmCalques.Show()
        End If
    End Sub

    ''' <summary>
    ''' Projection panel, with the same IsModule choice and non-blocking Show as the other panel
    ''' openers.
    ''' </summary>
    Public Sub AfficherProjections()
        If IsModule Then
            Dim frmProjection As New Formes.Variables.ProjectionsPanel(Me)
            frmProjection.Show()
        Else
            Dim frmProjection As New Carte.Formes.Variables.ProjectionsPanelDialog(AppliForm, Me)
            frmProjection.Show()
        End If
    End Sub
#End Region

#Region "Gestion du clic menus groupes d'objets (points, réseaux, polygones..)"
    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuPOINTS_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Each Case matches a fixed position in the points menu. Indexes 1, 4 and 6 and any above
        ' 9 do nothing, so inserting or reordering menu items shifts which action runs.
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                'Afficher la liste
                DessinGestionVilles()
            Case 2
                'Ajouter un groupe de points
                If DVilles Is Nothing Then
                    DVilles = New DessinVilles(AppliForm)
                    AddHandler DVilles.Compile, AddressOf onCompile
                    DVilles.SetCarteControl(Me)

                    DVilles.Show()
                    DVilles.Visible = False
                End If
                DVilles.OuvrePointsMSH()
                ' The form is closed once loading returns; it was only used as a loader here.
                DVilles.Close()
            Case 3
                'Enregistrer un groupe de points
                EnregistrerGroupePointsSelectionne()
            Case 5
                'Variables des objets du groupe sélectionné
                OuvreValeursPointsGroupeSelectionne()
            Case 7
                ' Writing the Carte type name into the panel's group list switches the panel to
                ' the map-level entry rather than a specific group.
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                'Compter les points 
                CompterPoints()
            Case 9
                AfficherPanelDonnees()
        End Select
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuCERCLES_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same layout as the points menu, except the data panel sits at index 8 here, not 9,
        ' because this menu has no count item.
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                'Afficher la liste
                DessinCercles()
            Case 2
                'Ajouter un groupe de cercles
                If DCercles Is Nothing Then
                    DCercles = New DessinCercles(AppliForm, Me)
                    DCercles.Show()
                    DCercles.Visible = False
                End If
                DCercles.OuvreCerclesMSH()
                DCercles.Close()
            Case 3
                'Enregistrer un groupe de cercles
                EnregistrerGroupeCerclesSelectionne()
            Case 5
                'Variables des objets du groupe sélectionné
                OuvreValeursCerclesGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuRESEAUX_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same index layout as the circles menu: 0 list, 2 load, 3 save, 5 object variables, 7 map
        ' level, 8 data panel.
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                'Afficher la liste
                DessinDeReseaux()
            Case 2
                'Ajouter un groupe de réseaux
                If DReseaux Is Nothing Then
                    DReseaux = New DessinReseaux(AppliForm, Me)
                    DReseaux.Show()
                    DReseaux.Visible = False
                End If
                DReseaux.OuvreReseauxMSH()
                DReseaux.Close()
            Case 3
                'Enregistrer un groupe de réseaux
                EnregistrerGroupeReseauxSelectionne()
            Case 5
                'Variables des objets du groupe sélectionné
                OuvreValeursReseauxGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuFLUX_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same index layout as the circles and networks menus.
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                'Afficher la liste
                DessinFlux()
            Case 2
                'Ajouter un groupe de flux
                If DFlux Is Nothing Then
                    DFlux = New DessinFlux(AppliForm, Me)
                    DFlux.Show()
                    DFlux.Visible = False
                End If
                DFlux.OuvreFlux()
                DFlux.Close()
            Case 3
                'Enregistrer un groupe de flux
                EnregistrerGroupeFluxSelectionne()
            Case 5
                'Variables des objets du groupe sélectionné
                OuvreValeursFluxGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuPOLYS_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same index layout as the circles, networks and flows menus.
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 0
                'Afficher la liste
                DessinPolygones()
            Case 2
                'Ajouter un groupe de polygones
                If DPolys Is Nothing Then
                    DPolys = New DessinPolygones(AppliForm, Me)
                    DPolys.Show()
                    DPolys.Visible = False
                End If
                DPolys.OuvrePolysMSH()
                DPolys.Close()
            Case 3
                'Enregistrer un groupe de polygones
                EnregistrerGroupePolygonesSelectionne()
            Case 5
                'Variables des objets du groupe sélectionné
                OuvreValeursPolygonesGroupeSelectionne()
            Case 7
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString
            Case 8
                AfficherPanelDonnees()
        End Select
    End Sub

#End Region

#Region "Clic sur les couches"
    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuCouchePolys_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The clicked item's Index is taken as a position in the enumeration order of mPolygones,
        ' so the layer menu must be built in that same order. The loop counts entries until it
        ' reaches that position. For example, Index 2 with four groups skips two entries and
        ' selects the third group's key. An Index at or beyond Count selects nothing.
        If mCarte.mPolygones.Count > 0 Then
            Dim i As Integer = DirectCast(sender, System.Windows.Forms.MenuItem).Index
            If mCarte.mPolygones.Count > i Then
                Dim n As Integer = 0
                Dim dico As DictionaryEntry
                ' For Each into a DictionaryEntry needs the collection to enumerate
                ' DictionaryEntry items; the group name is taken from the entry's Key.
                For Each dico In mCarte.mPolygones
                    If n = i Then
                        ' The group type is written before the group name, the same order used in
                        ' each layer handler.
                        mPanelDC.ListeGroupe.Text = TypeDeParent.Polygone.ToString
                        mPanelDC.NomGroupe.Text = dico.Key
                        Exit For
                    End If
                    n += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuCouchePoints_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same positional lookup as the polygon layers, over mVilles: the item at enumeration
        ' position Index becomes the selected point group. An Index beyond the collection selects
        ' nothing.
        If mCarte.mVilles.Count > 0 Then
            Dim i As Integer = DirectCast(sender, System.Windows.Forms.MenuItem).Index
            If mCarte.mVilles.Count > i Then
                Dim n As Integer = 0
                Dim dico As DictionaryEntry
                For Each dico In mCarte.mVilles
                    If n = i Then
                        mPanelDC.ListeGroupe.Text = TypeDeParent.Point.ToString
                        mPanelDC.NomGroupe.Text = dico.Key
                        Exit For
                    End If
                    n += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuCoucheCercles_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same positional lookup over mCercles; the selected key is shown with the Cercle type
        ' name.
        If mCarte.mCercles.Count > 0 Then
            Dim i As Integer = DirectCast(sender, System.Windows.Forms.MenuItem).Index
            If mCarte.mCercles.Count > i Then
                Dim n As Integer = 0
                Dim dico As DictionaryEntry
                For Each dico In mCarte.mCercles
                    If n = i Then
                        mPanelDC.ListeGroupe.Text = TypeDeParent.Cercle.ToString
                        mPanelDC.NomGroupe.Text = dico.Key
                        Exit For
                    End If
                    n += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuCoucheFlux_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same positional lookup over mFlux; the selected key is shown with the Flux type name.
        If mCarte.mFlux.Count > 0 Then
            Dim i As Integer = DirectCast(sender, System.Windows.Forms.MenuItem).Index
            If mCarte.mFlux.Count > i Then
                Dim n As Integer = 0
                Dim dico As DictionaryEntry
                For Each dico In mCarte.mFlux
                    If n = i Then
                        mPanelDC.ListeGroupe.Text = TypeDeParent.Flux.ToString
                        mPanelDC.NomGroupe.Text = dico.Key
                        Exit For
                    End If
                    n += 1
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Procédure exécutée lors du clic sur les menus couches
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub MenuCoucheReseaux_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Same positional lookup over mReseaux; the selected key is shown with the Reseau type
        ' name.
        If mCarte.mReseaux.Count > 0 Then
            Dim i As Integer = DirectCast(sender, System.Windows.Forms.MenuItem).Index
            If mCarte.mReseaux.Count > i Then
                Dim n As Integer = 0
                Dim dico As DictionaryEntry
                For Each dico In mCarte.mReseaux
                    If n = i Then
                        mPanelDC.ListeGroupe.Text = TypeDeParent.Reseau.ToString
                        mPanelDC.NomGroupe.Text = dico.Key
                        Exit For
                    End If
                    n += 1
                Next
            End If
        End If
    End Sub

#End Region

#Region "Clic sur les graphs, légendes et inforegles de la carte"

    ''' <summary>
    ''' Diagram legend and diagram graph of the selected group. Each edit queues the bounds from
    ''' before and after SetProprietes, so the partial redraw covers both the area left empty and
    ''' the new one, even when the element grew or moved.
    ''' </summary>
    Private Sub MenuGraphIA_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim IA As IAttributable = GetIAttributableSelected()
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 1
                ' FilesID is emptied first so that only this legend's old and new rectangles are
                ' repainted.
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(IA.Graphs.mLegend.[GetBounds]())
                IA.Graphs.mLegend.SetProprietes()
                mCarte.AddFilesID(IA.Graphs.mLegend.[GetBounds]())
                mCarte.mDockManager.Redraw(mCarte, IA.Graphs.mLegend)
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()

                'Variables Graphique IA
            Case 2
                mCarte.AddFilesID(IA.Graphs.mGraphLegend.[GetBounds]())
                IA.Graphs.mGraphLegend.SetProprietes()
                mCarte.AddFilesID(IA.Graphs.mGraphLegend.[GetBounds]())
                mCarte.mDockManager.Redraw(mCarte, IA.Graphs.mGraphLegend)
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()
            Case 3
                ' Index 3 opens the dock manager's own properties, not the diagram's.
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    ''' <summary>
    ''' The first Select maps the selected group's type to its collection and that collection's
    ''' legend. For any other type IG stays Nothing, and the cases below that use IG rely on it
    ''' being set.
    ''' </summary>
    Private Sub MenuLegendeIA_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim IA As IAttributable = GetIAttributableSelected()

        Dim IG As IDockable = Nothing
        Dim ILegend As ILegendable
        Select Case IA.TypeParent
            Case TypeDeParent.Polygone
                ILegend = mCarte.mPolygones
                IG = mCarte.mPolygones.mLegend
            Case TypeDeParent.Reseau
                ILegend = mCarte.mReseaux
                IG = mCarte.mReseaux.mLegend
            Case TypeDeParent.Point
                ILegend = mCarte.mVilles
                IG = mCarte.mVilles.mLegend
            Case TypeDeParent.Flux
                ILegend = mCarte.mFlux
                IG = mCarte.mFlux.mLegend
            Case TypeDeParent.Cercle
                ILegend = mCarte.mCercles
                IG = mCarte.mCercles.mLegend
        End Select

        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 1
                'Titre de la Légende IA
                Dim frmTitre As New LabelCouche(IA.LabelCouche)
                If frmTitre.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    IA.LabelCouche = frmTitre.LibelleCouche.Text
                    mCarte.mDockManager.Redraw(mCarte, IG)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If

            Case 2
                'Variables Graphique IA
                Dim myLegend As Legendes.MyLegends = DirectCast(IG, Legendes.MyLegends)
                If myLegend.SetProprietes = True Then
                    mCarte.mDockManager.Redraw(mCarte, IG)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If

            Case 3
                ' Hides the legend and then redraws it through the dock manager, so the space it
                ' used is repainted.
                IG.IsAffiche = False
                mCarte.mDockManager.Redraw(mCarte, IG)
                mCarte.RedrawBMPFinal()
                P.Invalidate()

            Case 4
                'Afficher le panel 
                Select Case IA.TypeParent
                    Case TypeDeParent.Polygone
                        DessinPolygones()
                    Case TypeDeParent.Reseau
                        DessinDeReseaux()
                    Case TypeDeParent.Point
                        DessinGestionVilles()
                    Case TypeDeParent.Flux
                        DessinFlux()
                    Case TypeDeParent.Cercle
                        DessinCercles()
                End Select

            Case 5
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    ''' <summary>
    ''' Anchoring menu for the selected group's interval legends: the clicked position is passed
    ''' straight to MenuDockableManager, whose index table therefore applies to this menu too.
    ''' </summary>
    Private Sub MenuAncrageDockableLegende_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim IA As IAttributable = GetIAttributableSelected()
        Dim ID As IDockable = IA.Intervals.mLegends
        MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, ID)
    End Sub

    ''' <summary>
    ''' Same as above for the interval graph legend.
    ''' </summary>
    Private Sub MenuAncrageDockableGraph_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim IA As IAttributable = GetIAttributableSelected()
        Dim ID As IDockable = IA.Intervals.mGraphLegend
        MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, ID)
    End Sub

    ''' <summary>
    ''' Picks the selected group type's own legend; when the type matches none of the five cases, ID
    ''' stays Nothing and the click is ignored.
    ''' </summary>
    Private Sub MenuAncrageDockableLegendeIA_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim IA As IAttributable = GetIAttributableSelected()
        Dim ID As IDockable = Nothing
        Select Case IA.TypeParent
            Case TypeDeParent.Polygone
                ID = mCarte.mPolygones.mLegend
            Case TypeDeParent.Reseau
                ID = mCarte.mReseaux.mLegend
            Case TypeDeParent.Point
                ID = mCarte.mVilles.mLegend
            Case TypeDeParent.Flux
                ID = mCarte.mFlux.mLegend
            Case TypeDeParent.Cercle
                ID = mCarte.mCercles.mLegend
        End Select

        If ID IsNot Nothing Then
            MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, ID)
        End If
    End Sub

    ''' <summary>
    ''' Anchoring for the selected group's diagram legend, using the shared index table.
    ''' </summary>
    Private Sub MenuAncrageDockableDiagrammeLegende_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim IA As IAttributable = GetIAttributableSelected()
        Dim ID As IDockable = IA.Graphs.mLegend
        MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, ID)
    End Sub

    ''' <summary>
    ''' Anchoring for the selected group's diagram graph, using the shared index table.
    ''' </summary>
    Private Sub MenuAncrageDockableDiagrammeGraph_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim IA As IAttributable = GetIAttributableSelected()
        Dim ID As IDockable = IA.Graphs.mGraphLegend
        MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, ID)
    End Sub

    ''' <summary>
    ''' Anchoring for the map scale, using the shared index table.
    ''' </summary>
    Private Sub MenuAncrageEchelle_Click(ByVal sender As Object, ByVal e As EventArgs)
        MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, mCarte.mEchelle)
    End Sub

    ''' <summary>
    ''' Index 0 brings the element to the front, 1 sends it to the back, and 2 to 10 set an anchor.
    ''' Bounds of all docked elements are captured before and after, and only changed rectangles are
    ''' queued. For example, moving a legend from Rectangle(10,10,100,50) to
    ''' Rectangle(500,10,100,50) queues both rectangles, and untouched elements are left out. Any
    ''' other index changes nothing, so an empty list is redrawn.
    ''' </summary>
    Public Sub MenuDockableManager(index As Integer, ID As IDockable)
        'Gestion des ancrages
        Dim listeFrom As List(Of Rectangle) = mCarte.mDockManager.GetListeBounds()
        Select Case index
            Case 0
                'Amener au premier plan
                mCarte.mDockManager.BringTofront(ID)
                ' Changing the stacking order need not change any rectangle, so the comparison
                ' below may find nothing for it; the element's anchor block is repainted directly
                ' instead.
                mCarte.mDockManager.RedrawByBlock(ID.Ancre)
            Case 1
                'Renvoie en arrière-plan
                mCarte.mDockManager.SendToBack(ID)
                mCarte.mDockManager.RedrawByBlock(ID.Ancre)
            Case 2
                'Ancre Flottante
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Flottant)
            Case 3
                'Ancre Haut
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Haut)
            Case 4
                'Ancre HautDroite
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.HautDroite)
            Case 5
                'Ancre HautGauche
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.HautGauche)
            Case 6
                'Ancre Bas
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Bas)
            Case 7
                'Ancre BasDroite
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.BasDroite)
            Case 8
                'Ancre BasGauche
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.BasGauche)
            Case 9
                'Ancre Gauche
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Gauche)
            Case 10
                'Ancre Droite
                mCarte.mDockManager.SetAncrage(ID, AncreEnum.Droite)
        End Select

        ' The pairwise comparison below assumes both lists hold the same elements in the same
        ' order, with listeTo at least as long as listeFrom.
        Dim listeTo As List(Of Rectangle) = mCarte.mDockManager.GetListeBounds()

        mCarte.FilesID.Clear()

        For i As Integer = 0 To listeFrom.Count - 1
            ' For each changed element, both the old and the new rectangle are queued, so the
            ' vacated area is cleared and the new one is drawn.
            If Not listeFrom.Item(i).Equals(listeTo.Item(i)) Then
                mCarte.AddFilesID(listeFrom.Item(i))
                mCarte.AddFilesID(listeTo.Item(i))
            End If
        Next

        ' The wait cursor is shown only around the partial rebuild, which can take time on a large
        ' map.
        P.Cursor = Cursors.WaitCursor
        mCarte.RedrawBMPFinalPartiel()
        P.Cursor = Cursors.Default
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Scale menu: 1 defines the scale, 2 toggles its visibility, 3 opens dock manager properties;
    ''' index 0 does nothing.
    ''' </summary>
    Private Sub MenuEchelle_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 1
                'Définir ou afficher l'échelle '
                Echelle()

            Case 2
                'Afficher ou non l'échelle
                mCarte.mEchelle.IsAffiche = Not mCarte.mEchelle.IsAffiche
                mCarte.mDockManager.Redraw(mCarte, mCarte.mEchelle)
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            Case 3
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    Private Sub MenuTitre_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 1
                'Modifier ou non un titre
                onTitre = mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
                If onTitre IsNot Nothing Then
                    If onTitre.SetProprietes Then
                        mCarte.mDockManager.Redraw(mCarte, onTitre)
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If
                    ' onTitre is shared with mouse-down moving of titles, so it is reset once the
                    ' edit is done.
                    onTitre = Nothing
                End If

            Case 2
                'Supprimer un titre
                onTitre = mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
                If onTitre IsNot Nothing Then
                    ' The title is removed by its layer and then that same layer's block is
                    ' redrawn, so the reference is still needed after removal.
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

    Private Sub MenuAncrageTitre_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Nothing happens unless a title lies under mPoint; the field is cleared after anchoring,
        ' like in the title menu.
        onTitre = mCarte.mTitre2.GetTitre(mPoint.X, mPoint.Y)
        If onTitre IsNot Nothing Then
            MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, onTitre)
            onTitre = Nothing
        End If
    End Sub

    Private Sub MenuAncrageEncart_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The inset under mPoint is anchored with the shared index table, and the selection field
        ' is cleared afterwards.
        mSelEncart = mCarte.mEncart.GetEncart(mPoint.X, mPoint.Y)
        If mSelEncart IsNot Nothing Then
            MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, mSelEncart)
            mSelEncart = Nothing
        End If
    End Sub

    Private Sub MenuAncrageImage_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The image under mPoint is anchored the same way; onImage is reset so mouse-down moving
        ' does not pick it up.
        onImage = mCarte.mImages.GetImage(mPoint.X, mPoint.Y)
        If onImage IsNot Nothing Then
            MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, onImage)
            onImage = Nothing
        End If
    End Sub

    Private Sub MenuAncrageFlecheNord_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Anchoring for the north arrow, using the shared index table.
        MenuDockableManager(DirectCast(sender, System.Windows.Forms.MenuItem).Index, mCarte.mFlecheNord)
    End Sub

    ''' <summary>
    ''' Same layout as the scale menu: 1 defines the arrow, 2 toggles it with a full rebuild, 3
    ''' opens dock manager properties.
    ''' </summary>
    Private Sub MenuFlecheNord_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 1
                'Définir ou afficher la flèchenord
                GestionFlecheNord()

            Case 2
                'Afficher ou non la flèche nord
                mCarte.mFlecheNord.IsAffiche = Not mCarte.mFlecheNord.IsAffiche
                mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            Case 3
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    ''' <summary>
    ''' Interval-legend menu of the selected group. Cases 3 to 6 do nothing when the group has no
    ''' Intervals.
    ''' </summary>
    Private Sub MenuGraph_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case DirectCast(sender, System.Windows.Forms.MenuItem).Index
            Case 1
                'Modifie ou non les caractéristiques de la légende associées au groupe
                Legendes()

            Case 2
                'Modifie les positions des légendes
                LegendesPositions()

            Case 3
                'Afficher le diagramme de la légende d'intervalles
                Dim IA As IAttributable = GetIAttributableSelected()
                If IA.Intervals IsNot Nothing Then
                    ' Toggles the interval graph and rebuilds the whole final bitmap.
                    IA.Intervals.mGraphLegend.IsAffiche = Not IA.Intervals.mGraphLegend.IsAffiche
                    mCarte.mDockManager.Redraw(mCarte, IA.Intervals.mGraphLegend)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If

            Case 4
                'Modifier le graphique de la légende d'intervalles
                Dim IA As IAttributable = GetIAttributableSelected()
                If IA.Intervals IsNot Nothing Then
                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(IA.Intervals.mGraphLegend.[GetBounds]())
                    ' The graph is made visible before the editor opens, and the new bounds and
                    ' partial redraw follow only if EditerGraphique returns True.
                    IA.Intervals.mGraphLegend.IsAffiche = True
                    If IA.Intervals.mGraphLegend.EditerGraphique() Then
                        mCarte.AddFilesID(IA.Intervals.mGraphLegend.[GetBounds]())
                        mCarte.mDockManager.Redraw(mCarte, IA.Intervals.mGraphLegend)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If

            Case 5
                'Réinitialiser le graphique de la légende d'intervalles
                Dim IA As IAttributable = GetIAttributableSelected()
                If IA.Intervals IsNot Nothing Then
                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(IA.Intervals.mGraphLegend.[GetBounds]())
                    ' Resetting always redraws: the graph is forced visible, rebuilt from the
                    ' group's intervals, and both its old and new bounds are repainted.
                    IA.Intervals.mGraphLegend.IsAffiche = True
                    IA.Intervals.mGraphLegend.ReinitialiserGraphique(IA.Intervals)
                    mCarte.AddFilesID(IA.Intervals.mGraphLegend.[GetBounds]())
                    mCarte.mDockManager.Redraw(mCarte, IA.Intervals.mGraphLegend)
                    mCarte.RedrawBMPFinalPartiel()
                    P.Invalidate()
                End If

            Case 6
                'Requalifier les textes des légendes
                Dim IA As IAttributable = GetIAttributableSelected()
                ' Requires at least one interval legend entry. The bounds are read from mLeg,
                ' while the dock manager redraws the mLegends collection.
                If IA.Intervals IsNot Nothing AndAlso IA.Intervals.mLegends.Count > 0 Then
                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(IA.Intervals.mLegends.mLeg.[GetBounds]())
                    If IA.Intervals.mLegends.SetTextePerso = True Then
                        mCarte.AddFilesID(IA.Intervals.mLegends.mLeg.[GetBounds]())
                        mCarte.mDockManager.Redraw(mCarte, IA.Intervals.mLegends)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If

            Case 7
                ' Index 7 opens the dock manager's properties.
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub
#End Region
End Class
