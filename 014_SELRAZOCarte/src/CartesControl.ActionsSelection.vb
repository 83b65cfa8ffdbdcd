' Handles the context-menu actions that work on the current selection of map items, and the dialog
' that changes the display properties of every selected item. Each menu handler gets the selected
' layer through GetCoucheFactorySelected and stops with a warning when its SelectedIDs is empty.
' It then picks the action from the clicked item's position in its parent menu, so each Case
' number is tied to the menu's order. Actions save the selection, open drawing, cutting or merging
' forms, reselect map zones from the selected shapes' bounds, or zoom. Those that change geometry
' or styles end by redrawing the layer, rebuilding the final bitmap through mCarte.RedrawBMPFinal
' and invalidating P. Layers other than the background map are found by the group name shown in
' mPanelDC.NomGroupe.
Option Strict Off
Option Explicit On
Imports Selrazo.Parseur
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Carte.Formes
Imports Selrazo.Carte.Affichage
Imports Selrazo.Carte.Affichage.Thematiques
Imports Selrazo.Carte.Affichage.Etiquettes
Imports Selrazo.Carte.Outils
Imports Selrazo.Geocodage
Imports Selrazo.Utilities.Utils
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte.Base.MyLayer
Imports Selrazo.Utilities
Imports Selrazo.Data
Imports Selrazo.Carte.Trames
Imports Selrazo.Stat
Imports Selrazo.Geocodage.MyGeoCodes
Imports Selrazo.Carte.Composants.MySession
Imports Selrazo.Carte.Formes.MyFilterPoints
Imports Selrazo.Windows.Forms
Imports Selrazo.Editeur
Imports Selrazo.Carte.Traitements
Imports Selrazo.Graph
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config.Index
Imports Selrazo.Carte.Formes.Transformations
Imports Selrazo.Carte.Formes.Dessin.Cartes
Imports Selrazo.Carte.Formes.Dessin.Points
Imports Selrazo.Carte.Formes.Dessin.Polygones
Imports Selrazo.Carte.Formes.Dessin.Cercles
Imports Selrazo.Carte.Formes.Dessin.Reseaux
Imports Selrazo.Carte.Formes.Dessin.Flux
Imports MyCercle = Selrazo.Carte.Couches.MyCercle
Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

    ''' <summary>
    ''' Actions for a selected network layer, handled at menu positions 9 to 19. A position with no
    ''' Case, such as 11 or 14, does nothing.
    ''' </summary>
    Private Sub MenuSELECTEDRESEAUX_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim aIndex As Integer
        Dim aCoucheFactory As MyCoucheFactory
        aCoucheFactory = mCarte.CarteControl.GetCoucheFactorySelected()
        ' Every handler starts with this guard: when no IDs are selected, the warning keyed
        ' Carte.2 is shown and no action runs, whichever item was clicked.
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem
        s = CType(sender, ToolStripMenuItem)
        ' The action is chosen by the item's index among all items of its parent strip, and
        ' ToolStrip items include separators. Inserting or moving a menu item therefore shifts
        ' which Case runs.
        aIndex = s.GetCurrentParent.Items.IndexOf(s)

        Select Case aIndex
            Case 9
                'Mis en mémoire
                If Not aCoucheFactory Is Nothing Then
                    ' No redraw or invalidation follows this call; the layer works from its own
                    ' SelectedIDs.
                    aCoucheFactory.SauverMSHSelection()
                End If
            Case 10
                'Dessin
                DessinDeReseaux()
            ' Positions 12 and 13 make the same call and differ only in the intersection test
            ' passed on: Centroid for 12, Intersection for 13.
            Case 12
                'selectionner par intersection avec la carte
                SelectionIntersectionAvecCarte(TypeIntersection.Centroid)
            Case 13
                'selectionner par intersection avec la carte
                SelectionIntersectionAvecCarte(TypeIntersection.Intersection)
            Case 15
                ' Positions 15 and 16 run the distance analysis against the map zones, with the
                ' Centroid test and the Intersection test respectively.
                AnalyseDistancesZonesCarte(TypeIntersection.Centroid)
            Case 16
                AnalyseDistancesZonesCarte(TypeIntersection.Intersection)
            Case 18
                'Zoom sur la sélection
                Dim aCoucheReseaux As MyReseaux
                Dim aRectF As MyRectangleF
                ' The network layer is looked up by the group name shown in the panel rather than
                ' taken from aCoucheFactory. The rectangle that covers only the selected IDs is
                ' then passed to Zoom.
                aCoucheReseaux = mCarte.mListeCouches.Item(mPanelDC.NomGroupe.Text)
                aRectF = aCoucheReseaux.GetBoundsSelection(aCoucheFactory.SelectedIDs)
                Zoom(aRectF)
            Case 19
                'Fusion du réseau dans la carte
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    Dim aCoucheReseaux As MyReseaux, aFrm As MyFusionReseaux
                    aCoucheReseaux = mCarte.mListeCouches.Item(mPanelDC.NomGroupe.Text)
                    ' The merge form gets the control, the whole network layer and only the first
                    ' selected network. For example, if IDs 7 and 3 are selected in that order,
                    ' only network 7 is handed to the form.
                    aFrm = New MyFusionReseaux(Me, aCoucheReseaux, aCoucheReseaux.Item(aCoucheFactory.SelectedIDs(0)))
                    If aFrm.ShowDialog() = DialogResult.OK Then
                        ' The network layer is used through its MyCoucheFactory view to redraw its
                        ' own image. The final bitmap is then rebuilt and P invalidated so the
                        ' merge shows; on Cancel nothing is redrawn.
                        Dim aItemFactory As MyCoucheFactory = aCoucheReseaux
                        aItemFactory.ReDrawIA()
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If
                Else
                    LANGMESSAGES.GetAvertissement("Carte.54")
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Flux selections offer only saving (position 9) and drawing (position 10); every other
    ''' position passes through the Select with no effect.
    ''' </summary>
    Private Sub MenuSELECTEDFLUX_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim aCoucheFactory As MyCoucheFactory
        aCoucheFactory = mCarte.CarteControl.GetCoucheFactorySelected()
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem
        s = CType(sender, ToolStripMenuItem)
        Dim NumImid As Integer = s.GetCurrentParent.Items.IndexOf(s)

        Select Case NumImid
            Case 9
                'Mis en mémoire
                If Not aCoucheFactory Is Nothing Then
                    aCoucheFactory.SauverMSHSelection()
                End If
            Case 10
                'Dessin
                DessinFlux()
        End Select

    End Sub

    ''' <summary>
    ''' Actions for a selected polygon layer, chosen by menu position: save, draw, reselect map
    ''' zones, two kinds of cutting, and zoom.
    ''' </summary>
    Private Sub MenuSELECTEDPOLYGONES_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim aIndex As Integer
        Dim aCoucheFactory As MyCoucheFactory
        aCoucheFactory = mCarte.CarteControl.GetCoucheFactorySelected()
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem
        s = CType(sender, ToolStripMenuItem)
        aIndex = s.GetCurrentParent.Items.IndexOf(s)

        Select Case aIndex
            Case 9
                'Mis en mémoire
                If Not aCoucheFactory Is Nothing Then
                    aCoucheFactory.SauverMSHSelection()
                End If
            Case 10
                'Dessin
                DessinPolygones()
            Case 12
                'selectionner par intersection avec la carte
                Dim aCouchePolygones As MyPolygones
                ' Each selected polygon's bounding rectangle is collected first, while SelectedIDs
                ' still holds the polygon selection, because ClearSelected runs right after the
                ' loop.
                aCouchePolygones = mCarte.Polygones(mPanelDC.NomGroupe.Text)
                Dim aListeBoundsF As New List(Of MyRectangleF), aID As MyRowIDArray
                For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                    aListeBoundsF.Add(aCouchePolygones(aCoucheFactory.SelectedIDs(i)).Bounds)
                Next
                ' The selection is cleared and the group list switched to the map, so the IDs that
                ' SelectRegion returns become a map-zone selection. SelectRegion tests the
                ' rectangles with the current mIntersection mode; for example, two selected
                ' polygons send a list of two rectangles.
                ClearSelected(True)
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString()
                aID = mCarte.SelectRegion(aListeBoundsF, mIntersection)
                AddIDToSelection(aID)
                ' The mode goes back to Normal and P is repainted to show the new selection.
                mMode = ModificationMode.Normal
                P.Invalidate()
            Case 14
                'Decoupe de la zone selectionnée
                If aCoucheFactory.SelectedIDs.Count = 1 Then
                    If aCoucheFactory.IDIndex > -1 Then
                        ' The mode is set before the form opens because Show is modeless, so the
                        ' control stays in DecoupePolygones while the form is open. The assignment
                        ' to MyPolygones is an implicit narrowing that Option Strict Off allows;
                        ' it throws InvalidCastException at run time if the selected layer is
                        ' another type.
                        mMode = ModificationMode.DecoupePolygones
                        Dim aCouchePolygones As MyPolygones = aCoucheFactory
                        Dim aFrm As DessinPolygonesScinder
                        aFrm = New DessinPolygonesScinder(AppliForm, Me, mPanelDC.NomGroupe.Text, aCouchePolygones(aCoucheFactory.SelectedIDs(0)))
                        aFrm.Show()
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.47")
                    End If
                Else
                    'Decoupe des zones seletionnees
                    LANGMESSAGES.GetAvertissement("Carte.52")
                End If
            Case 15
                If aCoucheFactory.SelectedIDs.Count = 1 Then
                    If aCoucheFactory.IDIndex > -1 Then
                        Dim aCouchePolygones As MyPolygones = aCoucheFactory
                        Dim aCouchePolygone As MyPolygone = aCouchePolygones(aCoucheFactory.SelectedIDs(0))
                        ' Splitting into zones also needs the polygon's mPts to hold more than one
                        ' entry. With one entry or none, the warning keyed Carte.53 is shown
                        ' instead.
                        If aCouchePolygone.mPts.Count > 1 Then
                            mMode = ModificationMode.DecoupePolygones
                            Dim dp As DessinPolygonesScinderZones
                            dp = New DessinPolygonesScinderZones(AppliForm, Me, mPanelDC.NomGroupe.Text, CType(aCouchePolygones(aCoucheFactory.SelectedIDs(0)), MyPolygone))
                            dp.Show()
                        Else
                            LANGMESSAGES.GetAvertissement("Carte.53")
                        End If

                    Else
                        LANGMESSAGES.GetAvertissement("Carte.47")
                    End If
                Else
                    'Decoupe des zones seletionnees
                    LANGMESSAGES.GetAvertissement("Carte.52")
                End If
            Case 16
                'Zoomer sur la selection
                Dim aCoucheFactoryPolygones As MyPolygones = aCoucheFactory
                ' Zooms to the rectangle covering only the selected polygons, then repaints P.
                Dim aBounds As MyRectangleF = aCoucheFactoryPolygones.GetBoundsSelection(aCoucheFactory.SelectedIDs)
                Zoom(aBounds)
                P.Invalidate()
        End Select

    End Sub

    ''' <summary>
    ''' Circle counterpart of the polygon menu: save at 9, draw at 10, reselect map zones from the
    ''' circles' bounds at 12, and zoom to the selection at 15.
    ''' </summary>
    Private Sub MenuSELECTEDCERCLES_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim aIndex As Integer
        Dim aCoucheFactory As MyCoucheFactory
        aCoucheFactory = mCarte.CarteControl.GetCoucheFactorySelected()
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem
        s = CType(sender, ToolStripMenuItem)
        aIndex = s.GetCurrentParent.Items.IndexOf(s)

        Select Case aIndex
            Case 9
                'Mis en mémoire
                If Not aCoucheFactory Is Nothing Then
                    aCoucheFactory.SauverMSHSelection()
                End If
            Case 10
                'Dessin
                DessinCercles()
            Case 12
                'selectionner par intersection avec la carte
                Dim aCoucheCercles As MyCercles = CType(aCoucheFactory, MyCercles)
                ' The CType above throws InvalidCastException if the selected layer is not a
                ' MyCercles. As in the polygon case, the bounds of every selected circle are
                ' collected before the selection is cleared.
                Dim aListeBoundsF As New List(Of MyRectangleF), aID As MyRowIDArray
                For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                    aListeBoundsF.Add(aCoucheCercles(aCoucheFactory.SelectedIDs(i)).Bounds)
                Next
                ClearSelected(True)
                mPanelDC.ListeGroupe.Text = TypeDeParent.Carte.ToString()
                aID = mCarte.SelectRegion(aListeBoundsF, mIntersection)
                AddIDToSelection(aID)
                mMode = ModificationMode.Normal
                P.Invalidate()
            Case 14
            Case 15
                ' Zooms to the bounds of the selected circles only and repaints P.
                Dim aCoucheCercles As MyCercles = CType(aCoucheFactory, MyCercles)
                Dim aBounds As MyRectangleF = aCoucheCercles.GetBoundsSelection(aCoucheFactory.SelectedIDs)
                Zoom(aBounds)
                P.Invalidate()
        End Select

    End Sub

    ''' <summary>
    ''' Index 0 calls AskForRegroupement with True and index 1 with False; any other position does
    ''' nothing.
    ''' </summary>
    Public Sub MenuSelRegrouper_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim aIndex As Integer
        Dim aCoucheFactory As MyCoucheFactory = GetCoucheFactorySelected()
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem
        s = CType(sender, ToolStripMenuItem)
        aIndex = s.GetCurrentParent.Items.IndexOf(s)

        Select Case aIndex
            Case 0
                AskForRegroupement(True)
            Case 1
                AskForRegroupement(False)
        End Select

    End Sub

    ''' <summary>
    ''' Editing actions on the background map's zones. Unlike the layer menus, the IDIndex test is
    ''' made on mCarte, and the cutting forms are built from the zone ID rather than from a layer
    ''' name and a shape.
    ''' </summary>
    Public Sub MenuSelDessin_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim aCoucheFactory As MyCoucheFactory = GetCoucheFactorySelected()
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim aIndex As Integer, aBackGround As MyCarte
        aIndex = s.GetCurrentParent.Items.IndexOf(s)

        Select Case aIndex
            Case 0  'Modifier une zone
                ' Editing a zone needs exactly one selected zone and mCarte.IDIndex above -1. A
                ' multiple selection gets the warning keyed Carte.52; a missing index gets
                ' Carte.47.
                If aCoucheFactory.SelectedIDs.Count = 1 Then
                    If mCarte.IDIndex > -1 Then
                        Me.ModifZone()
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.47")
                    End If
                Else
                    LANGMESSAGES.GetAvertissement("Carte.52")
                End If
            Case 1  'Decoupe de la zone selectionnée
                'Decoupe de la zone seletionnee uniquement s'il n'y a qu'une seule zone selectionnee
                If aCoucheFactory.SelectedIDs.Count = 1 Then
                    If mCarte.IDIndex > -1 Then
                        mMode = ModificationMode.DecoupePolygones
                        Dim aFrm As DessinPolygonesScinder
                        aFrm = New DessinPolygonesScinder(AppliForm, Me, aCoucheFactory.SelectedIDs(0))
                        aFrm.Show()
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.47")
                    End If
                Else
                    'Decoupe des zones seletionnees
                    LANGMESSAGES.GetAvertissement("Carte.52")
                End If
            Case 2  'Decoupe des zones suivant les tableaux de values
                If aCoucheFactory.SelectedIDs.Count = 1 Then
                    If mCarte.IDIndex > -1 Then
                        ' The zone is fetched only to check that its mPts holds more than one
                        ' entry; the splitting form itself receives just the ID.
                        aBackGround = mCarte.Item(aCoucheFactory.SelectedIDs(0))
                        If aBackGround.mPts.Count > 1 Then
                            mMode = ModificationMode.DecoupePolygones
                            Dim dp As DessinPolygonesScinderZones
                            dp = New DessinPolygonesScinderZones(AppliForm, Me, aCoucheFactory.SelectedIDs(0))
                            dp.Show()

                        Else
                            LANGMESSAGES.GetAvertissement("Carte.53")
                        End If
                    Else
                        LANGMESSAGES.GetAvertissement("Carte.47")
                    End If
                Else
                    'Decoupe des zones seletionnees
                    LANGMESSAGES.GetAvertissement("Carte.52")
                End If
            Case 3  'Regroupement des zones selectionnées
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    ' The merge form is seeded with the first selected zone, along with the map
                    ' and the control.
                    Dim aFrm As New MyFusionZones(Me, mCarte, mCarte.Item(aCoucheFactory.SelectedIDs(0)))
                    If aFrm.ShowDialog = DialogResult.OK Then
                        ' The redraw runs only when the merge dialog returns OK: the map draws the
                        ' zones its spatial index finds, and the extent the dialog set again is
                        ' fitted to the drawing frame.
                        mCarte.ReBuildSpatialIndex()
                        mCarte.AjusterRapportSansRedraw()
                        aCoucheFactory.ReDrawIA()
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If

                Else
                    LANGMESSAGES.GetAvertissement("Carte.54")
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Zone-selection actions at positions 0 to 3: save, enter move mode, delete the selected zone,
    ''' and show the selection's coordinates.
    ''' </summary>
    Public Sub MenuSelZones_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim aIndex As Integer, aCoucheFactory As MyCoucheFactory
        aCoucheFactory = mCarte.CarteControl.GetCoucheFactorySelected()
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        aIndex = s.GetCurrentParent.Items.IndexOf(s)

        Select Case aIndex
            Case 0
                'Mis en mémoire
                If Not aCoucheFactory Is Nothing Then
                    aCoucheFactory.SauverMSHSelection()
                End If
            Case 1
                'On veut deplacer on selectionnera donc la premiere zone sur laquelle on clique
                mMode = ModificationMode.DeplacementSelection
            Case 2
                'Supprimer une zone
                SupprimeSelectedZone(True)
            Case 3
                'Voir dans la nomenclature
                VisualiserCoordonneesSelection()
        End Select
    End Sub

    ''' <summary>
    ''' Only position 9 acts here. It calls Zoom with no arguments, unlike the layer menus, which
    ''' pass the bounds of the selection.
    ''' </summary>
    Private Sub MenuSELECTIONZONE_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim aIndex As Integer, aCoucheFactory As MyCoucheFactory = GetCoucheFactorySelected()
        If aCoucheFactory.SelectedIDs.Count = 0 Then
            LANGMESSAGES.GetAvertissement("Carte.2")
            Exit Sub
        End If

        Dim s As ToolStripMenuItem
        s = CType(sender, ToolStripMenuItem)
        aIndex = s.GetCurrentParent.Items.IndexOf(s)

        Select Case aIndex
            Case 9
                'Zoomer sur la sélection
                Zoom()
        End Select
    End Sub

    ''' <summary>
    ''' Applies one set of properties to every selected item of the current layer. The dialog is
    ''' seeded from the first selected item, and on OK its result is copied to each selected item,
    ''' skipping any ID whose lookup gives Nothing. Nothing happens when no layer is selected, the
    ''' selection is empty or the dialog is cancelled.
    ''' </summary>
    Friend Sub ChangerProprietesSelection()
        Dim aCoucheFactory As MyCoucheFactory = GetCoucheFactorySelected()
        If aCoucheFactory Is Nothing Then Exit Sub
        Select Case aCoucheFactory.TypeParent
            Case TypeDeParent.Carte
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    Dim aCarte As MyCarte
                    ' The zone dialog edits the properties of the first selected zone's Back. With
                    ' three zones selected, the first one's settings are shown and, on OK, copied
                    ' into all three.
                    Dim aFrmBackgroundProprietes As New DessinZonesProprietes(mCarte, mCarte.Item(aCoucheFactory.SelectedIDs(0)).Back)
                    If aFrmBackgroundProprietes.ShowDialog = DialogResult.OK Then
                        For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                            aCarte = mCarte.Item(aCoucheFactory.SelectedIDs.Item(i))
                            If Not aCarte Is Nothing Then
                                aCarte.Back.GetProprietesFromBackground(aFrmBackgroundProprietes.mBack)
                            End If
                        Next
                        ' Contours and interiors are always redrawn, labels only when the dialog
                        ' reports a label change, and RedrawBMPFinal runs after all of them.
                        mCarte.RedrawContours()
                        mCarte.RedrawInterieur()
                        If aFrmBackgroundProprietes.HasEtiquetteChanged Then mCarte.RedrawEtiquettes()
                        mCarte.RedrawBMPFinal()
                        ' PTS data and its items are opened only when they are not already open.
                        If Not mCarte.IsOpenPTS Then mCarte.OpenPTS() : mCarte.OpenPTSItems()
                        P.Invalidate()
                    End If
                End If
            Case TypeDeParent.Point
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    Dim aCoucheVilles As MyVilles, aCoucheVille As MyVille
                    aCoucheVilles = mCarte.Points(mPanelDC.NomGroupe.Text)
                    If Not aCoucheVilles Is Nothing Then
                        ' A new MyVilles serves as a scratch copy holding the first selected
                        ' point's properties, so the dialog edits it and not the live layer. The
                        ' live points change only in the OK loop below.
                        Dim aNewCoucheVilles As New MyVilles
                        aNewCoucheVilles.GetProprietesFromVille(aCoucheVilles(aCoucheFactory.SelectedIDs(0)))
                        ' The table is carried over so the dialog sees the same TableSELRAZO as
                        ' the layer.
                        aNewCoucheVilles.TableSELRAZO = aCoucheVilles.TableSELRAZO

                        Dim aFrmPointsProprietes As DessinVillesProprietes
                        aFrmPointsProprietes = New DessinVillesProprietes(mCarte, aNewCoucheVilles)
                        If aFrmPointsProprietes.ShowDialog = DialogResult.OK Then
                            For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                                aCoucheVille = CType(aCoucheVilles.Item(aCoucheFactory.SelectedIDs(i)), MyVille)
                                If Not aCoucheVille Is Nothing Then
                                    ' Only the Puce part of the dialog's result is copied onto
                                    ' each selected point.
                                    aCoucheVille.GetProprietesFrom(aFrmPointsProprietes.mVilles.Puce)
                                End If
                            Next
                            ' The points branch redraws the layer and the final bitmap but, unlike
                            ' the polygon, circle, network and flux branches, does not call
                            ' OpenPtsGroupeSelected.
                            aCoucheVilles.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case TypeDeParent.Polygone
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    Dim aCouchePolygones As MyPolygones, aCouchePolygone As MyPolygone
                    aCouchePolygones = mCarte.Polygones(mPanelDC.NomGroupe.Text)
                    If Not aCouchePolygones Is Nothing Then
                        Dim aNewCouchePolygones As New MyPolygones
                        aNewCouchePolygones.GetProprietesFromPolygone(aCouchePolygones(aCoucheFactory.SelectedIDs(0)))
                        ' The table is carried over so the dialog sees the layer's TableSELRAZO.
                        aNewCouchePolygones.TableSELRAZO = aCouchePolygones.TableSELRAZO
                        Dim aFrmPolygonesProprietes As DessinPolygonesProprietes
                        aFrmPolygonesProprietes = New DessinPolygonesProprietes(mCarte, aNewCouchePolygones)
                        If aFrmPolygonesProprietes.ShowDialog = DialogResult.OK Then
                            For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                                aCouchePolygone = CType(aCouchePolygones.Item(aCoucheFactory.SelectedIDs(i)), MyPolygone)
                                If Not aCouchePolygone Is Nothing Then
                                    ' Each selected polygon takes the Back style from the dialog's
                                    ' scratch layer. The circle branch below follows the same
                                    ' pattern with its own Back.
                                    aCouchePolygone.GetProprietesFrom(aFrmPolygonesProprietes.mPolys.Back)
                                End If
                            Next
                            aCouchePolygones.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case TypeDeParent.Cercle
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    Dim aCoucheCercles As MyCercles, aCoucheCercle As MyCercle
                    aCoucheCercles = mCarte.Cercles(mPanelDC.NomGroupe.Text)
                    If Not aCoucheCercles Is Nothing Then
                        Dim aNewCoucheCercles As New MyCercles
                        aNewCoucheCercles.GetProprietesFromCercle(aCoucheCercles(aCoucheFactory.SelectedIDs(0)))
                        ' The table is carried over so the dialog sees the layer's TableSELRAZO.
                        aNewCoucheCercles.TableSELRAZO = aCoucheCercles.TableSELRAZO
                        Dim aFrmCerclesProprietes As DessinCerclesProprietes
                        aFrmCerclesProprietes = New DessinCerclesProprietes(mCarte, aNewCoucheCercles)
                        If aFrmCerclesProprietes.ShowDialog = DialogResult.OK Then
                            For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                                aCoucheCercle = CType(aCoucheCercles.Item(aCoucheFactory.SelectedIDs(i)), MyCercle)
                                If Not aCoucheCercle Is Nothing Then
                                    aCoucheCercle.GetProprietesFrom(aFrmCerclesProprietes.mCercles.Back)
                                End If
                            Next
                            aCoucheCercles.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case TypeDeParent.Reseau
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    Dim aCoucheReseaux As MyReseaux, aCoucheReseau As MyReseau
                    aCoucheReseaux = mCarte.Reseaux(mPanelDC.NomGroupe.Text)
                    If Not aCoucheReseaux Is Nothing Then
                        Dim aNewCoucheReseaux As New MyReseaux
                        aNewCoucheReseaux.GetProprietesFromReseau(aCoucheReseaux(aCoucheFactory.SelectedIDs(0)))
                        ' The table is carried over so the dialog sees the layer's TableSELRAZO.
                        aNewCoucheReseaux.TableSELRAZO = aCoucheReseaux.TableSELRAZO
                        Dim aFrmReseauxProprietes As DessinReseauxProprietes
                        aFrmReseauxProprietes = New DessinReseauxProprietes(mCarte, aNewCoucheReseaux)
                        If aFrmReseauxProprietes.ShowDialog = DialogResult.OK Then
                            For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                                aCoucheReseau = CType(aCoucheReseaux.Item(aCoucheFactory.SelectedIDs(i)), MyReseau)
                                If Not aCoucheReseau Is Nothing Then
                                    ' Networks take the dialog's Trait through
                                    ' GetProprietesFromBord rather than a Back style.
                                    aCoucheReseau.GetProprietesFromBord(aFrmReseauxProprietes.mReseaux.Trait)
                                End If
                            Next
                            aCoucheReseaux.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
            Case TypeDeParent.Flux
                If aCoucheFactory.SelectedIDs.Count > 0 Then
                    Dim aCoucheFlux As MyFlux, aCoucheFlu As MyFlu
                    aCoucheFlux = mCarte.Flux(mPanelDC.NomGroupe.Text)
                    If Not aCoucheFlux Is Nothing Then
                        Dim aFrmFluxProprietes As DessinFluxProprietes
                        ' Unlike the other layer types, the flux dialog receives the live flux
                        ' layer itself, with no scratch copy. Its mFlux.Back is then copied onto
                        ' each selected flux.
                        aFrmFluxProprietes = New DessinFluxProprietes(mCarte, aCoucheFlux)
                        If aFrmFluxProprietes.ShowDialog = DialogResult.OK Then
                            For i As Integer = 0 To aCoucheFactory.SelectedIDs.Count - 1
                                aCoucheFlu = CType(aCoucheFlux.Item(aCoucheFactory.SelectedIDs(i)), MyFlu)
                                If Not aCoucheFlu Is Nothing Then
                                    aCoucheFlu.GetProprietesFrom(aFrmFluxProprietes.mFlux.Back)
                                End If
                            Next
                            aCoucheFlux.ReDrawIA()
                            mCarte.RedrawBMPFinal()
                            OpenPtsGroupeSelected()
                            P.Invalidate()
                        End If
                    End If
                End If
        End Select
    End Sub
End Class
