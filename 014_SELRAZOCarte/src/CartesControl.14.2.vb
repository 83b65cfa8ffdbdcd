' Paints hover and selection highlights over the map control, and every method draws straight onto
' the Graphics it is given. Most map-feature highlights wrap their drawing in g.Save/g.Restore and
' set g.Transform to mCarte.GetTransformMatrix(), so shapes are drawn in map coordinates and g
' comes back unchanged for the next painter. The active layer kind is parsed from the text of
' mPanelDC.ListeGroupe into a TypeDeParent. Hover uses mSelectedIndice, group selection uses
' mSelectedIDs, and GetIAttributableSelected supplies the matching layer collection. Styles come
' from CONFIG.CARTE (Survol* for hover, Selection* for selection), with line widths and bullet
' sizes rescaled by GetTransformRapportTrait so they keep their size under the map transform.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches
Imports SELRAZO.Carte.Couches.Cercles
Imports SELRAZO.Carte.Couches.Coupes
Imports SELRAZO.Carte.Couches.Flux
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Rubans
Imports SELRAZO.Config
Imports SELRAZO.Config.Langue
Imports SELRAZO.Data
Imports SELRAZO.Data.Divers
Imports SELRAZO.Geocodage
Imports SELRAZO.Graph
Imports SELRAZO.GUI
Imports SELRAZO.GUI.Base
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Parseur.GeoProjections.Mathematics
Imports SELRAZO.Parseur.GeoProjections.Voronoi.Mathematics
Imports SELRAZO.Parseur.VectoLib
Imports SELRAZO.Stat
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Calculs
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Windows.Forms
Imports SELRAZO.Carte.Fonctions
Imports System.Math
Imports SELRAZO.Graph.GraphControl


Partial Public Class CartesControl
    Inherits System.Windows.Forms.UserControl

#Region "Dessin des selectionnés"


#Region "Dessin des selectionnés individiellement"

    ''' <summary>
    ''' Draws the single item under the cursor, and only when IsDrawOnSurvol is True. For Carte,
    ''' Polygone, Point and Reseau it needs mSelectedIndice other than -1. For Flux and Cercle it
    ''' instead needs the hovered object held in onFlu or onCercle.
    ''' </summary>
    Friend Sub DrawSelectedCarte(ByVal g As System.Drawing.Graphics)


        If IsDrawOnSurvol = True Then

            ' Case is ignored. A text that names no TypeDeParent draws nothing.
            Dim type As TypeDeParent
            Try
                type = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text, True)
            Catch ex As ArgumentException
                Exit Sub
            End Try

            ' Cases are tested in order and at most one branch runs. An index of -1 skips the four
            ' indexed kinds.
            If mSelectedIndice <> -1 And type = TypeDeParent.Carte Then

                Dim Back As MyPathBackground = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolBack)

                ' The factor from GetTransformRapportTrait rescales the hover border before it is
                ' drawn under the map matrix.
                Dim f As Single = mCarte.GetTransformRapportTrait()
                Back.Bord.Inflate(f)

                Dim gs As GraphicsState = g.Save

                g.Transform = mCarte.GetTransformMatrix()

                ' Remembers whether the map's points were already open, so that ClosePTS runs only
                ' for what this method opened itself. A caller that had them open finds them still
                ' open.
                Dim IsOpen As Boolean = mCarte.IsOpenPTS

                If IsOpen = False Then mCarte.OpenPTS()

                ' The map is indexed by mSelectedIndice. A Nothing result draws nothing, but the
                ' open and close pair around it still balances.
                Dim Cart As MyCarte = mCarte(mSelectedIndice)

                If Not (Cart Is Nothing) Then
                    Dim isOpen2 As Boolean = Cart.IsOpenPTS
                    If isOpen2 = False Then Cart.OpenPTS()

                    ' The interior is painted before the contour, so the outline sits on top of
                    ' the fill.
                    Cart.DrawInterieur(g, Back)
                    Cart.DrawContour(g, Back)

                    If isOpen2 = False Then Cart.ClosePTS()
                End If

                If IsOpen = False Then mCarte.ClosePTS()

                ' Applies the reciprocal of f, the counterpart of the Inflate(f) above, before the
                ' state is restored.
                Back.Bord.Inflate(1 / f)
                g.Restore(gs)
            ElseIf mSelectedIndice <> -1 And type = TypeDeParent.Polygone Then


                Dim Back As MyPathBackground = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolBack)

                Dim f As Single = mCarte.GetTransformRapportTrait()
                Back.Bord.Inflate(f)

                Dim gs As GraphicsState = g.Save

                g.Transform = mCarte.GetTransformMatrix()

                ' The result of GetIAttributableSelected is assigned to a MyPolygones variable.
                ' This relies on the selected layer actually being a polygon collection whenever
                ' the parsed type is Polygone.
                Dim Polys As MyPolygones = GetIAttributableSelected()

                Dim poly As MyPolygone = Polys(mSelectedIndice)

                If Not (poly Is Nothing) Then

                    ' Only the background fill of the hover style is drawn on the polygon path. No
                    ' border is drawn for this kind.
                    Back.Back.Draw(g, poly.GetPath)

                End If

                g.Restore(gs)

            ElseIf mSelectedIndice <> -1 And type = TypeDeParent.Point Then

                Dim puce As MyPuce = New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolPuce)

                Dim f As Single = mCarte.GetTransformRapportTrait()

                ' Scales every bound of the hover bullet by f. With f = 0.5, bounds (-4,-4,8,8)
                ' become (-2,-2,4,4). The Single results are converted to Integer by rounding, so
                ' a width of 5 becomes 2.5 and then 2.
                puce.Bounds = New Rectangle(puce.Bounds.X * f, puce.Bounds.Y * f, puce.Bounds.Width * f, puce.Bounds.Height * f)

                Dim gs As GraphicsState = g.Save

                g.Transform = mCarte.GetTransformMatrix()

                Dim Villes As MyVilles = GetIAttributableSelected()

                Dim Ville As MyVille = Villes(mSelectedIndice)

                If Not (Ville Is Nothing) Then

                    Ville.DrawPuce(g, puce)

                End If

                g.Restore(gs)

            ElseIf mSelectedIndice <> -1 And type = TypeDeParent.Reseau Then

                Dim Bord As MyBordReseau = New MyBordReseau(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolBord)

                Dim gs As GraphicsState = g.Save

                g.Transform = mCarte.GetTransformMatrix()

                Dim Resos As MyReseaux = GetIAttributableSelected()

                Dim Reso As MyReseau = Resos(mSelectedIndice)

                If Not (Reso Is Nothing) Then

                    ' The network is drawn along its own mPts with the hover border style.
                    Reso.Draw(g, Reso.mPts, Bord)

                End If

                g.Restore(gs)

            ElseIf onFlu IsNot Nothing And type = TypeDeParent.Flux Then

                ' These assignments change the background of the hovered flux object itself to
                ' half-opaque plain red. The change is not undone after drawing.
                onFlu.mBack.Back.IsBack = True
                onFlu.mBack.Back.Col1 = Color.Red
                onFlu.mBack.Back.IsDegrade = False
                onFlu.mBack.Back.Opacite = 50

                Dim gs As GraphicsState = g.Save

                g.Transform = mCarte.GetTransformMatrix()

                onFlu.Draw(g)

                g.Restore(gs)

            ElseIf onCercle IsNot Nothing And type = TypeDeParent.Cercle Then


                ' Replaces the hovered circle's own mBack with the hover style before drawing it.
                ' The circle keeps that background afterwards.
                onCercle.mBack = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SurvolBack)


                Dim gs As GraphicsState = g.Save

                g.Transform = mCarte.GetTransformMatrix()

                onCercle.Draw(g)

                g.Restore(gs)


            End If
        End If
    End Sub

#End Region

#Region "Dessin des selectionnés groupés"

    ''' <summary>
    ''' Draws group-selection highlights only in the listed modes, which include normal, hand,
    ''' selection, moving and the per-layer Selected* modes.
    ''' </summary>
    Private Sub DrawSelectedCartes(ByVal g As System.Drawing.Graphics)

        If mMode = ModificationMode.Normal Or mMode = ModificationMode.DeplacementSelection Or mMode = ModificationMode.Selection Or mMode = ModificationMode.Main Or mMode = ModificationMode.SelectedCercles Or mMode = ModificationMode.SelectedFlux Or mMode = ModificationMode.SelectedPolygones Or mMode = ModificationMode.SelectedVilles Or mMode = ModificationMode.SelectedReseaux Then

            Dim type As TypeDeParent

            Try
                ' Unlike the hover path, this parse is case-sensitive. Any failure, including a
                ' case mismatch, falls back to Carte instead of drawing nothing.
                type = System.Enum.Parse(GetType(TypeDeParent), mPanelDC.ListeGroupe.Text)
            Catch ex As Exception
                type = TypeDeParent.Carte
            End Try
            DrawSelectedCartes(g, type)

        End If

    End Sub

    ''' <summary>
    ''' Draws every entry of mSelectedIDs using the layer kind Ti. An empty selection draws nothing
    ''' for any kind.
    ''' </summary>
    Private Sub DrawSelectedCartes(ByVal g As System.Drawing.Graphics, ByVal Ti As TypeDeParent)


        Select Case Ti

            Case TypeDeParent.Carte

                If mSelectedIDs.Count > 0 Then

                    Dim Back As MyPathBackground = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionBack)

                    Dim f As Single = mCarte.GetTransformRapportTrait()
                    Back.Bord.Inflate(f)

                    ' For maps, the transform is set and restored once per selected entry, so that
                    ' the drag offset below is applied fresh to each entry.
                    For c As Integer = 0 To mSelectedIDs.Count - 1
                        Dim Cart As MyCarte = mCarte(mSelectedIDs(c))

                        'translation du selectionné
                        Dim gs As GraphicsState = g.Save
                        g.Transform = mCarte.GetTransformMatrix()
                        If mMode = ModificationMode.DeplacementSelection Then
                            ' While a selection is being dragged, the drag offset mTranslateItems
                            ' is converted with GetReelCoordonneesFromPTPBox. The negated result
                            ' is appended after the map matrix, so the highlight follows the move
                            ' before it is committed.
                            Dim pt As MyTriPoint = mCarte.GetReelCoordonneesFromPTPBox(mTranslateItems.X, mTranslateItems.Y)
                            g.TranslateTransform(-pt.X, -pt.Y, MatrixOrder.Append)
                        End If

                        If Not (Cart Is Nothing) Then
                            Dim isOpen As Boolean = Cart.IsOpenPTS
                            If isOpen = False Then Cart.OpenPTS()

                            Cart.DrawInterieur(g, Back)
                            Cart.DrawContour(g, Back)
                            ' Selected maps also redraw their symbol, which the hover version does
                            ' not do.
                            Cart.DrawSymbole(g)

                            If isOpen = False Then Cart.ClosePTS()
                        End If
                        g.Restore(gs)

                    Next

                End If

            Case TypeDeParent.Point

                If mSelectedIDs.Count > 0 Then

                    Dim puce As MyPuce = New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionPuce)

                    Dim f As Single = mCarte.GetTransformRapportTrait()

                    ' Scales the selection bullet by f exactly as the hover bullet is scaled,
                    ' including the rounding to whole pixels.
                    puce.Bounds = New Rectangle(puce.Bounds.X * f, puce.Bounds.Y * f, puce.Bounds.Width * f, puce.Bounds.Height * f)

                    Dim gs As GraphicsState = g.Save

                    g.Transform = mCarte.GetTransformMatrix()

                    Dim Villes As MyVilles = GetIAttributableSelected()

                    ' IDs index the point collection directly. IDs that give Nothing are skipped.
                    For c As Integer = 0 To mSelectedIDs.Count - 1
                        Dim Ville As MyVille = Villes(mSelectedIDs(c))

                        If Not (Ville Is Nothing) Then

                            Ville.DrawPuce(g, puce)

                        End If
                    Next

                    g.Restore(gs)


                End If

            Case TypeDeParent.Polygone

                If mSelectedIDs.Count > 0 Then

                    Dim gs As GraphicsState = g.Save

                    g.Transform = mCarte.GetTransformMatrix()

                    Dim Back As MyPathBackground = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionBack)

                    Dim Polys As MyPolygones = GetIAttributableSelected()

                    For c As Integer = 0 To mSelectedIDs.Count - 1
                        Dim poly As MyPolygone = Polys(mSelectedIDs(c))

                        If Not (poly Is Nothing) Then
                            Dim isOpen As Boolean = poly.IsOpenPTS
                            ' Opens the polygon's points only when they are closed, because its
                            ' path is read while open. The points are closed again only in that
                            ' case.
                            If isOpen = False Then poly.OpenPTS()

                            Back.Back.Draw(g, poly.GetPath)
                            If isOpen = False Then poly.ClosePTS()

                        End If
                    Next

                    g.Restore(gs)

                End If

            Case TypeDeParent.Reseau

                If mSelectedIDs.Count > 0 Then

                    Dim gs As GraphicsState = g.Save

                    g.Transform = mCarte.GetTransformMatrix()

                    Dim Bord As MyBordReseau = New MyBordReseau(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionBord)

                    Dim Resos As MyReseaux = GetIAttributableSelected()

                    For c As Integer = 0 To mSelectedIDs.Count - 1
                        Dim Reso As MyReseau = Resos(mSelectedIDs(c))

                        If Not (Reso Is Nothing) Then
                            Dim isOpen As Boolean = Reso.IsOpenPTS
                            If isOpen = False Then Reso.OpenPTS()

                            Reso.Draw(g, Reso.mPts, Bord)

                            If isOpen = False Then Reso.ClosePTS()
                        End If

                    Next

                    g.Restore(gs)

                End If

            Case TypeDeParent.Cercle

                If mSelectedIDs.Count > 0 Then

                    Dim Back As MyPathBackground = New MyPathBackground(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionBack)

                    Dim gs As GraphicsState = g.Save

                    g.Transform = mCarte.GetTransformMatrix()

                    Dim Ronds As MyCercles = GetIAttributableSelected()

                    For c As Integer = 0 To mSelectedIDs.Count - 1
                        Dim Rond As MyCercle = Ronds(mSelectedIDs(c))

                        If Not (Rond Is Nothing) Then
                            ' Each selected circle's Bounds is overwritten with the map's Bounds
                            ' before its path is built. This assignment persists on the circle.
                            Rond.Bounds = mCarte.Bounds
                            Back.Back.Draw(g, Rond.GetPath())
                        End If

                    Next

                    g.Restore(gs)

                End If
            Case TypeDeParent.Flux

                If mSelectedIDs.Count > 0 Then

                    ' Flux selection uses a fixed style instead of a configured one: a half-opaque
                    ' red-to-yellow linear gradient. Its border width is 6 scaled by f, so f = 0.5
                    ' gives 3.
                    Dim Back As MyPathBackground = New MyPathBackground(False)
                    Back.Back.IsBack = True
                    Back.Back.Col1 = Color.Red
                    Back.Back.Col2 = Color.Yellow
                    Back.Back.Opacite = 50
                    Back.Back.BackDegrade = SELRAZO.Config.IBack.TypeDegrade.Lineaire
                    Dim f As Single = mCarte.GetTransformRapportTrait()
                    Back.Bord.DWidth1 = 6 * f

                    Dim gs As GraphicsState = g.Save

                    g.Transform = mCarte.GetTransformMatrix()

                    Dim Ronds As MyFlux = GetIAttributableSelected()

                    For c As Integer = 0 To mSelectedIDs.Count - 1
                        Dim Rond As MyFlu = Ronds(mSelectedIDs(c))

                        If Not (Rond Is Nothing) Then
                            Back.Back.Draw(g, Rond.GetPath())
                        End If

                    Next

                    g.Restore(gs)

                End If

        End Select

    End Sub

#End Region

#Region "Dessin des selectionnés particuliers"

    ''' <summary>
    ''' Sets the selected network's Trait to the configured selection border on every paint, then
    ''' draws the network under the map matrix.
    ''' </summary>
    Private Sub DrawSelectedReseau(ByVal g As System.Drawing.Graphics)

        If mSelReseau IsNot Nothing Then

            mSelReseau.Trait = New MyBordReseau(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionBord)

            Dim gs As GraphicsState = g.Save

            g.Transform = mCarte.GetTransformMatrix()

            mSelReseau.Draw(g)

            g.Restore(gs)

        End If

    End Sub

    Private Sub DrawSelectedGraphLegende(ByVal g As System.Drawing.Graphics)

        ' The legend graph is drawn only while a graph legend is being selected or modified, and
        ' only if the selected layer has Intervals.
        If mMode = ModificationMode.SelectionGraphLegende Or mMode = ModificationMode.ModifieGraphLegende Then

            Dim selT As IAttributable = Me.GetIAttributableSelected

            If Not selT Is Nothing Then

                If selT.Intervals IsNot Nothing Then

                    selT.Intervals.DrawGraph(g)

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' The report is drawn first and its handles afterwards, so the handles stay on top. Table and
    ''' chart follow the same order.
    ''' </summary>
    Private Sub DrawSelectedRapport(ByVal g As System.Drawing.Graphics)
        If mSelRapp IsNot Nothing Then
            mSelRapp.Draw(g)
            DrawPoigneesRAPPORT(g)
        End If
    End Sub

    Private Sub DrawSelectedTableau(ByVal g As System.Drawing.Graphics)

        If mSelTableau IsNot Nothing Then
            mSelTableau.Draw(g)
            DrawPoigneesTABLEAU(g)
        End If

    End Sub

    Private Sub DrawSelectedGraphique(ByVal g As System.Drawing.Graphics)

        If mSelGraphique IsNot Nothing Then
            mSelGraphique.Draw(g)
            DrawPoigneesGRAPHIQUE(g)
        End If

    End Sub

    ''' <summary>
    ''' Draws the selected town's bullet under the map matrix.
    ''' </summary>
    Private Sub DrawSelectedVille(ByVal g As System.Drawing.Graphics)

        If mSelVille IsNot Nothing Then

            Dim gs As GraphicsState = g.Save

            g.Transform = mCarte.GetTransformMatrix()

            'activer pour avoir les bons rapports
            mSelVille.oC = mCarte


            mSelVille.DrawPuce(g)

            g.Restore(gs)

        End If

    End Sub

    Private Sub DrawSelectedObjet(ByVal g As System.Drawing.Graphics)

        If mSelObjet IsNot Nothing Then

            'activer pour avoir les bons rapports
            mSelObjet.oC = mCarte
            mSelObjet.Draw(g)

        End If

    End Sub

    ''' <summary>
    ''' Draws the selected polygon with its owning polygon set (oP) opened for the duration. The set
    ''' is closed again only if it was closed before.
    ''' </summary>
    Private Sub DrawSelectedPolygones(ByVal g As System.Drawing.Graphics)

        If mSelPoly IsNot Nothing Then

            Dim gs As GraphicsState = g.Save


            g.Transform = mCarte.GetTransformMatrix()

            Dim IsOpen As Boolean = mSelPoly.oP.IsOpenPTS

            If IsOpen = False Then mSelPoly.oP.OpenPTS()

            mSelPoly.Draw(g)

            If IsOpen = False Then mSelPoly.oP.ClosePTS()

            g.Restore(gs)

        End If

    End Sub

    ''' <summary>
    ''' Uses the same open and close guard on oP as polygons, but sets no map transform. The circle
    ''' is drawn in whatever coordinates g already has.
    ''' </summary>
    Private Sub DrawSelectedCercles(ByVal g As System.Drawing.Graphics)

        If mSelCercle IsNot Nothing Then

            Dim isOpen As Boolean = mSelCercle.oP.IsOpenPTS

            If isOpen = False Then mSelCercle.oP.OpenPTS()
            mSelCercle.Draw(g)
            If isOpen = False Then mSelCercle.oP.ClosePTS()

        End If

    End Sub


#End Region

    ''' <summary>
    ''' Shown only in Voronoi mode. The points are used as-is, with no map transform, and CInt
    ''' rounds each coordinate to whole pixels.
    ''' </summary>
    Private Sub DrawSelectedEdgesVoronoi(ByVal g As System.Drawing.Graphics)

        If mMode = ModificationMode.Voronoi Then

            If mVoronoiGraph IsNot Nothing Then

                For Each item As Object In mVoronoiGraph.Vertizes
                    With CType(item, MyTriPoint)

                        ' Each vertex becomes a 4-pixel circle centred on the point by offsetting
                        ' its corner by 2.
                        g.DrawEllipse(System.Drawing.Pens.Black, CInt(.X) - 2, CInt(.Y) - 2, 4, 4)

                    End With
                Next
                For Each item As Object In mVoronoiGraph.Edges

                    With CType(item, VoronoiEdge)
                        Try
                            ' An edge is drawn only when both endpoints exist. A failure on one
                            ' edge is swallowed so the remaining edges are still drawn.
                            If (.VVertexA IsNot Nothing) And .VVertexB IsNot Nothing Then

                                g.DrawLine(System.Drawing.Pens.Brown, CInt(.VVertexA.X), CInt(.VVertexA.Y), CInt(.VVertexB.X), CInt(.VVertexB.Y))
                            End If
                        Catch ex As Exception
                        End Try
                    End With

                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Draws the path being built. Each point after the first is joined to the one before it by a
    ''' 2-pixel orange line. Points are used as given, with no conversion from map coordinates.
    ''' </summary>
    Private Sub DrawSelectedChemin(ByVal g As Graphics)


        Dim puce As MyPuce = New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionPuce)

        If mSelPointsChemin.Count > 0 Then

            For c As Integer = 0 To mSelPointsChemin.Count - 1
                Dim p As MyTriPoint = mSelPointsChemin(c)
                If c > 0 Then
                    Dim p2 As MyTriPoint = mSelPointsChemin(c - 1)
                    Using penChemin As New Pen(Color.Orange, 2)
                        g.DrawLine(penChemin, p2.X, p2.Y, p.X, p.Y)
                    End Using
                End If
                ' The 4-pixel disc is centred on the point, and its fill and border are drawn in
                ' that order.
                Dim Bounds As New System.Drawing.Rectangle(CInt(p.X - 2), CInt(p.Y - 2), 4, 4)

                puce.mBack.Back.DrawDisque(g, Bounds)
                puce.mBack.Bord.DrawDisque(g, Bounds)

            Next

        End If

    End Sub

    ''' <summary>
    ''' Draws the cut tool state: the cut points as a blue polyline, the current point in green, and
    ''' the two result shapes in translucent colours. All positions are converted from map
    ''' coordinates to control coordinates with GetPTPBoxFromReelCoordonnees.
    ''' </summary>
    Private Sub DrawSelectedPointsDecoupe(ByVal g As Graphics)

        Dim puce As MyPuce = New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionPuce)

        If mSelPoints.Count > 0 Then

            For c As Integer = 0 To mSelPoints.Count - 1
                Dim P As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(c))
                ' The 8-pixel disc is centred on the converted point. The segment back to the
                ' previous point is drawn after the disc, so the line lies over it.
                Dim Bounds As New System.Drawing.Rectangle(P.X - 4, P.Y - 4, 8, 8)
                puce.mBack.Back.Col1 = Color.Blue
                puce.mBack.Back.DrawDisque(g, Bounds)
                puce.mBack.Bord.DrawDisque(g, Bounds)
                If c > 0 Then
                    Dim p2 As PointF = mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(c - 1))

                    g.DrawLine(Pens.Blue, p2.X, p2.Y, P.X, P.Y)
                End If
            Next
        End If

        ' The green 10-pixel marker appears only when both X and Y of mSelPoint are non-zero. A
        ' point with either coordinate equal to 0 is not drawn.
        If Not mSelPoint.X = 0 And Not mSelPoint.Y = 0 Then

            Dim P As PointF = mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(mSelPoint))
            Dim Bounds As New System.Drawing.Rectangle(P.X - 5, P.Y - 5, 10, 10)
            puce.mBack.Back.Col1 = Color.Green
            puce.mBack.Back.DrawDisque(g, Bounds)
            puce.mBack.Bord.DrawDisque(g, Bounds)

        End If

        If mDecoupePath1 IsNot Nothing Then

            Dim b As New SolidBrush(MyColor.OpacityColor(Color.OrangeRed, 50))
            ' Converts every vertex of the first cut shape to control coordinates, then fills it
            ' as one polygon in half-opaque orange-red. The brush and path are disposed right
            ' after use.
            Dim poi() As PointF = mDecoupePath1.PathPoints
            For c As Integer = 0 To poi.Length - 1
                poi(c) = mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(poi(c)))

            Next

            Dim p As New GraphicsPath
            p.AddPolygon(poi)
            g.FillPath(b, p)
            b.Dispose()
            p.Dispose()

        End If

        ' Handles the second cut shape the same way as the first, filled in half-opaque blue.
        If mDecoupePath2 IsNot Nothing Then

            Dim b As New SolidBrush(MyColor.OpacityColor(Color.Blue, 50))
            Dim poi() As PointF = mDecoupePath2.PathPoints
            For c As Integer = 0 To poi.Length - 1
                poi(c) = mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(poi(c)))

            Next

            Dim p As New GraphicsPath
            p.AddPolygon(poi)

            g.FillPath(b, p)
            b.Dispose()
            p.Dispose()

        End If
    End Sub

    ''' <summary>
    ''' Both vertex lists hold points already in control coordinates. Each point gets an 8-pixel
    ''' disc in the selection bullet style, and an empty list draws nothing.
    ''' </summary>
    Private Sub DrawSommets(ByVal g As Graphics)

        If mSelSommets.Count > 0 Then

            Dim puce As MyPuce = New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionPuce)

            For c As Integer = 0 To mSelSommets.Count - 1
                Dim P As PointF = mSelSommets(c)

                Dim Bounds As New System.Drawing.Rectangle(P.X - 4, P.Y - 4, 8, 8)
                puce.mBack.Back.DrawDisque(g, Bounds)
                puce.mBack.Bord.DrawDisque(g, Bounds)

            Next
        End If

        If mSelSommetsDest.Count > 0 Then

            Dim puce As MyPuce = New MyPuce(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.SelectionPuce)

            For c As Integer = 0 To mSelSommetsDest.Count - 1
                Dim P As PointF = mSelSommetsDest(c)

                Dim Bounds As New System.Drawing.Rectangle(P.X - 4, P.Y - 4, 8, 8)
                puce.mBack.Back.DrawDisque(g, Bounds)
                puce.mBack.Bord.DrawDisque(g, Bounds)

            Next
        End If

    End Sub

    ''' <summary>
    ''' The selected flux draws itself with no transform or open and close step here.
    ''' </summary>
    Private Sub DrawSelectedFlux(ByVal g As Graphics)
        If Not mSelFlu Is Nothing Then

            mSelFlu.Draw(g)

        End If
    End Sub

    ''' <summary>
    ''' The title highlight appears only while the title is being selected or modified, and only
    ''' when a title is hovered or held in onTitre.
    ''' </summary>
    Private Sub DrawSelectedTitre(ByVal g As System.Drawing.Graphics)

        If mMode = ModificationMode.SelectionTitre Or mMode = ModificationMode.ModifieTitre Then

            If Not onTitre Is Nothing Then
                onTitre.Draw(g)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Redraws the map's own scale bar while it is being selected or modified.
    ''' </summary>
    Private Sub DrawSelectedEchelle(ByVal g As Graphics)

        If mMode = ModificationMode.SelectionEchelle Or mMode = ModificationMode.ModifieEchelle Then

            Dim laCarte As MyCarte = mCarte
            laCarte.mEchelle.Draw(g)

        End If

    End Sub

    Private Sub DrawSelectedLegende(ByVal g As Graphics)

        If Not onLegende Is Nothing Then

            onLegende.Draw(g)

        End If

    End Sub

    Private Sub DrawSelectedImage(ByVal g As Graphics)

        If mMode = ModificationMode.ModifieImage Or mMode = ModificationMode.SelectionImage Then

            If Not onImage Is Nothing Then

                ' The hovered image is drawn with the value 50 passed to its Draw call, and only
                ' in the image selection or modification modes.
                onImage.Draw(g, 50)

            End If

        End If

    End Sub

    Private Sub DrawSelectedEtiquette(ByVal g As System.Drawing.Graphics)
        If Not mSelEtiq Is Nothing Then

            Dim pt1 As Point = mSelEtiq.PositionTemporaire
            ' The leader line runs from the label's temporary position to that position plus its
            ' relative offset. A temporary position of (100,50) with an offset of (20,-10) draws a
            ' line to (120,40). The label is then drawn over the line's end.
            Dim pt2 As Point = New Point(mSelEtiq.PositionTemporaire.X + mSelEtiq.PositionRelative.X, mSelEtiq.PositionTemporaire.Y + mSelEtiq.PositionRelative.Y)

            Dim p As Pen = New Pen(Color.Black, 1)

            g.DrawLine(p, pt1, pt2)

            p.Dispose()

            mSelEtiq.Draw(g)

        End If

    End Sub

    Private Sub DrawSelectedEncart(ByVal g As Graphics)

        If mMode = ModificationMode.ModifieEncart Or mMode = ModificationMode.SelectionEncart Then

            If mSelEncart IsNot Nothing Then
                ' Clones both backgrounds of the inset before swapping in the orange and green
                ' preview styles at half opacity. Restoring the clones after DrawContour keeps the
                ' preview from becoming the inset's saved look, so the restore must stay after the
                ' draw.
                Dim previewBackEncart As MyPathBackground = mSelEncart.BackEncart.Clone
                Dim previewBackOrigine As MyPathBackground = mSelEncart.BackOrigine.Clone

                mSelEncart.BackEncart = New MyPathBackground("BouleOrange")
                mSelEncart.BackEncart.Back.Opacite = 50
                mSelEncart.BackOrigine = New MyPathBackground("BouleVerte")
                mSelEncart.BackOrigine.Back.Opacite = 50
                mSelEncart.DrawContour(g)
                mSelEncart.BackEncart = previewBackEncart
                mSelEncart.BackOrigine = previewBackOrigine

            End If

        End If

    End Sub


#End Region

End Class
