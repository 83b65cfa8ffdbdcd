' Shows a GPS trace as a profile chart (panel P) beside a map of the trace over an optional tile
' background (panel P2), working on a clone of the trace. The map is painted on a worker thread
' into the cached bitmap mBMPCarte under mLockBMP, and P2's paint handler draws that bitmap
' shifted by any drag in progress. CadreBounds is the pixel frame onto which the map's
' OrigineBounds is projected; GetPTPBoxFromReelCoordonnees, GetReelCoordonneesFromPTPBox and
' GetTransformMatrix convert between the two, and panning and zooming only move or scale
' CadreBounds before a redraw. Moving the pointer over the chart picks a trace index, which drives
' the figure labels and the marker on the map. Lock is set from construction to the end of Load,
' so control events raised while the window is filled are ignored.
Imports System.Threading
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Couches.Traces


Namespace Formes.Dessin.Traces
Public Class ProfilTraceGPS

    Public mTrace As MyTraceGPS
    ''' <summary>
    ''' True from the constructor until Load has finished; handlers that check it return at once.
    ''' </summary>
    Private Lock As Boolean
    ''' <summary>
    ''' Set by RedrawThread while it fills mBMPCarte; Redraw spins on it before starting another
    ''' worker.
    ''' </summary>
    Private LockBMP As Boolean
    ''' <summary>
    ''' Guards mBMPCarte between the redraw worker and P2's paint handler.
    ''' </summary>
    Private ReadOnly mLockBMP As New Object
    Private LockThread As Boolean
    Private th As Thread, thRedraw As Thread
    Private mCarte As Base.Divers.ICarte
    Public mTileType As Couches.Rasters.MyOpenStreetMap.TileTypeEnum

    ''' <summary>
    ''' Bounds of the trace on the map, in the map's projection; filled by SetCarteMercator.
    ''' </summary>
    Public OrigineBounds As Parseur.GeoProjections.MyRectangleF
    ''' <summary>
    ''' Pixel frame of P2 that OrigineBounds maps onto; panning shifts it and zooming scales it.
    ''' </summary>
    Public CadreBounds As Parseur.GeoProjections.MyRectangleF

    Private Enum ModeEnum
        Aucun
        Main = 9
        ZoomPlus
        ZoomMoins
    End Enum

    Private Mode As ModeEnum
    ''' <summary>
    ''' mPointP2 is where a left press began and mPointP2_2 where the pointer is now; while they
    ''' differ in Main mode, every conversion adds their difference as a drag offset.
    ''' </summary>
    Private mPointP2 As Point, mPointP2_2 As Point, mPtThread As Point
    Public mPointDist As Point
    Private mSelPoint As Parseur.GeoProjections.MyTriPoint
    ''' <summary>
    ''' The trace points in the map's projection, one per trace point, used to place the selected
    ''' marker.
    ''' </summary>
    Private mSelPoints As Parseur.GeoProjections.MyTriPointArray
    Private mSelLongLat As Parseur.GeoProjections.MyTriPoint
    Public BSel, B1, B2 As MyBackground
    Public Puce1, Puce2, Puce3 As MyPuce
    Private mSchemaAltitude As Utilities.Schemas.MySchemaCouleur
    ''' <summary>
    ''' Last finished rendering of the map, replaced only inside the mLockBMP block of RedrawThread.
    ''' </summary>
    Private mBMPCarte As Bitmap
    ''' <summary>
    ''' Chart image painted by P_Paint; it comes from the active graph.
    ''' </summary>
    Private mBMPDist As Bitmap
    Private mActiveGraph As MyTraceGraph
    Public mRefresh As RefreshInfoDelegate
    Public Delegate Sub RefreshInfoDelegate()
    Public Delegate Sub RefreshPointsMAPDelegate(ByVal x As Integer, ByVal y As Integer)


    ''' <summary>
    ''' The window works on a copy of Trace; the caller takes it back through GetProprieteFrom.
    ''' </summary>
    Public Sub New(ByVal Trace As MyTraceGPS)
        InitializeComponent()
        mTrace = CType(Trace.Clone, MyTraceGPS)
        ' Changes to the copied trace repaint the chart panel; the link is cut on Disposed and
        ' before the copy is replaced.
        mTrace.InvalidateSub = AddressOf P.Invalidate
        mSelPoints = New Parseur.GeoProjections.MyTriPointArray
        mRefresh = AddressOf RefreshInfos
        ' Held until Load ends so that filling ChangeGraph and IsFond does not trigger redraws.
        Lock = True
    End Sub

    Private Sub ProfilTraceGPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler P.Paint, AddressOf P_Paint
        RemoveHandler P.MouseMove, AddressOf P_MouseMove
        ' Waits for a running map redraw to end, since RedrawThread still uses mCarte, which is
        ' disposed next.
        If Not thRedraw Is Nothing Then
            thRedraw.Join()
        End If
        If Not mCarte Is Nothing Then
            mCarte.Dispose()
        End If
        ' Stops the trace from invalidating a panel that no longer exists.
        mTrace.InvalidateSub = Nothing
    End Sub

    Private Sub ProfilTraceGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The distance/smoothed-altitude graph starts active, while the combo shows graph 0's
        ' label; the change event is ignored because Lock is still set.
        mActiveGraph = mTrace.mGraphs.ItemNormal("DISTANCE", "ALTITUDE_LISSEE")
        For i As Integer = 0 To mTrace.mGraphs.Count - 1
            ChangeGraph.Items.Add(mTrace.mGraphs(i).Libelle)
        Next
        ChangeGraph.Text = mTrace.mGraphs(0).Libelle
        SetCarteMercator()
        Redraw()
        AddHandler P.Paint, AddressOf P_Paint
        AddHandler P.MouseMove, AddressOf P_MouseMove
        ' The thread is only created here; SetInfos runs on the window's thread through StartTh
        ' when the pointer moves.
        th = New Thread(AddressOf SetInfos)
        RefreshGraphs(False)
        Mode = ModeEnum.Main
        P2.Cursor = Cursors.Hand
        ' Events are live from here on.
        Lock = False
    End Sub

    ''' <summary>
    ''' Rebuilds the map for the trace's bounds and fits those bounds into P2 with their aspect
    ''' ratio kept. Example: bounds 2000 by 1000 (rapp1 = 2) in a 400 by 400 panel (rapp2 = 1) give
    ''' rapp = 2, so the frame is 400 wide and 400 / 2 = 200 high, starting 5% (20 px) in from the
    ''' left.
    ''' </summary>
    Private Sub SetCarteMercator()
        If Not mCarte Is Nothing Then
            mCarte.Dispose()
            mCarte = Nothing
        End If
        OrigineBounds = mTrace.GetBoundsReelsCarte()
        Dim rapp1 As Double = OrigineBounds.Width / OrigineBounds.Height
        Dim rapp2 As Double = P2.Width / P2.Height
        Dim rapp As Double = rapp1 / rapp2
        If rapp > 1 Then
            CadreBounds = New MyRectangleF(P2.Width * 0.05, -P2.Height * (1 - 1 / rapp) / 2, P2.Width, P2.Height / rapp)
        Else
            CadreBounds = New MyRectangleF(P2.Width * (1 - rapp) / 2, -P2.Height * 0.05, P2.Width * rapp, P2.Height)
        End If
        mCarte = mTrace.oParent.oC.GetCarteMercator(OrigineBounds, mTrace.oParent.oC.Projection, mTileType)
        ' The projected points are computed only once, in the first map's projection, and kept
        ' across later rebuilds.
        If mSelPoints.Count = 0 Then
            mSelPoints = mTrace.mOp.Clone().GetTransfromProjection(mTrace.mProjectionSource, mCarte.Projection)
        End If

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        OuvreOpenRaster()
    End Sub

    Private Sub OuvreOpenRaster()
        Dim FOSM As New Dessin.Rasters.MyOpenStreetMapInit
        FOSM.TileType.Text = mTileType.ToString
        If FOSM.ShowDialog = DialogResult.OK Then
            ' The dialog returns the tile type as text; the parse ignores case. Checking IsFond
            ' turns the background on before the map is rebuilt.
            mTileType = CType([Enum].Parse(GetType(Couches.Rasters.MyOpenStreetMap.TileTypeEnum), FOSM.TileType.Text, True), MyOpenStreetMap.TileTypeEnum)
            IsFond.Checked = True
            SetCarteMercator()
            Redraw()
            P2.Invalidate()
        End If
    End Sub

    Private Sub SetInfoParcours()
        Dim Uni As String = mTrace.GetUnite
        ' The space in the format is a literal placed before the last three integer digits:
        ' 12345.6 gives "12 345.60" followed by the unit, with the current culture's decimal mark.
        DistTot.Text = mTrace.InfosParcours.DistTot.ToString("# ##0.00" & Uni)
        AltMin.Text = mTrace.InfosParcours.AltitudeMin.ToString("# ##0 m")
        AltMax.Text = mTrace.InfosParcours.AltitudeMax.ToString("# ##0 m")
        DenivpTot.Text = mTrace.InfosParcours.DenivelePositif.ToString("# ##0 m")
        DenivmTot.Text = mTrace.InfosParcours.DeniveleNegatif.ToString("# ##0 m")
    End Sub
    Private Sub SetInfoPositionDistance()
        Dim Uni As String = mTrace.GetUnite
        Distance1.Text = mTrace.InfosPositionDistance.DistTot.ToString("# ##0.00" & Uni)
        Altitude.Text = mTrace.InfosPositionDistance.AltitudeMax.ToString("# ##0 m")
        Denivp.Text = mTrace.InfosPositionDistance.DenivelePositif.ToString("# ##0 m")
        Denivm.Text = mTrace.InfosPositionDistance.DeniveleNegatif.ToString("# ##0 m")
        pctPente.Text = mTrace.InfosPositionDistance.Pente.ToString("0.0") & " %"
        If Not mSelLongLat Is Nothing Then
            Longitude.Text = mSelLongLat.X.ToString("0.000000")
            Latitude.Text = mSelLongLat.Y.ToString("0.000000")
        End If

    End Sub
    Private Sub SetInfoPositionVitesse()
        ' Times are durations in OLE Automation days, shown in hours: 0.5 shows 12:00:00 and 1.25
        ' shows 30:00:00.
        TempsPos.Text = Fonctions.FormatDuree(mTrace.InfosPositionVitesse.Temps)

        TempsTot.Text = Fonctions.FormatDuree(mTrace.InfosParcours.TempsTot)

        ' Speeds use the trace's speed unit, while the distance labels use GetUnite.
        Dim Uni As String = mTrace.GetUniteVitesse
        VInst.Text = mTrace.InfosPositionVitesse.Vitesse.ToString("0.00 " & Uni)
        VMax.Text = mTrace.InfosParcours.VitesseMax.ToString("0.00 " & Uni)
        VMin.Text = mTrace.InfosParcours.VitesseMin.ToString("0.00 " & Uni)
        VMoy.Text = mTrace.InfosParcours.Vitesse.ToString("0.00 " & Uni)

    End Sub

    ''' <summary>
    ''' Refreshes every label from the trace's figures; it must run on the window's thread, so
    ''' SetInfos reaches it through Invoke.
    ''' </summary>
    Public Sub RefreshInfos()
        SetInfoParcours()
        SetInfoPositionDistance()
        SetInfoPositionVitesse()
    End Sub


    ''' <summary>
    ''' Projects a map point linearly into P2 pixels, with Y reversed. Example: bounds 2000 wide in
    ''' a frame 400 wide give 0.2 px per unit, so a point 500 units right of the bounds' left edge
    ''' lands 100 px right of CadreBounds.Left. While a Main-mode drag is under way, the drag offset
    ''' is added so that markers follow the shifted bitmap.
    ''' </summary>
    Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As Parseur.GeoProjections.MyTriPoint) As PointF
        Dim X As Double, Y As Double
        If Mode = ModeEnum.Main AndAlso Not mPointP2.Equals(mPointP2_2) Then
            Dim T As New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            X = CadreBounds.Left + T.X + (Pt.X - mCarte.OrigineBounds.Left) * CadreBounds.Width / mCarte.OrigineBounds.Width
            Y = CadreBounds.Top + T.Y - (Pt.Y - mCarte.OrigineBounds.Bottom) * CadreBounds.Height / mCarte.OrigineBounds.Height
            Return New PointF(X, Y)
        End If
        X = CadreBounds.Left + (Pt.X - mCarte.OrigineBounds.Left) * CadreBounds.Width / mCarte.OrigineBounds.Width
        Y = CadreBounds.Top - (Pt.Y - mCarte.OrigineBounds.Bottom) * CadreBounds.Height / mCarte.OrigineBounds.Height
        Return New PointF(X, Y)
    End Function


    ''' <summary>
    ''' Inverse of GetPTPBoxFromReelCoordonnees: the map point under pixel (x, y) of P2, the drag
    ''' offset included in Main mode.
    ''' </summary>
    Public Function GetReelCoordonneesFromPTPBox(ByVal x As Integer, ByVal y As Integer) As Parseur.GeoProjections.MyTriPoint
        Dim T As New Point(0, 0)
        If Mode = ModeEnum.Main AndAlso Not mPointP2.Equals(mPointP2_2) Then T = New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
        ' Example with no drag: x = CadreBounds.Left + 100 with bounds 2000 wide and frame 400
        ' wide gives Left + 100 × 5 = Left + 500, the reverse of the projection above.
        Dim X1 As Double = mCarte.OrigineBounds.Left + (x - T.X - CadreBounds.Left) * mCarte.OrigineBounds.Width / CadreBounds.Width
        Dim Y1 As Double = mCarte.OrigineBounds.Bottom - (y - T.Y - CadreBounds.Top) * mCarte.OrigineBounds.Height / CadreBounds.Height
        Return New Parseur.GeoProjections.MyTriPoint(X1, Y1)
    End Function

    ''' <summary>
    ''' Builds the same projection as a matrix, with the steps appended in order: move the bounds'
    ''' corner to the origin, reverse Y, scale map units to pixels, then move to the frame's
    ''' bottom-left corner, plus the drag offset while dragging.
    ''' </summary>
    Public Function GetTransformMatrix() As Drawing2D.Matrix
        Dim M As New Drawing2D.Matrix
        If Mode = ModeEnum.Main AndAlso Not mPointP2.Equals(mPointP2_2) Then
            Dim T As New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            M.Translate(-mCarte.OrigineBounds.X, -mCarte.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
            M.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)
            M.Scale(CadreBounds.Width / mCarte.OrigineBounds.Width, CadreBounds.Height / mCarte.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
            M.Translate(CadreBounds.X + T.X, CadreBounds.Bottom + T.Y, Drawing2D.MatrixOrder.Append)
            Return M
        End If
        M.Translate(-mCarte.OrigineBounds.X, -mCarte.OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
        M.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)
        M.Scale(CadreBounds.Width / mCarte.OrigineBounds.Width, CadreBounds.Height / mCarte.OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
        M.Translate(CadreBounds.X, CadreBounds.Bottom, Drawing2D.MatrixOrder.Append)
        Return M
    End Function


    ''' <summary>
    ''' Map units per pixel (2000 / 400 = 5 in the example above), used to size strokes given in
    ''' pixels.
    ''' </summary>
    Public Function GetTransformRapportTrait() As Single
        Return mCarte.OrigineBounds.Width / CadreBounds.Width
    End Function

    ''' <summary>
    ''' A hit is a pointer inside an 8 by 8 px box centred on a projected point, that is within 4
    ''' px; the float centre is converted to integers. With no hit, the function ends returning the
    ''' default, False.
    ''' </summary>
    Private Function IsOnSelPoint(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim Pt As Parseur.GeoProjections.MyTriPoint = mSelPoints(i)
            Dim Pt2 As PointF = GetPTPBoxFromReelCoordonnees(Pt)
            Dim T As New Rectangle(Pt2.X - 4, Pt2.Y - 4, 8, 8)
            If T.Contains(x, y) Then
                Return True
            End If
        Next
    End Function

    ''' <summary>
    ''' Returns the first point whose 4 px box holds (x, y), or Nothing when none does.
    ''' </summary>
    Private Function GetSelPoint(ByVal x As Integer, ByVal y As Integer) As Parseur.GeoProjections.MyTriPoint
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim Pt2 As PointF = GetPTPBoxFromReelCoordonnees(mSelPoints(i))
            Dim T As New Rectangle(Pt2.X - 4, Pt2.Y - 4, 8, 8)
            If T.Contains(x, y) Then
                Return mSelPoints(i)
            End If
        Next
    End Function
    Private Function GetSelPointIndex(ByVal x As Integer, ByVal y As Integer) As Integer
        For i As Integer = 0 To mSelPoints.Count - 1
            Dim Pt2 As PointF = GetPTPBoxFromReelCoordonnees(mSelPoints(i))
            Dim T As New Rectangle(Pt2.X - 4, Pt2.Y - 4, 8, 8)
            If T.Contains(x, y) Then
                Return i
            End If
        Next
    End Function

    Private Sub P2_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P2.Paint
        ' During a Main-mode drag with the background on, the raster is painted straight to the
        ' screen through the converters, which include the drag offset, so the newly exposed area
        ' is filled before the cached bitmap goes on top.
        If Mode = ModeEnum.Main And IsFond.Checked Then

            If Not mPointP2.Equals(mPointP2_2) Then
                If mCarte.OpenRaster.IsActive Then
                    mCarte.OpenRaster.GetFirstActiveRaster().Draw(e.Graphics, P2.Width, P2.Height, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)
                End If
            End If
        End If

        ' Waits until RedrawThread releases the bitmap lock before reading mBMPCarte.
        SyncLock mLockBMP
        If Not mBMPCarte Is Nothing Then
            ' The drag offset is zero when no drag is under way, since both points are equal or
            ' reset.
            Dim T As New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            e.Graphics.DrawImage(mBMPCarte, T)
            DrawPoints(e.Graphics)
        End If
        End SyncLock
    End Sub


    ''' <summary>
    ''' Marks only the selected trace point, as an 8 px disc with a light interior and an orange
    ''' border.
    ''' </summary>
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim Puce As New Utilities.Dessin.MyPuce

        Puce.Back.Interieur.Col1 = Color.Red
        Puce.Back.Interieur.IsDegrade = True
        Puce.Back.Interieur.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Radial
        Puce.Back.Interieur.IsBack = True
        Puce.Back.Bord.Color1 = Color.Orange
        Puce.Back.Bord.IsBord = True
        If Not mSelPoint Is Nothing Then
            Dim Pt2 As PointF = GetPTPBoxFromReelCoordonnees(mSelPoint)
            Dim T As New Rectangle(Pt2.X - 4, Pt2.Y - 4, 8, 8)
            Puce.Back.Interieur.Col1 = Color.LightGoldenrodYellow
            Puce.Back.Interieur.DrawDisque(g, T)
            Puce.Back.Bord.DrawDisque(g, T)
        End If


    End Sub


    ''' <summary>
    ''' Waits for the flag of a worker that is filling the bitmap, releases a finished worker, and
    ''' then starts a new one. A worker still running but not yet holding the lock is not waited
    ''' for; the two take turns on mLockBMP.
    ''' </summary>
    Private Sub Redraw()
        While LockBMP
            Thread.Sleep(5)
        End While
        If Not thRedraw Is Nothing Then
            If thRedraw.ThreadState = ThreadState.Stopped Then
                thRedraw.Join()
                thRedraw = Nothing
            End If
        End If
        thRedraw = New Thread(AddressOf RedrawThread)
        thRedraw.Start()
    End Sub

    ''' <summary>
    ''' Renders the background, the trace and its marks into a temporary bitmap off the window's
    ''' thread, then copies it into a new mBMPCarte and asks P2 to repaint.
    ''' </summary>
    Private Sub RedrawThread()
        Dim Puce As New Utilities.Dessin.MyPuce

        Puce.Back.Interieur.Col1 = Color.Red
        Puce.Back.Interieur.IsDegrade = True
        Puce.Back.Interieur.BackDegrade = Selrazo.Config.IInterieur.TypeDegrade.Radial
        Puce.Back.Interieur.IsBack = True
        Puce.Back.Bord.Color1 = Color.Orange
        Puce.Back.Bord.IsBord = True
        Dim bmp As New Bitmap(P2.Width, P2.Height)
        Dim g As Graphics = Graphics.FromImage(bmp)
        Dim GS As Drawing2D.GraphicsState = g.Save
        SyncLock mLockBMP
        LockBMP = True
        ' The lock is given back whatever happens in the drawing: left set, it held the window's thread forever.
        Try
        ' Clearing the drag points removes the drag offset from every conversion, because
        ' CadreBounds already holds the committed pan.
        mPointP2 = Nothing
        mPointP2_2 = Nothing


        If IsFond.Checked Then
            If mCarte.OpenRaster.IsActive Then
                mCarte.OpenRaster.GetFirstActiveRaster().Draw(g, P2.Width, P2.Height, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)

            End If
        End If
        g.Restore(GS)

        ' Reprojects the trace on each redraw, so edits made through the properties dialog appear.
        Dim TPA As MyTriPointArray = mTrace.mOp.Clone().GetTransfromProjection(mTrace.mProjectionSource, mCarte.Projection)
        Dim Pts(TPA.Count - 1) As PointF
        For i As Integer = 0 To TPA.Count - 1
            Dim Pt As Parseur.GeoProjections.MyTriPoint = TPA(i)
            Pts(i) = GetPTPBoxFromReelCoordonnees(Pt)
        Next

        mTrace.DrawEdition(g, Pts)
        mTrace.mListeMarks.Draw(g, mCarte.Projection, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)
        g.Dispose()
        If Not mBMPCarte Is Nothing Then mBMPCarte.Dispose()
        mBMPCarte = New Bitmap(P2.Width, P2.Height)
        Dim g2 As Graphics = Graphics.FromImage(mBMPCarte)
        g2.DrawImage(bmp, 0, 0)
        g2.Dispose()
        P2.Invalidate()
        Finally
        LockBMP = False
        End Try
        End SyncLock
        bmp.Dispose()
    End Sub

    ''' <summary>
    ''' Pans by moving the frame. Example: a drag from (100, 100) to (130, 90) gives T = (30, -10),
    ''' and the whole map moves 30 px right and 10 px up. Without a redraw the caller must clear the
    ''' drag points and redraw itself.
    ''' </summary>
    Private Sub TranslatePoints(ByVal T As Point, ByVal IsRedraw As Boolean)
        CadreBounds = New MyRectangleF(CadreBounds.X + T.X, CadreBounds.Y + T.Y, CadreBounds.Width, CadreBounds.Height)
        If IsRedraw Then
            mPointP2 = Nothing
            mPointP2_2 = Nothing
            Redraw()
        End If
    End Sub

    ''' <summary>
    ''' Zooms by 1.1 about mPointP2 and brings that point to the panel's centre. Example in a 400 by
    ''' 400 panel: the frame is moved so that the clicked pixel (50, 80) sits at (0, 0), scaling
    ''' keeps (0, 0) fixed, and the last move puts it at (200, 200).
    ''' </summary>
    Private Sub ZoomPlus()
        Dim Zoom As Single = 1.1
        Dim T As New Point(-mPointP2.X, -mPointP2.Y)
        TranslatePoints(T, False)
        CadreBounds = New MyRectangleF(CadreBounds.X * Zoom, CadreBounds.Y * Zoom, CadreBounds.Width * Zoom, CadreBounds.Height * Zoom)
        T = New Point(P2.Width / 2, P2.Height / 2)
        TranslatePoints(T, False)
        mPointP2 = Nothing
        mPointP2_2 = Nothing

        Redraw()
    End Sub

    ''' <summary>
    ''' Same steps as ZoomPlus with a division by 1.1, so one step in and one step out return the
    ''' frame to its scale.
    ''' </summary>
    Private Sub ZoomMoins()
        Dim Zoom As Single = 1.1
        Dim T As New Point(-mPointP2.X, -mPointP2.Y)
        TranslatePoints(T, False)
        CadreBounds = New MyRectangleF(CadreBounds.X / Zoom, CadreBounds.Y / Zoom, CadreBounds.Width / Zoom, CadreBounds.Height / Zoom)
        T = New Point(P2.Width / 2, P2.Height / 2)
        TranslatePoints(T, False)
        mPointP2 = Nothing
        mPointP2_2 = Nothing

        Redraw()
    End Sub

    Private Sub IsFond_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsFond.CheckedChanged
        ' Lock ignores the change made while the window is being filled.
        If Lock Then Return
        Redraw()
    End Sub

    ''' <summary>
    ''' Runs on the window's thread: it computes the figures for mSelIndex, takes the map marker
    ''' from mSelPoints and the longitude/latitude from the unprojected points at the same index,
    ''' then refreshes the labels and both panels.
    ''' </summary>
    Private Sub StartTh(ByVal x As Integer, ByVal y As Integer)
        mTrace.SetInfoPositionDistance(mTrace.mSelIndex, False)
        mTrace.SetInfoPositionVitesse(mTrace.mSelIndex, False)
        mSelPoint = mSelPoints(mTrace.mSelIndex)
        mSelLongLat = mTrace.mOp(mTrace.mSelIndex)
        RefreshInfos()
        P.Invalidate()
        P2.Invalidate()
    End Sub
    Private Sub SetInfos()
        LockThread = True
        mTrace.SetInfoPositionDistance(mTrace.mSelIndex, True)
        mTrace.SetInfoPositionVitesse(mTrace.mSelIndex, False)
        LockThread = False
        ' Invoke runs RefreshInfos on the window's thread, where labels may be changed.
        Invoke(mRefresh)
        P.Invalidate()

        P2.Invalidate()
    End Sub
    ''' <summary>
    ''' The pointer's place along the chart picks the trace point whose figures are shown and
    ''' which is marked on the chart and on the map.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Nothing happens while the window is loading, without a chart, or before the projected
        ' points exist.
        If Lock OrElse mActiveGraph Is Nothing OrElse mActiveGraph.mGr Is Nothing OrElse mSelPoints.Count = 0 Then Exit Sub
        Dim i As Integer = mTrace.GetIndexFromGraphPosition(mActiveGraph, e.X, e.Y)
        ' Both lists are checked, since the marker and the coordinates are read from separate
        ' lists at the same index.
        If i < 0 OrElse i >= mSelPoints.Count OrElse i >= mTrace.mOp.Count Then Exit Sub
        mPointDist = e.Location
        mTrace.mSelIndex = i
        StartTh(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Leaving the chart clears the position shown on it and on the map.
    ''' </summary>
    Private Sub P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles P.MouseLeave
        ' Point.Empty puts X at 0, which hides P_Paint's cursor whenever the left margin is
        ' positive.
        mPointDist = Point.Empty
        mSelPoint = Nothing
        P.Invalidate()
        P2.Invalidate()
    End Sub

    ''' <summary>
    ''' A left drag pans the map in Main mode; a click zooms about the point clicked in the zoom
    ''' modes; the wheel zooms about the pointer.
    ''' </summary>
    Private Sub P2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseDown
        ' A press gives the map the focus, where the wheel's turns are sent.
        P2.Focus()
        ' Only the left button starts a drag; equal points mean no offset until the pointer moves.
        If e.Button <> MouseButtons.Left Then Exit Sub
        mPointP2 = e.Location
        mPointP2_2 = e.Location
    End Sub
    Private Sub P2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseMove
        ' Only Main mode follows a drag; the zoom modes act on the button's release.
        If Mode = ModeEnum.Main AndAlso e.Button = MouseButtons.Left Then
            mPointP2_2 = e.Location
            P2.Invalidate()
        End If
    End Sub
    Private Sub P2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseUp
        If e.Button <> MouseButtons.Left Then Exit Sub
        Select Case Mode
            Case ModeEnum.Main
                ' A click without movement leaves the map alone; a real drag is committed to the
                ' frame and redrawn.
                If Not mPointP2.Equals(mPointP2_2) Then TranslatePoints(New Point(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y), True)
            Case ModeEnum.ZoomPlus
                ' The zoom centre is the press point stored by P2_MouseDown.
                ZoomPlus()
            Case ModeEnum.ZoomMoins
                ZoomMoins()
        End Select
    End Sub
    Private Sub P2_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles P2.MouseWheel
        ' Setting both points to the pointer makes it the zoom centre without a drag offset; a
        ' zero delta changes nothing but these points.
        mPointP2 = e.Location
        mPointP2_2 = e.Location
        If e.Delta > 0 Then
            ZoomPlus()
        ElseIf e.Delta < 0 Then
            ZoomMoins()
        End If
    End Sub

    ''' <summary>
    ''' Draws the cached chart, then shades the part from the left margin to the pointer and draws a
    ''' vertical line at the pointer. MargeHautBas gives the top (X) and bottom (Y) margins: with P
    ''' 300 high, top 20 and bottom 40, the shaded band and the line run from y = 20 to y = 260.
    ''' </summary>
    Public Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If Not mBMPDist Is Nothing Then
            e.Graphics.DrawImage(mBMPDist, 0, 0)
            If mPointDist.X > mActiveGraph.mGr.MargeGaucheDroite.X Then
                Dim rd As New Rectangle(mActiveGraph.mGr.MargeGaucheDroite.X, mActiveGraph.mGr.MargeHautBas.X, mPointDist.X - mActiveGraph.mGr.MargeGaucheDroite.X, P.Height - mActiveGraph.mGr.MargeHautBas.Y - mActiveGraph.mGr.MargeHautBas.X)
                Dim c As Color = Base.MyColor.OpacityColor(Color.Gray, 20)
                Dim br As New SolidBrush(c)
                e.Graphics.FillRectangle(br, rd)
                br.Dispose()
                Dim p1 As New Pen(Color.Gray, 1)
                e.Graphics.DrawLine(p1, New Point(mPointDist.X, mActiveGraph.mGr.MargeHautBas.X), New Point(mPointDist.X, P.Height - mActiveGraph.mGr.MargeHautBas.Y))
                p1.Dispose()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Without Forced, the graph's cached bitmap is reused when it exists; Forced always renders
    ''' the graph again at P's current size.
    ''' </summary>
    Private Sub RefreshGraphs(ByVal Forced As Boolean)
        If Not mActiveGraph Is Nothing Then
            If Not Forced Then
                If Not mActiveGraph.mBMPGraph Is Nothing Then
                    mBMPDist = mActiveGraph.mBMPGraph
                Else
                    mBMPDist = mActiveGraph.GetGraph(P.Width, P.Height, True)
                End If
            Else
                mBMPDist = mActiveGraph.GetGraph(P.Width, P.Height, True)
            End If
        End If
        P.Invalidate()
    End Sub

    Private Sub ChangeGraph_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeGraph.SelectedIndexChanged
        If Lock Then Return
        mActiveGraph = mTrace.mGraphs(ChangeGraph.SelectedIndex)
        If Not mActiveGraph Is Nothing Then
            RefreshGraphs(True)
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' Indices 0 and 1 are protected, and -1, when nothing is selected, also stops here.
        If ChangeGraph.SelectedIndex < 2 Then
            MsgBox("Vous ne pouvez pas supprimer les graphiques de Distance / Altitude et Temps / Vitesse", MsgBoxStyle.Information, "Graphiques")
            Return
        End If
        ' The graph and its combo entry are removed at the same index so that combo positions stay
        ' aligned with mTrace.mGraphs, which the other handlers rely on.
        mTrace.mGraphs(ChangeGraph.SelectedIndex).Dispose()
        mTrace.mGraphs.RemoveAt(ChangeGraph.SelectedIndex)
        ChangeGraph.Items.RemoveAt(ChangeGraph.SelectedIndex)
        ChangeGraph.SelectedIndex = 0
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mActiveGraph Is Nothing Then Return
        Dim fs As New GraphTraceGPS(mTrace, mActiveGraph, False)
        If fs.ShowDialog() = DialogResult.OK Then
            ' A clone of the edited graph replaces the one at the selected index, so the dialog
            ' keeps no link to the stored graph.
            mTrace.mGraphs(ChangeGraph.SelectedIndex) = fs.mGraph.Clone()
            mActiveGraph = mTrace.mGraphs(ChangeGraph.SelectedIndex)
            RefreshGraphs(True)

        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim mg As New MyTraceGraph
        mg.oP = mTrace
        mg.Id = mTrace.mGraphs.GetFreeID
        If mTrace.mGraphs.Count > 0 Then
            ' A new graph starts from the last graph's settings and takes an id not used by the
            ' others.
            mg.GetProprietesFrom(mTrace.mGraphs(mTrace.mGraphs.Count - 1))
        End If
        mg.SetParent(mTrace, False)
        Dim fs As New GraphTraceGPS(mTrace, mg, True)

        If fs.ShowDialog() = DialogResult.OK Then
            ' The graph is appended to the collection and the combo together, keeping their
            ' indices aligned.
            mTrace.mGraphs.Add(fs.mGraph)
            ChangeGraph.Items.Add(mTrace.mGraphs(mTrace.mGraphs.Count - 1).Libelle)
            ChangeGraph.Text = mTrace.mGraphs(mTrace.mGraphs.Count - 1).Libelle
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim PT As New ProprieteTraceGPS(mTrace)
        PT.mTileType = mTileType
        PT.mIsFond = IsFond.Checked
        If PT.ShowDialog = DialogResult.OK Then
            ' Detaches the old copy before it is replaced by a clone of the dialog's trace.
            mTrace.InvalidateSub = Nothing
            mTrace = PT.mTrace.Clone
            Dim TileChanged As Boolean = PT.mTileType <> mTileType
            mTileType = PT.mTileType
            IsFond.Checked = PT.mIsFond
            RefreshInfos()
            ' The map is rebuilt only when the tile type changed; the redraw reprojects the trace
            ' in every case.
            If TileChanged Then SetCarteMercator()
            Redraw()
            RefreshGraphs(False)
        End If
    End Sub

    ''' <summary>
    ''' The mode follows the pressed button's Tag; choosing Main also drops any half-done drag.
    ''' </summary>
    Private Sub HoverGradientButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverGradientButton4.Click, HoverGradientButton6.Click, HoverGradientButton5.Click, HoverGradientButton3.Click
        Dim b As Selrazo.Windows.Forms.HoverGradientButton = CType(sender, Selrazo.Windows.Forms.HoverGradientButton)
        Dim nom As String = b.Tag.ToString
        Select Case nom
            Case "C_NORMAL"
                Mode = ModeEnum.Aucun
                P2.Cursor = Cursors.Default
                P2.Invalidate()
            Case "C_MAIN"
                Mode = ModeEnum.Main
                mPointP2 = Nothing
                mPointP2_2 = Nothing

                P2.Cursor = Cursors.Hand
                P2.Invalidate()

            Case "C_ZOOMPLUS"
                Mode = ModeEnum.ZoomPlus
                P2.Cursor = Cursors.Hand
                P2.Invalidate()
            Case "C_ZOOMMOINS"
                Mode = ModeEnum.ZoomMoins
                P2.Cursor = Cursors.Hand
                P2.Invalidate()
        End Select
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Setting DialogResult closes the modal window and returns the result to the caller, who
        ' reads mTrace.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
