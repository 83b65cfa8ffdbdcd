' Paints the selection outlines and drag handles for the map's movable elements: the inset, the
' GPS info block, the scale, the title, the drawing frame, the GPS graph, the control's
' bottom-right corner and the IsOn marker. It also paints the temporary selection shape during a
' drag. Each element-specific routine draws only when mMode is one of that element's modes and its
' target is set. All of them share DrawPan* for pairs of gradient arrows and DrawCoin/RectFromCoin
' for small square handles. The rest forwards Undo/Redo to mCarte, switches mMode, and builds
' context menus whose zoom handler acts on the clicked item's index.
Imports System.Threading
Imports Selrazo.Parseur.OSMParseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config
Imports Selrazo.Parseur

Imports System.Xml.Serialization
Imports System.Drawing.Imaging
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Symboles

Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Découpage

Imports Selrazo.Carte.Formes

Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Graph.Société

Namespace Couches.Traces
Partial Public Class GPSControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl



#Region "Dessins"

    ''' <summary>
    ''' Outlines the selected inset's ScreenBounds with a blue border and puts arrow pairs on its
    ''' corners and centre. Square handles are drawn last so they sit on top of the arrow tips.
    ''' </summary>
    Private Sub DrawPoigneesEncart(g As Graphics)
        ' And evaluates both comparisons, so the routine returns unless mMode is exactly one of
        ' the two inset modes.
        If mMode <> Fonctions.ModificationMode.ModifieEncart And mMode <> Fonctions.ModificationMode.SelectionEncart Then Exit Sub
        If mSelEncart Is Nothing Then Exit Sub
        With mSelEncart
            Dim RectEncart = .ScreenBounds
            With RectEncart
                Dim mbord As New Utilities.Dessin.MyBord("Bleu")
                mbord.DrawRectangle(g, .ToRectangle)
            End With
            ' The corners are top-left, top-right, bottom-left and bottom-right. pt1 and pt4 lie
            ' on the NW-SE diagonal and get NWSE arrows; pt2 and pt3 get NESW arrows.
            Dim pt1 = New Point(RectEncart.Left, RectEncart.Top)
            Dim pt2 = New Point(RectEncart.Left + RectEncart.Width, RectEncart.Top)
            Dim pt3 = New Point(RectEncart.Left, RectEncart.Top + RectEncart.Height)
            Dim pt4 = New Point(RectEncart.Left + RectEncart.Width, RectEncart.Top + RectEncart.Height)

            'poignee NWSE
            DrawPanNWSE(g, pt1.X, pt1.Y)
            'poignee NESW
            DrawPanNESW(g, pt2.X, pt2.Y)
            'poignee NESW
            DrawPanNESW(g, pt3.X, pt3.Y)
            'poignee NWSE
            DrawPanNWSE(g, pt4.X, pt4.Y)
            ' Width / 2 is a Double that is converted back to Integer with round-half-to-even.
            ' With Left 10 and Width 5, X = 12.5, which becomes 12.
            Dim pt0 = New Point(RectEncart.Left + RectEncart.Width / 2, RectEncart.Top + RectEncart.Height / 2)
            DrawPanALL(g, pt0.X, pt0.Y)

            ' Radius 3 gives a 6x6 square centred on each point; the centre gets one too.
            DrawCoin(g, RectFromCoin(pt1, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt2, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt3, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt4, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt0, 3), Color.Blue)
        End With
    End Sub
    ''' <summary>
    ''' Redraws the selected info block itself in its two modes, independently of the handles drawn
    ''' by DrawPoigneesInfosGPS.
    ''' </summary>
    Private Sub DrawSelectedInfosGPS(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieInfosGPS And mMode <> Fonctions.ModificationMode.SelectionInfosGPS Then Exit Sub

        If onInfosGPS Is Nothing Then Exit Sub
        With onInfosGPS
            onInfosGPS.Draw(g)
        End With
    End Sub

    ''' <summary>
    ''' Same handle layout as the inset, taken from the info block's mBounds rectangle.
    ''' </summary>
    Private Sub DrawPoigneesInfosGPS(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieInfosGPS And mMode <> Fonctions.ModificationMode.SelectionInfosGPS Then Exit Sub

        If onInfosGPS Is Nothing Then Exit Sub
        With onInfosGPS
            Dim Rectinfos As Rectangle
            Rectinfos = onInfosGPS.mBounds
            Dim mbord As New Utilities.Dessin.MyBord("Bleu")
            mbord.DrawRectangle(g, Rectinfos)
            Dim pt1 = New Point(Rectinfos.Left, Rectinfos.Top)
            Dim pt2 = New Point(Rectinfos.Left + Rectinfos.Width, Rectinfos.Top)
            Dim pt3 = New Point(Rectinfos.Left, Rectinfos.Top + Rectinfos.Height)
            Dim pt4 = New Point(Rectinfos.Left + Rectinfos.Width, Rectinfos.Top + Rectinfos.Height)

            'poignee NWSE
            DrawPanNWSE(g, pt1.X, pt1.Y)
            'poignee NESW
            DrawPanNESW(g, pt2.X, pt2.Y)
            'poignee NESW
            DrawPanNESW(g, pt3.X, pt3.Y)
            'poignee NWSE
            DrawPanNWSE(g, pt4.X, pt4.Y)
            Dim pt0 = New Point(Rectinfos.Left + Rectinfos.Width / 2, Rectinfos.Top + Rectinfos.Height / 2)
            DrawPanALL(g, pt0.X, pt0.Y)

            DrawCoin(g, RectFromCoin(pt1, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt2, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt3, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt4, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt0, 3), Color.Blue)
        End With
    End Sub


    ''' <summary>
    ''' The scale gets an orange 1-px outline, four-way arrows at its centre only, and OrangeRed
    ''' squares at the four corners and centre. Its bounds come from mCarte.mEchelle, which is not
    ''' tested for Nothing here.
    ''' </summary>
    Private Sub DrawPoigneesECHELLE(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieEchelle And mMode <> Fonctions.ModificationMode.SelectionEchelle Then Exit Sub
        With mCarte
            Dim Rect As Rectangle = .mEchelle.GetBounds

            Dim Pnout As New Pen(Color.Orange, 1.0!)
            g.DrawRectangle(Pnout, Rect)
            Pnout.Dispose()
            Dim pt1 = New Point(Rect.Left, Rect.Top)
            Dim pt2 = New Point(Rect.Left + Rect.Width, Rect.Top)
            Dim pt3 = New Point(Rect.Left, Rect.Top + Rect.Height)
            Dim pt4 = New Point(Rect.Left + Rect.Width, Rect.Top + Rect.Height)
            Dim pt5 = New Point(Rect.Left + Rect.Width / 2, Rect.Top + Rect.Height / 2)

            'poignee ALL
            DrawPanALL(g, pt5.X, pt5.Y)
            DrawCoin(g, RectFromCoin(pt1, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt2, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt3, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt4, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt5, 3), Color.OrangeRed)
        End With
    End Sub


    ''' <summary>
    ''' Same layout as the scale, but on onTitre's bounds; returns early when no title is selected.
    ''' </summary>
    Private Sub DrawPoigneesTITRE(g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieTitre And mMode <> Fonctions.ModificationMode.SelectionTitre Then Exit Sub
        If onTitre Is Nothing Then Exit Sub
        With onTitre
            Dim Rect As Rectangle = .GetBounds

            Dim Pnout As New Pen(Color.Orange, 1.0!)
            g.DrawRectangle(Pnout, Rect)
            Pnout.Dispose()
            Dim pt1 = New Point(Rect.Left, Rect.Top)
            Dim pt2 = New Point(Rect.Left + Rect.Width, Rect.Top)
            Dim pt3 = New Point(Rect.Left, Rect.Top + Rect.Height)
            Dim pt4 = New Point(Rect.Left + Rect.Width, Rect.Top + Rect.Height)
            Dim pt5 = New Point(Rect.Left + Rect.Width / 2, Rect.Top + Rect.Height / 2)

            'poignee ALL
            DrawPanALL(g, pt5.X, pt5.Y)
            DrawCoin(g, RectFromCoin(pt1, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt2, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt3, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt4, 3), Color.OrangeRed)
            DrawCoin(g, RectFromCoin(pt5, 3), Color.OrangeRed)
        End With
    End Sub
    ''' <summary>
    ''' In the three corner or resize modes, draws a 7x7 orange square 8 px in from the control's
    ''' right and bottom edges. For a 400x300 control it sits at (392,292). The four-way arrows 25
    ''' px in are added only in IsOnCoinCarte and TailleFenetre, not in DeplacementPucesCarte.
    ''' </summary>
    Private Sub DrawPuceCARTECTRL(g As Graphics)
        If mMode = Fonctions.ModificationMode.DeplacementPucesCarte Or mMode = Fonctions.ModificationMode.IsOnCoinCarte Or mMode = Fonctions.ModificationMode.TailleFenetre Then
            With Me
                Dim RectBord = New Rectangle(CInt(.Width - 8), CInt(.Height - 8), 7, 7)
                If mMode = Fonctions.ModificationMode.IsOnCoinCarte Or mMode = Fonctions.ModificationMode.TailleFenetre Then
                    DrawPanALL(g, CInt(.Width - 25), CInt(.Height - 25))
                End If
                DrawCoin(g, RectBord, Color.Orange)
            End With
        End If
    End Sub


    ''' <summary>
    ''' The drawing frame gets the fullest handle set: corners, centre and all four edge midpoints.
    ''' It also places the IsAjuste control just inside its top-left corner.
    ''' </summary>
    Private Sub DrawPoigneesCADREDESSIN(g As Graphics)
        ' Outside these two modes IsAjuste is hidden before exiting, so it disappears on the first
        ' paint after the mode changes.
        If mMode <> Fonctions.ModificationMode.ModifieCadreDessin And mMode <> Fonctions.ModificationMode.DeplacementPucesCarte Then IsAjuste.Visible = False : Exit Sub
        With mCarte
            Dim Rect As Rectangle = .mCadreDessin
            ' IsAjuste is made visible only when its anchor point lies inside the area being
            ' repainted. It is moved on every paint, so a frame at (50,40) puts it at (70,45).
            If Not IsAjuste.Visible Then If g.ClipBounds.Contains(Rect.X + 20, Rect.Y + 5) Then IsAjuste.Visible = True
            With IsAjuste
                .Location = New Point(Rect.X + 20, Rect.Y + 5)
            End With
            Dim Pnout As New Pen(Color.Green, 1.0!)
            g.DrawRectangle(Pnout, Rect)
            Pnout.Dispose()
            Dim pt1 = New Point(Rect.Left, Rect.Top)
            Dim pt2 = New Point(Rect.Left + Rect.Width, Rect.Top)
            Dim pt3 = New Point(Rect.Left, Rect.Top + Rect.Height)
            Dim pt4 = New Point(Rect.Left + Rect.Width, Rect.Top + Rect.Height)
            'poignee NWSE
            DrawPanNWSE(g, pt1.X, pt1.Y)
            'poignee NESW
            DrawPanNESW(g, pt2.X, pt2.Y)
            'poignee NESW
            DrawPanNESW(g, pt3.X, pt3.Y)
            'poignee NWSE
            DrawPanNWSE(g, pt4.X, pt4.Y)
            Dim pt0 = New Point(Rect.Left + Rect.Width / 2, Rect.Top + Rect.Height / 2)
            ' pt5 (bottom middle) and pt6 (top middle) get vertical arrow pairs; pt7 (left middle)
            ' and pt8 (right middle) get horizontal ones.
            Dim pt5 = New Point(Rect.Left + Rect.Width / 2, Rect.Top + Rect.Height)
            Dim pt6 = New Point(Rect.Left + Rect.Width / 2, Rect.Top)
            Dim pt7 = New Point(Rect.Left, Rect.Top + Rect.Height / 2)
            Dim pt8 = New Point(Rect.Left + Rect.Width, Rect.Top + Rect.Height / 2)

            DrawPanALL(g, pt0.X, pt0.Y)
            DrawPanNS(g, pt5.X, pt5.Y)
            DrawPanNS(g, pt6.X, pt6.Y)
            DrawPanWE(g, pt7.X, pt7.Y)
            DrawPanWE(g, pt8.X, pt8.Y)

            DrawCoin(g, RectFromCoin(pt1, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt2, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt3, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt4, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt0, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt5, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt6, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt7, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt8, 3), Color.Blue)
        End With

    End Sub
    ''' <summary>
    ''' Each arrow starts 5 px from the point and ends 20 px out, leaving the centre free for the
    ''' square handle. For x = 100 the right arrow runs 105 to 120 and the left one 95 to 80.
    ''' </summary>
    Private Sub DrawPanALL(g As Graphics, x As Integer, y As Integer)
        DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
        DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)

        DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
        DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
    End Sub
    Private Sub DrawPanNS(g As Graphics, x As Integer, y As Integer)
        DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
        DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
    End Sub
    Private Sub DrawPanWE(g As Graphics, x As Integer, y As Integer)
        DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
        DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)
    End Sub
    ''' <summary>
    ''' Diagonal pairs reuse DrawFlecheVerticale with both coordinates offset, so their gradient
    ''' stays vertical. One arrow runs from (x-5,y-5) to (x-20,y-20), the other from (x+5,y+5) to
    ''' (x+20,y+20).
    ''' </summary>
    Private Sub DrawPanNWSE(g As Graphics, x As Integer, y As Integer)
        DrawFlecheVerticale(g, x - 5, y - 5, x - 20, y - 20, True)
        DrawFlecheVerticale(g, x + 5, y + 5, x + 20, y + 20, False)
    End Sub
    ''' <summary>
    ''' Mirror of DrawPanNWSE: one arrow goes up-right toward (x+20,y-20), the other down-left
    ''' toward (x-20,y+20).
    ''' </summary>
    Private Sub DrawPanNESW(g As Graphics, x As Integer, y As Integer)
        DrawFlecheVerticale(g, x + 5, y - 5, x + 20, y - 20, True)
        DrawFlecheVerticale(g, x - 5, y + 5, x - 20, y + 20, False)
    End Sub
    ''' <summary>
    ''' Builds a fresh MyFleche on every call with a horizontal SteelBlue-to-transparent gradient
    ''' and fixed sizes. IsLeft only swaps which gradient colour is SteelBlue; callers pass True for
    ''' the arrow pointing toward smaller x.
    ''' </summary>
    Private Function DrawFlecheHorizontale(ByVal g As Graphics, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, ByVal IsLeft As Boolean)
        Dim Fleche As New Utilities.Dessin.MyFleche
        If IsLeft Then
            Fleche.Interieur.Col1 = Color.SteelBlue
            Fleche.Interieur.Col2 = Color.Transparent
        Else
            Fleche.Interieur.Col2 = Color.SteelBlue
            Fleche.Interieur.Col1 = Color.Transparent
        End If
        Fleche.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
        Fleche.Interieur.IsDegrade = True
        Fleche.Interieur.Opacite = 100

        Fleche.Width = 10
        Fleche.LargeurCap = 20
        Fleche.HauteurCap = 20
        Fleche.Retrait = 10
        Fleche.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
    End Function

    ''' <summary>
    ''' Vertical counterpart of DrawFlecheHorizontale. IsUp is True for the arrow heading toward
    ''' smaller y, which puts SteelBlue in Col1.
    ''' </summary>
    Private Function DrawFlecheVerticale(ByVal g As Graphics, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer, ByVal IsUp As Boolean)
        Dim Fleche As New Utilities.Dessin.MyFleche
        If IsUp Then
            Fleche.Interieur.Col1 = Color.SteelBlue
            Fleche.Interieur.Col2 = Color.Transparent
        Else
            Fleche.Interieur.Col2 = Color.SteelBlue
            Fleche.Interieur.Col1 = Color.Transparent
        End If
        Fleche.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
        Fleche.Interieur.IsDegrade = True
        Fleche.Interieur.Opacite = 100

        Fleche.Width = 10
        Fleche.LargeurCap = 20
        Fleche.HauteurCap = 20
        Fleche.Retrait = 10
        Fleche.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
    End Function
    ''' <summary>
    ''' Fills R in white, then outlines it with a 1-px pen of colour C. DrawRectangle covers Width+1
    ''' pixels, so a 6-wide R shows as a 7-pixel square.
    ''' </summary>
    Private Sub DrawCoin(g As Graphics, R As Rectangle, C As Color)

        Dim BckBrush As New SolidBrush(Color.White)
        g.FillRectangle(BckBrush, R)
        BckBrush.Dispose()

        Dim Pen As New Pen(C, 1.0!)
        g.DrawRectangle(Pen, R)
        Pen.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a square of side 2*Rayon whose top-left corner is Rayon above and left of the point.
    ''' For (100,50) with radius 3 the result is (97,47,6,6).
    ''' </summary>
    Private Function RectFromCoin(PtCoin As Point, Rayon As Integer) As Rectangle
        Dim Rect As New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        Return Rect
    End Function

    ''' <summary>
    ''' Stretches the graph's cached bitmap into its Bounds. Nothing is drawn when either the graph
    ''' or its bitmap is Nothing.
    ''' </summary>
    Private Sub DrawSelectedGraphGPS(ByVal g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieGraphGPS And mMode <> Fonctions.ModificationMode.SelectionGRAPHGPS Then Exit Sub

        If Not onGraphGPS Is Nothing AndAlso Not onGraphGPS.mBMPGraph Is Nothing Then
            g.DrawImage(onGraphGPS.mBMPGraph, onGraphGPS.Bounds)
        End If
    End Sub
    ''' <summary>
    ''' Dessine les poignees autour du graphique GPS selectionne
    ''' </summary>
    ''' <param name="g"></param>
    Private Sub DrawPoigneesGraphGPS(g As Graphics)
        ' Same handle layout as the inset, using the selected graph's Bounds.
        If mMode <> Fonctions.ModificationMode.ModifieGraphGPS And mMode <> Fonctions.ModificationMode.SelectionGRAPHGPS Then Exit Sub
        If onGraphGPS Is Nothing Then Exit Sub
        With onGraphGPS

            Dim RectPastille = .Bounds
            Dim mbord As New Utilities.Dessin.MyBord("Bleu")
            mbord.DrawRectangle(g, RectPastille)
            Dim pt1 = New Point(RectPastille.Left, RectPastille.Top)
            Dim pt2 = New Point(RectPastille.Left + RectPastille.Width, RectPastille.Top)
            Dim pt3 = New Point(RectPastille.Left, RectPastille.Top + RectPastille.Height)
            Dim pt4 = New Point(RectPastille.Left + RectPastille.Width, RectPastille.Top + RectPastille.Height)

            'poignee NWSE
            DrawPanNWSE(g, pt1.X, pt1.Y)
            'poignee NESW
            DrawPanNESW(g, pt2.X, pt2.Y)
            'poignee NESW
            DrawPanNESW(g, pt3.X, pt3.Y)
            'poignee NWSE
            DrawPanNWSE(g, pt4.X, pt4.Y)
            Dim pt0 = New Point(RectPastille.Left + RectPastille.Width / 2, RectPastille.Top + RectPastille.Height / 2)
            DrawPanALL(g, pt0.X, pt0.Y)

            DrawCoin(g, RectFromCoin(pt1, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt2, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt3, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt4, 3), Color.Blue)
            DrawCoin(g, RectFromCoin(pt0, 3), Color.Blue)
        End With
    End Sub

    ''' <summary>
    ''' Walks every band by index; each band that is not skipped paints itself onto g.
    ''' </summary>
    Public Sub DrawButtonBand(g As Graphics) Implements Selrazo.Utilities.Symboles.IBarreSymboleControl.DrawButtonBand
        Dim i As Integer
        For i = 0 To Me.mSymbolesButtonBandXml.Count - 1
            ' Toolbar-type bands and the Sample band (the toolbar editor's button catalogue) are
            ' skipped, and every other band draws itself.
            If mSymbolesButtonBandXml(i).mType = MySymboleButtonBand.TypeBarres.XML Or mSymbolesButtonBandXml(i).mType = MySymboleButtonBand.TypeBarres.Sample Then Continue For
            mSymbolesButtonBandXml(i).Draw(g)
        Next
    End Sub

    ''' <summary>
    ''' Dessine le cadre (rectangle) delimitant l'espace Carte utile 
    ''' </summary>
    Private Sub DrawCadre(g As Graphics)
        ' Width-1 and Height-1 are used because DrawRectangle reaches one pixel past its size. For
        ' a 200x100 P, the outline ends on pixel column 199 and row 99.
        Using PnCadre As New Pen(Color.Black)
            g.DrawRectangle(PnCadre, New Rectangle(0, 0, P.Width - 1, P.Height - 1))
        End Using
    End Sub

    ''' <summary>
    ''' trace le rectangle temporaire pendant une selection ( zoom, deplacement) pour dimensionnement avant execution de certaines fonctions
    ''' </summary>
    ''' <param name="g"></param>
    Friend Sub DessinRectangleSelectionTemporaire(ByVal g As Graphics)
        ' A zero or negative width or height draws nothing at all.
        If mTempRectSelection.Width > 0 And mTempRectSelection.Height > 0 Then
            ' Alpha 102 out of 255 makes a white veil about 40% opaque over the map.
            Dim Brush As New SolidBrush(Color.FromArgb(102, Color.White))
            Dim Pen As New Pen(Color.Black, 2.0!)

            Dim Pen2 As New Pen(Color.White, 2.0!)

            ' The white 2-on-2 dashed pen is drawn over the solid black pen, giving alternating
            ' black and white segments.
            Pen2.DashStyle = Drawing2D.DashStyle.Custom
            Dim DashValues As Single() = {2.0!, 2.0!}
            Pen2.DashPattern = DashValues
            ' Timer counts seconds since midnight. On even seconds the dash offset shifts by one
            ' dash length, so the black and white segments swap each second as long as the shape
            ' keeps being repainted. For example, 38 / 2 = 19 = Int(19), so the offset is set; 37
            ' leaves it at 0.
            Dim Timer As Integer = Math.Floor(DateAndTime.Timer)

            If Timer / 2 = Int(Timer / 2) Then Pen2.DashOffset = 2
            ' SelectionCercle draws the ellipse inscribed in the selection rectangle; every other
            ' mode draws the rectangle. Rectangle.Round converts the floating rectangle for the
            ' outline calls.
            If mMode = Fonctions.ModificationMode.SelectionCercle Then
                g.FillEllipse(Brush, mTempRectSelection)
                g.DrawEllipse(Pen, System.Drawing.Rectangle.Round(mTempRectSelection))
                g.DrawEllipse(Pen2, System.Drawing.Rectangle.Round(mTempRectSelection))
            Else
                g.FillRectangle(Brush, mTempRectSelection)
                g.DrawRectangle(Pen, System.Drawing.Rectangle.Round(mTempRectSelection))
                g.DrawRectangle(Pen2, System.Drawing.Rectangle.Round(mTempRectSelection))
            End If


            Brush.Dispose()
            Pen.Dispose()
            Pen2.Dispose()
        End If
    End Sub


    ''' <summary>
    ''' trace le rectangle de signalement pendant Is On 
    ''' </summary>
    ''' <param name="g"></param>
    Private Sub DessinRectangleIsOn(ByVal g As Graphics)
        ' The IsOn marker is a red 2-px outline with four-way arrows and a red square handle at
        ' its centre. Nothing is drawn when either side is zero or negative.
        If mRectIsOn.Width > 0 And mRectIsOn.Height > 0 Then
            Dim Pen As New Pen(Color.Red, 2.0!)
            Pen.DashStyle = Drawing2D.DashStyle.Solid

            g.DrawRectangle(Pen, mRectIsOn)

            ' CInt rounds the half-size centre to the nearest even integer on ties, so X 10 and
            ' Width 5 give 12.
            Dim pt5 = New Point(CInt(mRectIsOn.X + mRectIsOn.Width / 2), CInt(mRectIsOn.Y + mRectIsOn.Height / 2))
            DrawPanALL(g, pt5.X, pt5.Y)

            DrawCoin(g, RectFromCoin(pt5, 3), Color.Red)

            Pen.Dispose()
        End If
    End Sub

#End Region
#Region "Methodes"

    ''' <summary>
    ''' Annule la derniere action (sur l'Historique des Actions)
    ''' </summary>
    Public Sub Undo() Implements ICarteControl.Undo
        ' Undo and Redo do nothing when no map is loaded; otherwise the history is handled by
        ' mCarte.
        If mCarte Is Nothing Then Exit Sub
        mCarte.Undo()
    End Sub
    ''' <summary>
    ''' Refait la derniere action annulee (sur l'Historique des Actions)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Redo() Implements ICarteControl.Redo
        If mCarte Is Nothing Then Exit Sub
        mCarte.Redo()
    End Sub

    ''' <summary>
    ''' Both properties only store a flag in their backing field; setting them does not trigger a
    ''' repaint here.
    ''' </summary>
    Public Property IsVisibleAdresses As Boolean
        Get
            Return mIsVisibleAdresses
        End Get
        Set(value As Boolean)
            mIsVisibleAdresses = value
        End Set
    End Property

    Public Property IsVisibleDistanceAdresses As Boolean
        Get
            Return mIsVisibleDistanceAdresses
        End Get
        Set(value As Boolean)
            mIsVisibleDistanceAdresses = value
        End Set
    End Property

    ''' <summary>
    ''' IsExpire is checked before mCarte, so the zoom tool window opens only when that check passes
    ''' and a map exists.
    ''' </summary>
    Public Sub ZoomFactor()
        If IsExpire(False) Then Exit Sub
        If mCarte Is Nothing Then Exit Sub
        Formes.Tools.ToolWindowFactory.AfficherToolsZoom(Me)
    End Sub

    ''' <summary>
    ''' Only records the zoom direction in Fonctions.mSensZoom and sets the mode. Unlike
    ''' PassageModeNormal, it leaves the cursor unchanged.
    ''' </summary>
    Public Sub PassageModeZoom(Sens As Fonctions.ZoomSens)
        Fonctions.mSensZoom = Sens
        mMode = Fonctions.ModificationMode.Zoom
    End Sub

    Public Sub PassageModeNormal() Implements Selrazo.Carte.Base.Divers.ICarteControl.PassageModeNormal
        mMode = Fonctions.ModificationMode.Normal
        Me.Cursor = Cursors.Default
    End Sub

    Public Sub PassageModeDistanceLignes() Implements Selrazo.Carte.Base.Divers.ICarteControl.PassageModeDistanceLignes
        ' Starts a new point list when coming from normal mode or when none exists. When switching
        ' from another mode, the current measurement is kept and continued.
        If IsModeNormal() Or mDistancePts Is Nothing Then mDistancePts = New GeoProjections.MyTriPointArray
        mMode = Fonctions.ModificationMode.DistanceLignes
        Formes.Tools.ToolWindowFactory.AfficherToolsDistance(Me)
        P.Invalidate()
        Me.Cursor = Cursors.Cross
    End Sub

    ''' <summary>
    ''' All five items share one click handler, so the order of the Add calls fixes what each item
    ''' does in MenuZOOM_Click. The menu replaces any previous ContextMenuStrip on P.
    ''' </summary>
    Public Function ContexteMenuZOOM()
        Dim ClickZoom As New EventHandler(AddressOf MenuZOOM_Click)
        Dim MenuZoom As New ContextMenuStrip
        MenuZoom.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.1"), ClickZoom, Keys.None))
        MenuZoom.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.2"), ClickZoom, Keys.None))
        MenuZoom.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.3"), ClickZoom, Keys.None))
        MenuZoom.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.4"), ClickZoom, Keys.None))
        MenuZoom.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.5"), ClickZoom, Keys.None))
        P.ContextMenuStrip = MenuZoom
    End Function

    Private Sub MenuZOOM_Click(sender As Object, e As EventArgs)
        Dim Item = DirectCast(sender, ToolStripMenuItem)
        ' The clicked item's position chooses the action. 0 zooms in and 1 zooms out at
        ' Cursor.Position, 2 switches to hand mode, 3 does nothing and 4 returns to normal mode.
        Select Case Item.GetCurrentParent.Items.IndexOf(Item)
            Case 0
                PassageModeZoom(Fonctions.ZoomSens.Agrandir)
                mCarte.ZoomAgrandir(Cursor.Position.X, Cursor.Position.Y)
            Case 1
                PassageModeZoom(Fonctions.ZoomSens.Reduire)
                mCarte.ZoomReduire(Cursor.Position.X, Cursor.Position.Y)
            Case 2
                PassageModeMain()
            Case 3
            Case 4
                PassageModeNormal()
        End Select
    End Sub

    ''' <summary>
    ''' Adds six top-level items, each filled by a MyMenuManager setter. Items(n) is fetched right
    ''' after each Add, so the indices 0 to 5 must follow the Add order; only the data menu setter
    ''' is called without Me.
    ''' </summary>
    Public Sub ContexteMenuGeneral()
        Dim MenuGeneral As New ContextMenuStrip
        MenuGeneral.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.1"), Nothing, Keys.None))
        MyMenuManager.SetMenuFichier(DirectCast(MenuGeneral.Items(0), Selrazo.Windows.Forms.MyToolStripMenuItem), Me)
        MenuGeneral.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2Bis"), Nothing, Keys.None))
        MyMenuManager.SetMenuTrace(DirectCast(MenuGeneral.Items(1), Selrazo.Windows.Forms.MyToolStripMenuItem), Me)
        MenuGeneral.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.2"), Nothing, Keys.None))
        MyMenuManager.SetMenuCouchesTraceActive(DirectCast(MenuGeneral.Items(2), Selrazo.Windows.Forms.MyToolStripMenuItem), Me)
        MenuGeneral.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.3"), Nothing, Keys.None))
        MyMenuManager.SetMenuOutils(DirectCast(MenuGeneral.Items(3), Selrazo.Windows.Forms.MyToolStripMenuItem), Me)
        MenuGeneral.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("GPS.4"), Nothing, Keys.None))
        MyMenuManager.SetMenuCoordonnees(DirectCast(MenuGeneral.Items(4), Selrazo.Windows.Forms.MyToolStripMenuItem), Me)
        MenuGeneral.Items.Add(New Selrazo.Windows.Forms.MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.Select.1"), Nothing, Keys.None))
        MyMenuManager.SetMenuDonnees(DirectCast(MenuGeneral.Items(5), Selrazo.Windows.Forms.MyToolStripMenuItem))
        P.ContextMenuStrip = MenuGeneral
    End Sub
#End Region
End Class

End Namespace
