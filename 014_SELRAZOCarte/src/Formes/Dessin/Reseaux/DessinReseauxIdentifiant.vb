' Provides a tool window for drawing or editing the points of one network in a network layer, one
' zone at a time. While it is active it takes over the map panel's mouse, paint and zoom events.
' Left clicks build an ordered draft of points that snaps to points already in the draft or to
' points of other networks. The buttons switch among modes that add, insert, move or delete
' points, and the mode decides what P_MouseUp does and what DrawPoints highlights. The draft is
' written into the network only by Finalisation, which runs on a zone change, on the finalise
' button or on OK; IsLock keeps the zone, list and identifier events from firing while code is
' changing those controls itself.
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Dessin.Reseaux
Public Class DessinReseauxIdentifiant
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Each phase-1 mode waits for a click on a draft point; P_MouseUp then switches to the
    ''' matching phase-2 mode, which places the new or moved point.
    ''' </summary>
    Private Enum ModeEnum As Integer
        Aucun               ' Le mode par défaut, aucune action ne peut être executée
        DessinEnCours       ' Le mode standard, on clique sur la carte pour créer et ajouter des points
        SupprimePoint       ' Mode pour éffacer un point
        InsererPointBefore1 ' Mode pour insérer un point avant un point existant, selection du point
        InsererPointBefore2 ' Mode pour insérer un point avant un point existant, positionnement du point
        InsererPointAfter1  ' Mode pour insérer un point après un point existant, selection du point
        InsererPointAfter2  ' Mode pour insérer un point après un point existant, positionnement du point
        Deplacer1           ' Mode pour déplacer un point, selection
        Deplacer2           ' Mode pour déplacer un point, positionnement sur un endroit vide de la carte
    End Enum

    ''' <summary>
    ''' Optional parent window; when it is set, it is refreshed and shown again when this window
    ''' closes.
    ''' </summary>
    Private oParent As DessinReseaux
    Private mCC As CartesControl
    Friend mReseau As Carte.Couches.MyReseau
    ''' <summary>
    ''' Ordered working copy of the points being drawn; the network itself changes only when
    ''' Finalisation copies this array into a zone.
    ''' </summary>
    Private mSelPoints As New MyTriPointArray()
    ''' <summary>
    ''' Point under the cursor, drawn as a highlight; P_MouseMove resets it on every move and sets
    ''' it again only in drawing and insert modes.
    ''' </summary>
    Private mSelPoint As MyTriPoint
    ''' <summary>
    ''' In insert phase 2 these are the indexes of the two draft points on either side of the new
    ''' point; in move mode IndexPointBefore is the index of the point being moved.
    ''' </summary>
    Private IndexPointBefore As Integer
    Private IndexPointAfter As Integer
    ''' <summary>
    ''' Every point of the map, filled only while IsAllPoints is True (C_CHARGER, and ZoomChanged
    ''' refreshes it).
    ''' </summary>
    Private mAllPoints As New MyTriPointArray()
    ''' <summary>
    ''' Networks returned by the last quad-tree query in GetReseauxPoint; DrawReseauxPoints draws
    ''' only their points, so the blue points shown belong to networks near the last hovered or
    ''' clicked position.
    ''' </summary>
    Private mReseauxPoints As List(Of IQuadObject)
    Private mReseaux As Couches.MyReseaux

    Private IsAllPoints As Boolean = False
    ''' <summary>
    ''' Starts True so that control events raised during construction are ignored; the constructors
    ''' clear it at their end, and each handler sets it again while it changes other controls.
    ''' </summary>
    Private IsLock As Boolean = True
    ''' <summary>
    ''' True when a given network is being edited; it hides the identifier controls and turns
    ''' ReInitLID into a no-op.
    ''' </summary>
    Private IsModif As Boolean = False
    Private Mode As ModeEnum = ModeEnum.DessinEnCours
    ''' <summary>
    ''' Zone number the draft belongs to; mPts is indexed by its string form, so zone 3 is looked up
    ''' as "3".
    ''' </summary>
    Private ActiveZone As Integer = 0
    ''' <summary>
    ''' True while this window, not the map control, handles the panel's mouse, paint and zoom
    ''' events.
    ''' </summary>
    Friend IsHandled As Boolean = False

    Public Sub New(ByVal oP As DessinReseaux, ByVal AppliForm As Object,
                     ByVal CC As CartesControl, ByVal Reseaux As Couches.MyReseaux)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        oParent = oP
        mCC = CC
        mReseaux = Reseaux
        ' The collection's points are opened first, then each network's points, so that hit tests
        ' and drawing can read mPts.
        mReseaux.OpenPTS()
        OpenReseauxPoints()
        Me.TopMost = True
        Me.Owner = AppliForm
        IsLock = False
    End Sub

    Public Sub New(ByVal oP As DessinReseaux, ByVal AppliForm As System.Windows.Forms.Form,
                   ByVal CC As CartesControl, ByVal Reseaux As Couches.MyReseaux, ByVal Reseau As Couches.MyReseau)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If CC IsNot Nothing Then
            ' Runs only with a map control; without one nothing is set and IsLock stays True, so
            ' the zone, list and identifier events ignore every change.
            oParent = oP
            mCC = CC
            mReseaux = Reseaux
            mReseau = Reseau
            IsModif = True
            mReseaux.OpenPTS()
            OpenReseauxPoints()
            ' Edit mode: the network's first zone is copied into the draft and its zone and
            ' identifier are shown.
            ChargeReseau()
            Me.TopMost = True
            Me.Owner = AppliForm
            IsLock = False
        End If
    End Sub

    Public Sub New(ByVal AppliForm As System.Windows.Forms.Form, ByVal CC As CartesControl, ByVal Reseaux As Couches.MyReseaux)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If CC IsNot Nothing Then
            mCC = CC
            mReseaux = Reseaux
            mReseaux.OpenPTS()
            OpenReseauxPoints()
            Me.TopMost = True
            Me.Owner = AppliForm
            IsLock = False
        End If
    End Sub

    Public Sub New(ByVal AppliForm As System.Windows.Forms.Form,
                   ByVal CC As CartesControl, ByVal Reseaux As Couches.MyReseaux, ByVal Reseau As Couches.MyReseau)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mCC = CC
        mReseaux = Reseaux
        mReseau = Reseau
        IsModif = True
        mReseaux.OpenPTS()
        OpenReseauxPoints()
        ChargeReseau()
        Me.TopMost = True
        Me.Owner = AppliForm
        IsLock = False
    End Sub

    Private Sub DessinPolygonesIdentifiant_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' In edit mode the identifier box and list are hidden, so the identifier of the network
        ' being edited can't be changed from this window.
        If IsModif Then
            Me.AddID.Visible = False
            Me.ListeID.Visible = False
            Me.Label3.Visible = False
        End If
        ReInitLID()
        Mode = ModeEnum.DessinEnCours
        ' The panel handlers are attached at load, not in the constructors, so the map keeps its
        ' own handlers until the window is shown.
        SetHandlers()
        AfficheMode()
    End Sub

    ''' <summary>
    ''' Refills the identifier list from the collection, in collection order, and has the parent do
    ''' the same; in edit mode the list is hidden and left as it is.
    ''' </summary>
    Friend Sub ReInitLID()
        If Not IsModif Then
            ListeID.Items.Clear()
            ListeID.BeginUpdate()
            Dim I As Integer
            For I = 0 To mReseaux.Count - 1
                ListeID.Items.Add(mReseaux.Item(I).Identifiant)
            Next
            ListeID.EndUpdate()
            If oParent IsNot Nothing Then
                oParent.ReInitLID()
            End If
        End If
    End Sub

    Private Sub DessinPolygones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If IsHandled Then
            ' The panel is handed back to the map control before the points are closed, so no
            ' handler here runs on closed data.
            RemoveHandlers()
        End If

        ' The collection's points and then each network's points are closed, reversing the OpenPTS
        ' calls made in the constructors and in OpenReseauxPoints.
        mReseaux.ClosePTS()
        Dim mR As Carte.Couches.MyReseau
        For Each mR In mReseaux
            mR.ClosePTS()
        Next
        Mode = ModeEnum.Aucun
        mSelPoints.Clear()
        ' Rebuilds the layer image so that networks changed or removed here show on the map after
        ' the window is gone.
        Redraw()
        If oParent IsNot Nothing Then
            oParent.ReInitLID()
            oParent.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Routes the panel's mouse, paint and zoom events to this window; IsHandled stops a second
    ''' subscription when several buttons call it in turn.
    ''' </summary>
    Private Sub SetHandlers()
        If Not IsHandled Then
            ' The map control's own handlers are removed first so that a click is not handled by
            ' both.
            mCC.RemoveHandlers()

            AddHandler mCC.P.MouseDown, AddressOf P_MouseDown
            AddHandler mCC.P.MouseMove, AddressOf P_MouseMove
            AddHandler mCC.P.MouseUp, AddressOf P_MouseUp
            AddHandler mCC.P.Paint, AddressOf P_Paint
            AddHandler mCC.ZoomChanged, AddressOf ZoomChanged
            IsHandled = True
        End If
    End Sub

    Private Sub RemoveHandlers()
        If IsHandled Then
            RemoveHandler mCC.P.MouseDown, AddressOf P_MouseDown
            RemoveHandler mCC.P.MouseMove, AddressOf P_MouseMove
            RemoveHandler mCC.P.MouseUp, AddressOf P_MouseUp
            RemoveHandler mCC.P.Paint, AddressOf P_Paint
            RemoveHandler mCC.ZoomChanged, AddressOf ZoomChanged
            ' The map control gets its own handlers back once this window's handlers are detached.
            mCC.SetHandlers()
            IsHandled = False
        End If
    End Sub

    ' Gère l'action mouseDown
    ' e.x et e.y sont les coordonnées du click en coordonnées écran par objet PTPbox
    ' le cadre de dessin étant un PTPbox, le result correspond également aux coordonnées MCcontrol sur le Panel
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Aucun Then Return
        If e.Button = MouseButtons.Left Then
            If Mode = ModeEnum.DessinEnCours Then
            End If
        End If

    End Sub

    ' Gère l'action MouseUp
    ' e.x et e.y sont les coordonnées X et Y du click en coordonnées écran par objet PTPbox
    ' le cadre de dessin étant un PTPbox, le result correspond également aux coordonnées MCcontrol sur le Panel
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Every edit happens when the left button is released; the panel is repainted at the end
        ' whatever the mode.
        If Mode = ModeEnum.Aucun Then Return
        If e.Button = MouseButtons.Left Then

            ' Snapping order: a point already in the draft, then a point of another network, else
            ' the map coordinate of the click.
            If Mode = ModeEnum.DessinEnCours Then ' Mode standard dessin des points
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Pt As MyTriPoint = GetSelPoint(e.X, e.Y)
                    ' Added as a clone, so the same location can appear twice, for example to
                    ' close a loop, and moving one copy leaves the other in place.
                    mSelPoints.Add(Pt.Clone())
                Else
                    Dim PtReseaux As MyTriPoint = GetReseauxPoint(e.X, e.Y)
                    If PtReseaux IsNot Nothing Then
                        mSelPoints.Add(PtReseaux.Clone())
                    Else
                        ' The click's panel position is converted to map coordinates, so the
                        ' stored point does not depend on the current zoom.
                        Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New Drawing.PointF(e.X, e.Y))
                        mSelPoints.Add(Pt)
                    End If
                End If
            ElseIf Mode = ModeEnum.SupprimePoint Then ' Supprimer un point
                ' When several draft points are under the cursor, RemoveSelPoint removes the last
                ' of them.
                If IsOnSelPoint(e.X, e.Y) Then
                    RemoveSelPoint(e.X, e.Y)
                End If
            ElseIf Mode = ModeEnum.Deplacer1 Then ' Déplacer 1 phase 1
                If IsOnSelPoint(e.X, e.Y) Then
                    ' Only the index is kept; until the next release, P_MouseMove moves that entry
                    ' with the cursor.
                    IndexPointBefore = GetSelPointIndex(e.X, e.Y)
                    Mode = ModeEnum.Deplacer2
                    mCC.P.Cursor = Cursors.Cross
                End If
            ElseIf Mode = ModeEnum.Deplacer2 Then ' Déplacer 1 phase 2
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim selPoint As MyTriPoint = GetSelPoint(e.X, e.Y)
                    ' Releasing on a draft point copies it into the moved entry and returns to
                    ' selection, ready for another move.
                    mSelPoints(IndexPointBefore) = selPoint.Clone()
                    Mode = ModeEnum.Deplacer1
                    mCC.P.Cursor = Cursors.Cross
                Else
                    Dim liPoint As MyTriPoint = GetReseauxPoint(e.X, e.Y)
                    ' A network point lying exactly at (0,0) is not used for snapping; the map
                    ' coordinate of the click is stored instead.
                    If liPoint IsNot Nothing AndAlso Not (liPoint.X = 0 And liPoint.Y = 0) Then
                        mSelPoints(IndexPointBefore) = liPoint.Clone()
                        Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = Cursors.Cross
                    Else
                        Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New Drawing.PointF(e.X, e.Y))
                        mSelPoints(IndexPointBefore) = Pt
                        Mode = ModeEnum.DessinEnCours
                        mCC.P.Cursor = Cursors.Cross
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then ' Insérer avant ou après phase 2
                ' Phase 2 of both insert modes uses the same snapping order as drawing; Insert
                ' puts the point at IndexPointAfter and the mode goes back to drawing.
                If IsOnSelPoint(e.X, e.Y) Then
                    Dim Point As MyTriPoint = GetSelPoint(e.X, e.Y)
                    Insert(Point.Clone())
                    Mode = ModeEnum.DessinEnCours
                Else
                    Dim PtReseaux As MyTriPoint = GetReseauxPoint(e.X, e.Y)
                    If PtReseaux IsNot Nothing Then
                        Insert(PtReseaux.Clone())
                        Mode = ModeEnum.DessinEnCours
                    Else
                        Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New Drawing.PointF(e.X, e.Y))
                        Insert(Pt)
                        Mode = ModeEnum.DessinEnCours
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointAfter1 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    ' Example: draft A, B, C. Clicking B (index 1) gives IndexPointAfter 2 and
                    ' IndexPointBefore 1, so the new point goes between B and C; clicking C gives
                    ' 3, which equals Count, so a warning is shown and the mode stays in phase 1.
                    IndexPointAfter = GetSelPointIndex(e.X, e.Y) + 1
                    If IndexPointAfter = mSelPoints.Count Then
                        IndexPointAfter = -1
                        Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.151")
                    Else
                        IndexPointBefore = IndexPointAfter - 1
                        Mode = ModeEnum.InsererPointAfter2
                    End If
                End If
            ElseIf Mode = ModeEnum.InsererPointBefore1 Then
                If IsOnSelPoint(e.X, e.Y) Then
                    ' Example: draft A, B, C. Clicking B (index 1) gives IndexPointBefore 0 and
                    ' IndexPointAfter 1, so the new point is inserted at 1, between A and B;
                    ' clicking A gives -1, so a warning is shown and the mode stays in phase 1.
                    IndexPointBefore = GetSelPointIndex(e.X, e.Y) - 1
                    If IndexPointBefore < 0 Then
                        IndexPointBefore = -1
                        Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.152")
                    Else
                        IndexPointAfter = IndexPointBefore + 1
                        Mode = ModeEnum.InsererPointBefore2
                    End If
                End If
            End If
        End If
        mCC.P.Invalidate()
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The label is refreshed on every move, which is how mode changes made in P_MouseUp reach
        ' it.
        AfficheMode()
        mCC.AfficheDonnesPanel(mCC.mCarte, e.X, e.Y)
        mSelPoint = Nothing
        ' In drawing and insert modes the point that a click would snap to is highlighted, using
        ' the same priority as P_MouseUp.
        If Mode = ModeEnum.DessinEnCours Or Mode = ModeEnum.InsererPointAfter1 Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 Or Mode = ModeEnum.InsererPointBefore2 Then ' Mode standard d'ajout de points
            If IsOnSelPoint(e.X, e.Y) Then
                mSelPoint = GetSelPoint(e.X, e.Y)
                mCC.P.Invalidate()
                Return
            Else
                Dim PtLib As MyTriPoint = GetReseauxPoint(e.X, e.Y)
                If PtLib IsNot Nothing Then
                    mSelPoint = GetReseauxPoint(e.X, e.Y)
                    mCC.P.Invalidate()
                    Return
                End If
            End If
        ElseIf Mode = ModeEnum.Deplacer2 Then ' déplacer 1 phase 2 - Déplacement du point
            ' Move phase 2: the moved entry follows the cursor live, snapping to draft points or
            ' network points along the way.
            If IsOnSelPoint(e.X, e.Y) Then
                Dim selPoint As MyTriPoint = GetSelPoint(e.X, e.Y)
                mSelPoints(IndexPointBefore) = selPoint.Clone()
            Else
                Dim liPoint As MyTriPoint = GetReseauxPoint(e.X, e.Y)
                If liPoint IsNot Nothing Then
                    mSelPoints(IndexPointBefore) = liPoint.Clone()
                Else
                    Dim Pt As MyTriPoint = mCC.mCarte.GetReelCoordonneesFromPTPBox(New Drawing.PointF(e.X, e.Y))
                    mSelPoints(IndexPointBefore) = Pt
                End If
            End If
        End If
        mCC.P.Invalidate()
    End Sub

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
        End Select
    End Sub

    ''' <summary>
    ''' IndexPointAfter is always the index of the existing point that the new one pushes back:
    ''' after B (index 1) it is 2, before B it is 1.
    ''' </summary>
    Private Sub Insert(ByVal Pt As MyTriPoint)
        If IndexPointAfter < mSelPoints.Count Then
            mSelPoints.Insert(IndexPointAfter, Pt)
        End If
    End Sub

    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' Drawn in layers: the map, then either every map point or the nearby network points, then
        ' the draft on top so that it stays visible.
        mCC.mCarte.Draw(e.Graphics)
        If IsAllPoints Then
            DrawAllPoints(e.Graphics)
        Else
            DrawReseauxPoints(e.Graphics)
        End If
        DrawPoints(e.Graphics)
    End Sub

    ''' <summary>
    ''' Each map point is drawn as a 6-pixel salmon disk centred on its panel position.
    ''' </summary>
    Private Sub DrawAllPoints(ByVal g As Drawing.Graphics)
        Dim P As New Utilities.Dessin.MyPuce()
        P.Back.Interieur.Col1 = Drawing.Color.LightSalmon
        P.Back.Interieur.IsDegrade = True
        P.Back.Interieur.BackDegrade = Config.IInterieur.TypeDegrade.Radial
        P.Back.Interieur.IsBack = True
        P.Back.Bord.Color1 = Drawing.Color.Brown
        P.Back.Bord.IsBord = True
        If mAllPoints.Count > 0 Then
            Dim I As Integer
            For I = 0 To mAllPoints.Count - 1
                Dim SelPt As MyTriPoint = mAllPoints.Item(I)
                Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(SelPt)
                Dim Rect As New Drawing.Rectangle(Pt.X - 3, Pt.Y - 3, 6, 6)
                P.Back.Interieur.DrawDisque(g, Rect)
                P.Back.Bord.DrawDisque(g, Rect)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws every point of every zone of the networks from the last quad-tree query as 4-pixel
    ''' sky-blue disks; nothing is drawn before the first query.
    ''' </summary>
    Private Sub DrawReseauxPoints(ByVal g As Drawing.Graphics)
        If mReseauxPoints Is Nothing Then Return
        Dim P As New Utilities.Dessin.MyPuce()
        P.Back.Interieur.Col1 = Drawing.Color.SkyBlue
        P.Back.Interieur.IsDegrade = True
        P.Back.Interieur.BackDegrade = Config.IInterieur.TypeDegrade.Radial
        P.Back.Interieur.IsBack = True
        P.Back.Bord.Color1 = Drawing.Color.Brown
        P.Back.Bord.IsBord = True
        For Z As Integer = 0 To mReseauxPoints.Count - 1
            For D As Integer = 0 To mReseauxPoints.Count - 1
                Dim Reseau As Carte.Couches.MyReseau
                Dim MS As MyTriPointArray
                Reseau = mReseauxPoints(D)
                For Q As Integer = 0 To Reseau.mPts.Count - 1
                    MS = Reseau.mPts(Q).mOp
                    For S As Integer = 0 To MS.Length - 1
                        Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(MS.Item(S))
                        Dim Rect As New Drawing.Rectangle(Pt.X - 2, Pt.Y - 2, 4, 4)
                        P.Back.Interieur.DrawDisque(g, Rect)
                        P.Back.Bord.DrawDisque(g, Rect)
                    Next
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' Draft points are drawn with their order shown by colour: the first pale turquoise, the last
    ''' red, the others blue.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Drawing.Graphics)

        Dim P As New Utilities.Dessin.MyPuce()
        P.Back.Interieur.Col1 = Drawing.Color.Red
        P.Back.Interieur.IsDegrade = True
        P.Back.Interieur.BackDegrade = Config.IInterieur.TypeDegrade.Radial
        P.Back.Interieur.IsBack = True
        P.Back.Bord.Color1 = Drawing.Color.Orange
        P.Back.Bord.IsBord = True
        If mSelPoints.Count > 0 Then
            Dim I As Integer
            For I = 0 To mSelPoints.Count - 1
                Dim SelPt As MyTriPoint = mSelPoints.Item(I)
                Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(SelPt)
                Dim Rect As New Drawing.Rectangle(Pt.X - 3, Pt.Y - 3, 6, 6)
                If I = 0 Then
                    P.Back.Interieur.Col1 = Drawing.Color.PaleTurquoise
                ElseIf I = mSelPoints.Count - 1 Then
                    P.Back.Interieur.Col1 = Drawing.Color.Red
                Else
                    P.Back.Interieur.Col1 = Drawing.Color.Blue
                End If
                P.Back.Interieur.DrawDisque(g, Rect)
                P.Back.Bord.DrawDisque(g, Rect)
                ' Each point from the second on is joined to the one before it, so the draft reads
                ' as an open polyline.
                If I > 0 Then
                    Dim Pt2 As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints.Item(I - 1))
                    g.DrawLine(Drawing.Pens.Blue, Pt2.X, Pt2.Y, Pt.X, Pt.Y)
                End If
            Next
        End If

        ' The hover highlight is drawn larger (8 pixels) than the draft points so that it shows on
        ' top of them.
        If mSelPoint IsNot Nothing Then
            Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoint)
            Dim Rect As New Drawing.Rectangle(Pt.X - 4, Pt.Y - 4, 8, 8)
            P.Back.Interieur.Col1 = Drawing.Color.LightGoldenrodYellow
            P.Back.Interieur.DrawDisque(g, Rect)
            P.Back.Bord.DrawDisque(g, Rect)
        End If
        If Mode = ModeEnum.InsererPointAfter1 Or Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore1 Or Mode = ModeEnum.InsererPointBefore2 Then
            ' In insert phase 2 the two points that bracket the insertion get 16-pixel disks:
            ' purple for the one at IndexPointAfter, green for the one at IndexPointBefore.
            If Mode = ModeEnum.InsererPointAfter2 Or Mode = ModeEnum.InsererPointBefore2 Then
                If IndexPointAfter > -1 AndAlso IndexPointAfter < mSelPoints.Count Then
                    Dim SelPt As MyTriPoint = mSelPoints.Item(IndexPointAfter)
                    Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(SelPt)
                    Dim Rect As New Drawing.Rectangle(Pt.X - 8, Pt.Y - 8, 16, 16)
                    P.Back.Interieur.Col1 = Drawing.Color.Purple
                    P.Back.Interieur.DrawDisque(g, Rect)
                    P.Back.Bord.DrawDisque(g, Rect)
                End If
                If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                    Dim SelPt As MyTriPoint = mSelPoints.Item(IndexPointBefore)
                    Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(SelPt)
                    Dim Rect As New Drawing.Rectangle(Pt.X - 8, Pt.Y - 8, 16, 16)
                    P.Back.Interieur.Col1 = Drawing.Color.Green
                    P.Back.Interieur.DrawDisque(g, Rect)
                    P.Back.Bord.DrawDisque(g, Rect)
                End If
            End If
        End If

        ' During a move the moved point is ringed in green.
        If Mode = ModeEnum.Deplacer2 Then ' Déplacé
            If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                Dim SelPt As MyTriPoint = mSelPoints.Item(IndexPointBefore)
                Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(SelPt)
                Dim Rect As New Drawing.Rectangle(Pt.X - 8, Pt.Y - 8, 16, 16)
                P.Back.Interieur.Col1 = Drawing.Color.Green
                P.Back.Interieur.DrawDisque(g, Rect)
                P.Back.Bord.DrawDisque(g, Rect)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the whole network layer with a two-step progress bar; the parent map is set on the
    ''' collection first if it has none.
    ''' </summary>
    Private Sub Redraw()
        mCC.InitialiseProgressBar(2)
        mCC.onDemarreProgress()
        If mReseaux.Carte Is Nothing Then mReseaux.SetParentCarte(mCC.mCarte)
        mReseaux.RedrawIABase()
        mCC.mCarte.RedrawBMPFinal()
        mCC.onFinProgress()
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Zoom changes reopen any closed network points and reload all map points when they are shown,
    ''' then repaint.
    ''' </summary>
    Private Sub ZoomChanged()
        OpenReseauxPoints()
        If IsAllPoints Then
            mAllPoints = mCC.mCarte.GetAllPoints()
        End If
        mCC.P.Invalidate()
    End Sub

    ''' <summary>
    ''' Opens the points of each network that doesn't have them open, so hit tests and drawing never
    ''' read closed zones.
    ''' </summary>
    Private Sub OpenReseauxPoints()
        For Z As Integer = 0 To mReseaux.Count - 1
            Dim mR As Carte.Couches.MyReseau = mReseaux.Item(Z)
            If Not mR.IsOpenPTS Then mR.OpenPTS()
        Next
    End Sub

    ' Permet de charger le Réseau
    Private Sub ChargeReseau()
        ' Only the first zone (item 0) is loaded; ActiveZone takes that zone's number.
        If mReseau IsNot Nothing Then
            mReseau.OpenPTS()
            If mReseau.mPts.Count > 0 Then
                Dim MyOp As MyTriPointArray = mReseau.mPts.Item(0).mOp
                ActiveZone = mReseau.mPts.Item(0).mZone
                ' IsLock is set while the zone and identifier controls change, so
                ' NumZone_ValueChanged and AddID_TextChanged do not finalise or reload.
                IsLock = True
                NumZone.Value = ActiveZone
                AddID.Text = mReseau.Identifiant
                IsLock = False
                mSelPoints.Clear()
                ' The draft is a clone, so edits stay off the network until Finalisation.
                mSelPoints = mReseau.mPts.Item(0).mOp.Clone()
                mCC.P.Invalidate()
            End If
        End If
    End Sub

    ' Permet de charger le Réseau
    Private Sub ReChargeReseau()
        ' Starts from an empty draft, then loads the saved points of ActiveZone for the network
        ' named in AddID; if that zone doesn't exist yet, the draft stays empty for a new zone.
        mSelPoints.Clear()
        mSelPoints = New MyTriPointArray
        mReseau = mReseaux(AddID.Text)
        If mReseau IsNot Nothing AndAlso mReseau.mPts.ZoneExiste(ActiveZone.ToString) Then
            mSelPoints = mReseau.mPts(ActiveZone.ToString).mOp.Clone()
            mCC.P.Invalidate()
        End If
    End Sub

    ' Retourne un point d'autres réseaux ou Nothing si inexistant
    Private Function GetReseauxPoint(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        ' Tolerance is a 2 by 2 pixel box: a click at (100,50) tests panel box (99,49)-(101,51),
        ' converted to map bounds, against the quad tree and then against each point of each zone,
        ' and the first point inside wins.
        Dim Pt As Drawing.RectangleF = New Drawing.RectangleF(x - 1, y - 1, 2, 2)
        Dim cPt As MyRectangleF = mCC.mCarte.GetReelBoundsFromPTPBox(Pt)
        If mReseaux.TreeQuadIndex IsNot Nothing Then
            mReseauxPoints = mReseaux.TreeQuadIndex.Query(cPt)
            For IdxR As Integer = 0 To mReseauxPoints.Count - 1
                ' The network's own point instance is returned; callers clone it before putting it
                ' in the draft.
                Dim mR As Carte.Couches.MyReseau = mReseauxPoints.Item(IdxR)
                For IdxZ As Integer = 0 To mR.mPts.Count - 1
                    Dim mPt As MyTriPointArray = mR.mPts.Item(IdxZ).mOp
                    For IdxPt As Integer = 0 To mPt.Length - 1
                        If cPt.Contains(mPt.Item(IdxPt)) Then Return mPt.Item(IdxPt)
                    Next
                Next
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Hit test with a 4 by 4 pixel box: a point drawn at (100,50) gives Rectangle(98,48,4,4),
    ''' which contains clicks from x 98 to 101 and y 48 to 51.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal x As Integer, ByVal y As Integer) As Boolean
        For I As Integer = 0 To mSelPoints.Count - 1
            Dim Point As MyTriPoint = mSelPoints.Item(I)
            Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(Point)
            Dim Rect As New Drawing.Rectangle(Pt.X - 2, Pt.Y - 2, 4, 4)
            If Rect.Contains(x, y) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same box as IsOnSelPoint, scanning from index 0, so when points overlap the earliest one is
    ''' returned.
    ''' </summary>
    Private Function GetSelPoint(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        For I As Integer = 0 To mSelPoints.Count - 1
            Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints.Item(I))
            Dim Rect As New Drawing.Rectangle(Pt.X - 2, Pt.Y - 2, 4, 4)
            If Rect.Contains(x, y) Then
                Return mSelPoints.Item(I)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Callers use this only after IsOnSelPoint has reported a hit with the same box, so the loop
    ''' returns the index of a real point.
    ''' </summary>
    Private Function GetSelPointIndex(ByVal x As Integer, ByVal y As Integer) As Integer
        For I As Integer = 0 To mSelPoints.Count - 1
            Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints.Item(I))
            Dim Rect As New Drawing.Rectangle(Pt.X - 2, Pt.Y - 2, 4, 4)
            If Rect.Contains(x, y) Then
                Return I
            End If
        Next
        Return Nothing
    End Function

    Private Function RemoveSelPoint(ByVal x As Integer, ByVal y As Integer) As Drawing.PointF
        ' Scans from the end and removes one point only, so of several overlapping points the
        ' latest one goes.
        For I As Integer = mSelPoints.Count - 1 To 0 Step -1
            Dim Pt As Drawing.PointF = mCC.mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints.Item(I))
            Dim Rect As New Drawing.Rectangle(Pt.X - 2, Pt.Y - 2, 4, 4)
            If Rect.Contains(x, y) Then
                mSelPoints.RemoveAt(I)
                Exit For
            End If
        Next
    End Function

    Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HGButton117.Click,
            HoverGradientButton1.Click, HoverGradientButton2.Click, HoverGradientButton3.Click, HoverGradientButton4.Click,
            HoverGradientButton5.Click, HoverGradientButton6.Click, HoverGradientButton7.Click, HoverGradientButton8.Click,
            HGButton118.Click, HGButton119.Click
        ' A single handler serves every tool button, and the button's Tag string chooses the
        ' action.
        Dim mS As Selrazo.Windows.Forms.HoverGradientButton = CType(sender, Selrazo.Windows.Forms.HoverGradientButton)
        Dim I As Integer
        Select Case mS.Tag.ToString
            Case "C_CHARGER"
                ' Shows every map point instead of only the nearby network points.
                mAllPoints.Clear()
                IsAllPoints = True
                mAllPoints = mCC.mCarte.GetAllPoints()
                mCC.P.Invalidate()
            Case "C_DECHARGER"
                mAllPoints.Clear()
                IsAllPoints = False
                mCC.P.Invalidate()
            Case "C_NORMAL"
                ' Gives the panel back to the map control until another tool is chosen.
                Mode = ModeEnum.Aucun
                mCC.P.Cursor = Cursors.Default
                RemoveHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            Case "C_DESSIN"
                Mode = ModeEnum.DessinEnCours
                mCC.P.Cursor = Cursors.Cross
                SetHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            Case "C_INSERTAV"
                ' Insertion needs at least two points, because a point can only be inserted
                ' between two existing ones.
                If mSelPoints.Count > 1 Then
                    Mode = ModeEnum.InsererPointBefore1
                    mCC.P.Cursor = Cursors.Cross
                    SetHandlers()
                    AfficheMode()
                    mCC.P.Invalidate()
                Else
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                End If
            Case "C_INSERTAP"
                If mSelPoints.Count > 1 Then
                    Mode = ModeEnum.InsererPointAfter1
                    mCC.P.Cursor = Cursors.Cross
                    SetHandlers()
                    AfficheMode()
                    mCC.P.Invalidate()
                Else
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                End If
            Case "C_DEPLACER"
                ' Moving needs at least one point.
                If mSelPoints.Count > 0 Then
                    Mode = ModeEnum.Deplacer1
                    mCC.P.Cursor = Cursors.Cross
                    SetHandlers()
                    AfficheMode()
                    mCC.P.Invalidate()
                Else
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.154")
                End If
            Case "C_SUPPRPT"
                Mode = ModeEnum.SupprimePoint
                mCC.P.Cursor = Cursors.Cross
                SetHandlers()
                AfficheMode()
                mCC.P.Invalidate()
            Case "C_SUPPRZONE"
                ' Deletes the active zone from the network being edited; this needs mReseau, which
                ' is set only when editing, or after choosing or typing an existing identifier.
                If mReseau IsNot Nothing Then
                    If mReseau.mPts.ZoneExiste(ActiveZone.ToString) Then
                        mReseau.mPts.Remove(ActiveZone.ToString)
                        ' A network left with no zones is removed from the collection, and mReseau
                        ' is released.
                        If mReseau.mPts.Count = 0 Then
                            I = mReseaux.IndexOf(mReseau)
                            If I > -1 Then mReseaux.Remove(I)
                            mReseau = Nothing
                        Else
                            mReseau.mPts.CalculeBounds()
                        End If
                        mSelPoints.Clear()
                        ' The spatial index is rebuilt before the redraw so that snapping no
                        ' longer finds the deleted points.
                        mReseaux.ReBuildSpatialIndex()
                        mReseaux.RedrawIABase()
                        mCC.mCarte.RedrawBMPFinal()
                        OpenReseauxPoints()
                        mCC.P.Invalidate()
                    End If
                End If

            Case "C_FINALISER"
                ' Writes the draft into the active zone without closing the window.
                Appliquer()
            Case "C_LONGLAT"

        End Select

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Appliquer() Then
            ' Finalisation leaves mReseau set only when the network already existed and the draft
            ' had fewer than 2 points; a network with no zones is then removed.
            If mReseau IsNot Nothing AndAlso mReseau.mPts.Count = 0 Then
                mReseaux.Remove(mReseau.Identifiant)
                Redraw()
            End If
            ' Saving to file happens only for a layer marked as drawn, and only after the user
            ' confirms.
            If mReseaux.IsDessine Then
                If Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.155") = System.Windows.Forms.DialogResult.OK Then
                    mReseaux.ClosePTS()
                    mReseaux.SaveAs(mReseaux.NomCouche, mCC.mCarte, False, True)
                End If
            End If
            ' If Appliquer returns False, the window stays open so the draft can be finished.
            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' In creation mode, cancelling offers to delete the network currently selected; the window
        ' closes whether or not the user agrees.
        If Not IsModif AndAlso mReseau IsNot Nothing Then
            If Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.157", "POLY", mReseau.Identifiant) = System.Windows.Forms.DialogResult.OK Then
                mReseaux.Remove(mReseau.Identifiant)
                Redraw()
            End If
        End If
        Me.Close()
    End Sub

    Private Function Appliquer() As Boolean
        Return Finalisation(ActiveZone)
    End Function


    ''' <summary>
    ''' Looks up the network by the identifier typed in AddID and creates and adds it when it
    ''' doesn't exist and the draft has at least 2 points; with fewer points only a new network is
    ''' refused (False).
    ''' </summary>
    Private Function Finalisation(ByVal NumeroZone As Integer) As Boolean
        mReseau = mReseaux(AddID.Text)
        If mReseau Is Nothing Then
            If mSelPoints.Count > 1 Then
                mReseau = New Carte.Couches.MyReseau
                mReseau.Identifiant = AddID.Text
                mReseau.Parent = mReseaux
                mReseau.IsDessine = True
                mReseaux.AddIfNotExist(mReseau)
            Else
                MsgBox("Un réseau doit posséder au minimum 2 points.", MsgBoxStyle.Information, "Information")
                Return False
            End If
        End If
        ' With 0 or 1 points an existing network is left unchanged and True is still returned.
        If mSelPoints.Count > 1 Then
            ' Mise à jour du réseau
            mReseau.mPts(NumeroZone.ToString).mOp = mSelPoints.Clone
            mReseau.mPts(NumeroZone.ToString).CalculCentre()
            ' Marked drawn first, so RecalculBounds takes the new points rather than reloading the file.
            mReseau.IsDessine = True
            mReseau.RecalculBounds()
            ' The spatial index is rebuilt so that GetReseauxPoint and snapping see the new
            ' bounds.
            mReseaux.ReBuildSpatialIndex()
            ReInitLID()
            ListeID.Text = AddID.Text
            OpenReseauxPoints()
            mSelPoints.Clear()
            ' The draft is emptied and mReseau released, so the next click starts a fresh draft;
            ' later code finds the network again by its identifier.
            mReseau = Nothing
            Redraw()
        End If
        Return True
    End Function

    Private Sub NumZone_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumZone.ValueChanged
        If IsLock Then Return
        IsLock = True
        mReseau = mReseaux(AddID.Text)
        If mReseau IsNot Nothing OrElse (AddID.Text <> "" AndAlso mSelPoints.Count > 1) Then
            ' The draft is saved into the old zone before ActiveZone changes. A new identifier
            ' gets its network once the draft has 2 points; a shorter draft is dropped.
            Finalisation(ActiveZone)
        End If
        ActiveZone = NumZone.Value
        ' After the switch, the new zone's saved points are loaded, or an empty draft if that zone
        ' doesn't exist yet.
        ReChargeReseau()
        IsLock = False
    End Sub

    ''' <summary>
    ''' Choosing an existing identifier loads that network's first zone; setting AddID under IsLock
    ''' keeps AddID_TextChanged from loading it a second time.
    ''' </summary>
    Private Sub ListeID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeID.SelectedIndexChanged
        If IsLock Then Return
        IsLock = True
        Dim LR As Carte.Couches.MyReseau = mReseaux(ListeID.Text)
        If LR IsNot Nothing Then
            mReseau = LR
            ' The current draft is replaced without being written; only Finalisation saves it.
            mSelPoints = mReseau.mPts.Item(0).mOp.Clone()
            AddID.Text = ListeID.Text
            NumZone.Value = mReseau.mPts.Item(0).mZone
            ActiveZone = mReseau.mPts.Item(0).mZone
        Else
            mReseau = Nothing
            ReInitLID()
        End If
        mCC.P.Invalidate()
        IsLock = False
    End Sub

    ''' <summary>
    ''' Typing an identifier that matches an existing network loads its first zone, opening its
    ''' points if needed.
    ''' </summary>
    Private Sub AddID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddID.TextChanged
        If IsLock Then Return
        IsLock = True
        Dim LR As Carte.Couches.MyReseau = mReseaux(AddID.Text)
        If LR IsNot Nothing Then
            ListeID.Text = AddID.Text
            mReseau = LR
            If Not mReseaux.IsOpenPTS Then mReseaux.OpenPTS()
            mReseau.OpenPTS()
            mSelPoints = mReseau.mPts.Item(0).mOp.Clone()
            NumZone.Value = mReseau.mPts.Item(0).mZone
            ActiveZone = mReseau.mPts(0).mZone
        Else
            ' Any text that matches no network empties the draft, so each keystroke of a new
            ' identifier clears the points; the identifier has to be typed before drawing.
            mReseau = Nothing
            mSelPoints.Clear()
            ReInitLID()
        End If
        mCC.P.Invalidate()
        IsLock = False
    End Sub


End Class
End Namespace
