' Edits the points of a GPS trace over a tiled map background: the user can draw, insert, move,
' delete and mark points, and can pan and zoom the view. The trace is cloned when the window is
' built, and its points are projected into the map's projection in mSelPoints; on OK they are
' projected back into mTrace.mOp. The pixel conversions go through CadreBounds, the pixel
' rectangle that mCarte.OrigineBounds fills, plus a pending drag offset from mPointP2 to
' mPointP2_2; panning and zooming change only these. The map, trace and marks are drawn on a
' background thread into a cached bitmap guarded by LockBMP. Paint then adds the raster in Main
' mode, that bitmap and the point markers, while the mouse handlers step through Mode and keep the
' trace's attribute rows at the same indices as mSelPoints.
#Region " Imports "

Imports System.Drawing.Imaging
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Couches.Vectoriel
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows.Forms
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Config

Imports System.Xml.Serialization
Imports Selrazo.Geocodage
Imports Selrazo.Editeur
Imports Selrazo.Carte.Formes.Dessin.Traces
Imports Selrazo.Carte.Couches.Attributs

#End Region

Namespace Formes.Dessin.Traces


    Partial Public Class EditTraceGPS
        Inherits MyToolBoxStyle

        ''' <summary>
        ''' Editing modes. Each two-step edit uses a "1" state that waits for a click on an existing
        ''' point and a "2" state that waits for the click placing the new or moved point; MouseUp
        ''' moves between them.
        ''' </summary>
        Private Enum ModeEnum
            Aucun
            InsererPointBefore1
            InsererPointBefore2
            InsererPointAfter1
            InsererPointAfter2
            SupprimePoint
            DessinEnCours
            Deplacer1
            Deplacer2
            Main
            ZoomPlus
            ZoomMoins
            Annotation
        End Enum

#Region " Declarations "

        ''' <summary>FORM ONLY : permet de verrouiller la lecture des infos en BD pendant
        ''' l'initialisation du formulaire</summary>
        Private Lock As Boolean
        ''' <summary>
        ''' Set while RedrawThread builds and swaps mBMPCarte; Paint and RedrawMAP spin on it before
        ''' touching the bitmap or starting a new redraw.
        ''' </summary>
        Private LockBMP As Boolean
        ''' <summary>
        ''' Makes the wait-then-set of LockBMP in RedrawThread one step, so two redraw threads
        ''' cannot both take it.
        ''' </summary>
        Private LockBMPSync As New Object
        Private LockThread As Boolean
        Private th As Threading.Thread
        ''' <summary>
        ''' Current editing mode; it decides how the transforms apply the drag offset and what
        ''' MouseUp does with a click.
        ''' </summary>
        Private Mode As ModeEnum
        ''' <summary>
        ''' Pointer position at the press (or at the wheel turn); with mPointP2_2 it gives the drag
        ''' offset, and it is the pivot for ZoomPlus and ZoomMoins.
        ''' </summary>
        Private mPointP2 As Point 'pour mode picture
        ''' <summary>
        ''' Current pointer position while dragging in Main mode; equal to mPointP2 when no drag is
        ''' pending.
        ''' </summary>
        Private mPointP2_2 As Point 'pour mode picture
        Public mTrace As MyTraceGPS
        Private thRedraw As Threading.Thread
        ''' <summary>
        ''' Cached render of map, trace and marks made by RedrawThread; Paint draws it shifted by
        ''' the pending drag offset.
        ''' </summary>
        Private mBMPCarte As Bitmap
        ''' <summary>
        ''' Map that supplies the projection of mSelPoints, the map-unit bounds mapped onto
        ''' CadreBounds, and the background raster; SetCarteMercator rebuilds it.
        ''' </summary>
        Private mCarte As ICarte
        Public mTileType As MyOpenStreetMap.TileTypeEnum
        ''' <summary>
        ''' Bounds read as longitudes and latitudes, used when the trace has no points;
        ''' OuvreOpenRaster recentres them on the point chosen in its dialog.
        ''' </summary>
        Public DefaultOrigineBounds As MyRectangleF

        Public OrigineBounds As MyRectangleF
        ''' <summary>
        ''' Pixel rectangle of P2 onto which mCarte.OrigineBounds is stretched; panning shifts it
        ''' and zooming scales it, so the map itself is never rebuilt for either.
        ''' </summary>
        Public CadreBounds As MyRectangleF
        ''' <summary>
        ''' Point under the pointer, set by MouseMove and drawn larger by DrawPoints; Nothing when
        ''' no point is hovered.
        ''' </summary>
        Private mSelPoint As MyTriPoint 'le point sélectionné
        ''' <summary>
        ''' Edited points in mCarte's projection; index i matches row i of mTrace.mAttributeSeries,
        ''' so each add, insert and remove is mirrored there.
        ''' </summary>
        Private mSelPoints As MyTriPointArray 'points du parcours modifiés
        ''' <summary>en coord GPS 4326 le point sel</summary>
        Private mSelLongLat As MyTriPoint
        ''' <summary>index juste devant</summary>
        Private IndexPointBefore As Integer
        ''' <summary>index juste derriere</summary>
        Private IndexPointAfter As Integer
        ''' <summary>trait noir si isposemark</summary>
        Private mSelectedMarks As MyAnnotations

        Public mBack As MyInterieur
        Public mPuce As MyPuce
        Public Puce2 As MyPuce
        Public Puce3 As MyPuce

#End Region

#Region " Form "

        ''' <summary>
        ''' The window edits a copy of Trace; the caller takes it back through GetProprieteFrom.
        ''' </summary>
        Public Sub New(ByVal Trace As MyTraceGPS)
            InitializeComponent()
            ' Hooking the clone's InvalidateSub to P2.Invalidate lets the trace ask for a repaint
            ' of the map.
            mTrace = CType(Trace.Clone, MyTraceGPS)
            mTrace.InvalidateSub = AddressOf P2.Invalidate
            mSelPoints = New MyTriPointArray
            mPuce = New MyPuce(True)
            Puce2 = New MyPuce(True)
            Puce3 = New MyPuce(True)
            mBack = New MyInterieur
            ' -1 stands for no point chosen; the index checks in DrawPoints and the mouse handlers
            ' skip drawing and moving until a click sets them.
            IndexPointBefore = -1
            IndexPointAfter = -1
            ' Stays True until Load has finished, so that setting IsFond.Checked there does not
            ' start a second redraw.
            Lock = True
        End Sub

        ''' <summary>
        ''' Disposes the map and unhooks the trace's repaint callback, so the trace no longer refers
        ''' to P2 once the window is gone.
        ''' </summary>
        Private Sub EditTraceGPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
            If mCarte IsNot Nothing Then
                mCarte.Dispose()
            End If
            mTrace.InvalidateSub = Nothing
        End Sub

        ''' <summary>
        ''' The map must exist before RedrawMAP, since the redraw thread converts every point
        ''' through mCarte.
        ''' </summary>
        Private Sub EditTraceGPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            SetCarteMercator()
            RedrawMAP()
            IsFond.Checked = True
            Mode = ModeEnum.Main
            P2.Cursor = Cursors.Hand
            Lock = False
            P2.Invalidate()
        End Sub

#End Region

#Region " Méthodes "

        ''' <summary>
        ''' Builds mCarte and fits CadreBounds to P2. When a map already exists, the current edits
        ''' are first projected back into mTrace.mOp, so that rebuilding keeps them.
        ''' </summary>
        Private Sub SetCarteMercator()

            If mCarte IsNot Nothing Then
                ' Saves the edited points in the source projection before the old map and its
                ' projection are dropped.
                mTrace.mOp = mSelPoints.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource)
                mCarte.Dispose()
                mCarte = Nothing
            End If
            P2.Dock = DockStyle.None
            ' With points, the bounds come from the trace; without them, from
            ' DefaultOrigineBounds.
            If mTrace.mOp.Count > 0 Then
                OrigineBounds = mTrace.GetBoundsReelsCarte
                Dim ratio#, ratioEcran#, bcoef#
                ratio = OrigineBounds.Width / OrigineBounds.Height
                ratioEcran = CDbl(P2.Width) / CDbl(P2.Height)
                ' bcoef compares the map's aspect with the window's. Example: bounds 2000x1000
                ' (ratio 2) on an 800x600 P2 (ratio 1.333) give bcoef 1.5, so the frame is 800
                ' wide and 400 high, with X 40 and Y -100.
                bcoef = ratio / ratioEcran
                ' Above 1 the map is wider than the window, so the frame takes the full width and
                ' its height is divided by bcoef; otherwise it takes the full height and its width
                ' is multiplied by bcoef.
                If bcoef > 1.0 Then
                    CadreBounds = New MyRectangleF( _
                                                 P2.Width * 0.05, _
                                                 - P2.Height * (1 - 1 / bcoef) / 2, _
                                                 CDbl(P2.Width), _
                                                 P2.Height / bcoef)
                Else
                    'ajout décalage pour centrer
                    CadreBounds = New MyRectangleF( _
                                                P2.Width * (1 - bcoef) / 2, _
                                                - P2.Height * 0.05, _
                                                P2.Width * bcoef, _
                                                CDbl(P2.Height))
                End If
                mCarte = mTrace.oParent.oC.GetCarteMercator(OrigineBounds, mTrace.oParent.oC.Projection, mTileType)
                ' Points are projected into the map's projection only when none are held yet, so a
                ' rebuild does not replace edits already in mSelPoints.
                If mSelPoints.Count = 0 Then
                    mSelPoints = mTrace.mOp.Clone.GetTransfromProjection(mTrace.mProjectionSource, mCarte.Projection)
                End If
            Else
                Dim proj1, proj2 As IProjection

                ' DefaultOrigineBounds is read as longitudes and latitudes in projection 1000 and
                ' transformed into east/north coordinates of projection 1019, which also becomes
                ' the map's projection.
                proj1 = Declarations.Projections.ProjByID(1000)
                proj1.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
                proj2 = Declarations.Projections.ProjByID(1019)
                proj2.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD
                OrigineBounds = DefaultOrigineBounds.Clone.ToMyTripointArray.GetTransfromProjection(proj1, proj2).Bounds
                Dim ratio#, ratioEcran#, bcoef#
                ratio = OrigineBounds.Width / OrigineBounds.Height
                ratioEcran = CDbl(P2.Width) / CDbl(P2.Height)
                bcoef = ratio / ratioEcran
                ' Same aspect fit as above, but the frame sits at the top-left corner with no
                ' centring offset.
                If bcoef > 1.0 Then
                    CadreBounds = New MyRectangleF( _
                                                 0, _
                                                 0, _
                                                 P2.Width, _
                                                 P2.Height / bcoef)
                Else
                    CadreBounds = New MyRectangleF( _
                                                0, _
                                                0, _
                                                P2.Width * bcoef, _
                                                CDbl(P2.Height))
                End If

                mCarte = mTrace.oParent.oC.GetCarteMercator(OrigineBounds, proj2, mTileType)
                If mSelPoints.Count = 0 Then
                    mSelPoints = New MyTriPointArray
                End If
            End If

        End Sub


        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            OuvreOpenRaster()

        End Sub

        Private Sub OuvreOpenRaster()
            Dim frm As New Selrazo.Carte.Formes.Dessin.Rasters.MyOpenStreetMapInit
            ' The dialog opens on the centre of the default bounds; for example X 2.0 and width
            ' 0.2 give a longitude of 2.1.
            frm.Lon1.Value = CDec(DefaultOrigineBounds.X + DefaultOrigineBounds.Width / 2)
            frm.Lat1.Value = CDec(DefaultOrigineBounds.Y + DefaultOrigineBounds.Height / 2)
            frm.TileType.Text = mTileType.ToString
            If frm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The tile type name is parsed without regard to case back into the enum.
                mTileType = CType(System.Enum.Parse(GetType(MyOpenStreetMap.TileTypeEnum), frm.TileType.Text, True), MyOpenStreetMap.TileTypeEnum)
                ' Recentres the default bounds on the chosen longitude and latitude, keeping their
                ' width and height, and then rebuilds the map around them.
                DefaultOrigineBounds = New MyRectangleF( _
                    New MyTriPoint(CDbl(frm.Lon1.Value) - DefaultOrigineBounds.Width / 2, CDbl(frm.Lat1.Value) - DefaultOrigineBounds.Height / 2), _
                    New MyTriPoint(CDbl(frm.Lon1.Value) + DefaultOrigineBounds.Width / 2, CDbl(frm.Lat1.Value) + DefaultOrigineBounds.Height / 2))
                SetCarteMercator()
                P2.Invalidate()
            End If
        End Sub


#End Region

#Region " Cadre "

        ''' <summary>
        ''' Maps a point in mCarte's projection to a pixel of P2 by a linear stretch of
        ''' mCarte.OrigineBounds onto CadreBounds. Example: Left 1000, Width 500, frame Left 40,
        ''' Width 800, Pt.X 1250 gives 40 + 250*800/500 = 440.
        ''' </summary>
        Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF

            Dim ptx#, pty#
            ' In Main mode a pending drag adds the offset from press to pointer, so the points
            ' follow the drag before the frame itself is moved.
            If Mode = ModeEnum.Main AndAlso mPointP2.Equals(mPointP2_2) = False Then
                Dim ptTotalDecallage As Point
                ptTotalDecallage = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
                ptx = CadreBounds.Left + ptTotalDecallage.X + (Pt.X - mCarte.OrigineBounds.Left) * CadreBounds.Width / mCarte.OrigineBounds.Width
                ' The Y axis is flipped: a point at the map bounds' Bottom lands on the frame's
                ' Top, and larger map Y goes up the screen.
                pty = CadreBounds.Top + ptTotalDecallage.Y - (Pt.Y - mCarte.OrigineBounds.Bottom) * CadreBounds.Height / mCarte.OrigineBounds.Height
                Return New PointF(ptx, pty)
            Else
                ptx = CadreBounds.Left + (Pt.X - mCarte.OrigineBounds.Left) * CadreBounds.Width / mCarte.OrigineBounds.Width
                pty = CadreBounds.Top - (Pt.Y - mCarte.OrigineBounds.Bottom) * CadreBounds.Height / mCarte.OrigineBounds.Height
                Return New PointF(ptx, pty)
            End If

        End Function
        ''' <summary>
        ''' Inverse of GetPTPBoxFromReelCoordonnees: the map point under pixel (x, y) of P2, the drag
        ''' offset included in Main mode.
        ''' </summary>
        Public Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
            Dim ptTotalDecallage As New Point(0, 0)
            If Mode = ModeEnum.Main AndAlso mPointP2.Equals(mPointP2_2) = False Then ptTotalDecallage = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            ' Example, the inverse of the one above: x 440 with frame Left 40 and Width 800 over
            ' map Left 1000 and Width 500 gives 1000 + 400*500/800 = 1250.
            Dim ptx# = mCarte.OrigineBounds.Left + (x - ptTotalDecallage.X - CadreBounds.Left) * mCarte.OrigineBounds.Width / CadreBounds.Width
            Dim pty# = mCarte.OrigineBounds.Bottom - (y - ptTotalDecallage.Y - CadreBounds.Top) * mCarte.OrigineBounds.Height / CadreBounds.Height
            Return New MyTriPoint(ptx, pty)
        End Function
        ''' <summary>
        ''' Matrix form of the same map-to-pixel stretch, built in append order: shift to the map
        ''' bounds' corner, flip Y, scale by frame size over map size, then move to the frame's X
        ''' and Bottom (plus any drag offset in Main mode).
        ''' </summary>
        Public Function GetTransformMatrix() As System.Drawing.Drawing2D.Matrix
            Dim mat As New Drawing2D.Matrix
            If Mode = ModeEnum.Main AndAlso mPointP2.Equals(mPointP2_2) = False Then
                Dim ptTotalDecallage As Point
                ptTotalDecallage = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
                mat.Translate(-mCarte.OrigineBounds.X, -mCarte.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
                mat.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)
                mat.Scale(CadreBounds.Width / mCarte.OrigineBounds.Width, CadreBounds.Height / mCarte.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
                mat.Translate(CadreBounds.X + ptTotalDecallage.X, CadreBounds.Bottom + ptTotalDecallage.Y, Drawing2D.MatrixOrder.Append)
                Return mat
            Else
                mat.Translate(-mCarte.OrigineBounds.X, -mCarte.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
                mat.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)
                mat.Scale(CadreBounds.Width / mCarte.OrigineBounds.Width, CadreBounds.Height / mCarte.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
                mat.Translate(CadreBounds.X, CadreBounds.Bottom, Drawing2D.MatrixOrder.Append)
                Return mat
            End If

        End Function
        ''' <summary>
        ''' Map units per pixel along X; for example 500 map units over an 800-pixel frame give
        ''' 0.625.
        ''' </summary>
        Public Function GetTransformRapportTrait() As Single
            Return mCarte.OrigineBounds.Width / CadreBounds.Width
        End Function

#End Region

        ''' <summary>
        ''' Works out the distance and speed figures at point index and writes them into the labels.
        ''' In "# ##0.00" the space is a literal among digit placeholders, so 1234.5 shows as "1
        ''' 234.50".
        ''' </summary>
        Private Sub SetInfoParcours(ByVal index As Integer)
            mTrace.SetInfoPositionDistance(index, False)
            mTrace.SetInfoPositionVitesse(index, False)

            Distance1.Text = mTrace.InfosPositionDistance.DistTot.ToString("# ##0.00 " & mTrace.GetUnite)
            Altitude.Text = mTrace.InfosPositionDistance.AltitudeMax.ToString("# ##0 m")
            Dim d As Date
            ' The time is held as an OLE Automation date value and is shown as a time of day.
            d = Date.FromOADate(mTrace.InfosPositionVitesse.Temps)
            TempsPos.Text = d.ToLongTimeString
            VInst.Text = mTrace.InfosPositionVitesse.Vitesse.ToString("0.00 " & mTrace.GetUniteVitesse)
            Denivp.Text = mTrace.InfosPositionDistance.DenivelePositif.ToString("# ##0 m")
            Denivm.Text = mTrace.InfosPositionDistance.DeniveleNegatif.ToString("# ##0 m")
        End Sub

        ''' <summary>
        ''' Puts Pt at IndexPointAfter, which moves the old point there one place on, so Pt ends up
        ''' between IndexPointBefore and it; the attribute row goes at the same index so both lists
        ''' stay aligned.
        ''' </summary>
        Private Sub Insert(ByVal Pt As MyTriPoint)
            If IndexPointAfter < mSelPoints.Count Then
                mSelPoints.Insert(IndexPointAfter, Pt)
                Dim p2 As MyTriPoint
                p2 = Pt.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource)
                mTrace.mAttributeSeries.InsertRow(IndexPointAfter, p2)
                ' The point takes the altitude its row got from the elevation service.
                Pt.Z = mTrace.mAttributeSeries.Altitude(IndexPointAfter)
                ' The whole point list, in the source projection, is pushed back to the trace's
                ' attributes after every edit.
                mTrace.SetAttributsData(mSelPoints.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource))
            End If

        End Sub
        ''' <summary>
        ''' Hit test: a click counts as on a point when it falls in a 4x4 pixel box centred on that
        ''' point's pixel position.
        ''' </summary>
        Private Function IsOnSelPoint(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i = 0 To mSelPoints.Count - 1
                Dim p As MyTriPoint = mSelPoints(i)
                Dim pT As PointF = GetPTPBoxFromReelCoordonnees(p)
                Dim rec As New Rectangle(pT.X - 2, pT.Y - 2, 4, 4)
                If rec.Contains(x, y) Then
                    Return True
                End If
            Next

        End Function
        ''' <summary>
        ''' Returns the first point in index order whose 4x4 box holds (x, y), or Nothing when no
        ''' point is hit.
        ''' </summary>
        Private Function GetSelPoint(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
            For i = 0 To mSelPoints.Count - 1
                Dim pT As PointF = GetPTPBoxFromReelCoordonnees(mSelPoints(i))
                Dim rec As New Rectangle(pT.X - 2, pT.Y - 2, 4, 4)
                If rec.Contains(x, y) Then
                    Return mSelPoints(i)
                End If
            Next

        End Function
        ''' <summary>
        ''' Index of the first point whose 4x4 box holds (x, y), or -1. Example: pixel (100.4, 50.6)
        ''' becomes a box at (98, 49) that holds x 98 to 101 and y 49 to 52.
        ''' </summary>
        Private Function GetSelPointIndex(ByVal x As Integer, ByVal y As Integer) As Integer
            For i = 0 To mSelPoints.Count - 1
                Dim pT As PointF = GetPTPBoxFromReelCoordonnees(mSelPoints(i))
                Dim rec As New Rectangle(pT.X - 2, pT.Y - 2, 4, 4)
                If rec.Contains(x, y) Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Scans from the last point down and removes just one hit, along with its attribute row at
        ''' the same index, so overlapping points go one click at a time.
        ''' </summary>
        Private Function RemoveSelPoint(ByVal x As Integer, ByVal y As Integer) As PointF
            For i = mSelPoints.Count - 1 To 0 Step -1
                Dim pT As PointF = GetPTPBoxFromReelCoordonnees(mSelPoints(i))
                Dim rec As New Rectangle(pT.X - 2, pT.Y - 2, 4, 4)
                If rec.Contains(x, y) Then
                    mSelPoints.RemoveAt(i)
                    mTrace.mAttributeSeries.RemoveRow(i)
                    mTrace.SetAttributsData(mSelPoints.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource))
                    Exit For
                End If
            Next
        End Function


#Region " Paint "

        Private Sub P2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P2.Paint

            ' In Main mode the raster is drawn here at each paint, through the transforms that
            ' include the drag offset, so the background follows the pointer during a drag.
            If Mode = ModeEnum.Main And IsFond.Checked Then
                If mCarte.OpenRaster.IsActive Then
                    mCarte.OpenRaster.GetFirstActiveRaster.Draw( _
                        e.Graphics, _
                        P2.Width, _
                        P2.Height, _
                                     AddressOf GetReelCoordonneesFromPTPBox, _
                                     AddressOf GetPTPBoxFromReelCoordonnees)
                End If
            End If
            ' Waits until the redraw thread has finished swapping mBMPCarte before drawing it.
            While LockBMP
                Threading.Thread.Sleep(10)
            End While
            If mBMPCarte IsNot Nothing Then
                'Affiche les points modif
                Dim mCoordtotal As Point = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
                e.Graphics.DrawImage(mBMPCarte, mCoordtotal)
                DrawPoints(e.Graphics)

            End If

        End Sub

        ''' <summary>
        ''' Draws markers over the cached bitmap: the first point in pale turquoise, the last in
        ''' red, the hovered point larger, and the points around an insertion or move.
        ''' </summary>
        Private Sub DrawPoints(ByVal g As System.Drawing.Graphics)

            ' This local copy of Puce2 hides the mBack field within this method; its colours and
            ' size are changed between draws.
            Dim mBack As MyPuce = Puce2.Clone
            With mBack
                .Bounds = New Rectangle(-3, -3, 6, 6)
            End With
            If mSelPoints.Count > 0 Then
                mBack.Back.Bord.IsBord = True
                mBack.Back.Interieur.Col1 = Color.PaleTurquoise
                Dim pt As PointF
                pt = GetPTPBoxFromReelCoordonnees(mSelPoints(0))
                mBack.Draw(g, pt.X, pt.Y)
            End If
            If mSelPoints.Count > 0 Then
                Dim pt As PointF
                pt = GetPTPBoxFromReelCoordonnees(mSelPoints(mSelPoints.Count - 1))
                mBack.Back.Interieur.Col1 = Color.Red
                mBack.Draw(g, pt.X, pt.Y)
            End If

            If mSelPoint IsNot Nothing Then
                mBack.Bounds = New Rectangle(-4, -4, 8, 8)
                Dim pt As PointF = GetPTPBoxFromReelCoordonnees(mSelPoint)
                mBack.Back.Interieur.Col1 = System.Drawing.Color.LightGoldenrodYellow
                mBack.Draw(g, pt.X, pt.Y)
            End If

            ' Markers for the insertion neighbours are shown only in the placing step, once a
            ' point has been clicked: purple for IndexPointAfter, green for IndexPointBefore.
            If Mode = ModeEnum.InsererPointAfter1 Or _
            Mode = ModeEnum.InsererPointAfter2 Or _
             Mode = ModeEnum.InsererPointBefore1 Or _
        Mode = ModeEnum.InsererPointBefore2 Then

                If Mode = ModeEnum.InsererPointAfter2 Or _
        Mode = ModeEnum.InsererPointBefore2 Then
                    'en mode insertion
                    If IndexPointAfter > -1 AndAlso IndexPointAfter < mSelPoints.Count Then
                        Dim p1 As MyTriPoint = mSelPoints(IndexPointAfter)
                        Dim pt1 As PointF = GetPTPBoxFromReelCoordonnees(p1)
                        Dim recpt1 As New Rectangle(pt1.X - 4, pt1.Y - 4, 8, 8)
                        mBack.Back.Interieur.Col1 = System.Drawing.Color.Purple
                        mBack.Back.Interieur.DrawDisque(g, recpt1)
                        mBack.Back.Bord.DrawDisque(g, recpt1)
                    End If
                    If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                        Dim p1 As MyTriPoint = mSelPoints(IndexPointBefore)
                        Dim pt1 As PointF = GetPTPBoxFromReelCoordonnees(p1)
                        Dim recpt1 As New Rectangle(pt1.X - 4, pt1.Y - 4, 8, 8)
                        mBack.Back.Interieur.Col1 = System.Drawing.Color.Green
                        mBack.Back.Interieur.DrawDisque(g, recpt1)
                        mBack.Back.Bord.DrawDisque(g, recpt1)
                    End If
                End If
            End If

            ' While a point is being moved, its current place is shown in green.
            If Mode = ModeEnum.Deplacer2 Then
                'en mode deplacement
                If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                    Dim p1 As MyTriPoint = mSelPoints(IndexPointBefore)
                    Dim pt1 As PointF = GetPTPBoxFromReelCoordonnees(p1)
                    Dim recpt1 As New Rectangle(pt1.X - 4, pt1.Y - 4, 8, 8)
                    mBack.Back.Interieur.Col1 = System.Drawing.Color.Green
                    mBack.Back.Interieur.DrawDisque(g, recpt1)
                    mBack.Back.Bord.DrawDisque(g, recpt1)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Starts a background render of the map. It waits for any render holding LockBMP, joins a
        ''' stopped thread, then starts a new one.
        ''' </summary>
        Private Sub RedrawMAP()

            While LockBMP
                Threading.Thread.Sleep(5)
            End While
            If thRedraw IsNot Nothing AndAlso thRedraw.ThreadState = Threading.ThreadState.Stopped Then
                thRedraw.Join()
                thRedraw = Nothing
            End If
            thRedraw = New Threading.Thread(AddressOf RedrawThread)
            thRedraw.Start()

        End Sub
        ''' <summary>
        ''' Renders the raster, the trace line and the marks into a bitmap of P2's size, then copies
        ''' it into a new mBMPCarte while holding LockBMP.
        ''' </summary>
        Private Sub RedrawThread()
            Dim mPuce2 As MyPuce = mPuce.Clone
            Dim mPointerP2Temp As Bitmap = New Bitmap(P2.Width, P2.Height)
            Dim tg As Graphics = Drawing.Graphics.FromImage(mPointerP2Temp)
            Dim gs As Drawing2D.GraphicsState = tg.Save()
            SyncLock LockBMPSync
                While LockBMP
                    Threading.Thread.Sleep(5)
                End While
                LockBMP = True
            End SyncLock
            ' The lock is given back whatever happens in the drawing: left set, it held the window's thread forever.
            Try
            ' The drag offsets are reset here so that the transforms render with no offset, since
            ' a committed drag is already part of CadreBounds.
            mPointP2 = New Point(0, 0)
            mPointP2_2 = New Point(0, 0)
            If IsFond.Checked = True AndAlso mCarte.OpenRaster.IsActive Then
                mCarte.OpenRaster.GetFirstActiveRaster.Draw( _
                    tg, _
                    P2.Width, _
                    P2.Height, _
                    AddressOf GetReelCoordonneesFromPTPBox, _
                    AddressOf GetPTPBoxFromReelCoordonnees)
            End If


            tg.Restore(gs)
            ' The point list is taken once as a local, and each point is converted to a pixel
            ' before the trace draws its edited line.
            Dim selpt As MyTriPointArray = mSelPoints
            If selpt.Count > 0 Then
                Dim mSelPoints2(selpt.Count - 1) As PointF
                For i = 0 To selpt.Count - 1
                    Dim p As MyTriPoint = selpt(i)
                    mSelPoints2(i) = GetPTPBoxFromReelCoordonnees(p)
                Next
                mTrace.DrawEdition(tg, mSelPoints2)
            End If

            With mPuce2
                .Bounds = New Rectangle(-2, -2, 4, 4)
            End With
            mTrace.mListeMarks.Draw(tg, _
                                    mCarte.Projection, _
                                    AddressOf GetReelCoordonneesFromPTPBox, _
                                    AddressOf GetPTPBoxFromReelCoordonnees)
            tg.Dispose()
            ' The old bitmap is disposed through BeginInvoke on P2's thread, which is where Paint
            ' draws it, so the two run one after the other; the check on the handle avoids posting
            ' to a window that has none.
            Dim oldBmp As Bitmap = mBMPCarte
            mBMPCarte = New Bitmap(P2.Width, P2.Height)
            If oldBmp IsNot Nothing AndAlso P2.IsHandleCreated Then
                P2.BeginInvoke(New MethodInvoker(AddressOf oldBmp.Dispose))
            End If
            Dim g As Graphics = Drawing.Graphics.FromImage(mBMPCarte)
            g.DrawImage(mPointerP2Temp, 0, 0)
            g.Dispose()
            Finally
            LockBMP = False
            End Try
            ' The repaint picks up the new bitmap, and the temporary one is disposed once its
            ' content has been copied.
            P2.Invalidate()
            mPointerP2Temp.Dispose()

        End Sub

#End Region

#Region " Translate "
        ''' <summary>
        ''' Shifts the frame by T pixels. With IsRedraw the pending drag offsets are cleared and a
        ''' redraw started, so the offset is counted once, in CadreBounds.
        ''' </summary>
        Private Sub TranslatePoints(ByVal T As Point, ByVal IsRedraw As Boolean)
            CadreBounds = New MyRectangleF( _
            CadreBounds.X + T.X, _
                CadreBounds.Y + T.Y, _
                CadreBounds.Width, _
                CadreBounds.Height)
            If IsRedraw Then
                mPointP2 = New Point(0, 0)
                mPointP2_2 = New Point(0, 0)
                RedrawMAP()
            End If


        End Sub
        ''' <summary>
        ''' Zooms in by 1.25 about mPointP2, and the map point under it moves to the centre of P2.
        ''' Example: frame X 0, pointer at 200, P2 800 wide: X goes to -200, then -250, then +400 =
        ''' 150, so pixel 200 of the old frame is now at 400.
        ''' </summary>
        Private Sub ZoomPlus()
            Dim Ratio As Single = 1 / (0.8)

            ' Moving the frame so the pivot is at the origin makes the scaling below keep the
            ' pivot fixed.
            Dim T As Point = New Point(-mPointP2.X, -mPointP2.Y)
            TranslatePoints(T, False)
            CadreBounds = New MyRectangleF( _
            CadreBounds.X * Ratio, _
            CadreBounds.Y * Ratio, _
            CadreBounds.Width * Ratio, _
            CadreBounds.Height * Ratio)
            ' Adds half of P2's size so the pivot ends up at the centre.
            T = New Point(P2.Width / 2, P2.Height / 2)
            TranslatePoints(T, False)
            mPointP2 = New Point(0, 0)
            mPointP2_2 = New Point(0, 0)
            RedrawMAP()
        End Sub
        ''' <summary>
        ''' Same steps as ZoomPlus but dividing by 1.25, a factor of 0.8 about the pivot.
        ''' </summary>
        Private Sub ZoomMoins()
            Dim Ratio As Single = 1 / (0.8)

            Dim T As Point = New Point(-mPointP2.X, -mPointP2.Y)
            TranslatePoints(T, False)
            CadreBounds = New MyRectangleF( _
            CadreBounds.X / Ratio, _
            CadreBounds.Y / Ratio, _
            CadreBounds.Width / Ratio, _
            CadreBounds.Height / Ratio)
            T = New Point(P2.Width / 2, P2.Height / 2)
            TranslatePoints(T, False)
            mPointP2 = New Point(0, 0)
            mPointP2_2 = New Point(0, 0)
            RedrawMAP()


        End Sub
#End Region

#Region " Souris "
        ''' <summary>
        ''' A left drag pans in Main mode; a click zooms in the zoom modes, and otherwise applies
        ''' the editing mode to the point under the pointer; the wheel zooms about the pointer.
        ''' </summary>
        Private Sub P2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseDown
            ' A press gives the map the focus, where the wheel's turns are sent.
            P2.Focus()
            ' Only the left button starts a drag or a click; setting both points to the press
            ' location starts with a zero offset.
            If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
            mPointP2 = e.Location
            mPointP2_2 = e.Location
        End Sub

        ''' <summary>
        ''' Hovering a point shows its position figures; a point being moved follows the pointer.
        ''' </summary>
        Private Sub P2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseMove
            ' Before the map exists no coordinates can be converted, so the pointer is ignored.
            If mCarte Is Nothing Then Exit Sub
            ' In Main mode with the left button held, updating the current point is enough: Paint
            ' shifts the bitmap and the transforms add the offset.
            If Mode = ModeEnum.Main AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
                mPointP2_2 = e.Location
            ElseIf Mode = ModeEnum.Deplacer2 AndAlso IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                ' The point moved keeps its elevation.
                Dim Pt As MyTriPoint = GetReelCoordonneesFromPTPBox(e.X, e.Y)
                Pt.Z = mSelPoints(IndexPointBefore).Z
                mSelPoints(IndexPointBefore) = Pt
            Else
                ' Otherwise the hovered point is found, and its figures are shown only when the
                ' attribute series has a row at that index.
                Dim i As Integer = GetSelPointIndex(e.X, e.Y)
                If i > -1 Then
                    mSelPoint = mSelPoints(i)
                    If i < mTrace.mAttributeSeries.Count Then SetInfoParcours(i)
                Else
                    mSelPoint = Nothing
                End If
            End If
            P2.Invalidate()
        End Sub

        Private Sub P2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseUp
            ' The clicked point's index and its map coordinates are both computed before the mode
            ' is looked at, since most cases use one or the other.
            If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse mCarte Is Nothing Then Exit Sub
            Dim i As Integer = GetSelPointIndex(e.X, e.Y)
            Dim Pt As MyTriPoint = GetReelCoordonneesFromPTPBox(e.X, e.Y)
            Select Case Mode
                Case ModeEnum.Main
                    ' Ends a drag by moving the frame by the full offset and redrawing; a click
                    ' without movement changes nothing.
                    If Not mPointP2.Equals(mPointP2_2) Then TranslatePoints(New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y), True)
                Case ModeEnum.ZoomPlus
                    ZoomPlus()
                Case ModeEnum.ZoomMoins
                    ZoomMoins()
                Case ModeEnum.DessinEnCours
                    ' A new point ends the trace; its attribute row is added at the same index.
                    mSelPoints.Add(Pt)
                    mTrace.mAttributeSeries.AddRow(Pt.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource))
                    mTrace.SetAttributsData(mSelPoints.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource))
                    RedrawMAP()
                Case ModeEnum.SupprimePoint
                    ' The index check first confirms that a point was hit, and RemoveSelPoint then
                    ' searches again to remove it.
                    If i > -1 Then
                        RemoveSelPoint(e.X, e.Y)
                        RedrawMAP()
                    End If
                Case ModeEnum.Deplacer1
                    ' Step one of a move: keep the clicked index and wait for the next click,
                    ' which places the point.
                    If i > -1 Then
                        IndexPointBefore = i
                        Mode = ModeEnum.Deplacer2
                    End If
                Case ModeEnum.Deplacer2
                    If IndexPointBefore > -1 AndAlso IndexPointBefore < mSelPoints.Count Then
                        ' Final placement: the elevation is kept, the attributes are refreshed,
                        ' and the mode goes back to picking so that another point can be moved.
                        Pt.Z = mSelPoints(IndexPointBefore).Z
                        mSelPoints(IndexPointBefore) = Pt
                        mTrace.SetAttributsData(mSelPoints.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource))
                    End If
                    Mode = ModeEnum.Deplacer1
                    RedrawMAP()
                Case ModeEnum.InsererPointBefore1
                    ' The new point goes between the clicked point and the one before it.
                    If i > 0 Then
                        IndexPointBefore = i - 1
                        IndexPointAfter = i
                        Mode = ModeEnum.InsererPointBefore2
                    ElseIf i = 0 Then
                        ' The first point has no point before it, so a warning is shown instead; a
                        ' click on no point does nothing.
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.152")
                    End If
                Case ModeEnum.InsererPointAfter1
                    ' The new point goes between the clicked point and the one after it.
                    If i > -1 AndAlso i < mSelPoints.Count - 1 Then
                        IndexPointBefore = i
                        IndexPointAfter = i + 1
                        Mode = ModeEnum.InsererPointAfter2
                    ElseIf i > -1 Then
                        ' The last point has no point after it, so a warning is shown instead.
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.151")
                    End If
                Case ModeEnum.InsererPointBefore2, ModeEnum.InsererPointAfter2
                    ' Step two of an insertion: the point goes at IndexPointAfter, and the mode
                    ' goes back to picking the same side.
                    Insert(Pt)
                    Mode = If(Mode = ModeEnum.InsererPointBefore2, ModeEnum.InsererPointBefore1, ModeEnum.InsererPointAfter1)
                    RedrawMAP()
                Case ModeEnum.Annotation
                    ' A click on a point sets a mark there, or removes the mark it has.
                    If i > -1 Then
                        ' All marks go into the first annotation list, which is created and
                        ' attached to the trace when none exists.
                        If mTrace.mListeMarks.Count = 0 Then
                            Dim NewMarks As New MyAnnotations
                            NewMarks.oP = mTrace
                            mTrace.mListeMarks.Add(NewMarks)
                        End If
                        Dim Marks As MyAnnotations = mTrace.mListeMarks(0)
                        If Marks.IsMark(i) Then
                            Marks.Remove(Marks.GetMark(i))
                        Else
                            Dim M As New MyAnnotation
                            M.GetProprietesFrom(Marks)
                            M.mIndex = i
                            Marks.Add(M)
                        End If
                        RedrawMAP()
                    End If
            End Select
            ' The status label follows any mode change made above.
            AfficheMode()
            P2.Invalidate()
        End Sub

        ''' <summary>
        ''' The wheel zooms about the pointer in any mode: it becomes the pivot, with a zero drag
        ''' offset.
        ''' </summary>
        Private Sub P2_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseWheel
            mPointP2 = e.Location
            mPointP2_2 = e.Location
            If e.Delta > 0 Then
                ZoomPlus()
            ElseIf e.Delta < 0 Then
                ZoomMoins()
            End If
        End Sub
#End Region

#Region " IsFond "
        Private Sub IsFond_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsFond.CheckedChanged
            ' Load sets Checked while Lock is True and has already started a redraw, so this skips
            ' a second one.
            If Lock Then Exit Sub
            RedrawMAP()
        End Sub

#End Region

#Region " Modes "
        ''' <summary>
        ''' Writes the status text for the current mode; Main and the zoom modes fall under Case
        ''' Else and clear it.
        ''' </summary>
        Private Sub AfficheMode()
            Select Case Mode
                Case ModeEnum.Aucun
                    Label1.Text = "Aucune action"
                Case ModeEnum.SupprimePoint
                    Label1.Text = "Suppression de point"
                Case ModeEnum.InsererPointAfter1, ModeEnum.InsererPointBefore1
                    Label1.Text = "Sélectionnez un point"
                Case ModeEnum.InsererPointAfter2, ModeEnum.InsererPointBefore2
                    Label1.Text = "Positionnez un point"
                Case ModeEnum.Deplacer1
                    Label1.Text = "Sélectionnez un point"
                Case ModeEnum.Deplacer2
                    Label1.Text = "Positionnez le point"
                Case ModeEnum.Annotation
                    Label1.Text = "Annotations"
                Case Else
                    Label1.Text = ""
            End Select

        End Sub


#End Region

#Region " Btn Méth "
        ''' <summary>
        ''' One handler for every tool button: the button's Tag string chooses the mode or action,
        ''' and each mode sets its cursor and asks for a repaint.
        ''' </summary>
        Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
        HoverGradientButton4.Click, HoverGradientButton3.Click, HoverGradientButton12.Click, HGButton117.Click, HoverGradientButton11.Click, HoverGradientButton10.Click, HoverGradientButton9.Click, HoverGradientButton8.Click, HoverGradientButton7.Click, HoverGradientButton6.Click, _
        HoverGradientButton5.Click, HoverGradientButton1.Click, HoverGradientButton2.Click
            Dim h As HoverGradientButton = sender
            Select Case h.Tag.ToString
                Case "C_NORMAL"
                    Mode = ModeEnum.Aucun
                    P2.Cursor = System.Windows.Forms.Cursors.Default
                    P2.Invalidate()
                Case "C_MAIN"
                    Mode = ModeEnum.Main
                    ' Entering Main mode clears any leftover offset, so the transforms start
                    ' without a drag.
                    mPointP2 = New Point(0, 0)
                    mPointP2_2 = New Point(0, 0)
                    P2.Cursor = System.Windows.Forms.Cursors.Hand
                    P2.Invalidate()
                Case "C_ZOOMPLUS"
                    Mode = ModeEnum.ZoomPlus
                    P2.Cursor = System.Windows.Forms.Cursors.Cross
                    P2.Invalidate()
                Case "C_ZOOMMOINS"
                    Mode = ModeEnum.ZoomMoins
                    P2.Cursor = System.Windows.Forms.Cursors.Cross
                    P2.Invalidate()
                Case "C_BACK"
                    ' The map is redrawn only when the properties dialog returns True.
                    If mPuce.SetProprietes = True Then
                        RedrawMAP()
                        P2.Invalidate()
                    End If
                Case "C_BORD"
                    ' The border dialog starts from the trace's line style and, when accepted,
                    ' writes its name back before redrawing.
                    Dim bd As New MyBord(mTrace.mTrait)
                    If bd.SetBordureSimple Then
                        mTrace.mTrait = bd.Nom
                        RedrawMAP()
                        P2.Invalidate()
                    End If
                Case "C_INSERTAV"
                    ' Inserting needs at least two points, since the new point goes between two
                    ' existing ones.
                    If mSelPoints.Count > 1 Then
                        Mode = ModeEnum.InsererPointBefore1
                        P2.Cursor = Cursors.Cross
                        AfficheMode()
                        P2.Invalidate()
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                    End If
                Case "C_INSERTAP"
                    If mSelPoints.Count > 1 Then
                        Mode = ModeEnum.InsererPointAfter1
                        P2.Cursor = Cursors.Cross
                        AfficheMode()
                        P2.Invalidate()
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.153")
                    End If
                Case "C_DEPLACER"
                    ' Moving is offered only with at least two points; otherwise a warning is
                    ' shown.
                    If mSelPoints.Count > 1 Then
                        Mode = ModeEnum.Deplacer1
                        P2.Cursor = Cursors.Cross
                        AfficheMode()
                        P2.Invalidate()
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.154")
                    End If
                Case ("C_SUPPRPT")
                    Mode = ModeEnum.SupprimePoint
                    P2.Cursor = Cursors.Cross
                    AfficheMode()
                    P2.Invalidate()
                Case ("C_DESSIN")
                    Mode = ModeEnum.DessinEnCours
                    P2.Cursor = Cursors.Cross
                    AfficheMode()
                    P2.Invalidate()
                Case ("C_MARK")
                    Mode = ModeEnum.Annotation
                    P2.Cursor = Cursors.Cross
                    AfficheMode()
                    P2.Invalidate()
                Case ("C_ALLURE")
                    ' On OK only the attribute series is taken back from the dialog's trace, as a
                    ' clone.
                    Dim all As New AllureGPS(mTrace)
                    If all.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        mTrace.mAttributeSeries = CType(all.mTrace.mAttributeSeries.Clone, MyTraceAttributes)
                    End If

            End Select
        End Sub

        ''' <summary>
        ''' OK: the edited points are projected from the map's projection back into the trace's
        ''' source projection, and its attributes are rebuilt from them.
        ''' </summary>
        Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
            DialogResult = System.Windows.Forms.DialogResult.OK

            mTrace.mOp = mSelPoints.GetTransfromProjection(mCarte.Projection, mTrace.mProjectionSource)
            mTrace.SetAttributsData()
        End Sub

        ''' <summary>
        ''' Cancel leaves mTrace's points in mOp as they were when the map was last built.
        ''' </summary>
        Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
            DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
#End Region

    End Class

End Namespace
