' Draws the on-screen selection handles for the map control's editable elements, a bottom-right
' resize grip, a docking overlay and a zoom context menu. Most DrawPoignees routines first check
' the current mMode and the matching selected-element field, then read that element's bounding
' rectangle and outline it. They then mark the corners and centre with small white squares
' (DrawCoin with RectFromCoin) and, for some elements, with gradient arrows built by the DrawPan
' helpers through DrawFlecheHorizontale and DrawFlecheVerticale. DrawPanDock hit-tests mPointDock
' against four anchor symbols around the visible centre and records the chosen anchor in
' NewAncrage. The routines share the control's state (mMode, the mSel fields, onTitre, onImage,
' mCarte, CsToAdd) and only read it, except for IsAjuste and NewAncrage.
Imports SELRAZO.Config.IBack
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config.Constantes.ConstCarte

Imports SELRAZO.Carte.Fonctions
Imports SELRAZO.Config.GlobalData.Impression
Imports SELRAZO.Config.Symboles
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Couches.Objets
Imports SELRAZO.Carte.Couches.Images
Imports SELRAZO.Carte.Couches.Titres
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Couches.Graphiques
Imports SELRAZO.Config
Imports SELRAZO.Windows.Forms


Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl
    Implements ICarteControl

#Region "Dessin de la carte"
    ''' <summary>
    ''' Draws handles for the selected inset only in ModifieEncart or SelectionEncart mode and only
    ''' when mSelEncart is set. Its outline uses a MyBordReseau built from a named style rather than
    ''' a plain pen, and its bounds come from ScreenBounds as a MyRectangleF.
    ''' </summary>
    Private Overloads Sub DrawPoigneesEncart(ByVal g As System.Drawing.Graphics)
        If Not (mMode = ModificationMode.ModifieEncart Or mMode = ModificationMode.SelectionEncart) Then Exit Sub
        If mSelEncart Is Nothing Then Exit Sub

        Dim bord As MyBordReseau
        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim rect As MyRectangleF
        rect = mSelEncart.ScreenBounds


        bord = New MyBordReseau("Bleu")
        bord.DrawRectangle(g, rect.ToRectangle)


        ' The corners are top-left (C1), top-right (C2), bottom-left (C3) and bottom-right (C4).
        ' The right and bottom edges are computed as Left+Width and Top+Height.
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)
        ' NWSE arrows go on the top-left and bottom-right corners and NESW arrows on the other
        ' two, so each corner's arrows lie along the diagonal that passes through it.
        Call DrawPanNWSE(g, ptC1.X, ptC1.Y)
        Call DrawPanNESW(g, ptC2.X, ptC2.Y)
        Call DrawPanNESW(g, ptC3.X, ptC3.Y)
        Call DrawPanNWSE(g, ptC4.X, ptC4.Y)

        ' Width / 2 is floating division, and the sum is narrowed to Integer with banker's
        ' rounding. For example, Left 10 and Width 5 give 12.5, which becomes 12, while Width 7
        ' gives 13.5, which becomes 14.
        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)
        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)
        ' Each square comes from RectFromCoin with a radius of 3, so it is a 6x6 box centred on
        ' the handle point. It is drawn after the arrows so it sits on top of them.
        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.Blue)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.Blue)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.Blue)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.Blue)
        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.Blue)
    End Sub
    ''' <summary>
    ''' Draws handles for the map's drawing frame (mCarte.mCadreDessin) in ModifieCadreDessin or
    ''' DeplacementPucesCarte mode: four corners, four edge midpoints and the centre. It also shows,
    ''' hides and moves the IsAjuste control.
    ''' </summary>
    Private Overloads Sub DrawPoigneesCADREDESSIN(ByVal g As System.Drawing.Graphics)
        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point
        Dim ptT As Point
        Dim ptB As Point
        Dim ptL As Point
        Dim ptR As Point

        ' In any other mode IsAjuste is hidden before exiting, so the control never stays visible
        ' outside frame editing.
        If Not (mMode = ModificationMode.ModifieCadreDessin Or mMode = ModificationMode.DeplacementPucesCarte) Then
            IsAjuste.Visible = False
            Exit Sub
        End If

        Dim crect As Rectangle
        crect = mCarte.mCadreDessin

        ' IsAjuste is made visible only when its anchor point, 20 px right of and 5 px below the
        ' frame's top-left corner, lies inside the area being repainted. Once visible it is not
        ' hidden here again, only moved.
        If Not IsAjuste.Visible Then
            If g.ClipBounds.Contains(crect.X + 20, crect.Y + 5) Then
                IsAjuste.Visible = True
            End If
        End If

        ' Within this With block only .Location refers to IsAjuste; everything else draws on g.
        With IsAjuste
            .Location = New Point(crect.X + 20, crect.Y + 5)
            Dim stylo As New Pen(Color.Green, 1)
            g.DrawRectangle(stylo, crect)
            stylo.Dispose()
            ptC1 = New Point(crect.Left, crect.Top)
            ptC2 = New Point(crect.Left + crect.Width, crect.Top)
            ptC3 = New Point(crect.Left, crect.Top + crect.Height)
            ptC4 = New Point(crect.Left + crect.Width, crect.Top + crect.Height)

            Call DrawPanNWSE(g, ptC1.X, ptC1.Y)
            Call DrawPanNESW(g, ptC2.X, ptC2.Y)
            Call DrawPanNESW(g, ptC3.X, ptC3.Y)
            Call DrawPanNWSE(g, ptC4.X, ptC4.Y)

            ' These are the centre and the edge midpoints. For crect (0,0,100,50): centre (50,25),
            ' bottom (50,50), top (50,0), left (0,25), right (100,25).
            ptCenter = New Point(crect.Left + crect.Width / 2, crect.Top + crect.Height / 2)
            ptB = New Point(crect.Left + crect.Width / 2, crect.Top + crect.Height)
            ptT = New Point(crect.Left + crect.Width / 2, crect.Top)
            ptL = New Point(crect.Left, crect.Top + crect.Height / 2)
            ptR = New Point(crect.Left + crect.Width, crect.Top + crect.Height / 2)

            Call DrawPanALL(g, ptCenter.X, ptCenter.Y)

            ' The top and bottom midpoints get a vertical arrow pair and the left and right
            ' midpoints a horizontal pair, each pointing across its edge.
            Call DrawPanNS(g, ptB.X, ptB.Y)
            Call DrawPanNS(g, ptT.X, ptT.Y)

            Call DrawPanWE(g, ptL.X, ptL.Y)
            Call DrawPanWE(g, ptR.X, ptR.Y)

            Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.Blue)
            Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.Blue)
            Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.Blue)
            Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.Blue)

            Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.Blue)
            Call DrawCoin(g, RectFromCoin(ptB, 3), Color.Blue)
            Call DrawCoin(g, RectFromCoin(ptT, 3), Color.Blue)
            Call DrawCoin(g, RectFromCoin(ptL, 3), Color.Blue)
            Call DrawCoin(g, RectFromCoin(ptR, 3), Color.Blue)

        End With

    End Sub
    ''' <summary>
    ''' Has no mode or null check of its own, so mSelRapp must be set before this is called, or
    ''' GetBounds fails with a NullReferenceException. It uses an orange outline and OrangeRed
    ''' squares.
    ''' </summary>
    Private Overloads Sub DrawPoigneesRAPPORT(ByVal g As System.Drawing.Graphics)
        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim rect As Rectangle
        rect = mSelRapp.GetBounds
        Dim stylo As New Pen(Color.Orange, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)
        ' Diagonal arrows are drawn at the report's corners. The table, graph, legend, scale and
        ' title variants draw only the centre arrows.
        Call DrawPanNWSE(g, ptC1.X, ptC1.Y)
        Call DrawPanNESW(g, ptC2.X, ptC2.Y)
        Call DrawPanNESW(g, ptC3.X, ptC3.Y)
        Call DrawPanNWSE(g, ptC4.X, ptC4.Y)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)
        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)
        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.OrangeRed)

        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.OrangeRed)

    End Sub
    ''' <summary>
    ''' Like the report variant, this has no mode or null check, so mSelTableau must already be set.
    ''' </summary>
    Private Overloads Sub DrawPoigneesTABLEAU(ByVal g As System.Drawing.Graphics)
        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim rect As Rectangle
        rect = mSelTableau.GetBounds
        Dim stylo As New Pen(Color.Orange, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ' The corner points are used only to place the squares; no corner arrows are drawn for
        ' tables.
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)
        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)
        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.OrangeRed)

        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.OrangeRed)

    End Sub
    ''' <summary>
    ''' Runs only in ModifieGraphique or SelectionGraphique mode with a selected graph. It draws the
    ''' outline, centre arrows and OrangeRed squares at the corners and centre.
    ''' </summary>
    Private Overloads Sub DrawPoigneesGRAPHIQUE(ByVal g As System.Drawing.Graphics)
        If Not (mMode = ModificationMode.ModifieGraphique Or mMode = ModificationMode.SelectionGraphique) Then Exit Sub
        If mSelGraphique Is Nothing Then Exit Sub

        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim rect As Rectangle = mSelGraphique.GetBounds()

        Dim stylo As New Pen(Color.Orange, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)
        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)
        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.OrangeRed)

        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.OrangeRed)

    End Sub
    ''' <summary>
    ''' Draws handles around the legend belonging to the selected attributable object's Intervals.
    ''' </summary>
    Private Overloads Sub DrawPoigneesGRAPHLEGENDE(ByVal g As Graphics)
        If Not (mMode = ModificationMode.ModifieGraphLegende Or mMode = ModificationMode.SelectionGraphLegende) Then Exit Sub

        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim selobj As IAttributable = GetIAttributableSelected()

        ' The selection is fetched through GetIAttributableSelected. The routine exits quietly
        ' when nothing is selected or the selection has no Intervals. mGraphLegend itself is not
        ' checked.
        If selobj Is Nothing Then Exit Sub

        If selobj.Intervals Is Nothing Then Exit Sub

        Dim rect As Rectangle = selobj.Intervals.mGraphLegend.GetBounds

        Dim stylo As New Pen(Color.Orange, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)
        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)

        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.OrangeRed)

        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.OrangeRed)

    End Sub

    ''' <summary>
    ''' Uses the scale bar owned by mCarte. Only the mode is checked, so mCarte.mEchelle must exist
    ''' in these two modes.
    ''' </summary>
    Private Overloads Sub DrawPoigneesECHELLE(ByVal g As System.Drawing.Graphics)
        If Not (mMode = ModificationMode.ModifieEchelle Or mMode = ModificationMode.SelectionEchelle) Then Exit Sub

        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim rect As Rectangle
        rect = mCarte.mEchelle.GetBounds
        Dim stylo As New Pen(Color.Orange, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)
        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)
        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.OrangeRed)

        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.OrangeRed)

    End Sub
    ''' <summary>
    ''' onTitre holds the title being edited. Without it nothing is drawn, even in a title mode.
    ''' </summary>
    Private Overloads Sub DrawPoigneesTITRE(ByVal g As System.Drawing.Graphics)
        If Not (mMode = ModificationMode.ModifieTitre Or mMode = ModificationMode.SelectionTitre) Then Exit Sub

        If onTitre Is Nothing Then Exit Sub

        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point
        Dim rect As Rectangle = onTitre.GetBounds
        Dim stylo As New Pen(Color.Orange, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)

        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)

        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.OrangeRed)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.OrangeRed)

        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.OrangeRed)


    End Sub
    ''' <summary>
    ''' Handles for the selected object use black for both the outline and the squares, with
    ''' diagonal arrows at every corner.
    ''' </summary>
    Private Overloads Sub DrawPoigneesOBJETS(ByVal g As System.Drawing.Graphics)
        If Not (mMode = ModificationMode.ModifieObjets Or mMode = ModificationMode.SelectionObjet) Then Exit Sub
        If mSelObjet Is Nothing Then Exit Sub

        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim rect As Rectangle = mSelObjet.GetBounds()
        Dim stylo As New Pen(Color.Black, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)
        Call DrawPanNWSE(g, ptC1.X, ptC1.Y)
        Call DrawPanNESW(g, ptC2.X, ptC2.Y)
        Call DrawPanNESW(g, ptC3.X, ptC3.Y)
        Call DrawPanNWSE(g, ptC4.X, ptC4.Y)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)

        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)

        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.Black)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.Black)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.Black)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.Black)
        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.Black)

    End Sub
    ''' <summary>
    ''' Handles for the image in onImage use its Bounds property, a black outline and green squares,
    ''' with diagonal arrows at the corners.
    ''' </summary>
    Private Overloads Sub DrawPoigneesIMAGE(ByVal g As System.Drawing.Graphics)
        If Not (mMode = ModificationMode.ModifieImage Or mMode = ModificationMode.SelectionImage) Then Exit Sub
        If onImage Is Nothing Then Exit Sub

        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point

        Dim rect As Rectangle = onImage.Bounds
        Dim stylo As New Pen(Color.Black, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)
        Call DrawPanNWSE(g, ptC1.X, ptC1.Y)
        Call DrawPanNESW(g, ptC2.X, ptC2.Y)
        Call DrawPanNESW(g, ptC3.X, ptC3.Y)
        Call DrawPanNWSE(g, ptC4.X, ptC4.Y)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)

        Call DrawPanALL(g, ptCenter.X, ptCenter.Y)

        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.Green)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.Green)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.Green)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.Green)
        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.Green)

    End Sub

    ''' <summary>
    ''' Previews the pending addition held in CsToAdd. Its contour is drawn first, then its bounds
    ''' outline and maroon squares on top, with no arrows. Nothing is drawn when CsToAdd is Nothing.
    ''' </summary>
    Private Overloads Sub DrawCSTOADD(ByVal g As System.Drawing.Graphics)
        If CsToAdd Is Nothing Then Exit Sub
        CsToAdd.DrawContourOnly(g)

        Dim ptC1 As Point
        Dim ptC2 As Point
        Dim ptC3 As Point
        Dim ptC4 As Point
        Dim ptCenter As Point
        Dim rect As Rectangle
        ' Bounds is converted with ToRectangle because the outline and handle points work in
        ' integer pixels.
        rect = CsToAdd.Bounds.ToRectangle
        Dim stylo As New Pen(Color.Black, 1)
        g.DrawRectangle(stylo, rect)
        stylo.Dispose()
        ptC1 = New Point(rect.Left, rect.Top)
        ptC2 = New Point(rect.Left + rect.Width, rect.Top)
        ptC3 = New Point(rect.Left, rect.Top + rect.Height)
        ptC4 = New Point(rect.Left + rect.Width, rect.Top + rect.Height)

        ptCenter = New Point(rect.Left + rect.Width / 2, rect.Top + rect.Height / 2)

        Call DrawCoin(g, RectFromCoin(ptC1, 3), Color.Maroon)
        Call DrawCoin(g, RectFromCoin(ptC2, 3), Color.Maroon)
        Call DrawCoin(g, RectFromCoin(ptC3, 3), Color.Maroon)
        Call DrawCoin(g, RectFromCoin(ptC4, 3), Color.Maroon)
        Call DrawCoin(g, RectFromCoin(ptCenter, 3), Color.Maroon)

    End Sub

    ''' <summary>
    ''' Draws the resize grip at the control's bottom-right corner in DeplacementPucesCarte,
    ''' IsOnCoinCarte or TailleFenetre mode.
    ''' </summary>
    Private Overloads Sub DrawPuceCARTECTRL(ByVal g As System.Drawing.Graphics)
        If Not (mMode = ModificationMode.DeplacementPucesCarte Or mMode = ModificationMode.IsOnCoinCarte Or mMode = ModificationMode.TailleFenetre) Then Exit Sub
        Dim R As Rectangle
        ' The 7x7 grip starts 8 px in from the right and bottom edges. On a 400x300 control it is
        ' (392,292,7,7), and its 1 px outline ends at pixel 399 and 299, just inside the client
        ' area.
        R = New Rectangle((Me.Width) - 8, (Me.Height) - 8, 7, 7)

        ' Four-way arrows are added 25 px in from the corner only while the grip is hovered or
        ' being dragged, not in plain DeplacementPucesCarte mode.
        If Me.mMode = ModificationMode.IsOnCoinCarte Or Me.mMode = ModificationMode.TailleFenetre Then
            DrawPanALL(g, Me.Width - 25, Me.Height - 25)
        End If

        Call DrawCoin(g, R, Color.Orange)
    End Sub

    ''' <summary>
    ''' Fills the square white, then strokes it with a 1 px pen in the given colour. DrawRectangle
    ''' covers Width+1 pixels, so a 6x6 square from RectFromCoin shows as 7x7. Both GDI objects are
    ''' disposed immediately.
    ''' </summary>
    Private Overloads Sub DrawCoin(ByVal g As System.Drawing.Graphics, ByVal R As Rectangle, ByVal C As Color)
        Dim Fond As New SolidBrush(Color.White)
        g.FillRectangle(Fond, R)
        Fond.Dispose()
        Dim stylo As New Pen(C, 1)
        g.DrawRectangle(stylo, R)
        stylo.Dispose()
    End Sub
    ''' <summary>
    ''' Builds a square of side 2*Rayon centred on the point. For example, (50,25) with Rayon 3
    ''' gives (47,22,6,6).
    ''' </summary>
    Private Overloads Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
        RectFromCoin = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
    End Function
    ''' <summary>
    ''' Draws four arrows that start 5 px from (x,y) and end 20 px away, leaving a 10 px gap around
    ''' the handle square. The flag is True for the arrows heading toward smaller x or y.
    ''' </summary>
    Private Overloads Sub DrawPanALL(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        Call DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
        Call DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)
        Call DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
        Call DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
    End Sub
    ''' <summary>
    ''' Draws only the vertical pair of the four-way pattern, above and below the point.
    ''' </summary>
    Private Overloads Sub DrawPanNS(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        Call DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
        Call DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
    End Sub
    ''' <summary>
    ''' Draws only the horizontal pair, left and right of the point.
    ''' </summary>
    Private Overloads Sub DrawPanWE(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        Call DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
        Call DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)
    End Sub
    ''' <summary>
    ''' Draws two diagonal arrows, up-left and down-right, each running from 5 px to 20 px out along
    ''' both axes. It calls DrawFlecheVerticale, so their gradient follows the vertical style.
    ''' </summary>
    Private Overloads Sub DrawPanNWSE(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        Call DrawFlecheVerticale(g, x - 5, y - 5, x - 20, y - 20, True)
        Call DrawFlecheVerticale(g, x + 5, y + 5, x + 20, y + 20, False)
    End Sub
    ''' <summary>
    ''' Draws the other diagonal: up-right (flag True) and down-left.
    ''' </summary>
    Private Overloads Sub DrawPanNESW(ByVal g As System.Drawing.Graphics, ByVal x As Integer, ByVal y As Integer)
        Call DrawFlecheVerticale(g, x + 5, y - 5, x + 20, y - 20, True)
        Call DrawFlecheVerticale(g, x - 5, y + 5, x - 20, y + 20, False)
    End Sub
    ''' <summary>
    ''' Creates a new MyFleche on every call and styles it before drawing between the two points.
    ''' IsLeft decides which gradient end gets SteelBlue and which gets Transparent, so left and
    ''' right arrows fade in opposite directions.
    ''' </summary>
    Private Overloads Function DrawFlecheHorizontale(ByVal g As System.Drawing.Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal IsLeft As Boolean)
        Dim f As New MyFleche
        If IsLeft Then
            f.mBack.Back.Col1 = Color.SteelBlue
            f.mBack.Back.Col2 = Color.Transparent
        Else
            f.mBack.Back.Col2 = Color.SteelBlue
            f.mBack.Back.Col1 = Color.Transparent
        End If
        ' The gradient axis is horizontal, matching the arrow direction, with full opacity. The
        ' border width and spacing values are fixed and are the same as in the vertical variant.
        f.mBack.Back.BackDegrade = TypeDegrade.Horizontale
        f.mBack.Back.IsDegrade = True
        f.mBack.Back.Opacite = 100
        f.mBack.Bord.DWidth1 = 10.0!
        f.mBack.Bord.DWidth2 = 10.0!
        f.mBack.Bord.Espace1 = 20.0!
        f.mBack.Bord.Espace2 = 20.0!
        f.mBack.Bord.EspaceDot = 10.0!
        f.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
    End Function
    ''' <summary>
    ''' Mirrors DrawFlecheHorizontale but uses a vertical gradient. IsUp swaps the colours the same
    ''' way IsLeft does, and the diagonal DrawPan helpers also use this method.
    ''' </summary>
    Private Overloads Function DrawFlecheVerticale(ByVal g As System.Drawing.Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal IsUp As Boolean)
        Dim f As New MyFleche
        If IsUp Then
            f.mBack.Back.Col1 = Color.SteelBlue
            f.mBack.Back.Col2 = Color.Transparent
        Else
            f.mBack.Back.Col2 = Color.SteelBlue
            f.mBack.Back.Col1 = Color.Transparent
        End If
        f.mBack.Back.BackDegrade = TypeDegrade.Verticale
        f.mBack.Back.IsDegrade = True
        f.mBack.Back.Opacite = 100
        f.mBack.Bord.DWidth1 = 10.0!
        f.mBack.Bord.DWidth2 = 10.0!
        f.mBack.Bord.Espace1 = 20.0!
        f.mBack.Bord.Espace2 = 20.0!
        f.mBack.Bord.EspaceDot = 10.0!
        f.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
    End Function

    ''' <summary>
    ''' Draws the docking overlay and updates NewAncrage, but only when IsPucesFlottantes is set.
    ''' Otherwise it draws nothing and leaves NewAncrage untouched. The four anchor symbols are
    ''' loaded by name on every call.
    ''' </summary>
    Private Overloads Sub DrawPanDock(ByVal g As System.Drawing.Graphics)

        If IsPucesFlottantes Then
            Dim mBk As MyPathBackground
            Dim sbImDwnRight As MySymbole = MySymbole.Open("AncrageBasDroite", True)
            Dim sbImDwnLeft As MySymbole = MySymbole.Open("AncrageBasGauche", True)
            Dim mBrd As MyBordReseau
            Dim sbImUpLeft As MySymbole = MySymbole.Open("AncrageHautGauche", True)
            Dim sbImUpRight As MySymbole = MySymbole.Open("AncrageHautDroite", True)
            Dim blabla As System.Drawing.RectangleF = g.VisibleClipBounds
            ' All placement is relative to the centre of the visible clip bounds, not of the
            ' control.
            Dim Centre As New PointF(blabla.X + blabla.Width / 2, blabla.Y + blabla.Height / 2)
            Dim decal As Integer = 40
            Dim taille As Integer = 40
            ' Each 40x40 target has its top-left corner at the centre ±40, so the layout is not
            ' symmetric. For a clip of (0,0,800,600) the centre is (400,300): Histo covers 440–480
            ' by 340–380, Table 360–400 by 340–380, Graph 360–400 by 260–300, and Rapport 440–480
            ' by 260–300.
            Dim Histo As New RectangleF(Centre.X + decal, Centre.Y + decal, taille, taille)
            Dim Table As New RectangleF(Centre.X - decal, Centre.Y + decal, taille, taille)
            Dim Graph As New RectangleF(Centre.X - decal, Centre.Y - decal, taille, taille)
            Dim Rapport As New RectangleF(Centre.X + decal, Centre.Y - decal, taille, taille)

            ' The preview zones are 100x200 strips at the clip corners. With an 800x600 clip the
            ' bottom-right zone is (700,400,100,200) and the top-left zone is (0,0,100,200).
            Dim rectAncreBasDroite As New RectangleF(blabla.X + blabla.Width - 100, blabla.Y + blabla.Height - 200, 100, 200)
            Dim rectAncreBasGauche As New RectangleF(blabla.X, blabla.Y + blabla.Height - 200, 100, 200)
            Dim rectAncreHautGauche As New RectangleF(blabla.X, blabla.Y, 100, 200)
            Dim rectAncreHautDroite As New RectangleF(blabla.X + blabla.Width - 100, blabla.Y, 100, 200)

            sbImDwnRight.Draw(g, Histo)
            sbImDwnLeft.Draw(g, Table)
            sbImUpLeft.Draw(g, Graph)
            sbImUpRight.Draw(g, Rapport)

            ' mPointDock is the pointer position tested against the four targets. The targets do
            ' not overlap, so at most one branch matches.
            Dim mx As Integer = mPointDock.X
            Dim my As Integer = mPointDock.Y
            mBk = New MyPathBackground("Vert30")
            ' The border is cloned before its colour and width are changed. The target outline
            ' therefore keeps the original "Vert30" border, while the highlighted zone gets a
            ' 5-wide gray border over the style's fill.
            mBrd = mBk.Bord.Clone
            mBk.Bord.Color1 = Drawing.Color.Gray
            mBk.Bord.DWidth1 = 5.0!

            ' Hovering the bottom-right target highlights the bottom-right zone and selects
            ' AncreEnum.BasDroite. The other branches follow the same pattern for their own
            ' corner.
            If Histo.Contains(mx, my) Then
                mBk.Back.DrawRectangle(g, rectAncreBasDroite)
                mBk.Bord.DrawRectangle(g, rectAncreBasDroite)
                mBrd.DrawRectangle(g, Histo)
                NewAncrage = AncreEnum.BasDroite
            ElseIf Table.Contains(mx, my) Then
                mBk.Back.DrawRectangle(g, rectAncreBasGauche)
                mBk.Bord.DrawRectangle(g, rectAncreBasGauche)
                mBrd.DrawRectangle(g, Table)
                NewAncrage = AncreEnum.BasGauche
            ElseIf Graph.Contains(mx, my) Then
                mBk.Back.DrawRectangle(g, rectAncreHautGauche)
                mBk.Bord.DrawRectangle(g, rectAncreHautGauche)
                mBrd.DrawRectangle(g, Graph)
                NewAncrage = AncreEnum.HautGauche
            ElseIf Rapport.Contains(mx, my) Then
                mBk.Back.DrawRectangle(g, rectAncreHautDroite)
                mBk.Bord.DrawRectangle(g, rectAncreHautDroite)
                mBrd.DrawRectangle(g, Rapport)
                NewAncrage = AncreEnum.HautDroite

            Else
                ' When the pointer is on none of the targets, the result is Flottant. So whenever
                ' the overlay is shown, NewAncrage is always assigned.
                NewAncrage = AncreEnum.Flottant

            End If

        End If
    End Sub

#End Region

#Region "Contextes menus"

    ''' <summary>
    ''' Gestion du clic droit pour une image Carte choisie
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Function ContexteMenuZOOM()

        ' Builds a new menu of five entries whose labels come from the Lang resource keys
        ' CarteControl.Menu1 to Menu5. All five share the MenuZOOM_Click handler, so that handler
        ' must tell them apart through its sender. The menu replaces whatever ContextMenu P had
        ' before.
        Dim EvZoom As EventHandler = AddressOf MenuZOOM_Click
        Dim mnu As New ContextMenu

        mnu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu1"), EvZoom, Shortcut.None))
        mnu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu2"), EvZoom, Shortcut.None))
        mnu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu3"), EvZoom, Shortcut.None))
        mnu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu4"), EvZoom, Shortcut.None))
        mnu.MenuItems.Add(New MyMenuItem(MyMenuItem.StyleItem.Normal, Lang.GetString("CarteControl.Menu5"), EvZoom, Shortcut.None))

        P.ContextMenu = mnu

    End Function

#End Region

#Region " Images "
#End Region


End Class
