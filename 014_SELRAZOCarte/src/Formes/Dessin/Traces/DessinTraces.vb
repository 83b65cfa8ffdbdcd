' Lets the user browse, view and manage the GPS traces held by a map control. A list picks the
' selected trace, which is drawn in panel P, optionally over a raster background, and can be
' panned, zoomed, edited, renamed, deleted, saved or added. A selection runs RefreshMAP:
' SetCarteMercator builds a Mercator carte and the pixel frame CadreBounds, then RedrawMAP starts
' a thread that renders the trace into the cached bitmap mBMPCarte. P_Paint only copies that
' bitmap, shifted by any drag in progress. The coordinate helpers, the paint handler and the mouse
' handlers share CadreBounds and the pair mPointP2/mPointP2_2, whose difference is the pending pan
' offset. LockBMP, taken under LockBMPSync, keeps painting and a new render away from the bitmap
' while a render writes it, and LockLoad holds the render thread back until Load has filled the
' list.
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Utilities
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Traces.MyTraces
Imports Selrazo.Utilities.Dessin
Imports System.Drawing.Drawing2D
Imports Selrazo.Parseur.GeoProjections


Namespace Formes.Dessin.Traces
Partial Public Class DessinTraces
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private mCC As Selrazo.Carte.Base.Divers.ICarteControl
    Friend mTraces As MyTracesGPS
    ''' <summary>
    ''' Index of the selected trace in mTraces; -1 means none, and IsTraceActive turns -1 into 0
    ''' whenever traces exist.
    ''' </summary>
    Private mSelIndex As Integer
    Private mSelPointIndex As Integer
    Private Enum ModeEnum
        Aucun
        Main = 9
        ZoomPlus = 10
        ZoomMoins = 11
    End Enum


#Region " Variables "
    ''' <summary>
    ''' Area shown when no trace is active, in longitude/latitude, which SetCarteMercator
    ''' reprojects; its centre seeds the raster dialog, and it is passed to the edit dialogs.
    ''' </summary>
    Public DefaultOrigineBounds As MyRectangleF
    Private mTileType As Couches.Rasters.MyOpenStreetMap.TileTypeEnum
    ''' <summary>
    ''' Set by RefreshMAP while the carte and frame are rebuilt, so P_Paint skips painting in
    ''' between.
    ''' </summary>
    Private LockRedraw As Boolean
    Private LockLoad As Boolean
    Private mCarte As Selrazo.Carte.Base.Divers.ICarte
    Public OrigineBounds As MyRectangleF
    Public OrigineBoundsSaved As MyRectangleF
    ''' <summary>
    ''' Rectangle in pixels of P onto which the carte's bounds are mapped; panning shifts it,
    ''' zooming scales it, and a new carte resets it.
    ''' </summary>
    Public CadreBounds As MyRectangleF
    Public mBack As MyInterieur
    Public PuceSurvol As Utilities.Dessin.MyPuce
    Private mSchemaAltitude As Selrazo.Utilities.Schemas.MySchemaCouleur
    Public Puce3 As Utilities.Dessin.MyPuce
    Private Mode As ModeEnum
    ''' <summary>
    ''' Start of a left drag, or the zoom point, in pixels; with mPointP2_2, the current mouse
    ''' position, it gives the pan offset applied while a drag is in progress, and equal values mean
    ''' no offset.
    ''' </summary>
    Private mPointP2 As Point
    Private mPointP2_2 As Point
    ''' <summary>
    ''' True while a render thread writes the cached bitmap; painting and RedrawMAP wait on it, and
    ''' LockBMPSync makes its test-and-set atomic between render threads.
    ''' </summary>
    Private LockBMP As Boolean
    Private LockBMPSync As New Object
#End Region

#Region " Initialisation "

    Public Sub New(ByVal CC As Selrazo.Carte.Base.Divers.ICarteControl)
        InitializeComponent()
        mCC = CC
        mTraces = CC.Carte.TraceGPS
        mSelIndex = -1
        mBack = New MyInterieur
        PuceSurvol = New Utilities.Dessin.MyPuce(True)
        Puce3 = New Utilities.Dessin.MyPuce(True)
        ' The redraw thread waits for Load to have run Init.
        LockLoad = True
    End Sub

    Private Sub DessinReseaux_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Init()
        LockLoad = False
    End Sub

    Friend Sub Init()
        ReInitLGR()
    End Sub

    ''' <summary>
    ''' Refills the list from mTraces. With an active trace it writes the trace's name into the list
    ''' and the rename box, and the map refresh comes from ListeGR_SelectedIndexChanged when the
    ''' selection changes; with no trace it refreshes at once over the default area.
    ''' </summary>
    Friend Sub ReInitLGR()
        ListeGR.Items.Clear()
        For Each mTrace As Carte.Couches.Traces.MyTraceGPS In mTraces
            ListeGR.Items.Add(mTrace.mID)
        Next
        If IsTraceActive() Then
            ListeGR.Text = mTraces(mSelIndex).mID
            AddGR.Text = mTraces(mSelIndex).mID
        Else
            RefreshMAP()
        End If
    End Sub
    Private Sub RefreshMAP()
        ' Painting is blocked until the new carte and frame exist; Mode is forced to Main so a
        ' left drag pans straight away.
        LockRedraw = True
        SetCarteMercator()
        RedrawMAP()
        Me.LockRedraw = False
        Mode = ModeEnum.Main
        Me.P.Invalidate()
    End Sub


    ''' <summary>
    ''' True when entry mSelIndex exists; as a side effect -1 becomes 0, so callers that then read
    ''' mTraces(mSelIndex) get the first trace. Any exception, such as an index below -1, gives
    ''' False.
    ''' </summary>
    Private Function IsTraceActive() As Boolean
        Try
            If mTraces.Count > 0 And mSelIndex < mTraces.Count Then
                If mSelIndex = -1 Then mSelIndex = 0
                Dim mTrace = mTraces(mSelIndex)
                Return True
            End If
        Catch ex As Exception

        End Try

        Return False
    End Function

    ''' <summary>
    ''' Replaces the carte with a new Mercator one covering either the selected trace's bounds or,
    ''' with no trace, the default area, and sets CadreBounds so the map keeps its aspect ratio
    ''' inside P.
    ''' </summary>
    Private Function SetCarteMercator()

        ' The previous carte is disposed before a new one is made.
        If mCarte IsNot Nothing Then
            mCarte.Dispose()
            mCarte = Nothing
        End If
        If IsTraceActive() Then
            Dim mTrace = mTraces(mSelIndex)
            Me.OrigineBounds = mTrace.GetBoundsReelsCarte
            Me.OrigineBoundsSaved = Me.OrigineBounds.Clone

            'Adaptations au Format d'affichage
            Dim mRatioMap As Double 'mV.X / mV.Y
            Dim mRatioOutput As Double 'Width / Height
            Dim mRatio As Double
            mRatioMap = Me.OrigineBounds.Width / Me.OrigineBounds.Height
            mRatioOutput = Me.P.Width / Me.P.Height
            mRatio = mRatioMap / mRatioOutput
            ' An mRatio above 1 means the map is relatively wider than P: the frame takes the full
            ' width and a height of P.Height / mRatio, otherwise the full height and a width of
            ' P.Width * mRatio. For bounds 2000 by 1000 in a 400 by 400 panel, mRatio is 2 and the
            ' frame is X 20, Y -100, width 400, height 200, so width/height stays 2 like the map.
            If mRatio > 1 Then
                Me.CadreBounds = New MyRectangleF(Me.P.Width * 0.05, -Me.P.Height * (1 - (1 / mRatio)) / 2, Me.P.Width, Me.P.Height / mRatio)
            Else
                ' For bounds 1000 by 2000 in the same panel, mRatio is 0.5 and the frame is X 100,
                ' Y -20, width 200, height 400.
                Me.CadreBounds = New MyRectangleF(Me.P.Width * (1 - mRatio) / 2, -Me.P.Height * 0.05, Me.P.Width * mRatio, Me.P.Height)
            End If
            ' The carte uses the projection of the carte reached through the trace's owning
            ' collection, and the current tile type.
            Me.mCarte = mTrace.oParent.oC.GetCarteMercator(Me.OrigineBounds, mTrace.oParent.oC.Projection, mTileType)

        Else
            ' The default area is in longitude/latitude, so it is carried into east/north
            ' coordinates of the second projection before serving as carte bounds, and the carte
            ' is built in that projection.
            Dim mProjLB As IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1000).Clone
            mProjLB.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES

            Dim mProjWM2 As IProjection = Parseur.GeoProjections.Declarations.Projections.ProjByID(1019).Clone
            mProjWM2.TypeCoord = IProjection.TypeCoordonnees.PROJECTION_EST_NORD

            Me.OrigineBounds = DefaultOrigineBounds.Clone.ToMyTripointArray.GetTransfromProjection(mProjLB, mProjWM2).Bounds
            Me.OrigineBoundsSaved = Me.OrigineBounds.Clone

            'Adaptations au Format d'affichage
            Dim mRatioMap As Double 'mV.X / mV.Y
            Dim mRatioOutput As Double 'Width / Height
            Dim mRatio As Double
            mRatioMap = Me.OrigineBounds.Width / Me.OrigineBounds.Height
            mRatioOutput = Me.P.Width / Me.P.Height
            mRatio = mRatioMap / mRatioOutput
            If mRatio > 1 Then
                Me.CadreBounds = New MyRectangleF(Me.P.Width * 0.05, -Me.P.Height * (1 - (1 / mRatio)) / 2, Me.P.Width, Me.P.Height / mRatio)
            Else
                Me.CadreBounds = New MyRectangleF(Me.P.Width * (1 - mRatio) / 2, -Me.P.Height * 0.05, Me.P.Width * mRatio, Me.P.Height)
            End If

            mCarte = mTraces.oC.GetCarteMercator(Me.OrigineBounds, mProjWM2, mTileType)
        End If

    End Function
    ''' <summary>
    ''' Lets the user choose the background tile type and a new centre; on OK the default area keeps
    ''' its width and height and is recentred on the chosen longitude/latitude. With a width of 2
    ''' and a height of 1, a centre of (5, 45) gives corners (4, 44.5) and (6, 45.5).
    ''' </summary>
    Private Sub OuvreOpenRaster()
        Dim fOSM As New Selrazo.Carte.Formes.Dessin.Rasters.MyOpenStreetMapInit
        fOSM.Lon1.Value = Me.DefaultOrigineBounds.X + Me.DefaultOrigineBounds.Width / 2
        fOSM.Lat1.Value = Me.DefaultOrigineBounds.Y + Me.DefaultOrigineBounds.Height / 2
        fOSM.TileType.Text = mTileType.ToString
        If fOSM.ShowDialog = DialogResult.OK Then
            ' The tile type is read back from the dialog's text, ignoring case.
            mTileType = [Enum].Parse(GetType(Couches.Rasters.MyOpenStreetMap.TileTypeEnum), fOSM.TileType.Text, True)
            Me.DefaultOrigineBounds = New MyRectangleF(New MyTriPoint(CDec(fOSM.Lon1.Value) - Me.DefaultOrigineBounds.Width / 2, CDec(fOSM.Lat1.Value) - Me.DefaultOrigineBounds.Height / 2), New MyTriPoint(CDec(fOSM.Lon1.Value) + Me.DefaultOrigineBounds.Width / 2, CDec(fOSM.Lat1.Value) + Me.DefaultOrigineBounds.Height / 2))
            ' The carte is rebuilt at once; the new area only shows when no trace is selected,
            ' since SetCarteMercator prefers the trace's bounds.
            SetCarteMercator()
            Me.P.Invalidate()
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Last finished render of the trace in pixels of P, replaced whole by each render thread and
    ''' drawn by P_Paint.
    ''' </summary>
    Private mBMPCarte As Bitmap
#Region " MAP "


    ''' <summary>
    ''' Maps a point in the carte's coordinates to pixels of P: X grows from the frame's left edge
    ''' and Y is flipped around the carte's bottom, both scaled by frame size over carte size. With
    ''' carte left 0 and width 1000 and frame left 20 and width 400, X 500 gives 20 + 500 * 0.4 =
    ''' 220. In Main mode a drag in progress adds its offset.
    ''' </summary>
    Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF
        If Me.Mode = ModeEnum.Main AndAlso mPointP2.Equals(mPointP2_2) = False Then
            Dim mPT As Point = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            Dim mX As Double = Me.CadreBounds.Left + mPT.X + (Pt.X - Me.mCarte.OrigineBounds.Left) * Me.CadreBounds.Width / Me.mCarte.OrigineBounds.Width
            Dim mY As Double = Me.CadreBounds.Top + mPT.Y - (Pt.Y - Me.mCarte.OrigineBounds.Bottom) * Me.CadreBounds.Height / Me.mCarte.OrigineBounds.Height
            Return New PointF(mX, mY)
        Else
            Dim mX As Double = Me.CadreBounds.Left + (Pt.X - Me.mCarte.OrigineBounds.Left) * Me.CadreBounds.Width / Me.mCarte.OrigineBounds.Width
            Dim mY As Double = Me.CadreBounds.Top - (Pt.Y - Me.mCarte.OrigineBounds.Bottom) * Me.CadreBounds.Height / Me.mCarte.OrigineBounds.Height
            Return New PointF(mX, mY)
        End If

    End Function
    ''' <summary>
    ''' Inverse of GetPTPBoxFromReelCoordonnees: the map point under pixel (x, y) of P, the drag
    ''' offset included in Main mode.
    ''' </summary>
    Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As MyTriPoint
        Dim mPT As New Point(0, 0)
        If Me.Mode = ModeEnum.Main AndAlso mPointP2.Equals(mPointP2_2) = False Then mPT = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
        ' Undoes GetPTPBoxFromReelCoordonnees term by term: pixel 220 with frame left 20 and width
        ' 400, and carte left 0 and width 1000, gives 0 + 200 * 2.5 = 500.
        Dim mX As Double = Me.mCarte.OrigineBounds.Left + (x - mPT.X - Me.CadreBounds.Left) * Me.mCarte.OrigineBounds.Width / Me.CadreBounds.Width
        Dim mY As Double = Me.mCarte.OrigineBounds.Bottom - (y - mPT.Y - Me.CadreBounds.Top) * Me.mCarte.OrigineBounds.Height / Me.CadreBounds.Height
        Return New MyTriPoint(mX, mY)
    End Function
    ''' <summary>
    ''' Same mapping as a GDI+ matrix, each step appended so they apply in order: move the carte's
    ''' X/Y corner to the origin, flip Y, scale by frame size over carte size, then move to the
    ''' frame's X and bottom, plus the drag offset in Main mode.
    ''' </summary>
    Public Function GetTransformMatrix() As Drawing2D.Matrix

        Dim mMtx As New Drawing2D.Matrix
        If Me.Mode = ModeEnum.Main AndAlso mPointP2.Equals(mPointP2_2) = False Then
            Dim mPT As Point = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            mMtx.Translate(-Me.mCarte.OrigineBounds.X, -Me.mCarte.OrigineBounds.Y, MatrixOrder.Append)
            mMtx.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), MatrixOrder.Append)
            mMtx.Scale(Me.CadreBounds.Width / Me.mCarte.OrigineBounds.Width, Me.CadreBounds.Height / Me.mCarte.OrigineBounds.Height, MatrixOrder.Append)
            mMtx.Translate(Me.CadreBounds.X + mPT.X, Me.CadreBounds.Bottom + mPT.Y, MatrixOrder.Append)
        Else
            mMtx.Translate(-Me.mCarte.OrigineBounds.X, -Me.mCarte.OrigineBounds.Y, MatrixOrder.Append)
            mMtx.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), MatrixOrder.Append)
            mMtx.Scale(Me.CadreBounds.Width / Me.mCarte.OrigineBounds.Width, Me.CadreBounds.Height / Me.mCarte.OrigineBounds.Height, MatrixOrder.Append)
            mMtx.Translate(Me.CadreBounds.X, Me.CadreBounds.Bottom, MatrixOrder.Append)
        End If
        Return mMtx
    End Function
    ''' <summary>
    ''' Carte units per pixel horizontally: a carte 1000 wide in a frame 400 wide gives 2.5.
    ''' </summary>
    Public Function GetTransformRapportTrait() As Single
        Return Me.mCarte.OrigineBounds.Width / Me.CadreBounds.Width
    End Function
    ''' <summary>
    ''' Draws the raster background directly, then, once no render holds the bitmap, the cached
    ''' trace bitmap shifted by the drag vector, so a pan moves the image without a new render until
    ''' the mouse is released.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If LockRedraw Then Exit Sub

        If Me.mCarte.OpenRaster.IsActive And Me.IsFond.Checked Then
            Me.mCarte.OpenRaster.GetFirstActiveRaster.Draw(e.Graphics, Me.P.Width, Me.P.Height, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)
        End If
        ' Waits for a running render to finish writing mBMPCarte before drawing it.
        Do While LockBMP
            Threading.Thread.Sleep(10)
        Loop
        If IsTraceActive() AndAlso mBMPCarte IsNot Nothing Then
            Dim mPT As Point = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            e.Graphics.DrawImage(mBMPCarte, mPT)
        End If
    End Sub

    Private thRedraw As System.Threading.Thread
    ''' <summary>
    ''' Starts a new render thread after waiting for any render holding the bitmap and joining the
    ''' previous thread if it has stopped. With no thread yet, the null-conditional gives Nothing
    ''' and the join is skipped; a previous thread still running is not waited for, and LockBMP
    ''' orders the two renders.
    ''' </summary>
    Private Sub RedrawMAP()
        Do While LockBMP
            Threading.Thread.Sleep(5)
        Loop

        If Me.thRedraw?.ThreadState = Threading.ThreadState.Stopped Then
            Me.thRedraw.Join()
            Me.thRedraw = Nothing
        End If
        Me.thRedraw = New System.Threading.Thread(AddressOf RedrawThread)
        Me.thRedraw.Start()
    End Sub
    ''' <summary>
    ''' Renders the selected trace off-screen, publishes it as mBMPCarte, then repaints P; with no
    ''' active trace nothing is drawn and the cached bitmap stays as it was.
    ''' </summary>
    Private Sub RedrawThread()
        Do While LockLoad
            Threading.Thread.Sleep(5)
        Loop
        If IsTraceActive() Then

            Dim mTrace = mTraces(mSelIndex)
            Dim mBMP As New Bitmap(Me.P.Width, Me.P.Height)
            Dim G As Graphics = Graphics.FromImage(mBMP)
            Dim gs As System.Drawing.Drawing2D.GraphicsState = G.Save

            ' The test and set of LockBMP happen under LockBMPSync, so two render threads cannot
            ' both take it.
            SyncLock LockBMPSync
                Do While LockBMP
                    Threading.Thread.Sleep(5)
                Loop
                LockBMP = True
            End SyncLock
            ' The lock is given back whatever happens in the drawing: left set, it held the window's thread forever.
            Try

            ' Clearing the drag points makes the coordinate helpers draw without a pan offset,
            ' since the frame already holds any committed pan.
            Me.mPointP2 = New Point()
            Me.mPointP2_2 = New Point()

            If Me.mCarte.OpenRaster.IsActive And Me.IsFond.Checked Then
                Me.mCarte.OpenRaster.GetFirstActiveRaster.Draw(G, Me.P.Width, Me.P.Height, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)
            End If
            G.Restore(gs)

            ' The trace's points are copied and reprojected from the trace's source projection
            ' into the carte's projection, then converted to pixels one by one.
            Dim mPoints As MyTriPointArray = mTrace.mOp.Clone.GetTransfromProjection(mTrace.mProjectionSource, Me.mCarte.Projection)
            Dim mPTSPTP As PointF() = New PointF(mPoints.Count - 1) {}
            For I = 0 To mPoints.Count - 1
                Dim mPT = mPoints(I)
                mPTSPTP(I) = Me.GetPTPBoxFromReelCoordonnees(mPT)
            Next
            mTrace.DrawEdition(G, mPTSPTP)
            mTrace.mListeMarks.Draw(G, Me.mCarte.Projection, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)

            ' The same dot object is recoloured between its two draws, so the first point is
            ' marked pale turquoise and the last red.
            PuceSurvol.Back.Bord.IsBord = True
            PuceSurvol.Back.Interieur.Col1 = Color.PaleTurquoise
            Me.PuceSurvol.Draw(G, mPTSPTP(0).X, mPTSPTP(0).Y)
            PuceSurvol.Back.Interieur.Col1 = Color.Red
            Me.PuceSurvol.Draw(G, mPTSPTP(mPTSPTP.Length - 1).X, mPTSPTP(mPTSPTP.Length - 1).Y)

            G.Dispose()
            ' The finished image is copied into a fresh bitmap while LockBMP is still held, so
            ' P_Paint, which waits on that flag, does not draw it half-made.
            mBMPCarte = New Bitmap(Me.P.Width, Me.P.Height)
            Dim G1 As Graphics = Graphics.FromImage(mBMPCarte)
            G1.DrawImage(mBMP, 0, 0)
            G1.Dispose()
            Finally
            LockBMP = False
            End Try
            Me.P.Invalidate()
            mBMP.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Moves the frame by T pixels. Without IsRedraw the caller goes on adjusting the frame; with
    ''' it the drag points are cleared and the trace rendered again.
    ''' </summary>
    Private Sub TranslatePoints(ByVal T As Point, ByVal IsRedraw As Boolean)
        Me.CadreBounds = New MyRectangleF(Me.CadreBounds.X + T.X, Me.CadreBounds.Y + T.Y, Me.CadreBounds.Width, Me.CadreBounds.Height)
        If IsRedraw Then
            Me.mPointP2 = New Point()
            Me.mPointP2_2 = New Point()
            RedrawMAP()
        End If

    End Sub


    ''' <summary>
    ''' Zooms in by 1.1 about mPointP2: the frame is moved so that point sits at the origin, scaled
    ''' there, then moved by half of P so the point lands at P's centre. In a 400 by 400 panel with
    ''' frame X 20 and a click at X 100: 20 - 100 = -80, times 1.1 is -88, plus 200 is 112, so the
    ''' map point 80 pixels into the frame is now 88 pixels in, at 200.
    ''' </summary>
    Private Sub ZoomPlus()
        Dim mF As Single = 1.1
        Dim mTranslationPoint As Point = New Point(-Me.mPointP2.X, -Me.mPointP2.Y)
        TranslatePoints(mTranslationPoint, False)
        Me.CadreBounds = New MyRectangleF(Me.CadreBounds.X * mF, Me.CadreBounds.Y * mF, Me.CadreBounds.Width * mF, Me.CadreBounds.Height * mF)
        mTranslationPoint = New Point(Me.P.Width / 2, Me.P.Height / 2)
        TranslatePoints(mTranslationPoint, False)
        Me.mPointP2 = New Point()
        Me.mPointP2_2 = New Point()
        RedrawMAP()
    End Sub
    ''' <summary>
    ''' Same steps as ZoomPlus with the frame divided by 1.1, so the clicked point also ends at P's
    ''' centre.
    ''' </summary>
    Private Sub ZoomMoins()
        Dim mF As Single = 1.1
        Dim mTranslationPoint As Point = New Point(-Me.mPointP2.X, -Me.mPointP2.Y)
        TranslatePoints(mTranslationPoint, False)
        Me.CadreBounds = New MyRectangleF(Me.CadreBounds.X / mF, Me.CadreBounds.Y / mF, Me.CadreBounds.Width / mF, Me.CadreBounds.Height / mF)
        mTranslationPoint = New Point(Me.P.Width / 2, Me.P.Height / 2)
        TranslatePoints(mTranslationPoint, False)
        Me.mPointP2 = New Point()
        Me.mPointP2_2 = New Point()
        RedrawMAP()
    End Sub


    ''' <summary>
    ''' In Main mode a left drag pans the map; in the zoom modes a click zooms about the point
    ''' clicked, which becomes the centre; the wheel zooms the same way in any mode.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseDown
        ' A press gives the drawing the focus, where the wheel's turns are sent.
        Me.P.Focus()
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        ' Start and current positions are made equal, so no offset applies until the mouse moves.
        Me.mPointP2 = e.Location
        Me.mPointP2_2 = e.Location
    End Sub
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseMove
        ' Only a left drag in Main mode updates the current point, and the repaint shifts the
        ' cached bitmap without a new render.
        If Me.Mode = ModeEnum.Main AndAlso e.Button = System.Windows.Forms.MouseButtons.Left Then
            Me.mPointP2_2 = e.Location
            Me.P.Invalidate()
        End If
    End Sub
    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseUp
        If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        ' In Main mode a drag with movement is committed into CadreBounds and rendered; a press
        ' without movement does nothing. The zoom modes zoom about the press position stored by
        ' P_MouseDown, and Aucun ignores the release.
        Select Case Me.Mode
            Case ModeEnum.Main
                If Not Me.mPointP2.Equals(Me.mPointP2_2) Then TranslatePoints(New Point(Me.mPointP2_2.X - Me.mPointP2.X, Me.mPointP2_2.Y - Me.mPointP2.Y), True)
            Case ModeEnum.ZoomPlus
                ZoomPlus()
            Case ModeEnum.ZoomMoins
                ZoomMoins()
        End Select
    End Sub
    Private Sub P_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P.MouseWheel
        ' The cursor becomes the zoom point; a positive delta zooms in, a negative one zooms out,
        ' and zero does nothing.
        Me.mPointP2 = e.Location
        Me.mPointP2_2 = e.Location
        If e.Delta > 0 Then
            ZoomPlus()
        ElseIf e.Delta < 0 Then
            ZoomMoins()
        End If
    End Sub

    ''' <summary>
    ''' One handler for five buttons, chosen by each button's Tag text; an unknown tag does nothing.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HoverGradientButton4.Click, HoverGradientButton6.Click, HoverGradientButton5.Click, HoverGradientButton3.Click, HoverGradientButton2.Click
        Dim mButton As Windows.Forms.HoverGradientButton = sender
        Select Case mButton.Tag.ToString
            Case "C_NORMAL"
                Me.Mode = ModeEnum.Aucun
                Me.P.Cursor = Cursors.Default
                Me.P.Invalidate()
            Case "C_MAIN"
                Me.Mode = ModeEnum.Main
                Me.mPointP2 = New Point()
                Me.mPointP2_2 = New Point()
                Me.P.Cursor = Cursors.Hand
                Me.P.Invalidate()
            Case "C_ZOOMPLUS"
                Me.Mode = ModeEnum.ZoomPlus
                Me.P.Cursor = Cursors.Hand
                Me.P.Invalidate()
            Case "C_ZOOMMOINS"
                Me.Mode = ModeEnum.ZoomMoins
                Me.P.Cursor = Cursors.Hand
                Me.P.Invalidate()
            Case "C_BACK"
                ' The map is rendered again only when the dialog returns True.
                If Me.mBack.SetInterieurSimple Then
                    RedrawMAP()
                    Me.P.Invalidate()
                End If
            Case "C_BORD"
                If Me.IsTraceActive Then
                    Dim mTrace = Me.mTraces(Me.mSelIndex)
                    ' The border dialog starts from the trace's current line style, and if
                    ' accepted the new style's name replaces it.
                    Dim mB As MyBord = New MyBord(mTrace.mTrait)
                    If mB.SetBordureSimple Then
                        mTrace.mTrait = mB.Nom
                        RedrawMAP()
                        Me.P.Invalidate()
                    End If
                End If
        End Select
    End Sub
    Private Sub ListeGR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListeGR.SelectedIndexChanged
        ' An index of -1, nothing selected, is turned into 0 by IsTraceActive.
        Me.mSelIndex = ListeGR.SelectedIndex
        If IsTraceActive() Then
            AddGR.Text = mTraces(mSelIndex).mID
            RefreshMAP()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        If IsTraceActive() Then

            ' Edits the selected trace in a dialog; on OK its properties are copied back onto the
            ' trace in the list, and the tile type chosen there is kept.
            Dim fTrace = New Selrazo.Carte.Formes.Dessin.Traces.EditTraceGPS(Me.mTraces(Me.mSelIndex))
            fTrace.mTileType = Me.mTileType
            fTrace.DefaultOrigineBounds = Me.DefaultOrigineBounds.Clone
            If fTrace.ShowDialog = DialogResult.OK Then
                Me.mTileType = fTrace.mTileType
                mTraces(mSelIndex).GetProprieteFrom(fTrace.mTrace)
                RedrawMAP()
            End If
        End If
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If IsTraceActive() Then

            ' Properties dialog that also carries the background checkbox; if IsFond changes when
            ' it is set, its CheckedChanged handler starts a render of its own.
            Dim fSTrace = New ProprieteTraceGPS(Me.mTraces(Me.mSelIndex))
            fSTrace.mTileType = Me.mTileType
            fSTrace.mIsFond = Me.IsFond.Checked
            If fSTrace.ShowDialog = DialogResult.OK Then
                mTraces(mSelIndex).GetProprieteFrom(fSTrace.mTrace)
                Me.mTileType = fSTrace.mTileType
                Me.IsFond.Checked = fSTrace.mIsFond
                RedrawMAP()
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsTraceActive() Then

            ' Profile dialog with the same exchange of tile type and background flag.
            Dim fSTrace = New ProfilTraceGPS(Me.mTraces(Me.mSelIndex))
            fSTrace.mTileType = Me.mTileType
            fSTrace.IsFond.Checked = Me.IsFond.Checked
            If fSTrace.ShowDialog = DialogResult.OK Then
                mTraces(mSelIndex).GetProprieteFrom(fSTrace.mTrace)
                Me.mTileType = fSTrace.mTileType
                Me.IsFond.Checked = fSTrace.IsFond.Checked
                RedrawMAP()
            End If
        End If
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If IsTraceActive() Then
            ' After confirmation the trace is removed by ID; mSelIndex is set to -1 first so
            ' Redraw takes its all-traces branch, then the last remaining trace is selected, or -1
            ' stays when none remain, and the list is rebuilt.
            If Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.137", "GR", mTraces(mSelIndex).mID) = DialogResult.OK Then
                mTraces.Remove(mTraces(mSelIndex).ID)
                mSelIndex = -1
                Me.Redraw()
                mSelIndex = mTraces.Count - 1
                ReInitLGR()
            End If
        End If
    End Sub
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        ' Renames the selected trace; a name equal, ignoring case, to any trace's name, the
        ' selected one's included, is refused with a warning.
        If IsTraceActive() AndAlso AddGR.Text <> "" Then
            For I As Integer = 0 To mTraces.Count - 1
                If mTraces(I).mID.ToUpper = AddGR.Text.ToUpper Then
                    Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.136", "GR", AddGR.Text)
                    Exit Sub
                End If
            Next
            If Config.Déclarations.LANGMESSAGES.GetOkCancel("Carte.138", "GR", mTraces(mSelIndex).mID) = DialogResult.OK Then
                mTraces(mSelIndex).mID = AddGR.Text
                ReInitLGR()
            End If
        End If
    End Sub
    Private Sub Button14_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button14.Click
        ' The count before opening tells whether the GPX load added traces; if so the last one is
        ' selected.
        Dim mI As Integer = mTraces.Count
        mCC.OuvreGPX(False)
        If mI < mTraces.Count Then
            mSelIndex = mTraces.Count - 1
            ReInitLGR()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.OuvreOpenRaster()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Before editing, a new trace gets a free temporary file name and the collection as
        ' parent. On OK a clone of the edited trace is added and shown; on cancel the trace's ID
        ' is removed from the collection.
        Dim mTrace As New MyTraceGPS
        mTrace.mFileGPX = Config.Fonctions.GetFreeFile("TEMP", "_trace", ".mgp")
        mTrace.oParent = mTraces
        Dim fTrace = New EditTraceGPS(mTrace)
        fTrace.DefaultOrigineBounds = Me.DefaultOrigineBounds.Clone
        fTrace.mTileType = Me.mTileType
        If fTrace.ShowDialog = DialogResult.OK Then
            Me.mTileType = fTrace.mTileType
            mTrace = fTrace.mTrace.Clone

            mTraces.Add(mTrace, False, True)
            ReInitLGR()
            Me.RedrawMAP()
        Else
            mTraces.Remove(mTrace.ID)
        End If
    End Sub

    ''' <summary>
    ''' Toggling the background renders again, since the cached bitmap includes the raster.
    ''' </summary>
    Private Sub IsFond_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsFond.CheckedChanged
        Me.RedrawMAP()
    End Sub
    ''' <summary>
    ''' Disposes the preview carte, redraws the main map, puts the map control back in normal mode
    ''' and closes.
    ''' </summary>
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        If mCarte IsNot Nothing Then
            mCarte.Dispose()
        End If
        Me.Redraw()
        Me.mCC.Mode = Fonctions.ModificationMode.Normal
        Me.mCC.Picture.Invalidate()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Refreshes the main map: with a trace selected, only that trace is redrawn with a 3-step
    ''' progress bar; otherwise all GPS traces are, with 2 steps. And evaluates both sides, so
    ''' IsTraceActive still runs when mSelIndex is -1 and may set it to 0, but the -1 test has
    ''' already decided the branch.
    ''' </summary>
    Friend Sub Redraw()
        If mSelIndex > -1 And IsTraceActive() Then
            Dim mTrace = mTraces(mSelIndex)
            mCC.Carte.onInitialiseProgressBar(3)
            mCC.Carte.onDemarreProgress()
            mTrace.Redraw(False)
            mCC.Carte.RedrawBMPFinal()
            mCC.Carte.onFinProgress()
            mCC.Picture.Invalidate()
        Else
            mCC.Carte.onInitialiseProgressBar(2)
            mCC.Carte.onDemarreProgress()
            mCC.Carte.RedrawTracesGPS(False)
            mCC.Carte.RedrawBMPFinal()
            mCC.Carte.onFinProgress()
            mCC.Picture.Invalidate()
        End If
    End Sub


    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Saves every trace through the map control.
        mCC.SaveTraces()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        ' Saves only the selected trace.
        If IsTraceActive() Then
            mCC.SaveTrace(Me.mTraces(mSelIndex))
        End If
    End Sub

#End Region


End Class
End Namespace
