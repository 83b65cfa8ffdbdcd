' Shows a reduced thumbnail of the current map in a tool window, with a translucent yellow
' rectangle marking the area the main view shows. Dragging the rectangle's centre handle recentres
' the main map, and dragging anywhere else draws a box that the main view then zooms to. A typed
' percentage or typed X and Y values also drive the main map through MyZoom. SetVignette builds
' CsTransformed, a copy of the map scaled to the thumbnail, and renders mVignette from it.
' SetNewValues keeps PBounds in step with the main view through the MainMoved event, and thumbnail
' pixels reach the main view by going through real coordinates.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Config.Configuration
Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Couches.Zoom

Namespace Formes.Tools
Partial Public Class Zoom
    Inherits ToolWindowFactory

    ''' <summary>
    ''' Rendered thumbnail painted under the overlay; SetVignette disposes the old one before making
    ''' a new one.
    ''' </summary>
    Dim mVignette As Bitmap
    ''' <summary>
    ''' Real-coordinate bounds of the area shown in the main view; SetNewValues recomputes it, and
    ''' dragging the handle moves it before AppliqueTranslate applies it.
    ''' </summary>
    Dim PBounds As MyRectangleF
#Region "Public"
    ''' <summary>
    ''' Map copy scaled to the thumbnail, used to convert between thumbnail pixels and real
    ''' coordinates; it stays Nothing until SetVignette builds it, and several handlers return early
    ''' in that case.
    ''' </summary>
    Public CsTransformed As Base.Divers.ICarte
#End Region
    ''' <summary>
    ''' Moving and Zooming record which drag is under way; MouseDown picks one by whether the press
    ''' lands on the centre handle.
    ''' </summary>
    Dim Moving As Boolean = False
    Dim Zooming As Boolean = False
    ''' <summary>
    ''' PtDebZoom is where the zoom box started; RZoom is the box in thumbnail pixels, normalised so
    ''' width and height are never negative.
    ''' </summary>
    Dim PtDebZoom As Point
    Dim RZoom As RectangleF
    ''' <summary>
    ''' Set on Load; painting and coordinate display do nothing before it.
    ''' </summary>
    Dim IsInit As Boolean = False
    ''' <summary>
    ''' True while a MyZoom started from this window is running; ZoomFinished clears it on
    ''' DessinFinished, and the mouse handlers ignore input until then.
    ''' </summary>
    Dim IsZoomEnCours As Boolean = False

    ''' <summary>
    ''' When a control is given, the window stays above its owner and follows MainMoved, so the
    ''' rectangle tracks every move of the main view.
    ''' </summary>
    Public Sub New(ByVal Appliform As Form, ByVal Cs As Base.Divers.ICarteControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Tags this window as the Zoom tool, the same value passed to onVisibilityChanged when it
        ' hides.
        Key = ToolWindowEnum.Zoom

        If Cs IsNot Nothing Then
            Me.ICarteControl = Cs
            Me.TopMost = True
            Me.Owner = Appliform
            AddHandler ICarteControl.MainMoved, AddressOf SetNewValues
        End If

        'Ajoutez tout code d'initialisation après l'appel InitializeComponent()

    End Sub

    ''' <summary>
    ''' Applies the percentage typed in ZoomFactor.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        AppliqueRapport()
    End Sub
#Region "Handlers"
    Protected Overrides Sub OnFormClosing(ByVal e As System.Windows.Forms.FormClosingEventArgs)
        MyBase.OnFormClosing(e)

        ' A Windows shutdown or the owner closing is allowed to close the form. Any other close is
        ' cancelled so the same instance stays alive and can be shown again.
        If e.CloseReason = CloseReason.WindowsShutDown OrElse e.CloseReason = CloseReason.FormOwnerClosing Then Return

        'on annule la fermeture pour ne pas détruire la form 
        e.Cancel = True

        ' Location and hidden state are saved before hiding, so the window comes back where it was
        ' left.
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomLocation = Me.Location
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomVisible = False
        MyCONFIG.Save()
        Me.Visible = False
        ToolWindowFactory.onVisibilityChanged(False, ToolWindowEnum.Zoom)

        ' Resets the point that AfficherBounds sets on the main map and repaints the main map.
        Me.ICarteControl.SelPoint = New PointF(0, 0)
        Me.ICarteControl.Picture.Invalidate()

        If ICarteControl IsNot Nothing Then
            CType(ICarteControl, Control).Focus()
        End If

    End Sub
    ''' <summary>
    ''' Saves the new location after a move unless the window is locked.
    ''' </summary>
    Public Overrides Sub onMoveEnd()
        If IsLock Then Return
        Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ToolZoomLocation = Me.Location

        MyCONFIG.Save()
    End Sub
    Private Sub Zoom_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub
#End Region

    ''' <summary>
    ''' Load handler. The factor shows as a percentage, so 1.5 becomes 150. IsInit is set first so
    ''' the repaints triggered next actually draw, and SetVignette runs before SetNewValues so
    ''' CsTransformed exists when the rectangle is painted.
    ''' </summary>
    Public Sub Init(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ZoomFactor.Text = CInt(Me.ICarteControl.Carte.ZoomFactor * 100)
        IsInit = True

        SetVignette(False)

        SetNewValues()

        'dans le cas d'une lock dans Windows on y renvoie la valeur par défaut
        IsLock = False

    End Sub
    ''' <summary>
    ''' Forced rebuilds the thumbnail even when the current one still matches. A map that is not
    ''' MyCartes is treated as MyCarteGPS and always rebuilt. Either branch needs the first file of
    ''' the final bitmap to exist on disk.
    ''' </summary>
    Public Sub SetVignette(ByVal Forced As Boolean)
        If TypeOf ICarteControl.Carte Is MyCartes = False Then
            'pour qu'elle ne dépare pas le zoom générale, la carte GPS retrace sa vignette comme pour une carte normale
            Dim CarteGPS As MyCarteGPS = ICarteControl.Carte
            If CarteGPS.BMPFinal.Fichier.Count > 0 Then
                If IO.File.Exists(CarteGPS.BMPFinal.Fichier(0)) Then
                    Dim [Redim] As Boolean = False
                    [Redim] = True
                    If [Redim] Then
                        'traduction du cadre de dessin réel en reduit
                        Dim WidthMax As Double

                        ' Width is fixed at 300 and height follows the aspect ratio, capped at 200
                        ' with width shrunk in proportion: ratio 1.2 gives 300 by 250, then 240 by
                        ' 200; ratio 2 gives 300 by 150.
                        WidthMax = CarteGPS.mCadreDessin.Width / CarteGPS.mCadreDessin.Height()

                        P.Width = 300
                        P.Height = P.Width / WidthMax
                        If P.Height > 200 Then
                            P.Width = P.Width * 200 / P.Height
                            P.Height = 200
                        End If

                        ' The previous scaled copy is disposed before being replaced.
                        If CsTransformed IsNot Nothing Then
                            CsTransformed.Dispose()
                            CsTransformed = Nothing
                        End If

                        CsTransformed = CarteGPS.GetTransformedParentForVignetteZoom(P.Width, P.Height)

                        If mVignette IsNot Nothing Then mVignette.Dispose()
                        mVignette = New Bitmap(P.Width, P.Height)
                        Dim T = Graphics.FromImage(mVignette)
                        ' Draws the scaled map's bitmaps into the thumbnail at offset 0,0.
                        CsTransformed.BmpListe.DrawGROSMovable(T, 0, 0, 0)
                        T.Dispose()

                        P.Invalidate()
                    End If
                End If
            End If


            Return
        End If

        Dim Cartes As MyCartes = ICarteControl.Carte
        If Cartes.BMPFinal.Fichier.Count = 0 Then Return

        If IO.File.Exists(Cartes.BMPFinal.Fichier(0)) Then

            Dim [Redim] As Boolean = Forced
            ' A MyCarteGPS copy comes from the other branch and cannot serve a MyCartes map, so it
            ' forces a rebuild.
            If CsTransformed Is Nothing Or TypeOf CsTransformed Is Couches.Traces.MyCarteGPS Then [Redim] = True
            If [Redim] = False Then
                'dans le cas prédent la carte change , donc ne peut etre réutilisée
                'ou si la vignette est vide
                If CsTransformed.OrigineBounds.Equals(ICarteControl.Carte.OrigineBounds) = False Then
                    [Redim] = True
                End If
            End If

            If [Redim] = True Then
                'on détermine la meilleure taille et on redimensionne au maximum

                'traduction du cadre de dessin réel en reduit
                Dim WidthMax As Double

                ' Same sizing rule as the GPS branch: 300 wide, at most 200 high.
                WidthMax = Cartes.CadreDessin.Width() / Cartes.CadreDessin.Height()

                P.Width = 300
                P.Height = P.Width / WidthMax
                If P.Height > 200 Then
                    P.Width = P.Width * 200 / P.Height
                    P.Height = 200
                End If

                If CsTransformed IsNot Nothing Then
                    CsTransformed.Dispose()
                    CsTransformed = Nothing
                End If

                CsTransformed = Cartes.GetTransformedParentForVignetteZoom(P.Width, P.Height)

                If mVignette IsNot Nothing Then mVignette.Dispose()
                mVignette = New Bitmap(P.Width, P.Height)
                Dim T = Graphics.FromImage(mVignette)
                CsTransformed.BmpListe.DrawGROSMovable(T, 0, 0, 0)
                T.Dispose()

                P.Invalidate()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Converts the main view's drawing frame to real bounds. MainMoved calls this, as does each
    ''' action here, so the yellow rectangle follows the map.
    ''' </summary>
    Friend Sub SetNewValues()

        PBounds = ICarteControl.Carte.GetReelBoundsFromPTPBox(ICarteControl.Carte.CadreDessin)

        ZoomFactor.Text = CInt(Me.ICarteControl.Carte.ZoomFactor * 100)
        P.Invalidate()

    End Sub
    ''' <summary>
    ''' Converts the pointer from thumbnail pixels to real coordinates through CsTransformed, then
    ''' to main-view pixels through the main map. The result becomes SelPoint, and its rounded value
    ''' feeds AfficheDonnesPanel. The X and Y labels show the real point converted to the
    ''' projection's unit with its name appended; without a projection they show raw values with no
    ''' unit.
    ''' </summary>
    Private Sub AfficherBounds(ByVal x As Integer, ByVal y As Integer)
        If IsInit = False OrElse CsTransformed Is Nothing Then Return
        Dim pt As MyTriPoint
        pt = CsTransformed.GetReelCoordonneesFromPTPBox(x, y)

        ICarteControl.SelPoint = ICarteControl.Carte.GetPTPBoxFromReelCoordonnees(pt)

        Me.ICarteControl.Picture.Invalidate()

        Dim Pt2 As Point = Point.Round(ICarteControl.SelPoint)

        ICarteControl.AfficheDonnesPanel(ICarteControl.Carte, Pt2.X, Pt2.Y)

        Dim Settings = ""
        If ICarteControl.Carte.Projection IsNot Nothing Then
            Settings = " " & MyProjectionFactory.ToStringUnite(ICarteControl.Carte.Projection.Unite)
            pt = MyDISTANCE.ConversionDistancesSortie(pt, ICarteControl.Carte.Projection.Unite)
        End If

        ' The format rounds to a whole number and always shows at least one digit.
        PosX.Text = Format(pt.X, "# ### ##0") & Settings
        PosY.Text = Format(pt.Y, "# ### ##0") & Settings
    End Sub

    ''' <summary>
    ''' Turns PBounds into a main-view pixel rectangle and translates the map by the negative offset
    ''' of its corner from CadreDessin's corner. For example, a rectangle at X 250 with the frame at
    ''' 200 gives an offset of 50 and a translation of -50. Redessine chooses between a translation
    ''' with repaint and refresh, and TranslateSansRedraw.
    ''' </summary>
    Private Sub AppliqueTranslate(ByVal Redessine As Boolean)
        'déplacement effectif
        If PBounds.Width > 0 And PBounds.Height > 0 Then
            'on a un rapport entre la carte calculée et la carte d'origine
            'ensuite, il faut appliquer ce rapport à la carte en cours

            Dim RBoundsReel As RectangleF = ICarteControl.Carte.GetBoundsPBoxFromReelCoordonnees(PBounds)
            Dim DecalagePBox As New MyTriPoint(RBoundsReel.X - ICarteControl.Carte.CadreDessin.X, RBoundsReel.Y - ICarteControl.Carte.CadreDessin.Y)

            P.Cursor = Cursors.WaitCursor

            If Redessine Then
                ICarteControl.Carte.Translate(-DecalagePBox.X, -DecalagePBox.Y)
                Me.ICarteControl.Picture.Invalidate()
                SetNewValues()
            Else
                ICarteControl.Carte.TranslateSansRedraw(-DecalagePBox.X, -DecalagePBox.Y)
            End If

        End If

        ' Runs even when the bounds are empty, so the cursor is always restored.
        P.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Does nothing when the value is zero or less. The zoom runs through a MyZoom whose
    ''' DessinFinished clears IsZoomEnCours; the MyZoom is disposed as soon as ZoomTo returns.
    ''' </summary>
    Friend Sub AppliqueRapport()
        'zoom effectif
        Dim iZoom As Integer = ZoomFactor.GetInteger
        If iZoom > 0 Then

            IsZoomEnCours = True
            Dim z As MyZoom = New MyZoom(Me.ICarteControl, MyZoom.ModeEnum.Zoom)
            AddHandler z.DessinFinished, AddressOf ZoomFinished
            z.ZoomTo(ZoomFactor.GetInteger, True)
            z.Dispose()

            SetNewValues()

        End If

    End Sub
    Public Sub ZoomFinished()
        IsZoomEnCours = False
    End Sub
    ''' <summary>
    ''' Maps the box from thumbnail pixels to real bounds through CsTransformed, then to main-view
    ''' pixels through the main map, and zooms the main view to that rectangle. The box needs a
    ''' positive width and height.
    ''' </summary>
    Private Sub AppliquerRZoom()
        'déplacement effectif
        If RZoom.Width > 0 And RZoom.Height > 0 AndAlso CsTransformed IsNot Nothing Then
            'on a un rapport entre la carte calculée et la carte d'origine
            'ensuite, il faut appliquer ce rapport à la carte en cours

            Dim R As MyRectangleF
            Dim RBoundsReel As MyRectangleF = CsTransformed.GetReelBoundsFromPTPBox(RZoom)
            Dim RBoundsCurrent As RectangleF = ICarteControl.Carte.GetBoundsPBoxFromReelCoordonnees(RBoundsReel)
            R = New MyRectangleF(RBoundsCurrent.X, RBoundsCurrent.Y, RBoundsCurrent.Width, RBoundsCurrent.Height)

            IsZoomEnCours = True
            Dim z As MyZoom = New MyZoom(Me.ICarteControl, MyZoom.ModeEnum.Zoom)
            AddHandler z.DessinFinished, AddressOf ZoomFinished
            z.ZoomToPBox(R, True, False)
            z.Dispose()

            SetNewValues()

        End If
    End Sub

    ''' <summary>
    ''' Positions the map at the typed X and Y through a MyZoom in Deplacement mode; non-numeric
    ''' input only shows a message.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        ' The conversion below follows the current culture. Turning dots into the culture's decimal
        ' separator lets either separator work where the culture uses a comma.
        If X.Text <> "" Then X.Text = X.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If Y.Text <> "" Then Y.Text = Y.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        If IsNumeric(X.Text) And IsNumeric(Y.Text) Then
            ' The implicit string-to-Double conversion follows the current culture, which is why
            ' the separator is replaced first.
            Dim Xd As Double = X.Text
            Dim Yd As Double = Y.Text

            Dim z As MyZoom = New MyZoom(Me.ICarteControl, MyZoom.ModeEnum.Deplacement)
            AddHandler z.DessinFinished, AddressOf ZoomFinished
            z.Positionne(Xd, Yd, True)
            z.Dispose()

            SetNewValues()

        Else
            MsgBox("Assurez-vous de saisir des valeurs numériques dans les zones de texte X et Y.", MsgBoxStyle.Information, "Zoom")
        End If

    End Sub
    ''' <summary>
    ''' Paint order is thumbnail, black border, view rectangle with centre handle, then the zoom
    ''' box. A failure in DrawImage is caught so the overlay is still drawn.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint

        If IsInit = False Then Return

        If mVignette IsNot Nothing Then
            'affiche un zoom de la carte
            Try
                e.Graphics.DrawImage(mVignette, 0, 0, P.Width, P.Height)
            Catch ex As Exception
            End Try
        End If

        'affiche un rectangle montrant l'emplacement de la carte
        Dim P1 As New Pen(Color.Black, 1)
        e.Graphics.DrawRectangle(P1, 0, 0, P.Width - 1, P.Height - 1)
        P1.Dispose()

        If CsTransformed Is Nothing Then Return
        Dim R2 As RectangleF = CsTransformed.GetBoundsPBoxFromReelCoordonnees(PBounds)
        Dim P2 As New Pen(Color.Blue, 1)

        Dim B2 As New SolidBrush(Color.FromArgb(50, Color.Yellow))
        e.Graphics.FillRectangle(B2, R2)
        e.Graphics.DrawRectangle(P2, Rectangle.Round(R2))
        B2.Dispose()
        P2.Dispose()

        ' The 6-pixel square centred on the rectangle is the same area IsOn tests; a centre at
        ' (100,80) gives a square starting at (97,77).
        Dim RS As New Rectangle(R2.Left + R2.Width / 2 - 3, R2.Top + R2.Height / 2 - 3, 6, 6)

        Dim P3 As New Pen(Color.Black, 1)
        Dim B3 As New SolidBrush(Color.LightGray)

        e.Graphics.FillRectangle(B3, RS)
        e.Graphics.DrawRectangle(P3, RS)
        B3.Dispose()
        P3.Dispose()

        If Zooming Then
            ' Boxes 1 pixel or smaller in either direction are not drawn.
            If RZoom.Width > 1 And RZoom.Height > 1 Then
                Dim P4 As New Pen(Color.Red, 1)
                Dim B4 As New SolidBrush(MyColor.OpacityColor(Color.LightGreen, 20))
                e.Graphics.FillRectangle(B4, RZoom)
                e.Graphics.DrawRectangle(P4, Rectangle.Round(RZoom))
                B4.Dispose()
                P4.Dispose()
            End If
        End If

    End Sub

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
        ' ZoomingEnCours runs first so the box includes the release point; clearing RZoom
        ' afterwards drops it from the next paint.
        ZoomingEnCours(x, y)
        AppliquerRZoom()
        RZoom = RectangleF.Empty
        Me.P.Invalidate()
    End Sub

    Private Sub ZoomingEnCours(ByVal x As Integer, ByVal y As Integer)
        ' A start at (50,40) and a pointer at (20,60) give X 20, Y 40, width 30, height 20.
        RZoom = New Rectangle(Math.Min(x, PtDebZoom.X), _
                              Math.Min(y, PtDebZoom.Y), _
                              Math.Abs(PtDebZoom.X - x), _
                              Math.Abs(PtDebZoom.Y - y))
        Me.P.Invalidate()

    End Sub


    Private Sub DeplacementDebut()

    End Sub
    ''' <summary>
    ''' Recentres PBounds on the pointer in real coordinates and keeps its size; only the thumbnail
    ''' repaints, and the main map moves on release.
    ''' </summary>
    Private Sub DeplacementEnCours(ByVal x As Integer, ByVal y As Integer)
        Dim pt As MyTriPoint

        pt = CsTransformed.GetReelCoordonneesFromPTPBox(x, y)
        PBounds.X = pt.X - (PBounds.Width / 2)
        PBounds.Y = pt.Y - (PBounds.Height / 2)

        Me.P.Invalidate()

    End Sub
    ''' <summary>
    ''' Applies the same recentring at the release point, then moves and redraws the main map.
    ''' </summary>
    Private Sub DeplacementFin(ByVal x As Integer, ByVal y As Integer)
        Dim pt As MyTriPoint

        pt = CsTransformed.GetReelCoordonneesFromPTPBox(x, y)
        PBounds.X = pt.X - (PBounds.Width / 2)
        PBounds.Y = pt.Y - (PBounds.Height / 2)
        If PBounds.Width > 0 And PBounds.Height > 0 Then
            AppliqueTranslate(True)
        End If


    End Sub

    ''' <summary>
    ''' Forces a rebuild of the thumbnail even when the map has not changed.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.SetVignette(True)
    End Sub

    ''' <summary>
    ''' A single left press on the handle starts a move, and anywhere else it starts a zoom box.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        If IsZoomEnCours Then Return
        If e.Clicks = 1 AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Me.IsOn(e.X, e.Y) Then
                DeplacementDebut()
                Moving = True
            Else
                ZoomingDebut(e.X, e.Y)
                Zooming = True
            End If
        End If
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        If IsZoomEnCours Then Return
        ' With the left button held, the current drag is updated; otherwise the cursor becomes
        ' SizeAll over the handle. Coordinates are shown on every move either way.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Moving Then
                DeplacementEnCours(e.X, e.Y)
            ElseIf Zooming Then
                ZoomingEnCours(e.X, e.Y)
            End If
        Else
            If IsOn(e.X, e.Y) Then
                P.Cursor = Cursors.SizeAll
            Else
                P.Cursor = Cursors.Default
            End If
        End If
        AfficherBounds(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' The drag is finished before its flag is cleared.
    ''' </summary>
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If IsZoomEnCours Then Return
        If e.Clicks = 1 AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
            If Moving Then
                DeplacementFin(e.X, e.Y)
                Moving = False
            ElseIf Zooming Then
                ZoomingFin(e.X, e.Y)
                Zooming = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hit-tests the 6-by-6 handle at the centre of the view rectangle in thumbnail pixels.
    ''' Rectangle.Contains includes the left and top edges but excludes the right and bottom ones.
    ''' </summary>
    Private Function IsOn(ByVal x As Integer, ByVal y As Integer) As Boolean
        If PBounds Is Nothing OrElse CsTransformed Is Nothing Then Return False
        'le curseur est il sur le point de la vignette?

        Dim pt As Point
        Dim R As RectangleF = CsTransformed.GetBoundsPBoxFromReelCoordonnees(PBounds)

        pt = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        Dim RPt As New Rectangle(pt.X - 3, pt.Y - 3, 6, 6)

        If RPt.Contains(x, y) = True Then
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' When checked on a MyCartes map, the final bitmap is redrawn clipped to a region of the maps
    ''' lying wholly inside the frame. Any other case, including unchecking, redraws it without a
    ''' region.
    ''' </summary>
    Private Sub Intersect_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Intersect.CheckedChanged

        If Intersect.Checked And TypeOf ICarteControl.Carte Is MyCartes Then
            Dim Region As Drawing.Region

            'il faut renvoyer une region permettant de limiter le dessin des cartes à des zones qui sont entierement incluses dans le cadrage
            Dim CartePrincipale As MyCartes = ICarteControl.Carte
            Region = CartePrincipale.GetRegionCartesIncluses
            'puis appliquer cette region lors du dessin de la bmp des cartes dans la form principale
            CartePrincipale.RedrawBMPFinal(Region)
            ICarteControl.Picture.Invalidate()

        Else
            ICarteControl.Carte.RedrawBMPFinal()
            ICarteControl.Picture.Invalidate()
        End If

    End Sub

End Class
End Namespace
