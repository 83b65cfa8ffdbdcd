' Handles the clicks of the map control's context menus for insets, images, the north arrow,
' legends, charts, statistical reports, tables and GPS traces. Each click handler works out which
' entry was chosen from its position in the parent menu strip. It then acts either on the item
' found under the stored point mPoint or on a selection field such as onImage, mSelEncart,
' mSelGraphique or onGraphGPS. Many edits repaint the same way: clear mCarte.FilesID, add the
' item's bounds before the change, apply the change, add the bounds after, then call
' RedrawBMPFinalPartiel and P.Invalidate. Removing an image, chart, inset or trace also resets
' mMode and the matching Fonctions move mode to Normal, and clears the selection field so no
' handler keeps the removed object.
Imports Selrazo.Carte.Base.Divers
Imports MyBMPCalques = Selrazo.Carte.Base.Divers.MyBMPCalques
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Utilities.ManagerDocking
Imports Selrazo.Carte.Couches
Imports Selrazo.Utilities.Formes.Tableaux
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Parseur.Traces
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Carte.Formes.Dessin.Images
Imports Selrazo.Carte.Formes.Dessin.Traces
Imports Selrazo.Carte.Couches.Graphiques
Imports Selrazo.Carte.Formes.Dessin.Graphiques
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Formes.Dessin.Duplication
Imports Selrazo.Carte.Couches.Histogrammes
Imports Selrazo.Carte.Formes.Dessin.Rapports
Imports Selrazo.Graph.Formes.Proprietes
Imports Selrazo.Config

Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region " Membres "

#End Region

#Region " Menu contextuel "

    ''' <summary>
    ''' Looks up the inset under mPoint and passes the clicked entry's position to
    ''' MenuDockableManager. mSelEncart holds the inset only for this call and is reset to Nothing
    ''' afterwards.
    ''' </summary>
    Private Sub MenuAncrageEncart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        mSelEncart = mCarte.mEncart.GetEncart(mPoint.X, mPoint.Y)
        If mSelEncart Is Nothing = False Then
            Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            ' The index counts every item of the parent strip, separators included, so inserting
            ' or moving any item in that menu changes which action each entry triggers.
            Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
            MenuDockableManager(t, mSelEncart)
            mSelEncart = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the inset version, for the image under mPoint; onImage is reset to Nothing
    ''' after MenuDockableManager returns.
    ''' </summary>
    Private Sub MenuAncrageImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        onImage = mCarte.mImages.GetImage(mPoint.X, mPoint.Y)
        If onImage Is Nothing = False Then
            Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
            MenuDockableManager(t, onImage)
            onImage = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The north arrow is a single map object, so there is no lookup and no null check before it is
    ''' handed to MenuDockableManager.
    ''' </summary>
    Private Sub MenuAncrageFlecheNord_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        MenuDockableManager(t, mCarte.mFlecheNord)
    End Sub

    Private Sub MenuFlecheNord_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        Select Case t
            Case 1 : GestionFlecheNord()
            Case 2
                ' Toggling visibility redraws the arrow through the dock manager and then rebuilds
                ' the whole final bitmap with RedrawBMPFinal, so no dirty area is set up here.
                mCarte.mFlecheNord.IsAffiche = Not mCarte.mFlecheNord.IsAffiche
                mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
                mCarte.RedrawBMPFinal()
                P.Invalidate()
            Case 3 : mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    ''' <summary>
    ''' Cases 3 to 6 act on the legend held by the selected layer's Intervals, and do nothing when
    ''' that layer has no Intervals.
    ''' </summary>
    Private Sub MenuGraph_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        Select Case t
            Case 1 : Legendes()
            Case 2 : LegendesPositions()
            Case 3
                Dim cdm As MyCoucheFactory = GetCoucheFactorySelected()
                If cdm.Intervals Is Nothing = False Then
                    cdm.Intervals.mGraphLegend.IsAffiche = Not cdm.Intervals.mGraphLegend.IsAffiche
                    mCarte.mDockManager.Redraw(mCarte, cdm.Intervals.mGraphLegend)
                    Me.mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If
            Case 4
                Dim cdm As MyCoucheFactory = GetCoucheFactorySelected()
                If cdm.Intervals Is Nothing = False Then
                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(cdm.Intervals.mGraphLegend.GetBounds)
                    cdm.Intervals.mGraphLegend.IsAffiche = True
                    ' The legend is forced visible before the editor opens. When EditerGraphique
                    ' returns False nothing is redrawn, but IsAffiche stays True.
                    If cdm.Intervals.mGraphLegend.EditerGraphique = True Then
                        mCarte.AddFilesID(cdm.Intervals.mGraphLegend.GetBounds)
                        mCarte.mDockManager.Redraw(mCarte, cdm.Intervals.mGraphLegend)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 5 'Reinitialiser
                Dim cdm As MyCoucheFactory = GetCoucheFactorySelected()
                If cdm.Intervals Is Nothing = False Then
                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(cdm.Intervals.mGraphLegend.GetBounds)
                    cdm.Intervals.mGraphLegend.IsAffiche = True
                    ' Unlike case 4 there is no dialog to cancel, so the reset always ends with a
                    ' partial redraw of the old and new legend areas.
                    cdm.Intervals.mGraphLegend.ReinitialiserGraphique(cdm.Intervals)
                    mCarte.AddFilesID(cdm.Intervals.mGraphLegend.GetBounds)
                    mCarte.mDockManager.Redraw(mCarte, cdm.Intervals.mGraphLegend)
                    mCarte.RedrawBMPFinalPartiel()
                    P.Invalidate()
                End If
            Case 6 'Titre legende
                Dim cdm As MyCoucheFactory = GetCoucheFactorySelected()
                ' The Count check limits the title edit to layers with at least one legend entry;
                ' the dirty area uses the bounds of mLegends.mLeg before and after SetTextePerso.
                If cdm.Intervals IsNot Nothing AndAlso cdm.Intervals.mLegends.Count > 0 Then
                    mCarte.FilesID.Clear()
                    mCarte.AddFilesID(cdm.Intervals.mLegends.mLeg.GetBounds)
                    If cdm.Intervals.mLegends.SetTextePerso = True Then
                        mCarte.AddFilesID(cdm.Intervals.mLegends.mLeg.GetBounds)
                        mCarte.mDockManager.Redraw(mCarte, cdm.Intervals.mLegends)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If

                End If
            Case 7
                Me.mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    ''' <summary>
    ''' Every action needs an image in onImage; without one the click is ignored.
    ''' </summary>
    Private Sub MenuImage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If onImage Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        Select Case t
            Case 1
                ' Show is non-modal, so the map stays usable while the properties window is open,
                ' and this handler does no redraw of its own.
                Dim frm As New DessinImagesProprietes(Nothing, AppliForm, Me, mCarte.mImages, onImage)
                frm.Show()
            Case 2
                mCarte.mImages.Remove(onImage.Calque)
                mMode = Fonctions.ModificationMode.Normal
                Fonctions.mModeIMAGE = Fonctions.ModeDeplacementImage.Normal
                P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                ' GetBounds yields floating-point bounds, which Rectangle.Round converts for the
                ' dirty list. The bounds are read before Dispose at the end, and RedrawBMPFinal
                ' rebuilds the whole final bitmap.
                mCarte.AddFilesID(Rectangle.Round(onImage.GetBounds))
                mCarte.RedrawBMPFinal()
                P.Cursor = Cursors.Default
                onImage.Dispose()
                onImage = Nothing
                P.Invalidate()
            Case 3
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    ''' <summary>
    ''' Every action needs a chart in mSelGraphique; without one the click is ignored.
    ''' </summary>
    Private Sub MenuGraphique_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If mSelGraphique Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        Select Case t
            Case 0
                ' The chart's bounds go into the dirty area before the modal dialog and again
                ' after OK. RedrawGraphiques is given the chart's ID before the final bitmap is
                ' composed, so a moved or resized chart has both areas repainted.
                Dim frm As New DessinGraphiques(mCarte.mGraphiques, mSelGraphique)
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelGraphique.GetBounds)
                If frm.ShowDialog = DialogResult.OK Then
                    mCarte.AddFilesID(mSelGraphique.GetBounds)
                    mCarte.RedrawGraphiques(mSelGraphique.ID)
                    mCarte.RedrawBMPFinalPartiel()
                    P.Invalidate()
                End If
            Case 1 : Dim frm As New GraphEditeur(mSelGraphique.mGR)
            Case 2
                ' Bounds are collected before Remove so the area the chart covered gets repainted.
                ' The object is disposed only after that redraw.
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelGraphique.GetBounds)
                mCarte.mGraphiques.Remove(mSelGraphique.ID)
                mMode = Fonctions.ModificationMode.Normal
                Fonctions.mModeIMAGE = Fonctions.ModeDeplacementImage.Normal
                P.Cursor = Cursors.WaitCursor
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                mSelGraphique.Dispose()
                mSelGraphique = Nothing
                P.Invalidate()
        End Select
    End Sub
    Private Sub MenuRapport_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        Select Case t
            Case 0 'Exporter le rapport
                ' This local mPoint hides the stored one. The report is looked up at the current
                ' cursor position, converted to P's client coordinates, at the moment of the
                ' click.
                Dim mPoint As Point = P.PointToClient(Cursor.Position)
                Dim mrap As MyRapportStatistique = mCarte.GetRapport(mPoint.X, mPoint.Y)
                If mrap IsNot Nothing Then
                    Dim SaveFiles As New Selrazo.Windows.Forms.Librairies.SaveFile
                    ' The filter text comes from the localized messages under key "Filtre.5". The
                    ' report is written only when the dialog returns OK.
                    SaveFiles.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.5")
                    If SaveFiles.ShowDialog() = DialogResult.OK Then
                        Serialisation.MyOuverture.SaveRAPPORT(mrap, SaveFiles.FileName)
                    End If
                End If
            Case 2
                DessinGestionRapport()
            Case 3
                ''''''''''
                ' Modifier 
                ''''''''''
                Dim cdm As MyCoucheFactory = GetCoucheFactorySelected()
                If cdm IsNot Nothing Then
                    ' A report can be modified only when the selected layer has a
                    ' TableSELRAZO; otherwise warning "Carte.45" is shown.
                    If cdm.TableSELRAZO IsNot Nothing Then
                        Dim mPoint As Point = P.PointToClient(Cursor.Position)
                        Dim mrap As MyRapportStatistique = mCarte.GetRapport(mPoint.X, mPoint.Y)
                        If mrap IsNot Nothing Then
                            mCarte.FilesID.Clear()
                            mCarte.AddFilesID(mrap.GetBounds)
                            ' RapportExiste checks that the selected layer's report collection
                            ' knows this ID. A report from another layer only produces warning
                            ' "Carte.50" with the selected layer's name.
                            If cdm.RapportStatistiques.RapportExiste(mrap.ID) Then
                                Dim aframe As New DessinRapportsProprietes(cdm, mrap)
                                If aframe.ShowDialog() = DialogResult.OK Then
                                    ' The layer redraws its reports before the new bounds are
                                    ' added, so the area added last reflects the edited report.
                                    cdm.RedrawRapports()
                                    mCarte.AddFilesID(mrap.GetBounds)
                                    mCarte.RedrawBMPFinalPartiel()
                                    P.Invalidate()
                                End If
                            Else
                                Déclarations.LANGMESSAGES.GetAvertissement("Carte.50", "COUCHE", cdm.NomCouche)
                                Exit Sub
                            End If
                        End If
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.45")
                        Exit Sub
                    End If
                End If
            Case 5
                '''''''''''''''''''''''''
                ' Supprimer diagramme
                '''''''''''''''''''''''''
                Dim mPoint As Point = P.PointToClient(Cursor.Position)
                Dim mrap As MyRapportStatistique = mCarte.GetRapport(mPoint.X, mPoint.Y)
                Dim couche As MyCoucheFactory = GetCoucheFactorySelected()
                ' Deletion needs a report under the cursor and a selected layer with a
                ' TableSELRAZO. If any of these is missing, nothing happens and no message is
                ' shown.
                If mrap Is Nothing = False AndAlso couche Is Nothing = False AndAlso couche.TableSELRAZO Is Nothing = False Then
                    If couche.RapportStatistiques.RapportExiste(mrap.ID) Then
                        ' Removal happens only after Yes to confirmation "Carte.51", which shows
                        ' the report ID. mrap's bounds are still read after Remove, so the area it
                        ' occupied is repainted.
                        If Déclarations.LANGMESSAGES.GetOuiNon("Carte.51", "ID", mrap.ID) = DialogResult.Yes Then
                            couche.RapportStatistiques.Remove(mrap.ID)
                            P.Cursor = Cursors.WaitCursor
                            mCarte.FilesID.Clear()
                            mCarte.AddFilesID(mrap.GetBounds)
                            mCarte.RedrawBMPFinalPartiel()
                            P.Cursor = Cursors.Default
                            P.Invalidate()
                            Exit Sub
                        End If
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.50", "COUCHE", couche.NomCouche)
                        Exit Sub
                    End If
                End If
        End Select
    End Sub
    Private Sub MenuTableau_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The table under mPoint is fetched once when the handler starts, and every case works on
        ' it.
        Dim tableau As MyTableau = mCarte.mTableaux.GetTableau(mPoint.X, mPoint.Y)
        Dim somenu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = somenu.GetCurrentParent.Items.IndexOf(somenu)
        Select Case t
            Case 0 'Propriété a la cellule
                ' Cases 0 to 3 edit a clone of the clicked cell. Cancelling SetProprietes leaves
                ' the real cell untouched, and only on True are the edited values copied back onto
                ' the real cell.
                If tableau.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mc As MyCellule = DirectCast(tableau.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mc.SetProprietes(True) Then
                        mCarte.FilesID.Clear()
                        mCarte.AddFilesID(tableau.GetBounds)
                        tableau.GetCellule(mPoint.X, mPoint.Y).GetProprietesFrom(mc, True)
                        mCarte.RedrawTableaux(tableau.ID)
                        ' Here the dirty area is set with the Clear/AddFilesID pair. Both the
                        ' bounds before the change and the current bounds are repainted.
                        mCarte.AddFilesID(tableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If

                End If
            Case 1 'Propriétés a la colonne
                If tableau.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mc As MyCellule = DirectCast(tableau.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mc.SetProprietes(False) Then
                        mCarte.FilesID.Clear()
                        mCarte.AddFilesID(tableau.GetBounds)
                        ' Same clone-then-apply flow, but SetProprietesToColonne spreads the
                        ' edited values over the cell's whole column.
                        tableau.GetCellule(mPoint.X, mPoint.Y).SetProprietesToColonne(mc)
                        mCarte.RedrawTableaux(tableau.ID)
                        mCarte.AddFilesID(tableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If

                End If
            Case 2 'Propritéés a la ligne
                If tableau.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mc As MyCellule = DirectCast(tableau.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mc.SetProprietes(False) Then
                        mCarte.FilesID.Clear()
                        mCarte.AddFilesID(tableau.GetBounds)
                        ' Same flow, applied to the clicked cell's row through
                        ' SetProprietesToLigne.
                        tableau.GetCellule(mPoint.X, mPoint.Y).SetProprietesToLigne(mc)
                        mCarte.RedrawTableaux(tableau.ID)
                        mCarte.AddFilesID(tableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 3 'Propriétés au tableau
                If tableau.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mc As MyCellule = DirectCast(tableau.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mc.SetProprietes(False) Then
                        mCarte.FilesID.Clear()
                        mCarte.AddFilesID(tableau.GetBounds)
                        ' Same flow, applied to the whole table through SetProprietesToTableau.
                        tableau.GetCellule(mPoint.X, mPoint.Y).SetProprietesToTableau(mc)
                        mCarte.RedrawTableaux(tableau.ID)
                        mCarte.AddFilesID(tableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 5 : DessinTableaux()
            Case 6
                ' The dirty area is computed into mFileIDs by GetFileIDs from the map size and the
                ' table's bounds before Remove, instead of going through FilesID. No later bounds
                ' are needed because the table is gone.
                mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tableau.GetBounds)
                mCarte.mTableaux.Remove(tableau.ID)
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()

            ' The column dialog receives the column of the clicked cell (mcl.mCol). Its result is
            ' not checked, and nothing is redrawn here.
            Case 7 : If Not tableau.IsOnCellule(mPoint.X, mPoint.Y) Then Exit Sub
                Dim mcl As MyCellule = tableau.GetCellule(mPoint.X, mPoint.Y)
                Dim dsc As New DessinColonnes(AppliForm, mCarte.mTableaux, tableau, mcl.mCol)
                dsc.ShowDialog()
            Case 8
                If tableau.IsOnCellule(mPoint.X, mPoint.Y) Then
                    ' The column is removed by the name of the column that holds the clicked cell.
                    ' The dirty area is taken from the table's bounds before removal, and
                    ' P.Invalidate runs even when the point is on no cell.
                    mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tableau.GetBounds)
                    Dim cl As MyCellule = tableau.GetCellule(mPoint.X, mPoint.Y)
                    tableau.Remove(cl.mCol.Nom)
                    mCarte.RedrawTableaux(tableau.ID)
                    mCarte.RedrawBMPFinalPartiel()
                End If
                P.Invalidate()
        End Select

    End Sub

    ''' <summary>
    ''' Every action needs an inset in mSelEncart; without one the click is ignored.
    ''' </summary>
    Private Sub MenuEncart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If mSelEncart Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        Select Case t
            Case 1
                ' Non-modal, like the image properties window; nothing is redrawn when it opens.
                Dim frm As New DessinEncart(mCarte.mEncart, mSelEncart)
                frm.Show()
            Case 2
                mCarte.FilesID.Clear()
                ' An inset occupies two screen rectangles, ScreenBounds and OrigineScreenBounds.
                ' Both are added before Remove so each is repainted once the inset is gone.
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                mCarte.mEncart.Remove(mSelEncart.Calque)
                mMode = Fonctions.ModificationMode.Normal
                Fonctions.mModeENCART = Fonctions.ModeDeplacementDupliquees.Normal
                P.Cursor = Cursors.WaitCursor
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                mSelEncart = Nothing
                P.Invalidate()
            Case 3
                'recentre attention a la double trace
                P.Cursor = Cursors.WaitCursor
                ' Both rectangles are gathered before the dock manager redraws the inset, so the
                ' dirty area covers where the inset and its origin were drawn before re-centering.
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                mCarte.mDockManager.Redraw(mCarte, mSelEncart)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()
            Case 4 : mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

    Private Sub MenuAncrageGraphGPS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Needs a graph in onGraphGPS. Unlike the inset and image versions, the field is not
        ' cleared after MenuDockableManager.
        If onGraphGPS Is Nothing = False Then
            Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
            MenuDockableManager(t, onGraphGPS)
        End If
    End Sub

    ''' <summary>
    ''' Edits one graph of a trace in the modal GraphTraceGPS dialog. If the anchoring changed,
    ''' every graph of the same trace (mTracesGPS.Item(It.oP.ID).mGraphs) goes into the dirty area
    ''' both before and after, because RecalculAncrage recomputes the anchoring. Otherwise only the
    ''' graph at index It.Id is added.
    ''' </summary>
    Private Sub ProprietesGraphTrace(ByVal It As MyTraceGraph)
        Dim frm As New GraphTraceGPS(It.oP, It, False)
        If frm.ShowDialog = DialogResult.OK Then
            mCarte.FilesID.Clear()
            'double or unique trace
            Dim i As Integer
            If frm.HasAncrageChanged Then
                For i = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
                    mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(i).Bounds)
                Next
            Else
                mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(It.Id).Bounds)
            End If

            ' The new anchor from the dialog is set first, then the edited properties are copied
            ' into It. SetGraph(False) rebuilds it before its new Bounds are added.
            mCarte.mDockManager.SetAncrage(It, frm.mGraph.Ancre)
            It.CloneGetProprietesFrom(frm.mGraph)
            It.SetGraph(False)
            P.Cursor = Cursors.WaitCursor
            mCarte.AddFilesID(It.Bounds)

            If frm.HasAncrageChanged Then
                mCarte.DockManager.RecalculAncrage()
                For i = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
                    mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(i).Bounds)
                Next
                mCarte.mDockManager.Redraw(mCarte, It)
            Else
                mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(It.Id).Bounds)
                mCarte.mDockManager.Redraw(mCarte, It)
            End If

            mCarte.RedrawBMPFinalPartiel()

            P.Cursor = Cursors.Default
            P.Invalidate()

        End If
    End Sub

    ''' <summary>
    ''' Opens the modal trace properties dialog and, on OK, copies the edited trace back into It and
    ''' repaints the old and new areas.
    ''' </summary>
    Public Sub ProprietesTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProprietesTrace
        Dim frm As New ProprieteTraceGPS(It)
        Dim i As Integer
        If frm.ShowDialog = DialogResult.OK Then
            mCarte.FilesID.Clear()
            ' Before the copy, the trace's map bounds, the bounds of its displayed graphs and its
            ' info box bounds are collected. Hidden graphs are skipped because they are not drawn.
            mCarte.AddFilesID(It.GetCarteBounds.ToRectangle)
            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
            Next
            mCarte.AddFilesID(It.mInfos.mBounds)
            'ON A LE TRACE EN GRAND DANS LES MAINS
            It.GetProprieteFrom(frm.mTrace)
            ' After the copy, onGraphGPS is fetched again from It.mGraphs by its mID, and
            ' onInfosGPS becomes a fresh clone of It.mInfos, so the selection fields follow the
            ' edited trace.
            If onGraphGPS Is Nothing = False Then
                onGraphGPS = It.mGraphs(onGraphGPS.mID)
            End If
            If onInfosGPS Is Nothing = False Then
                onInfosGPS = DirectCast(It.mInfos.Clone, MyTraceInfo)
            End If
            SelectedTrace = It
            ' The second pass adds the bounds after the copy, so an edit that moves or resizes
            ' graphs repaints both positions.
            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
            Next
            mCarte.AddFilesID(It.mInfos.mBounds)
            P.Cursor = Cursors.WaitCursor
            It.Redraw(False)
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as ProprietesTrace, but with the ProfilTraceGPS dialog.
    ''' </summary>
    Public Sub ProfilTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProfilTrace
        Dim frm As New ProfilTraceGPS(It)
        Dim i As Integer
        If frm.ShowDialog = DialogResult.OK Then
            mCarte.FilesID.Clear()
            mCarte.AddFilesID(It.GetCarteBounds.ToRectangle)
            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
            Next
            mCarte.AddFilesID(It.mInfos.mBounds)
            'ON A LE TRACE EN GRAND DANS LES MAINS
            It.GetProprieteFrom(frm.mTrace)
            If onGraphGPS Is Nothing = False Then
                onGraphGPS = It.mGraphs(onGraphGPS.mID)
            End If
            If onInfosGPS Is Nothing = False Then
                onInfosGPS = DirectCast(It.mInfos.Clone, MyTraceInfo)
            End If

            SelectedTrace = It

            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
                ' Unlike ProprietesTrace, every graph is refreshed in the dock manager under its
                ' Calque, hidden ones included, while only displayed graphs add dirty bounds.
                mCarte.mDockManager.RefreshObject(It.mGraphs(i).Calque, It.mGraphs(i))
            Next
            mCarte.AddFilesID(It.mInfos.mBounds)
            P.Cursor = Cursors.WaitCursor
            It.Redraw(False)
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Collects the trace's map bounds, displayed graphs and info box before Remove, since they
    ''' cannot be read once the trace is gone. After the redraw all three trace selection fields are
    ''' cleared.
    ''' </summary>
    Private Sub SupprimerTrace(ByVal It As MyTraceGPS)
        mCarte.FilesID.Clear()
        mCarte.AddFilesID(It.GetCarteBounds.ToRectangle)
        Dim i As Integer
        For i = 0 To It.mGraphs.Count - 1
            If It.mGraphs(i).IsAffiche Then mCarte.AddFilesID(It.mGraphs(i).Bounds)
        Next
        mCarte.AddFilesID(It.mInfos.mBounds)
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
        P.Cursor = Cursors.WaitCursor
        mCarte.mTracesGPS.Remove(It.ID)
        mCarte.RedrawBMPFinalPartiel()
        P.Cursor = Cursors.Default
        onInfosGPS = Nothing
        onGraphGPS = Nothing
        SelectedTrace = Nothing
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Every action needs a graph in onGraphGPS. Cases 5, 6, 8 and 9 act on its parent trace oP,
    ''' not on the graph itself.
    ''' </summary>
    Private Sub MenuGraphGPS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If onGraphGPS Is Nothing Then Exit Sub
        Dim menu As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim t As Integer = menu.GetCurrentParent.Items.IndexOf(menu)
        Select Case t
            Case 1 : ProprietesGraphTrace(onGraphGPS)
            Case 2 'desafficher le graph
                Dim aTr As MyTraceGPS = mCarte.mTracesGPS.Item(onGraphGPS.oP.ID)
                ' Hiding needs only the graph's bounds from before the change, because the hidden
                ' graph is no longer drawn. The graph and trace selections are then cleared.
                onGraphGPS.IsAffiche = False
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onGraphGPS.Bounds)
                mMode = Fonctions.ModificationMode.Normal
                Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
                P.Cursor = Cursors.WaitCursor
                mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                onGraphGPS = Nothing
                SelectedTrace = Nothing
                P.Invalidate()
            ' Rebuilds the graph with SetGraph(False) and redraws it through the dock manager.
            ' Only the bounds from before the rebuild are added to the dirty area.
            Case 3 : P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onGraphGPS.Bounds)
                onGraphGPS.SetGraph(False)
                mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()
            Case 5 'propriétés du trace
                ProprietesTrace(onGraphGPS.oP)
            Case 6
                ZoomTrace(onGraphGPS.oP)
            Case 7 : mSelectedTrace = onGraphGPS.oP
            Case 8
                ProfilTrace(onGraphGPS.oP)
            Case 9
                SupprimerTrace(onGraphGPS.oP)
        End Select
    End Sub

#End Region


End Class
