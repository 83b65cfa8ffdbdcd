' Shows the elevation profile of a route beside a pannable, zoomable drawing of the route itself.
' The route is copied into mOpSource. SetDistancePoints turns it into mOpDistance, which pairs the
' cumulative distance with the altitude for each point; from that, SetGraph renders the chart
' bitmap for P and SetInfoParcours fills in the totals. Redraw paints the route into mBMPCarte for
' P2, mapping OrigineBounds (route coordinates) onto CadreBounds (pixels); panning and zooming
' change only CadreBounds. Moving the pointer over P finds the route point at that distance, shows
' the figures up to it and marks it on P2. Lock mutes events until Load has finished, and LockBMP
' keeps painting from overlapping bitmap rebuilding.
Imports Selrazo.Carte.Formes.Couches
Imports Selrazo.Carte.Couches.Toiles
Imports Selrazo.Carte.Couches
Imports System.Windows.Forms
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Carte.Couches.Rasters
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Carte.Formes.PrimaireFilles
Imports Selrazo.Carte.Base
Namespace Formes.Transformations
Public Class ProfilTrack
    Inherits MyToolBoxStyle

    ''' <summary>
    ''' Chooses what a left click on P2 does; the toolbar handler at the end of the class sets it.
    ''' </summary>
    Private Enum ModeEnum
        Aucun = 0
        Main = 9
        ZoomPlus = 10
        ZoomMoins = 11
    End Enum
    Private Mode As ModeEnum
    Public CC As CartesControl
    Private mGr As Graph.MyGraph
    ''' <summary>
    ''' Pixel where the left button went down on P2, or where the wheel turned; Point.Empty when no
    ''' drag is under way.
    ''' </summary>
    Private mPointP2 As Point
    ''' <summary>
    ''' Latest pointer position during a Main-mode drag; P2_Paint shifts the cached bitmap by the
    ''' difference between this and mPointP2.
    ''' </summary>
    Private mPointP2_2 As Point
    ''' <summary>
    ''' Last pointer position over P, up to which P_Paint shades the chart.
    ''' </summary>
    Private mPoint As Point
    ''' <summary>
    ''' True from the constructor until Load ends. Setting PasX.Text in Load raises TextChanged, and
    ''' this keeps that handler, and P_MouseMove, from acting on a half-built form.
    ''' </summary>
    Private Lock As Boolean
    ''' <summary>
    ''' Set while mBMPCarte is being rebuilt or painted; Redraw and P2_Paint wait in 50 ms steps
    ''' until it clears.
    ''' </summary>
    Private LockBMP As Boolean
    Public mOpSource As MyTriPointArray
    ''' <summary>
    ''' Holds one point per point of mOpSource, at the same index, with X the distance covered so
    ''' far and Y the altitude; SetInfoPosition relies on the indexes matching.
    ''' </summary>
    Private mOpDistance As MyTriPointArray
    ''' <summary>
    ''' Distances are measured in this copy of the map projection. It stays Nothing when the map has
    ''' none, and Button1_Click then only shows a message.
    ''' </summary>
    Private mPDest As IProjection


    ''' <summary>
    ''' Label steps for the chart; SetGraph clamps them to the range 1 to 20.
    ''' </summary>
    Private mPasX As Integer
    Private mPasY As Integer

    ''' <summary>
    ''' Bounds of the route in map coordinates.
    ''' </summary>
    Public OrigineBounds As MyRectangleF
    ''' <summary>
    ''' Pixel rectangle of P2 onto which OrigineBounds is mapped.
    ''' </summary>
    Public CadreBounds As MyRectangleF

    Private mSelPoint As MyTriPoint


    ''' <summary>
    ''' B1 styles the route in Redraw and Puce3 the selected point in DrawPoints.
    ''' </summary>
    Public BSel, B1, B2 As Utilities.Dessin.MyBackground
    Public Puce1, Puce2, Puce3 As Utilities.Dessin.MyPuce

    ''' <summary>
    ''' The profile of the route Op of the map CC: the chart of its altitudes along the distance
    ''' covered (P) beside the route itself (P2). Altitudes looked up here stay in mOpSource, a copy
    ''' of Op, for the caller to take back.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Op As MyTriPointArray)
        InitializeComponent()
        Me.CC = CC
        mOpSource = Op.Clone
        If CC.mCarte.Projection IsNot Nothing Then mPDest = CType(CC.mCarte.Projection.Clone, IProjection)
        mPasX = 10
        mPasY = 10
        BSel = New Utilities.Dessin.MyBackground("BouleVerte")
        B1 = New Utilities.Dessin.MyBackground("BouleRouge")
        B2 = New Utilities.Dessin.MyBackground("BouleBleue")
        Puce1 = New Utilities.Dessin.MyPuce("defaut")
        Puce2 = New Utilities.Dessin.MyPuce("Survol")
        Puce3 = New Utilities.Dessin.MyPuce("Selection")
        Lock = True
        AddHandler Me.Load, AddressOf ProfilTrack_Load
        AddHandler P.MouseMove, AddressOf P_MouseMove
        AddHandler P2.MouseDown, AddressOf P2_MouseDown
        AddHandler P2.MouseMove, AddressOf P2_MouseMove
        AddHandler P2.MouseUp, AddressOf P2_MouseUp
        AddHandler P2.MouseWheel, AddressOf P2_MouseWheel
    End Sub

    Private Sub ProfilTrack_Load(ByVal sender As Object, ByVal e As EventArgs)
        OrigineBounds = mOpSource.Bounds
        ' A wide route fills the width of P2 and keeps its proportions; any other fills the
        ' height. For example, a route 2000 by 1000 in a 400 by 300 P2 gives zr1 = 2 and a frame
        ' of 400 by 200 at (0,0).
        Dim zr1 As Double = OrigineBounds.Width / OrigineBounds.Height
        Dim zr2 As Double = P2.Width / P2.Height
        If zr1 > 1 Then
            CadreBounds = New MyRectangleF(0, 0, P2.Width, P2.Height / zr1)
        Else
            CadreBounds = New MyRectangleF(0, 0, P2.Width * zr1, P2.Height)
        End If
        ' SetDistancePoints needs mPDest from the constructor, and Redraw needs CadreBounds; Lock
        ' is released only after everything is built.
        SetDistancePoints()
        SetProjection()
        PasX.Text = mPasX.ToString
        PasY.Text = mPasY.ToString
        Redraw()
        Lock = False
    End Sub
    Private Sub SetDistancePoints()
        mOpDistance = New MyTriPointArray
        ' The first point starts at distance 0, so mOpSource must not be empty.
        mOpDistance.Add(New MyTriPoint(0, mOpSource(0).Z))
        Dim Distance As Double = 0
        For i As Integer = 1 To mOpSource.Count - 1
            Dim Pt1 As MyTriPoint = mOpSource(i - 1)
            Dim Pt2 As MyTriPoint = mOpSource(i)
            ' Each segment's length from DistanceZ is added to a running total, so segments of 120
            ' and 80 give X values of 0, 120 and 200.
            Distance += Base.MyIntersection.DistanceZ(Pt1, Pt2, Me.CC.mCarte.Projection, mPDest)
            mOpDistance.AddSansBounds(New MyTriPoint(Distance, mOpSource(i).Z))
        Next
        ' Gives mOpDistance the Bounds that SetGraph reads for its axes.
        mOpDistance.CalculBounds()

        ' Both read mOpDistance, so every caller of this method also refreshes the chart and the
        ' totals.
        SetGraph()
        SetInfoParcours()
    End Sub
    Private Sub SetInfoParcours()
        Dim AMin As Double = mOpDistance(0).Y
        Dim AMax As Double = mOpDistance(0).Y
        Dim DP As Double = 0, DM As Double = 0, D As Double
        For i As Integer = 1 To mOpDistance.Count - 1
            Dim Pt1 As MyTriPoint = mOpDistance(i - 1)
            Dim Pt2 As MyTriPoint = mOpDistance(i)
            ' A climb adds to DP and any other step adds to DM, so a flat step adds 0. For
            ' altitudes 100, 150, 130, 130 this gives DP = 50 and DM = 20.
            If Pt2.Y > Pt1.Y Then DP += Pt2.Y - Pt1.Y Else DM += Pt1.Y - Pt2.Y
            If Pt2.Y < AMin Then AMin = Pt2.Y
            If Pt2.Y > AMax Then AMax = Pt2.Y
        Next
        ' The last X is the total distance of the route.
        D = mOpDistance(mOpDistance.Count - 1).X
        Dim U As String = ""
        If Not (mPDest Is Nothing) Then
            U = " " & MyProjectionFactory.ToStringUnite(mPDest.Unite)
        End If
        DistTot.Text = D.ToString("# ##0.00" & U)
        AltMin.Text = AMin.ToString("# ##0 m")
        AltMax.Text = AMax.ToString("# ##0 m")
        DenivpTot.Text = DP.ToString("# ##0 m")
        DenivmTot.Text = DM.ToString("# ##0 m")
    End Sub
    Private Sub SetInfoPosition(ByVal x As Single, ByVal y As Single)
        If mGr Is Nothing Then
            Exit Sub
        End If
        ' Converts the pointer pixel into chart values after removing the margins; C.X is the
        ' distance under the pointer.
        Dim C As New PointF(mGr.CoordInvX(x - mGr.MargeGaucheDroite.X), mGr.CoordInvY(y - mGr.MargeHautBas.X))
        Dim i As Integer = 0
        Try
            ' Finds the first point whose distance is at least C.X, stopping at the last point.
            ' With distances 0, 120 and 200, C.X = 150 gives i = 2. Any exception here is ignored,
            ' and i keeps the value it had reached.
            While C.X > mOpDistance(i).X
                i += 1
                If i > mOpDistance.Count - 1 Then
                    i -= 1
                    Exit While
                End If
            End While
        Catch
        End Try
        mSelPoint = mOpSource(i)
        If Not CC.mCarte.Projection Is Nothing Then
            ' The selected point is shown in longitude and latitude, converted from the map
            ' projection; without a projection, the labels keep their earlier text.
            Dim proj As IProjection = Projections.ProjByID(100)
            proj.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
            Dim mTransform As New MyProjectionTransform
            mTransform.mProjSource = CC.mCarte.Projection
            mTransform.mProjDestination = proj
            Dim NewPt As MyTriPoint = mTransform.Transform(mSelPoint)

            Longitude.Text = NewPt.X.ToString("0.000000")
            Latitude.Text = NewPt.Y.ToString("0.000000")
        End If
        Dim AMin As Double = mOpDistance(0).Y
        Dim AMax As Double = mOpDistance(0).Y
        Dim DP As Double = 0, DM As Double = 0, D As Double
        ' Uses the same sums as SetInfoParcours, but only from the start up to the selected point.
        For j As Integer = 1 To i
            Dim Pt1 As MyTriPoint = mOpDistance(j - 1)
            Dim Pt2 As MyTriPoint = mOpDistance(j)
            If Pt2.Y > Pt1.Y Then DP += Pt2.Y - Pt1.Y Else DM += Pt1.Y - Pt2.Y
            If Pt2.Y < AMin Then AMin = Pt2.Y
            If Pt2.Y > AMax Then AMax = Pt2.Y
        Next
        If i > 0 Then
            Dim Pt1 As MyTriPoint = mOpDistance(i - 1)
            Dim Pt2 As MyTriPoint = mOpDistance(i)
            ' Slope of the segment that ends at the selected point. The "%" format multiplies by
            ' 100, so (130 - 150) / (200 - 120) = -0.25 shows as -25.0 %. At i = 0 the label is
            ' left as it was.
            Dim Pente As Double = (Pt2.Y - Pt1.Y) / (Pt2.X - Pt1.X)
            pctPente.Text = Pente.ToString("0.0 %")
        End If
        D = mOpDistance(i).X
        Dim U As String = ""
        If Not (mPDest Is Nothing) Then
            U = " " & MyProjectionFactory.ToStringUnite(mPDest.Unite)
        End If
        Distance1.Text = D.ToString("# ##0.00" & U)
        Altitude.Text = mOpDistance(i).Y.ToString("# ##0 m")
        Denivp.Text = DP.ToString("# ##0 m")
        Denivm.Text = DM.ToString("# ##0 m")
        ' Repaints P2 so that DrawPoints marks mSelPoint.
        P2.Invalidate()
    End Sub

    Public Function GetPTPBoxFromReelCoordonnees(ByVal Pt As MyTriPoint) As PointF
        ' Linear map from route coordinates to P2 pixels with Y flipped: the route's Bottom lands
        ' on the frame's Top. With OrigineBounds X from 1000 to 3000 and a frame 400 wide at 0, X
        ' = 2000 maps to 200.
        Dim l As Double = CadreBounds.Left + (Pt.X - OrigineBounds.Left) * CadreBounds.Width / OrigineBounds.Width
        Dim t As Double = CadreBounds.Top - (Pt.Y - OrigineBounds.Bottom) * CadreBounds.Height / OrigineBounds.Height
        GetPTPBoxFromReelCoordonnees = New PointF(l, t)
    End Function


    ''' <summary>
    ''' Performs the same mapping as GetPTPBoxFromReelCoordonnees as a GDI+ matrix: shift to the
    ''' origin, flip Y, scale, then place at the frame's bottom-left corner.
    ''' </summary>
    Public Function GetTransformMatrix() As Drawing2D.Matrix
        GetTransformMatrix = New Drawing2D.Matrix
        GetTransformMatrix.Translate(-OrigineBounds.X, -OrigineBounds.Y, Drawing2D.MatrixOrder.Append)
        GetTransformMatrix.Multiply(New Drawing2D.Matrix(1, 0, 0, -1, 0, 0), Drawing2D.MatrixOrder.Append)
        GetTransformMatrix.Scale(CadreBounds.Width / OrigineBounds.Width, CadreBounds.Height / OrigineBounds.Height, Drawing2D.MatrixOrder.Append)
        GetTransformMatrix.Translate(CadreBounds.X, CadreBounds.Bottom, Drawing2D.MatrixOrder.Append)

    End Function

    ''' <summary>
    ''' Route units per pixel, used to keep sizes fixed in pixels under the transform. A route 2000
    ''' wide in a 400-pixel frame gives 5, so a marker 8 × 5 = 40 units across is 8 pixels.
    ''' </summary>
    Public Function GetTransformRapportTrait() As Single
        Return OrigineBounds.Width / CadreBounds.Width
    End Function


    Private Sub P2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P2.Paint
        While LockBMP
            Threading.Thread.Sleep(50)
        End While
        ' Checked before LockBMP is taken, because Redraw waits on that same flag.
        If mBMPCarte Is Nothing Then
            Redraw()
        End If
        LockBMP = True
        If Mode = ModeEnum.Main Then
            ' During a Main-mode drag, the cached bitmap is drawn shifted by the drag so far
            ' instead of being rebuilt; the rebuild happens in P2_MouseUp. Point.Empty means no
            ' shift.
            If mPointP2.X <> 0 And mPointP2.Y <> 0 Then
                e.Graphics.TranslateTransform(mPointP2_2.X - mPointP2.X, mPointP2_2.Y - mPointP2.Y)
            End If
        End If
        ' Clearing first leaves the strip uncovered by a shifted bitmap white.
        e.Graphics.Clear(Color.White)
        e.Graphics.DrawImage(mBMPCarte, 0, 0)
        ' DrawPoints replaces the graphics transform, so the marker is placed by CadreBounds
        ' alone, not by the drag shift.
        DrawPoints(e.Graphics)
        LockBMP = False
    End Sub
    Private mBMPCarte As Bitmap
    Private Sub Redraw()
        While LockBMP
            Threading.Thread.Sleep(50)
        End While

        LockBMP = True

        'Bitmap---------------------------------------------------------------
        If Not mBMPCarte Is Nothing Then mBMPCarte.Dispose()
        mBMPCarte = New Bitmap(P2.Width, P2.Height)
        Dim g As Graphics = Graphics.FromImage(mBMPCarte)
        g.Clear(Color.White)
        Dim State As Drawing2D.GraphicsState = g.Save()

        If Me.CC.mCarte.mOpenRaster.IsActive Then
            ' The raster gets both coordinate conversions so that it lines up with the route drawn
            ' below.
            Me.CC.mCarte.mOpenRaster.GetFirstActiveRaster.Draw(g, P2.Width, P2.Height, AddressOf GetReelCoordonneesFromPTPBox, AddressOf GetPTPBoxFromReelCoordonnees)
        End If

        Dim mTransform As Drawing2D.Matrix = GetTransformMatrix()
        g.Transform = mTransform
        Dim State2 As Drawing2D.GraphicsState = g.Save()

        Dim FT As Single = GetTransformRapportTrait()

        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias

        If Not mOpSource Is Nothing Then
            ' Inside this block, P is the route's path, not the chart control.
            Dim P As Drawing2D.GraphicsPath = mOpSource.GetPath
            B1.Interieur.Opacite = 30
            B1.Interieur.Draw(g, P)
            B1.Bord.Draw(g, P, False)
        End If
        g.Dispose()

        LockBMP = False
        ' Callers invalidate P2 themselves to show the new bitmap.
        P.Invalidate()

    End Sub
    Private Sub DrawPoints(ByVal g As Graphics)
        Dim mTransform As Drawing2D.Matrix = GetTransformMatrix()
        g.Transform = mTransform
        Dim FT As Single = GetTransformRapportTrait()
        With mSelPoint
            If Not mSelPoint Is Nothing Then
                With mSelPoint
                    ' The disc is 8 pixels across once scaled by FT, centred on the point.
                    Dim R As New Rectangle(.X - 4 * FT, .Y - 4 * FT, 8 * FT, 8 * FT)
                    With Puce3
                        .Back.Interieur.DrawDisque(g, R)
                        .Back.Bord.DrawDisque(g, R)
                    End With
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' The inverse of GetPTPBoxFromReelCoordonnees: a pixel of P2 in route coordinates.
    ''' </summary>
    Public Function GetReelCoordonneesFromPTPBox(ByVal x As Single, ByVal y As Single) As MyTriPoint
        Dim l As Double = OrigineBounds.Left + (x - CadreBounds.Left) * OrigineBounds.Width / CadreBounds.Width
        Dim t As Double = OrigineBounds.Bottom - (y - CadreBounds.Top) * OrigineBounds.Height / CadreBounds.Height
        Return New MyTriPoint(l, t)
    End Function

    ''' <summary>
    ''' Draws the profile, altitude along the distance covered, as the chart of P, with labels
    ''' every PasX and PasY steps. SetInfoPosition reads positions back through the same chart.
    ''' </summary>
    Private Sub SetGraph()
        If mOpDistance Is Nothing OrElse mOpDistance.Count = 0 Then Exit Sub
        Dim Dist As New ArrayList
        Dim Alt As New ArrayList
        For i As Integer = 0 To mOpDistance.Count - 1
            Dist.Add(mOpDistance(i).X)
            Alt.Add(mOpDistance(i).Y)
        Next
        Dim MinX As Single = CSng(mOpDistance.Bounds.Left)
        Dim MaxX As Single = CSng(mOpDistance.Bounds.Right)
        Dim MinY As Single = CSng(mOpDistance.Bounds.Top)
        Dim MaxY As Single = CSng(mOpDistance.Bounds.Bottom)
        If MaxX <= MinX Then MaxX = MinX + 1
        If MaxY <= MinY Then MaxY = MinY + 1
        mGr = New Graph.MyGraph
        mGr.BMP_WIDTH = P.Width
        mGr.BMP_HEIGHT = P.Height
        mGr.Cadre(New Graph.MyCadre(mGr))
        mGr.InitMinMax(MinX, MinY, MaxX, MaxY)
        Dim S As New Graph.MySpline()
        S.Groupe = 1
        S.mSeries.Clear()
        S.mSeries.mX = New Utilities.MySerie("DISTANCE", Parseur.MyVariable.TypeDeVariable.[Double], "", "Distance", Dist)
        S.mSeries.mSeries.Add(New Utilities.MySerie("ALTITUDE", Parseur.MyVariable.TypeDeVariable.[Double], "", "Altitude", Alt))
        mGr.AddItem(S)
        Dim LA As New Graph.MyLabelAbscisse
        LA.Groupe = 1
        mGr.SetAutomatiqueLabelAbscisses(LA, Math.Max(1, Math.Min(20, mPasX)), MinY)
        Dim LO As New Graph.MyLabelOrdonnee
        LO.Groupe = 1
        mGr.SetAutomatiqueLabelOrdonnees(LO, Math.Max(1, Math.Min(20, mPasY)), MinX)
        mGr.ReDraw()
        mBMPGraph = mGr.GetBitmap(P.Width, P.Height)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The pointer's place along the chart shows the figures of the route up to that point and
    ''' marks it on the route.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Lock OrElse mOpDistance Is Nothing Then Exit Sub
        mPoint = e.Location
        SetInfoPosition(e.X, e.Y)
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' In Main mode a drag pans the route (P2_Paint shows the shift until the button is let go);
    ''' in the zoom modes a click zooms in or out about the point clicked.
    ''' </summary>
    Private Sub P2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' A press gives the route the focus, where the wheel's turns are sent.
        P2.Focus()
        If e.Button <> MouseButtons.Left Then Exit Sub
        mPointP2 = e.Location
        mPointP2_2 = e.Location
        Select Case Mode
            Case ModeEnum.ZoomPlus : ZoomPlus()
            Case ModeEnum.ZoomMoins : ZoomMoins()
        End Select
        P2.Invalidate()
    End Sub

    Private Sub P2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Main AndAlso e.Button = MouseButtons.Left Then
            mPointP2_2 = e.Location
            P2.Invalidate()
        End If
    End Sub

    Private Sub P2_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Mode = ModeEnum.Main AndAlso e.Button = MouseButtons.Left Then
            ' Applies the whole drag to the frame and rebuilds the bitmap. For example, a press at
            ' (100,100) and release at (130,90) moves CadreBounds by (+30,-10). The points are
            ' then reset so that P2_Paint stops shifting.
            TranslatePoints(New Point(e.X - mPointP2.X, e.Y - mPointP2.Y), True)
            mPointP2 = Point.Empty
            mPointP2_2 = Point.Empty
            P2.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' The wheel zooms about the pointer, in when turned forward.
    ''' </summary>
    Private Sub P2_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Delta = 0 Then Exit Sub
        mPointP2 = e.Location
        If e.Delta > 0 Then ZoomPlus() Else ZoomMoins()
        ' Reset so that P2_Paint in Main mode does not take the wheel position for a drag.
        mPointP2 = Point.Empty
        P2.Invalidate()
    End Sub

    ''' <summary>
    ''' With IsRedraw False, zooms can chain shifts and rebuild only once.
    ''' </summary>
    Private Sub TranslatePoints(ByVal T As Point, ByVal IsRedraw As Boolean)
        Me.CadreBounds = New MyRectangleF(CadreBounds.X + T.X, CadreBounds.Y + T.Y, CadreBounds.Width, CadreBounds.Height)
        If IsRedraw Then
            Redraw()
        End If

    End Sub

    Private Sub ZoomPlus()
        Dim R As Single = 1.1
        ' Moves the clicked pixel to the origin, scales the frame about it by 1.1, then moves the
        ' origin to the centre of P2, so the clicked point ends up centred. In a 400 by 300 P2, a
        ' click at X = 100 with the frame at 0 gives -100, then -110, then +200 = 90.
        Dim T As New Point(-mPointP2.X, -mPointP2.Y)
        TranslatePoints(T, False)
        Me.CadreBounds = New MyRectangleF(CadreBounds.X * R, CadreBounds.Y * R, CadreBounds.Width * R, CadreBounds.Height * R)
        T = New Point(P2.Width / 2, P2.Height / 2)
        TranslatePoints(T, False)
        Redraw()
    End Sub
    Private Sub ZoomMoins()
        Dim R As Single = 1.1
        ' Same steps as ZoomPlus, dividing by 1.1 instead.
        Dim T As New Point(-mPointP2.X, -mPointP2.Y)
        TranslatePoints(T, False)
        Me.CadreBounds = New MyRectangleF(CadreBounds.X / R, CadreBounds.Y / R, CadreBounds.Width / R, CadreBounds.Height / R)
        T = New Point(P2.Width / 2, P2.Height / 2)
        TranslatePoints(T, False)
        Redraw()
    End Sub
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If mBMPGraph Is Nothing Then
            Exit Sub
        End If
        e.Graphics.DrawImage(mBMPGraph, 0, 0)
        ' Shades the chart from its left margin up to the pointer and draws a line there, stopping
        ' above the bottom margin. mGr is set together with mBMPGraph in SetGraph.
        If mPoint.X > mGr.MargeGaucheDroite.X Then
            Dim R As New Rectangle(mGr.MargeGaucheDroite.X, 0, mPoint.X - mGr.MargeGaucheDroite.X, P.Height - mGr.MargeHautBas.Y)
            Dim C As Color = MyColor.OpacityColor(Color.Gray, 20)
            Dim B As New SolidBrush(C)
            e.Graphics.FillRectangle(B, R)
            B.Dispose()
            Dim Crayon As New Pen(Color.Gray, 1)
            e.Graphics.DrawLine(Crayon, New Point(mPoint.X, 0), New Point(mPoint.X, P.Height - mGr.MargeHautBas.Y))
            Crayon.Dispose()
        End If
    End Sub
    Private mBMPGraph As Bitmap
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' PasX_TextChanged only stores the steps; this button rebuilds the chart with them.
        SetGraph()

    End Sub

    Private Sub PasX_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles PasX.TextChanged, PasY.TextChanged
        If Lock Then
            Exit Sub
        End If
        ' A failed parse sets the step to 0, which SetGraph raises to 1.
        Integer.TryParse(PasX.Text, mPasX)
        Integer.TryParse(PasY.Text, mPasY)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not mPDest Is Nothing Then
            Dim D As New ChoixProj(mPDest)
            If D.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                mPDest = D.mPr
                ' Only the distances depend on mPDest, so the labels, chart and totals are
                ' rebuilt, but not the route bitmap.
                SetProjection()
                SetDistancePoints()
            End If
        Else
            MsgBox("La carte n'a pas de projection ==> le calcul des distances est en coordonnées écran", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Distances")
        End If

    End Sub

    Private Sub SetProjection()
        If Not mPDest Is Nothing Then
            ProjectionSource.Text = mPDest.Nom
            CoordSource.Text = mPDest.TypeCoord.ToString
            Unite.Text = MyProjectionFactory.ToStringUnite(mPDest.Unite)
        End If

    End Sub

    Private Sub RechercherAltitude()
        Dim mPProjGeo As IProjection = Projections.ProjByID(1000)
        mPProjGeo.TypeCoord = IProjection.TypeCoordonnees.LONGITUDES_LATITUDES
        ' Each point is converted to longitude and latitude to look up its altitude. The result is
        ' written back into mOpSource at the same index, then the distances, chart and route
        ' bitmap are rebuilt.
        Dim mOp As MyTriPointArray = mOpSource.GetTransfromProjection(Me.CC.mCarte.Projection, mPProjGeo)
        For i As Integer = 0 To mOp.Count - 1
            mOpSource(i).Z = MyTraceGPS.getAltitude(mOp(i).X, mOp(i).Y)
        Next
        SetDistancePoints()
        Redraw()
        P.Invalidate()
        P2.Invalidate()
    End Sub

    Private Sub HoverGradientButton4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HoverGradientButton4.Click, HoverGradientButton6.Click, HoverGradientButton5.Click, HoverGradientButton3.Click, HoverGradientButton1.Click
        ' All five toolbar buttons share this handler and are told apart by their Tag.
        Dim btn As HoverGradientButton = sender

        Select Case btn.Tag.ToString
            Case "C_NORMAL"
                Mode = ModeEnum.Aucun
                P2.Cursor = Cursors.Default
                P2.Invalidate()
            Case "C_MAIN"
                Mode = ModeEnum.Main
                ' Nothing converts to 0 here, so the drag starts out with no shift.
                mPointP2 = New Point(Nothing, Nothing)
                mPointP2_2 = New Point(Nothing, Nothing)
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
            Case "C_ALTITUDE"
                RechercherAltitude()
        End Select
    End Sub


End Class
End Namespace
