' Lets the user draw or edit the outline of one zone of an identified shape on the map held by a
' CartesControl, then store it in that shape. While active, the window replaces mCC's mouse,
' paint, key and zoom handlers with its own through SetHandlers and RemoveHandlers, and Mode
' decides what each click does: add, insert, delete or move points, or select points with a
' rectangle and then move or delete them. The outline lives in mSelPoints in real map coordinates
' and is converted to screen positions with GetPTPBoxFromReelCoordonnees for hit tests and
' drawing; new positions snap to existing vertices. Finalisation closes the ring, writes it into
' the active zone, rebuilds the spatial index and redraws. Changing the zone or the identifier
' saves or reloads through change handlers guarded by IsLock.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Geofunctions
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur.Geofuncs
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches
Imports Selrazo.Config


Namespace Formes.Dessin.Cartes
Public Class DessinZonesIdentifiant
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mCC As CartesControl
    Private mPolys As MyCartes
    Friend mPoly As MyCarte
    ''' <summary>
    ''' The outline being edited, in real map coordinates and in vertex order; index 0 is drawn as
    ''' the start and the last index as the end, and Finalisation closes the ring by repeating the
    ''' first point.
    ''' </summary>
    Private mSelPoints As MyTriPointArray = New MyTriPointArray
    ''' <summary>
    ''' Holds positions in mSelPoints rather than points, so it refers to mSelPoints as it stood
    ''' when the selection rectangle was drawn.
    ''' </summary>
    Private mSelectedIndex As ArrayList = New ArrayList
    ''' <summary>
    ''' Snap target under the cursor, recomputed on each mouse move and drawn as the large yellow
    ''' marker; Nothing when no point is under the cursor.
    ''' </summary>
    Private mSelPoint As MyTriPoint
    ''' <summary>
    ''' Screen-pixel offset of the current selection drag from its start; painting uses it to
    ''' preview the move and DefinitionDeplacementFin applies it.
    ''' </summary>
    Private mTranslate As Point
    ''' <summary>
    ''' IndexPointBefore and IndexPointAfter hold the two outline points around an insertion, with
    ''' the new point going in at IndexPointAfter; IndexPointBefore also holds the point being moved
    ''' in Deplacer2, and -1 marks a refused pick.
    ''' </summary>
    Private IndexPointBefore As Integer
    Private IndexPointAfter As Integer
    ''' <summary>
    ''' Every map point, filled by the C_CHARGER button and refreshed on zoom; it is drawn only
    ''' while IsAllPoints is True.
    ''' </summary>
    Private mAllPoints As MyTriPointArray = New MyTriPointArray
    ''' <summary>
    ''' Shapes returned by the last quad-tree query in GetPolysPoint; DrawPolyPoints draws their
    ''' vertices, so the vertices shown follow the cursor.
    ''' </summary>
    Private mPolysPoints As List(Of IQuadObject)
    Private IsAllPoints As Boolean = False
    ''' <summary>
    ''' True when the window edits a shape passed to the constructor; the identifier controls are
    ''' then hidden and the list is not filled.
    ''' </summary>
    Private IsModif As Boolean = False
    Private IsNewCarte As Boolean = False
    ''' <summary>
    ''' Number of the zone of mPoly being edited; the parameterless Finalisation writes mSelPoints
    ''' into this zone.
    ''' </summary>
    Private ActiveZone As Integer = 0
    Dim IsHandled As Boolean = False
    ''' <summary>
    ''' Re-entrancy guard: while True, the change handlers of ListeID, NumZone, IsExclude and AddID
    ''' return at once, so setting those controls from code triggers no save or reload.
    ''' </summary>
    Dim IsLock As Boolean = False
    ''' <summary>
    ''' Current tool. The window starts in drawing mode, and Aucun makes the mouse handlers ignore
    ''' events.
    ''' </summary>
    Private Mode As ModeEnum = ModeEnum.DessinEnCours
    ''' <summary>
    ''' Steps ending in 1 wait for the user to pick an existing outline point; steps ending in 2
    ''' wait for the position to apply.
    ''' </summary>
    Private Enum ModeEnum
        Aucun
        DessinEnCours
        SupprimePoint
        InsererPointBefore1
        InsererPointBefore2
        InsererPointAfter1
        InsererPointAfter2
        Deplacer1
        Deplacer2
        RectangleSelection
        SelectedPoints
        DeplacerSelection
    End Enum

    ''' <summary>
    ''' Opens the window to draw a new shape. When CC is Nothing, mPolys stays unset and the window
    ''' gets no owner. The listed toolbar buttons all share one click handler that dispatches on the
    ''' button's Tag.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl)
        InitializeComponent()
        mCC = CC
        If CC IsNot Nothing Then
            mPolys = mCC.mCarte
            Me.TopMost = True
            Me.Owner = Appliform
        End If
        AddHandler HoverGradientButton6.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton5.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton4.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton3.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton2.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton1.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton7.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton117.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton118.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton119.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton8.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton12.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton17.Click, AddressOf HoverGradientButton4_Click
    End Sub

    ''' <summary>
    ''' Opens the window to edit the shape found in mCC.mCarte under C. IsModif is set, and
    ''' ChargePoly loads the shape's first zone before the form loads.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal C As String)
        InitializeComponent()
        mCC = CC
        If mCC IsNot Nothing AndAlso mCC.mCarte IsNot Nothing Then
            IsModif = True
            mPolys = mCC.mCarte
            mPoly = mCC.mCarte(C)
            ChargePoly()
        End If
        Me.TopMost = True
        Me.Owner = Appliform
        AddHandler HoverGradientButton6.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton5.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton4.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton3.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton2.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton1.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton7.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton117.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton118.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton119.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton8.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton12.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton17.Click, AddressOf HoverGradientButton4_Click
    End Sub

    ''' <summary>
    ''' Hides the identifier controls when editing, fills the identifier list, and then takes over
    ''' the map's events in drawing mode.
    ''' </summary>
    Private Sub DessinPolygonesIdentifiant_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsModif Then
            Me.AddID.Visible = False
            Me.ListeID.Visible = False
            Me.Label3.Visible = False
        End If
        ReInitLID()
        Mode = ModeEnum.DessinEnCours
        Me.SetHandlers()
        Me.AfficheMode()
    End Sub

    ''' <summary>
    ''' Refills ListeID with the Identifiant of each shape in mPolys, in collection order. In edit
    ''' mode the list is hidden and left untouched. BeginUpdate and EndUpdate keep the control from
    ''' repainting for each item.
    ''' </summary>
    Friend Sub ReInitLID()
        If Not IsModif Then
            ListeID.Items.Clear()
            ListeID.BeginUpdate()
            For i As Integer = 0 To mPolys.Count - 1
                ListeID.Items.Add(mPolys(i).Identifiant)
            Next
            ListeID.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Gives the map its events back, calls ClosePTS on mPolys (ChargePoly calls OpenPTS on mPoly),
    ''' and clears the map control's own selection so nothing from this tool stays drawn.
    ''' </summary>
    Private Sub DessinPolygones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If IsHandled Then RemoveHandlers()
        mPolys.ClosePTS()
        Mode = ModeEnum.Aucun
        mCC.mSelPoints.Clear()
        mCC.ClearSelected(True)
    End Sub

    ''' <summary>
    ''' Detaches the map's own handlers before attaching this window's. IsHandled stops a second
    ''' attachment, which would run each handler twice per event.
    ''' </summary>
    Private Sub SetHandlers()
        If Not IsHandled Then
            mCC.RemoveHandlers()
            AddHandler mCC.P.MouseDown, AddressOf Me.P_MouseDown
            AddHandler mCC.P.MouseMove, AddressOf Me.P_MouseMove
            AddHandler mCC.P.MouseUp, AddressOf Me.P_MouseUp
            AddHandler mCC.P.Paint, AddressOf Me.P_Paint
            AddHandler mCC.KeyUp, AddressOf Me.P_KeyUp
            AddHandler mCC.ZoomChanged, AddressOf Me.ZoomChanged
            IsHandled = True
        End If
    End Sub

    ''' <summary>
    ''' Reverses SetHandlers: detaches this window's handlers, then lets mCC reattach its own.
    ''' </summary>
    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.P.MouseDown, AddressOf Me.P_MouseDown
            RemoveHandler mCC.P.MouseMove, AddressOf Me.P_MouseMove
            RemoveHandler mCC.P.MouseUp, AddressOf Me.P_MouseUp
            RemoveHandler mCC.P.Paint, AddressOf Me.P_Paint
            RemoveHandler mCC.KeyUp, AddressOf Me.P_KeyUp
            RemoveHandler mCC.ZoomChanged, AddressOf Me.ZoomChanged
            mCC.SetHandlers()
            IsHandled = False
        End If
    End Sub

    ''' <summary>
    ''' Applies the drag offset to each selected point by converting it to screen, adding mTranslate
    ''' and converting back. Example: a point drawn at (200, 100) after a drag from (10, 10) to (25,
    ''' 5) gets mTranslate (15, -5), so it lands at screen (215, 95) before conversion to real
    ''' coordinates. The selection is kept, so the same points can be moved again.
    ''' </summary>
    Public Sub DefinitionDeplacementFin(ByVal x As Integer, ByVal y As Integer)
        For i As Integer = mSelPoints.Count - 1 To 0 Step -1
            If mSelectedIndex.Contains(i) Then
                Dim pt As PointF
                Dim temp As MyTriPoint = mSelPoints(i)
                pt = mCC.mCarte.GetPTPBoxFromReelCoordonnees(temp)
                pt = New PointF(pt.X + mTranslate.X, pt.Y + mTranslate.Y)
                temp = mCC.mCarte.GetReelCoordonneesFromPTPBox(pt)
                mSelPoints(i) = temp
            End If
        Next
        mCC.P.Invalidate()
        Mode = ModeEnum.SelectedPoints
    End Sub

    ''' <summary>
    ''' The drag starts at (x, y): the offset mTranslate is measured from there.
    ''' </summary>
    Public Sub DefinitionDeplacementDebut(ByVal x As Integer, ByVal y As Integer)
        mCC.mPoint = New Point(x, y)
        mTranslate = Point.Empty
    End Sub

    ''' <summary>
    ''' Called on each move while the left button is held. It only records the offset; the points
    ''' themselves change on mouse up.
    ''' </summary>
    Public Sub DefinitionDeplacementEnCours(ByVal x As Integer, ByVal y As Integer)
        mTranslate = New Point(x - mCC.mPoint.X, y - mCC.mPoint.Y)
    End Sub

    ''' <summary>
    ''' The rectangle is anchored at (x, y); the map control draws mTempRectSelection.
    ''' </summary>
    Public Sub DefinitionSelectionRectangleDebut(ByVal x As Integer, ByVal y As Integer)
        mCC.mPoint = New Point(x, y)
        mCC.mTempRectSelection = New RectangleF(x, y, 0, 0)
    End Sub

    ''' <summary>
    ''' The rectangle runs from the anchor to (x, y) in any direction, and the points inside it
    ''' become the selection.
    ''' </summary>
    Public Sub DefinitionSelectionRectangleEnCours(ByVal x As Integer, ByVal y As Integer)
        mCC.mTempRectSelection = RectangleF.FromLTRB(Math.Min(x, mCC.mPoint.X), Math.Min(y, mCC.mPoint.Y), Math.Max(x, mCC.mPoint.X), Math.Max(y, mCC.mPoint.Y))
        SetSelection()
    End Sub

    ''' <summary>
    ''' Rebuilds mSelectedIndex from scratch on each call by testing each outline point's screen
    ''' position against the current rectangle, so shrinking the rectangle also deselects points.
    ''' </summary>
    Private Sub SetSelection()
        Dim Rect As RectangleF = mCC.mTempRectSelection
        mSelectedIndex.Clear()
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim tmpPt As MyTriPoint = mSelPoints(i)
            Dim point As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(tmpPt)
            If Rect.Contains(point) Then
                If Not mSelectedIndex.Contains(i) Then mSelectedIndex.Add(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Walks backwards so that removing index i does not shift the lower indices still to be
    ''' checked. Example: with the selection {1, 3}, index 3 goes first and index 1 still names the
    ''' same point. Going forwards, removing 1 first would make index 3 hold the old point 4, which
    ''' would then be removed instead. Afterwards the tool returns to rectangle selection.
    ''' </summary>
    Private Sub SupprimerSelection()
        For i As Integer = mSelPoints.Count - 1 To 0 Step -1
            If mSelectedIndex.Contains(i) Then
                mSelPoints.RemoveAt(i)
            End If
        Next
        mSelectedIndex.Clear()
        Mode = ModeEnum.RectangleSelection
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Reports whether a selection is active and, as a side effect, shows HBBand2 only in that
    ''' case. It runs on mouse up and on every paint, which keeps the band in step with the
    ''' selection.
    ''' </summary>
    Private Function HasSelection() As Boolean
        If mSelectedIndex.Count > 0 AndAlso (Mode = ModeEnum.RectangleSelection Or Mode = ModeEnum.SelectedPoints Or Mode = ModeEnum.DeplacerSelection) Then
            HBBand2.Visible = True
            Return True
        Else
            HBBand2.Visible = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' Ends a rectangle drag. If nothing was caught, the tool stays in rectangle mode so the user
    ''' can draw again. The temporary rectangle is cleared so the map stops drawing it.
    ''' </summary>
    Public Sub DefinitionSelectionRectangleFin()
        Try
            If mSelectedIndex.Count > 0 Then
                Mode = ModeEnum.SelectedPoints
            Else
                Mode = ModeEnum.RectangleSelection
            End If
            mCC.mTempRectSelection = RectangleF.Empty
            mCC.mPoint = Nothing
            mCC.P.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The left button starts a rectangle or a selection drag; drawing and point edits act on mouse
    ''' up instead. With points selected, the right button asks for confirmation (Carte.165) before
    ''' deleting them.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Mode <> ModeEnum.DessinEnCours Then
                If Mode = ModeEnum.RectangleSelection Then
                    DefinitionSelectionRectangleDebut(e.X, e.Y)
                ElseIf Mode = ModeEnum.DeplacerSelection Then
                    DefinitionDeplacementDebut(e.X, e.Y)
                End If
            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            If Mode = ModeEnum.SelectedPoints AndAlso DÉCLARATIONS.LANGMESSAGES.GetOkCancel("Carte.165") = DialogResult.OK Then SupprimerSelection()
        End If
    End Sub

    ''' <summary>
    ''' Mode state machine for clicks; most point edits happen here, on button release. Each mode
    ''' that places a point snaps it in the same order: a point of the outline itself first, then a
    ''' vertex of a nearby shape from GetPolysPoint, then the raw cursor converted to real
    ''' coordinates.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub
        HasSelection()
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Mode = ModeEnum.DessinEnCours Then
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                    mSelPoints.Add(Pt.Clone)
                Else
                    Dim tmpPt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                    If tmpPt IsNot Nothing Then
                        mSelPoints.Add(tmpPt.Clone)
                    Else
                        Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                        mSelPoints.Add(Pt)
                    End If
                End If
            ElseIf Mode = ModeEnum.SupprimePoint Then
                If IsOnSelPoint(e.X, e.Y) Then RemoveSelPoint(e.X, e.Y)
            ElseIf Mode = ModeEnum.Deplacer1 Then
                ' The picked index is kept in IndexPointBefore, and P_MouseMove then drags that
                ' point live until the next click.
                If IsOnSelPoint(e.X, e.Y) Then
                    IndexPointBefore = GetSelPointIndex(e.X, e.Y)
                    Mode = ModeEnum.Deplacer2
                    mCC.P.Cursor = Cursors.Cross
                End If
            ElseIf Mode = ModeEnum.Deplacer2 Then
                ' Releasing on an outline point returns to Deplacer1 for another move; releasing
                ' anywhere else ends the move and goes back to drawing.
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                    mSelPoints(IndexPointBefore) = Pt.Clone
                    Mode = ModeEnum.Deplacer1
                    mCC.P.Cursor = Cursors.Cross
                Else
                    Dim tmpPt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                    If tmpPt IsNot Nothing Then
                        mSelPoints(IndexPointBefore) = tmpPt.Clone()
                        Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = Cursors.Cross
                    Else
                        Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                        mSelPoints(IndexPointBefore) = Pt
                        Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = Cursors.Cross
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then
                ' Insert places the point at IndexPointAfter, between the two points chosen in
                ' step 1, and drawing resumes.
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                    Insert(Pt.Clone)
                    Mode = ModeEnum.DessinEnCours
                Else
                    Dim tmpPt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                    If tmpPt IsNot Nothing Then
                        Insert(tmpPt.Clone)
                        Mode = ModeEnum.DessinEnCours
                    Else
                        Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                        Insert(Pt)
                        Mode = ModeEnum.DessinEnCours
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointAfter1 Then
                ' Example: with 5 points, clicking point 2 gives IndexPointAfter 3 and
                ' IndexPointBefore 2, so the new point goes between them at index 3. Clicking
                ' point 4, the last one, gives 5, which equals Count, so the pick is refused with
                ' Carte.151 and the mode does not change.
                If IsOnSelPoint(e.X, e.Y) Then
                    IndexPointAfter = GetSelPointIndex(e.X, e.Y) + 1
                    If IndexPointAfter = mSelPoints.Count Then
                        IndexPointAfter = -1
                        DÉCLARATIONS.LANGMESSAGES.GetAvertissement("Carte.151")
                    Else
                        IndexPointBefore = IndexPointAfter - 1
                        Mode = ModeEnum.InsererPointAfter2
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointBefore1 Then
                ' Example: clicking point 3 gives IndexPointBefore 2 and IndexPointAfter 3, so the
                ' new point is inserted at index 3, just before the clicked point. Clicking point
                ' 0 has no predecessor and is refused with Carte.152.
                If IsOnSelPoint(e.X, e.Y) Then
                    IndexPointBefore = GetSelPointIndex(e.X, e.Y) - 1
                    If IndexPointBefore < 0 Then
                        IndexPointBefore = -1
                        DÉCLARATIONS.LANGMESSAGES.GetAvertissement("Carte.152")
                    Else
                        IndexPointAfter = IndexPointBefore + 1
                        Mode = ModeEnum.InsererPointBefore2
                    End If
                End If
            ElseIf Mode = ModeEnum.RectangleSelection Then
                DefinitionSelectionRectangleFin()
            ElseIf Mode = ModeEnum.DeplacerSelection Then
                DefinitionDeplacementFin(e.X, e.Y)
            End If
        End If
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Updates the mode label, the coordinate panel and the hover marker. In drawing and insertion
    ''' modes it exits early once a snap target is found, since nothing below applies to those
    ''' modes. In Deplacer2 the moved point follows the cursor with the same snapping as a click.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        AfficheMode()
        mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
        ' Cleared first so that the marker disappears once the cursor leaves every point.
        mSelPoint = Nothing
        If Mode = ModeEnum.DessinEnCours Or Mode = ModeEnum.InsererPointAfter1 _
        Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 _
        Or Mode = ModeEnum.InsererPointBefore2 Then
            If IsOnSelPoint(e.X, e.Y) Then
                mSelPoint = GetSelPoint(e.X, e.Y)
                mCC.P.Invalidate()
                Exit Sub
            Else
                Dim TMP As MyTriPoint = GetPolysPoint(e.X, e.Y)
                If TMP IsNot Nothing Then
                    mSelPoint = TMP.Clone
                    mCC.P.Invalidate()
                    Exit Sub
                End If
            End If
        ElseIf Mode = ModeEnum.Deplacer2 Then
            If IsOnSelPoint(e.X, e.Y) Then
                Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                mSelPoints(IndexPointBefore) = Pt.Clone
            Else
                Dim tmpPt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                If tmpPt IsNot Nothing Then
                    mSelPoints(IndexPointBefore) = tmpPt.Clone
                Else
                    Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                    mSelPoints(IndexPointBefore) = Pt
                End If
            End If
        End If
        ' While the left button is held, the rectangle or the selection drag follows the cursor.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Mode = ModeEnum.RectangleSelection Then
                DefinitionSelectionRectangleEnCours(e.X, e.Y)
            ElseIf Mode = ModeEnum.DeplacerSelection Then
                DefinitionDeplacementEnCours(e.X, e.Y)
            End If
        End If
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' The Delete key removes the selection only while points are selected, and it skips the
    ''' confirmation that the right click asks for.
    ''' </summary>
    Private Sub P_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Delete AndAlso Mode = ModeEnum.SelectedPoints Then
            SupprimerSelection()
        End If
    End Sub

    ''' <summary>
    ''' Shows the current mode in Label1. Both first insertion steps and Deplacer1 share the same
    ''' "pick a point" text.
    ''' </summary>
    Private Sub AfficheMode()
        Select Case Mode
            Case ModeEnum.Aucun
                Label1.Text = "Aucune action"
            Case ModeEnum.DessinEnCours
                Label1.Text = "Dessin en cours"
            Case ModeEnum.SupprimePoint
                Label1.Text = "Suppression de point"
            Case ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1
                Label1.Text = "Sélectionnez un point"
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                Label1.Text = "Positionnez un point"
            Case ModeEnum.Deplacer1
                Label1.Text = "Sélectionnez un point"
            Case ModeEnum.Deplacer2
                Label1.Text = "Positionnez le point"
            Case ModeEnum.RectangleSelection
                Label1.Text = "Rectangle de sélection"
            Case ModeEnum.SelectedPoints
                Label1.Text = "Sélection de points"
            Case ModeEnum.DeplacerSelection
                Label1.Text = "Déplacement de sélection"
        End Select
    End Sub

    ''' <summary>
    ''' Inserts only inside the list (IndexPointAfter &lt; Count), so this never appends a point;
    ''' step 1 already refuses the last point.
    ''' </summary>
    Private Sub Insert(ByVal Pt As MyTriPoint)
        If IndexPointAfter < mSelPoints.Count Then mSelPoints.Insert(IndexPointAfter, Pt)
    End Sub

    ''' <summary>
    ''' The paint order sets the layering: the map, then reference points (all map points or the
    ''' nearby shapes), then the outline and its markers, then the selection rectangle on top.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        mCC.mCarte.Draw(e.Graphics)
        If IsAllPoints Then DrawAllPoints(e.Graphics) Else DrawPolyPoints(e.Graphics)
        DrawPoints(e.Graphics)
        mCC.DessinRectangleSelectionTemporaire(e.Graphics)
    End Sub

    ''' <summary>
    ''' Draws each map point as a 6-pixel salmon disc; subtracting 3 centres the box on the point's
    ''' screen position.
    ''' </summary>
    Private Sub DrawAllPoints(ByVal g As Graphics)
        Dim PS As New Selrazo.Utilities.Dessin.MyPuce
        PS.Back.Interieur.Col1 = Color.LightSalmon
        PS.Back.Interieur.IsDegrade = True
        PS.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
        PS.Back.Interieur.IsBack = True
        PS.Back.Bord.Color1 = Color.Brown
        PS.Back.Bord.IsBord = True
        If mAllPoints.Count > 0 Then
            For i As Integer = 0 To mAllPoints.Count - 1
                Dim Pt As MyTriPoint = mAllPoints(i)
                Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim R As Rectangle = New Rectangle(P.X - 3, P.Y - 3, 6, 6)
                PS.Back.Interieur.DrawDisque(g, R)
                PS.Back.Bord.DrawDisque(g, R)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws the vertices of the shapes from the last GetPolysPoint query in sky blue, showing what
    ''' a click can snap to. Each entry is read as a MyCarte, and the mOp of each of its zones is
    ''' drawn.
    ''' </summary>
    Private Sub DrawPolyPoints(ByVal g As Graphics)
        If mPolysPoints IsNot Nothing Then
            Dim PS As New Selrazo.Utilities.Dessin.MyPuce
            PS.Back.Interieur.Col1 = Color.SkyBlue
            PS.Back.Interieur.IsDegrade = True
            PS.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
            PS.Back.Interieur.IsBack = True
            PS.Back.Bord.Color1 = Color.Brown
            PS.Back.Bord.IsBord = True
            For i As Integer = 0 To mPolysPoints.Count - 1
                Dim TMP As MyCarte = mPolysPoints(i)
                For j As Integer = 0 To TMP.mPts.Count - 1
                    Dim Pts As MyTriPointArray = TMP.mPts(j).mOp
                    For k As Integer = 0 To Pts.Length - 1
                        Dim Pt As MyTriPoint = Pts(k)
                        Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                        Dim R As Rectangle = New Rectangle(P.X - 3, P.Y - 3, 6, 6)
                        PS.Back.Interieur.DrawDisque(g, R)
                        PS.Back.Bord.DrawDisque(g, R)
                    Next
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws the outline in layers. First come 8-pixel discs, with the first point pale turquoise,
    ''' the last red and the rest blue, each joined by a blue segment to the point before. Then come
    ''' the small red selected markers, the 10-pixel hover marker, and 16-pixel markers for the
    ''' insertion neighbours or the moved point. The outline is drawn open; Finalisation adds the
    ''' closing point.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim PS As New Selrazo.Utilities.Dessin.MyPuce
        PS.Back.Interieur.Col1 = Color.Red
        PS.Back.Interieur.IsDegrade = True
        PS.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
        PS.Back.Interieur.IsBack = True
        PS.Back.Bord.Color1 = Color.Orange
        PS.Back.Bord.IsBord = True
        If mSelPoints.Count > 0 Then
            For i As Integer = 0 To mSelPoints.Count - 1
                Dim Pt As MyTriPoint = mSelPoints(i)
                Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim R As Rectangle = New Rectangle(P.X - 4, P.Y - 4, 8, 8)
                If i = 0 Then
                    PS.Back.Interieur.Col1 = Color.PaleTurquoise
                ElseIf i = mSelPoints.Count - 1 Then
                    PS.Back.Interieur.Col1 = Color.Red
                Else
                    PS.Back.Interieur.Col1 = Color.Blue
                End If
                PS.Back.Interieur.DrawDisque(g, R)
                PS.Back.Bord.DrawDisque(g, R)
                If i > 0 Then
                    Dim PBefore As MyTriPoint = mSelPoints(i - 1)
                    Dim PB As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(PBefore)
                    g.DrawLine(Pens.Blue, PB.X, PB.Y, P.X, P.Y)
                End If
            Next
        End If
        ' During a selection drag the markers are shifted by mTranslate to preview the move; the
        ' points only change on mouse up.
        If HasSelection() Then
            For i As Integer = 0 To mSelectedIndex.Count - 1
                Dim index As Integer = mSelectedIndex(i)
                Dim Pt As MyTriPoint = mSelPoints(index)
                Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim R As Rectangle = New Rectangle(P.X - 2, P.Y - 2, 4, 4)
                If Mode = ModeEnum.DeplacerSelection Then
                    If mTranslate.X <> 0 Or mTranslate.Y <> 0 Then
                        R.Offset(mTranslate)
                    End If
                End If
                PS.Back.Interieur.Col1 = Color.Red
                PS.Back.Interieur.IsDegrade = False
                PS.Back.Interieur.DrawDisque(g, R)
                PS.Back.Bord.DrawDisque(g, R)
                PS.Back.Interieur.IsDegrade = True
                PS.Back.Interieur.Opacite = 100
            Next
        End If
        If mSelPoint IsNot Nothing Then
            Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoint)
            Dim R As Rectangle = New Rectangle(P.X - 5, P.Y - 5, 10, 10)
            PS.Back.Interieur.Col1 = Color.LightGoldenrodYellow
            PS.Back.Interieur.DrawDisque(g, R)
            PS.Back.Bord.DrawDisque(g, R)
        End If
        ' The condition holds only in the second insertion steps. Purple marks the point that will
        ' follow the new one, and green the point that will precede it.
        If (Mode = ModeEnum.InsererPointAfter1 Or Mode = ModeEnum.InsererPointAfter2 _
        Or Mode = ModeEnum.InsererPointBefore1 _
        Or Mode = ModeEnum.InsererPointBefore2) AndAlso (Mode = ModeEnum.InsererPointAfter2 _
        Or Mode = ModeEnum.InsererPointBefore2) Then
            If IndexPointAfter > -1 AndAlso IndexPointAfter < mSelPoints.Count Then
                Dim Pt As MyTriPoint = mSelPoints(IndexPointAfter)
                Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim R As Rectangle = New Rectangle(P.X - 8, P.Y - 8, 16, 16)
                PS.Back.Interieur.Col1 = Color.Purple
                PS.Back.Interieur.DrawDisque(g, R)
                PS.Back.Bord.DrawDisque(g, R)
            End If
            If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                Dim Pt As MyTriPoint = mSelPoints(IndexPointBefore)
                Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim R As Rectangle = New Rectangle(P.X - 8, P.Y - 8, 16, 16)
                PS.Back.Interieur.Col1 = Color.Green
                PS.Back.Interieur.DrawDisque(g, R)
                PS.Back.Bord.DrawDisque(g, R)
            End If
        End If
        ' Green marks the point being moved.
        If Mode = ModeEnum.Deplacer2 Then
            If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                Dim Pt As MyTriPoint = mSelPoints(IndexPointBefore)
                Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim R As Rectangle = New Rectangle(P.X - 8, P.Y - 8, 16, 16)
                PS.Back.Interieur.Col1 = Color.Green
                PS.Back.Interieur.DrawDisque(g, R)
                PS.Back.Bord.DrawDisque(g, R)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fetches mAllPoints again while they are shown, then repaints.
    ''' </summary>
    Private Sub ZoomChanged()
        If IsAllPoints Then mAllPoints = mCC.mCarte.GetAllPoints
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Loads the first zone of mPoly. Its mZone becomes ActiveZone, and NumZone is set under IsLock
    ''' so that NumZone_ValueChanged does not save over it. A shape with no zones loads nothing.
    ''' </summary>
    Private Sub ChargePoly()
        If mPoly Is Nothing Then Exit Sub
        mPoly.OpenPTS()
        If mPoly.mPts.Count > 0 Then
            ActiveZone = mPoly.mPts(0).mZone
            IsLock = True
            NumZone.Value = ActiveZone
            IsLock = False
            mSelPoints.Clear()
            mSelPoints = mPoly.mPts(0).mOp.Clone()
            mCC.P.Invalidate()
            AddID.Text = mPoly.Identifiant
        End If
    End Sub

    ''' <summary>
    ''' Loads the ActiveZone outline of the shape named in AddID. When that shape or zone does not
    ''' exist, the outline stays empty, ready for a new zone to be drawn.
    ''' </summary>
    Private Sub ReChargePoly()
        mSelPoints.Clear()
        mSelPoints = New MyTriPointArray
        mPoly = mPolys(AddID.Text)
        If mPoly IsNot Nothing AndAlso mPoly.mPts.ZoneExiste(ActiveZone.ToString) Then
            mSelPoints = mPoly.mPts(ActiveZone.ToString).mOp.Clone()
            mCC.P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests a 2×2 pixel box around the cursor against other shapes' vertices. The box is
    ''' converted to real bounds, the quad-tree gives candidate shapes, and the first vertex inside
    ''' the bounds is returned. Example: cursor (100, 50) gives the box from (99, 49) to (101, 51).
    ''' Returns Nothing when there is no index or no vertex in the box; the candidate list is kept
    ''' in mPolysPoints for DrawPolyPoints.
    ''' </summary>
    Private Function GetPolysPoint(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        Dim Rect As RectangleF = New RectangleF(x - 1, y - 1, 2, 2)
        Dim R As MyRectangleF = mCC.mCarte.GetReelBoundsFromPTPBox(Rect)
        If mPolys.TreeQuadIndex IsNot Nothing Then
            mPolysPoints = mPolys.TreeQuadIndex.Query(R)
            For i As Integer = 0 To mPolysPoints.Count - 1
                Dim TMP As MyCarte = mPolysPoints(i)
                For j As Integer = 0 To TMP.mPts.Count - 1
                    Dim Pts As MyTriPointArray = TMP.mPts(j).mOp
                    For k As Integer = 0 To Pts.Length - 1
                        If R.Contains(Pts(k)) Then Return Pts(k)
                    Next
                Next
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' The hit box for outline points is 4 pixels centred on the point, and Rectangle.Contains
    ''' includes its left and top edges but not its right and bottom. Example: a point at (100, 50)
    ''' gives X 98 to 101 and Y 48 to 51, so (101, 51) hits and (102, 50) does not. GetSelPoint and
    ''' GetSelPointIndex use the same box, so they agree with this test.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal x As Integer, ByVal y As Integer) As Boolean
        For j As Integer = 0 To mSelPoints.Count - 1
            Dim Pt As MyTriPoint = mSelPoints(j)
            Dim P As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
            Dim R As Rectangle = New Rectangle(P.X - 2, P.Y - 2, 4, 4)
            If R.Contains(x, y) Then Return True
        Next
    End Function

    ''' <summary>
    ''' Returns the lowest-index outline point whose hit box contains the cursor, so that point wins
    ''' when points overlap.
    ''' </summary>
    Private Function GetSelPoint(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        For j As Integer = 0 To mSelPoints.Count - 1
            Dim P1 As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(j))
            Dim R1 As Rectangle = New Rectangle(P1.X - 2, P1.Y - 2, 4, 4)
            If R1.Contains(x, y) Then
                Return mSelPoints(j)
            End If
        Next
    End Function

    ''' <summary>
    ''' Runs the same scan as GetSelPoint but returns the index. Each caller here calls it only
    ''' after IsOnSelPoint has succeeded.
    ''' </summary>
    Private Function GetSelPointIndex(ByVal x As Integer, ByVal y As Integer) As Integer
        For j As Integer = 0 To mSelPoints.Count - 1
            Dim P1 As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(j))
            Dim R1 As Rectangle = New Rectangle(P1.X - 2, P1.Y - 2, 4, 4)
            If R1.Contains(x, y) Then
                Return j
            End If
        Next
    End Function

    ''' <summary>
    ''' Scans from the end and removes only the first hit, so among overlapping points the highest
    ''' index is removed, the opposite of GetSelPoint.
    ''' </summary>
    Private Function RemoveSelPoint(ByVal x As Integer, ByVal y As Integer) As PointF
        For j As Integer = mSelPoints.Count - 1 To 0 Step -1
            Dim P1 As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(j))
            Dim R1 As Rectangle = New Rectangle(P1.X - 2, P1.Y - 2, 4, 4)
            If R1.Contains(x, y) Then
                mSelPoints.RemoveAt(j)
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Rebuilds the map image after a change, running ReDrawIA before RedrawBMPFinal, with a
    ''' progress bar sized for two steps, then repaints.
    ''' </summary>
    Private Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        mPolys.ReDrawIA() 'Applique tout avant d'enregistrer
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Every toolbar button comes here; its designer Tag names the action.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' NewMode starts as the current mode, so buttons that do not change it (loading points,
        ' deleting, finalising) leave the handlers and cursor alone.
        Dim NewMode As ModeEnum = Mode
        Select Case CType(sender, Control).Tag.ToString
            Case "C_CHARGER"
                IsAllPoints = True
                mAllPoints = mCC.mCarte.GetAllPoints()
            Case "C_DECHARGER"
                mAllPoints.Clear()
                IsAllPoints = False
            Case "C_NORMAL"
                NewMode = ModeEnum.Aucun
            Case "C_DESSIN"
                NewMode = ModeEnum.DessinEnCours
            Case "C_INSERTAV", "C_INSERTAP"
                ' Inserting needs a segment, so at least 2 points.
                If mSelPoints.Count > 1 Then
                    NewMode = If(CType(sender, Control).Tag.ToString = "C_INSERTAV", ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1)
                Else
                    DÉCLARATIONS.LANGMESSAGES.GetAvertissement("Carte.153")
                End If
            Case "C_DEPLACER"
                If mSelPoints.Count > 0 Then
                    NewMode = ModeEnum.Deplacer1
                Else
                    DÉCLARATIONS.LANGMESSAGES.GetAvertissement("Carte.154")
                End If
            Case "C_SUPPRPT"
                NewMode = ModeEnum.SupprimePoint
            Case "C_RECT"
                mSelectedIndex.Clear()
                NewMode = ModeEnum.RectangleSelection
            Case "C_DEPLACERSEL"
                ' Moving needs an existing selection; without one the click does nothing.
                If mSelectedIndex.Count > 0 Then NewMode = ModeEnum.DeplacerSelection
            Case "C_SUPPRSEL"
                SupprimerSelection()
            Case "C_SUPPRZONE"
                ' Removes the active zone; a shape left with no zone leaves the map.
                If mPoly IsNot Nothing AndAlso mPoly.mPts.ZoneExiste(ActiveZone.ToString) Then
                    mPoly.mPts.Remove(ActiveZone.ToString)
                    If mPoly.mPts.Count = 0 Then
                        mPolys.Remove(mPoly.Identifiant, True)
                        mPoly = Nothing
                    Else
                        mPoly.Bounds = mPoly.mPts.GetBounds()
                    End If
                    mSelPoints.Clear()
                    mPolys.ReBuildSpatialIndex()
                    ReInitLID()
                    Redraw()
                End If
            Case "C_FINALISER"
                Finalisation()
        End Select
        If NewMode <> Mode Then
            Mode = NewMode
            ' Normal mode gives the map its own mouse handling back.
            If Mode = ModeEnum.Aucun Then
                mCC.P.Cursor = Cursors.Default
                RemoveHandlers()
            Else
                mCC.P.Cursor = Cursors.Cross
                SetHandlers()
            End If
        End If
        AfficheMode()
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' The OK button stores the outline through Appliquer; when that fails (missing identifier, or
    ''' too few points for a new shape), the window stays open. After storing, a shape left with no
    ''' zone is removed, the user may save the whole map to its MSH source file (Carte.155), and the
    ''' window closes.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Appliquer() Then
            If mPoly IsNot Nothing AndAlso mPoly.mPts.Count = 0 Then
                mPolys.Remove(mPoly.Identifiant, True)
                Redraw()
            End If
            If DÉCLARATIONS.LANGMESSAGES.GetOkCancel("Carte.155") = DialogResult.OK Then
                mPolys.SauverMSH(mPolys.FichierSourceMSH)
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' The Cancel button, in creation mode only, offers (Carte.156) to remove the shape held in
    ''' mPoly from the map; edit mode removes nothing. The window closes in every case.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not IsModif AndAlso mPoly IsNot Nothing AndAlso DÉCLARATIONS.LANGMESSAGES.GetOkCancel("Carte.156", "POLY", mPoly.Identifiant) = DialogResult.OK Then
            mPolys.Remove(mPoly.Identifiant, True)
            Redraw()
        End If
        Me.Close()
    End Sub

    Private Function Appliquer() As Boolean
        Return Finalisation()
    End Function

    ''' <summary>
    ''' Picking an identifier loads that shape's first zone for editing; picking an unknown one
    ''' clears the outline and rebuilds the list.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If IsLock Then Exit Sub
        Dim P As MyCarte = mPolys(ListeID.Text)
        AddID.Text = ListeID.Text
        If P IsNot Nothing Then
            mPoly = P
            mSelPoints = mPoly.mPts(0).mOp.Clone()
            NumZone.Value = mPoly.mPts(0).mZone
            ActiveZone = mPoly.mPts(0).mZone
        Else
            mPoly = Nothing
            mSelPoints.Clear()
            ReInitLID()
        End If
        mCC.P.Invalidate()
    End Sub

    Private Function Finalisation() As Boolean
        Return Finalisation(ActiveZone)
    End Function

    ''' <summary>
    ''' Requires an identifier unless editing (Carte.166). A missing shape is created and added only
    ''' when the outline has at least 3 points, with Carte.167 shown otherwise. With 3 or more
    ''' points, the outline is closed and copied into zone NumeroZone, the shape's centre, its
    ''' bounds and the spatial index are updated, and the outline is cleared for the next one. With
    ''' 2 points or fewer on an existing shape, nothing is stored and True is still returned.
    ''' </summary>
    Private Function Finalisation(ByVal NumeroZone As Integer) As Boolean
        If AddID.Text = "" And Not IsModif Then
            DÉCLARATIONS.LANGMESSAGES.GetAvertissement("Carte.166")
            Return False
        End If
        mPoly = mPolys(AddID.Text)
        If mPoly Is Nothing Then
            If mSelPoints.Count > 2 Then
                mPoly = New MyCarte()
                mPoly.Identifiant = AddID.Text
                mPoly.Parent = mPolys
                mPolys.AddIfNotExist(mPoly)
            Else
                DÉCLARATIONS.LANGMESSAGES.GetAvertissement("Carte.167")
                Return False
            End If
        End If
        If mSelPoints.Count > 2 Then
            ' Example: A, B, C becomes A, B, C, A; an outline already ending on a point equal to A
            ' under EqualsRound at 3 is left as it is.
            If Not mSelPoints(0).EqualsRound(mSelPoints(mSelPoints.Count - 1), 3) Then mSelPoints.Add(mSelPoints(0).Clone) 'ajoute le point Final si nécessaire
            mPoly.mPts(NumeroZone.ToString).mOp = mSelPoints.Clone
            mPoly.mPts(NumeroZone.ToString).CalculCentre()
            mPoly.Bounds = mPoly.mPts.GetBounds()
            mPolys.ReBuildSpatialIndex()
            ' Keeps the lock held while ListeID is refilled and set, then restores the caller's
            ' value. NumZone_ValueChanged calls this while already locked and must stay locked
            ' until it finishes.
            Dim WasLocked As Boolean = IsLock
            IsLock = True
            ReInitLID()
            ListeID.Text = AddID.Text
            IsLock = WasLocked
            mSelPoints.Clear()
            mPoly = Nothing
            Redraw()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Switching zone first saves the current outline into the old zone, because Finalisation reads
    ''' ActiveZone; only then does ActiveZone move and the new zone load. Swapping those steps would
    ''' write the old outline into the new zone. The lock stops the controls updated inside from
    ''' re-entering this handler.
    ''' </summary>
    Private Sub NumZone_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NumZone.ValueChanged
        If IsLock Then Exit Sub
        IsLock = True
        mPoly = mPolys(AddID.Text)
        If mPoly IsNot Nothing Then
            Finalisation()
        End If
        ActiveZone = NumZone.Value
        ReChargePoly()
        IsLock = False
    End Sub

    ''' <summary>
    ''' Recalculates the bounds of the active zone's outline, sets the zone's exclusion flag and
    ''' repaints; nothing happens without an existing zone.
    ''' </summary>
    Private Sub IsExclude_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsExclude.CheckedChanged
        If IsLock Then Exit Sub
        If mPoly IsNot Nothing AndAlso mPoly.mPts.ZoneExiste(ActiveZone.ToString) Then
            mPoly.mPts(ActiveZone.ToString).mOp.CalculBounds()
            mPoly.mPts(ActiveZone.ToString).IsExclude = IsExclude.Checked
            mCC.P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Typing an existing identifier loads its first zone and selects it in the list; any other
    ''' text clears the outline. The lock stops the ListeID and NumZone handlers from reacting to
    ''' the values set here.
    ''' </summary>
    Private Sub AddID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddID.TextChanged
        If IsLock Then Exit Sub
        IsLock = True
        Dim P As MyCarte = mPolys(AddID.Text)
        If P IsNot Nothing Then
            ListeID.Text = AddID.Text
            mPoly = P
            mSelPoints = mPoly.mPts(0).mOp.Clone()
            NumZone.Value = mPoly.mPts(0).mZone
            ActiveZone = mPoly.mPts(0).mZone
        Else
            mPoly = Nothing
            mSelPoints.Clear()
            ReInitLID()
        End If
        mCC.P.Invalidate()
        IsLock = False
    End Sub
End Class
End Namespace
