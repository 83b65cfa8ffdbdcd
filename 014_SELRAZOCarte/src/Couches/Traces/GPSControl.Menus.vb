' Handles the map control's context-menu commands and the end of mouse gestures: hiding or
' deleting GPS traces, their graphs and info boxes, handling insets and tables, finishing a
' rectangle selection or zoom, and dropping a dragged title or north arrow. Most changes follow
' the same order: mark the affected screen areas in mCarte.FilesID or mCarte.mFileIDs, change the
' model, recompose only those areas with RedrawBMPFinalPartiel (or everything with
' RedrawBMPFinal), then invalidate P. The handlers read shared fields such as onGraphGPS,
' onInfosGPS, mSelEncart, onTitre, mPoint and mMode, which must already be set when a menu or
' gesture ends. Drag endings also share IsPucesFlottantes, oldAncrage and NewAncrage, and reset
' them to Flottant once a move is done.
Option Explicit On
Imports System.Windows.Forms
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Utilities
Imports SELRAZO.Config.Declarations
Imports SELRAZO.Config.Index
Imports SELRAZO.Utilities.Formes.Tableaux
Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits UserControl
    Implements ICarteControl

    ''' <summary>
    ''' The dirty list is rebuilt before the trace is removed, so the partial redraw repaints where
    ''' the trace's footprint, its displayed graphs and its info box were drawn. Only graphs with
    ''' IsAffiche set add their bounds.
    ''' </summary>
    Private Sub SupprimerTrace(ByVal It As MyTraceGPS)
        mCarte.FilesID.Clear()
        mCarte.AddFilesID(It.GetCarteBounds.ToRectangle)
        For i = 0 To It.mGraphs.Count - 1
            If It.mGraphs(i).IsAffiche Then
                mCarte.AddFilesID(It.mGraphs(i).Bounds)
            End If
        Next
        mCarte.AddFilesID(It.mInfos.mBounds)
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal
        Me.P.Cursor = Cursors.WaitCursor
        ' Removal is keyed by the trace's ID in mTracesGPS. The dirty areas above were taken from
        ' It, which is still available after this call.
        mCarte.mTracesGPS.Remove(It.ID)
        mCarte.RedrawBMPFinalPartiel()
        Me.P.Cursor = Cursors.Default
        ' Clearing the hover references makes the graph and info-box menu handlers exit early
        ' until a new element is picked, so they cannot act on the deleted trace.
        onInfosGPS = Nothing
        onGraphGPS = Nothing
        onMark = Nothing
        Me.SelectedTrace = Nothing
        Me.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Requires onGraphGPS to be set. It hides the graph, marks only the graph's bounds as dirty,
    ''' lets the dock manager re-lay out the graph, and then recomposes that area.
    ''' </summary>
    Public Sub MasquerGraphGPS()
        Dim t = mCarte.mTracesGPS(onGraphGPS.oP.ID)
        onGraphGPS.IsAffiche = False
        mCarte.FilesID.Clear()
        mCarte.AddFilesID(onGraphGPS.Bounds)
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal
        Me.P.Cursor = Cursors.WaitCursor
        ' The dock manager redraws the hidden graph before the partial composite, so the composite
        ' uses the updated layout.
        mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
        mCarte.RedrawBMPFinalPartiel()
        Reset()
        Me.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Works like MasquerGraphGPS but for the info box. The flag is cleared on the owning trace,
    ''' found by ID in mTracesGPS, and the trace re-renders its info box before the composite.
    ''' </summary>
    Public Sub MasquerInfoGPS()
        Dim t = mCarte.mTracesGPS(onInfosGPS.oP.ID)
        t.mInfos.IsAffiche = False
        mCarte.FilesID.Clear()
        mCarte.AddFilesID(onInfosGPS.mBounds)
        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal
        Me.P.Cursor = Cursors.WaitCursor
        t.RedrawInfo()
        mCarte.RedrawBMPFinalPartiel()
        Reset()
        Me.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Actions are chosen by the clicked item's position in its menu, so reordering the menu items
    ''' changes which action runs. Indices that are not listed, such as 0 and 4, do nothing.
    ''' </summary>
    Private Sub MenuGraphGPS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If onGraphGPS Is Nothing Then
            Exit Sub
        End If
        Select Case CType(sender, MenuItem).Index
            Case 1 'proprietes
                ProprietesGraphTrace(onGraphGPS)
            Case 2
                MasquerGraphGPS()
            Case 3
                Me.P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onGraphGPS.Bounds)
                ' SetGraph(False) changes the graph in place. Only the graph's own bounds are
                ' repainted, without touching the trace or info box.
                onGraphGPS.SetGraph(False)
                mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
                mCarte.RedrawBMPFinalPartiel()
                Me.P.Cursor = Cursors.Default
                Me.P.Invalidate()
            Case 5
                ProprietesTrace(onGraphGPS.oP)
            Case 6 'Zoom sur Trace
                ZoomTrace(onGraphGPS.oP)
            Case 7
                ' This writes the mSelectedTrace field directly, whereas the info-box menu assigns
                ' the SelectedTrace property.
                Me.mSelectedTrace = onGraphGPS.oP
            Case 8
                ProfilTrace(onGraphGPS.oP)
            Case 9
                SupprimerTrace(onGraphGPS.oP)
        End Select
    End Sub
    ''' <summary>
    ''' Uses the same index dispatch on the info-box menu. Index 1 has no action, and every action
    ''' applies to the trace that owns the hovered info box.
    ''' </summary>
    Private Sub MenuInfosGPS_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If onInfosGPS Is Nothing Then
            Exit Sub
        End If
        Select Case CType(sender, MenuItem).Index
            Case 0
                MasquerInfoGPS()
            Case 2
                ProprietesTrace(onInfosGPS.oP)
            Case 3
                ZoomTrace(onInfosGPS.oP)
            Case 4
                Me.SelectedTrace = onInfosGPS.oP
            Case 5
                ProfilTrace(onInfosGPS.oP)
            Case 6
                SupprimerTrace(onInfosGPS.oP)
        End Select
    End Sub
    Private Sub MenuAncrageEncart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The inset is looked up at mPoint, the last recorded mouse position. The clicked menu
        ' index goes to MenuDockableManager, and the selection is cleared afterwards so it does
        ' not carry over to later clicks.
        mSelEncart = mCarte.mEncart.GetEncart(mPoint.X, mPoint.Y)
        If Not mSelEncart Is Nothing Then
            MenuDockableManager(CType(sender, MenuItem).Index, mSelEncart)
            mSelEncart = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Requires mSelEncart to be set. Both of its modifying cases dirty the inset's current screen
    ''' bounds and its OrigineScreenBounds, so the inset and the area it originates from are both
    ''' repainted.
    ''' </summary>
    Private Sub MenuEncart_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If mSelEncart Is Nothing Then
            Exit Sub
        End If
        Select Case CType(sender, MenuItem).Index
            Case 1 ' Proprietés
                Dim DEnc As New SELRAZO.Carte.Formes.Dessin.Duplication.DessinEncart(mCarte.mEncart, mSelEncart)
                ' Show opens a modeless window, so the handler returns while the properties window
                ' stays open.
                DEnc.Show()
            Case 2 ' Supprimer
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                ' The inset is removed by its Calque value, not by the object itself.
                mCarte.mEncart.Remove(mSelEncart.Calque)
                mMode = ModificationMode.Normal
                mModeENCART = ModeDeplacementDupliquees.Normal
                Me.P.Cursor = Cursors.WaitCursor
                mCarte.RedrawBMPFinalPartiel()
                Me.P.Cursor = Cursors.Default
                mSelEncart = Nothing
                Me.P.Invalidate()
            Case 3 'Redessiner
                Me.P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                mCarte.mDockManager.Redraw(mCarte, mSelEncart)
                mCarte.RedrawBMPFinalPartiel()
                Me.P.Cursor = Cursors.Default
                Me.P.Invalidate()
        End Select

    End Sub
    ''' <summary>
    ''' Finds the table under mPoint. Each cell, column, row or table edit works on a clone of the
    ''' hovered cell and copies the result back only when SetProprietes returns True. Cancelling the
    ''' dialog therefore leaves the real cell unchanged. Mouse coordinates are narrowed with CShort,
    ''' which throws OverflowException outside the Int16 range.
    ''' </summary>
    Private Sub MenuTableau_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mTableau As MyTableau = mCarte.mTableaux.GetTableau(mPoint.X, mPoint.Y)
        Dim IsProprietes As Boolean
        Select Case CType(sender, MenuItem).Index
            Case 0 ' proprietes cellule
                If mTableau.IsOnCellule(CShort(mPoint.X), CShort(mPoint.Y)) Then
                    Dim mCell As MyCellule = CType(mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).Clone, MyCellule)
                    IsProprietes = mCell.SetProprietes(True)
                    If IsProprietes Then
                        mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).GetProprietesFrom(mCell, True)
                        mCarte.RedrawTableaux(mTableau.ID)
                        ' The dirty area is computed after RedrawTableaux, from the table's new
                        ' bounds. The map width and height bound the tile IDs returned by
                        ' GetFileIDs.
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        Me.P.Invalidate()
                    End If
                End If
            Case 1 'proprietes colonnes
                If mTableau.IsOnCellule(CShort(mPoint.X), CShort(mPoint.Y)) Then
                    Dim mCell As MyCellule = CType(mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).Clone, MyCellule)
                    IsProprietes = mCell.SetProprietes()
                    If IsProprietes Then
                        mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).SetProprietesToColonne(mCell)
                        mCarte.RedrawTableaux(mTableau.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        Me.P.Invalidate()
                    End If
                End If
            Case 2 'proprietes lignes
                If mTableau.IsOnCellule(CShort(mPoint.X), CShort(mPoint.Y)) Then
                    Dim mCell As MyCellule = CType(mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).Clone, MyCellule)
                    IsProprietes = mCell.SetProprietes()
                    If IsProprietes Then
                        mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).SetProprietesToLigne(mCell)
                        mCarte.RedrawTableaux(mTableau.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        Me.P.Invalidate()
                    End If
                End If
            Case 3 ' proprietes tableau
                If mTableau.IsOnCellule(CShort(mPoint.X), CShort(mPoint.Y)) Then
                    Dim mCell As MyCellule = CType(mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).Clone, MyCellule)
                    IsProprietes = mCell.SetProprietes()
                    If IsProprietes Then
                        mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y)).SetProprietesToTableau(mCell)
                        mCarte.RedrawTableaux(mTableau.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTableau.GetBounds)
                        mCarte.RedrawBMPFinalPartiel()
                        Me.P.Invalidate()
                    End If
                End If
            Case 5 ' propriétés du tableau
                ' Opens a modal editor for the whole table collection and disposes it once the
                ' dialog closes.
                Dim mDessinTableaux = New DessinTableaux(AppliForm, mCarte.mTableaux)
                mDessinTableaux.ShowDialog()
                mDessinTableaux.Dispose()
            Case 6 'supprimer tableau
                ' The dirty IDs must be taken before Remove, while the table and its bounds are
                ' still available.
                mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTableau.GetBounds)
                mCarte.mTableaux.Remove(mTableau.ID)
                mCarte.RedrawBMPFinalPartiel()
                Me.P.Invalidate()
            Case 7 'dessin colonnes
                If mTableau.IsOnCellule(CShort(mPoint.X), CShort(mPoint.Y)) Then
                    Dim mCel As MyCellule = mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y))
                    Dim DColonnes As New DessinColonnes(AppliForm, mCarte.mTableaux, mTableau, mCel.mCol)
                    DColonnes.ShowDialog()
                End If
            Case 8 'supprimer Colonnes
                If mTableau.IsOnCellule(CShort(mPoint.X), CShort(mPoint.Y)) Then
                    ' The dirty area is taken before the column is removed, so it covers the table
                    ' at its wider, old size.
                    mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, mTableau.GetBounds)
                    Dim mCel As MyCellule = mTableau.GetCellule(CShort(mPoint.X), CShort(mPoint.Y))
                    mTableau.Remove(mCel.mCol.Nom)
                    mCarte.RedrawTableaux(mTableau.ID)
                    mCarte.RedrawBMPFinalPartiel()
                End If
                ' P is invalidated whenever index 8 is chosen, even if the point is not on a cell.
                Me.P.Invalidate()
        End Select
    End Sub
    Public Sub DessinTableaux()
        Dim mDessinTableaux = New DessinTableaux(AppliForm, mCarte.mTableaux)
        mDessinTableaux.ShowDialog()
    End Sub
    ''' <summary>
    ''' Does nothing without a map. The tables are redrawn and the whole composite rebuilt only when
    ''' the dialog returns OK.
    ''' </summary>
    Public Sub CreerTableauFromTable()
        If mCarte Is Nothing Then Exit Sub
        Dim mTableau = New CreateTableau(AppliForm, mCarte.mTableaux)
        If mTableau.ShowDialog() = DialogResult.OK Then
            mCarte.RedrawTableaux()
            mCarte.RedrawBMPFinal()
        End If
    End Sub
    ''' <summary>
    ''' Only a selected graph of type Intervalle can become a table. The new table takes the graph's
    ''' title, and GetFreeID derives a free ID from that title before the table is added. Data is
    ''' bound from GetSeriesIntervalle after the Add, and then the whole composite is redrawn.
    ''' </summary>
    Public Sub CreerTableauFromTraceGraph()
        If onGraphGPS Is Nothing Then
            MsgBox("Vous devez sélectionner un graphique d'intervalles d'une trace", MsgBoxStyle.Information, "Tableaux")
            Exit Sub
        End If
        If onGraphGPS.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
            Dim tbl = onGraphGPS.GetSeriesIntervalle
            Dim mTableau As New MyTableau
            mTableau.mTexteTitre.MacroTexte = onGraphGPS.mTitre
            mTableau.ID = mCarte.mTableaux.GetFreeID(mTableau.mTexteTitre.MacroTexte)
            mCarte.mTableaux.Add(mTableau)
            mTableau.InitDatasource(tbl, True)
            mCarte.RedrawTableaux(mTableau.ID)
            mCarte.RedrawBMPFinal()
            Me.P.Invalidate()
        Else
            MsgBox("Le graphique sélectionné n'est pas un graphique d'intervalles", MsgBoxStyle.Information, "Tableaux")
        End If
    End Sub
    ''' <summary>
    ''' Converts a map coordinate to longitude/latitude by transforming from the map's projection to
    ''' projection 1000 with the LongitudeLatitude coordinate type. Only X and Y are copied into the
    ''' source point. With no map projection, or if the transform throws, the result is (0,0), which
    ''' looks the same as a real point at the origin.
    ''' </summary>
    Friend Function GetLongLat(ByVal Coord As MyTriPoint) As MyTriPoint
        If mCarte.mProjection Is Nothing Then
            Return New MyTriPoint(0, 0)
        End If
        Dim P As MyTriPoint, CMDest As IProjection
        Dim PSrc As New MyTriPoint(Coord.X, Coord.Y)
        Dim PT As New MyProjectionTransform
        Dim CMSrc = mCarte.mProjection
        CMDest = Projections.ProjByID(1000)
        CMDest.TypeCoord = IProjection.TypeCoordonnees.LongitudeLatitude
        PT.ProjectionSource = CMSrc
        PT.ProjectionDestination = CMDest
        Try
            P = PT.Transform(PSrc)
        Catch ex As Exception
            P = New MyTriPoint(0, 0)
        End Try
        Return P
    End Function
    ''' <summary>
    ''' Does the inverse of GetLongLat, from longitude/latitude in projection 1000 to the map's
    ''' projection. It returns (0,0) in the same cases.
    ''' </summary>
    Friend Function FromLongLat(ByVal Coord As PointF) As MyTriPoint
        If mCarte.mProjection Is Nothing Then
            Return New MyTriPoint(0, 0)
        End If
        Dim P As MyTriPoint, CMSrc As IProjection
        Dim PSrc As New MyTriPoint(Coord.X, Coord.Y)
        Dim PT As New MyProjectionTransform
        CMSrc = Projections.ProjByID(1000)
        CMSrc.TypeCoord = IProjection.TypeCoordonnees.LongitudeLatitude
        Dim CMDest = mCarte.mProjection
        PT.ProjectionSource = CMSrc
        PT.ProjectionDestination = CMDest
        Try
            P = PT.Transform(PSrc)
        Catch ex As Exception
            P = New MyTriPoint(0, 0)
        End Try
        Return P
    End Function
    ''' <summary>
    ''' Cette procedure définit un rectangle de visualisation qui correspond le plus près possible
    ''' du rectangle réel, normalement identique au rectangle dessiné à l'écran
    ''' </summary>
    Public Sub DefinitionSelectionRectangleFin()
        ' Handles a finished selection rectangle in one of two ways. If the zoom dialog is
        ' visible, the rectangle is a zoom request and mode becomes Main. Otherwise it selects
        ' traces. Any exception is swallowed, and in that case mTempRectSelection, mPoint and
        ' mMode keep their previous values.
        Try
            Dim doSelection = True
            If DZoom IsNot Nothing Then
                If DZoom.Visible Then
                    Dim z As SELRAZO.Carte.Couches.Zoom.MyZoom
                    z = New SELRAZO.Carte.Couches.Zoom.MyZoom(Me, SELRAZO.Carte.Couches.Zoom.MyZoom.ModeEnum.Zoom)
                    z.ZoomToPBox(mTempRectSelection, True, True)
                    z.Dispose()
                    ' The zoom factor is shown as a whole percentage. For example, 1.234 becomes
                    ' 123, and 0.125 becomes 12 because CInt uses banker's rounding.
                    DZoom.ZoomFactor.Text = CStr(CInt(mCarte.ZoomFactor * 100))
                    DZoom.SetNewValues()
                    mMode = ModificationMode.Main
                    doSelection = False
                Else
                    'Cas ou on annule le zoom rectangle DZoom.Visible=False 
                End If
            End If

            If doSelection Then
                ' The screen rectangle is converted to real map bounds before hit-testing, because
                ' SelectRegion works on those coordinates. mIntersection chooses how the region is
                ' matched.
                Dim Rect = mCarte.GetReelBoundsFromPTPBox(mTempRectSelection)
                Dim re = New Region(Rect.ToRectangleF)

                Dim ids As MyRowIDArray
                ids = mCarte.mTracesGPS.SelectRegion(re, mIntersection)
                If ids.Count > 0 Then
                    ' When several traces match, only the first ID returned by SelectRegion
                    ' becomes the selection.
                    Me.SelectedTrace = mCarte.mTracesGPS(ids(0))
                Else
                    Me.SelectedTrace = Nothing
                End If
                re.Dispose()
                mMode = ModificationMode.Normal
            End If
            mTempRectSelection = Nothing
            mPoint = Nothing
            Me.P.Invalidate()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Moves the title's rectangle to follow the cursor, using the current drag mode. In Milieu
    ''' mode, an anchored title only becomes floating once the cursor is more than 100 px from
    ''' mPoint on either axis. For example, moving from (200,50) to (260,170) gives dy=120, so it
    ''' floats. Moving to (260,120) returns without moving it.
    ''' </summary>
    Private Function DeplacementCoinTitreEnCours(ByVal x As Integer, ByVal y As Integer)
        Try
            Dim ID As IDockable = onTitre
            'le deplacement ne peut se faire que lorsque l'objet possede un BMP (i.e dessine)
            Dim mRect = GetRectangleIDockableEnCours(ID, CType(mModeTITRE, ModeDeplacementObjet), x, y)
            If mModeTITRE = ModeDeplacementObjets.Milieu Then
                If Not ID.Ancre = AncreEnum.Flottant Then
                    If (Math.Abs(mPoint.X - x) > 100) Or (Math.Abs(mPoint.Y - y) > 100) Then
                        ' The original anchor is saved only on the first change to floating, so
                        ' repeated moves do not overwrite it.
                        If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                        IsPucesFlottantes = True
                        ID.Ancre = AncreEnum.Flottant
                    Else
                        Exit Function
                    End If
                Else
                    If Not IsPucesFlottantes Then oldAncrage = ID.Ancre
                    IsPucesFlottantes = True
                End If
            End If
            onTitre.mBounds = mRect
            Me.P.Invalidate()
        Catch ex As Exception
            ' Any error during the drag ends the move, so the title is not left half-moved.
            DefinitionDeplacementTitreFin()
        End Try
    End Function
    ''' <summary>
    ''' The first call only switches mMode to ModifieTitre. A call made in that mode finishes the
    ''' drop. When the anchor changed, the old anchor is put back before SetAncrage, so the dock
    ''' manager moves the title from the old anchor to the new one.
    ''' </summary>
    Public Sub DefinitionDeplacementTitreFin()
        If mMode = ModificationMode.ModifieTitre Then
            Dim ID As IDockable = onTitre
            If IsPucesFlottantes Then
                If Not (oldAncrage = NewAncrage) Then
                    ID.Ancre = oldAncrage
                    mCarte.mDockManager.SetAncrage(ID, NewAncrage)
                End If
                ID.Ancre = NewAncrage
                ID.Bounds = ID.Bounds
                mCarte.RedrawBMPFinal()
                Me.P.Invalidate()
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
            End If
            IsPucesFlottantes = False
            ' An anchored title needs no further redraw here and returns after resetting the drag
            ' state.
            If ID.Ancre <> AncreEnum.Flottant Then
                IsPucesFlottantes = False
                oldAncrage = AncreEnum.Flottant
                NewAncrage = AncreEnum.Flottant
                Exit Sub
            End If
            mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, ID.Bounds))
            mCarte.mDockManager.Redraw(mCarte, ID)
            ' If the floating block above ran, both anchors are already Flottant, so this test is
            ' true and only a partial redraw happens. Otherwise an anchor change forces a full
            ' composite.
            If oldAncrage = NewAncrage Then
                mCarte.RedrawBMPFinalPartiel()
            Else
                mCarte.RedrawBMPFinal()
            End If
            Me.P.Invalidate()
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        Else
            mMode = ModificationMode.ModifieTitre
        End If
    End Sub
    ''' <summary>
    ''' Ends title editing unconditionally: it resets both modes, redraws any current title with a
    ''' full composite, and forgets onTitre.
    ''' </summary>
    Public Function TermineDeplacementTitre()
        mMode = ModificationMode.Normal
        mModeTITRE = ModeDeplacementObjets.Normal
        If onTitre IsNot Nothing Then
            mCarte.mDockManager.Redraw(mCarte, onTitre)
            mCarte.RedrawBMPFinal()
        End If

        onTitre = Nothing
        Me.P.Invalidate()

    End Function
    ''' <summary>
    ''' Mirrors DefinitionDeplacementTitreFin for the north arrow, but always runs, sets Normal mode
    ''' and clears mRectIsOn. As there, a floating drop leaves both anchors Flottant, which leads to
    ''' the partial redraw below.
    ''' </summary>
    Public Sub DefinitionDeplacementFlecheNordFin()
        Me.P.Cursor = Cursors.Default
        mMode = ModificationMode.Normal
        Dim ID As IDockable = mCarte.mFlecheNord
        If IsPucesFlottantes Then
            If Not (oldAncrage = NewAncrage) Then
                ID.Ancre = oldAncrage
                mCarte.mDockManager.SetAncrage(ID, NewAncrage)
            End If
            ID.Ancre = NewAncrage
            ID.Bounds = ID.Bounds
            mCarte.RedrawBMPFinal()
            mRectIsOn = Nothing
            Me.P.Invalidate()
            IsPucesFlottantes = False
            oldAncrage = AncreEnum.Flottant
            NewAncrage = AncreEnum.Flottant
        End If

        IsPucesFlottantes = False
        ' An arrow that ends up anchored needs no partial redraw and returns here.
        If mCarte.mFlecheNord.Ancre <> AncreEnum.Flottant Then Exit Sub
        mCarte.mFileIDs = MyRowIDArray.Union(mCarte.mFileIDs, MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, ID.Bounds))
        mCarte.mDockManager.Redraw(mCarte, mCarte.mFlecheNord)
        If oldAncrage = NewAncrage Then
            mCarte.RedrawBMPFinalPartiel()
        Else
            mCarte.RedrawBMPFinal()
        End If
        mRectIsOn = Nothing
        oldAncrage = AncreEnum.Flottant
        NewAncrage = AncreEnum.Flottant
        Me.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Tests for a hit in a square of side 2*Rayon centred on the corner. Rectangle.Contains
    ''' excludes the right and bottom edges. For a corner at (10,10) with radius 4, x from 6 to 13
    ''' hits and 14 misses. Without a hit, the function returns the default False.
    ''' </summary>
    Friend Function IsOnCoin(ByVal PtCoin As Point, ByVal PtSouris As Point, ByVal Rayon As Integer) As Boolean
        Dim RectCoin As New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        If RectCoin.Contains(PtSouris.X, PtSouris.Y) Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Classifies the cursor against the handles in this order: top-left, top-right, bottom-left,
    ''' bottom-right, then middle, each with a radius of 4. The first corner hit decides the result.
    ''' A corner next to an anchored side returns NullePart instead of trying the next handles; for
    ''' example, with Haut both top corners are disabled.
    ''' </summary>
    Private Function IsOnBorderIDockable(ByVal ID As IDockable, ByVal x As Integer, ByVal y As Integer) As TypeDeBordObjet

        If ID Is Nothing Then Return TypeDeBordObjet.NullePart
        Dim R = ID.Bounds
        Dim Souris As Point, PtTopG As Point, PtTopD As Point, PtBasG As Point, PtBasD As Point, PtMilieu As Point
        Souris = New Point(x, y)
        PtTopG = New Point(R.Left, R.Top)
        PtTopD = New Point(R.Left + R.Width, R.Top)
        PtBasG = New Point(R.Left, R.Top + R.Height)
        PtBasD = New Point(R.Left + R.Width, R.Top + R.Height)
        ' Halving gives a fractional centre that is rounded when the Point is built. With Left 10
        ' and Width 5, 12.5 rounds to 12 under banker's rounding.
        PtMilieu = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)
        If IsOnCoin(PtTopG, Souris, 4) Then
            If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautGauche Or ID.Ancre = AncreEnum.Gauche) Then
                Return TypeDeBordObjet.CoinHautGauche
            End If

        ElseIf IsOnCoin(PtTopD, Souris, 4) Then
            If Not (ID.Ancre = AncreEnum.Haut Or ID.Ancre = AncreEnum.HautDroite Or ID.Ancre = AncreEnum.Droite) Then
                Return TypeDeBordObjet.CoinHautDroit
            End If

        ElseIf IsOnCoin(PtBasG, Souris, 4) Then
            If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasGauche Or ID.Ancre = AncreEnum.Gauche) Then
                Return TypeDeBordObjet.CoinBasGauche
            End If

        ElseIf IsOnCoin(PtBasD, Souris, 4) Then
            If Not (ID.Ancre = AncreEnum.Bas Or ID.Ancre = AncreEnum.BasDroite Or ID.Ancre = AncreEnum.Droite) Then
                Return TypeDeBordObjet.CoinBasDroit
            End If
        ElseIf IsOnCoin(PtMilieu, Souris, 4) Then
            Return TypeDeBordObjet.Milieu
        Else
            Return TypeDeBordObjet.NullePart
        End If
        Return TypeDeBordObjet.NullePart
    End Function

End Class
End Namespace
