' Draws the on-screen editing aids of the map control and holds its zoom context menu. The editing
' aids are outlines, white square handles and gradient arrow hints around the selected drawing
' frame, report, table, graph, graph legend, scale, title, object, image or pending item. Each
' DrawPoignees method reads one element's bounds, outlines it and places handles through
' RectFromCoin and DrawCoin, and arrows through the DrawPan helpers, which build on
' DrawFlecheHorizontale and DrawFlecheVerticale. Most of these methods first compare mMode against
' the element's modification and selection modes, so only the element being edited gets handles.
' DrawPanDock draws four anchoring targets and, while painting, sets NewAncrage from mPointDock.
' ContexteMenuZOOM builds a menu whose items MenuZOOM_Click tells apart by their position.
Imports Selrazo.Config
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Graphiques
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Config.Symboles
Imports Selrazo.Carte.Couches.Objets
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Fonctions
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Tableaux

Partial Public Class CartesControl
    Inherits UserControl
    Implements Selrazo.Carte.Base.Divers.ICarteControl

#Region "Declarations GLOBALES"
#End Region

#Region "Declarations GLOBALES POUR MODE DE SELECTION D'OBJET"
#End Region

#Region "Declarations GLOBALES TITRE"
#End Region

#Region "Gestion des poignées d'ajustement et de sélection des objets graphiques"

    ''' <summary>
    ''' Draws the drawing frame's green outline and nine handles: four corners, four edge midpoints
    ''' and the centre.
    ''' </summary>
    Private Sub DrawPoigneesCADREDESSIN(ByVal g As Graphics)
        ' In any other mode the IsAjuste button is hidden and nothing is drawn, so leaving these
        ' modes removes the button on the next paint.
        If mMode <> Selrazo.Carte.Fonctions.ModificationMode.ModifieCadreDessin And mMode <> Selrazo.Carte.Fonctions.ModificationMode.DeplacementPucesCarte Then
            'Masquage des boutons du carré de dessin;
            IsAjuste.Visible = False
            Exit Sub
        End If
        'S'il est tout petit on ne montre pas les poignées
        Dim rect2 As Rectangle = mCarte.mCadreDessin
        ' The button becomes visible only when its spot lies inside this paint's clip region. A
        ' paint that only touches another area leaves it hidden, and once shown it stays shown
        ' until the mode changes.
        If IsAjuste.Visible = False Then
            If g.ClipBounds.Contains(rect2.X + 20, rect2.Y + 5) Then
                IsAjuste.Visible = True
            End If
        End If
        ' The location is set again on every paint so the button follows the frame, 20 px right of
        ' and 5 px below its top-left corner; a frame at (100,50) puts it at (120,55).
        IsAjuste.Location = New Point(rect2.X + 20, rect2.Y + 5)

        Dim pen1 As Pen

        'Trace d'un pen vert pour le rectangle
        pen1 = New Pen(Color.Green, 1.0F)
        'Trace d'un trait vert pour le rectangle totale
        g.DrawRectangle(pen1, rect2)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        ' Corners are built from Left+Width and Top+Height, so a frame (100,50,200,120) has its
        ' bottom-right handle at (300,170), the same pixel where DrawRectangle ends the outline.
        PointHg = New Point(rect2.Left, rect2.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(rect2.Left + rect2.Width, rect2.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(rect2.Left, rect2.Top + rect2.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(rect2.Left + rect2.Width, rect2.Top + rect2.Height)

        'Position des 4 coins
        DrawPanNWSE(g, PointHg.X, PointHg.Y)
        ' Top-right and bottom-left take the NE-SW arrow pair, while top-left and bottom-right
        ' take NW-SE, so each pair points along the diagonal through its own corner.
        DrawPanNESW(g, PointHd.X, PointHd.Y)
        DrawPanNESW(g, PointBg.X, PointBg.Y)
        DrawPanNWSE(g, PointBd.X, PointBd.Y)

        'Point centre
        Dim PointCentre As Point
        ' VB "/" yields a Double, which is rounded half to even when converted to Integer. With
        ' Left 100 and Width 201 the centre X is 200.5, which becomes 200; with Width 203 it is
        ' 201.5, which becomes 202.
        PointCentre = New Point(rect2.Left + rect2.Width / 2, rect2.Top + rect2.Height / 2)

        'Point centre bas
        Dim PointCentreBas As Point
        PointCentreBas = New Point(rect2.Left + rect2.Width / 2, rect2.Top + rect2.Height)

        'Point centre haut
        Dim PointCentreHaut As Point
        PointCentreHaut = New Point(rect2.Left + rect2.Width / 2, rect2.Top)

        'Point centre gauche
        Dim PointCentreGauche As Point
        PointCentreGauche = New Point(rect2.Left, rect2.Top + rect2.Height / 2)

        'Point centre droit
        Dim PointCentreDroite As Point
        PointCentreDroite = New Point(rect2.Left + rect2.Width, rect2.Top + rect2.Height / 2)
        'Position des 5 autres poignées.
        DrawPanALL(g, PointCentre.X, PointCentre.Y)
        DrawPanNS(g, PointCentreBas.X, PointCentreBas.Y)
        DrawPanNS(g, PointCentreHaut.X, PointCentreHaut.Y)
        DrawPanWE(g, PointCentreGauche.X, PointCentreGauche.Y)
        DrawPanWE(g, PointCentreDroite.X, PointCentreDroite.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.Blue)
        ' All arrows are drawn before any square, so each white handle square covers the base of
        ' its arrows instead of being painted over.
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(PointCentreBas, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(PointCentreHaut, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(PointCentreGauche, 3), Color.Blue)
        DrawCoin(g, RectFromCoin(PointCentreDroite, 3), Color.Blue)
    End Sub

    ''' <summary>
    ''' Checks neither the mode nor Nothing and reads mSelRapp.GetBounds directly, so it must only
    ''' be called while a report is selected. Draws an orange outline, corner and centre arrows, and
    ''' OrangeRed handles at the corners and centre.
    ''' </summary>
    Private Sub DrawPoigneesRAPPORT(ByVal g As Graphics)
        Dim R As Rectangle = mSelRapp.GetBounds

        'Dessin d'un pen orange pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Orange, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Position des 4 coins
        DrawPanNWSE(g, PointHg.X, PointHg.Y)
        DrawPanNESW(g, PointHd.X, PointHd.Y)
        DrawPanNESW(g, PointBg.X, PointBg.Y)
        DrawPanNWSE(g, PointBd.X, PointBd.Y)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.OrangeRed)

    End Sub

    ''' <summary>
    ''' Draws the same as the report handles but with no corner arrows; only the centre gets the
    ''' four-way arrows. It also has no mode or Nothing check, so mSelTableau must be set before the
    ''' call.
    ''' </summary>
    Private Sub DrawPoigneesTABLEAU(ByVal g As Graphics)
        Dim R As Rectangle = mSelTableau.GetBounds

        'Dessin d'un pen orange pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Orange, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.OrangeRed)

    End Sub

    ''' <summary>
    ''' Draws only in ModifieGraphique or SelectionGraphique and only with a selected graph, so it
    ''' is safe to call on every paint. Only the centre gets arrows.
    ''' </summary>
    Private Sub DrawPoigneesGRAPHIQUE(ByVal g As Graphics)
        If (mMode <> Fonctions.ModificationMode.ModifieGraphique And mMode <> Fonctions.ModificationMode.SelectionGraphique) Then Exit Sub
        If mSelGraphique Is Nothing Then Exit Sub

        Dim R As Rectangle = mSelGraphique.GetBounds

        'Dessin d'un pen orange pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Orange, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.OrangeRed)
    End Sub


    ''' <summary>
    ''' Takes the legend from the Intervals of the currently selected layer factory. It exits when
    ''' that factory or its Intervals is Nothing, but mGraphLegend itself is used as found.
    ''' </summary>
    Private Sub DrawPoigneesGRAPHLEGENDE(ByVal g As Graphics)
        If (mMode <> Fonctions.ModificationMode.ModifieGraphLegende And mMode <> Fonctions.ModificationMode.SelectionGraphLegende) Then Exit Sub
        Dim lCoucheGraphique As MyCoucheFactory = GetCoucheFactorySelected()
        If lCoucheGraphique Is Nothing Then Exit Sub
        If lCoucheGraphique.Intervals Is Nothing Then Exit Sub

        Dim R As Rectangle = lCoucheGraphique.Intervals.mGraphLegend.GetBounds

        'Dessin d'un pen orange pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Orange, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.OrangeRed)
    End Sub


    ''' <summary>
    ''' Checks only the mode and then reads the bounds of the map's scale through mCarte.mEchelle.
    ''' </summary>
    Private Sub DrawPoigneesECHELLE(ByVal g As Graphics)
        If (mMode <> Fonctions.ModificationMode.ModifieEchelle And mMode <> Fonctions.ModificationMode.SelectionEchelle) Then Exit Sub

        Dim R As Rectangle = mCarte.mEchelle.GetBounds

        'Dessin d'un pen orange pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Orange, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.OrangeRed)

    End Sub

    ''' <summary>
    ''' Draws handles for the title referenced by onTitre, and only in ModifieTitre or
    ''' SelectionTitre.
    ''' </summary>
    Private Sub DrawPoigneesTITRE(ByVal g As Graphics)
        If (mMode <> Fonctions.ModificationMode.ModifieTitre And mMode <> Fonctions.ModificationMode.SelectionTitre) Then Exit Sub
        If onTitre Is Nothing Then Exit Sub
        Dim R As Rectangle = onTitre.GetBounds

        'Dessin d'un pen orange pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Orange, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.OrangeRed)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.OrangeRed)

    End Sub

    ''' <summary>
    ''' Draws a black outline and black handles, with corner arrows as well as the centre arrows,
    ''' while an object is being selected or modified.
    ''' </summary>
    Private Sub DrawPoigneesOBJETS(ByVal g As Graphics)
        If (mMode <> Fonctions.ModificationMode.ModifieObjets And mMode <> Fonctions.ModificationMode.SelectionObjet) Then Exit Sub
        If mSelObjet Is Nothing Then Exit Sub

        Dim R As Rectangle = mSelObjet.GetBounds

        'Dessin d'un pen noir pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Black, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Position des 4 coins
        DrawPanNWSE(g, PointHg.X, PointHg.Y)
        DrawPanNESW(g, PointHd.X, PointHd.Y)
        DrawPanNESW(g, PointBg.X, PointBg.Y)
        DrawPanNWSE(g, PointBd.X, PointBd.Y)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.Black)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.Black)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.Black)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.Black)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.Black)

    End Sub

    ''' <summary>
    ''' Reads the Bounds property of onImage, not GetBounds, and draws a black outline with green
    ''' handles and arrows at the corners and centre.
    ''' </summary>
    Private Sub DrawPoigneesIMAGE(ByVal g As Graphics)
        If (mMode <> Fonctions.ModificationMode.ModifieImage And mMode <> Fonctions.ModificationMode.SelectionImage) Then Exit Sub
        If onImage Is Nothing Then Exit Sub
        Dim R As Rectangle = onImage.Bounds

        'Dessin d'un pen noir pour le rectangle
        Dim pen1 As Pen
        pen1 = New Pen(Color.Black, 1.0F)

        'Dessin d'un rectangle
        g.DrawRectangle(pen1, R)
        'Suppression du pen
        pen1.Dispose()

        'Point haut gauche
        Dim PointHg As Point
        PointHg = New Point(R.Left, R.Top)

        'Point haut droit
        Dim PointHd As Point
        PointHd = New Point(R.Left + R.Width, R.Top)

        'Point bas gauche
        Dim PointBg As Point
        PointBg = New Point(R.Left, R.Top + R.Height)

        'Point bas droit
        Dim PointBd As Point
        PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

        'Position des 4 coins
        DrawPanNWSE(g, PointHg.X, PointHg.Y)
        DrawPanNESW(g, PointHd.X, PointHd.Y)
        DrawPanNESW(g, PointBg.X, PointBg.Y)
        DrawPanNWSE(g, PointBd.X, PointBd.Y)

        'Point centre
        Dim PointCentre As Point
        PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

        'Position de la poignée
        DrawPanALL(g, PointCentre.X, PointCentre.Y)

        'Coins du rectangle
        DrawCoin(g, RectFromCoin(PointHg, 3), Color.Green)
        DrawCoin(g, RectFromCoin(PointHd, 3), Color.Green)
        DrawCoin(g, RectFromCoin(PointBg, 3), Color.Green)
        DrawCoin(g, RectFromCoin(PointBd, 3), Color.Green)
        DrawCoin(g, RectFromCoin(PointCentre, 3), Color.Green)

    End Sub

    ''' <summary>
    ''' While CsToAdd is set, draws its contour and then maroon handles at its corners and centre,
    ''' with no arrows. Its bounds go through ToRectangle before drawing. When CsToAdd is Nothing,
    ''' nothing is drawn.
    ''' </summary>
    Private Sub DrawCSTOADD(ByVal g As Graphics)
        If CsToAdd IsNot Nothing Then
            CsToAdd.DrawContourOnly(g)

            Dim R As Rectangle = CsToAdd.Bounds.ToRectangle

            'Dessin d'un pen noir pour le rectangle
            Dim pen1 As Pen
            pen1 = New Pen(Color.Black, 1.0F)

            'Dessin d'un rectangle
            g.DrawRectangle(pen1, R)
            'Suppression du pen
            pen1.Dispose()

            'Point haut gauche
            Dim PointHg As Point
            PointHg = New Point(R.Left, R.Top)

            'Point haut droit
            Dim PointHd As Point
            PointHd = New Point(R.Left + R.Width, R.Top)

            'Point bas gauche
            Dim PointBg As Point
            PointBg = New Point(R.Left, R.Top + R.Height)

            'Point bas droit
            Dim PointBd As Point
            PointBd = New Point(R.Left + R.Width, R.Top + R.Height)

            'Point centre
            Dim PointCentre As Point
            PointCentre = New Point(R.Left + R.Width / 2, R.Top + R.Height / 2)

            'Coins du rectangle
            DrawCoin(g, RectFromCoin(PointHg, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(PointHd, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(PointBg, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(PointBd, 3), Color.Maroon)
            DrawCoin(g, RectFromCoin(PointCentre, 3), Color.Maroon)
        End If

    End Sub

    ''' <summary>
    ''' This draws the resize handle at the bottom-right corner of the control in
    ''' DeplacementPucesCarte mode, with the arrows while the corner is hovered or dragged.
    ''' </summary>
    Private Sub DrawPuceCARTECTRL(ByVal g As Graphics)
        'Traite le cas spécial des poignées de redimensionnement de le carte
        If Not (mMode = ModificationMode.DeplacementPucesCarte Or mMode = ModificationMode.IsOnCoinCarte Or mMode = ModificationMode.TailleFenetre) Then Exit Sub
        ' The square sits in the control's bottom-right corner; for a 400x300 control it is
        ' (392,292,7,7), and its outline ends at pixel 399,299, the last column and row.
        Dim RCoin As Rectangle = New Rectangle(Width - 8, Height - 8, 7, 7)
        ' Arrows appear only while the corner is hovered or the window is being resized. They are
        ' centred 25 px in from each edge, at (375,275) for a 400x300 control, so their tips stay
        ' 5 px short of the edges.
        If mMode = ModificationMode.IsOnCoinCarte Or mMode = ModificationMode.TailleFenetre Then
            DrawPanALL(g, Width - 25, Height - 25)
        End If
        DrawCoin(g, RCoin, Color.Orange)
    End Sub
    ''' <summary>
    ''' The square is filled white and then outlined in the given colour. This order matters:
    ''' filling last would paint over the outline's top and left edges, because DrawRectangle spans
    ''' one pixel more than FillRectangle.
    ''' </summary>
    Private Sub DrawCoin(ByVal g As Graphics, ByVal R As Rectangle, ByVal C As Color)
        Dim SB As New SolidBrush(Color.White)
        g.FillRectangle(SB, R)
        SB.Dispose()
        Dim P As New Pen(C, 1)
        g.DrawRectangle(P, R)
        P.Dispose()
    End Sub

    ''' <summary>
    ''' Returns a square twice Rayon wide, centred on the point. With (100,50) and Rayon 3 it
    ''' returns (97,47,6,6).
    ''' </summary>
    Private Function RectFromCoin(ByVal PtCoin As Point, ByVal Rayon As Integer) As Rectangle
        Dim R As Rectangle = New Rectangle(PtCoin.X - Rayon, PtCoin.Y - Rayon, 2 * Rayon, 2 * Rayon)
        Return R
    End Function

    ''' <summary>
    ''' Each arrow runs from 5 px to 20 px away from the point, leaving a gap for the handle square.
    ''' The flag is True for the arrows pointing toward smaller coordinates (left and up).
    ''' </summary>
    Private Sub DrawPanALL(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
        DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)
        DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
        DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
    End Sub
    Private Sub DrawPanNS(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        DrawFlecheVerticale(g, x, y + 5, x, y + 20, False)
        DrawFlecheVerticale(g, x, y - 5, x, y - 20, True)
    End Sub
    Private Sub DrawPanWE(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        DrawFlecheHorizontale(g, x + 5, y, x + 20, y, False)
        DrawFlecheHorizontale(g, x - 5, y, x - 20, y, True)
    End Sub
    ''' <summary>
    ''' The diagonal pair is drawn with the vertical helper, so its gradient runs vertically. At
    ''' (100,50) the up-left arrow goes from (95,45) to (80,30) and the down-right arrow from
    ''' (105,55) to (120,70).
    ''' </summary>
    Private Sub DrawPanNWSE(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        DrawFlecheVerticale(g, x - 5, y - 5, x - 20, y - 20, True)
        DrawFlecheVerticale(g, x + 5, y + 5, x + 20, y + 20, False)
    End Sub
    ''' <summary>
    ''' Draws the mirror diagonal: up-right from (x+5,y-5) to (x+20,y-20) and down-left from
    ''' (x-5,y+5) to (x-20,y+20).
    ''' </summary>
    Private Sub DrawPanNESW(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer)
        DrawFlecheVerticale(g, x + 5, y - 5, x + 20, y - 20, True)
        DrawFlecheVerticale(g, x - 5, y + 5, x - 20, y + 20, False)
    End Sub

    ''' <summary>
    ''' Builds a new MyFleche on each call with fixed width, cap size and Retrait. IsLeft decides
    ''' which gradient colour is SteelBlue and which is Transparent, so the arrows on opposite sides
    ''' of a handle fade in mirrored order.
    ''' </summary>
    Private Function DrawFlecheHorizontale(ByVal g As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal IsLeft As Boolean)
        Dim fl As New MyFleche
        If IsLeft Then
            fl.Interieur.Col1 = Color.SteelBlue
            fl.Interieur.Col2 = Color.Transparent
        Else
            fl.Interieur.Col2 = Color.SteelBlue
            fl.Interieur.Col1 = Color.Transparent
        End If
        fl.Interieur.BackDegrade = IInterieur.TypeDegrade.Horizontal
        fl.Interieur.IsDegrade = True
        fl.Interieur.Opacite = 100
        fl.Width = 10
        fl.LargeurCap = 20
        fl.HauteurCap = 20
        fl.Retrait = 10
        fl.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
    End Function
    ''' <summary>
    ''' Works the same as the horizontal helper, but with a vertical gradient and IsUp choosing
    ''' which end carries the SteelBlue colour.
    ''' </summary>
    Private Function DrawFlecheVerticale(ByVal g As Graphics, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer, ByVal IsUp As Boolean)
        Dim fl As New MyFleche
        If IsUp Then
            fl.Interieur.Col1 = Color.SteelBlue
            fl.Interieur.Col2 = Color.Transparent
        Else
            fl.Interieur.Col2 = Color.SteelBlue
            fl.Interieur.Col1 = Color.Transparent
        End If
        fl.Interieur.BackDegrade = IInterieur.TypeDegrade.Vertical
        fl.Interieur.IsDegrade = True
        fl.Interieur.Opacite = 100
        fl.Width = 10
        fl.LargeurCap = 20
        fl.HauteurCap = 20
        fl.Retrait = 10
        fl.Draw(g, New PointF(x1, y1), New PointF(x2, y2))
    End Function

    ''' <summary>
    ''' While the floating handles are active, draws four anchoring targets around the middle of the
    ''' visible area. It shows a preview of the dock zone under mPointDock and stores the matching
    ''' anchoring in NewAncrage, so the chosen anchoring comes from the latest paint.
    ''' </summary>
    Private Sub DrawPanDock(ByVal g As Graphics)
        If Not IsPucesFlottantes Then Exit Sub
        Dim mBCopy As Utilities.Dessin.MyBackground
        ' The four symbols are loaded by name on every call, one for each target square.
        Dim Symbole1 As MySymbole = MySymbole.Open("AncrageBasDroite", True)
        Dim Symbole2 As MySymbole = MySymbole.Open("AncrageBasGauche", True)
        Dim Symbole3 As MySymbole = MySymbole.Open("AncrageHautGauche", True)
        Dim Symbole4 As MySymbole = MySymbole.Open("AncrageHautDroite", True)

        Dim BCopy As MyBord
        'Calcul du centre de l'objet
        Dim r As RectangleF = g.VisibleClipBounds
        ' The centre is taken from the visible clip bounds, not from the control size; a clip of
        ' (0,0,600,400) gives (300,200).
        Dim Centre As PointF = New PointF(r.X + r.Width / 2, r.Y + r.Height / 2)

        'On place les boutons à 80 px du centre
        Dim LargeurDecal As Integer = 40 ' en demi largeur

        'Rectlangle du centre pour test de proximité
        Dim largeurCentre As Integer = 40
        Dim DG1, DG2, DG3, DG4 As RectangleF
        ' Each target is a 40x40 square whose nearest edges are 40 from the centre on each axis.
        ' Example: with the centre at (300,200), DG1 is (340,240,40,40) and DG2 is
        ' (220,240,40,40), which spans x 220 to 260.
        DG1 = New RectangleF(Centre.X + LargeurDecal, Centre.Y + LargeurDecal, largeurCentre, largeurCentre)
        DG2 = New RectangleF(Centre.X - LargeurDecal - largeurCentre, Centre.Y + LargeurDecal, largeurCentre, largeurCentre)
        DG3 = New RectangleF(Centre.X - LargeurDecal - largeurCentre, Centre.Y - LargeurDecal - largeurCentre, largeurCentre, largeurCentre)
        DG4 = New RectangleF(Centre.X + LargeurDecal, Centre.Y - LargeurDecal - largeurCentre, largeurCentre, largeurCentre)

        'Les rectangles de dessin
        Dim RBasDroite, RBasGauche, RHautGauche, RHautDroite As RectangleF
        ' Previews are 100x200 strips at the four corners of the visible area. With a clip of
        ' (0,0,600,400), RBasDroite is (500,200,100,200) and RHautGauche is (0,0,100,200).
        RBasDroite = New RectangleF(r.X + r.Width - 100, r.Y + r.Height - 200, 100, 200)
        RBasGauche = New RectangleF(r.X, r.Y + r.Height - 200, 100, 200)
        RHautGauche = New RectangleF(r.X, r.Y, 100, 200)
        RHautDroite = New RectangleF(r.X + r.Width - 100, r.Y, 100, 200)

        Symbole1.Draw(g, DG1)
        Symbole2.Draw(g, DG2)
        Symbole3.Draw(g, DG3)
        Symbole4.Draw(g, DG4)

        'Test de la position pour savoir s'il faut afficher une zone
        Dim X As Integer = mPointDock.X
        Dim Y As Integer = mPointDock.Y
        ' The preview style comes from the background named "Vert30", and only its border is
        ' changed to gray and width 5.
        mBCopy = New Utilities.Dessin.MyBackground("Vert30")
        ' The border is cloned before its colour and width change, so the hovered target keeps the
        ' original border while the preview strip gets the gray one.
        BCopy = mBCopy.Bord.Clone
        mBCopy.Bord.Color1 = Color.Gray
        mBCopy.Bord.DWidth1 = 5
        ' The targets sit in separate quadrants, so at most one can match. Example: with the
        ' centre at (300,200), mPointDock (350,250) lies in DG1 (340 to 380, 240 to 280), which
        ' shows the bottom-right preview and sets BasDroite.
        If DG1.Contains(X, Y) Then       'Bas Droite
            mBCopy.Interieur.DrawRectangle(g, RBasDroite)
            mBCopy.Bord.DrawRectangle(g, RBasDroite)
            BCopy.DrawRectangle(g, DG1)
            NewAncrage = AncreEnum.BasDroite
        ElseIf DG2.Contains(X, Y) Then       'Bas Gauche
            mBCopy.Interieur.DrawRectangle(g, RBasGauche)
            mBCopy.Bord.DrawRectangle(g, RBasGauche)
            BCopy.DrawRectangle(g, DG2)
            NewAncrage = AncreEnum.BasGauche
        ElseIf DG3.Contains(X, Y) Then   'Haut gauche
            mBCopy.Interieur.DrawRectangle(g, RHautGauche)
            mBCopy.Bord.DrawRectangle(g, RHautGauche)
            BCopy.DrawRectangle(g, DG3)
            NewAncrage = AncreEnum.HautGauche
        ElseIf DG4.Contains(X, Y) Then   'Haut droite
            mBCopy.Interieur.DrawRectangle(g, RHautDroite)
            mBCopy.Bord.DrawRectangle(g, RHautDroite)
            BCopy.DrawRectangle(g, DG4)
            NewAncrage = AncreEnum.HautDroite
        Else
            ' Any other position, including the 80 px gap between the targets, resets the
            ' anchoring to Flottant.
            NewAncrage = AncreEnum.Flottant
        End If
    End Sub

    ''' <summary>
    ''' Builds a new five-item menu on each call from language entries Carte.Context.1.1 to 1.5, all
    ''' sharing one click handler. Assigning it to P replaces any menu set there before.
    ''' </summary>
    Public Function ContexteMenuZOOM()
        Dim hd As New EventHandler(AddressOf MenuZOOM_Click)
        Dim mC As New ContextMenuStrip

        mC.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.1"), hd, Keys.None))
        mC.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.2"), hd, Keys.None))
        mC.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.3"), hd, Keys.None))
        mC.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.4"), hd, Keys.None))
        mC.Items.Add(New MyToolStripMenuItem(NEWLANG.GetItemByNumber("Carte.Context.1.5"), hd, Keys.None))
        ' Item order here must match the index cases in MenuZOOM_Click, because the handler tells
        ' items apart only by their position.
        P.ContextMenuStrip = mC
    End Function

    ''' <summary>
    ''' Turns the clicked item's position into an action: 0 zoom in, 1 zoom out, 2 hand mode, 3
    ''' selection mode, 4 normal mode.
    ''' </summary>
    Private Sub MenuZOOM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim lCoucheGraphique As MyCoucheFactory = GetCoucheFactorySelected()
        ' With no layer factory selected, every item does nothing, including the three that only
        ' change mode.
        If lCoucheGraphique Is Nothing Then Exit Sub
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        ' The index is the item's place in its parent strip, so the third item gives 2 and
        ' switches to the hand mode.
        Dim index As Integer = item.GetCurrentParent.Items.IndexOf(item)
        Select Case index
            Case 0
                PassageModeZoom(ZoomSens.Agrandir)
                ' Zooming uses Cursor.Position read when the item is clicked, which is in screen
                ' coordinates.
                mCarte.ZoomAgrandir(Cursor.Position.X, Cursor.Position.Y)
            Case 1
                PassageModeZoom(ZoomSens.Reduire)
                mCarte.ZoomReduire(Cursor.Position.X, Cursor.Position.Y)
            Case 2
                PassageModeMain()
            Case 3
                PassageModeSelection()
            Case 4
                PassageModeNormal()
        End Select
    End Sub
#End Region

End Class
