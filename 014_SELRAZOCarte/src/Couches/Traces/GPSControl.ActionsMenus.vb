' Handles the map control's context-menu commands for GPS traces, their graphs and info boxes,
' inset blocks ("encarts") and tables, and also converts coordinates, ends a rectangle selection
' and ends a title drag. Most commands follow one redraw pattern: clear the map's set of dirty
' regions, add the bounds an object covers before the change, apply the change, add the bounds it
' covers afterwards, redraw the affected objects, then call RedrawBMPFinalPartiel so that only
' those regions of the final bitmap are recomposed before P.Invalidate repaints the control. Each
' menu handler picks its action from the clicked item's position in its parent menu, so the order
' of the items is part of the contract. The fields onGraphGPS, onInfosGPS, onTitre, mSelEncart,
' mPoint and mMode hold the hover, selection and drag state that these handlers read and reset.
#Region "Imports"

Imports Selrazo.Parseur
Imports Selrazo.Config.Index
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports System.Windows.Forms
Imports Selrazo.Carte.Formes.Dessin
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Formes
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Traces
Imports System.Drawing
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Config.Declarations
Imports Selrazo.Carte.Formes.Dessin.Traces
Imports Selrazo.Carte.Formes.Tools

#End Region

Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits UserControl
    Implements ICarteControl
#Region "Evènements"

#End Region
#Region "Declarations"

#End Region

#Region "Menus Contextuels"

    ''' <summary>
    ''' Opens the graph dialog on the graph and, on OK, marks the old areas, applies the anchor and
    ''' the edited settings, rebuilds the graph and marks its new areas. When the anchoring changes,
    ''' every graph of the owning trace is marked before and after, because docked siblings can move
    ''' as well; otherwise only the graph at index It.Id is marked.
    ''' </summary>
    Private Sub ProprietesGraphTrace(ByVal It As MyTraceGraph)
        Dim DGraphTraces As Formes.Dessin.Traces.GraphTraceGPS

        DGraphTraces = New Formes.Dessin.Traces.GraphTraceGPS(It.oP, It, False)
        If (DGraphTraces.ShowDialog = DialogResult.OK) Then
            ' Starts a fresh set of dirty regions. Old and new bounds must both be added so that
            ' the partial redraw erases the graph where it was and paints it where it is now.
            mCarte.FilesID.Clear()
            Dim n As Integer
            If DGraphTraces.HasAncrageChanged Then
                For n = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
                    mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(n).Bounds)
                Next
            Else
                mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(It.Id).Bounds)
            End If
            ' The dock manager receives the dialog's anchor while It still holds its previous
            ' settings; CloneGetProprietesFrom copies the rest of the edited settings only after
            ' this call.
            mCarte.mDockManager.SetAncrage(It, DGraphTraces.mGraph.Ancre)
            It.CloneGetProprietesFrom(DGraphTraces.mGraph)
            ' Rebuilds the graph from its new settings before It.Bounds is read on the lines that
            ' follow.
            It.SetGraph(False)
            P.Cursor = Cursors.WaitCursor
            mCarte.AddFilesID(It.Bounds)
            ' RecalculAncrage can move every docked object, so the new bounds of all the trace's
            ' graphs are added, not just this one.
            If DGraphTraces.HasAncrageChanged Then
                mCarte.DockManager.RecalculAncrage()
                For n = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
                    mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(n).Bounds)
                Next

                mCarte.mDockManager.Redraw(mCarte, It)

            Else
                mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(It.Id).Bounds)
                mCarte.mDockManager.Redraw(mCarte, It)

            End If
            ' Only the regions collected in FilesID are recomposed; P.Invalidate then shows the
            ' result.
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Opens the trace properties dialog, and on OK copies the edited trace held in the dialog back
    ''' into It. The trace, its displayed graphs and its info box are marked before the copy (old
    ''' positions) and again after it (new positions), then the trace is redrawn and the map is
    ''' recomposed partially.
    ''' </summary>
    Private Sub ProprietesTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProprietesTrace

        Dim DProprieteTraces As Formes.Dessin.Traces.ProprieteTraceGPS = New Formes.Dessin.Traces.ProprieteTraceGPS(It)

        If (DProprieteTraces.ShowDialog() = DialogResult.OK) Then

            ' The old regions are collected before GetProprieteFrom because the new properties can
            ' move or resize the trace, its graphs and its info box.
            mCarte.FilesID.Clear()
            ' Trace
            mCarte.AddFilesID(It.GetCarteBounds.ToRectangle)
            Dim i As Integer
            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
            Next

            mCarte.AddFilesID(It.mInfos.mBounds)

            It.GetProprieteFrom(DProprieteTraces.mTrace)
            ' Graphes.
            If onGraphGPS IsNot Nothing Then
                ' The hovered-graph reference is fetched again from It.mGraphs, using its mID as
                ' the list index, so that it follows the entry the trace now holds.
                onGraphGPS = It.mGraphs(onGraphGPS.mID)
            End If
            ' Infos.
            If onInfosGPS IsNot Nothing Then
                ' The hover reference receives a clone of the updated info box, not the trace's
                ' own object.
                onInfosGPS = CType(It.mInfos.Clone, MyTraceInfo)
            End If

            SelectedTrace = It

            ' Second pass: graphs displayed after the change add their new bounds. A graph that is
            ' hidden both before and after the change adds nothing.
            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
            Next

            mCarte.AddFilesID(It.mInfos.mBounds)

            P.Cursor = Cursors.WaitCursor
            ' il faut que je refasse tout aussi
            It.Redraw(False)
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate() ' on remet le curseur par défaut                    
        End If
    End Sub

    ''' <summary>
    ''' Same sequence as ProprietesTrace but with the profile dialog. The difference is that each
    ''' graph is also refreshed in the dock manager, so docked graphs pick up the new profile data.
    ''' </summary>
    Private Sub ProfilTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProfilTrace

        Dim DProprieteTraces As Formes.Dessin.Traces.ProfilTraceGPS = New Formes.Dessin.Traces.ProfilTraceGPS(It)

        If (DProprieteTraces.ShowDialog() = DialogResult.OK) Then

            mCarte.FilesID.Clear()
            ' Trace
            mCarte.AddFilesID(It.GetCarteBounds.ToRectangle)
            Dim i As Integer
            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
            Next

            mCarte.AddFilesID(It.mInfos.mBounds)

            It.GetProprieteFrom(DProprieteTraces.mTrace)
            ' Graphes.
            If onGraphGPS IsNot Nothing Then
                onGraphGPS = It.mGraphs(onGraphGPS.mID)
            End If
            ' Infos.
            If onInfosGPS IsNot Nothing Then
                onInfosGPS = CType(It.mInfos.Clone, MyTraceInfo)
            End If

            SelectedTrace = It

            For i = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
                ' RefreshObject runs for every graph, hidden or not, with the graph's layer
                ' (Calque) passed alongside it.
                mCarte.mDockManager.RefreshObject(It.mGraphs(i).Calque, It.mGraphs(i))
            Next

            mCarte.AddFilesID(It.mInfos.mBounds)

            P.Cursor = Cursors.WaitCursor
            ' il faut que je refasse tout aussi
            It.Redraw(False)
            mCarte.RedrawBMPFinalPartiel()
            P.Cursor = Cursors.Default
            P.Invalidate() ' on remet le curseur par défaut                    
        End If
    End Sub

    ''' <summary>
    ''' Marks the trace, its displayed graphs and its info box while they still exist, then removes
    ''' the trace by ID and recomposes those regions. All hover and selection references are cleared
    ''' at the end so that none of them points at the removed trace.
    ''' </summary>
    Private Sub SupprimerTrace(ByVal It As MyTraceGPS)
        mCarte.FilesID.Clear()
        ' Trace
        mCarte.AddFilesID(It.GetCarteBounds.ToRectangle)
        Dim i As Integer
        For i = 0 To It.mGraphs.Count - 1
            If It.mGraphs(i).IsAffiche Then
                mCarte.AddFilesID(It.mGraphs(i).Bounds)
            End If
        Next
        mCarte.AddFilesID(It.mInfos.mBounds)

        ' The modes are put back to Normal so that a move or drag in progress does not continue on
        ' an object that is about to be removed.
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal

        P.Cursor = Cursors.WaitCursor
        mCarte.mTracesGPS.Remove(It.ID)
        mCarte.RedrawBMPFinalPartiel()
        P.Cursor = Cursors.Default

        ' On enlève toute les annotations.
        onInfosGPS = Nothing
        onGraphGPS = Nothing
        onMark = Nothing
        SelectedTrace = Nothing
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Hides the hovered graph and marks only its own bounds. The dock manager redraws the graph
    ''' before the partial recomposition. The caller must make sure onGraphGPS is set, as
    ''' MenuGraphGPS_Click does.
    ''' </summary>
    Sub MasquerGraphGPS()
        Dim It As MyTraceGPS = mCarte.mTracesGPS.Item(onGraphGPS.oP.ID)
        onGraphGPS.IsAffiche = False
        mCarte.FilesID.Clear()
        mCarte.AddFilesID(onGraphGPS.Bounds)

        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
        P.Cursor = Cursors.WaitCursor
        mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
        mCarte.RedrawBMPFinalPartiel()

        Reset()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Hides the info box on the trace's own mInfos rather than on onInfosGPS, which
    ''' ProprietesTrace can replace with a clone; the dirty area is still taken from
    ''' onInfosGPS.mBounds.
    ''' </summary>
    Sub MasquerInfoGPS()
        Dim It As MyTraceGPS = mCarte.mTracesGPS.Item(onInfosGPS.oP.ID)
        It.mInfos.IsAffiche = False
        mCarte.FilesID.Clear()
        mCarte.AddFilesID(onInfosGPS.mBounds)

        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeGRPAPHGPS = Fonctions.ModeDeplacementDupliquees.Normal
        P.Cursor = Cursors.WaitCursor
        It.RedrawInfo()
        mCarte.RedrawBMPFinalPartiel()

        Reset()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Dispatches on the clicked item's index within its parent menu. Indices 0 and 4 have no case
    ''' and do nothing, and moving an item in the menu changes which action runs.
    ''' </summary>
    Private Sub MenuGraphGPS_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onGraphGPS Is Nothing Then Exit Sub
        Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim i As Integer = item.GetCurrentParent.Items.IndexOf(item)
        Select Case i
            Case 1 ' Propriétés du graph 
                ProprietesGraphTrace(onGraphGPS)
            Case 2 'Cacher cette info traces/graphesGPS
                MasquerGraphGPS()
            Case 3
                ' Rebuilds the hovered graph in place and redraws it through the dock manager.
                ' Only the bounds held before the rebuild are marked.
                P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onGraphGPS.Bounds)
                onGraphGPS.SetGraph(False)
                mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate() ' on remet le curseur par défaut
            Case 5 'Propriétés
                ProprietesTrace(onGraphGPS.oP)
            Case 6 'Zoom sur la trace
                ZoomTrace(onGraphGPS.oP)
            Case 7 'Selectionner
                mSelectedTrace = onGraphGPS.oP
            Case 8
                ProfilTrace(onGraphGPS.oP)
            Case 9 'Supprimer
                SupprimerTrace(onGraphGPS.oP)
        End Select
    End Sub

    ''' <summary>
    ''' Same index-based dispatch as the graph menu but with a different layout: 0 hides the info
    ''' box, 1 has no action, and 2 to 6 act on the owning trace (oP).
    ''' </summary>
    Private Sub MenuInfosGPS_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onInfosGPS Is Nothing Then Exit Sub
        Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim i As Integer = item.GetCurrentParent.Items.IndexOf(item)
        Select Case i
            Case 0 ' Masquer...
                MasquerInfoGPS()
            Case 2 ' Propriétés
                ProprietesTrace(onInfosGPS.oP)
            Case 3 ' zoom sur la trace
                ZoomTrace(onInfosGPS.oP)
            Case 4 'Selectionner
                SelectedTrace = onInfosGPS.oP
            Case 5
                ProfilTrace(onInfosGPS.oP)
            Case 6
                SupprimerTrace(onInfosGPS.oP)
        End Select
    End Sub

    Private Sub MenuAncrageEncart_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The inset is looked up at mPoint, the point kept for the context menu. The item index is
        ' handed to MenuDockableManager, and mSelEncart is cleared afterwards so that it does not
        ' outlive this command.
        mSelEncart = mCarte.mEncart.GetEncart(mPoint.X, mPoint.Y)
        If Not mSelEncart Is Nothing Then
            Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
            Dim i As Integer = item.GetCurrentParent.Items.IndexOf(item)
            MenuDockableManager(i, mSelEncart)
            mSelEncart = Nothing
        End If
    End Sub

    Private Sub MenuEncart_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' Requires mSelEncart to have been set before the menu opened; when it is Nothing, no
        ' action runs.
        If mSelEncart Is Nothing Then Exit Sub
        Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim i As Integer = item.GetCurrentParent.Items.IndexOf(item)

        Select Case i
            Case 1 ' Params
                ' The inset settings window opens with Show, not ShowDialog, so this handler
                ' returns at once and nothing is redrawn here.
                Dim Dt As New Formes.Dessin.Duplication.DessinEncart(mCarte.mEncart, mSelEncart)
                Dt.Show()
            Case 2 'Supprimer la légende.
                mCarte.FilesID.Clear()
                ' Both the inset's screen bounds and its OrigineScreenBounds are marked before
                ' removal. The removal is keyed by the inset's layer (Calque), not by the inset
                ' object.
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                mCarte.mEncart.Remove(mSelEncart.Calque)
                mMode = Fonctions.ModificationMode.Normal
                Fonctions.mModeENCART = Fonctions.ModeDeplacementDupliquees.Normal
                P.Cursor = Cursors.WaitCursor
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                mSelEncart = Nothing

                P.Invalidate() ' on remet le curseur par défaut                              

            Case 3 ' Actualiser

                ' Redraws the inset in place. Both of its areas are marked, so the partial
                ' recomposition covers everything the inset draws.
                P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                mCarte.mDockManager.Redraw(mCarte, mSelEncart)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate() ' on remet le curseur par défaut                              

        End Select
    End Sub

    ''' <summary>
    ''' Works on the table found under mPoint. Cases 0 to 3 edit a clone of the clicked cell. When
    ''' SetProprietes reports confirmation, the clone's settings are applied to the cell (0), its
    ''' column (1), its row (2) or the whole table (3), so cancelling leaves the table untouched.
    ''' </summary>
    Private Sub MenuTableau_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim mT As MyTableau = mCarte.mTableaux.GetTableau(mPoint.X, mPoint.Y)
        Dim item As ToolStripMenuItem = DirectCast(sender, ToolStripMenuItem)
        Dim i As Integer = item.GetCurrentParent.Items.IndexOf(item)
        Select Case i
            Case 0 ' Params des cellules.
                If mT.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mC As MyCellule
                    mC = CType(mT.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mC.SetProprietes(True) Then
                        mT.GetCellule(mPoint.X, mPoint.Y).GetProprietesFrom(mC, True)
                        mCarte.RedrawTableaux(mT.ID)
                        ' The dirty area is computed after RedrawTableaux from the table's current
                        ' bounds, split into file IDs over the map's mWidth by mHeight area. It
                        ' replaces mFileIDs rather than being added through AddFilesID.
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mT.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 1
                If mT.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mC As MyCellule
                    mC = CType(mT.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mC.SetProprietes(False) Then
                        mT.GetCellule(mPoint.X, mPoint.Y).SetProprietesToColonne(mC)
                        mCarte.RedrawTableaux(mT.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mT.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 2
                If mT.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mC As MyCellule
                    mC = CType(mT.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mC.SetProprietes(False) Then
                        mT.GetCellule(mPoint.X, mPoint.Y).SetProprietesToLigne(mC)
                        mCarte.RedrawTableaux(mT.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mT.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 3
                If mT.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mC As MyCellule
                    mC = CType(mT.GetCellule(mPoint.X, mPoint.Y).Clone, MyCellule)
                    If mC.SetProprietes(False) Then
                        mT.GetCellule(mPoint.X, mPoint.Y).SetProprietesToTableau(mC)
                        mCarte.RedrawTableaux(mT.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mT.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 5 ' Params des Tableaux
                ' Opens the table editor modally on the whole collection and disposes it
                ' afterwards. No redraw follows here.
                Dim DTableaux As New Selrazo.Utilities.Formes.Tableaux.DessinTableaux(AppliForm, mCarte.mTableaux)
                DTableaux.ShowDialog()
                DTableaux.Dispose()
            Case 6
                ' The file IDs are taken from the table's bounds before it is removed from the
                ' collection, so the area it covered is recomposed.
                mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mT.GetBounds)
                mCarte.mTableaux.Remove(mT.ID)
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()
            Case 7 ' Params des colonnes.
                If mT.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim mC As MyCellule
                    mC = mT.GetCellule(mPoint.X, mPoint.Y)
                    ' Opens the column editor for the clicked cell's column. The live cell is used
                    ' here, not a clone.
                    Dim DTableaux As New Selrazo.Utilities.Formes.Tableaux.DessinColonnes(AppliForm, mCarte.mTableaux, mT, mC.mCol)
                    DTableaux.ShowDialog()
                End If
            Case 8 ' Supprimer la colonne.
                If mT.IsOnCellule(mPoint.X, mPoint.Y) Then
                    ' The dirty area is taken before the column goes away, so it covers the
                    ' table's wider extent before removal. The column is removed by its name
                    ' (mCol.Nom).
                    mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mT.GetBounds)
                    Dim mC As MyCellule
                    mC = mT.GetCellule(mPoint.X, mPoint.Y)
                    mT.Remove(mC.mCol.Nom)
                    mCarte.RedrawTableaux(mT.ID)
                    mCarte.RedrawBMPFinalPartiel()
                End If
                ' Repaints even when the point is not on a cell.
                P.Invalidate()

        End Select
    End Sub

    ''' <summary>
    ''' Opens the table editor modally over every table on the map; nothing is redrawn afterwards.
    ''' </summary>
    Sub DessinTableaux()
        Dim DTableaux As Selrazo.Utilities.Formes.Tableaux.DessinTableaux
        DTableaux = New Selrazo.Utilities.Formes.Tableaux.DessinTableaux(AppliForm, mCarte.mTableaux)
        DTableaux.ShowDialog()
    End Sub

    Sub CreerTableauFromTable()
        If mCarte Is Nothing Then Exit Sub
        ' A data table chosen by the user becomes a new table on the map, centred in it, which
        ' then opens in the table editor.
        Dim [OF] As New Selrazo.Windows.Forms.Librairies.OpenFile
        [OF].Filter = LANGMESSAGES.GetStringByNumber("Filtre.8")
        If [OF].ShowDialog <> DialogResult.OK OrElse Not IO.File.Exists([OF].FileName) Then Exit Sub
        Dim Ta As New Selrazo.Data.MyTable
        Ta.Fichier = [OF].FileName
        ' GetFreeID receives the file name without its extension followed by a space.
        Dim Id As String = mCarte.mTableaux.GetFreeID(IO.Path.GetFileNameWithoutExtension(Ta.Fichier) & " ")
        Dim Tab As New MyTableau
        Tab.ID = Id
        ' Integer division centres the table: on a map 1001 by 600 pixels, the position is (500,
        ' 300).
        Tab.Position = New Point(mCarte.mWidth \ 2, mCarte.mHeight \ 2)
        mCarte.mTableaux.Add(Tab)
        ' The table is fetched again from the collection by Id to load its data source, and Tab is
        ' then redrawn.
        mCarte.mTableaux(Id).InitDatasource(Ta, False, True)
        Tab.ReDraw()
        Dim Editeur As New Selrazo.Utilities.Formes.Tableaux.DessinTableaux(AppliForm, mCarte.mTableaux, Id)
        Editeur.ShowDialog()
        ' All tables and the whole final bitmap are redrawn, because the new table's area was
        ' never collected for a partial redraw.
        mCarte.RedrawTableaux()
        mCarte.RedrawBMPFinal()
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' Builds a table from the hovered graph's interval series, only for graphs of type Intervalle.
    ''' Without a hovered graph it shows warning "Carte.34", and for any other graph type it shows
    ''' "Carte.56".
    ''' </summary>
    Sub CreerTableauFromTraceGraph()

        If onGraphGPS Is Nothing Then
            LANGMESSAGES.GetAvertissement("Carte.34")
            Exit Sub
        End If

        If onGraphGPS.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
            Dim Mseries As MySeries = onGraphGPS.GetSeriesIntervalle
            Dim mT As MyTableau = New MyTableau
            ' The graph title becomes the table title and also the base passed to GetFreeID, and
            ' the ID is assigned before the table is added to the collection.
            mT.mTexteTitre.MacroTexte = onGraphGPS.mTitre
            mT.ID = mCarte.mTableaux.GetFreeID(mT.mTexteTitre.MacroTexte) ' cet appel est important
            mCarte.mTableaux.Add(mT)
            mT.InitDatasource(Mseries, True)
            mCarte.RedrawTableaux(mT.ID)
            mCarte.RedrawBMPFinal()
            P.Invalidate()
        Else
            LANGMESSAGES.GetAvertissement("Carte.56")
        End If
    End Sub

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Méthode qui permet de transformer un TriPoint sans 3ème coordonnées des coordonnées écran en coordonnées monde en longitude - latitude.
    ''' </summary>
    Friend Function GetLongLat(Coord As MyTriPoint) As MyTriPoint
        ' Converts from the map projection to the projection fetched by ID 1000, switched to
        ' longitude–latitude coordinates. Only X and Y are copied into the source point. When
        ' there is no projection, or when the transform throws, the result is (0, 0), which
        ' callers cannot tell apart from a real point at (0, 0).
        Dim PtDest As MyTriPoint
        If mCarte.mProjection Is Nothing Then Return New MyTriPoint(0, 0)
        Dim PtSource As New MyTriPoint(Coord.X, Coord.Y)
        Dim ProjTrans As New MyProjectionTransform
        Dim ProjSource, ProjDest As IProjection
        ProjSource = mCarte.mProjection
        ProjDest = GeoProjections.Declarations.Projections.ProjByID(1000)
        ProjDest.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        ProjTrans.ProjectionSource = ProjSource
        ProjTrans.ProjectionDestination = ProjDest
        Try
            PtDest = ProjTrans.Transform(PtSource)
        Catch ex As Exception
            PtDest = New MyTriPoint(0, 0)
        End Try
        Return PtDest
    End Function

    ''' <summary>
    ''' Méthode qui permet de transformer un TriPoint sans 3ème coordonnées en coordonnée monde-longitude latitude en coordonnées écran.
    ''' </summary>
    Friend Function FromLongLat(Coord As PointF) As MyTriPoint
        ' Reverse of GetLongLat. Here ProjDest holds the longitude–latitude projection and is set
        ' as the transform source, while the map projection is the destination. It returns (0, 0)
        ' under the same failure cases.
        Dim PtDest, PtSource As MyTriPoint
        If mCarte.mProjection Is Nothing Then Return New MyTriPoint(0, 0)
        PtSource = New MyTriPoint(Coord.X, Coord.Y)
        Dim ProjTrans As New MyProjectionTransform
        Dim ProjSource, ProjDest As IProjection
        ProjDest = GeoProjections.Declarations.Projections.ProjByID(1000)
        ProjDest.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        ProjSource = mCarte.mProjection
        ProjTrans.ProjectionSource = ProjDest
        ProjTrans.ProjectionDestination = ProjSource
        Try
            PtDest = ProjTrans.Transform(PtSource)
        Catch ex As Exception
            PtDest = New MyTriPoint(0, 0)
        End Try
        Return PtDest
    End Function

    ''' <summary>
    ''' Ends a rubber-band rectangle. When the zoom tool window is visible, the rectangle is a zoom
    ''' target; otherwise it selects GPS traces. The temporary rectangle and mPoint are cleared on
    ''' both paths, and an exception resets the mode to Normal and shows the message.
    ''' </summary>
    Sub DefinitionSelectionRectangleFin()

        Try
            Dim b As Boolean = True

            If ToolWindowFactory.DToolsZoom IsNot Nothing AndAlso ToolWindowFactory.DToolsZoom.Visible Then
                Dim Z As Couches.Zoom.MyZoom = New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                Z.ZoomToPBox(mTempRectSelection, True, True)
                Z.Dispose()
                ' The zoom factor is shown as a whole percentage: a ZoomFactor of 1.5 displays
                ' "150".
                ToolWindowFactory.DToolsZoom.ZoomFactor.Text = CStr(CInt(mCarte.ZoomFactor * 100))
                ToolWindowFactory.DToolsZoom.SetNewValues()
                mMode = Fonctions.ModificationMode.Main
                b = False
            End If


            If b Then
                ' The screen rectangle is converted to real map coordinates before the region
                ' test. Fonctions.mIntersection is passed as the selection criterion, and only the
                ' first ID returned becomes the selected trace.
                Dim mR As MyRectangleF = mCarte.GetReelBoundsFromPTPBox(mTempRectSelection)
                Using MReg As New Region(mR.ToRectangleF)
                    Dim mIDs As MyRowIDArray = mCarte.mTracesGPS.SelectRegion(MReg, Fonctions.mIntersection)
                    If mIDs.Count > 0 Then
                        SelectedTrace = mCarte.mTracesGPS(mIDs(0))
                    Else
                        SelectedTrace = Nothing
                    End If
                End Using
                mMode = Fonctions.ModificationMode.Normal
            End If

            mTempRectSelection = Nothing

            mPoint = Nothing

            P.Invalidate()

        Catch ex As Exception
            mMode = Fonctions.ModificationMode.Normal
            mTempRectSelection = Nothing
            mPoint = Nothing
            P.Invalidate()
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Moves or resizes the title being dragged. In the Milieu mode, a floating title follows the
    ''' pointer at once. A docked title stays put until the pointer moves more than 100 pixels from
    ''' mPoint on either axis, and it then becomes floating. oldAncrage records the anchor only on
    ''' the first switch so that the end of the drag can restore it. Any exception ends the drag.
    ''' </summary>
    Private Function DeplacementCoinTitreEnCours(ByVal x As Integer, ByVal y As Integer)
        Try

            ' calcul du rectangle courant
            Dim mD As IDockable = onTitre
            Dim rect As Rectangle = GetRectangleIDockableEnCours(mD, Fonctions.mModeTITRE, x, y)

            If Fonctions.mModeTITRE = Fonctions.ModeDeplacementObjets.Milieu Then

                If mD.Ancre = AncreEnum.Flottant Then
                    If Not IsPucesFlottantes Then
                        oldAncrage = mD.Ancre
                    End If
                    IsPucesFlottantes = True ' on entraine avec soi les puces dockées.                 
                Else
                    ' Starting at (200, 200), a pointer at (250, 320) is 120 pixels away in Y, so
                    ' the title is undocked. A pointer at (250, 280) is at most 80 pixels away on
                    ' either axis, so the function returns and the title does not move.
                    If Math.Abs(mPoint.X - x) > 100 Or Math.Abs(mPoint.Y - y) > 100 Then
                        If Not IsPucesFlottantes Then
                            oldAncrage = mD.Ancre
                        End If
                        IsPucesFlottantes = True ' on entraine avec soi les puces dockées.                 
                        mD.Ancre = AncreEnum.Flottant

                    Else
                        Exit Function
                    End If
                End If
            End If

            onTitre.mBounds = rect

            P.Invalidate()

        Catch ex As Exception
            DefinitionDeplacementTitreFin()
        End Try
    End Function

    ''' <summary>
    ''' Acts as a toggle. Outside ModifieTitre mode, it only enters that mode; inside it, it
    ''' completes the title drag. NewAncrage is the anchor chosen during the drag.
    ''' </summary>
    Sub DefinitionDeplacementTitreFin()
        If mMode = Fonctions.ModificationMode.ModifieTitre Then ' terminé.
            Dim mD As IDockable = onTitre
            If IsPucesFlottantes Then
                ' The old anchor is restored first so that SetAncrage moves the title from the old
                ' dock position to the new one.
                If oldAncrage <> NewAncrage Then
                    mD.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(mD, NewAncrage)
                End If
                ' Le programme était en mode Flottant et les éléments suivant l'objet titre.
                mD.Ancre = NewAncrage
                ' Assigning Bounds to itself runs the property setter again with the title's
                ' current rectangle, under the anchor just set.
                mD.Bounds = mD.Bounds
                mCarte.RedrawBMPFinal()
                P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If

            ' mode normal.
            IsPucesFlottantes = False
            ' A title that is docked again needs no further redraw here, because RedrawBMPFinal
            ' above has already run; only the anchoring state is reset.
            If mD.Ancre <> AncreEnum.Flottant Then
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
                Exit Sub
            Else
                ' The floating title's area is added to the existing dirty set. A partial
                ' recomposition is enough when the anchor is unchanged, and a change of anchor
                ' forces a full one.
                mCarte.mFileIDs = Config.Index.MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mD.Bounds))
                mCarte.mDockManager.Redraw(mCarte, mD)
                If oldAncrage = NewAncrage Then
                    mCarte.RedrawBMPFinalPartiel() ' On redessine partiellement.
                Else
                    mCarte.RedrawBMPFinal()
                End If
                P.Invalidate()
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If

        Else
            mMode = Fonctions.ModificationMode.ModifieTitre
        End If

    End Sub

    ''' <summary>
    ''' Leaves any title mode, redraws the title through the dock manager and recomposes the whole
    ''' final bitmap, then forgets the title so that later mouse moves do not drag it.
    ''' </summary>
    Function TermineDeplacementTitre()
        ' on remet normal.
        mMode = Fonctions.ModificationMode.Normal
        Fonctions.mModeTITRE = Fonctions.ModeDeplacementObjets.Normal
        If onTitre IsNot Nothing Then
            mCarte.mDockManager.Redraw(mCarte, onTitre)
            mCarte.RedrawBMPFinal()
        End If
        onTitre = Nothing
        P.Invalidate()
    End Function

#End Region

End Class
End Namespace
