' Paints the highlight overlay for whatever is currently selected on the map: items of a layer, a
' network, city, polygon, circle, flow, label, inset, title, scale, legend, image, report, table
' or chart, plus temporary geometry such as cut points, path points, vertices, isolines and
' Voronoi edges. Each routine reads a selection field of the control (mSel..., on..., mMode) and
' returns early when nothing is selected or the mode does not match. Map-space items are drawn
' after assigning mCarte.GetTransformMatrix inside a Save/Restore pair, while screen-space items
' are converted point by point with GetPTPBoxFromReelCoordonnees. Where a routine opens point data
' with OpenPTS only because it was closed, it closes it again afterwards. The last routine opens
' the filtered zone-group dialog.
Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Imports Selrazo.Parseur
Imports Selrazo.Carte.BiCouleurs
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Graphiques
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Carte.Couches.Duplication
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Utilities.Outils
Imports System.Diagnostics.CodeAnalysis
Imports Selrazo.Carte.Couches.Vues
Imports Selrazo.Carte.Legendes
Imports Selrazo.Carte.Base
Imports Selrazo.Data.ADO
Imports Selrazo.Parseur.GeoProjections

Partial Public Class CartesControl
    Inherits UserControl

    'Global fields

    'TMP Decoupe

    'Fonction Decoupage

#Region "Drawing Selection"

    ''' <summary>
    ''' Chooses a highlight style by IA.TypeParent and draws each ID in IA.SelectedIDs with it. IA's
    ''' point data is opened for the whole call and closed at the end only if this call opened it.
    ''' </summary>
    Private Sub DrawSelectedCartes(ByVal g As Graphics, ByVal IA As MyCoucheFactory)

        Dim _restorepts As Boolean = IA.IsOpenPTS
        If Not _restorepts Then IA.OpenPTS()

        Dim b As MyBackground
        Dim gt As Drawing2D.GraphicsState
        Dim c As MyCarte
        Dim i As Integer
        Dim MyScaleF As Single
        Select Case IA.TypeParent
            Case Fonctions.TypeDeParent.Carte
                b = New MyBackground(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionBack)
                ' The border is adjusted with the map's line ratio once, before the loop, so every
                ' selected zone shares the same adjusted style.
                MyScaleF = mCarte.GetTransformRapportTrait
                b.Bord.Inflate(MyScaleF)
                For i = 0 To IA.SelectedIDs.Count - 1
                    c = CType(IA.Item(IA.SelectedIDs(i)), MyCarte)
                    ' The transform is reassigned for each item, not multiplied. The appended move
                    ' offset therefore applies once per item, and the Restore returns the caller's
                    ' state after each one.
                    gt = g.Save
                    g.Transform = mCarte.GetTransformMatrix
                    If mMode = Fonctions.ModificationMode.DeplacementSelection Then
                        ' The move offset is kept in screen pixels, so it is appended after
                        ' the map transform.
                        g.TranslateTransform(mTranslateItems.X, mTranslateItems.Y, MatrixOrder.Append)
                    End If
                    ' An ID whose item is Nothing is skipped. The interior is drawn first, then
                    ' the contour, then the symbol, so the symbol ends up on top.
                    If c IsNot Nothing Then
                        Dim _restore As Boolean = c.IsOpenPTS
                        If Not _restore Then c.OpenPTS()
                        c.DrawInterieur(g, b)
                        c.DrawContour(g, b)
                        c.DrawSymbole(g)
                        If Not _restore Then c.ClosePTS()
                    End If
                    g.Restore(gt)
                Next
            Case Fonctions.TypeDeParent.Point
                Dim v As MyVille
                Dim ir As New Utilities.Dessin.MyPuce(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionPuce)
                MyScaleF = mCarte.GetTransformRapportTrait
                ' Each bounds component is scaled by the line ratio. For example, (-4,-4,8,8) with
                ' a ratio of 1.5 becomes (-6,-6,12,12).
                ir.Bounds = New Rectangle(CInt(ir.Bounds.X * MyScaleF), CInt(ir.Bounds.Y * MyScaleF), CInt(ir.Bounds.Width * MyScaleF), CInt(ir.Bounds.Height * MyScaleF))
                ' All points share one Save/Restore because no per-item move offset is applied
                ' here.
                gt = g.Save
                g.Transform = mCarte.GetTransformMatrix
                For i = 0 To IA.SelectedIDs.Count - 1
                    v = CType(IA.Item(IA.SelectedIDs(i)), MyVille)
                    If v IsNot Nothing Then v.DrawPuce(g, ir)
                Next
                g.Restore(gt)
            Case Fonctions.TypeDeParent.Polygone
                Dim gt1 As Drawing2D.GraphicsState = g.Save
                g.Transform = mCarte.GetTransformMatrix
                Dim b2 As New MyBackground(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionBack)
                If Not IA.IsOpenPTS Then IA.OpenPTS()
                Dim p As MyPolygone
                Dim t As Integer
                For t = 0 To IA.SelectedIDs.Count - 1
                    p = CType(IA.Item(IA.SelectedIDs(t)), MyPolygone)
                    If p Is Nothing Then Continue For
                    Dim _restore As Boolean = p.IsOpenPTS
                    If Not _restore Then p.OpenPTS()
                    ' Each polygon's hole paths are excluded from the clip so the fill leaves them
                    ' empty. Restoring gt2 drops that clip before the next polygon; otherwise the
                    ' exclusions of earlier polygons would keep narrowing it.
                    Dim gt2 As Drawing2D.GraphicsState = g.Save
                    Dim l1 As Drawing2D.GraphicsPath() = p.GetExcludePath
                    For Each _p As Drawing2D.GraphicsPath In l1
                        Dim reg As Region = New Region(_p)
                        g.ExcludeClip(reg)
                        reg.Dispose()
                    Next
                    b2.Interieur.Draw(g, p.GetPath)
                    g.Restore(gt2)
                    If Not _restore Then p.ClosePTS()
                Next
                g.Restore(gt1)
            Case Fonctions.TypeDeParent.Reseau
                Dim gt1 As Drawing2D.GraphicsState = g.Save
                g.Transform = mCarte.GetTransformMatrix
                ' Networks are highlighted with a border style only, passed to Draw with True.
                Dim b2 As New MyBord(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionBord)
                Dim rs As MyReseau
                For t As Integer = 0 To IA.SelectedIDs.Count - 1
                    rs = CType(IA.Item(IA.SelectedIDs(t)), MyReseau)
                    Dim restore_itm As Boolean = rs.IsOpenPTS
                    If Not restore_itm Then rs.OpenPTS()
                    rs.Draw(g, b2, True)
                    If Not restore_itm Then rs.ClosePTS()
                Next
                g.Restore(gt1)
            Case Fonctions.TypeDeParent.Cercle
                Dim b2 As New MyBackground(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionBack)
                Dim gt1 As Drawing2D.GraphicsState = g.Save
                g.Transform = mCarte.GetTransformMatrix
                Dim vr As MyCercle
                For t As Integer = 0 To IA.SelectedIDs.Count - 1
                    vr = CType(IA.Item(IA.SelectedIDs(t)), MyCercle)
                    b2.Interieur.Draw(g, vr.GetPath)
                Next
                g.Restore(gt1)
            Case Fonctions.TypeDeParent.Flux
                ' The flow highlight is built in code: a radial red-to-yellow gradient at opacity
                ' 50.
                Dim f As New MyFleche(False)
                f.Interieur.IsBack = True
                f.Interieur.Col1 = Color.Red
                f.Interieur.Col2 = Color.Yellow
                f.Interieur.Opacite = 50
                f.Interieur.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Radial

                MyScaleF = mCarte.GetTransformRapportTrait
                ' The width follows the line ratio. A ratio of 2 gives 12, which is passed to
                ' DrawFleche as CInt(12).
                f.Width = 6 * MyScaleF
                Dim gt1 As Drawing2D.GraphicsState = g.Save
                g.Transform = mCarte.GetTransformMatrix
                ' One arrow cap taken from f is shared by every selected flow and disposed once
                ' after the loop.
                Dim AA As Drawing2D.AdjustableArrowCap = f.GetAdjustableArrowCap
                Dim vr As MyFlu
                For t As Integer = 0 To IA.SelectedIDs.Count - 1
                    vr = CType(IA.Item(IA.SelectedIDs(t)), MyFlu)
                    f.DrawFleche(g, CInt(f.Width), vr.GetPath.PathPoints, AA)
                Next
                AA.Dispose()
                g.Restore(gt1)
        End Select

        ' Closes IA only when it was closed on entry, leaving its open state as the caller had it.
        If Not _restorepts Then IA.ClosePTS()

    End Sub

    ''' <summary>
    ''' Sets the selection border on mSelReseau's background before drawing. The assignment stays on
    ''' the object after the call.
    ''' </summary>
    Private Sub DrawSelectedReseau(ByVal g As Graphics)
        If mSelReseau Is Nothing Then Exit Sub
        mSelReseau.Back.Bord = New MyBord(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionBord)
        Dim gt As Drawing2D.GraphicsState = g.Save
        g.Transform = mCarte.GetTransformMatrix
        mSelReseau.Draw(g)
        g.Restore(gt)
    End Sub

    ''' <summary>
    ''' Drawn only in the two graph-legend modes, and only when the selected factory has Intervals.
    ''' </summary>
    Private Sub DrawSelectedGraphLegende(ByVal g As Graphics)
        If mMode = Fonctions.ModificationMode.SelectionGraphLegende _
                Or mMode = Fonctions.ModificationMode.ModifieGraphLegende Then
            Dim f As MyCoucheFactory = GetCoucheFactorySelected()
            If f IsNot Nothing AndAlso f.Intervals IsNot Nothing Then
                f.Intervals.DrawGraph(g)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drawn without a map transform, then its handles are drawn over it.
    ''' </summary>
    Private Sub DrawSelectedRapport(ByVal g As Graphics)
        If mSelRapp Is Nothing Then Exit Sub
        mSelRapp.Draw(g)
        DrawPoigneesRAPPORT(g)
    End Sub

    ''' <summary>
    ''' Same order as the report: the table first, then its handles.
    ''' </summary>
    Private Sub DrawSelectedTableau(ByVal g As Graphics)
        If mSelTableau Is Nothing Then Exit Sub
        mSelTableau.Draw(g)
        DrawPoigneesTABLEAU(g)
    End Sub

    ''' <summary>
    ''' Same order as the report: the chart first, then its handles.
    ''' </summary>
    Private Sub DrawSelectedGraphique(ByVal g As Graphics)
        If mSelGraphique Is Nothing Then Exit Sub
        mSelGraphique.Draw(g)
        DrawPoigneesGRAPHIQUE(g)
    End Sub

    ''' <summary>
    ''' Assigns mCarte as the city's parent before drawing its marker under the map transform.
    ''' </summary>
    Private Sub DrawSelectedVille(ByVal g As Graphics)
        If mSelVille Is Nothing Then Exit Sub
        Dim gt As Drawing2D.GraphicsState = g.Save
        g.Transform = mCarte.GetTransformMatrix
        mSelVille.ParentCarte = mCarte
        mSelVille.DrawPuce(g, True)
        g.Restore(gt)
    End Sub

    ''' <summary>
    ''' Gives the object the current map through oC. No transform is set here, so the caller's
    ''' transform applies.
    ''' </summary>
    Private Sub DrawSelectedObjet(ByVal g As Graphics)
        If mSelObjet Is Nothing Then Exit Sub
        mSelObjet.oC = mCarte
        mSelObjet.Draw(g)
    End Sub

    ''' <summary>
    ''' Opens point data on the polygon's Parent, not on the polygon, and draws under the map
    ''' transform.
    ''' </summary>
    Private Sub DrawSelectedPolygones(ByVal g As Graphics)
        If mSelPoly Is Nothing Then Exit Sub
        Dim gt As Drawing2D.GraphicsState = g.Save
        g.Transform = mCarte.GetTransformMatrix
        Dim _isopened As Boolean = mSelPoly.Parent.IsOpenPTS
        If Not _isopened Then mSelPoly.Parent.OpenPTS()
        mSelPoly.Draw(g)
        If Not _isopened Then mSelPoly.Parent.ClosePTS()
        g.Restore(gt)
    End Sub

    ''' <summary>
    ''' Unlike polygons, circles are drawn without setting the map transform here.
    ''' </summary>
    Private Sub DrawSelectedCercles(ByVal g As Graphics)
        If mSelCercle Is Nothing Then Exit Sub
        Dim _isopened As Boolean = mSelCercle.Parent.IsOpenPTS
        If Not _isopened Then mSelCercle.Parent.OpenPTS()
        mSelCercle.Draw(g)
        If Not _isopened Then mSelCercle.Parent.ClosePTS()
    End Sub

    ''' <summary>
    ''' Used only in Voronoi mode. Vertices become 4-pixel circles centred on their coordinates, and
    ''' edges become brown lines. Coordinates are used directly as pixels, with no transform.
    ''' </summary>
    Private Sub DrawSelectedEdgesVoronoi(ByVal g As Graphics)
        If mMode <> Fonctions.ModificationMode.Voronoi Then Exit Sub
        If mVoronoiGraph Is Nothing Then Exit Sub

        Dim edgetmp As Parseur.GeoProjections.Voronoi.Mathematics.VoronoiEdge
        Dim obj As Object
        For Each obj In mVoronoiGraph.Vertizes
            Dim tp As MyTriPoint = CType(obj, MyTriPoint)
            g.DrawEllipse(Pens.Black, CInt(tp.X) - 2, CInt(tp.Y) - 2, 4, 4)
        Next

        For Each obj In mVoronoiGraph.Edges
            edgetmp = CType(obj, Parseur.GeoProjections.Voronoi.Mathematics.VoronoiEdge)
            Try
                ' Edges lacking either endpoint are skipped. Any exception raised while drawing
                ' one edge is ignored, and the loop moves on to the next edge.
                If edgetmp.VVertexA Is Nothing Or edgetmp.VVertexB Is Nothing Then Continue For
                g.DrawLine(Pens.Brown, CInt(edgetmp.VVertexA.X), CInt(edgetmp.VVertexA.Y), CInt(edgetmp.VVertexB.X), CInt(edgetmp.VVertexB.Y))
            Catch

            End Try
        Next

    End Sub

    ''' <summary>
    ''' Isolines are stored as longitude/latitude. Each point goes through FromLongLat into map
    ''' coordinates, then the path is filled and outlined under the map transform.
    ''' </summary>
    Private Sub DrawSelectedIsoline(ByVal g As Graphics)
        If mSelIsolines.Count <= 0 Then Exit Sub
        Dim b As New MyBackground(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionBack)
        Dim gt As Drawing2D.GraphicsState = g.Save
        g.Transform = mCarte.GetTransformMatrix
        Dim pts, pts2 As MyTriPointArray
        Dim p As Drawing2D.GraphicsPath
        For i As Integer = 0 To mSelIsolines.Count - 1
            pts2 = mSelIsolines.Item(i)
            pts = New MyTriPointArray
            For k As Integer = 0 To pts2.Count - 1
                Dim tp As MyTriPoint = Me.FromLongLat(pts2(k).ToPointF)
                pts.AddSansBounds(tp)
            Next
            p = pts.GetPath
            ' An isoline whose path is Nothing is skipped, so neither its fill nor its outline is
            ' drawn.
            If p Is Nothing Then Continue For
            b.Interieur.Draw(g, p)
            b.Bord.Draw(g, p, True)
        Next
        g.Restore(gt)
    End Sub

    ''' <summary>
    ''' Converts longitude/latitude through FromLongLat, then to screen points with
    ''' GetPTPBoxFromReelCoordonnees, so no transform is set. It draws with the hover border style
    ''' rather than the selection one.
    ''' </summary>
    Friend Sub DrawSelectedCheminFromLonLat(ByVal g As Graphics)
        If mSelPointsCheminLonLat.Count <= 0 Then Exit Sub
        Dim b As New MyBord(Selrazo.Config.Déclarations.CONFIG.CARTE.SurvolBord)
        Dim pts, pts2 As MyTriPointArray
        Dim p As Drawing2D.GraphicsPath
        For i As Integer = 0 To mSelPointsCheminLonLat.Count - 1
            pts2 = mSelPointsCheminLonLat(i)
            pts = New MyTriPointArray
            For k As Integer = 0 To pts2.Count - 1
                Dim lp As PointF = mCarte.GetPTPBoxFromReelCoordonnees(Me.FromLongLat(pts2(k).ToPointF))
                pts.AddSansBounds(New MyTriPoint(lp.X, lp.Y))
            Next
            p = pts.GetPath
            If p IsNot Nothing Then b.Draw(g, p, False)
        Next
    End Sub

    ''' <summary>
    ''' Path points are already screen coordinates. Each one gets a 4-pixel disc centred on it, and
    ''' from the second point onward an orange 2-pixel line joins it to the previous point.
    ''' </summary>
    Private Sub DrawSelectedChemin(ByVal g As Graphics)
        Dim pi As New Utilities.Dessin.MyPuce(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionPuce)
        If mSelPointsChemin.Count > 0 Then
            Dim tp, tp2 As MyTriPoint
            Dim rinter As Rectangle
            For i As Integer = 0 To mSelPointsChemin.Count - 1
                tp = mSelPointsChemin(i)
                If i > 0 Then
                    tp2 = mSelPointsChemin(i - 1)
                    Using pn As New Pen(Color.Orange, 2)
                        g.DrawLine(pn, CSng(tp2.X), CSng(tp2.Y), CSng(tp.X), CSng(tp.Y))
                    End Using
                End If
                rinter = New Rectangle(CInt(tp.X - 2), CInt(tp.Y - 2), 4, 4)
                pi.Back.Interieur.DrawDisque(g, rinter)
                pi.Back.Bord.DrawDisque(g, rinter)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Cut points are stored in real coordinates and converted to screen points. Each becomes an
    ''' 8-pixel blue disc, and consecutive points are joined by blue lines.
    ''' </summary>
    Private Sub DrawSelectedPointsDecoupe(ByVal g As Graphics)
        Dim r As PointF
        Dim r1 As Rectangle
        Dim i As Integer
        Dim r2 As PointF
        Dim r3 As PointF
        Dim rinter As Rectangle
        Dim pi As New Utilities.Dessin.MyPuce(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionPuce)

        If mSelPoints.Count > 0 Then
            For i = 0 To mSelPoints.Count - 1
                r = mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(i))
                r1 = New Rectangle(CInt(r.X - 4), CInt(r.Y - 4), 8, 8)
                pi.Back.Interieur.Col1 = Color.Blue
                pi.Back.Interieur.DrawDisque(g, r1)
                pi.Back.Bord.DrawDisque(g, r1)
                If i > 0 Then
                    r2 = mCarte.GetPTPBoxFromReelCoordonnees(mSelPoints(i - 1))
                    g.DrawLine(Pens.Blue, CSng(r2.X), CSng(r2.Y), CSng(r.X), CSng(r.Y))
                End If
            Next
        End If

        ' The single point is drawn as a green 10-pixel disc only when both X and Y are nonzero. A
        ' point at (0,5), for example, is not drawn.
        If mSelPoint.X <> 0 And mSelPoint.Y <> 0 Then
            r3 = mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(mSelPoint))
            rinter = New Rectangle(CInt(r3.X - 5), CInt(r3.Y - 5), 10, 10)
            pi.Back.Interieur.Col1 = Color.Green
            pi.Back.Interieur.DrawDisque(g, rinter)
            pi.Back.Bord.DrawDisque(g, rinter)
        End If

        ' The points are converted inside the array that PathPoints returned and filled as a new
        ' polygon, so mDecoupePath1 keeps its real coordinates. The fill is orange-red at opacity
        ' 50.
        If mDecoupePath1 IsNot Nothing Then
            Dim _mi As Integer
            Dim br As New SolidBrush(Base.MyColor.OpacityColor(Color.OrangeRed, 50))
            Dim pts As PointF() = mDecoupePath1.PathPoints
            For _mi = 0 To pts.Length - 1
                pts(_mi) = mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(pts(_mi)))
            Next
            Dim p As New Drawing2D.GraphicsPath()
            p.AddPolygon(pts)
            g.FillPath(br, p)
            p.Dispose()
            br.Dispose()
        End If
        ' The second cut piece goes through the same conversion but is filled in blue, which tells
        ' the two halves apart.
        If mDecoupePath2 IsNot Nothing Then
            Dim _mi As Integer
            Dim br As New SolidBrush(Base.MyColor.OpacityColor(Color.Blue, 50))
            Dim pts As PointF() = mDecoupePath2.PathPoints
            For _mi = 0 To pts.Length - 1
                pts(_mi) = mCarte.GetPTPBoxFromReelCoordonnees(New MyTriPoint(pts(_mi)))
            Next
            Dim p As New Drawing2D.GraphicsPath()
            p.AddPolygon(pts)
            g.FillPath(br, p)
            p.Dispose()
            br.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Both vertex lists hold screen PointF values and are drawn as identical 8-pixel discs in the
    ''' selection bullet style.
    ''' </summary>
    Private Sub DrawSommets(ByVal g As Graphics)
        Dim r As PointF
        Dim i As Integer
        Dim pi As Utilities.Dessin.MyPuce
        Dim r1 As Rectangle

        If mSelSommets.Count > 0 Then
            pi = New Utilities.Dessin.MyPuce(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionPuce)
            For i = 0 To mSelSommets.Count - 1
                r = CType(mSelSommets.Item(i), PointF)
                r1 = New Rectangle(CInt(r.X - 4), CInt(r.Y - 4), 8, 8)
                pi.Back.Interieur.DrawDisque(g, r1)
                pi.Back.Bord.DrawDisque(g, r1)
            Next
        End If

        If mSelSommetsDest.Count > 0 Then
            pi = New Utilities.Dessin.MyPuce(Selrazo.Config.Déclarations.CONFIG.CARTE.SelectionPuce)
            For i = 0 To mSelSommetsDest.Count - 1
                r = CType(mSelSommetsDest.Item(i), PointF)
                r1 = New Rectangle(CInt(r.X - 4), CInt(r.Y - 4), 8, 8)
                pi.Back.Interieur.DrawDisque(g, r1)
                pi.Back.Bord.DrawDisque(g, r1)
            Next
        End If

    End Sub

    ''' <summary>
    ''' The selected flow draws itself, with True passed to its Draw.
    ''' </summary>
    Private Sub DrawSelectedFlux(ByVal g As Graphics)

        If mSelFlu Is Nothing Then Exit Sub
        mSelFlu.Draw(g, True)
    End Sub

    ''' <summary>
    ''' The title is drawn only in the title selection or modification modes, and only when onTitre
    ''' is set.
    ''' </summary>
    Private Sub DrawSelectedTitre(ByVal g As Graphics)
        If (mMode = Fonctions.ModificationMode.SelectionTitre Or mMode = Fonctions.ModificationMode.ModifieTitre) AndAlso onTitre IsNot Nothing Then
            onTitre.Draw(g)
        End If
    End Sub

    ''' <summary>
    ''' The map's scale is redrawn only in the scale selection or modification modes.
    ''' </summary>
    Private Sub DrawSelectedEchelle(ByVal g As Graphics)
        If mMode = Fonctions.ModificationMode.SelectionEchelle Or mMode = Fonctions.ModificationMode.ModifieEchelle Then
            Me.mCarte.mEchelle.Draw(g)
        End If
    End Sub


    Private Sub DrawSelectedLegende(ByVal g As Graphics)
        If onLegende Is Nothing Then Exit Sub
        onLegende.Draw(g)
    End Sub

    ''' <summary>
    ''' The image is drawn with 50 passed to Draw, and only in the two image modes.
    ''' </summary>
    Private Sub DrawSelectedImage(ByVal g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieImage And mMode <> Fonctions.ModificationMode.SelectionImage Then Exit Sub
        If Me.onImage Is Nothing Then Exit Sub
        onImage.Draw(g, 50)
    End Sub

#End Region

    ''' <summary>
    ''' dx/dy is the difference between the dragged label's relative position and the stored
    ''' label's. For example, (30,10) against (20,5) gives (10,5). Fused child labels are shifted by
    ''' that same delta, and a red line joins the temporary position to the temporary plus relative
    ''' position.
    ''' </summary>
    Private Sub DrawSelectedEtiquette(ByVal g As Graphics)
        If mSelEtiq Is Nothing Then Exit Sub
        Dim pos_new As Point = mSelEtiq.PositionTemporaire
        Dim pos, pos_fromfond As Point
        pos = New Point(mSelEtiq.PositionTemporaire.X + mSelEtiq.PositionRelative.X, mSelEtiq.PositionTemporaire.Y + mSelEtiq.PositionRelative.Y)
        Dim po As MyCoucheFactory = mSelEtiq.ParentObjet
        Dim t As IItemDiscretisable = po.ItemByPositionDansFichier(mSelEtiq.T.IndexPositionDansFichier)
        Dim e As Couches.IEtiquettes = t.Etiquettes(mSelEtiq.ID)
        Dim dx As Integer = mSelEtiq.PositionRelative.X - e.PositionRelative.X
        Dim dy As Integer = mSelEtiq.PositionRelative.Y - e.PositionRelative.Y

        pos_fromfond = New Point(dx, dy)

        Dim lfusionned As List(Of String) = t.Etiquettes.GetListeFusionnedChilds(mSelEtiq.ID)
        ' With IsFusionFond set and children present, the shown children are passed to the
        ' selected label's Draw. Otherwise each child is drawn on its own.
        If mSelEtiq.IsFusionFond And lfusionned.Count > 0 Then
            Dim l As New List(Of Couches.MyEtiquette)
            For i As Integer = 0 To lfusionned.Count - 1
                If t.Etiquettes(lfusionned(i)).IsAffiche Then
                    l.Add(CType(t.Etiquettes(lfusionned(i)), MyEtiquette))
                End If
            Next
            mSelEtiq.Draw(g, l)
        Else
            mSelEtiq.Draw(g)
            For i As Integer = 0 To lfusionned.Count - 1
                ' Children are cloned before being shifted, so the stored labels keep their
                ' positions. A child at (40,0) with delta (10,5) is drawn at (50,5).
                Dim o As Couches.IEtiquettes = CType(t.Etiquettes(lfusionned(i)).Clone, Couches.IEtiquettes)
                If o Is Nothing Then Continue For
                o.PositionRelative = New Point(o.PositionRelative.X + pos_fromfond.X, o.PositionRelative.Y + pos_fromfond.Y)
                o.Draw(g)
            Next
        End If

        Dim p As Pen = New Pen(Color.Red, 1)
        g.DrawLine(p, pos_new, pos)
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Swaps the inset and origin backgrounds for named styles at opacity 50, draws the contour,
    ''' then puts back the saved clones, so the stored styles keep their values.
    ''' </summary>
    Private Sub DrawSelectedEncart(ByVal g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieEncart And mMode <> Fonctions.ModificationMode.SelectionEncart Then Exit Sub
        If mSelEncart Is Nothing Then Exit Sub
        Dim b3 As MyBackground = CType(mSelEncart.BackEncart.Clone, MyBackground)
        Dim b4 As MyBackground = CType(mSelEncart.BackOrigine.Clone, MyBackground)
        mSelEncart.BackEncart = New MyBackground("BouleOrange")
        mSelEncart.BackEncart.Interieur.Opacite = 50
        mSelEncart.BackOrigine = New MyBackground("BouleVerte")
        mSelEncart.BackOrigine.Interieur.Opacite = 50
        mSelEncart.DrawContour(g)
        mSelEncart.BackEncart = b3
        mSelEncart.BackOrigine = b4
    End Sub

    ''' <summary>
    ''' Draws a blue frame, diagonal resize cursors at the corners (NW-SE at upper-left and
    ''' lower-right, NE-SW at the other two) and a move cursor at the centre, each marked with a
    ''' small blue square.
    ''' </summary>
    Private Sub DrawPoigneesEncart(ByVal g As Graphics)
        If mMode <> Fonctions.ModificationMode.ModifieEncart And mMode <> Fonctions.ModificationMode.SelectionEncart Then Exit Sub
        If mSelEncart Is Nothing Then Exit Sub
        Dim r As MyRectangleF = mSelEncart.ScreenBounds
        Dim bd1 As New MyBord("Bleu")
        bd1.DrawRectangle(g, r.ToRectangle)
        Dim ulc, urc, llc, lrc, mc As Point
        ulc = New Point(CInt(r.Left), CInt(r.Top))
        urc = New Point(CInt(r.Left + r.Width), CInt(r.Top))
        llc = New Point(CInt(r.Left), CInt(r.Top + r.Height))
        lrc = New Point(CInt(r.Left + r.Width), CInt(r.Top + r.Height))
        Me.DrawPanNWSE(g, ulc.X, ulc.Y)
        Me.DrawPanNESW(g, urc.X, urc.Y)
        Me.DrawPanNESW(g, llc.X, llc.Y)
        Me.DrawPanNWSE(g, lrc.X, lrc.Y)
        ' The centre is the midpoint of the frame. Left 10, top 20, width 100 and height 50 give
        ' (60,45).
        mc = New Point(CInt(r.Left + r.Width / 2), CInt(r.Top + r.Height / 2))
        Me.DrawPanALL(g, mc.X, mc.Y)

        Me.DrawCoin(g, RectFromCoin(ulc, 3), Color.Blue)
        Me.DrawCoin(g, RectFromCoin(urc, 3), Color.Blue)
        Me.DrawCoin(g, RectFromCoin(llc, 3), Color.Blue)
        Me.DrawCoin(g, RectFromCoin(lrc, 3), Color.Blue)
        Me.DrawCoin(g, RectFromCoin(mc, 3), Color.Blue)
    End Sub

    'Creer un Groupe de Zones Filtré
    ''' <summary>
    ''' Opens the window that puts the zones matching a filter in a group.
    ''' </summary>
    Public Sub CreerGroupeZonesFiltre()
        ' Without a map, the control shows the warning under key Carte.64 and stops. Otherwise it
        ' opens the filter dialog modally on mCarte.
        If mCarte Is Nothing Then
            Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.64")
            Exit Sub
        End If
        Dim GF As New Formes.Duplication.GroupeFiltre(mCarte)
        GF.ShowDialog()
    End Sub

End Class
