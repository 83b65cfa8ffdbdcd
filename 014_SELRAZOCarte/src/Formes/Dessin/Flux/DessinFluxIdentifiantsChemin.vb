' Provides a tool window for drawing and editing the path of one flow on the map by clicking.
' While a tool is active, the window takes over the map panel's mouse and paint events from
' CartesControl. Clicks edit a list of points held in real map coordinates. Each click snaps first
' to an existing point of the path being edited, then to any path point of any flow in the
' collection, and otherwise uses the raw cursor position. Buttons tagged with action names switch
' between tools. Appliquer writes the points into an existing or new flow, and Redraw recomputes
' the map, which is also done on closing.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Formes
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config
Imports Selrazo.Carte.Base
Imports Selrazo.Utilities.Dessin

Namespace Formes.Dessin.Flux
''' <summary>
''' Dialog that edits a single path at a time, kept in mSelPoints, and stores it on a MyFlu of the
''' MyFlux collection.
''' </summary>
Public Class DessinFluxIdentifiantsChemin
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Parent window whose identifier list is refreshed through ReInitLID and which is made visible
    ''' again when this window closes.
    ''' </summary>
    Private oParent As DessinFlux
    ''' <summary>
    ''' Map control; its panel P receives this window's event handlers, and its mCarte converts
    ''' between screen and real coordinates.
    ''' </summary>
    Private mCC As CartesControl
    ''' <summary>
    ''' Flow currently being edited; Nothing when a new path is being drawn, replaced by a list
    ''' selection or by Appliquer.
    ''' </summary>
    Friend mFlu As MyFlu
    ''' <summary>
    ''' Collection of flows, indexed here both by position and by identifier string.
    ''' </summary>
    Friend mFlux As MyFlux
    Private IsModif As Boolean = False
    Private ActiveZone As Integer = 0

    Private IsLock As Boolean = True
    ''' <summary>
    ''' True while this window's handlers are attached to the map panel; it keeps SetHandlers and
    ''' RemoveHandlers from adding or removing them twice.
    ''' </summary>
    Private IsHandled As Boolean = False

    ''' <summary>
    ''' Current click tool; modes ending in 1 wait for an existing point to be picked, and modes
    ''' ending in 2 wait for the position to use.
    ''' </summary>
    Private Mode As ModeEnum = ModeEnum.Aucun
    Private Enum ModeEnum
        Aucun = 0
        DessinEnCours = 1
        SupprimePoint = 2
        InsererPointBefore1 = 3
        InsererPointBefore2 = 4
        InsererPointAfter1 = 5
        InsererPointAfter2 = 6
        Deplacer1 = 7
        Deplacer2 = 8
    End Enum

    ''' <summary>
    ''' Path being edited, in real coordinates and in path order; the first point is drawn pale
    ''' turquoise, the last red and the others blue.
    ''' </summary>
    Private mSelPoints As New MyTriPointArray
    ''' <summary>
    ''' Screen position of the snap candidate under the cursor, reset on every mouse move;
    ''' DrawPoints highlights it only when both coordinates are positive.
    ''' </summary>
    Private mSelPoint As PointF
    ''' <summary>
    ''' In Deplacer2 this is the index of the point being moved; in insertion it is the neighbour
    ''' before the new point. It is set to -1 when the picked point cannot be used.
    ''' </summary>
    Private IndexPointBefore As Integer
    ''' <summary>
    ''' Index at which Insert puts the new point, so the new point lands just before the point
    ''' currently at this index.
    ''' </summary>
    Private IndexPointAfter As Integer

    ''' <summary>
    ''' Path points of every flow in mFlux, used as snap targets and drawn as small sky-blue discs.
    ''' </summary>
    Private mFluxPoints As New MyTriPointArray

    ''' <summary>
    ''' Starts with an empty path for a new flow; unlike the other constructor it sets no Owner.
    ''' When CC is Nothing no field is set.
    ''' </summary>
    Public Sub New(ByVal oP As DessinFlux, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Fs As MyFlux)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If CC IsNot Nothing Then
            oParent = oP
            mCC = CC
            mFlux = Fs
            ChargeFluxPoints()
            IsLongLat.Checked = False
            LX.Text = "X"
            LY.Text = "Y"
            Me.TopMost = True
        End If

    End Sub
    ''' <summary>
    ''' Opens on an existing flow: its path is copied into mSelPoints before the snap points of all
    ''' flows are gathered.
    ''' </summary>
    Public Sub New(ByVal oP As DessinFlux, ByVal AppliForm As Object, ByVal CC As CartesControl, ByVal Fs As MyFlux, ByVal F As MyFlu)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If CC IsNot Nothing Then
            oParent = oP
            mCC = CC
            mFlux = Fs
            mFlu = F

            ChargeFlu()
            ChargeFluxPoints()
            IsLongLat.Checked = False
            LX.Text = "X"
            LY.Text = "Y"
            Me.TopMost = True
            Me.Owner = AppliForm
        End If

    End Sub
    ''' <summary>
    ''' Fills the identifier list before clearing IsLock.
    ''' </summary>
    Private Sub DessinFluxIdentifiantsChemin_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ReInitLID()
        IsLock = False
    End Sub

    ''' <summary>
    ''' Rebuilds the identifier list from mFlux, then asks the parent to rebuild its own list so
    ''' both show the same flows.
    ''' </summary>
    Friend Sub ReInitLID()
        ListeID.Items.Clear()
        ListeID.BeginUpdate()
        For i As Integer = 0 To mFlux.Count - 1
            ListeID.Items.Add(mFlux(i).Identifiant)
        Next
        ListeID.EndUpdate()
        If oParent IsNot Nothing Then oParent.ReInitLID()
    End Sub

    ''' <summary>
    ''' Detaches this window's handlers first so the map panel gets back its own handlers, then
    ''' clears the path and recomputes the map so it no longer shows the edit overlay.
    ''' </summary>
    Private Sub DessinFluxIdentifiantsChemin_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If IsHandled Then RemoveHandlers()
        Mode = ModeEnum.Aucun
        mSelPoints.Clear()
        Redraw()
        If oParent IsNot Nothing Then
            oParent.ReInitLID()
            oParent.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' mCC.RemoveHandlers is called before attaching so the map's own mouse handling does not run
    ''' alongside these tools. The IsHandled guard keeps repeated tool buttons from attaching the
    ''' handlers again, which would run every event twice.
    ''' </summary>
    Private Sub SetHandlers()
        If IsHandled = False Then
            mCC.RemoveHandlers()
            AddHandler mCC.P.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.P_MouseDown)
            AddHandler mCC.P.MouseMove, New System.Windows.Forms.MouseEventHandler(AddressOf Me.P_MouseMove)
            AddHandler mCC.P.MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf Me.P_MouseUp)
            AddHandler mCC.P.Paint, New System.Windows.Forms.PaintEventHandler(AddressOf Me.P_Paint)
            AddHandler mCC.ZoomChanged, AddressOf ZoomChanged
            IsHandled = True
        End If
    End Sub

    ''' <summary>
    ''' RemoveHandler with a new delegate still detaches the handler, because Visual Basic matches
    ''' delegates by target and method. Afterwards the map control's own handlers are restored.
    ''' </summary>
    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.P.MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf Me.P_MouseDown)
            RemoveHandler mCC.P.MouseMove, New System.Windows.Forms.MouseEventHandler(AddressOf Me.P_MouseMove)
            RemoveHandler mCC.P.MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf Me.P_MouseUp)
            RemoveHandler mCC.P.Paint, New System.Windows.Forms.PaintEventHandler(AddressOf Me.P_Paint)
            RemoveHandler mCC.ZoomChanged, AddressOf ZoomChanged
            mCC.SetHandlers()
            IsHandled = False
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' No action is taken on press; every edit happens on button release in P_MouseUp.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Mode = ModeEnum.DessinEnCours Then
            End If
        End If
    End Sub

    ''' <summary>
    ''' Acts on left-button release according to Mode; every position is converted to real
    ''' coordinates with GetReelCoordonneesFromPTPBox before it is stored.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Exit Sub

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Mode = ModeEnum.DessinEnCours Then
                ' Snap priority is an existing path point, then a point of any flow, then the raw
                ' cursor position.
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim p As PointF = GetSelPoint(e.X, e.Y)
                    Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p)
                    mSelPoints.Add(p3)
                Else
                    Dim p As PointF = GetFluxPoint(e.X, e.Y)
                    ' GetFluxPoint returns the default PointF (0,0) when nothing is hit, so (0,0)
                    ' here means no snap target.
                    If Not (p.X = 0 And p.Y = 0) Then
                        Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p)
                        mSelPoints.Add(p3)
                    Else
                        Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New PointF(e.X, e.Y))
                        mSelPoints.Add(p3)
                    End If
                End If
            ElseIf Mode = ModeEnum.SupprimePoint Then
                If IsOnSelPoint(e.X, e.Y) Then
                    RemoveSelPoint(e.X, e.Y)
                End If
            ElseIf Mode = ModeEnum.Deplacer1 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    IndexPointBefore = GetSelPointIndex(e.X, e.Y)
                    Mode = ModeEnum.Deplacer2
                    mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
                End If
            ElseIf Mode = ModeEnum.Deplacer2 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim p As PointF = GetSelPoint(e.X, e.Y)
                    Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p)
                    mSelPoints(IndexPointBefore) = p3
                    Mode = ModeEnum.Deplacer1
                    mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
                Else
                    Dim p As PointF = GetFluxPoint(e.X, e.Y)
                    If Not (p.X = 0 And p.Y = 0) Then
                        Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p)
                        mSelPoints(IndexPointBefore) = p3
                        Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
                    Else
                        Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New PointF(e.X, e.Y))
                        mSelPoints(IndexPointBefore) = p3
                        Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim p As PointF = GetSelPoint(e.X, e.Y)
                    Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p)
                    Insert(p3)
                    Mode = ModeEnum.DessinEnCours
                Else
                    Dim p As PointF = GetFluxPoint(e.X, e.Y)
                    If Not (p.X = 0 And p.Y = 0) Then
                        Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p)
                        Insert(p3)
                        Mode = ModeEnum.DessinEnCours
                    Else
                        Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New PointF(e.X, e.Y))
                        Insert(p3)
                        Mode = ModeEnum.DessinEnCours
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointAfter1 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    IndexPointAfter = GetSelPointIndex(e.X, e.Y) + 1
                    If IndexPointAfter = mSelPoints.Count Then
                        IndexPointAfter = -1
                        LANGMESSAGES.GetAvertissement("Carte.151")
                    Else
                        IndexPointBefore = IndexPointAfter - 1
                        Mode = ModeEnum.InsererPointAfter2
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointBefore1 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    IndexPointBefore = GetSelPointIndex(e.X, e.Y) - 1
                    If IndexPointBefore < 0 Then
                        IndexPointBefore = -1
                        LANGMESSAGES.GetAvertissement("Carte.151")
                    Else
                        IndexPointAfter = IndexPointBefore + 1
                        Mode = ModeEnum.InsererPointBefore2
                    End If
                End If
            End If
        End If
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' On every move the mode label and the map's position panel are refreshed, then the snap
    ''' highlight is found. In Deplacer2 the chosen point follows the cursor live, using the same
    ''' snap priority as a click.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        AfficheMode()
        mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
        ' Resetting to the default PointF gives (0,0), which DrawPoints treats as no highlight.
        mSelPoint = Nothing
        If Mode = ModeEnum.DessinEnCours Or Mode = ModeEnum.InsererPointAfter1 Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 Or Mode = ModeEnum.InsererPointBefore2 Then
            If IsOnSelPoint(e.X, e.Y) Then
                mSelPoint = GetSelPoint(e.X, e.Y)
                mCC.P.Invalidate()
                Exit Sub
            Else
                Dim p As PointF = GetFluxPoint(e.X, e.Y)
                If Not (p.X = 0 And p.Y = 0) Then
                    mSelPoint = GetFluxPoint(e.X, e.Y)
                    mCC.P.Invalidate()
                    Exit Sub
                End If
            End If
        ElseIf Mode = ModeEnum.Deplacer2 Then
            If IsOnSelPoint(e.X, e.Y) Then
                Dim p1 As PointF = GetSelPoint(e.X, e.Y)
                Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p1)
                mSelPoints(IndexPointBefore) = p3
            Else
                Dim p As PointF = GetFluxPoint(e.X, e.Y)
                If Not (p.X = 0 And p.Y = 0) Then
                    Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(p)
                    mSelPoints(IndexPointBefore) = p3
                Else
                    Dim p3 As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New PointF(e.X, e.Y))
                    mSelPoints(IndexPointBefore) = p3
                End If
            End If
        End If
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Shows the current tool in Label1; the two-step modes share wording between their insertion
    ''' and move variants.
    ''' </summary>
    Private Sub AfficheMode()
        Select Case Mode
            Case ModeEnum.Aucun : Label1.Text = "Aucune action"
            Case ModeEnum.DessinEnCours : Label1.Text = "Dessin en cours"
            Case ModeEnum.SupprimePoint : Label1.Text = "Suppression de point"
            Case ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1 : Label1.Text = "Sélectionnez un point"
            Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2 : Label1.Text = "Positionnez un point"
            Case ModeEnum.Deplacer1 : Label1.Text = "Sélectionnez un point"
            Case ModeEnum.Deplacer2 : Label1.Text = "Positionnez le point"
        End Select
    End Sub

    ''' <summary>
    ''' The point is inserted only when IndexPointAfter is below Count. The first insertion step
    ''' always leaves it between 1 and Count-1 before Mode reaches the second step.
    ''' </summary>
    Private Sub Insert(ByVal Pt As MyTriPoint)
        If IndexPointAfter < mSelPoints.Count Then
            mSelPoints.Insert(IndexPointAfter, Pt)
        End If
    End Sub

    ''' <summary>
    ''' Repaints so screen positions are recomputed from real coordinates at the new zoom.
    ''' </summary>
    Private Sub ZoomChanged()
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Gathers the path points of every flow, including the one being edited. Points are added
    ''' without bounds updates, and the bounds are computed once at the end.
    ''' </summary>
    Private Sub ChargeFluxPoints()
        mFluxPoints.Clear()
        Dim fl As MyFlu
        For i As Integer = 0 To mFlux.Count - 1
            fl = mFlux(i)
            If fl.PtsChemin IsNot Nothing Then
                For j As Integer = 0 To fl.PtsChemin.Length - 1
                    mFluxPoints.AddSansBounds(fl.PtsChemin(j))
                Next
            End If
        Next
        mFluxPoints.CalculBounds()
    End Sub

    ''' <summary>
    ''' Replaces mSelPoints with the points of mFlu's path. When mFlu or its path is Nothing the
    ''' current points are left as they are, whereas ReChargeFlu clears them first.
    ''' </summary>
    Private Sub ChargeFlu()
        If mFlu IsNot Nothing AndAlso mFlu.PtsChemin IsNot Nothing Then
            Dim pa As MyTriPointArray = mFlu.PtsChemin
            mSelPoints.Clear()
            For i As Integer = 0 To pa.Length - 1
                mSelPoints.AddSansBounds(pa(i))
            Next
            mSelPoints.CalculBounds()
            mCC.P.Invalidate()
        End If
    End Sub

    Private Sub ReChargeFlu()
        mSelPoints.Clear()
        If mFlu IsNot Nothing AndAlso mFlu.PtsChemin IsNot Nothing Then
            Dim pa As MyTriPointArray = mFlu.PtsChemin
            For i As Integer = 0 To pa.Length - 1
                mSelPoints.AddSansBounds(pa(i))
            Next
            mSelPoints.CalculBounds()
            mCC.P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests a 4x4 pixel box around each point's screen position, and the first match in list
    ''' order wins. For a point at (100.4, 50.6) the box starts at (98, 49) after rounding, so x 98
    ''' to 101 and y 49 to 52 hit. With no match the function ends without Return and yields (0,0).
    ''' </summary>
    Private Function GetFluxPoint(ByVal x As Integer, ByVal y As Integer) As PointF
        For i As Integer = 0 To mFluxPoints.Count - 1
            Dim pt As MyTriPoint = mFluxPoints(i)
            Dim p As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(pt)
            Dim rec As New System.Drawing.Rectangle(p.X - 2, p.Y - 2, 4, 4)
            If rec.Contains(x, y) Then
                Return New PointF(p.X, p.Y)
            End If
        Next
    End Function

    ''' <summary>
    ''' Same 4x4 box test over the edited path; with no match it yields the Boolean default False.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim p3 As MyTriPoint = mSelPoints(i)
            Dim p As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(p3)
            Dim rec As New System.Drawing.Rectangle(p.X - 2, p.Y - 2, 4, 4)
            If rec.Contains(x, y) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the screen position of the first hit path point, so a click snaps exactly onto it;
    ''' callers check IsOnSelPoint first because a miss yields (0,0).
    ''' </summary>
    Private Function GetSelPoint(ByVal x As Integer, ByVal y As Integer) As PointF
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim p3 As MyTriPoint = mSelPoints(i)
            Dim p As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(p3)
            Dim rec As New System.Drawing.Rectangle(p.X - 2, p.Y - 2, 4, 4)
            If rec.Contains(x, y) Then
                Return New PointF(p.X, p.Y)
            End If
        Next
    End Function

    ''' <summary>
    ''' A miss yields the Integer default 0, which cannot be told apart from the first point, so
    ''' callers only use it after IsOnSelPoint returned True.
    ''' </summary>
    Private Function GetSelPointIndex(ByVal x As Integer, ByVal y As Integer) As Integer
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim p3 As MyTriPoint = mSelPoints(i)
            Dim p As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(p3)
            Dim rec As New System.Drawing.Rectangle(p.X - 2, p.Y - 2, 4, 4)
            If rec.Contains(x, y) Then
                Return i
            End If
        Next
    End Function

    ''' <summary>
    ''' Scans from the end so that, when points overlap, the one with the highest index is removed;
    ''' the loop stops after one removal per click.
    ''' </summary>
    Private Sub RemoveSelPoint(ByVal x As Integer, ByVal y As Integer)
        For i As Integer = mSelPoints.Count - 1 To 0 Step -1
            Dim p3 As MyTriPoint = mSelPoints(i)
            Dim p As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(p3)
            Dim rec As New System.Drawing.Rectangle(p.X - 2, p.Y - 2, 4, 4)
            If rec.Contains(x, y) Then
                mSelPoints.RemoveAt(i)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Painting order puts the map underneath, then the snap points of all flows, then the edited
    ''' path and its markers on top.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        mCC.mCarte.Draw(e.Graphics)
        DrawFluxPoints(e.Graphics)
        DrawPoints(e.Graphics)
    End Sub

    ''' <summary>
    ''' Each flow point is drawn as a 6x6 disc centred on its screen position.
    ''' </summary>
    Private Sub DrawFluxPoints(ByVal g As Graphics)
        Dim PU As New Selrazo.Utilities.Dessin.MyPuce() : PU.Back.Interieur.Col1 = Color.SkyBlue : PU.Back.Interieur.IsDegrade = True : PU.Back.Interieur.BackDegrade = 1
        PU.Back.Interieur.IsBack = True : PU.Back.Bord.Color1 = Color.Brown : PU.Back.Bord.IsBord = True

        If mFluxPoints.Count > 0 Then
            Dim pt As MyTriPoint
            For i As Integer = 0 To mFluxPoints.Count - 1
                pt = mFluxPoints(i)
                Dim p As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(pt)
                Dim rec As New System.Drawing.Rectangle(p.X - 3, p.Y - 3, 6, 6)
                PU.Back.Interieur.DrawDisque(g, rec) : PU.Back.Bord.DrawDisque(g, rec)

            Next
        End If
    End Sub

    ''' <summary>
    ''' Path points are 8x8 discs joined by blue segments to the previous point. A single-point path
    ''' takes the first-point colour because the i = 0 test comes first.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim PU As New Selrazo.Utilities.Dessin.MyPuce : PU.Back.Interieur.Col1 = Color.Red : PU.Back.Interieur.IsDegrade = True
        PU.Back.Interieur.BackDegrade = 1 : PU.Back.Interieur.IsBack = True : PU.Back.Bord.Color1 = Color.Orange : PU.Back.Bord.IsBord = True
        If mSelPoints.Count > 0 Then
            Dim pt As MyTriPoint
            For i As Integer = 0 To mSelPoints.Count - 1
                pt = mSelPoints(i)
                Dim p As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(pt)
                Dim rec As New System.Drawing.Rectangle(p.X - 4, p.Y - 4, 8, 8)
                If i = 0 Then
                    PU.Back.Interieur.Col1 = Color.PaleTurquoise
                ElseIf i = mSelPoints.Count - 1 Then
                    PU.Back.Interieur.Col1 = Color.Red
                Else
                    PU.Back.Interieur.Col1 = Color.Blue
                End If
                PU.Back.Interieur.DrawDisque(g, rec) : PU.Back.Bord.DrawDisque(g, rec)
                If i > 0 Then
                    Dim ptbefore As MyTriPoint = mSelPoints(i - 1)
                    Dim pBefore As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(ptbefore)
                    g.DrawLine(Pens.Blue, pBefore.X, pBefore.Y, p.X, p.Y)
                End If
            Next
        End If
        ' The snap candidate gets a larger 10x10 disc; a candidate on the panel's left or top
        ' edge, with coordinate 0, is not highlighted.
        If mSelPoint.X > 0 And mSelPoint.Y > 0 Then
            Dim rec As New System.Drawing.Rectangle(mSelPoint.X - 5, mSelPoint.Y - 5, 10, 10)
            PU.Back.Interieur.Col1 = Color.LightGoldenrodYellow
            PU.Back.Interieur.DrawDisque(g, rec) : PU.Back.Bord.DrawDisque(g, rec)
        End If

        ' During an insertion the two neighbours are ringed with 16x16 discs, purple after and
        ' green before, so the new point's place is visible.
        If Mode = ModeEnum.InsererPointAfter1 Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 Or Mode = ModeEnum.InsererPointBefore2 Then
            If Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then
                If IndexPointAfter > -1 AndAlso IndexPointAfter < mSelPoints.Count Then
                    Dim ptAfter As MyTriPoint = mSelPoints(IndexPointAfter)
                    Dim pAfter As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(ptAfter)
                    Dim rec As New System.Drawing.Rectangle(pAfter.X - 8, pAfter.Y - 8, 16, 16)
                    PU.Back.Interieur.Col1 = Color.Purple
                    PU.Back.Interieur.DrawDisque(g, rec) : PU.Back.Bord.DrawDisque(g, rec)
                End If
                If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                    Dim ptBefore As MyTriPoint = mSelPoints(IndexPointBefore)
                    Dim pBefore As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(ptBefore)
                    Dim rec As New System.Drawing.Rectangle(pBefore.X - 8, pBefore.Y - 8, 16, 16)
                    PU.Back.Interieur.Col1 = Color.Green
                    PU.Back.Interieur.DrawDisque(g, rec) : PU.Back.Bord.DrawDisque(g, rec)
                End If
            End If
        End If
        ' While moving, the point being dragged is ringed in green.
        If Mode = ModeEnum.Deplacer2 Then
            If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                Dim ptBefore As MyTriPoint = mSelPoints(IndexPointBefore)
                Dim pBefore As PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(ptBefore)
                Dim rec As New System.Drawing.Rectangle(pBefore.X - 8, pBefore.Y - 8, 16, 16)
                PU.Back.Interieur.Col1 = Color.Green
                PU.Back.Interieur.DrawDisque(g, rec) : PU.Back.Bord.DrawDisque(g, rec)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs a two-step progress bar around the recomputation. The collection is linked to the map
    ''' before RedrawIABase if it has no map yet, then the final map bitmap is rebuilt.
    ''' </summary>
    Private Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        If mFlux.Carte Is Nothing Then
            mFlux.SetParentCarte(mCC.mCarte)
        End If
        mFlux.RedrawIABase()
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Looks up the flow by the list's text and loads its path for editing; an unknown identifier
    ''' leaves mFlu and the points unchanged.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        Dim z As MyFlu = mFlux(ListeID.Text)
        If z IsNot Nothing Then
            mFlu = z
            ChargeFlu()
        End If
    End Sub

    ''' <summary>
    ''' Deletes the flow named in AddID, not the list selection. It then refreshes both lists and
    ''' the snap points, and recomputes the map.
    ''' </summary>
    Private Sub SupprimerFlux()
        If AddID.Text <> "" AndAlso mFlux.ItemExiste(AddID.Text) Then
            mFlux.Remove(AddID.Text)
            ReInitLID()
            ChargeFluxPoints()
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Shared by eight buttons and dispatched on each button's Tag string. Insertion needs at least
    ''' 2 points and moving needs at least 1, otherwise a warning is shown and the mode stays
    ''' unchanged. C_NORMAL detaches the handlers and gives the panel back to the map.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverGradientButton9.Click, HoverGradientButton8.Click, HoverGradientButton7.Click, HoverGradientButton6.Click, HoverGradientButton11.Click, HoverGradientButton10.Click, HoverGradientButton2.Click, HGButton118.Click
        Dim b As Selrazo.Windows.Forms.HoverGradientButton = sender
        Dim s As String = b.Tag.ToString
        If s = "C_NORMAL" Then
            Mode = ModeEnum.Aucun
            mCC.P.Cursor = System.Windows.Forms.Cursors.Default
            RemoveHandlers()
            AfficheMode()
            mCC.P.Invalidate()
        ElseIf s = "C_DESSIN" Then
            Mode = ModeEnum.DessinEnCours
            mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
            SetHandlers()
            AfficheMode()
            mCC.P.Invalidate()
        ElseIf s = "C_INSERTAV" Then
            If mSelPoints.Count > 1 Then
                Mode = ModeEnum.InsererPointBefore1
                mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
                SetHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            Else
                LANGMESSAGES.GetAvertissement("Carte.153")
            End If
        ElseIf s = "C_INSERTAP" Then
            If mSelPoints.Count > 1 Then
                Mode = ModeEnum.InsererPointAfter1
                mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
                SetHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            Else
                LANGMESSAGES.GetAvertissement("Carte.153")
            End If
        ElseIf s = "C_DEPLACER" Then
            If mSelPoints.Count > 0 Then
                Mode = ModeEnum.Deplacer1
                mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
                SetHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            Else
                LANGMESSAGES.GetAvertissement("Carte.154")
            End If
        ElseIf s = "C_SUPPRPT" Then
            Mode = ModeEnum.SupprimePoint
            mCC.P.Cursor = System.Windows.Forms.Cursors.Cross
            SetHandlers()
            AfficheMode()
            mCC.P.Invalidate()
        ElseIf s = "C_SUPPRFLUX" Then
            SupprimerFlux()
            mCC.P.Invalidate()
        ElseIf s = "C_AJOUTER" Then
            ' After a successful apply the path is emptied and the snap points are reloaded, so
            ' the stored path becomes a snap target; the current tool stays active.
            If Appliquer() Then
                mSelPoints.Clear()
                ChargeFluxPoints()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False with a message, changing nothing, when the identifier is empty or the path has
    ''' fewer than 2 points. Otherwise it picks the target flow, replaces its path with the current
    ''' points and recomputes the map.
    ''' </summary>
    Private Function Appliquer() As Boolean
        If AddID.Text = "" Then
            MsgBox("Vous attribuer un identifiant au flux.", MsgBoxStyle.Information, "Information") : Return False
        End If
        'Appliquer les modifs
        If mSelPoints.Count <= 1 Then
            MsgBox("Un flux doit posséder au minimum 2 points.", MsgBoxStyle.Information, "Information") : Return False
        End If
        ' With no current flow, an existing identifier has its path replaced, and an unknown
        ' identifier creates a new flow. When the typed identifier differs from the current
        ' flow's, the flow with that identifier is used or a new one is made, and the current one
        ' keeps its path.
        If mFlu Is Nothing Then
            If mFlux.ItemExiste(AddID.Text) Then
                mFlu = mFlux(AddID.Text) : mFlu.IsDessine = True
            Else
                mFlu = New MyFlu : mFlu.Identifiant = AddID.Text : mFlu.IsDessine = True
                mFlux.AddIfNotExist(mFlu)
                ReInitLID()
            End If
        Else
            If mFlu.Identifiant <> AddID.Text Then
                If mFlux.ItemExiste(AddID.Text) Then
                    mFlu = mFlux(AddID.Text) : mFlu.IsDessine = True
                Else
                    mFlu = New MyFlu : mFlu.Identifiant = AddID.Text : mFlu.IsDessine = True
                    mFlux.AddIfNotExist(mFlu)
                    ReInitLID()
                End If
            End If
        End If
        ' The target's path is replaced by a new array filled in mSelPoints order; none of the
        ' flow's previous points are kept.
        mFlu.PtsChemin = New MyTriPointArray
        For i As Integer = 0 To mSelPoints.Count - 1
            mFlu.PtsChemin.Add(mSelPoints(i))
        Next
        mFlu.IsDessine = True
        'Sélection
        ListeID.Text = ""
        'Réaliser le calcul
        Redraw()
        Return True
    End Function

End Class
End Namespace
