' Runs a floating toolbox that lets the user draw or edit one zone of a polygon in a MyPolygones
' layer on the map of a CartesControl. While active, it takes over the control's mouse, paint, key
' and zoom events. Each mouse event is routed by Mode, a small state machine set from the toolbar
' buttons, and edits an ordered vertex list, mSelPoints, which is kept in real coordinates and
' converted to mouse space for every hit test and draw. A click snaps to a vertex already in the
' list, then to a vertex of a polygon found through the layer's quadtree index, and only otherwise
' creates a free point. Finalisation writes the list into the chosen zone of the polygon named in
' AddID, closing the ring and rebuilding the bounds, the spatial index and the map image. A
' constructor opens the layer's points, Load attaches the handlers, and Closing hands the events
' back to the map control.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Parseur
Imports Selrazo.Carte.Couches
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations


Namespace Formes.Dessin.Polygones
''' <summary>
''' Edits happen on mSelPoints; the polygon's zone receives them only when Finalisation runs, from
''' the toolbar, the apply button or a zone change.
''' </summary>
Public Class DessinPolygonesIdentifiant
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' Modes ending in 1 and 2 are two-click steps: the first click picks a vertex of the list and
    ''' the second places the new or moved point.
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
    ''' Optional parent toolbox, Nothing with the constructors that take none; its identifier list
    ''' is refreshed through ReInitLID, and it is shown again when this form closes.
    ''' </summary>
    Private oParent As Polygones.DessinPolygones
    Private mCC As CartesControl
    Friend mPoly As MyPolygone
    Friend mPolys As MyPolygones
    ''' <summary>
    ''' Ordered vertex list under edit, in real coordinates; its first and last points are drawn in
    ''' their own colours, and consecutive points are joined by lines.
    ''' </summary>
    Private mSelPoints As New MyTriPointArray
    ''' <summary>
    ''' Boxed Integer positions in mSelPoints for the rectangle selection; because they are
    ''' positions, loading another polygon or zone clears them.
    ''' </summary>
    Private mSelectedIndex As New ArrayList
    ''' <summary>
    ''' Snap target under the cursor, set by P_MouseMove and drawn larger by DrawPoints; Nothing
    ''' when the cursor is over no vertex.
    ''' </summary>
    Private mSelPoint As MyTriPoint
    ''' <summary>
    ''' Mouse offset in pixels from the drag start to the cursor while the selection is being moved.
    ''' </summary>
    Private mTranslate As Point
    ''' <summary>
    ''' In the insert modes, the vertex before the insertion slot; in Deplacer2, the vertex being
    ''' moved; -1 after a refused insert.
    ''' </summary>
    Private IndexPointBefore As Integer
    ''' <summary>
    ''' Slot where Insert places the new point, equal to IndexPointBefore + 1 once an insert target
    ''' is accepted.
    ''' </summary>
    Private IndexPointAfter As Integer
    ''' <summary>
    ''' Every map point from GetAllPoints, drawn only while IsAllPoints is set by the C_CHARGER
    ''' button.
    ''' </summary>
    Private mAllPoints As New MyTriPointArray
    ''' <summary>
    ''' Polygons returned by the last quadtree query in GetPolysPoint; DrawPolyPoints draws their
    ''' vertices, so the reference dots follow the cursor's last hover.
    ''' </summary>
    Private mPolysPoints As List(Of IQuadObject)
    Private IsAllPoints As Boolean = False

    ''' <summary>
    ''' True when a constructor received a polygon to edit: Load hides the identifier controls, and
    ''' ReInitLID does nothing.
    ''' </summary>
    Private IsModif As Boolean = False
    ''' <summary>
    ''' Drawing is the starting mode; Aucun means the map control has its own handlers back.
    ''' </summary>
    Private Mode As ModeEnum = ModeEnum.DessinEnCours

    ''' <summary>
    ''' Number of the zone being edited, mirrored in NumZone; zones are looked up in mPts by its
    ''' string form.
    ''' </summary>
    Private ActiveZone As Integer = 0
    ''' <summary>
    ''' Makes the change handlers of NumZone, ListeID, AddID and IsExclude return at once while code
    ''' sets those controls; it starts True, so values set during InitializeComponent are ignored.
    ''' </summary>
    Private IsLock As Boolean = True
    ''' <summary>
    ''' True while this form's handlers are attached to the map control, which guards against
    ''' subscribing or removing twice.
    ''' </summary>
    Private IsHandled As Boolean = False

    ''' <summary>
    ''' Draws a new polygon for the parent toolbox. Layer and polygon points are opened before any
    ''' hit test, IsLock is released only after setup, and every toolbar button shares one click
    ''' handler that reads its Tag.
    ''' </summary>
    Public Sub New(ByVal oP As Polygones.DessinPolygones, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Polys As MyPolygones)
        Me.InitializeComponent()
        Me.oParent = oP
        mCC = CC
        mPolys = Polys
        mPolys.OpenPTS()
        OpenPolyPoints()
        Me.TopMost = True
        Me.Owner = CType(AppliForm, Form)
        Me.IsLock = False
        AddHandler HGButton117.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton118.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton119.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton1.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton2.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton3.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton4.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton5.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton6.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton7.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton8.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton9.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton12.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton17.Click, AddressOf HoverGradientButton4_Click
    End Sub
    ''' <summary>
    ''' Edits the given polygon: IsModif hides the identifier chooser, and ChargePoly loads the
    ''' polygon's first zone into the edit list.
    ''' </summary>
    Public Sub New(ByVal oP As Polygones.DessinPolygones, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Polys As MyPolygones, ByVal Poly As MyPolygone)
        Me.InitializeComponent()
        Me.oParent = oP
        mCC = CC
        mPolys = Polys
        mPoly = Poly
        IsModif = True
        mPolys.OpenPTS()
        OpenPolyPoints()
        ChargePoly()
        Me.TopMost = True
        Me.Owner = CType(AppliForm, Form)
        Me.IsLock = False
        AddHandler HGButton117.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton118.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton119.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton1.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton2.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton3.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton4.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton5.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton6.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton7.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton8.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton9.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton12.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton17.Click, AddressOf HoverGradientButton4_Click
    End Sub
    ''' <summary>
    ''' Version without a parent; when CC is Nothing, nothing is opened, no owner is set and IsLock
    ''' stays True, so the control change handlers return at once.
    ''' </summary>
    Public Sub New(ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Polys As MyPolygones)
        Me.InitializeComponent()
        If CC IsNot Nothing Then
            mCC = CC
            mPolys = Polys
            mPolys.OpenPTS()
            OpenPolyPoints()
            Me.TopMost = True
            Me.Owner = CType(AppliForm, Form)
            Me.IsLock = False
        End If
        AddHandler HGButton117.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton118.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton119.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton1.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton2.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton3.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton4.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton5.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton6.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton7.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton8.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton9.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton12.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton17.Click, AddressOf HoverGradientButton4_Click
    End Sub
    ''' <summary>
    ''' Edits a given polygon without a parent, with the same steps as the parent version.
    ''' </summary>
    Public Sub New(ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Polys As MyPolygones, ByVal Poly As MyPolygone)
        Me.InitializeComponent()
        mCC = CC
        mPolys = Polys
        mPoly = Poly
        IsModif = True
        mPolys.OpenPTS()
        OpenPolyPoints()
        ChargePoly()
        Me.TopMost = True
        Me.Owner = CType(AppliForm, Form)
        Me.IsLock = False
        AddHandler HGButton117.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton118.Click, AddressOf HoverGradientButton4_Click
        AddHandler HGButton119.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton1.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton2.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton3.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton4.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton5.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton6.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton7.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton8.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton9.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton12.Click, AddressOf HoverGradientButton4_Click
        AddHandler HoverGradientButton17.Click, AddressOf HoverGradientButton4_Click
    End Sub
    ''' <summary>
    ''' The map events are attached here, once the form exists, and the mode label is shown.
    ''' </summary>
    Private Sub DessinPolygonesIdentifiant_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If IsModif Then
            Me.AddID.Visible = False
            Me.ListeID.Visible = False
            Me.Label3.Visible = False
        End If
        ReInitLID()
        Mode = ModeEnum.DessinEnCours
        SetHandlers()
        AfficheMode()
    End Sub
    ''' <summary>
    ''' Rebuilds the identifier list from the layer in index order and asks the parent to do the
    ''' same; skipped in edit mode, where the list is hidden.
    ''' </summary>
    Friend Sub ReInitLID()
        If Not IsModif Then
            ListeID.Items.Clear()
            ListeID.BeginUpdate()
            For i As Integer = 0 To mPolys.Count - 1
                ListeID.Items.Add(mPolys(i).Identifiant)
            Next
            ListeID.EndUpdate()
            If Me.oParent IsNot Nothing Then
                Me.oParent.ReInitLID()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Undoes the session: this form's handlers are handed back to the map control, the points of
    ''' the layer and of each polygon are closed, the map selection is cleared, and the parent is
    ''' refreshed and shown.
    ''' </summary>
    Private Sub DessinPolygones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If IsHandled Then RemoveHandlers()
        mPolys.ClosePTS()
        Dim p As MyPolygone
        For Each p In mPolys
            p.ClosePTS()
        Next

        ' With Mode set to Aucun, P_MouseDown and P_MouseUp exit at once.
        Mode = ModeEnum.Aucun
        mCC.mSelPoints.Clear()
        mCC.ClearSelected(True)
        If Me.oParent IsNot Nothing Then
            Me.oParent.ReInitLID()
            Me.oParent.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' The map control's own handlers are removed first so that a click is not handled twice;
    ''' IsHandled stops a second call from subscribing again, which would run each handler twice.
    ''' </summary>
    Private Sub SetHandlers()
        If IsHandled = False Then
            mCC.RemoveHandlers()
            AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
            AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
            AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
            AddHandler mCC.P.Paint, AddressOf P_Paint
            AddHandler mCC.KeyUp, AddressOf P_KeyUp
            AddHandler mCC.ZoomChanged, AddressOf ZoomChanged
            IsHandled = True
        End If
    End Sub
    ''' <summary>
    ''' Restores the map control's handlers only after this form's handlers are detached, mirroring
    ''' SetHandlers.
    ''' </summary>
    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
            RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
            RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
            RemoveHandler mCC.P.Paint, AddressOf P_Paint
            RemoveHandler mCC.KeyUp, AddressOf P_KeyUp
            RemoveHandler mCC.ZoomChanged, AddressOf ZoomChanged
            mCC.SetHandlers()
            IsHandled = False
        End If
    End Sub

    ''' <summary>
    ''' Commits the drag: each selected vertex is converted to mouse space, shifted by mTranslate
    ''' and converted back. Example: a vertex drawn at (100, 80) and dragged from (10, 10) to (25,
    ''' 5) gets mTranslate (15, -5) and lands at (115, 75). Mode returns to SelectedPoints with the
    ''' same indices. DrawPoints adds mTranslate only in DeplacerSelection, so the points are then
    ''' drawn at their stored places.
    ''' </summary>
    Public Sub DefinitionDeplacementFin(ByVal x As Integer, ByVal y As Integer)
        For i As Integer = mSelPoints.Count - 1 To 0 Step -1
            If mSelectedIndex.Contains(i) Then
                Dim Pt As MyTriPoint = mSelPoints(i)
                Dim To_Translate As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                To_Translate = New PointF(To_Translate.X + mTranslate.X, To_Translate.Y + mTranslate.Y)
                Pt = mCC.mCarte.GetReelCoordonneesFromPTPBox(To_Translate)
                mSelPoints(i) = Pt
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
    ''' Runs on every mouse move with the left button down; only the offset changes, and the points
    ''' stay put until DefinitionDeplacementFin, while DrawPoints previews the move by offsetting
    ''' the selected markers.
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
    ''' The rectangle runs from the anchor to (x, y) in any direction, and the vertices inside it
    ''' become the selection.
    ''' </summary>
    Public Sub DefinitionSelectionRectangleEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Example: anchor (50, 40) and cursor (20, 70) give left 20, top 40, right 50 and bottom
        ' 70.
        mCC.mTempRectSelection = RectangleF.FromLTRB(Math.Min(x, mCC.mPoint.X), Math.Min(y, mCC.mPoint.Y), Math.Max(x, mCC.mPoint.X), Math.Max(y, mCC.mPoint.Y))
        SetSelection()
    End Sub

    ''' <summary>
    ''' Recomputes the selection from scratch on every call, testing each vertex in mouse space
    ''' against the temporary rectangle; after Clear each index is added at most once.
    ''' </summary>
    Private Sub SetSelection()
        Dim r As RectangleF = mCC.mTempRectSelection
        mSelectedIndex.Clear()
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim Pt As MyTriPoint = mSelPoints(i)
            Dim PtBoxF As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
            If r.Contains(PtBoxF) AndAlso mSelectedIndex.Contains(i) = False Then
                mSelectedIndex.Add(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Walks backwards so that a removal does not shift the vertices still to be tested: with {1,
    ''' 3} selected among five points, index 3 goes first, then index 1. Afterwards the selection is
    ''' empty and the user is back to drawing a rectangle.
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
    ''' Besides answering, shows or hides the HBBand2 band, so each call from P_MouseUp and from
    ''' every paint keeps the band in step; indices count only in the three selection modes.
    ''' </summary>
    Private Function HasSelection() As Boolean
        If mSelectedIndex.Count > 0 AndAlso ((Mode = ModeEnum.RectangleSelection) Or (Mode = ModeEnum.SelectedPoints) Or (Mode = ModeEnum.DeplacerSelection)) Then
            Me.HBBand2.Visible = True
            Return True
        Else
            Me.HBBand2.Visible = False
            Return False
        End If
    End Function

    ''' <summary>
    ''' A rectangle that caught points leads to SelectedPoints, where Delete or a right-click
    ''' removes them; an empty one stays in RectangleSelection for another try. Resetting the
    ''' temporary rectangle stops the map control from drawing it.
    ''' </summary>
    Public Sub DefinitionSelectionRectangleFin()
        Try
            If mSelectedIndex.Count > 0 Then
                Mode = ModeEnum.SelectedPoints
            Else
                Mode = ModeEnum.RectangleSelection
            End If
            mCC.mTempRectSelection = New RectangleF()
            mCC.mPoint = New Point()
            mCC.P.Invalidate()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only the two drag modes act on the press; everything else happens on release in P_MouseUp. A
    ''' right-click deletes the selection after confirmation.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Mode <> ModeEnum.DessinEnCours Then
                If Mode = ModeEnum.RectangleSelection Then
                    Me.DefinitionSelectionRectangleDebut(e.X, e.Y)
                ElseIf Mode = ModeEnum.DeplacerSelection Then
                    Me.DefinitionDeplacementDebut(e.X, e.Y)
                End If
            End If
        ElseIf e.Button = System.Windows.Forms.MouseButtons.Right Then
            If Mode = ModeEnum.SelectedPoints Then
                If MsgBox("Voulez-vous supprimer les points sélectionnés ?", MsgBoxStyle.OkCancel, "Selection") = MsgBoxResult.Ok Then
                    SupprimerSelection()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Carries out the click for the current mode. The drawing and placing branches snap in a fixed
    ''' order: a vertex already in the list, then a vertex of a nearby polygon, else a new point at
    ''' the click converted to real coordinates.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub
        HasSelection()
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Me.Mode = ModeEnum.DessinEnCours Then
                ' Clicking a vertex already in the list appends it again, which lets the outline
                ' come back to a point drawn earlier, such as the first.
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                    Me.mSelPoints.Add(Pt.Clone())
                Else
                    Dim Pt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                    If Pt IsNot Nothing Then
                        Me.mSelPoints.Add(Pt.Clone())
                    Else
                        Dim newPt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                        mSelPoints.Add(newPt)
                    End If
                End If
            ElseIf Me.Mode = ModeEnum.SupprimePoint Then
                If IsOnSelPoint(e.X, e.Y) Then
                    RemoveSelPoint(e.X, e.Y)
                End If
            ElseIf Me.Mode = ModeEnum.Deplacer1 Then
                ' First click of a move remembers which vertex to move; P_MouseMove then keeps it
                ' under the cursor.
                If IsOnSelPoint(e.X, e.Y) Then
                    Me.IndexPointBefore = GetSelPointIndex(e.X, e.Y)
                    Me.Mode = ModeEnum.Deplacer2
                    mCC.P.Cursor = Cursors.Cross
                End If
            ElseIf Me.Mode = ModeEnum.Deplacer2 Then
                ' Second click fixes the point where the preview left it; when released on a list
                ' vertex a new move can start at once, otherwise drawing resumes.
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                    Me.mSelPoints(Me.IndexPointBefore) = DirectCast(Pt.Clone(), MyTriPoint)
                    Me.Mode = ModeEnum.Deplacer1
                    mCC.P.Cursor = Cursors.Cross
                Else
                    Dim Pt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                    If Pt IsNot Nothing Then
                        Me.mSelPoints(Me.IndexPointBefore) = DirectCast(Pt.Clone(), MyTriPoint)
                        Me.Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = Cursors.Cross
                    Else
                        Dim newPt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                        Me.mSelPoints(Me.IndexPointBefore) = newPt
                        Me.Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = Cursors.Cross
                    End If
                End If

            ElseIf Me.Mode = ModeEnum.InsererPointAfter2 Or Me.Mode = ModeEnum.InsererPointBefore2 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                    Me.Insert(DirectCast(Pt.Clone(), MyTriPoint))
                    Me.Mode = ModeEnum.DessinEnCours
                Else
                    Dim Pt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                    If Pt IsNot Nothing Then
                        Me.Insert(DirectCast(Pt.Clone(), MyTriPoint))
                        Me.Mode = ModeEnum.DessinEnCours
                    Else
                        Dim newPt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                        Me.Insert(newPt)
                        Me.Mode = ModeEnum.DessinEnCours
                    End If
                End If
            ElseIf Me.Mode = ModeEnum.InsererPointAfter1 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    IndexPointAfter = GetSelPointIndex(e.X, e.Y) + 1
                    If IndexPointAfter = mSelPoints.Count Then
                        IndexPointAfter = -1
                        LANGMESSAGES.GetAvertissement("Carte.151")
                    Else
                        IndexPointBefore = IndexPointAfter - 1
                        Me.Mode = ModeEnum.InsererPointAfter2
                    End If
                End If
            ElseIf Me.Mode = ModeEnum.InsererPointBefore1 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    Me.IndexPointBefore = GetSelPointIndex(e.X, e.Y) - 1
                    If Me.IndexPointBefore < 0 Then
                        Me.IndexPointBefore = -1
                        LANGMESSAGES.GetAvertissement("Carte.152")
                    Else
                        Me.IndexPointAfter = Me.IndexPointBefore + 1
                        Me.Mode = ModeEnum.InsererPointBefore2
                    End If
                End If
            ElseIf Me.Mode = ModeEnum.RectangleSelection Then
                Me.DefinitionSelectionRectangleFin()
            ElseIf Me.Mode = ModeEnum.DeplacerSelection Then
                Me.DefinitionDeplacementFin(e.X, e.Y)
            End If
        End If
        mCC.P.Invalidate()
    End Sub
    ''' <summary>
    ''' The mode label is refreshed on every move. In drawing and insert modes mSelPoint is set to
    ''' the snap target, and the handler repaints and returns early. In Deplacer2 the moving vertex
    ''' is replaced on every move, giving a live preview. With the left button down, the rectangle
    ''' or the selection drag is updated.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        AfficheMode()
        mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
        Me.mSelPoint = Nothing
        If Me.Mode = ModeEnum.DessinEnCours Or Me.Mode = ModeEnum.InsererPointAfter1 Or Me.Mode = ModeEnum.InsererPointAfter2 Or Me.Mode = ModeEnum.InsererPointBefore1 Or Me.Mode = ModeEnum.InsererPointBefore2 Then
            If IsOnSelPoint(e.X, e.Y) Then
                mSelPoint = GetSelPoint(e.X, e.Y)
                mCC.P.Invalidate()
                Return
            Else
                Dim Pt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                If Pt IsNot Nothing Then
                    mSelPoint = DirectCast(Pt.Clone(), MyTriPoint)
                    mCC.P.Invalidate()
                    Return
                End If
            End If
        ElseIf Me.Mode = ModeEnum.Deplacer2 Then
            If IsOnSelPoint(e.X, e.Y) Then
                Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                Me.mSelPoints(Me.IndexPointBefore) = DirectCast(Pt.Clone(), MyTriPoint)
            Else
                Dim Pt As MyTriPoint = GetPolysPoint(e.X, e.Y)
                If Pt IsNot Nothing Then
                    Me.mSelPoints(Me.IndexPointBefore) = DirectCast(Pt.Clone(), MyTriPoint)
                Else
                    Dim newPt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(e.X, e.Y)
                    Me.mSelPoints(Me.IndexPointBefore) = newPt
                End If
            End If
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Mode = ModeEnum.RectangleSelection Then
                Me.DefinitionSelectionRectangleEnCours(CShort(e.X), CShort(e.Y))
            ElseIf Mode = ModeEnum.DeplacerSelection Then
                Me.DefinitionDeplacementEnCours(e.X, e.Y)
            End If
        End If

        mCC.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Delete removes the selection only in SelectedPoints, without the confirmation that the
    ''' right-click asks for.
    ''' </summary>
    Private Sub P_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)

        If e.KeyCode = Keys.Delete Then
            If Mode = ModeEnum.SelectedPoints Then
                SupprimerSelection()
            End If
        End If
    End Sub
    Private Sub AfficheMode()
        Select Case Me.Mode
            Case ModeEnum.Aucun
                Me.Label1.Text = "Aucune action"
            Case ModeEnum.DessinEnCours
                Me.Label1.Text = "Dessin en cours"
            Case ModeEnum.SupprimePoint
                Me.Label1.Text = "Suppression de point"

            Case ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1
                Me.Label1.Text = "Sélectionnez un point"
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                Me.Label1.Text = "Positionnez un point"

            Case ModeEnum.Deplacer1
                Me.Label1.Text = "Sélectionnez un point"
            Case ModeEnum.Deplacer2
                Me.Label1.Text = "Positionnez le point"

            Case ModeEnum.RectangleSelection
                Me.Label1.Text = "Rectangle de sélection"
            Case ModeEnum.SelectedPoints
                Me.Label1.Text = "Sélection de points"
            Case ModeEnum.DeplacerSelection
                Me.Label1.Text = "Déplacement de sélection"
        End Select
    End Sub
    ''' <summary>
    ''' Inserts at IndexPointAfter, which shifts that vertex and the rest up by one; a slot at or
    ''' beyond Count is skipped.
    ''' </summary>
    Private Sub Insert(ByVal Pt As MyTriPoint)
        If Me.IndexPointAfter < Me.mSelPoints.Count Then
            Me.mSelPoints.Insert(Me.IndexPointAfter, Pt)
        End If
    End Sub
    ''' <summary>
    ''' Paints in layers, each drawn over the one before: the map image, the reference dots (all map
    ''' points or nearby polygon vertices), the edit list with its markers, then the temporary
    ''' selection rectangle.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        mCC.mCarte.Draw(e.Graphics)
        If IsAllPoints Then
            DrawAllPoints(e.Graphics)
        Else
            DrawPolyPoints(e.Graphics)
        End If

        DrawPoints(e.Graphics)
        mCC.DessinRectangleSelectionTemporaire(e.Graphics)
    End Sub

    ''' <summary>
    ''' Draws a 6-pixel salmon disc for each map point, centred on its converted position.
    ''' </summary>
    Private Sub DrawAllPoints(ByVal g As Graphics)
        Dim puce As New Selrazo.Utilities.Dessin.MyPuce
        puce.Back.Interieur.Col1 = Color.LightSalmon
        puce.Back.Interieur.IsDegrade = True
        puce.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
        puce.Back.Interieur.IsBack = True
        puce.Back.Bord.Color1 = Color.Brown
        puce.Back.Bord.IsBord = True
        If mAllPoints.Count > 0 Then
            For i As Integer = 0 To mAllPoints.Count - 1
                Dim Pt As MyTriPoint = mAllPoints(i)
                Dim newPt As PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim rect As New Rectangle(CInt(newPt.X - 3), CInt(newPt.Y - 3), 6, 6)
                puce.Back.Interieur.DrawDisque(g, rect)
                puce.Back.Bord.DrawDisque(g, rect)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws a 6-pixel sky-blue disc for every vertex of every zone of the polygons from the last
    ''' quadtree query; nothing is drawn before the first query.
    ''' </summary>
    Private Sub DrawPolyPoints(ByVal g As Graphics)
        If mPolysPoints IsNot Nothing Then
            Dim puce As New Selrazo.Utilities.Dessin.MyPuce
            puce.Back.Interieur.Col1 = Color.SkyBlue
            puce.Back.Interieur.IsDegrade = True
            puce.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
            puce.Back.Interieur.IsBack = True
            puce.Back.Bord.Color1 = Color.Brown
            puce.Back.Bord.IsBord = True
            For i As Integer = 0 To mPolysPoints.Count - 1
                Dim Poly As MyPolygone = DirectCast(mPolysPoints(i), MyPolygone)
                For j As Integer = 0 To Poly.mPts.Count - 1
                    Dim testPoints As MyTriPointArray = Poly.mPts.Item(j).mOp
                    For k As Integer = 0 To testPoints.Length - 1
                        Dim newPt As PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(testPoints(k))
                        Dim rect As New Rectangle(CInt(newPt.X - 3), CInt(newPt.Y - 3), 6, 6)
                        puce.Back.Interieur.DrawDisque(g, rect)
                        puce.Back.Bord.DrawDisque(g, rect)
                    Next
                Next

            Next
        End If
    End Sub
    ''' <summary>
    ''' Draws the edit list with one puce whose colour is set before each disc. Vertices get 8-pixel
    ''' discs (first turquoise, last red, others blue), each joined to the previous vertex by a blue
    ''' line. Selected indices get 4-pixel red discs, the snap target a 10-pixel disc, and the
    ''' insert and move targets 16-pixel discs.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim puce As New Selrazo.Utilities.Dessin.MyPuce
        puce.Back.Interieur.Col1 = Color.Red
        puce.Back.Interieur.IsDegrade = True
        puce.Back.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
        puce.Back.Interieur.IsBack = True
        puce.Back.Bord.Color1 = Color.Orange
        puce.Back.Bord.IsBord = True
        If Me.mSelPoints.Count > 0 Then
            For i As Integer = 0 To Me.mSelPoints.Count - 1
                Dim Pt As MyTriPoint = Me.mSelPoints(i)
                Dim To_Draw As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim rect As New Rectangle(CInt(To_Draw.X - 4), CInt(To_Draw.Y - 4), 8, 8)
                ' With a single point, i is 0, so that point takes the first-point colour.
                If i = 0 Then
                    puce.Back.Interieur.Col1 = Color.PaleTurquoise
                ElseIf i = Me.mSelPoints.Count - 1 Then
                    puce.Back.Interieur.Col1 = Color.Red
                Else
                    puce.Back.Interieur.Col1 = Color.Blue
                End If
                puce.Back.Interieur.DrawDisque(g, rect)
                puce.Back.Bord.DrawDisque(g, rect)
                If i > 0 Then
                    Dim Pt2 As MyTriPoint = Me.mSelPoints(i - 1)
                    Dim To_Draw2 As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt2)
                    g.DrawLine(Pens.Blue, To_Draw2.X, To_Draw2.Y, To_Draw.X, To_Draw.Y)
                End If
            Next
        End If

        ' During a selection drag the markers are offset by mTranslate, so the user sees where the
        ' points will land before DefinitionDeplacementFin commits them.
        If HasSelection() Then
            For i As Integer = 0 To mSelectedIndex.Count - 1
                Dim index As Integer = CInt(mSelectedIndex(i))
                Dim Pt As MyTriPoint = Me.mSelPoints(index)
                Dim To_Draw As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim rect As New Rectangle(CInt(To_Draw.X - 2), CInt(To_Draw.Y - 2), 4, 4)
                If Mode = ModeEnum.DeplacerSelection Then
                    If mTranslate.X <> 0 Or mTranslate.Y <> 0 Then
                        rect.Offset(mTranslate)
                    End If
                End If
                puce.Back.Interieur.Col1 = Color.Red
                puce.Back.Interieur.IsDegrade = False
                puce.Back.Interieur.DrawDisque(g, rect)
                puce.Back.Bord.DrawDisque(g, rect)
                puce.Back.Interieur.IsDegrade = True
                puce.Back.Interieur.Opacite = 100

            Next
        End If

        If mSelPoint IsNot Nothing Then
            Dim To_Draw As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoint)
            Dim rect As New Rectangle(CInt(To_Draw.X - 5), CInt(To_Draw.Y - 5), 10, 10)
            puce.Back.Interieur.Col1 = Color.LightGoldenrodYellow
            puce.Back.Interieur.DrawDisque(g, rect)
            puce.Back.Bord.DrawDisque(g, rect)
        End If
        'Affiche le nouveau point rajouté
        If Me.Mode = ModeEnum.InsererPointAfter1 Or Me.Mode = ModeEnum.InsererPointAfter2 Or Me.Mode = ModeEnum.InsererPointBefore1 Or Me.Mode = ModeEnum.InsererPointBefore2 Then
            If Me.Mode = ModeEnum.InsererPointAfter2 Or Me.Mode = ModeEnum.InsererPointBefore2 Then
                ' Once a target is accepted, the two neighbours of the coming point are marked,
                ' purple at IndexPointAfter and green at IndexPointBefore; the bounds checks keep
                ' a -1 or out-of-range index from being read.
                If Me.IndexPointAfter > -1 AndAlso Me.IndexPointAfter < Me.mSelPoints.Count Then
                    Dim Pt As MyTriPoint = Me.mSelPoints(IndexPointAfter)
                    Dim To_Draw As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                    Dim rect As New Rectangle(CInt(To_Draw.X - 8), CInt(To_Draw.Y - 8), 16, 16)
                    puce.Back.Interieur.Col1 = Color.Purple
                    puce.Back.Interieur.DrawDisque(g, rect)
                    puce.Back.Bord.DrawDisque(g, rect)
                End If
                If Me.IndexPointBefore > -1 AndAlso Me.IndexPointBefore < Me.mSelPoints.Count Then
                    Dim Pt As MyTriPoint = Me.mSelPoints(IndexPointBefore)
                    Dim To_Draw As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                    Dim rect As New Rectangle(CInt(To_Draw.X - 8), CInt(To_Draw.Y - 8), 16, 16)
                    puce.Back.Interieur.Col1 = Color.Green
                    puce.Back.Interieur.DrawDisque(g, rect)
                    puce.Back.Bord.DrawDisque(g, rect)
                End If
            End If
        End If
        If Me.Mode = ModeEnum.Deplacer2 Then
            ' While a move is in progress, the moving vertex is ringed in green.
            If Me.IndexPointBefore > -1 AndAlso IndexPointBefore < Me.mSelPoints.Count Then
                Dim Pt As MyTriPoint = Me.mSelPoints(IndexPointBefore)
                Dim To_Draw As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
                Dim rect As New Rectangle(CInt(To_Draw.X - 8), CInt(To_Draw.Y - 8), 16, 16)
                puce.Back.Interieur.Col1 = Color.Green
                puce.Back.Interieur.DrawDisque(g, rect)
                puce.Back.Bord.DrawDisque(g, rect)
            End If
        End If

    End Sub
    ''' <summary>
    ''' After each zoom, reopens the polygon points and, when they are shown, re-reads all map
    ''' points, then repaints.
    ''' </summary>
    Private Sub ZoomChanged()
        OpenPolyPoints()

        If IsAllPoints Then
            Me.mAllPoints = mCC.mCarte.GetAllPoints()
        End If
        mCC.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Opens the points of each polygon in the layer whose IsOpenPTS is False, before GetPolysPoint
    ''' or DrawPolyPoints read mPts; polygons already open are left alone.
    ''' </summary>
    Private Sub OpenPolyPoints()
        For i As Integer = 0 To mPolys.Count - 1
            Dim o As MyPolygone = DirectCast(mPolys(i), MyPolygone)
            If o.IsOpenPTS = False Then
                o.OpenPTS()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Loads the first zone of the polygon passed in. NumZone is set under IsLock so that
    ''' NumZone_ValueChanged neither saves nor reloads, then the zone's points become the edit list.
    ''' A polygon with no zones leaves the list as it was.
    ''' </summary>
    Private Sub ChargePoly()
        If mPoly IsNot Nothing Then
            mPoly.OpenPTS()
            If mPoly.mPts.Count > 0 Then
                ActiveZone = CInt(mPoly.mPts(0).mZone)
                IsLock = True
                Me.NumZone.Value = ActiveZone
                IsLock = False
                mSelPoints.Clear()
                mSelPoints = mPoly.mPts(0).mOp.Clone()
                mCC.P.Invalidate()
                ' IsLock is already False here, so this assignment can raise AddID_TextChanged,
                ' which finds the same polygon and loads its first zone again.
                Me.AddID.Text = mPoly.Identifiant
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the active zone of the polygon named in AddID; if that polygon or zone is absent, the
    ''' edit list stays empty and a new zone is drawn from scratch. The selection is cleared because
    ''' its indices referred to the old list.
    ''' </summary>
    Private Sub ReChargePoly()
        mSelPoints.Clear()
        mSelectedIndex.Clear()
        mSelPoints = New MyTriPointArray
        mPoly = DirectCast(mPolys(AddID.Text), MyPolygone)
        If mPoly IsNot Nothing Then
            If mPoly.mPts.ZoneExiste(ActiveZone.ToString) Then
                mSelPoints = mPoly.mPts(ActiveZone.ToString).mOp.Clone
                mCC.P.Invalidate()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Turns a 2-by-2 pixel box around the point into real bounds and asks the layer's quadtree for
    ''' polygons there. Returns the first vertex, over their zones in order, that lies inside the
    ''' box. Returns Nothing when the layer has no index or no vertex is that close. The query
    ''' result is kept in mPolysPoints for drawing.
    ''' </summary>
    Private Function GetPolysPoint(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        Dim ptArea As RectangleF = New RectangleF(x - 1, y - 1, 2, 2)
        Dim PtReelArea As MyRectangleF = mCC.mCarte.GetReelBoundsFromPTPBox(ptArea)
        If mPolys.TreeQuadIndex IsNot Nothing Then
            mPolysPoints = mPolys.TreeQuadIndex.Query(PtReelArea)


            For i As Integer = 0 To mPolysPoints.Count - 1
                Dim Poly As MyPolygone = DirectCast(mPolysPoints(i), MyPolygone)
                For j As Integer = 0 To Poly.mPts.Count - 1
                    Dim testPoints As MyTriPointArray = Poly.mPts.Item(j).mOp
                    For k As Integer = 0 To testPoints.Length - 1
                        If PtReelArea.Contains(testPoints(k)) Then
                            Return testPoints(k)
                        End If
                    Next
                Next

            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Hit test in mouse space: each vertex gets a 4-by-4 box from its rounded position minus 2,
    ''' and Rectangle.Contains includes the left and top edges but not the right and bottom.
    ''' Example: a vertex drawn at (100.4, 50) covers x 98 to 101 and y 48 to 51. GetSelPoint,
    ''' GetSelPointIndex and RemoveSelPoint use the same box.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim Pt As MyTriPoint = mSelPoints(i)
            Dim newPt As PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(Pt)
            Dim rect As New Rectangle(CInt(newPt.X - 2), CInt(newPt.Y - 2), 4, 4)
            If rect.Contains(x, y) Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns the first vertex in list order whose box holds the point; callers check IsOnSelPoint
    ''' first.
    ''' </summary>
    Private Function GetSelPoint(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim newPt As PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(i))
            Dim rect As New Rectangle(CInt(newPt.X - 2), CInt(newPt.Y - 2), 4, 4)
            If rect.Contains(x, y) Then
                Return mSelPoints(i)
            End If
        Next
    End Function
    ''' <summary>
    ''' Index of that same first vertex; P_MouseUp calls it only after IsOnSelPoint has succeeded.
    ''' </summary>
    Private Function GetSelPointIndex(ByVal x As Integer, ByVal y As Integer) As Integer
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim newPt As PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(i))
            Dim rect As New Rectangle(CInt(newPt.X - 2), CInt(newPt.Y - 2), 4, 4)
            If rect.Contains(x, y) Then
                Return i
            End If
        Next
    End Function
    ''' <summary>
    ''' Removes one vertex under the point, scanning from the end, so among overlapping vertices the
    ''' highest index goes.
    ''' </summary>
    Private Function RemoveSelPoint(ByVal x As Integer, ByVal y As Integer) As PointF
        For i As Integer = mSelPoints.Count - 1 To 0 Step -1
            Dim newPt As PointF = Me.mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(i))
            Dim rect As New Rectangle(CInt(newPt.X - 2), CInt(newPt.Y - 2), 4, 4)
            If rect.Contains(x, y) Then
                mSelPoints.RemoveAt(i)
                Exit For
            End If
        Next
    End Function
    ''' <summary>
    ''' Rebuilds the map image after the layer changes: the layer is tied to the map first if it has
    ''' none, then its image and the final bitmap are redrawn inside a two-step progress report.
    ''' </summary>
    Private Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        If mPolys.Carte Is Nothing Then mPolys.SetParentCarte(mCC.mCarte)

        mPolys.RedrawIABase()
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Every toolbar button comes here; its designer Tag names the action.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' NewMode starts as the current mode; the cursor and handlers are switched only when a
        ' button picks a different one.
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
                    LANGMESSAGES.GetAvertissement("Carte.153")
                End If
            Case "C_DEPLACER"
                If mSelPoints.Count > 0 Then
                    NewMode = ModeEnum.Deplacer1
                Else
                    LANGMESSAGES.GetAvertissement("Carte.154")
                End If
            Case "C_SUPPRPT"
                NewMode = ModeEnum.SupprimePoint
            Case "C_RECT"
                ' Starting a new rectangle drops the previous selection.
                mSelectedIndex.Clear()
                NewMode = ModeEnum.RectangleSelection
            Case "C_DEPLACERSEL"
                ' Moving a selection needs at least one selected index; otherwise the button
                ' changes nothing.
                If mSelectedIndex.Count > 0 Then NewMode = ModeEnum.DeplacerSelection
            Case "C_SUPPRSEL"
                SupprimerSelection()
            Case "C_SUPPRZONE"
                ' Removes the active zone; a polygon left with no zone leaves the layer.
                If mPoly IsNot Nothing AndAlso mPoly.mPts.ZoneExiste(ActiveZone.ToString) Then
                    mPoly.mPts.Remove(ActiveZone.ToString)
                    If mPoly.mPts.Count = 0 Then
                        mPolys.Remove(mPoly.Identifiant)
                        mPoly = Nothing
                    Else
                        mPoly.RecalculBounds()
                    End If
                    ' The edit list is emptied and the spatial index rebuilt because the layer's
                    ' geometry has changed.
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
                ' Any other mode attaches this form's handlers again, which SetHandlers skips when
                ' they are already attached.
                SetHandlers()
            End If
        End If
        AfficheMode()
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Apply: finalises, removes the current polygon from the layer if it has no zones left, offers
    ''' to save the whole layer when it has drawn polygons, then closes; a refused Finalisation
    ''' keeps the form open.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Appliquer() Then
            If mPoly IsNot Nothing AndAlso mPoly.mPts.Count = 0 Then
                mPolys.Remove(mPoly.Identifiant)
                Redraw()
            End If
            If mPolys.IsDessine() AndAlso LANGMESSAGES.GetOkCancel("Carte.155") = System.Windows.Forms.DialogResult.OK Then
                mPolys.ClosePTS()
                mPolys.SaveAs(mPolys.NomCouche, mCC.mCarte, False, True)
            End If
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Cancel: only when drawing a new polygon with one current does it offer to remove that
    ''' polygon from the layer; the form closes either way.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsModif = False AndAlso mPoly IsNot Nothing AndAlso LANGMESSAGES.GetOkCancel("Carte.156", "POLY", mPoly.Identifiant) = System.Windows.Forms.DialogResult.OK Then
            mPolys.Remove(mPoly.Identifiant)
            Redraw()
        End If
        Me.Close()
    End Sub
    Private Function Appliquer() As Boolean
        Return Finalisation()
    End Function

    ''' <summary>
    ''' Choosing an identifier loads that polygon's first zone into the edit list and sets NumZone
    ''' and ActiveZone to it; an unknown one empties the list and rebuilds the identifier list.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If Me.IsLock Then Return
        mSelectedIndex.Clear()
        Dim poly As Couches.MyPolygone = DirectCast(mPolys.Item(Me.ListeID.Text), Couches.MyPolygone)
        Me.AddID.Text = ListeID.Text
        If Not poly Is Nothing Then
            mPoly = poly
            If mPolys.IsOpenPTS = False Then mPolys.OpenPTS()
            mPoly.OpenPTS()
            mSelPoints = mPoly.mPts.Item(0).mOp.Clone()
            Me.NumZone.Value = CDec(mPoly.mPts.Item(0).mZone)
            ActiveZone = CInt(mPoly.mPts.Item(0).mZone)
        Else
            mPoly = Nothing
            mSelPoints.Clear()
            ReInitLID()
        End If
        mCC.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Saves into the active zone.
    ''' </summary>
    Private Function Finalisation() As Boolean
        Return Finalisation(ActiveZone)
    End Function
    ''' <summary>
    ''' Writes the edit list into zone NumeroZone of the polygon named in AddID, and creates that
    ''' polygon in the layer when it is absent. A blank identifier fails, and a new polygon needs at
    ''' least 3 points. With an existing polygon and 2 points or fewer, nothing is written, yet True
    ''' is returned.
    ''' </summary>
    Private Function Finalisation(ByVal NumeroZone As Integer) As Boolean
        If AddID.Text = "" Then
            MsgBox("Vous devez définir un identifiant.", MsgBoxStyle.Information, "Information")
            Return False
        End If
        mPoly = DirectCast(mPolys.Item(AddID.Text), Couches.MyPolygone)
        If mPoly Is Nothing Then
            'Nouveau Polygone
            If Me.mSelPoints.Count > 2 Then
                mPoly = New Couches.MyPolygone
                mPoly.Identifiant = AddID.Text
                mPoly.Parent = mPolys
                mPoly.ParentCarte = mPolys.Carte
                mPoly.IsDessine = True
                mPolys.AddIfNotExist(mPoly)
            Else
                MsgBox("Un polygone doit posséder au minimum 3 points.", MsgBoxStyle.Information, "Information")
                Return False
            End If
        End If
        If Me.mSelPoints.Count > 2 Then
            ' Closes the ring when the last point differs from the first under EqualsRound at 3:
            ' A, B, C becomes A, B, C, A, while a list already ending on A stays as it is.
            If mSelPoints(0).EqualsRound(mSelPoints(mSelPoints.Count - 1), 3) = False Then
                mSelPoints.Add(mSelPoints(0).Clone)
            End If
            mPoly.mPts.Item(NumeroZone.ToString).mOp = Me.mSelPoints.Clone()
            mPoly.mPts(NumeroZone.ToString).CalculCentre()
            ' Marked drawn first: the polygon keeps the new points, which RecalculBounds would
            ' reload from the file, and its bounds are taken from them.
            mPoly.IsDessine = True
            mPoly.Bounds = mPoly.mPts.GetBounds
            ' Rebuilding the quadtree lets GetPolysPoint find the new outline.
            mPolys.ReBuildSpatialIndex()
            ' ReInitLID and the ListeID assignment run under IsLock so the list's change handler
            ' does not reload a polygon; the previous lock state is restored afterwards.
            Dim WasLocked As Boolean = IsLock
            IsLock = True
            ReInitLID()

            ListeID.Text = AddID.Text
            IsLock = WasLocked
            ' On success the edit list and mPoly are reset, so the next clicks start a new
            ' outline.
            Me.mSelPoints.Clear()
            mPoly = Nothing
            OpenPolyPoints()
            Redraw()
        End If
        Return True
    End Function


    ''' <summary>
    ''' Changing zone first saves the current outline under the old ActiveZone, which Finalisation
    ''' reads before it is updated, then loads the new zone; swapping these steps would write the
    ''' old points into the new zone. IsLock stops the control updates made meanwhile from
    ''' re-entering.
    ''' </summary>
    Private Sub NumZone_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumZone.ValueChanged
        If Me.IsLock Then Return
        IsLock = True
        mPoly = DirectCast(mPolys.Item(AddID.Text), Couches.MyPolygone)
        ' A new polygon is saved too once it has an identifier and 3 points, so its drawing is
        ' kept under the zone it was drawn in.
        If mPoly IsNot Nothing OrElse (AddID.Text <> "" AndAlso mSelPoints.Count > 2) Then
            Finalisation()
        End If
        ActiveZone = System.Convert.ToInt32(NumZone.Value)
        ReChargePoly()
        IsLock = False
    End Sub

    ''' <summary>
    ''' Sets the exclusion flag of the active zone after recalculating its point bounds, then
    ''' repaints.
    ''' </summary>
    Private Sub IsExclude_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsExclude.CheckedChanged
        If Me.IsLock Then Return
        If mPoly IsNot Nothing AndAlso mPoly.mPts.ZoneExiste(ActiveZone.ToString) Then
            mPoly.mPts(ActiveZone.ToString).mOp.CalculBounds()
            mPoly.mPts(ActiveZone.ToString).IsExclude = IsExclude.Checked
            mCC.P.Invalidate()
        End If

    End Sub

    ''' <summary>
    ''' Typing an identifier that exists loads that polygon's first zone; one that does not exist
    ''' empties the edit list, so a new polygon's identifier should be typed before its points are
    ''' drawn. The whole body runs under IsLock, so setting ListeID and NumZone does not trigger
    ''' their handlers.
    ''' </summary>
    Private Sub AddID_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddID.TextChanged
        If Me.IsLock Then Return
        IsLock = True
        mSelectedIndex.Clear()
        Dim poly As Couches.MyPolygone = DirectCast(mPolys.Item(Me.AddID.Text), Couches.MyPolygone)
        If Not poly Is Nothing Then
            Me.ListeID.Text = AddID.Text
            mPoly = poly
            If mPolys.IsOpenPTS = False Then mPolys.OpenPTS()
            mPoly.OpenPTS()
            mSelPoints = mPoly.mPts.Item(0).mOp.Clone()
            Me.NumZone.Value = CDec(mPoly.mPts.Item(0).mZone)
            ActiveZone = CInt(mPoly.mPts.Item(0).mZone)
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
