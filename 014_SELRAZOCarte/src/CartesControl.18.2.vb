' Compiled only when the ImportIntoExcel symbol is not defined, this part of the map user control
' handles the context-menu commands for objects placed on the map: images, graphics, statistical
' reports, tables, insets, GPS traces with their graphs, info boxes and annotations. Each handler
' works on an object the control already holds as the current selection, and most exit at once
' when that selection is Nothing. Most edits follow one order: clear mCarte.FilesID, add the
' affected bounds before the change, apply the change, add the new bounds, then call
' RedrawBMPFinalPartiel and invalidate P. This repaints both the area the object left and the area
' it now covers. A few commands call RedrawBMPFinal instead and skip the bounds collection. The
' last three members find the attribute-bearing layer named in the dock panel and replace the row
' selection.
#If Not ImportIntoExcel Then
Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Security.Permissions
Imports SELRAZO.Config
Imports SELRAZO.Config.Index
Imports SELRAZO.Geocodage
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Formes
Imports SELRAZO.Carte.Formes.Dessin
Imports SELRAZO.Carte.Formes.TuileMatrice
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Serialisation
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Formes.Donnees
Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Couches.Traces
Imports SELRAZO.Carte.Couches.Graphiques
Imports SELRAZO.Carte.Formes.Graph
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Graph
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Formes.Tableaux
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Parseur
Imports SELRAZO.Data

Partial Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "Déclarations Général"
    ''' <summary>
    ''' Edit mode of the control; delete commands put it back to ModificationMode.Normal so no move
    ''' or resize continues on an object that is gone.
    ''' </summary>
    Public mMode As ModificationMode
    ''' <summary>
    ''' The map model that every handler reads and redraws; GetIAttributableSelected and
    ''' SetSelectionIAttributable do nothing when it is Nothing.
    ''' </summary>
    Public mCarte As MyCartes
    ''' <summary>
    ''' Dock panel whose ListeGroupe and NomGroupe texts name the layer that
    ''' GetIAttributableSelected resolves.
    ''' </summary>
    Friend WithEvents mPanelDC As MyDockFormPanelCarteNew
    ''' <summary>
    ''' Drawing surface: menu positions are converted to its client coordinates, and its cursor and
    ''' Invalidate frame every redraw below.
    ''' </summary>
    Public WithEvents P As MyPBox
#End Region

#Region "Déclarations SelectedObject"
    ''' <summary>
    ''' Current selections, one per kind of map object; each menu handler acts only on its own field
    ''' and clears it when the object is deleted.
    ''' </summary>
    Public onInfosGPS As MyTraceInfo
    Public onGraphGPS As MyTraceGraph
    Public onMark As MyAnnotation
    Public onImage As MyImage
    ''' <summary>
    ''' Row IDs of the current attribute selection, replaced as a whole by
    ''' SetSelectionIAttributable.
    ''' </summary>
    Friend mSelectedIDs As MyRowIDArray
    Friend mSelGraphique As MyGraphique
    Friend mSelEncart As MyEncart
    Public mSelectedTrace As MyTraceGPS
    ''' <summary>
    ''' Position used to find the table and cell under the menu; unlike the report handler, the
    ''' table handler reads it instead of the live cursor.
    ''' </summary>
    Friend mPoint As Point
#End Region

#Region "Images"
    ''' <summary>
    ''' Menu indexes not listed in the Select fall through with no action.
    ''' </summary>
    Private Sub MenuImage_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onImage Is Nothing Then Exit Sub
        Select Case CType(sender, MenuItem).Index
            Case 1 'Propriétés
                Dim Prop As New SELRAZO.Carte.Formes.Dessin.Images.DessinImagesProprietes(Nothing, AppliForm, Me, mCarte.mImages, onImage)
                Prop.Show()
            Case 2 'Supprimer
                ' The image is removed by its layer key, but onImage stays alive until after the
                ' redraw because its bounds are still read below.
                mCarte.mImages.Remove(onImage.Calque)
                mMode = ModificationMode.Normal
                mModeIMAGE = ModeDeplacementImage.Normal
                P.Cursor = Cursors.WaitCursor
                ' A full redraw of the final bitmap follows here rather than the partial one used
                ' elsewhere, with the image's rounded bounds registered first.
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(Rectangle.Round(onImage.GetBounds()))
                mCarte.RedrawBMPFinal()
                P.Cursor = Cursors.Default
                ' Disposed only after the redraw, because GetBounds above needs a live object.
                onImage.Dispose()
                onImage = Nothing
                P.Invalidate()
            Case 3 'Propriétés
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub

#End Region

#Region "Graphique"
    Private Sub MenuGraphique_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mSelGraphique Is Nothing Then Exit Sub
        Select Case CType(sender, MenuItem).Index
            Case 0 'Propriétés
                Dim Prop As New SELRAZO.Carte.Formes.Dessin.Graphiques.DessinGraphiques(mCarte.mGraphiques, mSelGraphique)
                ' The old bounds are registered before the dialog opens, and the new bounds are
                ' added only on OK, so a resized graphic repaints over both areas; on Cancel
                ' nothing is redrawn.
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelGraphique.GetBounds())
                If (Prop.ShowDialog() = DialogResult.OK) Then
                    mCarte.AddFilesID(mSelGraphique.GetBounds())
                    mCarte.RedrawGraphiques(mSelGraphique.ID)
                    mCarte.RedrawBMPFinalPartiel()
                    P.Invalidate()
                End If
            Case 1 'ProprietesGraph
                Dim Prop As New SELRAZO.Graph.Formes.Proprietes.GraphEditeur(mSelGraphique.mGR)
            Case 2 'Supprimer
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelGraphique.GetBounds())
                ' Bounds are taken before removal, while the graphic can still report them.
                mCarte.mGraphiques.Remove(mSelGraphique.ID)
                mMode = ModificationMode.Normal
                mModeIMAGE = ModeDeplacementImage.Normal
                P.Cursor = Cursors.WaitCursor
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                ' Disposal comes last so the redraw above no longer depends on this object.
                mSelGraphique.Dispose()
                mSelGraphique = Nothing
                P.Invalidate()
        End Select
    End Sub
#End Region

#Region "Rapport"
    Private Sub MenuRapport_Click(ByVal sender As Object, ByVal e As EventArgs)
        Select Case CType(sender, MenuItem).Index
            Case 0 'Exporter
                ' The report is found from the live cursor position in P's client coordinates, so
                ' it is the report under the mouse when the menu item is clicked.
                Dim pt As Point = P.PointToClient(Cursor.Position)
                Dim R As MyRapportStatistique = mCarte.GetRapport(pt.X, pt.Y)
                If R IsNot Nothing Then
                    Dim SaveF As New Windows.Forms.Librairies.SaveFile
                    SaveF.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
                    SaveF.Filter = LANG.GetString("CarteControl.Message87")
                    Dim ret As DialogResult = SaveF.ShowDialog()
                    ' A cancelled save dialog ends the handler without writing anything.
                    If ret <> DialogResult.OK Then Exit Sub
                    SELRAZO.Carte.Serialisation.MyOuverture.SaveRAPPORT(R, SaveF.FileName)
                End If
            Case 2 'Ajouter
                Me.DessinGestionRapport()
            Case 3 'Propriétés
                ' Report properties need three things: an active layer from the dock panel,
                ' attribute data on that layer (TableSELRAZO), and a report under the cursor that
                ' belongs to that layer's RapportStatistiques; each missing condition either does
                ' nothing or shows a message.
                Dim R As IRapportable = GetIRapportableSelected()
                If R IsNot Nothing Then
                    If R.TableSELRAZO IsNot Nothing Then
                        Dim pt As Point = P.PointToClient(Cursor.Position)
                        Dim R2 As MyRapportStatistique = mCarte.GetRapport(pt.X, pt.Y)
                        If R2 IsNot Nothing Then
                            mCarte.FilesID.Clear()
                            mCarte.AddFilesID(R2.GetBounds())
                            If R.RapportStatistiques.RapportExiste(R2.ID) Then
                                Dim DR As New SELRAZO.Carte.Formes.Dessin.Rapports.DessinRapportsProprietes(R, R2)
                                If (DR.ShowDialog() = DialogResult.OK) Then
                                    ' The layer redraws its reports, then the new report bounds
                                    ' join the old ones so a moved or resized report repaints
                                    ' cleanly.
                                    R.RedrawRapports()
                                    mCarte.AddFilesID(R2.GetBounds())
                                    mCarte.RedrawBMPFinalPartiel()
                                    P.Invalidate()
                                End If
                            Else
                                MsgBox("Le rapport n'appartient pas à la couche active " & R.NomCouche & " !", MsgBoxStyle.Information, "Rapports statistiques")
                            End If
                        End If
                    Else
                        MsgBox("La couche sélectionnée ne possède pas de données attributaires", MsgBoxStyle.Information, "Rapports statistiques")
                    End If
                End If
            Case 5 'Supprimer
                Dim pt As Point = P.PointToClient(Cursor.Position)
                Dim R2 As MyRapportStatistique = mCarte.GetRapport(pt.X, pt.Y)
                Dim R As IRapportable = GetIRapportableSelected()
                ' Deletion needs the same conditions as Propriétés, plus the user's Yes in the
                ' confirmation, which shows the report ID.
                If R2 IsNot Nothing AndAlso R IsNot Nothing AndAlso R.TableSELRAZO IsNot Nothing Then
                    If R.RapportStatistiques.RapportExiste(R2.ID) Then
                        If MsgBox(LANG.GetString("CarteControl.Message88") & R2.ID & " ?", MsgBoxStyle.YesNo, LANG.GetString("CarteControl.Message88")) = MsgBoxResult.Yes Then
                            R.RapportStatistiques.Remove(R2.ID)
                            P.Cursor = Cursors.WaitCursor
                            mCarte.FilesID.Clear()
                            mCarte.AddFilesID(R2.GetBounds())
                            mCarte.RedrawBMPFinalPartiel()
                            P.Cursor = Cursors.Default
                            P.Invalidate()
                        End If
                    Else
                        MsgBox("Le rapport n'appartient pas à la couche active " & R.NomCouche & " !", MsgBoxStyle.Information, "Rapports statistiques")
                    End If
                End If
        End Select
    End Sub

#End Region

#Region "Tableau"
    Private Sub MenuTableau_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The table is looked up once at mPoint and shared by every case below; cases 0 to 3 and 7
        ' to 8 also require mPoint to fall on a cell.
        Dim tb As MyTableau = mCarte.mTableaux.GetTableau(mPoint.X, mPoint.Y)
        Select Case CType(sender, MenuItem).Index
            Case 0 'Proprietes de la cellule
                If tb.IsOnCellule(mPoint.X, mPoint.Y) Then
                    ' The cell is cloned so the dialog edits a copy; the original cell changes
                    ' only when SetProprietes returns True, so cancelling leaves the table
                    ' untouched.
                    Dim Cl As MyCellule = CType(tb.GetCellule(mPoint.X, mPoint.Y).Clone(), MyCellule)
                    If Cl.SetProprietes(True) Then
                        tb.GetCellule(mPoint.X, mPoint.Y).GetProprietesFrom(Cl, True)
                        mCarte.RedrawTableaux(tb.ID)
                        ' The table's file IDs are computed after RedrawTableaux, so they cover
                        ' the table's new extent, for example after a larger font widens the
                        ' table.
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tb.GetBounds())
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 1 'Propriétés de la colonne
                If tb.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim Cl As MyCellule = CType(tb.GetCellule(mPoint.X, mPoint.Y).Clone(), MyCellule)
                    ' Same edit-a-copy pattern as the cell case, but called with False, and the
                    ' result is spread to the whole column through SetProprietesToColonne.
                    If Cl.SetProprietes(False) Then
                        tb.GetCellule(mPoint.X, mPoint.Y).SetProprietesToColonne(Cl)
                        mCarte.RedrawTableaux(tb.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tb.GetBounds())
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 2 'Proprietes de la ligne
                If tb.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim Cl As MyCellule = CType(tb.GetCellule(mPoint.X, mPoint.Y).Clone(), MyCellule)
                    If Cl.SetProprietes(False) Then
                        tb.GetCellule(mPoint.X, mPoint.Y).SetProprietesToLigne(Cl)
                        mCarte.RedrawTableaux(tb.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tb.GetBounds())
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 3 'Propriétés du tableau
                If tb.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim Cl As MyCellule = CType(tb.GetCellule(mPoint.X, mPoint.Y).Clone(), MyCellule)
                    If Cl.SetProprietes(False) Then
                        tb.GetCellule(mPoint.X, mPoint.Y).SetProprietesToTableau(Cl)
                        mCarte.RedrawTableaux(tb.ID)
                        mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tb.GetBounds())
                        mCarte.RedrawBMPFinalPartiel()
                        P.Invalidate()
                    End If
                End If
            Case 5 'Ajouter
                DessinTableaux()
            Case 6 'Supprimer
                ' File IDs are taken from the table's bounds before Remove, while the table still
                ' exists to report them.
                mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tb.GetBounds())
                mCarte.mTableaux.Remove(tb.ID)
                mCarte.RedrawBMPFinalPartiel()
                P.Invalidate()
            Case 7 'Colonnes
                If tb.IsOnCellule(mPoint.X, mPoint.Y) Then
                    Dim cl As MyCellule = tb.GetCellule(mPoint.X, mPoint.Y)
                    ' The columns dialog gets the clicked cell's column as its starting point; it
                    ' runs modally and nothing is redrawn here afterwards.
                    Dim DialogColonnes As New DessinColonnes(AppliForm, mCarte.mTableaux, tb, cl.mCol)
                    DialogColonnes.ShowDialog()
                End If
            Case 8 'Supprimer Colonne
                If tb.IsOnCellule(mPoint.X, mPoint.Y) Then
                    ' The region is captured before the column is removed, so the wider old
                    ' footprint of the table is repainted once it shrinks.
                    mCarte.mFileIDs = MyBMPCalques.GetFileIDs(mCarte.mWidth, mCarte.mHeight, tb.GetBounds())

                    Dim cl As MyCellule = tb.GetCellule(mPoint.X, mPoint.Y)
                    tb.Remove(cl.mCol.Nom)

                    mCarte.RedrawTableaux(tb.ID)
                    mCarte.RedrawBMPFinalPartiel()
                End If
                ' P is invalidated even when mPoint is not on a cell.
                P.Invalidate()
        End Select
    End Sub
#End Region

#Region "Encart"
    Private Sub MenuEncart_Click(ByVal sender As Object, ByVal e As EventArgs)
        If mSelEncart Is Nothing Then Exit Sub
        Select Case CType(sender, MenuItem).Index
            Case 1 'Propriétés
                Dim Prop As New SELRAZO.Carte.Formes.Dessin.Duplication.DessinEncart(mCarte.mEncart, mSelEncart)
                Prop.Show()
            Case 2 'Supprimer
                mCarte.FilesID.Clear()
                ' An inset has two screen areas, its own frame and its origin on the map, so both
                ' are registered before removal so that neither leaves a stale image.
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                mCarte.mEncart.Remove(mSelEncart.Calque)
                mMode = ModificationMode.Normal
                mModeENCART = ModeDeplacementDupliquees.Normal
                P.Cursor = Cursors.WaitCursor
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                mSelEncart = Nothing
                P.Invalidate()
            Case 3 'ProprieteAncres
                P.Cursor = Cursors.WaitCursor
                mCarte.FilesID.Clear()
                mCarte.AddFilesID(mSelEncart.ScreenBounds.ToRectangle)
                mCarte.AddFilesID(mSelEncart.OrigineScreenBounds)
                ' Recomputes the inset's anchored placement through the dock manager and repaints
                ' both of its areas.
                mCarte.mDockManager.Redraw(mCarte, mSelEncart)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()
            Case 4
                mCarte.mDockManager.SetProprietes()
        End Select
    End Sub
#End Region

#Region "Graph Trace GPS"

    Private Sub MenuAncrageGraphGPS_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onGraphGPS Is Nothing Then Exit Sub
        ' Anchoring commands for a GPS graph are passed to the shared dockable-object handler with
        ' the clicked menu index.
        MenuDockableManager(CType(sender, MenuItem).Index, onGraphGPS)
    End Sub

    ''' <summary>
    ''' Opens the graph dialog on the graph's parent trace (oP) and applies the result only on OK.
    ''' </summary>
    Private Sub ProprietesGraphTrace(ByVal It As MyTraceGraph)
        Dim GR As New Formes.Dessin.Traces.GraphTraceGPS(It.oP, It, False)

        If GR.ShowDialog() = DialogResult.OK Then
            mCarte.FilesID.Clear()
            ' When the anchor changed, every graph of the parent trace is registered, not just
            ' this one, because re-anchoring can affect where the other graphs are placed.
            If GR.HasAncrageChanged Then
                For i As Integer = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
                    mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(i).Bounds)
                Next
            Else
                mCarte.AddFilesID(mCarte.mTracesGPS.Item(It.oP.ID).mGraphs(It.Id).Bounds)
            End If

            ' The new anchor is set in the dock manager before the properties are copied and the
            ' graph rebuilt with SetGraph(False), so the rebuild uses the new placement.
            mCarte.mDockManager.SetAncrage(It, GR.mGraph.Ancre)
            It.CloneGetProprietesFrom(GR.mGraph)
            It.SetGraph(False)

            P.Cursor = Cursors.WaitCursor

            mCarte.AddFilesID(It.Bounds)
            If GR.HasAncrageChanged Then
                ' After RecalculAncrage, every sibling graph's bounds are added again, so any
                ' graph the recalculation moved is repainted at both its old and new places.
                mCarte.DockManager.RecalculAncrage()

                For i As Integer = 0 To mCarte.mTracesGPS.Item(It.oP.ID).mGraphs.Count - 1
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

#End Region

#Region "Trace GPS"

    ''' <summary>
    ''' Opens the trace properties dialog and applies it to It only on OK.
    ''' </summary>
    Public Sub ProprietesTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProprietesTrace
        Dim PTr As New Formes.Dessin.Traces.ProprieteTraceGPS(It)
        If (PTr.ShowDialog() = DialogResult.OK) Then

            ' The trace's map extent, every displayed graph and the info box are registered before
            ' the new properties are applied, then registered again afterwards, so both the old
            ' and new layouts are repainted.
            mCarte.FilesID.Clear()
            mCarte.AddFilesID(It.GetCarteBounds().ToRectangle())
            For i As Integer = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
            Next
            mCarte.AddFilesID(It.mInfos.mBounds)

            It.GetProprieteFrom(PTr.mTrace)

            If onGraphGPS IsNot Nothing Then
                ' The graph selection is looked up again by its mID in It.mGraphs, so it points at
                ' the entry the trace now holds.
                onGraphGPS = It.mGraphs.Item(onGraphGPS.mID)
            End If

            If onInfosGPS IsNot Nothing Then
                ' The info-box selection is refreshed from a clone of the updated info.
                onInfosGPS = CType(It.mInfos.Clone(), MyTraceInfo)
            End If

            Me.SelectedTrace = It

            For i As Integer = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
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
    ''' Follows the same before/after bounds order as ProprietesTrace, using the profile dialog.
    ''' </summary>
    Public Sub ProfilTrace(ByVal It As MyTraceGPS) Implements ICarteControl.ProfilTrace
        Dim PTr As New Formes.Dessin.Traces.ProfilTraceGPS(It)
        If (PTr.ShowDialog() = DialogResult.OK) Then

            mCarte.FilesID.Clear()
            mCarte.AddFilesID(It.GetCarteBounds().ToRectangle())
            For i As Integer = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
            Next
            mCarte.AddFilesID(It.mInfos.mBounds)

            It.GetProprieteFrom(PTr.mTrace)

            If onGraphGPS IsNot Nothing Then
                onGraphGPS = It.mGraphs.Item(onGraphGPS.mID)
            End If

            If onInfosGPS IsNot Nothing Then
                onInfosGPS = CType(It.mInfos.Clone(), MyTraceInfo)
            End If

            Me.SelectedTrace = It

            For i As Integer = 0 To It.mGraphs.Count - 1
                If It.mGraphs(i).IsAffiche Then
                    mCarte.AddFilesID(It.mGraphs(i).Bounds)
                End If
                ' Unlike ProprietesTrace, every graph is refreshed in the dock manager, including
                ' hidden ones, under its own layer key.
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
    ''' All areas the trace occupies are gathered first, while the trace is still in mTracesGPS to
    ''' report them; then it is removed, the map is partly redrawn, and every GPS selection is
    ''' cleared.
    ''' </summary>
    Private Sub SupprimerTrace(ByVal It As MyTraceGPS)
        mCarte.FilesID.Clear()
        mCarte.AddFilesID(It.GetCarteBounds().ToRectangle())
        For i As Integer = 0 To It.mGraphs.Count - 1
            If It.mGraphs(i).IsAffiche Then
                mCarte.AddFilesID(It.mGraphs(i).Bounds)
            End If
        Next
        mCarte.AddFilesID(It.mInfos.mBounds)

        mMode = ModificationMode.Normal
        mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal

        P.Cursor = Cursors.WaitCursor

        mCarte.mTracesGPS.Remove(It.ID)
        mCarte.RedrawBMPFinalPartiel()
        P.Cursor = Cursors.Default

        onInfosGPS = Nothing
        onGraphGPS = Nothing
        Me.SelectedTrace = Nothing
        P.Invalidate()
    End Sub

    Private Sub MenuGraphGPS_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onGraphGPS Is Nothing Then Exit Sub
        Select Case CType(sender, MenuItem).Index
            Case 1 'Propriétés
                ProprietesGraphTrace(onGraphGPS)

            ' The graph is hidden (IsAffiche = False), not deleted; the trace and its other graphs
            ' remain.
            Case 2 'Supprimer
                Dim GPS As MyTraceGPS = mCarte.mTracesGPS.Item(onGraphGPS.oP.ID)
                onGraphGPS.IsAffiche = False

                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onGraphGPS.Bounds)

                mMode = ModificationMode.Normal
                mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal

                P.Cursor = Cursors.WaitCursor

                mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default

                onGraphGPS = Nothing
                Me.SelectedTrace = Nothing
                P.Invalidate()

            ' Rebuilds the graph with SetGraph(False) and repaints its current bounds without
            ' changing any properties.
            Case 3
                P.Cursor = Cursors.WaitCursor

                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onGraphGPS.Bounds)

                onGraphGPS.SetGraph(False)

                mCarte.mDockManager.Redraw(mCarte, onGraphGPS)
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default
                P.Invalidate()

            ' Indexes 5 to 9 act on the parent trace (oP) of the selected graph, with the same
            ' commands as the info-box and annotation menus.
            Case 5 'Propriétés
                ProprietesTrace(onGraphGPS.oP)
            Case 6 'Zoom
                ZoomTrace(onGraphGPS.oP)
            Case 7 'Selected
                ' This assigns the field directly, while the other menus go through the
                ' SelectedTrace property, so whatever that property does is skipped here.
                mSelectedTrace = onGraphGPS.oP

            Case 8 'GEOGRAPHIE
                ProfilTrace(onGraphGPS.oP)

            Case 9 'Supprimer
                SupprimerTrace(onGraphGPS.oP)
        End Select
    End Sub

    Private Sub MenuInfosGPS_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onInfosGPS Is Nothing Then Exit Sub
        Select Case CType(sender, MenuItem).Index
            ' Hides the trace's info box (IsAffiche = False) and redraws only the info box through
            ' RedrawInfo; the trace itself stays.
            Case 0 'Supprimer
                Dim GPS As MyTraceGPS = mCarte.mTracesGPS.Item(onInfosGPS.oP.ID)
                GPS.mInfos.IsAffiche = False

                mCarte.FilesID.Clear()
                mCarte.AddFilesID(onInfosGPS.mBounds)

                mMode = ModificationMode.Normal
                mModeGRPAPHGPS = ModeDeplacementDupliquees.Normal

                P.Cursor = Cursors.WaitCursor

                GPS.RedrawInfo()
                mCarte.RedrawBMPFinalPartiel()
                P.Cursor = Cursors.Default

                onInfosGPS = Nothing
                P.Invalidate()

            Case 2 'Propriétés
                ProprietesTrace(onInfosGPS.oP)
            Case 3 'Zoom
                ZoomTrace(onInfosGPS.oP)
            Case 4 'Selected
                Me.SelectedTrace = onInfosGPS.oP
            Case 5 'GEOGRAPHIE
                ProfilTrace(onInfosGPS.oP)
            Case 6 'Supprimer
                SupprimerTrace(onInfosGPS.oP)
        End Select
    End Sub

#End Region

#Region "MARK"

    Private Sub MenuANNOTATION_Click(ByVal sender As Object, ByVal e As EventArgs)
        If onMark Is Nothing Then Exit Sub
        Select Case CType(sender, MenuItem).Index
            Case 0 'Propriétés
                ' The mark dialog receives the trace that owns the mark's annotation group,
                ' together with the mark.
                Dim PropMark As New Formes.Dessin.Traces.MarkProprietes(onMark.oParent.oP, onMark)
                If PropMark.ShowDialog() = DialogResult.OK Then
                    ' The edited mark is linked back to the group first, so the clone stored at
                    ' mIndex carries the correct parent.
                    PropMark.mMark.oParent = onMark.oParent
                    onMark.oParent(onMark.mIndex) = CType(PropMark.mMark.Clone(), MyAnnotation)

                    onMark.oParent.RedrawMarks()

                    ' Annotation edits use a full RedrawBMPFinal with no FilesID region, so the
                    ' whole final bitmap is rebuilt.
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If

            Case 1 'Proprièté de la traceGPS
                Dim PropMark As New Formes.Dessin.Traces.MarkTraceGPS(onMark.oParent.oP, onMark.oParent)
                If PropMark.ShowDialog() = DialogResult.OK Then
                    Dim TraceGPS As MyTraceGPS = onMark.oParent.oP
                    Dim Groupe As MyGroupeAnnotations = onMark.oParent.oP.mListeMarks
                    Dim Marks As MyAnnotations = onMark.oParent
                    ' The whole annotation group is replaced in the trace's mListeMarks at the
                    ' index given by its layer value (mCalque), and the owning trace is then set
                    ' again on the stored clone.
                    Groupe(CInt(Marks.mCalque)) = CType(PropMark.mMarks.Clone(), MyAnnotations)
                    Groupe(CInt(Marks.mCalque)).oP = TraceGPS

                    Groupe(CInt(Marks.mCalque)).RedrawMarks()

                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                End If

            Case 2 'Supprimer
                ' This removes the entire annotation group containing the clicked mark, not the
                ' single mark.
                With onMark.oParent.oP.mListeMarks
                    .Remove(onMark.oParent)
                End With

                mCarte.RedrawBMPFinal()
                P.Invalidate()

            Case 4 'Propriétés
                ProprietesTrace(onMark.oParent.oP)
            Case 5 'Zoom
                ZoomTrace(onMark.oParent.oP)
            Case 6 'Selected
                Me.SelectedTrace = onMark.oParent.oP
            Case 7 'GEOGRAPHIE
                ProfilTrace(onMark.oParent.oP)
            Case 8 'Supprimer
                SupprimerTrace(onMark.oParent.oP)
        End Select
    End Sub

#End Region


    ''' <summary>
    ''' Returns the map itself for TypeDeParent.Carte, or the layer named NomGroupe from the
    ''' matching collection; an unknown type or a name not found in that collection gives Nothing.
    ''' </summary>
    Public Function GetIAttributable(ByVal TP As TypeDeParent, ByVal NomGroupe As String) As Base.Divers.IAttributable
        Select Case TP
            Case TypeDeParent.Carte
                Return mCarte
            Case TypeDeParent.Point
                Dim V As MyVilles = mCarte.mVilles.Item(NomGroupe)
                If V IsNot Nothing Then Return V
            Case TypeDeParent.Flux
                Dim F As MyFlux = mCarte.mFlux.Item(NomGroupe)
                If F IsNot Nothing Then Return F
            Case TypeDeParent.Polygone
                ' Within this Case, the local P hides the control's P field.
                Dim P As MyPolygones = mCarte.mPolygones.Item(NomGroupe)
                If P IsNot Nothing Then Return P
            Case TypeDeParent.Cercle
                Dim C As MyCercles = mCarte.mCercles.Item(NomGroupe)
                If C IsNot Nothing Then Return C
            Case TypeDeParent.Reseau
                Dim R As MyReseaux = mCarte.mReseaux.Item(NomGroupe)
                If R IsNot Nothing Then Return R
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' The layer type is parsed from the dock panel text, ignoring case, so "point" gives
    ''' TypeDeParent.Point; text that names no member, including empty text, makes Enum.Parse throw,
    ''' and the catch returns Nothing.
    ''' </summary>
    Public Function GetIAttributableSelected() As Base.Divers.IAttributable
        If mCarte Is Nothing Then Return Nothing

        Dim tp As TypeDeParent
        Try
            tp = CType([Enum].Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True), TypeDeParent)
        Catch ex As Exception
            Return Nothing
        End Try

        Return GetIAttributable(tp, mPanelDC.NomGroupe.Text)
    End Function

    ''' <summary>
    ''' ClearSelected runs before R is stored, so whatever it resets is done before the new row IDs
    ''' become the selection.
    ''' </summary>
    Public Sub SetSelectionIAttributable(ByVal R As MyRowIDArray)
        If mCarte Is Nothing Then Exit Sub

        ClearSelected()
        mSelectedIDs = R
    End Sub

End Class
#End If
