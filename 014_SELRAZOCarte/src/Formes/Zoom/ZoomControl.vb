' A navigator panel that shows a thumbnail of the whole map with a translucent yellow box marking
' the area visible in the main map control. The thumbnail is rendered once into a bitmap from a
' transformed copy of the map, sized to fit 300 by 200 pixels. That copy turns mouse positions on
' the thumbnail back into real coordinates. Dragging the small centre square moves the box and
' translates the main map, while dragging elsewhere draws a box that becomes the new zoom extent.
' After each change, SetNewValues reads the main map's frame back into PBounds, and nothing works
' until SetCarteControl has supplied a control whose map is set.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur

Namespace Formes.Zoom
Partial Public Class ZoomControl
    Inherits UserControl
    ''' <summary>
    ''' Map control being navigated; almost every method dereferences it and its Carte, so it is
    ''' assigned through SetCarteControl.
    ''' </summary>
    Public CC As Base.Divers.ICarteControl
    ''' <summary>
    ''' Thumbnail image rebuilt by SetVignette and stretched onto P at paint time.
    ''' </summary>
    Dim mVignette As Bitmap
    ''' <summary>
    ''' Real-world bounds of the main map's visible frame; painted as the yellow box and re-centred
    ''' while the handle is dragged.
    ''' </summary>
    Dim PBounds As GeoProjections.MyRectangleF
    ''' <summary>
    ''' Map copy fitted to the thumbnail size, used to convert between thumbnail pixels and real
    ''' coordinates; disposed and replaced each time the thumbnail is rebuilt.
    ''' </summary>
    Public CsTransformed As Base.Divers.ICarte

    Public Sub New()
        InitializeComponent()
        ' User painting with double buffering lets the thumbnail and boxes repaint without flicker
        ' over a transparent background.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        Me.BackColor = System.Drawing.Color.Transparent
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AppliqueRapport()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        SetVignette(True)
    End Sub

    Private Sub Initialisation()
        Init(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Runs on Load and whenever the map drawing changes; it exits before IsInit is set when there
    ''' is no map, so painting and hovering stay inert until one exists.
    ''' </summary>
    Public Sub Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BackColor = Selrazo.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
        If CC Is Nothing Then Exit Sub
        If CC.Carte Is Nothing Then Exit Sub
        IsInit = True
        ' The factor is shown as a percentage, e.g. 1.5 becomes 150.
        Me.ZoomFactor.Text = CInt(CC.Carte.ZoomFactor * 100)
        SetVignette(False)
        SetNewValues()
    End Sub
    ''' <summary>
    ''' Rebuilds the thumbnail only when the first file of BMPFinal exists on disk; Forced makes a
    ''' MyCartes map rebuild even when nothing changed.
    ''' </summary>
    Public Sub SetVignette(ByVal Forced As Boolean)
        If TypeOf (CC.Carte) Is MyCartes Then
            Dim Cs As MyCartes = CC.Carte
            If Cs.BMPFinal.Fichier.Count > 0 Then
                If IO.File.Exists(Cs.BMPFinal.Fichier(0)) Then
                    Dim IsModif As Boolean = Forced
                    ' A GPS trace copy is always rebuilt; otherwise the thumbnail is redone only
                    ' when the main map's origin bounds differ from the copy's.
                    If CsTransformed Is Nothing Or TypeOf (CsTransformed) Is Selrazo.Carte.Couches.Traces.MyCarteGPS Then
                        IsModif = True
                    ElseIf Not CsTransformed.OrigineBounds.Equals(CC.Carte.OrigineBounds) Then
                        IsModif = True
                    End If

                    If IsModif Then
                        ' Width starts at 300 and height follows the frame ratio, capped at 200: a
                        ' 600x800 frame gives ratio 0.75, height 400, so width becomes 300*200/400
                        ' = 150 and height 200; a 2:1 frame gives 300x150.
                        Dim Ratio As Double = CC.Carte.CadreDessin.Width / CC.Carte.CadreDessin.Height
                        P.Width = 300
                        P.Height = P.Width / Ratio
                        If P.Height > 200 Then
                            P.Width = P.Width * 200 / P.Height
                            P.Height = 200
                        End If
                        ' The previous copy is disposed before being replaced so its resources are
                        ' released.
                        If CsTransformed IsNot Nothing Then
                            CsTransformed.Dispose()
                            CsTransformed = Nothing
                        End If
                        CsTransformed = Cs.GetTransformedParentForVignetteZoom(P.Width, P.Height)
                        If mVignette IsNot Nothing Then mVignette.Dispose()
                        mVignette = New Bitmap(P.Width, P.Height)
                        Dim G As Graphics = Graphics.FromImage(mVignette)
                        ' Draws the copy's bitmaps once into the thumbnail; later paints only
                        ' stretch this image.
                        CsTransformed.BmpListe.DrawGROSMovable(G, 0, 0, 0)
                        G.Dispose()
                        P.Invalidate()
                    End If
                End If
            End If
        Else
            ' Any map that is not MyCartes is treated as a GPS trace map, whose thumbnail is
            ' rebuilt on every call, sized from mCadreDessin.
            Dim Cs As Traces.MyCarteGPS = CC.Carte
            If Cs.BMPFinal.Fichier.Count > 0 Then
                If IO.File.Exists(Cs.BMPFinal.Fichier(0)) Then
                    Dim IsModif As Boolean = False

                    IsModif = True


                    If IsModif Then
                        Dim Ratio As Double = Cs.mCadreDessin.Width / Cs.mCadreDessin.Height
                        P.Width = 300
                        P.Height = P.Width / Ratio
                        If P.Height > 200 Then
                            P.Width = P.Width * 200 / P.Height
                            P.Height = 200
                        End If
                        If CsTransformed IsNot Nothing Then
                            CsTransformed.Dispose()
                            CsTransformed = Nothing
                        End If
                        CsTransformed = Cs.GetTransformedParentForVignetteZoom(P.Width, P.Height)
                        If mVignette IsNot Nothing Then mVignette.Dispose()
                        mVignette = New Bitmap(P.Width, P.Height)
                        Dim G As Graphics = Graphics.FromImage(mVignette)
                        CsTransformed.BmpListe.DrawGROSMovable(G, 0, 0, 0)
                        G.Dispose()
                        P.Invalidate()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Called after every zoom or move and, while visible, on MainMoved, so the yellow box and zoom
    ''' text follow the main map.
    ''' </summary>
    Friend Sub SetNewValues()
        PBounds = CC.Carte.GetReelBoundsFromPTPBox(CC.Carte.CadreDessin)
        Me.ZoomFactor.Text = CInt(CC.Carte.ZoomFactor * 100)
        P.Invalidate()
    End Sub
    ''' <summary>
    ''' Maps the hovered thumbnail pixel to real coordinates through the copy, then to main-map
    ''' pixels to place the SelPoint marker, and shows the position in the projection's unit.
    ''' </summary>
    Private Sub AfficherBounds(ByVal x As Integer, ByVal y As Integer)
        If Not IsInit OrElse CsTransformed Is Nothing Then Exit Sub
        Dim p2 As GeoProjections.MyTriPoint = CsTransformed.GetReelCoordonneesFromPTPBox(x, y)
        CC.SelPoint = CC.Carte.GetPTPBoxFromReelCoordonnees(p2)
        CC.Picture.Invalidate()
        Dim Pt As Point = Point.Round(CC.SelPoint)
        CC.AfficheDonnesPanel(CC.Carte, Pt.X, Pt.Y)
        Dim Unite As String = ""

        If CC.Carte.Projection IsNot Nothing Then
            Unite = " " & GeoProjections.MyProjectionFactory.ToStringUnite(CC.Carte.Projection.Unite)
            p2 = GeoProjections.MyDISTANCE.ConversionDistancesSortie(p2, CC.Carte.Projection.Unite)
        End If

        ' Digits are grouped by three with spaces and rounded to a whole number, e.g. 1234567.8
        ' becomes "1 234 568".
        PosX.Text = Format(p2.X, "# ### ##0") & Unite
        PosY.Text = Format(p2.Y, "# ### ##0") & Unite
    End Sub
    ''' <summary>
    ''' Converts PBounds to main-map pixels and translates by the negative of its offset from the
    ''' current frame, so the frame lands where the box was dropped; empty bounds do nothing.
    ''' </summary>
    Private Sub AppliqueTranslate(ByVal Redessine As Boolean)
        If PBounds.Width > 0 And PBounds.Height > 0 Then
            Dim RB As RectangleF = CC.Carte.GetBoundsPBoxFromReelCoordonnees(PBounds)
            Dim Delta As New GeoProjections.MyTriPoint(RB.X - CC.Carte.CadreDessin.X, RB.Y - CC.Carte.CadreDessin.Y)
            P.Cursor = Cursors.WaitCursor
            If Redessine Then
                CC.Carte.Translate(-Delta.X, -Delta.Y)
                CC.Picture.Invalidate()
                SetNewValues()
            Else
                CC.Carte.TranslateSansRedraw(-Delta.X, -Delta.Y)
            End If
        End If
        P.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Zooms the main map to the percentage typed in the box; zero or a negative value is ignored.
    ''' </summary>
    Friend Sub AppliqueRapport()
        Dim z As Integer = ZoomFactor.GetInteger
        If z > 0 Then
            Dim Z1 As New Couches.Zoom.MyZoom(CC, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            Z1.ZoomTo(ZoomFactor.GetInteger, True)
            Z1.Dispose()
            SetNewValues()
        End If
    End Sub
    ''' <summary>
    ''' Rubber-band box in thumbnail pixels; empty outside a zoom drag.
    ''' </summary>
    Dim RZoom As RectangleF
    ''' <summary>
    ''' Thumbnail box to real bounds through the copy, then to main-map pixels for ZoomToPBox; a box
    ''' with zero width or height, such as a plain click, changes nothing.
    ''' </summary>
    Private Sub AppliquerRZoom()
        If RZoom.Width > 0 And RZoom.Height > 0 AndAlso CsTransformed IsNot Nothing Then
            Dim PBoundsZ As GeoProjections.MyRectangleF = CsTransformed.GetReelBoundsFromPTPBox(RZoom)
            Dim RB As RectangleF = CC.Carte.GetBoundsPBoxFromReelCoordonnees(PBoundsZ)
            Dim PBoundsZ2 As New GeoProjections.MyRectangleF(RB.X, RB.Y, RB.Width, RB.Height)
            Dim Z1 As New Couches.Zoom.MyZoom(CC, Couches.Zoom.MyZoom.ModeEnum.Zoom)
            Z1.ZoomToPBox(PBoundsZ2, True, False)
            Z1.Dispose()
            SetNewValues()
        End If
    End Sub
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If CC Is Nothing Then Exit Sub
        If CC.Carte Is Nothing Then Exit Sub
        ' Dots become the culture's decimal separator because IsNumeric and CDbl follow the current
        ' culture. The text boxes keep the rewritten text.
        If X.Text <> "" Then X.Text = X.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If Y.Text <> "" Then Y.Text = Y.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        ' Both fields are tested; if either is not numeric, only the message is shown.
        If IsNumeric(X.Text) And IsNumeric(Y.Text) Then
            Dim X1 As Double = CDbl(X.Text)
            Dim Y1 As Double = CDbl(Y.Text)
            ' Deplacement mode recentres the main map on the typed coordinates.
            Dim Z1 As New Couches.Zoom.MyZoom(CC, Couches.Zoom.MyZoom.ModeEnum.Deplacement)
            Z1.Positionne(X1, Y1, True)
            Z1.Dispose()
            SetNewValues()
        Else
            MsgBox("Assurez-vous de saisir des valeurs numériques dans les zones de texte X et Y.", MsgBoxStyle.Information, "Zoom")
        End If
    End Sub
    ''' <summary>
    ''' Attaching hooks DessinChanged so map changes reinitialise the panel; a first attachment only
    ''' happens when the map exists and hooks only DessinChanged.
    ''' </summary>
    Public Sub SetCarteControl(ByVal CC As Base.Divers.ICarteControl)

        If Me.CC Is Nothing Then
            If Not CC Is Nothing AndAlso Not CC.Carte Is Nothing Then
                Me.CC = CC
                AddHandler Me.CC.Carte.DessinChanged, AddressOf Initialisation
                Initialisation()
            End If
        Else
            ' Switching to another control unhooks both events from the old one first; a new
            ' control without a map leaves CC cleared.
            If Me.CC Is CC Then Exit Sub
            If Not Me.CC.Carte Is Nothing Then
                RemoveHandler Me.CC.Carte.DessinChanged, AddressOf Initialisation
            End If
            RemoveHandler Me.CC.MainMoved, AddressOf SetNewValues
            Me.CC = CC
            If Not Me.CC Is Nothing Then
                If Not Me.CC.Carte Is Nothing Then
                    AddHandler Me.CC.Carte.DessinChanged, AddressOf Initialisation
                    ' MainMoved is only followed while the panel is visible; VisibleChanged hooks
                    ' and unhooks it as the panel is shown or hidden.
                    If Me.Visible Then AddHandler Me.CC.MainMoved, AddressOf SetNewValues
                    Initialisation()
                Else
                    Me.CC = Nothing
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set by Init once a map exists; gates painting and hover display.
    ''' </summary>
    Dim IsInit As Boolean = False
    ''' <summary>
    ''' Layers drawn in order: thumbnail, black border, yellow view box with blue outline, grey
    ''' centre handle, then the zoom box while dragging.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If Not IsInit Then Exit Sub
        If Not mVignette Is Nothing Then
            Try
                e.Graphics.DrawImage(mVignette, 0, 0, P.Width, P.Height)
            Catch ex As Exception
                mVignette = Nothing
                CsTransformed.Dispose()
                CsTransformed = Nothing
                SetVignette(False)
            End Try

        End If

        Dim P1 As New Pen(Color.Black, 1)
        e.Graphics.DrawRectangle(P1, 0, 0, P.Width - 1, P.Height - 1)
        P1.Dispose()
        If CsTransformed Is Nothing Then Exit Sub

        Dim RB As RectangleF = CsTransformed.GetBoundsPBoxFromReelCoordonnees(PBounds)

        Dim P2 As New Pen(Color.Blue, 1)
        Dim SB As New SolidBrush(Color.FromArgb(50, Color.Yellow))
        e.Graphics.FillRectangle(SB, RB)
        e.Graphics.DrawRectangle(P2, Rectangle.Round(RB))
        SB.Dispose()
        P2.Dispose()

        ' The handle is 6x6 around the box centre, the same square IsOn tests, so its hit area
        ' matches what is drawn.
        Dim c As New Rectangle(RB.Left + RB.Width / 2 - 3, RB.Top + RB.Height / 2 - 3, 6, 6)
        P1 = New Pen(Color.Black, 1)
        SB = New SolidBrush(Color.LightGray)
        e.Graphics.FillRectangle(SB, c)
        e.Graphics.DrawRectangle(P1, c)
        SB.Dispose()
        P1.Dispose()


        If Zooming Then
            ' A box under one pixel in either direction is not drawn.
            If RZoom.Width > 1.0 And RZoom.Height > 1.0 Then
                Dim C1 As New Pen(Color.Red, 1)
                SB = New SolidBrush(MyColor.OpacityColor(Color.LightGreen, 20))
                e.Graphics.FillRectangle(SB, RZoom)
                e.Graphics.DrawRectangle(C1, Rectangle.Round(RZoom))
                SB.Dispose()
                C1.Dispose()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Which drag is active; set on mouse down and cleared on mouse up.
    ''' </summary>
    Dim Moving As Boolean = False
    Dim Zooming As Boolean = False
    Dim PtDebZoom As Point
    ''' <summary>
    ''' A zoom box starts at the pressed point; it is drawn as the mouse moves.
    ''' </summary>
    Private Sub ZoomingDebut(ByVal x As Integer, ByVal y As Integer)
        PtDebZoom = New Point(x, y)
        RZoom = RectangleF.Empty
    End Sub

    ''' <summary>
    ''' The box drawn on the thumbnail becomes the view of the map; a box with no size zooms nothing.
    ''' </summary>
    Private Sub ZoomingFin(ByVal x As Integer, ByVal y As Integer)
        ZoomingEnCours(x, y)
        AppliquerRZoom()
        RZoom = RectangleF.Empty
        Me.P.Invalidate()
    End Sub

    Private Sub ZoomingEnCours(ByVal x As Integer, ByVal y As Integer)
        ' Normalises the corners so dragging up or left still gives a positive size: start (50,40)
        ' and mouse (20,60) give (20,40,30,20).
        RZoom = New Rectangle(Math.Min(x, PtDebZoom.X), Math.Min(y, PtDebZoom.Y), Math.Abs(PtDebZoom.X - x), Math.Abs(PtDebZoom.Y - y))
        P.Invalidate()
    End Sub
    Private Sub DeplacementDebut()

    End Sub
    ''' <summary>
    ''' Re-centres PBounds on the pointer in real coordinates; only the thumbnail repaints, and the
    ''' main map moves on release.
    ''' </summary>
    Private Sub DeplacementEnCours(ByVal x As Integer, ByVal y As Integer)
        Dim pt As GeoProjections.MyTriPoint = CsTransformed.GetReelCoordonneesFromPTPBox(x, y)
        PBounds.X = pt.X - PBounds.Width / 2
        PBounds.Y = pt.Y - PBounds.Height / 2
        P.Invalidate()

    End Sub
    Private Sub DeplacementFin(ByVal x As Integer, ByVal y As Integer)
        Dim pt As GeoProjections.MyTriPoint = CsTransformed.GetReelCoordonneesFromPTPBox(x, y)
        PBounds.X = pt.X - PBounds.Width / 2
        PBounds.Y = pt.Y - PBounds.Height / 2
        ' Moving the box then redraws the main map and refreshes the values.
        If PBounds.Width > 0 And PBounds.Height > 0 Then
            AppliqueTranslate(True)
        End If
    End Sub


    ''' <summary>
    ''' Only single left clicks start a drag: on the centre handle it moves the view, elsewhere it
    ''' starts a zoom box.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        If e.Clicks <> 1 Then Exit Sub
        If Not e.Button = System.Windows.Forms.MouseButtons.Left Then Exit Sub
        If IsOn(e.X, e.Y) Then
            DeplacementDebut()
            Moving = True
        Else
            ZoomingDebut(e.X, e.Y)
            Zooming = True
        End If
    End Sub
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Moving Then
                DeplacementEnCours(e.X, e.Y)
            ElseIf Zooming Then
                ZoomingEnCours(e.X, e.Y)
            End If
        Else
            ' Without the left button held, the cursor signals when the handle can be grabbed.
            If IsOn(e.X, e.Y) Then
                P.Cursor = Cursors.SizeAll
            Else
                P.Cursor = Cursors.Default
            End If
        End If
        ' Coordinates and the main-map marker update on every move, dragging or not.
        AfficherBounds(e.X, e.Y)
    End Sub
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If e.Clicks <> 1 Then Exit Sub
        If Not e.Button = System.Windows.Forms.MouseButtons.Left Then Exit Sub
        If Moving Then
            DeplacementFin(e.X, e.Y)
            Moving = False
        ElseIf Zooming Then
            ZoomingFin(e.X, e.Y)
            Zooming = False
        End If
    End Sub
    Private Sub P_MouseLeave(sender As Object, e As System.EventArgs) Handles P.MouseLeave
        If CC Is Nothing Then Exit Sub
        If CC.Carte Is Nothing Then Exit Sub
        ' Clearing SelPoint removes the hover marker from the main map.
        CC.SelPoint = Nothing
        CC.Picture.Invalidate()
    End Sub
    ''' <summary>
    ''' True only when the point lies on the 6x6 centre handle; false before a map copy exists.
    ''' </summary>
    Private Function IsOn(ByVal x As Integer, ByVal y As Integer) As Boolean
        If PBounds Is Nothing OrElse CsTransformed Is Nothing Then Return False
        Dim RB As RectangleF = CsTransformed.GetBoundsPBoxFromReelCoordonnees(PBounds)

        Dim PtBounds As New Point(RB.Left + RB.Width / 2, RB.Top + RB.Height / 2)
        Dim c As New Rectangle(PtBounds.X - 3, PtBounds.Y - 3, 6, 6)
        If c.Contains(x, y) Then Return True
        Return False
    End Function

    Private Sub ZoomControl_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' LockRedraw suppresses both branches, leaving the bitmap and the MainMoved hook as they
        ' are.
        If LockRedraw Then Exit Sub
        If Not Me.Visible Then
            ' Hiding releases the thumbnail and stops tracking main-map moves; showing again
            ' rebuilds through Init and resumes tracking.
            If Not mVignette Is Nothing Then mVignette.Dispose()
            If CC IsNot Nothing Then RemoveHandler CC.MainMoved, AddressOf SetNewValues
        Else
            If Not CC Is Nothing Then
                Init(Nothing, Nothing)
                AddHandler CC.MainMoved, AddressOf SetNewValues
            End If
        End If
    End Sub
    Public LockRedraw As Boolean = False
End Class
End Namespace
