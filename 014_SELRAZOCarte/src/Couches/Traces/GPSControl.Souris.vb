' Turns mouse presses, moves and menu clicks on the GPS map panel into edits of the map and of the
' items drawn on it. A press picks a mode in mMode and records the anchor mPoint, and each later
' move reads both to drag the chosen item. The fields onMark, onInfosGPS, onGraphGPS, onTitre,
' mSelTableau and mSelEncart hold the item picked by a press or a right click, and the drag and
' the menu handlers then act on it. The remaining routines switch modes, fit the map to a page,
' and place an empty map on web tiles by computing the extent the window shows.
Imports System.Drawing
Imports System.Windows.Forms
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Fonctions

Namespace Couches.Traces

    ''' <summary>
    ''' The GPS window's own mouse handling, the counterpart of CartesControl.Souris.vb for the
    ''' items a GPS map carries (traces, their graphs, information panels and annotations, tables,
    ''' titles, scale bar, north arrow and insets). The release is in GPSControl.Evenements.vb (P_MouseUp).
    ''' </summary>
    Partial Public Class GPSControl

#Region "Souris"

        ''' <summary>
        ''' A left press records the anchor point and starts the drag of the current mode; in
        ''' normal mode it picks the item under the cursor or starts a rectangle that selects a
        ''' trace. A right press chooses the context menu shown on release.
        ''' </summary>
        Friend Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Any of these states ignores the press entirely, so no mode or anchor changes while
            ' another handler owns the mouse or the zoom is locked.
            If mCarte Is Nothing Then Exit Sub
            If mIsSymbolBarreHandle Then Exit Sub
            If Not IsCCHandled Then Exit Sub
            If IsLockZoom Then Exit Sub

            ' Both points are stored before the button is checked, so a right press also leaves an
            ' anchor. Later moves measure drags from mPoint.
            mPoint = e.Location
            mPointDock = e.Location

            If e.Button = MouseButtons.Right Then
                ChoixMenuContextuel(e.X, e.Y)
                Exit Sub
            End If
            ' Only a single left press goes on to start a drag. A double click's second press
            ' exits here, so it cannot restart the mode it just set.
            If e.Button <> MouseButtons.Left Then Exit Sub
            If e.Clicks = 2 Then Exit Sub

            Select Case mMode
                Case ModificationMode.Main
                    ' A hand drag starts from zero offset; P_MouseMove then keeps the offset from
                    ' the anchor in mTranslateItems.
                    mTranslateItems = Point.Empty
                    P.Cursor = CURHandGrip
                    Exit Sub
                Case ModificationMode.Zoom
                    Exit Sub
                Case ModificationMode.DistanceLignes
                    If mDistancePts Is Nothing Then mDistancePts = New MyTriPointArray
                    ' Each press in distance mode appends the point in map coordinates, so the
                    ' list grows by one vertex per click until something else clears it.
                    mDistancePts.Add(mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y))
                    P.Invalidate()
                    Exit Sub
                Case ModificationMode.DeplacementPucesCarte, ModificationMode.ModifieCadreDessin
                    ' The window corner is tested before the frame handles, so where the two
                    ' overlap the press resizes the window.
                    If IsOnCoinCarte(e.X, e.Y) Then
                        mMode = ModificationMode.TailleFenetre
                        Exit Sub
                    End If
                    Dim Bord As TypeDeBordObjet = IsOnCoinCadreDessin(e.X, e.Y)
                    If Bord <> TypeDeBordObjet.NullePart Then
                        ' The cast relies on the numeric values of TypeDeBordObjet lining up with
                        ' those of ModeDeplacement.
                        mModeCADREDESSIN = CType(Bord, ModeDeplacement)
                        mMode = ModificationMode.ModifieCadreDessin
                        Exit Sub
                    End If
                    ' A press that hits neither the corner nor a frame handle ends frame editing
                    ' and returns to normal mode. In handles mode it changes nothing.
                    If mMode = ModificationMode.ModifieCadreDessin Then
                        mModeCADREDESSIN = ModeDeplacement.Normal
                        mMode = ModificationMode.Normal
                        P.Invalidate()
                    End If
                    Exit Sub
                Case ModificationMode.ModifieTitre, ModificationMode.SelectionTitre
                    ' A press on a border of the selected title keeps editing it, with the grabbed
                    ' border as the move mode. Any other press ends the edit, and control falls
                    ' through to DebutModeNormal, which may pick another item at once.
                    Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(onTitre, e.X, e.Y)
                    If Bord <> TypeDeBordObjet.NullePart Then
                        mModeTITRE = CType(Bord, ModeDeplacementObjets)
                        Exit Sub
                    End If
                    TermineDeplacementTitre()
                Case ModificationMode.ModifieEchelle, ModificationMode.SelectionEchelle
                    Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(mCarte.mEchelle, e.X, e.Y)
                    If Bord <> TypeDeBordObjet.NullePart Then
                        mModeECHELLE = CType(Bord, ModeDeplacementObjets)
                        Exit Sub
                    End If
                    TermineDeplacementEchelle()
                Case ModificationMode.ModifieEncart, ModificationMode.SelectionEncart
                    Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(mSelEncart, e.X, e.Y)
                    If Bord <> TypeDeBordObjet.NullePart Then
                        mModeENCART = CType(Bord, ModeDeplacementDupliquees)
                        Exit Sub
                    End If
                    TermineDeplacementEncart()
                Case ModificationMode.ModifieGraphGPS, ModificationMode.SelectionGRAPHGPS
                    Dim Bord As TypeDeBordObjet = IsOnBorderIDockable(onGraphGPS, e.X, e.Y)
                    If Bord <> TypeDeBordObjet.NullePart Then
                        mModeGRPAPHGPS = CType(Bord, ModeDeplacementDupliquees)
                        Exit Sub
                    End If
                    TermineDeplacementGraphGPS()
                Case ModificationMode.ModifieInfosGPS, ModificationMode.SelectionInfosGPS
                    ' The information panel records its grabbed border in mModeGRPAPHGPS, the same
                    ' field the graph uses. P_MouseMove for the information panel reads it through
                    ' DeplacementCoinInfosGPSEnCours.
                    Dim Bord As TypeDeBordObjet = IsOnBorderInfosGPS(e.X, e.Y)
                    If Bord <> TypeDeBordObjet.NullePart Then
                        mModeGRPAPHGPS = CType(Bord, ModeDeplacementDupliquees)
                        Exit Sub
                    End If
                    TermineDeplacementInfosGPS()
                ' Normal and IsOnCoinCarte do nothing here and fall through to picking. All other
                ' modes not listed above leave the press unhandled.
                Case ModificationMode.Normal, ModificationMode.IsOnCoinCarte
                Case Else
                    Exit Sub
            End Select

            DebutModeNormal(e.X, e.Y)
        End Sub

        ''' <summary>
        ''' Picks the item under (x, y) and enters the mode that moves it; with nothing hit, a
        ''' rectangle starts that selects the trace it meets on release.
        ''' </summary>
        Private Sub DebutModeNormal(ByVal x As Integer, ByVal y As Integer)
            ' Items are tested in a fixed priority: table, annotation, information panel, graph,
            ' north arrow, title, scale bar, inset. Where items overlap, the first one hit wins.
            If mCarte.mTableaux IsNot Nothing AndAlso mCarte.mTableaux.IsOnTableau(x, y) Then
                mSelTableau = mCarte.mTableaux.GetTableau(x, y)
                If mSelTableau IsNot Nothing Then
                    mMode = ModificationMode.DeplacementTableau
                    Exit Sub
                End If
            End If
            If mCarte.mTracesGPS IsNot Nothing Then
                If mCarte.mTracesGPS.IsOnMark(x, y) Then
                    onMark = mCarte.mTracesGPS.GetMark(x, y)
                    If onMark IsNot Nothing Then
                        mMode = ModificationMode.DeplacementAnnotation
                        Exit Sub
                    End If
                End If
                If mCarte.mTracesGPS.IsOnInfos(x, y) Then
                    onInfosGPS = mCarte.mTracesGPS.GetInfos(x, y)
                    If onInfosGPS IsNot Nothing Then
                        ' The panel is picked by its middle, so the first drag moves it whole. A
                        ' later press on one of its borders resizes it instead.
                        mModeGRPAPHGPS = ModeDeplacementDupliquees.Milieu
                        mMode = ModificationMode.SelectionInfosGPS
                        P.Invalidate()
                        Exit Sub
                    End If
                End If
                If mCarte.mTracesGPS.IsOnGraph(x, y) Then
                    onGraphGPS = mCarte.mTracesGPS.GetGraph(x, y)
                    If onGraphGPS IsNot Nothing Then
                        mModeGRPAPHGPS = ModeDeplacementDupliquees.Milieu
                        mMode = ModificationMode.SelectionGRAPHGPS
                        P.Invalidate()
                        Exit Sub
                    End If
                End If
            End If
            ' The north arrow goes straight into a move mode, with no selection step and no
            ' repaint on press.
            If IsOnDockable(mCarte.mFlecheNord, x, y) Then
                mMode = ModificationMode.DeplacementFlecheNord
                Exit Sub
            End If
            If mCarte.mTitre2 IsNot Nothing Then
                onTitre = mCarte.mTitre2.GetTitre(x, y)
                If onTitre IsNot Nothing Then
                    mModeTITRE = ModeDeplacementObjets.Milieu
                    mMode = ModificationMode.SelectionTitre
                    P.Invalidate()
                    Exit Sub
                End If
            End If
            If IsOnDockable(mCarte.mEchelle, x, y) Then
                mModeECHELLE = ModeDeplacementObjets.Milieu
                mMode = ModificationMode.SelectionEchelle
                P.Invalidate()
                Exit Sub
            End If
            If IsOnENCART(x, y) Then
                mSelEncart = mCarte.mEncart.GetEncart(x, y)
                If mSelEncart IsNot Nothing Then
                    mModeENCART = ModeDeplacementDupliquees.Milieu
                    mMode = ModificationMode.SelectionEncart
                    P.Invalidate()
                    Exit Sub
                End If
            End If
            ' Nothing hit: a rectangle that selects a trace.
            mTempRectSelection = New RectangleF(x, y, 0, 0)
            mMode = ModificationMode.SelectionRectangle
        End Sub

        ''' <summary>
        ''' Returns False for a missing item, a hidden one, or one whose properties throw. This lets
        ''' callers test items that may not exist yet without a guard of their own.
        ''' </summary>
        Private Function IsOnDockable(ByVal ID As IDockable, ByVal x As Integer, ByVal y As Integer) As Boolean
            If ID Is Nothing Then Return False
            Try
                If Not ID.IsAffiche Then Return False
                Return ID.Bounds.Contains(x, y)
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The context menu of the item under (x, y): table, annotation, information panel,
        ''' graph, title, scale bar, north arrow, inset; otherwise the zoom menu in the zoom and
        ''' hand modes, and the general menu.
        ''' </summary>
        Private Sub ChoixMenuContextuel(ByVal x As Integer, ByVal y As Integer)
            ' In zoom and hand modes the zoom menu wins, whatever lies under the cursor.
            If mMode = ModificationMode.Zoom Or mMode = ModificationMode.Main Then
                ContexteMenuZOOM()
                Exit Sub
            End If
            ' The order here differs from DebutModeNormal: the north arrow comes after the title
            ' and scale bar. Where these overlap, the menu can belong to a different item than a
            ' left press would pick.
            If mCarte.mTableaux IsNot Nothing AndAlso mCarte.mTableaux.IsOnTableau(x, y) Then
                ContexteMenuTableau()
                Exit Sub
            End If
            If mCarte.mTracesGPS IsNot Nothing Then
                If mCarte.mTracesGPS.IsOnMark(x, y) Then
                    ' The picked item is stored before the menu is built, so the menu's click
                    ' handlers, such as MenuANNOTATION_Click, act on it.
                    onMark = mCarte.mTracesGPS.GetMark(x, y)
                    ContexteMenuAnnotationGPS()
                    Exit Sub
                End If
                If mCarte.mTracesGPS.IsOnInfos(x, y) Then
                    onInfosGPS = mCarte.mTracesGPS.GetInfos(x, y)
                    ContexteMenuInfosGPS()
                    Exit Sub
                End If
                If mCarte.mTracesGPS.IsOnGraph(x, y) Then
                    onGraphGPS = mCarte.mTracesGPS.GetGraph(x, y)
                    ContexteMenuGRAPHGPS()
                    Exit Sub
                End If
            End If
            If mCarte.mTitre2 IsNot Nothing AndAlso mCarte.mTitre2.GetTitre(x, y) IsNot Nothing Then
                ContexteMenuTitre()
                Exit Sub
            End If
            If IsOnDockable(mCarte.mEchelle, x, y) Then
                ContexteMenuEchelle()
                Exit Sub
            End If
            If IsOnDockable(mCarte.mFlecheNord, x, y) Then
                ContexteMenuFlecheNord()
                Exit Sub
            End If
            If IsOnENCART(x, y) Then
                mSelEncart = mCarte.mEncart.GetEncart(x, y)
                ContexteMenuENCART()
                Exit Sub
            End If
            ContexteMenuGeneral()
        End Sub

        ''' <summary>
        ''' Without a button the move updates the status panel and the cursor; with the left
        ''' button held it carries on the drag started by P_MouseDown.
        ''' </summary>
        Friend Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
            If mCarte Is Nothing Then Exit Sub
            If mIsSymbolBarreHandle Then Exit Sub
            If Not IsCCHandled Then Exit Sub
            If IsLockZoom Then Exit Sub

            ' The dock point follows the cursor on every move, with or without a button. The
            ' status panel is refreshed with the cursor position before any mode handling.
            mPointDock = e.Location
            AfficheDonnesPanel(mCarte, e.X, e.Y)

            ' With no button held, only the handles mode reacts, by showing a resize, move or
            ' default cursor over the window corner, the frame handles or elsewhere.
            If e.Button = MouseButtons.None Then
                Select Case mMode
                    Case ModificationMode.DeplacementPucesCarte, ModificationMode.ModifieCadreDessin
                        If IsOnCoinCarte(e.X, e.Y) Then
                            P.Cursor = Cursors.SizeNWSE
                        ElseIf IsOnCoinCadreDessin(e.X, e.Y) <> TypeDeBordObjet.NullePart Then
                            P.Cursor = Cursors.SizeAll
                        Else
                            P.Cursor = Cursors.Default
                        End If
                End Select
                Exit Sub
            End If
            If e.Button <> MouseButtons.Left Then Exit Sub

            Dim x As Integer = e.X, y As Integer = e.Y
            Select Case mMode
                Case ModificationMode.Main
                    ' The offset is measured from the press point, not from the previous move. For
                    ' example, a press at (100, 100) and a move to (130, 90) give (30, -10), which
                    ' DeplacementMainFin later applies once.
                    mTranslateItems = New Point(x - mPoint.X, y - mPoint.Y)
                    P.Invalidate()
                Case ModificationMode.SelectionRectangle
                    ' Min and max keep the width and height positive whatever the drag direction.
                    ' For example, a press at (100, 80) and a cursor at (40, 120) give left 40,
                    ' top 80, right 100, bottom 120.
                    mTempRectSelection = RectangleF.FromLTRB(Math.Min(x, mPoint.X), Math.Min(y, mPoint.Y), Math.Max(x, mPoint.X), Math.Max(y, mPoint.Y))
                    AfficheDistancePanel()
                    P.Invalidate()
                Case ModificationMode.DeplacementTableau
                    If mSelTableau IsNot Nothing Then DefinitionDeplacementTableauEnCours(CShort(x), CShort(y))
                Case ModificationMode.DeplacementAnnotation
                    If onMark IsNot Nothing Then
                        ' The annotation is placed at the cursor less the offset in
                        ' mPositionTemporaire, so the point grabbed stays under the cursor.
                        onMark.mPositionRelative = New Point(x - onMark.mPositionTemporaire.X, y - onMark.mPositionTemporaire.Y)
                        P.Invalidate()
                    End If
                Case ModificationMode.DeplacementFlecheNord
                    ' The north arrow is always moved whole, never resized.
                    DeplacementIDockableEnCours(mCarte.mFlecheNord, ModeDeplacementObjet.Milieu, x, y)
                Case ModificationMode.ModifieTitre, ModificationMode.SelectionTitre
                    If onTitre IsNot Nothing Then DeplacementCoinTitreEnCours(x, y)
                Case ModificationMode.ModifieEchelle, ModificationMode.SelectionEchelle
                    ' The scale bar's grabbed border, stored as ModeDeplacementObjets, is cast to
                    ' ModeDeplacementObjet. This relies on the two enumerations sharing numeric
                    ' values.
                    DeplacementIDockableEnCours(mCarte.mEchelle, CType(mModeECHELLE, ModeDeplacementObjet), x, y)
                Case ModificationMode.ModifieEncart, ModificationMode.SelectionEncart
                    If mSelEncart IsNot Nothing Then DeplacementCoinEncartEnCours(x, y)
                Case ModificationMode.ModifieGraphGPS, ModificationMode.SelectionGRAPHGPS
                    If onGraphGPS IsNot Nothing Then DeplacementCoinGraphGPSEnCours(x, y)
                Case ModificationMode.ModifieInfosGPS, ModificationMode.SelectionInfosGPS
                    If onInfosGPS IsNot Nothing Then DeplacementCoinInfosGPSEnCours(x, y)
                Case ModificationMode.ModifieCadreDessin
                    DeplacementCoinCadreDessinEnCours(x, y)
                Case ModificationMode.TailleFenetre
                    ' The window is never made smaller than 50 by 50 pixels while its corner is
                    ' dragged.
                    DefinitionTailleFenetreEnCours(Math.Max(x, 50), Math.Max(y, 50))
            End Select
        End Sub

        Private Sub DeplacementIDockableEnCours(ByVal ID As IDockable, ByVal Mode As ModeDeplacementObjet, ByVal x As Integer, ByVal y As Integer)
            If ID Is Nothing Then Exit Sub
            ' The new bounds come from the grabbed border and the cursor. They are written back
            ' only when they differ, but the panel is repainted on every move.
            Dim R As Rectangle = GetRectangleIDockableEnCours(ID, Mode, x, y)
            If R <> ID.Bounds Then ID.Bounds = R
            P.Invalidate()
        End Sub

        ''' <summary>
        ''' Resizes or moves the drawing frame by the handle grabbed; the map is redrawn in it on
        ''' release.
        ''' </summary>
        Private Sub DeplacementCoinCadreDessinEnCours(ByVal x As Integer, ByVal y As Integer)
            Dim R As Rectangle = mCarte.mCadreDessin
            Select Case mModeCADREDESSIN
                ' Each corner or edge handle moves only the sides it touches and keeps the
                ' opposite sides fixed.
                Case ModeDeplacement.CoinBasDroit : R = Rectangle.FromLTRB(R.Left, R.Top, x, y)
                Case ModeDeplacement.CoinBasGauche : R = Rectangle.FromLTRB(x, R.Top, R.Right, y)
                Case ModeDeplacement.CoinHautDroit : R = Rectangle.FromLTRB(R.Left, y, x, R.Bottom)
                Case ModeDeplacement.CoinHautGauche : R = Rectangle.FromLTRB(x, y, R.Right, R.Bottom)
                Case ModeDeplacement.MilieuBas : R = Rectangle.FromLTRB(R.Left, R.Top, R.Right, y)
                Case ModeDeplacement.MilieuHaut : R = Rectangle.FromLTRB(R.Left, y, R.Right, R.Bottom)
                Case ModeDeplacement.MilieuGauche : R = Rectangle.FromLTRB(x, R.Top, R.Right, R.Bottom)
                Case ModeDeplacement.MilieuDroit : R = Rectangle.FromLTRB(R.Left, R.Top, x, R.Bottom)
                Case ModeDeplacement.Milieu
                    ' The frame is centred on the cursor at its current size. For example, a width
                    ' of 200 and a cursor at x = 300 give R.X = 200.
                    R.X = CInt(x - R.Width / 2)
                    R.Y = CInt(y - R.Height / 2)
                Case Else
                    Exit Sub
            End Select
            ' A frame under 10 pixels in either direction is rejected and the previous frame
            ' stays. This also rejects the inverted rectangle FromLTRB gives when a handle is
            ' dragged past the opposite side.
            If R.Width < 10 Or R.Height < 10 Then Exit Sub
            mCarte.SetCadreDessin(R)
            P.Invalidate()
        End Sub

        ''' <summary>
        ''' End of a hand drag: the map is moved by the distance dragged and redrawn there.
        ''' </summary>
        Private Sub DeplacementMainFin()
            ' The offset is read and cleared before the translation, so the next paint no longer
            ' shifts the drawn items by the drag.
            Dim Delta As Point = mTranslateItems
            mTranslateItems = Point.Empty
            ' A press and release without movement only repaints; the map and its tiles are left
            ' as they are.
            If Delta.X = 0 And Delta.Y = 0 Then
                P.Invalidate()
                Exit Sub
            End If
            mCarte.Translate(Delta.X, Delta.Y)
            ' Tiles are fetched again for the new position only when a web raster layer is active,
            ' and the final bitmap is then rebuilt from them.
            If mCarte.mOpenRaster IsNot Nothing AndAlso mCarte.mOpenRaster.IsActive Then
                mCarte.mOpenRaster.Redraw()
                mCarte.RedrawBMPFinal()
            End If
            P.Invalidate()
            onMainMoved()
        End Sub

        ''' <summary>
        ''' End of the resize of the window by its corner: the map is laid out again at the new
        ''' size and the handles mode goes on.
        ''' </summary>
        Private Sub DefinitionTailleFenetreFin(ByVal x As Integer, ByVal y As Integer)
            ' The final size uses the same 50-pixel floor as the drag. The map is then sized and
            ' redrawn at the control's width and height, not at the cursor coordinates.
            DefinitionTailleFenetreEnCours(Math.Max(x, 50), Math.Max(y, 50))
            mCarte.SetSize(Me.Width, Me.Height)
            mCarte.ReDraw(Me.Width, Me.Height)
            mMode = ModificationMode.DeplacementPucesCarte
            P.Cursor = Cursors.Default
            P.Invalidate()
        End Sub

#End Region

#Region "Modes"

        ''' <summary>
        ''' The hand mode: a drag moves the map.
        ''' </summary>
        Public Sub PassageModeMain()
            mMode = ModificationMode.Main
            ' Any offset left from an earlier drag is cleared so the first paint in hand mode is
            ' not shifted.
            mTranslateItems = Point.Empty
            P.Cursor = CURHand
        End Sub

        ''' <summary>
        ''' The handles mode: the drawing frame shows its handles and the window its resize
        ''' corner.
        ''' </summary>
        Public Sub PassageModeDeplacementPucesCarte()
            mMode = ModificationMode.DeplacementPucesCarte
            P.Cursor = Cursors.Default
            P.Invalidate()
        End Sub

        ''' <summary>
        ''' Fits the map to a page of size S: the window and the drawing frame take that size and
        ''' the map is scaled and centred in the frame. Redessine redraws it at once.
        ''' </summary>
        Public Sub AjusterPage(ByVal S As Size, ByVal Redessine As Boolean)
            If mCarte Is Nothing Then Exit Sub
            ' A page with a zero or negative side is ignored, leaving the window and the map
            ' unchanged.
            If S.Width <= 0 Or S.Height <= 0 Then Exit Sub
            Me.Width = S.Width
            Me.Height = S.Height
            mCarte.SetSize(S.Width, S.Height)
            mCarte.SetCadreDessin(New Rectangle(0, 0, S.Width, S.Height))
            mCarte.AjusteCarteTailleCadre()
            ' After the map is fitted to the frame, the zoom factor is reset so the fitted view
            ' counts as 100 %.
            mCarte.ZoomFactor = 1
            If Redessine Then
                mCarte.ReDraw(S.Width, S.Height)
                P.Invalidate()
            End If
        End Sub

#End Region

#Region "Annotations"

        ''' <summary>
        ''' Context menu of an annotation (ContexteMenuAnnotationGPS): edit it, edit its group,
        ''' remove the group, then act on the owning trace (index 3 is the separator).
        ''' </summary>
        Private Sub MenuANNOTATION_Click(ByVal sender As Object, ByVal e As EventArgs)
            If onMark Is Nothing Then Exit Sub
            Dim Item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
            ' The action is chosen by the item's position in its menu, so the menu must be built
            ' in this exact order: three annotation items, a separator at 3, then five trace items
            ' at 4 to 8.
            Dim Ind As Integer = Item.GetCurrentParent.Items.IndexOf(Item)
            Select Case Ind
                Case 0
                    Dim DFO As New Formes.Dessin.Traces.MarkProprietes(onMark.oParent.oP, onMark)
                    If DFO.ShowDialog() = DialogResult.OK Then
                        ' The edited mark is given its group before it is cloned into slot mIndex.
                        ' The group then redraws its marks before the final bitmap is rebuilt.
                        DFO.mMark.oParent = onMark.oParent
                        onMark.oParent.Item(onMark.mIndex) = DFO.mMark.Clone()
                        onMark.oParent.RedrawMarks()
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If
                Case 1
                    Dim DFO As New Formes.Dessin.Traces.MarkTraceGPS(onMark.oParent.oP, onMark.oParent)
                    If DFO.ShowDialog() = DialogResult.OK Then
                        Dim oTrace As MyTraceGPS = onMark.oParent.oP
                        With oTrace.mListeMarks
                            ' The group at index mCalque of the trace is replaced by a clone of
                            ' the dialog's group. The clone's owner is set back to the trace
                            ' before it redraws, so it draws in the right place.
                            .Item(onMark.oParent.mCalque) = DFO.mMarks.Clone
                            .Item(onMark.oParent.mCalque).oP = oTrace
                            .Item(onMark.oParent.mCalque).RedrawMarks()
                        End With
                        mCarte.RedrawBMPFinal()
                        P.Invalidate()
                    End If
                Case 2
                    ' The whole group of the annotation is removed from its trace. onMark still
                    ' refers to the removed mark afterwards.
                    onMark.oParent.oP.mListeMarks.Remove(onMark.oParent)
                    mCarte.RedrawBMPFinal()
                    P.Invalidate()
                Case 4
                    ProprietesTrace(onMark.oParent.oP)
                Case 5
                    ZoomTrace(onMark.oParent.oP)
                Case 6
                    SelectedTrace = onMark.oParent.oP
                Case 7
                    ProfilTrace(onMark.oParent.oP)
                Case 8
                    SupprimerTrace(onMark.oParent.oP)
            End Select
        End Sub

#End Region

#Region "OpenStreetMap"

        ''' <summary>
        ''' Opens the web tiles T at zoom level z (1 to 19) centred on longitude Lon and latitude
        ''' Lat in degrees. An empty map is given the WGS84 longitude and latitude projection and
        ''' the extent the window shows at that level, 256 pixels a tile; a map already placed is
        ''' zoomed to that level and centred on the point.
        ''' </summary>
        Public Sub OuvreOpenStreetMap(ByVal z As Integer, ByVal Lon As Double, ByVal Lat As Double, ByVal T As Rasters.MyOpenStreetMap.TileTypeEnum, ByVal Redessine As Boolean)
            ' The zoom level is clamped to 1..19; for example, 25 becomes 19 and 0 becomes 1.
            z = Math.Max(1, Math.Min(z, 19))
            ' A floor of one pixel keeps the extent computation meaningful when the panel has no
            ' size yet.
            Dim W As Integer = Math.Max(1, P.Width)
            Dim H As Integer = Math.Max(1, P.Height)
            If mCarte Is Nothing Then ReinitialisationCarte(False)
            ' Emptiness is judged by OrigineBounds before any projection is assigned, so a map
            ' with a projection but no extent is still placed from scratch.
            Dim CarteVide As Boolean = mCarte.OrigineBounds Is Nothing
            ' A projection already set is kept; the extent below is then expressed in it through
            ' VersProjectionCarte.
            If mCarte.Projection Is Nothing Then
                Dim Pr As IProjection = CType(Projections.ProjByID(1000).Clone, IProjection)
                Pr.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                mCarte.Projection = Pr
            End If
            If CarteVide Then
                ' At level z the world is n = 2^z tiles on each side. For example, z = 3 gives 8
                ' tiles.
                Dim n As Double = 2 ^ z
                ' Clamping the latitude to ±85.05° keeps the tangent and secant finite in the tile
                ' formula.
                Dim LatR As Double = Math.Max(-85.05, Math.Min(85.05, Lat)) * Math.PI / 180.0
                ' Fractional tile coordinates of the centre. For example, Lon = 0 and Lat = 0 give
                ' tx = ty = n / 2, the middle of the tile grid.
                Dim tx As Double = (Lon + 180.0) / 360.0 * n
                Dim ty As Double = (1.0 - Math.Log(Math.Tan(LatR) + 1.0 / Math.Cos(LatR)) / Math.PI) / 2.0 * n
                ' W / 512 is half the window width in tiles at 256 pixels a tile. For example, W =
                ' 800 gives 1.5625 tiles, which is 400 pixels either side of the centre; the same
                ' holds vertically with H.
                Dim HG As MyTriPoint = VersProjectionCarte(TuileVersLongLat(tx - W / 512.0, ty - H / 512.0, n))
                Dim BD As MyTriPoint = VersProjectionCarte(TuileVersLongLat(tx + W / 512.0, ty + H / 512.0, n))
                ' Min and Abs are used because tile y grows southwards while latitude grows
                ' northwards, so the two corners may come back in either order.
                mCarte.OrigineBounds = New MyRectangleF(Math.Min(HG.X, BD.X), Math.Min(HG.Y, BD.Y), Math.Abs(BD.X - HG.X), Math.Abs(BD.Y - HG.Y))
                ' The map's Bounds are in window pixels, while OrigineBounds holds the matching
                ' extent in map units.
                mCarte.Bounds = New MyRectangleF(0, 0, W, H)
                mCarte.SetCadreDessin(New Rectangle(0, 0, W, H))
                mCarte.SetSize(W, H)
                mCarte.ZoomFactor = 1
                OuvreOpenStreetMap(T, Redessine, False)
            Else
                OuvreOpenStreetMap(T, False, False)
                ' The zoom ratio for level z is taken from the first active tile layer. A missing
                ' layer or a zero, negative, NaN or infinite result falls back to 1.
                Dim Raster As Rasters.MyOpenStreetMap = mCarte.mOpenRaster.GetFirstActiveRaster
                Dim Rapport As Double = 1
                If Raster IsNot Nothing Then Rapport = Raster.GetRapportZoom(New Rectangle(0, 0, W, H), z)
                If Rapport <= 0 OrElse Double.IsNaN(Rapport) OrElse Double.IsInfinity(Rapport) Then Rapport = 1
                Dim Zm As New Couches.Zoom.MyZoom(Me, Couches.Zoom.MyZoom.ModeEnum.Zoom)
                ' The zoom is passed as a percentage of the current factor. For example, a factor
                ' of 2 and a ratio of 1.5 give 300.
                Zm.ZoomToReel(Lon, Lat, mCarte.ZoomFactor * Rapport * 100.0, True, Redessine)
                Zm.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Inverse of the tile formula above. For example, ty = n / 2 gives Sinh(0) = 0 and a
        ''' latitude of 0, and tx = 0 gives longitude -180. The result is rounded to Single
        ''' precision.
        ''' </summary>
        Private Shared Function TuileVersLongLat(ByVal tx As Double, ByVal ty As Double, ByVal n As Double) As PointF
            Dim Lon As Double = tx / n * 360.0 - 180.0
            Dim Lat As Double = Math.Atan(Math.Sinh(Math.PI * (1.0 - 2.0 * ty / n))) * 180.0 / Math.PI
            Return New PointF(CSng(Lon), CSng(Lat))
        End Function

        Private Function VersProjectionCarte(ByVal LongLat As PointF) As MyTriPoint
            Dim Pt As New MyTriPoint(LongLat.X, LongLat.Y)
            ' A fresh source projection in longitudes and latitudes is built on every call and
            ' transformed into the map's own projection.
            Dim Source As IProjection = CType(Projections.ProjByID(1000).Clone, IProjection)
            Source.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            Dim Tr As New MyProjectionTransform
            Tr.ProjectionSource = Source
            Tr.ProjectionDestination = mCarte.Projection
            Try
                Return Tr.Transform(Pt)
            Catch ex As Exception
                Return Pt
            End Try
        End Function

#End Region

    End Class

End Namespace
