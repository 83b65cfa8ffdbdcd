' Paints the editing overlays of the map control and handles a few mode switches. The overlays are
' the measured distance polyline, the highlighted selected trace, selection frames with handles
' for the inset, GPS info block, GPS graph, scale, title and drawing frame, and the temporary
' selection and hover rectangles. Each overlay routine first checks mMode (and usually a selected
' object) and exits when they do not apply, so a paint handler can call all of them on every
' repaint. Handles come from shared helpers: RectFromCoin and DrawCoin draw small white squares
' with a coloured outline, and the DrawPan* routines place SteelBlue gradient arrows 5 to 20
' pixels away from a point. Routines that restyle a shared object for highlighting save its style
' fields first and put them back after drawing.
#Region "Imports"

Imports System.Drawing.Drawing2D
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Config.Langue
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.BackImages
Imports SELRAZO.Carte.Couches.Traces.Fonctions
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.ApiFile
Imports SELRAZO.Carte.Formes.Transformations
Imports SELRAZO.Carte.Formes.Distances
Imports SELRAZO.Utilities.Symboles

#End Region

Namespace Couches.Traces

    Partial Public Class GPSControl
        Inherits UserControl


#Region "Declarations des variables Zoom /Distance"
#End Region

#Region "Fenêtrage Echelle/Titre/InfosGPS/GPSGraph"
#End Region

#Region "Controles internes"

#End Region

#Region "Fonctions Dessin Distance /EchelleCarte/ Titre/ Cadre/ SelectionTrace"
        ''' <summary>
        ''' Draws the measured polyline in DistanceLignes, Zoom and Main modes, converting each
        ''' stored real-world point to a screen point with mCarte. Segments are drawn before the
        ''' dots so the red dots sit on top of the lines. With one point, only a dot is drawn.
        ''' </summary>
        Private Sub DrawDistanceLignes(ByVal g As Graphics)
            If mMode <> ModificationMode.DistanceLignes And mMode <> ModificationMode.Zoom And mMode <> ModificationMode.Main Then Exit Sub
            If mDistancePts Is Nothing Then Exit Sub
            If mDistancePts.Count <= 0 Then Exit Sub
            ' Starting at 1 pairs each point with the previous one, so 3 points give 2 segments.
            For i As Integer = 1 To mDistancePts.Count - 1
                Dim P1 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i - 1))
                Dim P2 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i))
                Dim pen As Pen = New Pen(Color.Black, 1)
                g.DrawLine(pen, P1, P2)
                pen.Dispose()
            Next
            For i As Integer = 0 To mDistancePts.Count - 1
                Dim P As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mDistancePts(i))
                ' A 4x4 square centred on the converted point; the Single coordinates are
                ' converted to whole pixels for the Integer Rectangle.
                Dim r As Rectangle = New Rectangle(P.X - 2, P.Y - 2, 4, 4)
                g.FillEllipse(Brushes.Red, r)
            Next
        End Sub

        ''' <summary>
        ''' The scale object is painted again here only while it is being selected or edited.
        ''' </summary>
        Private Sub DrawSelectedEchelle(ByVal g As Graphics)
            If mMode = ModificationMode.SelectionEchelle Or mMode = ModificationMode.ModifieEchelle Then
                mCarte.mEchelle.Draw(g)
            End If
        End Sub

        ''' <summary>
        ''' Draws the selected trace again, with the hover border style and the schema rendering
        ''' turned off, then restores both fields so the trace keeps its own appearance.
        ''' </summary>
        Private Sub DrawSelectedTrace(ByVal g As Graphics)
            If mSelectedTrace Is Nothing Then Exit Sub
            Dim oldtrait As String = mSelectedTrace.mTrait
            Dim oldIsSchema As Boolean = mSelectedTrace.mIsSchema
            ' Both style fields are swapped before the draw and restored afterwards. This order
            ' must be kept, or the highlight style would stay on the trace.
            mSelectedTrace.mIsSchema = False
            mSelectedTrace.mTrait = Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolBord
            ' The graphics state is saved because the map transform set next would otherwise apply
            ' to the later overlays, which are drawn in screen pixels.
            Dim st As Drawing2D.GraphicsState = g.Save
            g.Transform = mCarte.GetTransformMatrix
            mSelectedTrace.Draw(g)
            g.Restore(st)
            mSelectedTrace.mTrait = oldtrait
            mSelectedTrace.mIsSchema = oldIsSchema
        End Sub

        ''' <summary>
        ''' Unlike the other Draw routines, this one does not check the mode; the title is painted
        ''' whenever onTitre is set.
        ''' </summary>
        Private Sub DrawSelectedTitre(ByVal g As Graphics)
            If onTitre Is Nothing Then Exit Sub
            onTitre.Draw(g)
        End Sub

        ''' <summary>
        ''' Highlights the selected inset by swapping its two backgrounds for half-opaque named
        ''' ones, drawing the contour, then putting the saved originals back.
        ''' </summary>
        Private Sub DrawSelectedEncart(ByVal g As Graphics)
            If mMode <> ModificationMode.ModifieEncart And mMode <> ModificationMode.SelectionEncart Then Exit Sub
            If mSelEncart Is Nothing Then Exit Sub
            ' The clones keep the inset's own backgrounds so they can be restored after
            ' DrawContour.
            Dim BackE As MyPathBackground = CType(mSelEncart.BackEncart.Clone, MyPathBackground)
            Dim BackO As MyPathBackground = CType(mSelEncart.BackOrigine.Clone, MyPathBackground)
            mSelEncart.BackEncart = New MyPathBackground("BouleOrange")
            mSelEncart.BackEncart.Back.Opacite = 50
            mSelEncart.BackOrigine = New MyPathBackground("BouleVerte")
            mSelEncart.BackOrigine.Back.Opacite = 50
            mSelEncart.DrawContour(g)
            mSelEncart.BackEncart = BackE
            mSelEncart.BackOrigine = BackO
        End Sub

        ''' <summary>
        ''' Draws the inset's edit frame around its screen bounds, with diagonal resize arrows at
        ''' the corners and four-way move arrows at the centre. The squares are drawn last so they
        ''' cover the arrow bases.
        ''' </summary>
        Private Sub DrawPoigneesEncart(ByVal g As Graphics)

            If mMode <> ModificationMode.ModifieEncart And mMode <> ModificationMode.SelectionEncart Then Exit Sub
            If mSelEncart Is Nothing Then Exit Sub

            Dim r As MyRectangleF = mSelEncart.ScreenBounds
            Dim Bordure As MyBordReseau = New MyBordReseau("Bleu")
            Bordure.DrawRectangle(g, r.ToRectangle)

            ' For r at (10,20) with size 100x50, the corners are (10,20), (110,20), (10,70) and
            ' (110,70), and the centre is (60,45).
            Dim ptHG As New Point(r.Left, r.Top)
            Dim ptHD As New Point(r.Left + r.Width, r.Top)
            Dim ptBG As New Point(r.Left, r.Top + r.Height)
            Dim ptBD As New Point(r.Left + r.Width, r.Top + r.Height)
            ' NWSE arrows go on the top-left and bottom-right corners and NESW arrows on the other
            ' two, so each pair lies along the diagonal through its corner.
            DrawPanNWSE(g, ptHG.X, ptHG.Y)
            DrawPanNESW(g, ptHD.X, ptHD.Y)
            DrawPanNESW(g, ptBG.X, ptBG.Y)
            DrawPanNWSE(g, ptBD.X, ptBD.Y)

            ' CInt rounds to even on halves. With Left 10 and Width 101, 10 + 50.5 = 60.5 becomes
            ' 60.
            Dim centre As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height / 2))
            DrawPanALL(g, centre.X, centre.Y)

            DrawCoin(g, RectFromCoin(ptHG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptHD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centre, 3), Color.Blue)

        End Sub

        ''' <summary>
        ''' The GPS info block is painted again only in its selection or edit mode.
        ''' </summary>
        Private Sub DrawSelectedInfosGPS(ByVal g As Graphics)
            If mMode <> ModificationMode.ModifieInfosGPS And mMode <> ModificationMode.SelectionInfosGPS Then Exit Sub
            If onInfosGPS Is Nothing Then Exit Sub
            onInfosGPS.Draw(g)
        End Sub

        ''' <summary>
        ''' The same handle layout as the inset, built from onInfosGPS.mBounds, which is already an
        ''' integer Rectangle.
        ''' </summary>
        Private Sub DrawPoigneesInfosGPS(ByVal g As Graphics)

            If mMode <> ModificationMode.ModifieInfosGPS And mMode <> ModificationMode.SelectionInfosGPS Then Exit Sub
            If onInfosGPS Is Nothing Then Exit Sub

            Dim r As Rectangle = onInfosGPS.mBounds
            Dim Bordure As MyBordReseau = New MyBordReseau("Bleu")
            Bordure.DrawRectangle(g, r)

            Dim ptHG As New Point(r.Left, r.Top)
            Dim ptHD As New Point(r.Left + r.Width, r.Top)
            Dim ptBG As New Point(r.Left, r.Top + r.Height)
            Dim ptBD As New Point(r.Left + r.Width, r.Top + r.Height)
            DrawPanNWSE(g, ptHG.X, ptHG.Y)
            DrawPanNESW(g, ptHD.X, ptHD.Y)
            DrawPanNESW(g, ptBG.X, ptBG.Y)
            DrawPanNWSE(g, ptBD.X, ptBD.Y)

            Dim centre As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height / 2))
            DrawPanALL(g, centre.X, centre.Y)

            DrawCoin(g, RectFromCoin(ptHG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptHD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centre, 3), Color.Blue)

        End Sub

        ''' <summary>
        ''' Scale handles use a plain orange frame and OrangeRed squares. Only the centre gets
        ''' arrows; the corner squares are drawn without resize arrows.
        ''' </summary>
        Private Sub DrawPoigneesECHELLE(ByVal g As Graphics)
            If mMode <> ModificationMode.ModifieEchelle And mMode <> ModificationMode.SelectionEchelle Then Exit Sub

            ' No null check is made here; this routine relies on mCarte and its scale existing
            ' whenever these two modes are active.
            Dim r As Rectangle = mCarte.mEchelle.GetBounds
            Dim Bordure As Pen = New Pen(Color.Orange, 1)
            g.DrawRectangle(Bordure, r)
            Bordure.Dispose()

            Dim ptHG As New Point(r.Left, r.Top)
            Dim ptHD As New Point(r.Left + r.Width, r.Top)
            Dim ptBG As New Point(r.Left, r.Top + r.Height)
            Dim ptBD As New Point(r.Left + r.Width, r.Top + r.Height)

            Dim centre As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height / 2))
            DrawPanALL(g, centre.X, centre.Y)

            DrawCoin(g, RectFromCoin(ptHG, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(ptHD, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(ptBG, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(ptBD, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(centre, 3), Color.OrangeRed)
        End Sub

        ''' <summary>
        ''' Title handles use the same layout as the scale, taken from onTitre.GetBounds, and are
        ''' skipped when no title is targeted.
        ''' </summary>
        Private Sub DrawPoigneesTITRE(ByVal g As Graphics)
            If mMode <> ModificationMode.ModifieTitre And mMode <> ModificationMode.SelectionTitre Then Exit Sub
            If onTitre Is Nothing Then Exit Sub

            Dim r As Rectangle = onTitre.GetBounds
            Dim Bordure As Pen = New Pen(Color.Orange, 1)
            g.DrawRectangle(Bordure, r)
            Bordure.Dispose()

            Dim ptHG As New Point(r.Left, r.Top)
            Dim ptHD As New Point(r.Left + r.Width, r.Top)
            Dim ptBG As New Point(r.Left, r.Top + r.Height)
            Dim ptBD As New Point(r.Left + r.Width, r.Top + r.Height)

            Dim centre As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height / 2))
            DrawPanALL(g, centre.X, centre.Y)

            DrawCoin(g, RectFromCoin(ptHG, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(ptHD, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(ptBG, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(ptBD, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(centre, 3), Color.OrangeRed)
        End Sub
        ''' <summary>
        ''' Draws the resize grip of the control itself: a 7x7 square in the bottom-right corner.
        ''' For example, with Width 400 it spans x 392 to 399. The move arrows are added only while
        ''' the corner is hovered or the window is being resized.
        ''' </summary>
        Private Sub DrawPuceCARTECTRL(ByVal g As Graphics)
            If mMode = ModificationMode.DeplacementPucesCarte Or mMode = ModificationMode.IsOnCoinCarte Or mMode = ModificationMode.TailleFenetre Then
                Dim ptBD As New Rectangle(Width - 8, Height - 8, 7, 7)
                If mMode = ModificationMode.IsOnCoinCarte Or mMode = ModificationMode.TailleFenetre Then
                    DrawPanALL(g, Width - 25, Height - 25)
                End If
                DrawCoin(g, ptBD, Color.Orange)
            End If
        End Sub

        ''' <summary>
        ''' Outside its two modes, this routine hides the IsAjuste control and stops. Otherwise it
        ''' keeps IsAjuste anchored 20 pixels right and 5 down from the frame's top-left corner, and
        ''' draws nine handles: the four corners, the centre and the four edge midpoints.
        ''' </summary>
        Private Sub DrawPoigneesCADREDESSIN(ByVal g As Graphics)
            If mMode <> ModificationMode.ModifieCadreDessin And mMode <> ModificationMode.DeplacementPucesCarte Then
                IsAjuste.Visible = False
                Exit Sub
            End If

            Dim r As Rectangle = mCarte.mCadreDessin
            ' IsAjuste is made visible only when its anchor point lies inside the area being
            ' repainted. Once shown, it stays visible until the mode changes.
            If Not IsAjuste.Visible Then
                If g.ClipBounds.Contains(CSng(r.X + 20), CSng(r.Y + 5)) Then
                    IsAjuste.Visible = True
                End If
            End If
            ' The location is updated on every paint so the control follows the frame as it moves
            ' or resizes.
            IsAjuste.Location = New Point(r.X + 20, r.Y + 5)

            Dim Pen As Pen = New Pen(Color.Green, 1)
            g.DrawRectangle(Pen, r)
            Pen.Dispose()

            Dim ptHG As New Point(r.Left, r.Top)
            Dim ptHD As New Point(r.Left + r.Width, r.Top)
            Dim ptBG As New Point(r.Left, r.Top + r.Height)
            Dim ptBD As New Point(r.Left + r.Width, r.Top + r.Height)
            DrawPanNWSE(g, ptHG.X, ptHG.Y)
            DrawPanNESW(g, ptHD.X, ptHD.Y)
            DrawPanNESW(g, ptBG.X, ptBG.Y)
            DrawPanNWSE(g, ptBD.X, ptBD.Y)

            Dim centre As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height / 2))
            ' The edge midpoints get single-axis arrows: vertical arrows on the top and bottom
            ' edges, horizontal arrows on the left and right edges.
            Dim centrebas As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height))
            Dim centrehaut As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top))
            Dim centregauche As New Point(CInt(r.Left), CInt(r.Top + r.Height / 2))
            Dim centredroit As New Point(CInt(r.Left + r.Width), CInt(r.Top + r.Height / 2))
            DrawPanALL(g, centre.X, centre.Y)
            DrawPanNS(g, centrebas.X, centrebas.Y)
            DrawPanNS(g, centrehaut.X, centrehaut.Y)
            DrawPanWE(g, centregauche.X, centregauche.Y)
            DrawPanWE(g, centredroit.X, centredroit.Y)

            DrawCoin(g, RectFromCoin(ptHG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptHD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centre, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centrebas, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centrehaut, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centregauche, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centredroit, 3), Color.Blue)
        End Sub

        ''' <summary>
        ''' Draws four arrows, each starting 5 pixels from the point and ending 20 pixels away. The
        ''' gap leaves room for the handle square. The True flag marks the arrows that point toward
        ''' negative x or y.
        ''' </summary>
        Private Sub DrawPanALL(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
            DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)
            DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
            DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
        End Sub

        ''' <summary>
        ''' Draws only the up and down arrows of DrawPanALL.
        ''' </summary>
        Private Sub DrawPanNS(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
            DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
        End Sub

        ''' <summary>
        ''' Draws only the left and right arrows of DrawPanALL.
        ''' </summary>
        Private Sub DrawPanWE(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
            DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)
        End Sub

        ''' <summary>
        ''' The diagonal arrows reuse DrawFlecheVerticale, so their gradient is vertical. The True
        ''' flag is set on the arrow going up-left.
        ''' </summary>
        Private Sub DrawPanNWSE(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            DrawFlecheVerticale(g, x - 5, y - 5, x - 20, y - 20, True)
            DrawFlecheVerticale(g, x + 5, y + 5, x + 20, y + 20, False)
        End Sub

        ''' <summary>
        ''' Mirror of DrawPanNWSE along the other diagonal: one arrow goes up-right and one goes
        ''' down-left.
        ''' </summary>
        Private Sub DrawPanNESW(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
            DrawFlecheVerticale(g, x + 5, y - 5, x + 20, y - 20, True)
            DrawFlecheVerticale(g, x - 5, y + 5, x - 20, y + 20, False)
        End Sub

        ''' <summary>
        ''' Draws one gradient arrow with a new MyFleche on each call. IsLeft decides which end of
        ''' the gradient is SteelBlue and which is transparent. Callers ignore the return value.
        ''' </summary>
        Private Function DrawFlecheHorizontale(ByVal g As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal IsLeft As Boolean)
            Dim f As MyFleche = New MyFleche
            If IsLeft Then
                f.mBack.Back.Col1 = Color.SteelBlue
                f.mBack.Back.Col2 = Color.Transparent
            Else
                f.mBack.Back.Col2 = Color.SteelBlue
                f.mBack.Back.Col1 = Color.Transparent
            End If
            ' The gradient runs horizontally, matching the direction of the arrow.
            f.mBack.Back.BackDegrade = SELRAZO.Config.IBack.TypeDegrade.Horizontale
            f.mBack.Back.IsDegrade = True
            f.mBack.Back.Opacite = 100
            ' These border settings are the same in both arrow helpers. Change them in both places
            ' to keep all handles alike.
            f.mBack.Bord.DWidth1 = 10
            f.mBack.Bord.DWidth2 = 10
            f.mBack.Bord.Espace1 = 20
            f.mBack.Bord.Espace2 = 20
            f.mBack.Bord.EspaceDot = 10
            f.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
        End Function

        ''' <summary>
        ''' Vertical counterpart of DrawFlecheHorizontale, also used for the diagonal arrows. IsUp
        ''' picks the coloured end.
        ''' </summary>
        Private Function DrawFlecheVerticale(ByVal g As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal IsUp As Boolean)
            Dim f As MyFleche = New MyFleche
            If IsUp Then
                f.mBack.Back.Col1 = Color.SteelBlue
                f.mBack.Back.Col2 = Color.Transparent
            Else
                f.mBack.Back.Col2 = Color.SteelBlue
                f.mBack.Back.Col1 = Color.Transparent
            End If
            f.mBack.Back.BackDegrade = SELRAZO.Config.IBack.TypeDegrade.Verticale
            f.mBack.Back.IsDegrade = True
            f.mBack.Back.Opacite = 100
            f.mBack.Bord.DWidth1 = 10
            f.mBack.Bord.DWidth2 = 10
            f.mBack.Bord.Espace1 = 20
            f.mBack.Bord.Espace2 = 20
            f.mBack.Bord.EspaceDot = 10
            f.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
        End Function

        ''' <summary>
        ''' Fills the square white before outlining it in colour C, so the outline stays visible
        ''' over arrows and map content.
        ''' </summary>
        Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle, ByVal C As Color)
            Dim B As New SolidBrush(Color.White)
            g.FillRectangle(B, R)
            B.Dispose()
            Dim P As New Pen(C, 1)
            g.DrawRectangle(P, R)
            P.Dispose()
        End Sub

        ''' <summary>
        ''' Builds a square centred on the point. For (50,40) with radius 3, the result is
        ''' Rectangle(47,37,6,6).
        ''' </summary>
        Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
            RectFromCoin = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, Rayon * 2, Rayon * 2)
        End Function

#Region "VB.NET"
        ''' <summary>
        ''' Redraws the graph bitmap stretched into its bounds. Nothing is drawn until the bitmap
        ''' exists.
        ''' </summary>
        Private Sub DrawSelectedGraphGPS(ByVal g As Graphics)
            If mMode <> ModificationMode.ModifieGraphGPS And mMode <> ModificationMode.SelectionGRAPHGPS Then Exit Sub
            If onGraphGPS Is Nothing OrElse onGraphGPS.mBMPGraph Is Nothing Then Exit Sub
            g.DrawImage(onGraphGPS.mBMPGraph, onGraphGPS.Bounds)

        End Sub

        ''' <summary>
        ''' The same handle layout as the inset and info block, built from the graph's Bounds.
        ''' </summary>
        Private Sub DrawPoigneesGraphGPS(ByVal g As Graphics)
            If mMode <> ModificationMode.ModifieGraphGPS And mMode <> ModificationMode.SelectionGRAPHGPS Then Exit Sub
            If onGraphGPS Is Nothing Then Exit Sub

            Dim r As Rectangle = onGraphGPS.Bounds
            Dim Bordure As MyBordReseau = New MyBordReseau("Bleu")
            Bordure.DrawRectangle(g, r)

            Dim ptHG As New Point(r.Left, r.Top)
            Dim ptHD As New Point(r.Left + r.Width, r.Top)
            Dim ptBG As New Point(r.Left, r.Top + r.Height)
            Dim ptBD As New Point(r.Left + r.Width, r.Top + r.Height)
            DrawPanNWSE(g, ptHG.X, ptHG.Y)
            DrawPanNESW(g, ptHD.X, ptHD.Y)
            DrawPanNESW(g, ptBG.X, ptBG.Y)
            DrawPanNWSE(g, ptBD.X, ptBD.Y)

            Dim centre As New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height / 2))
            DrawPanALL(g, centre.X, centre.Y)

            DrawCoin(g, RectFromCoin(ptHG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptHD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBG, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(ptBD, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(centre, 3), Color.Blue)

        End Sub
#End Region

        ''' <summary>
        ''' Draws every band symbol except those of type AfficheInfos.
        ''' </summary>
        Public Sub DrawButtonBand(ByVal g As Graphics)
            For i As Integer = 0 To mSymbolesButtonBandXml.Count - 1
                If mSymbolesButtonBandXml(i).mType <> MySymboleButtonBand.TypeBarres.AfficheInfos Then
                    mSymbolesButtonBandXml(i).Draw(g)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Width-1 and Height-1 keep the 1-pixel border inside P, because DrawRectangle also covers
        ''' the right and bottom edge pixels.
        ''' </summary>
        Private Sub DrawCadre(ByVal g As Graphics)
            g.DrawRectangle(Pens.Black, New Rectangle(0, 0, P.Width - 1, P.Height - 1))
        End Sub

        ''' <summary>
        ''' Draws the rubber-band selection: a translucent white fill (alpha 102 of 255), a solid
        ''' black 2-pixel outline, and a white 2-on 2-off dashed outline on top. It uses an ellipse
        ''' in SelectionCercle mode and a rectangle otherwise, and draws nothing when either size is
        ''' zero or negative.
        ''' </summary>
        Friend Sub DessinRectangleSelectionTemporaire(ByVal g As Graphics)
            If mTempRectSelection.Width > 0 And mTempRectSelection.Height > 0 Then
                Dim Back As New SolidBrush(Color.FromArgb(102, Color.White))
                Dim pen As New Pen(Color.Black, 2)
                Dim pen2 As New Pen(Color.White, 2)
                pen2.DashStyle = Drawing2D.DashStyle.Custom
                Dim f() As Single = {2, 2}
                pen2.DashPattern = f
                Dim P As Integer
                ' Timer counts seconds since midnight, and Floor keeps the whole second. On even
                ' seconds, the dashes shift by one dash length, so repaints in successive seconds
                ' make the dashes appear to move. For example, 102.3 gives 102, which is even, so
                ' the offset is 2; 101.7 gives 101, so there is no offset.
                P = Math.Floor(Timer)
                If P / 2 = Int(P / 2) Then
                    pen2.DashOffset = 2
                End If
                If mMode = ModificationMode.SelectionCercle Then
                    g.FillEllipse(Back, mTempRectSelection)
                    g.DrawEllipse(pen, Rectangle.Round(mTempRectSelection))
                    g.DrawEllipse(pen2, Rectangle.Round(mTempRectSelection))
                Else
                    g.FillRectangle(Back, mTempRectSelection)
                    g.DrawRectangle(pen, Rectangle.Round(mTempRectSelection))
                    g.DrawRectangle(pen2, Rectangle.Round(mTempRectSelection))
                End If
                Back.Dispose()
                pen.Dispose()
                pen2.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Outlines the object under the mouse in red, with four-way move arrows and a red square
        ''' at its centre. It draws nothing when either size is zero or negative.
        ''' </summary>
        Private Sub DessinRectangleIsOn(ByVal g As Graphics)
            If mRectIsOn.Width > 0 And mRectIsOn.Height > 0 Then
                Dim pen As New Pen(Color.Red, 2)
                pen.DashStyle = Drawing2D.DashStyle.Solid
                g.DrawRectangle(pen, mRectIsOn)

                Dim centre As New Point(CInt(mRectIsOn.X + mRectIsOn.Width / 2), CInt(mRectIsOn.Y + mRectIsOn.Height / 2))
                DrawPanALL(g, centre.X, centre.Y)

                DrawCoin(g, RectFromCoin(centre, 3), Color.Red)

                pen.Dispose()
            End If
        End Sub

#End Region


#Region "Fonctions directes menu contextuel boutons Navigation"
        ''' <summary>
        ''' Passes undo to the map; does nothing when no map is loaded.
        ''' </summary>
        Sub Undo()
            If mCarte Is Nothing Then Exit Sub
            mCarte.Undo()
        End Sub

        ''' <summary>
        ''' Passes redo to the map; does nothing when no map is loaded.
        ''' </summary>
        Sub Redo()
            If mCarte Is Nothing Then Exit Sub
            mCarte.Redo()
        End Sub

#End Region

#Region "Fonctions pour les distances / Zoom / ColorGrid"
        ''' <summary>
        ''' Stops when IsExpire(False) is true or no map is loaded. The zoom dialog is created once
        ''' and shown. Later calls reinitialise and reshow it only when it is hidden, and do nothing
        ''' while it is visible.
        ''' </summary>
        Public Sub ZoomFactor()
            If IsExpire(False) Then Exit Sub
            If mCarte Is Nothing Then Exit Sub
            If DZoom Is Nothing Then
                DZoom = New ChoixZoom(AppliForm, Me)
                DZoom.Init(Nothing, Nothing)
                DZoom.Show()
            ElseIf Not DZoom.Visible Then
                DZoom.Init(Nothing, Nothing)
                DZoom.Visible = True
            End If
        End Sub

        ''' <summary>
        ''' Only records the direction and mode; the cursor and the repaint are left to the caller.
        ''' </summary>
        Public Sub PassageModeZoom(ByVal Sens As Fonctions.ZoomSens)
            mSensZoom = Sens
            mMode = ModificationMode.Zoom
        End Sub

        ''' <summary>
        ''' Also resets the cursor, which PassageModeDistanceLignes sets to a cross.
        ''' </summary>
        Public Sub PassageModeNormal()
            mMode = ModificationMode.Normal
            Me.Cursor = Cursors.Default
        End Sub

        ''' <summary>
        ''' A new point list is started only when coming from normal mode or when no list exists.
        ''' Switching here from another mode, such as Zoom, keeps the points already measured. The
        ''' distance dialog is shown, and P is invalidated so DrawDistanceLignes paints the current
        ''' state.
        ''' </summary>
        Public Sub PassageModeDistanceLignes()
            If IsModeNormal() Or mDistancePts Is Nothing Then
                mDistancePts = New MyTriPointArray
            End If
            mMode = Fonctions.ModificationMode.DistanceLignes
            If DDist Is Nothing Then
                DDist = New ADistance(AppliForm, Me)
                DDist.Show()
            ElseIf Not DDist.Visible Then
                DDist.Visible = True
            End If
            P.Invalidate()
            Me.Cursor = Cursors.Cross
        End Sub
#End Region


#Region "Fonctions changement Mode depuis les boutons rubriques"
        ''' <summary>
        ''' All five items share MenuZOOM_Click, which dispatches on the item Index, so their order
        ''' must match the Select Case. The menu replaces any context menu already on P. Callers
        ''' ignore the return value.
        ''' </summary>
        Public Function ContexteMenuZOOM()
            Dim click As New EventHandler(AddressOf MenuZOOM_Click)
            Dim cm As New ContextMenu
            cm.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu1"), click, Shortcut.None))
            cm.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu2"), click, Shortcut.None))
            cm.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu3"), click, Shortcut.None))
            cm.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu4"), click, Shortcut.None))
            cm.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Item, Lang.GetString("CarteControl.Menu5"), click, Shortcut.None))
            P.ContextMenu = cm
        End Function

        ''' <summary>
        ''' Index 0 zooms in and 1 zooms out at the cursor position. Index 2 switches to hand mode,
        ''' 3 does nothing, and 4 returns to normal mode.
        ''' </summary>
        Private Sub MenuZOOM_Click(ByVal sender As Object, ByVal e As System.EventArgs)
            Select Case CType(sender, MenuItem).Index
                Case 0 ' AGRANDIR
                    PassageModeZoom(Fonctions.ZoomSens.Agrandir)
                    ' A temporary zoom helper is created for this single operation and disposed
                    ' right after it.
                    With New Zoom.MyZoom(Me, Zoom.MyZoom.ModeEnum.Zoom)
                        .ZoomReduireAgrandir(Cursor.Position.X, Cursor.Position.Y, Fonctions.ZoomSens.Agrandir, True)
                        .Dispose()
                    End With
                Case 1 ' REDUIRE
                    PassageModeZoom(Fonctions.ZoomSens.Reduire)
                    With New Zoom.MyZoom(Me, Zoom.MyZoom.ModeEnum.Zoom)
                        .ZoomReduireAgrandir(Cursor.Position.X, Cursor.Position.Y, Fonctions.ZoomSens.Reduire, True)
                        .Dispose()
                    End With
                Case 2
                    PassageModeMain()
                Case 3
                Case 4
                    PassageModeNormal()
            End Select
        End Sub
#End Region

    End Class

End Namespace
