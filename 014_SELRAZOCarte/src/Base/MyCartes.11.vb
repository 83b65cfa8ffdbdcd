' Renders the map's overlay elements (charts, tables, statistical reports, diagrams, icons, the
' icon legend and the banner text) into tiled bitmap layers, and answers hit tests on map items
' and labels. Most Redraw methods follow the same path: they register a named MyBMPCalque in
' ListeBMP under a layer key and walk the tiles given by MyBMPCalques.GetNbImages and
' GetBoundsImage. For each tile they draw into a transparent bitmap shifted so that map-pixel
' coordinates land inside the tile, then pass the result to SaveCalque with the zero-based tile
' number. Tiles an element cannot reach are passed as Nothing, so any old file for that tile is
' deleted. Hit tests go through quad-tree indexes, mTreeQuad for map items and LQE for labels, and
' each hit's Row indexes this collection.
#Region "Imports"

Imports System.IO
Imports System.Drawing

Imports SELRAZO.Carte.Base.Divers
Imports SELRAZO.Carte.Couches.Titres

Imports SELRAZO.Utilities

Imports SELRAZO.Carte.Couches.Reseaux
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Duplication
Imports SELRAZO.Carte.Couches.Rapports
Imports SELRAZO.Carte.Legendes

Imports SELRAZO.Data
Imports SELRAZO.Utilities.Tableaux
Imports SELRAZO.Carte.Base
Imports SELRAZO.Parseur
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Config
Imports SELRAZO.Carte.Base.RW
Imports SELRAZO.Carte.Couches.Icones
Imports SELRAZO.Carte.Couches.Graphiques
Imports System.IO.Compression
Imports SELRAZO.Stat
Imports SELRAZO.Carte.Base.Fonctions

#End Region


Namespace Base
    Partial Public Class MyCartes
        Inherits CollectionBase
        Implements ICloneable
        Implements IDisposable
        Implements System.Runtime.Serialization.ISerializable
        Implements ICalque
        Implements IDiscretisable
        Implements IAttributable
        Implements ILegendable
        Implements IEtiquettable
        Implements IDrawable
        Implements IRapportable
        Implements IRequetable
        Implements ITableauAble
        Implements ICarte

#Region "Constantes"
        ''' <summary>
        ''' Layer key under which diagrams are stored in ListeBMP; RedrawDiagrammes removes this key
        ''' when there are no graphs.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_DIAGRAMMES As String = "DIAGRAMMES"

        ''' <summary>
        ''' Layer key for the icon legend; RedrawIcones adds it only when icons were drawn and the
        ''' legend is enabled, and removes it otherwise.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public Const Calque_LEGENDESICONES As String = "LEGENDE DES ICONES"



#End Region

#Region "Declarations"

#Region "Surcouche"

        ''' <summary>
        ''' Diagram collection drawn by RedrawDiagrammes; when it has no graphs, its two legend
        ''' calques are taken out of the dock manager.
        ''' </summary>
        Public mGraphs As MyGraphs
        ''' <summary>
        ''' Statistical reports; RedrawRapports gives each one its own layer, named from its ID.
        ''' </summary>
        Public mRapportStat As MyRapportStatistiques




#End Region

#Region "Data"

        ''' <summary>
        ''' Data table passed to icon Draw calls together with a map item's row position;
        ''' RedrawIcones draws nothing while it is Nothing. Both attributes keep it out of
        ''' serialization.
        ''' </summary>
        <NonSerialized()> _
        <NonSerialisable()> _
        Public TaSELRAZO As MyTable

#End Region


#End Region

#Region "Redraw"
#Region "Graphiques"
        ''' <summary>
        ''' Renders one chart, looked up by ID, into the layer "GRAPHIQUE &lt;ID in upper case&gt;";
        ''' an unknown ID does nothing. Tiles are numbered from 1 for GetBoundsImage, while
        ''' SaveCalque takes a zero-based number, so tile 1 is saved as index 0.
        ''' </summary>
        Public Sub RedrawGraphiques(ByVal ID As String)
            Dim Graphique As MyGraphique = mGraphiques.Item(ID)

            If Not Graphique Is Nothing Then
                Dim ID2 As String = Graphique.ID.ToUpper

                Dim NOMCALQUE As String = "GRAPHIQUE " & ID2.ToUpper
                ' The layer is registered only once; later redraws reuse the same entry and
                ' overwrite its tile files.
                If Not ListeBMP.Contains(NOMCALQUE) Then ListeBMP.Add(NOMCALQUE, New MyBMPCalque(False, Nothing))

                onProgressInfoText("Dessin du graphique :" & ID2)
                onPerformStep()

                ' Chart bounds in map pixels, tested against each tile so that tiles the chart
                ' does not reach are only cleared.
                Dim BoundGRAPHIQUE As Rectangle = Graphique.GetBounds
                Dim i As Integer


                Dim NbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i = 1 To NbImages
                    Dim NO As Integer = i - 1
                    onPerformStep()
                    Dim bound As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    If bound.IntersectsWith(BoundGRAPHIQUE) Then
                        Dim picLegend As New Bitmap(bound.Width, bound.Height)

                        onProgressInfoText("Dessin du graphique :" & ID2 & " " & i.ToString)
                        picLegend.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        ' The global export flag is set before the chart draws into the tile.
                        Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Graphics = Graphics.FromImage(picLegend)
                        ' Shifting by minus the tile origin lets the chart draw in whole-map
                        ' coordinates; for a tile at (1024, 0), a point at x = 1100 lands at x =
                        ' 76 in the bitmap.
                        g.TranslateTransform(-bound.X, -bound.Y)
                        ' A transparent background lets this layer stack over the other layers.
                        g.Clear(Color.Transparent)
                        Graphique.Draw(g)
                        g.Dispose()
                        SaveCalque(picLegend, NOMCALQUE, NO)

                        picLegend.Dispose()
                    Else
                        ' Passing Nothing deletes any tile file left by an earlier draw, so the
                        ' chart vanishes from tiles it no longer covers.
                        SaveCalque(Nothing, NOMCALQUE, NO)
                    End If
                Next
            End If
        End Sub


#End Region
#Region "Tableaux"
        ''' <summary>
        ''' Sets this map as the tables' parent first, then redraws each table through the ID
        ''' overload.
        ''' </summary>
        Public Sub RedrawTableaux()
            mTableaux.SetParentCarte(Me)
            For Each Tab As MyTableau In mTableaux
                RedrawTableaux(Tab.ID)
            Next
        End Sub
        ''' <summary>
        ''' Uses the same tiling as RedrawGraphiques for one table, stored in the layer "TABLEAU
        ''' &lt;ID&gt;"; an unknown ID does nothing.
        ''' </summary>
        Public Sub RedrawTableaux(ByVal ID As String)
            Dim Tableau As MyTableau = mTableaux.Item(ID)

            If Not Tableau Is Nothing Then
                Dim ID2 As String = Tableau.ID.ToUpper
                Dim NOMCALQUE As String = "TABLEAU " & ID2.ToUpper
                If Not ListeBMP.Contains(NOMCALQUE) Then ListeBMP.Add(NOMCALQUE, New MyBMPCalque(False, Nothing))

                onProgressInfoText("Dessin du tableau :" & ID2)
                onPerformStep()

                Dim BoundGRAPHIQUE As Rectangle = Tableau.GetBounds
                Dim i As Integer


                Dim NbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i = 1 To NbImages
                    Dim NO As Integer = i - 1
                    onPerformStep()
                    Dim bound As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    If bound.IntersectsWith(BoundGRAPHIQUE) Then
                        Dim picLegend As New Bitmap(bound.Width, bound.Height)

                        onProgressInfoText("Dessin du tableau :" & ID2 & " " & i.ToString)
                        picLegend.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)

                        Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Graphics = Graphics.FromImage(picLegend)
                        g.TranslateTransform(-bound.X, -bound.Y)
                        g.Clear(Color.Transparent)
                        Tableau.Draw(g)
                        g.Dispose()
                        SaveCalque(picLegend, NOMCALQUE, NO)

                        picLegend.Dispose()
                    Else
                        SaveCalque(Nothing, NOMCALQUE, NO)
                    End If
                Next
            End If
        End Sub
#End Region
#Region "Encarts"
        ''' <summary>
        ''' Insets draw themselves; the parent map is set first so each inset can reach it.
        ''' </summary>
        Public Sub RedrawEncart() Implements ICarte.RedrawEncart
            mEncart.SetParentCarte(Me)
            For Each ENC As SELRAZO.Carte.Couches.Duplication.MyEncart In mEncart
                ENC.Redraw()
            Next
        End Sub
#End Region
#Region "Rapport Stat"
        ''' <summary>
        ''' Makes one layer per statistical report, named "RAPPORT STATISTIQUE &lt;ID&gt;", with the
        ''' chart tiling: tiles outside the report's bounds are cleared, and the rest are drawn and
        ''' saved.
        ''' </summary>
        Friend Sub RedrawRapports() Implements IRapportable.RedrawRapports
            mRapportStat.SetParentCarte(Me, Me)

            For Each TITRE As MyRapportStatistique In mRapportStat
                Dim ID2 As String = TITRE.ID.ToUpper

                Dim NOMCALQUE As String = "RAPPORT STATISTIQUE " & ID2.ToUpper
                If Not ListeBMP.Contains(NOMCALQUE) Then ListeBMP.Add(NOMCALQUE, New MyBMPCalque(False, Nothing))

                onProgressInfoText("Dessin du rapport :" & ID2)
                onPerformStep()

                Dim BoundTITRE As Rectangle = TITRE.GetBounds
                Dim i As Integer
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i = 1 To NbImages
                    Dim NO As Integer = i - 1
                    onPerformStep()
                    Dim bound As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    If bound.IntersectsWith(BoundTITRE) Then
                        Dim picLegend As New Bitmap(bound.Width, bound.Height)
                        onProgressInfoText("Dessin du rapport :" & ID2 & " " & i.ToString)
                        picLegend.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Graphics = Graphics.FromImage(picLegend)
                        g.TranslateTransform(-bound.X, -bound.Y)
                        g.Clear(Color.Transparent)
                        TITRE.Draw(g)
                        g.Dispose()
                        SaveCalque(picLegend, NOMCALQUE, NO)

                        picLegend.Dispose()
                    Else
                        SaveCalque(Nothing, NOMCALQUE, NO)
                    End If
                Next
            Next

        End Sub
#End Region

#Region "Graphs"

        ''' <summary>
        ''' Draws all diagrams into the single DIAGRAMMES layer in real-coordinate space, then
        ''' redraws their legend. When there are no graphs, it removes the layer and both legend
        ''' calques instead.
        ''' </summary>
        Friend Sub RedrawDiagrammes() Implements IDiscretisable.RedrawDiagrammes
            mGraphs.SetParentCarte(Me, Me)
            If mGraphs.HasGraphs = True Then
                Dim NOMCALQUE As String = Calque_DIAGRAMMES
                ' Unlike the element layers, this one is created with True and a reference to
                ' mGraphs.
                If Not ListeBMP.Contains(NOMCALQUE) Then ListeBMP.Add(NOMCALQUE, New MyBMPCalque(True, mGraphs))

                onProgressInfoText("Dessin des diagrammes")


                ' The whole map frame in pixels is converted to real coordinates and queried once;
                ' the same list of visible objects is reused for every tile.
                Dim rect As New MyRectangleF(0, 0, mWidth, mHeight)
                Dim rectReel As MyRectangleF = GetReelBoundsFromPTPBox(rect.ToRectangleF)
                Dim list As List(Of IQuadObject) = mTreeQuad.Query(rectReel)


                Dim i As Integer
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i = 1 To NbImages
                    Dim NO As Integer = i - 1
                    onPerformStep()
                    Dim bound As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    ' drawIt becomes True only when an inset rectangle exists and the tile lies
                    ' outside it; the tile is then saved empty and the drawing branch below is
                    ' skipped.
                    Dim drawIt As Boolean = False
                    If Not RectangleEncart Is Nothing Then
                        If Not bound.IntersectsWith(RectangleEncart.ToRectangle) Then
                            SaveCalque(Nothing, NOMCALQUE, NO)
                            drawIt = True
                        End If
                    End If
                    If drawIt = False Then
                        Dim picLegend As New Bitmap(bound.Width, bound.Height)

                        onProgressInfoText("Dessin des diagrammes " & i.ToString)
                        picLegend.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                        Déclarations.CONFIG.CARTE.ModeExport = True

                        Dim g As Graphics = Graphics.FromImage(picLegend)
                        ' Diagrams are placed in real coordinates, so the map transform comes
                        ' first and the tile offset is appended after it; the shift therefore
                        ' happens in pixels, after scaling.
                        Dim m As Drawing2D.Matrix = GetTransformMatrix()
                        m.Translate(-bound.X, -bound.Y, Drawing2D.MatrixOrder.Append)
                        g.Transform = m
                        g.Clear(Color.Transparent)

                        Déclarations.CONFIG.CARTE.ModeExport = True
                        mGraphs.Draw(g, list)
                        ' The export flag is cleared after each tile's diagrams are drawn.
                        Déclarations.CONFIG.CARTE.ModeExport = False
                        g.Dispose()
                        SaveCalque(picLegend, NOMCALQUE, NO)

                        picLegend.Dispose()
                    End If
                Next
                ' The diagram legend is redrawn only on this branch, after every diagram tile is
                ' saved.
                RedrawLegendeDiagrammes()
            Else
                ' With no graphs, both legend calques leave the dock manager and the diagram layer
                ' is dropped from ListeBMP.
                mDockManager.Remove(mGraphs.mLegend.Calque)
                mDockManager.Remove(mGraphs.mGraphLegend.Calque)
                ListeBMP.Remove(Calque_DIAGRAMMES)
            End If
        End Sub

#End Region


        ''' <summary>
        ''' Draws one layer per icon entry, "ICONES &lt;key&gt;", placing the icon at an anchor
        ''' point for each item of its target: map items, a point group, a polygon group or a
        ''' network group. Nothing is drawn unless there is at least one icon and TaSELRAZO is set.
        ''' When IsDrawOnlyIntersect is on, drawing is also limited to the region from GetRegion.
        ''' </summary>
        Friend Sub RedrawIcones()
            mIcones.SetParentCarte(Me)
            Dim IsIcones As Boolean = False
            Dim r As Region
            If mIcones.IsDrawOnlyIntersect = True Then
                ' r stays Nothing when intersect-only drawing is off; it is used below only under
                ' the same flag.
                r = GetRegion()
            End If

            If mIcones.Count > 0 And Not TaSELRAZO Is Nothing Then
                ' IsIcones records that icon layers were produced; it decides below whether the
                ' icon legend is drawn or removed.
                IsIcones = True
                For Each De As DictionaryEntry In mIcones
                    Dim ID As String = De.Key
                    Dim NOMCALQUE As String = "ICONES " & ID.ToUpper
                    If Not ListeBMP.Contains(NOMCALQUE) Then ListeBMP.Add(NOMCALQUE, New MyBMPCalque(True, Nothing))

                    onProgressInfoText("Dessin des icônes " & ID)

                    Dim NbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                    Dim i As Integer
                    For i = 1 To NbImages
                        Dim NO As Integer = i - 1
                        onPerformStep()
                        Dim bound As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                        Dim drawIt As Boolean = False
                        ' As in the diagrams, a tile outside an existing inset rectangle is saved
                        ' empty and skipped.
                        If Not RectangleEncart Is Nothing Then
                            If Not bound.IntersectsWith(RectangleEncart.ToRectangle) Then
                                SaveCalque(Nothing, NOMCALQUE, NO)
                                drawIt = True
                            End If
                        End If
                        If drawIt = False Then
                            Dim picLegend As New Bitmap(bound.Width, bound.Height)

                            onProgressInfoText("Dessin des icônes " & ID & " " & i.ToString)
                            picLegend.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)

                            Déclarations.CONFIG.CARTE.ModeExport = True
                            Dim g As Graphics = Graphics.FromImage(picLegend)
                            g.TranslateTransform(-bound.X, -bound.Y)
                            g.Clear(Color.Transparent)
                            ' Every icon tile is clipped to the background's rounded-rectangle
                            ' path.
                            g.SetClip(mBackGround.GetRoundedRectPath())

                            Dim IC As MyIcone = De.Value
                            ' When the icon's file is missing, the tile is still saved, as a
                            ' cleared transparent bitmap.
                            If IO.File.Exists(IC.Fichier) = True Then
                                Dim fi As New FileInfo(IC.Fichier)

                                If mIcones.IsDrawOnlyIntersect = True Then
                                    ' Intersect keeps the rounded-rectangle clip and narrows it to
                                    ' the region, so icons appear only where both allow.
                                    g.SetClip(r, Drawing2D.CombineMode.Intersect)
                                End If

                                Select Case IC.IconeDest
                                    Case TypeDeParent.Carte
                                        ' Each map item gets the icon at the centre of its path's
                                        ' bounds, converted to integer pixels; X 10 with Width 5
                                        ' gives 12.5, which VB rounds to the even value 12.
                                        For Each SCARTE As MyCarte In List
                                            Dim R1 As MyRectangleF = SCARTE.GetBoundsMajeur(SCARTE.GetPath)
                                            Dim p As New Point(R1.X + R1.Width / 2, R1.Y + R1.Height / 2)
                                            IC.Draw(g, TaSELRAZO, SCARTE.IndexPostionDansFichier, p)
                                        Next

                                    Case TypeDeParent.Point
                                        ' An empty group name means no point group is targeted, so
                                        ' nothing is drawn for it.
                                        If IC.NomGroupe = "" Then Exit Select
                                        If mVilles.CleExiste(IC.NomGroupe) Then
                                            ' Points use their group's own table, not the map's
                                            ' TaSELRAZO.
                                            Dim GR As MyVilles = mVilles.Item(IC.NomGroupe)
                                            For Each VILLE As MyVille In GR
                                                Dim p As New Point(VILLE.GetPosition.X, VILLE.GetPosition.Y)
                                                IC.Draw(g, GR.TaSELRAZO, VILLE.IndexPostionDansFichier, p)
                                            Next
                                        End If

                                    Case TypeDeParent.Polygone
                                        If IC.NomGroupe = "" Then Exit Select
                                        If mPolygones.CleExiste(IC.NomGroupe) Then
                                            Dim GR As MyPolygones
                                            GR = mPolygones.Item(IC.NomGroupe)
                                            ' Polygon geometry and item data are opened before the
                                            ' bounds are read, and closed afterwards in reverse
                                            ' order.
                                            GR.OpenPTS()
                                            GR.OpenPTSItems()
                                            For Each CC As MyPolygone In GR
                                                Dim R1 As MyRectangleF = CC.GetBounds
                                                Dim p As New Point(R1.X + R1.Width / 2, R1.Y + R1.Height / 2)
                                                IC.Draw(g, GR.TaSELRAZO, CC.IndexPostionDansFichier, p)
                                            Next
                                            GR.ClosePTSItems()
                                            GR.ClosePTS()
                                        End If

                                    Case TypeDeParent.Reseau
                                        ' Network groups that are not in mReseaux are skipped
                                        ' before the empty-name check.
                                        If mReseaux.CleExiste(IC.NomGroupe) = False Then
                                            Exit Select
                                        End If
                                        If IC.NomGroupe = "" Then Exit Select
                                        If mReseaux.CleExiste(IC.NomGroupe) = True Then
                                            Dim GR As MyReseaux = mReseaux.Item(IC.NomGroupe)
                                            GR.OpenPTS()
                                            For Each Re As MyReseau In GR
                                                ' Each network's points stay open only long enough
                                                ' to read its anchor.
                                                Re.OpenPTS()
                                                ' The icon sits at the middle point of the network's
                                                ' first part: with 5 points the index is Floor(5/2)
                                                ' = 2, and with 4 points it is also 2, the third
                                                ' point.
                                                Dim p As MyTriPoint = Re.mPts(0).mOp(CInt(Math.Floor(Re.mPts(0).mOp.Length / 2)))
                                                Re.ClosePTS()
                                                Dim pp As New Point(p.X, p.Y)
                                                IC.Draw(g, GR.TaSELRAZO, Re.IndexPostionDansFichier, pp)
                                            Next
                                            GR.ClosePTS()
                                        End If
                                End Select
                            End If
                            g.Dispose()
                            SaveCalque(picLegend, NOMCALQUE, NO)

                            picLegend.Dispose()
                        End If
                    Next

                Next
            End If
            ' r is disposed only after all icon layers are drawn, since every tile reuses it.
            If Not r Is Nothing Then r.Dispose()
            ' The icon legend is drawn on every tile, with no bounds test.
            If IsIcones = True And mIcones.IsLegend = True Then
                Dim NOMCALQUE As String = Calque_LEGENDESICONES
                If Not ListeBMP.Contains(NOMCALQUE) Then ListeBMP.Add(NOMCALQUE, New MyBMPCalque(False, Nothing))
                onProgressInfoText("Dessin des légendes des icônes")
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i As Integer = 1 To NbImages
                    Dim NO As Integer = i - 1
                    onPerformStep()
                    Dim bound As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)
                    Dim picLegend As New Bitmap(bound.Width, bound.Height)
                    onProgressInfoText("Dessin des légendes des icônes " & i.ToString)
                    picLegend.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                    Déclarations.CONFIG.CARTE.ModeExport = True
                    Dim g As Graphics = Graphics.FromImage(picLegend)
                    g.TranslateTransform(-bound.X, -bound.Y)
                    g.Clear(Color.Transparent)
                    mIcones.DrawLegende(g)
                    g.Dispose()
                    SaveCalque(picLegend, NOMCALQUE, NO)
                    picLegend.Dispose()
                Next
            ElseIf ListeBMP.Contains(Calque_LEGENDESICONES) Then
                ListeBMP.Remove(Calque_LEGENDESICONES)
            End If



        End Sub

#Region "Autres"
        ''' <summary>
        ''' Subtitles redraw themselves once this map is set as their parent.
        ''' </summary>
        Friend Sub RedrawTitres()
            mTitre2.SetParentCarte(Me)
            For Each SousTitre As MyTitre2 In mTitre2
                SousTitre.Redraw()
            Next
        End Sub

#Region "Bandeau"

        ''' <summary>
        ''' The banner layer "TEXTE BANDEAU" exists only while the banner is enabled and its text is
        ''' non-empty; otherwise the layer is removed. Every tile is redrawn, because the banner is
        ''' not tested against tile bounds.
        ''' </summary>
        Friend Sub RedrawBandeauIGN()
            Dim NOMCALQUE As String = "TEXTE BANDEAU"
            If IsBandeauIGN = True And TexteBandeauIGN <> "" Then
                ' This layer is registered with mTitre2 as its second argument.
                If Not ListeBMP.Contains(NOMCALQUE) Then ListeBMP.Add(NOMCALQUE, New MyBMPCalque(False, mTitre2))

                onProgressInfoText("Dessin du bandeau")

                Dim i As Integer
                Dim NbImages As Integer = MyBMPCalques.GetNbImages(mWidth, mHeight)
                For i = 1 To NbImages
                    Dim NO As Integer = i - 1
                    onPerformStep()
                    Dim bound As Rectangle = MyBMPCalques.GetBoundsImage(i, mWidth, mHeight)

                    Dim picLegend As New Bitmap(bound.Width, bound.Height)

                    onProgressInfoText("Dessin du bandeau " & i.ToString)
                    picLegend.SetResolution(Déclarations.CONFIG.CARTE.ImageResolution, Déclarations.CONFIG.CARTE.ImageResolution)
                    Déclarations.CONFIG.CARTE.ModeExport = True

                    Dim g As Graphics = Graphics.FromImage(picLegend)
                    g.TranslateTransform(-bound.X, -bound.Y)
                    g.Clear(Color.Transparent)
                    DrawBandeauIGN(g)
                    g.Dispose()
                    ' The export flag is cleared after each banner tile is drawn.
                    Déclarations.CONFIG.CARTE.ModeExport = False
                    SaveCalque(picLegend, NOMCALQUE, NO)

                    picLegend.Dispose()
                Next
            Else
                ListeBMP.Remove(NOMCALQUE)
            End If
        End Sub
        ''' <summary>
        ''' Writes tile i of the named layer, which must already be in ListeBMP. A bitmap is saved
        ''' to the tile's file and the tile is marked present; Nothing deletes the file and marks it
        ''' absent. SetFichier receives the layer name before either step.
        ''' </summary>
        Friend Sub SaveCalque(ByVal B As Bitmap, ByVal Calque As String, ByVal i As Integer) Implements ICarte.SaveCalque
            Dim BC As MyBMPCalque = ListeBMP(Calque)
            BC.SetFichier(Calque)
            If Not B Is Nothing Then
                B.Save(BC.Fichier(i))
                BC.IsFile(i) = True
            Else
                BC.DeleteFichier(i)
                BC.IsFile(i) = False
            End If

            ' The 48×48 thumbnail is rebuilt only when the last tile (count - 1) is written, so
            ' tiles must be saved in ascending order for the thumbnail to reflect all of them.
            If MyBMPCalques.GetNbImages(mWidth, mHeight) - 1 = i Then
                BC.Thumb = BC.GetThumbnail(48, 48)
            End If

        End Sub
        ''' <summary>
        ''' Draws the banner text 30 pixels in from an edge of the map and centred along that edge,
        ''' on top of whatever transform the caller already set, such as the tile offset.
        ''' </summary>
        Friend Sub DrawBandeauIGN(ByVal g As Graphics)
            Dim sz As SizeF
            sz = g.MeasureString(TexteBandeauIGN, PoliceBandeauIGN)
            Dim R1 As New System.Drawing.RectangleF(0, 0, sz.Width, sz.Height)
            Dim state As Drawing2D.GraphicsState = g.Save()
            Dim QT As New Drawing2D.Matrix
            If OrientationBandeau = Fonctions.Orientation.Vertical Then
                ' Vertical: the origin is placed 30 px left of the right edge and moved down by
                ' half the free height, then rotated 90° so the text runs downward; with mHeight
                ' 1000 and a text width of 200, the text starts at y = 400.
                QT.Translate(mWidth - 30, (mHeight - sz.Width) / 2)
                QT.Rotate(90)
            ElseIf OrientationBandeau = Fonctions.Orientation.Horizontal Then
                ' Horizontal: centred across and 30 px above the bottom; mWidth 800 and a text
                ' width of 300 give x = 250. Any other orientation leaves the matrix as identity
                ' and the text at the top-left.
                QT.Translate((mWidth - sz.Width) / 2, mHeight - 30)
            End If
            ' MultiplyTransform prepends by default, so the banner placement is applied before the
            ' tile translation already on g.
            g.MultiplyTransform(QT)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim fmp As New StringFormat
            fmp.Alignment = StringAlignment.Near
            ' R1 is exactly the measured text size, so near and centre alignment keep the text at
            ' the translated origin.
            fmp.LineAlignment = StringAlignment.Center
            Dim ShadowColor As New SolidBrush(CouleurBandeauIGN)
            g.DrawString(TexteBandeauIGN, PoliceBandeauIGN, ShadowColor, R1, fmp)
            ShadowColor.Dispose()
            fmp.Dispose()
            ' Restoring the saved state removes the banner transform and antialiasing from later
            ' drawing on g.
            g.Restore(state)
        End Sub
#End Region

#End Region
#End Region

        ''' <summary>
        ''' Outline-only drawing is passed to each map item in collection order.
        ''' </summary>
        Friend Sub DrawContourOnly(ByVal g As Graphics)
            For Each CARTE As MyCarte In List
                CARTE.DrawContourOnly(g)
            Next
        End Sub

        ''' <summary>
        ''' Spatial index of the map items in real coordinates; each hit's Row is the item's
        ''' position in this collection. GetCarteIndice uses it for point lookups and
        ''' RedrawDiagrammes for the visible-object query.
        ''' </summary>
        Dim mTreeQuad As MyQuadTripointIndex(Of IQuadObject)

        ''' <summary>
        ''' Converts pixel (x, y) to real coordinates and returns the Row of the first item the
        ''' index reports at that point, or -1 when there is none. The loop returns on its first
        ''' pass, so overlapping items resolve to the index's order.
        ''' </summary>
        Public Function GetCarteIndice(ByVal x As Integer, ByVal y As Integer) As Integer

            Dim PTP As MyTriPoint = GetReelCoordonneesFromPTPBox(x, y)
            Dim r3 As List(Of IQuadObject) = mTreeQuad.Query(PTP)
            For i As Integer = 0 To r3.Count - 1
                Return r3.Item(i).Row
            Next
            Return -1
        End Function

#Region "Etiquettes"

#Region "Requete"

        ''' <summary>
        ''' LQE holds one label index per label ID; a 1×1 box centred on the pixel gives the
        ''' candidate items, and each candidate's own IsOnEtiquette makes the exact test. The first
        ''' hit returns True.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal x As Short, ByVal y As Short) As Boolean Implements IEtiquettable.IsOnEtiquette
            For Each de As DictionaryEntry In LQE
                Dim ID As String = de.Key
                Dim p As List(Of IQuadObject) = LQE(ID).Query(New MyRectangleF(x - 0.5, y - 0.5, 1, 1))
                For i As Integer = 0 To p.Count - 1
                    Dim CARTE As MyCarte = Me.Item(p.Item(i).Row)
                    If CARTE.IsOnEtiquette(ID, New Point(x, y)) = True Then Return True
                Next
            Next
            Return False
        End Function
        ''' <summary>
        ''' Same test as the Short overload, taking the mouse position as a Point.
        ''' </summary>
        Public Function IsOnEtiquette(ByVal PositionSouris As Point) As Boolean Implements IEtiquettable.IsOnEtiquette
            For Each de As DictionaryEntry In LQE
                Dim ID As String = de.Key
                Dim p As List(Of IQuadObject) = LQE(ID).Query(New MyRectangleF(PositionSouris.X - 0.5, PositionSouris.Y - 0.5, 1, 1))
                For i As Integer = 0 To p.Count - 1
                    Dim CARTE As MyCarte = Me.Item(p.Item(i).Row)
                    If CARTE.IsOnEtiquette(ID, PositionSouris) = True Then Return True
                Next
            Next
            Return False
        End Function
#End Region
#End Region

    End Class
End Namespace
