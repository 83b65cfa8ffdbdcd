' Lets the user set paces on a cloned GPS trace over a distance interval, showing altitude against
' distance in P and speed against distance in P2. The interval lives in mDebDist and mFinDist. The
' DistanceDeb and DistanceFin boxes, a left drag on P and the two copy buttons all write it, and
' both paint handlers shade it. Button15 applies a speed and Button1 a travel time between the
' trace indices found for the bounds, after which the speed graph is rebuilt. Lock stays True from
' construction until Load has built the graphs, and is raised around programmatic text changes so
' the TextChanged handler skips them.
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Utilities

Namespace Formes.Dessin.Traces
Public Class AllureGPS
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Working copy that every graph, index lookup and pace call reads and writes.
    ''' </summary>
    Public mTrace As MyTraceGPS
    Public mGraph As MyTraceGraph
    Public mGraphVitesse As MyTraceGraph
    ''' <summary>
    ''' Bitmaps are rendered when a graph is built and only drawn by the paint handlers, which
    ''' overlay the interval on them.
    ''' </summary>
    Public mBmpGraph As Bitmap
    Public mBmpGraphVitesse As Bitmap
    ''' <summary>
    ''' Current interval in the units of the DISTANCE series; the paint handlers shade it only while
    ''' mDebDist is below mFinDist.
    ''' </summary>
    Private mDebDist As Double
    Private mFinDist As Double
    Private mListeSeries As List(Of MySerie)
    Private Lock As Boolean
    ''' <summary>
    ''' Drag anchor and current pointer position in P pixels, turned into ordered bounds by
    ''' SetBornes.
    ''' </summary>
    Public mP1 As Point
    Public mP2 As Point

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' MouseDown, MouseMove and MouseUp are attached here, while MouseLeave uses a Handles
        ' clause.
        AddHandler P.MouseDown, AddressOf P_MouseDown
        AddHandler P.MouseMove, AddressOf P_MouseMove
        AddHandler P.MouseUp, AddressOf P_MouseUp
    End Sub

    ''' <summary>
    ''' The paces are set on a copy of Trace; the caller takes its attributes back on OK.
    ''' </summary>
    Public Sub New(ByVal Trace As MyTraceGPS)
        Me.New()
        mTrace = CType(Trace.Clone, MyTraceGPS)
        ' Stays True until Load ends, so neither TextChanged nor mouse moves act before the graphs
        ' exist.
        Lock = True
    End Sub

    Private Sub MarkTraceGPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub MarkTraceGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The last DISTANCE value is the total length, so the interval starts as the whole trace:
        ' a last value of 12.4 gives bounds 0 and 12.4 and shades P over its full plot width. Lock
        ' is still True, so setting the texts below does not run DistanceDeb_TextChanged.
        Dim lSerieDistance As MySerie = mTrace.mAttributeSeries("DISTANCE")
        DistanceDeb.Text = "0"
        DistanceFin.Text = lSerieDistance(lSerieDistance.Count - 1).mValeur.ToString
        mDebDist = 0
        mFinDist = CDbl(lSerieDistance(lSerieDistance.Count - 1).mValeur)
        mGraph = New MyTraceGraph()
        mGraph.oP = mTrace
        mGraph.mVarX = "DISTANCE"
        mGraph.mVarY = "ALTITUDE_LISSEE"
        mGraph.InitialiseBounds()
        ' The profile bitmap is built for the panel size at load time.
        mBmpGraph = mGraph.GetGraph(P.Width, P.Height, True)

        InitGraphVitesse()
        P.Invalidate()
        P2.Invalidate()
        Lock = False
    End Sub

    Private Sub InitGraphVitesse()
        ' A new graph is built from the current trace on each call, so a call after a pace change
        ' draws the updated series.
        mGraphVitesse = New MyTraceGraph()
        mGraphVitesse.oP = mTrace
        mGraphVitesse.mVarX = "DISTANCE"
        mGraphVitesse.mVarY = "VITESSE"
        mGraphVitesse.InitialiseBounds()
        mBmpGraphVitesse = mGraphVitesse.GetGraph(P2.Width, P2.Height, True)
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Both bounds must parse and the end may not lie before the start; equal bounds pass. Dots
    ''' become commas before parsing with the current culture, so 2.5 and 2,5 read alike where the
    ''' comma is the decimal separator.
    ''' </summary>
    Private Function IsValide() As Boolean
        Dim lDebDist As Double = 0
        Dim lFinDist As Double = 0
        If Not Double.TryParse(DistanceDeb.Text.Replace(".", ","), lDebDist) Then
            MsgBox("Les bornes de distances saisies sont invalides", MsgBoxStyle.Information, "Saisie des allures")
            Return False
        End If
        If Not Double.TryParse(DistanceFin.Text.Replace(".", ","), lFinDist) Then
            MsgBox("Les bornes de distances saisies sont invalides", MsgBoxStyle.Information, "Saisie des allures")
            Return False
        End If
        If lFinDist < lDebDist Then
            MsgBox("Les bornes de distances saisies sont invalides", MsgBoxStyle.Information, "Saisie des allures")
            Return False
        End If
        Return True
    End Function

    Private Sub Button15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button15.Click
        If Not IsValide() Then Return
        Dim lDebDist As Double = 0
        Dim lFinDist As Double = 0
        ' IsValide has already accepted both texts, so these parses succeed and are not checked
        ' again.
        Double.TryParse(DistanceDeb.Text.Replace(".", ","), lDebDist)
        Double.TryParse(DistanceFin.Text.Replace(".", ","), lFinDist)
        Dim lVitesse As Double = 0
        If Not Double.TryParse(Vitesse.Text.Replace(".", ","), lVitesse) Then
            MsgBox("La vitesse saisie n'est pas valide", MsgBoxStyle.Information, "Saisie d'allure")
            Return
        End If
        Dim lSerieDistance As MySerie = mTrace.mAttributeSeries("DISTANCE")
        ' GetIndexFromSerie maps each distance to a point index of the DISTANCE series, and the
        ' pace is applied between those indices.
        Dim lDebIndex As Integer = mTrace.GetIndexFromSerie(lSerieDistance, lDebDist)
        Dim lFinIndex As Integer = mTrace.GetIndexFromSerie(lSerieDistance, lFinDist)
        mTrace.SetAllureVitesse(lDebIndex, lFinIndex, lVitesse)
        ' Only the speed graph is rebuilt and repainted after the change.
        InitGraphVitesse()
        P2.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not IsValide() Then Return
        Dim lDebDist As Double = 0
        Dim lFinDist As Double = 0
        Double.TryParse(DistanceDeb.Text.Replace(".", ","), lDebDist)
        Double.TryParse(DistanceFin.Text.Replace(".", ","), lFinDist)
        Dim lAllure As New TimeSpan
        ' TimeSpan.TryParse accepts forms such as 1:30:00 or 0:45:00 for the travel time over the
        ' interval.
        If Not TimeSpan.TryParse(Temps.Text, lAllure) Then
            MsgBox("Le temps de parcours saisi n'est pas valide", MsgBoxStyle.Information, "Saisie d'allure")
            Return
        End If
        ' SetAllureTemps takes the time in ticks. For example, 1:30:00 is 54,000,000,000 ticks. The
        ' floor is one tick, so a zero time never reaches SetAllureTemps as zero.
        Dim lEcartH As Double = Math.Max(1, lAllure.Ticks)
        Dim lSerieDistance As MySerie = mTrace.mAttributeSeries("DISTANCE")
        Dim lDebIndex As Integer = mTrace.GetIndexFromSerie(lSerieDistance, lDebDist)
        Dim lFinIndex As Integer = mTrace.GetIndexFromSerie(lSerieDistance, lFinDist)
        mTrace.SetAllureTemps(lDebIndex, lFinIndex, lEcartH)
        InitGraphVitesse()
        P2.Invalidate()
    End Sub

    Private Sub DistanceDeb_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DistanceDeb.TextChanged, DistanceFin.TextChanged
        If Lock Then Return
        ' And evaluates both parses, so both fields are rewritten; a text that fails to parse sets
        ' its field to 0 and skips the rest.
        If Double.TryParse(DistanceDeb.Text.Replace(".", ","), mDebDist) And Double.TryParse(DistanceFin.Text.Replace(".", ","), mFinDist) Then
            Dim lSerieTemps As MySerie = mTrace.mAttributeSeries("TEMPS")
            ' Without a TEMPS series the time boxes keep their text, but P is still repainted.
            If lSerieTemps IsNot Nothing Then
                Dim lSerieDistance As MySerie = mTrace.mAttributeSeries("DISTANCE")
                Dim lIndexDeb As Integer = mTrace.GetIndexFromSerie(lSerieDistance, mDebDist)
                Dim lIndexFin As Integer = mTrace.GetIndexFromSerie(lSerieDistance, mFinDist)
                Try
                    ' Any failure converting or formatting a time empties the box instead of
                    ' raising.
                    TDeb.Text = CDate(lSerieTemps(lIndexDeb).mValeur).ToString(lSerieTemps.mFormat)
                Catch ex As Exception
                    TDeb.Text = ""
                End Try
                Try
                    TFin.Text = CDate(lSerieTemps(lIndexFin).mValeur).ToString(lSerieTemps.mFormat)
                Catch ex As Exception
                    TFin.Text = ""
                End Try
            End If
            P.Invalidate()
        End If
    End Sub


    Private Sub DebFiger_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DebFiger.CheckedChanged, FinFiger.CheckedChanged
        ' A checked box freezes its bound: its text box is disabled and SetBornes leaves it
        ' unchanged.
        DistanceDeb.Enabled = Not DebFiger.Checked
        DistanceFin.Enabled = Not FinFiger.Checked
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Lock keeps TextChanged from reparsing; with both fields equal, the paint handlers draw
        ' no shading.
        Lock = True
        DistanceDeb.Text = DistanceFin.Text
        mDebDist = mFinDist
        Lock = False
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Mirror of Button3_Click, copying the start bound onto the end.
        Lock = True
        DistanceFin.Text = DistanceDeb.Text
        mFinDist = mDebDist
        Lock = False
    End Sub

    ''' <summary>
    ''' A left drag on the profile sets the distance interval from mP1 to mP2; without a button
    ''' the figures of the point under the pointer are shown.
    ''' </summary>
    Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The drag starts as a zero-width interval at the press point.
        If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse mGraph Is Nothing Then Return
        mP1 = e.Location
        mP2 = e.Location
    End Sub

    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Lock OrElse mGraph Is Nothing OrElse mGraph.mGr Is Nothing Then Return
        ' Any other button state, including none, shows the figures of the trace point under the
        ' pointer.
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            mP2 = e.Location
            SetBornes()
            P.Invalidate()
            P2.Invalidate()
        Else
            SetInfoParcours(mTrace.GetIndexFromGraphPosition(mGraph, e.X, e.Y))
        End If
    End Sub

    Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse mGraph Is Nothing Then Return
        mP2 = e.Location
        ' SetBornes raises Lock while writing the boxes, so TextChanged does not fire for them and
        ' is invoked by hand below.
        SetBornes()
        ' The start and end times follow the new bounds.
        DistanceDeb_TextChanged(Nothing, Nothing)
        P2.Invalidate()
    End Sub

    Private Sub P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles P.MouseLeave
        P.Invalidate()
        P2.Invalidate()
    End Sub

    Public Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If mBmpGraph Is Nothing Then Return
        e.Graphics.DrawImage(mBmpGraph, 0, 0)
        If mDebDist >= mFinDist Then Return
        ' CoordX gives a position inside the plot area, so the left margin is added. With left
        ' margin 40, top margin 10, bottom margin 20, height 200 and CoordX values 30 and 130, the
        ' band spans x 70 to 170 and y 10 to 180. Single values are converted to Integer for
        ' Rectangle and Point.
        Dim lDebX As Single = mGraph.mGr.CoordX(mDebDist)
        Dim lFinX As Single = mGraph.mGr.CoordX(mFinDist)
        Dim lRec As New Rectangle(mGraph.mGr.MargeGaucheDroite.X + lDebX, mGraph.mGr.MargeHautBas.X, lFinX - lDebX, P.Height - mGraph.mGr.MargeHautBas.X - mGraph.mGr.MargeHautBas.Y)
        Dim lColor As Color = MyColor.OpacityColor(Color.Gray, 20)
        Dim lBrush As New SolidBrush(lColor)
        e.Graphics.FillRectangle(lBrush, lRec)
        lBrush.Dispose()
        Dim lPen As New Pen(Color.Gray, 1)
        ' A vertical line marks each bound from the top margin down to the bottom margin.
        e.Graphics.DrawLine(lPen, New Point(mGraph.mGr.MargeGaucheDroite.X + lDebX, mGraph.mGr.MargeHautBas.X), New Point(mGraph.mGr.MargeGaucheDroite.X + lDebX, P.Height - mGraph.mGr.MargeHautBas.Y))
        e.Graphics.DrawLine(lPen, New Point(mGraph.mGr.MargeGaucheDroite.X + lFinX, mGraph.mGr.MargeHautBas.X), New Point(mGraph.mGr.MargeGaucheDroite.X + lFinX, P.Height - mGraph.mGr.MargeHautBas.Y))
        lPen.Dispose()
    End Sub

    Public Sub P2_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P2.Paint
        If mBmpGraphVitesse Is Nothing Then Return
        e.Graphics.DrawImage(mBmpGraphVitesse, 0, 0)
        If mDebDist >= mFinDist Then Return
        Dim lVMin As Single = mGraphVitesse.mGr.Min.Y
        Dim lVMax As Single = mGraphVitesse.mGr.Max.Y
        ' When the speed axis has no extent, only the bitmap is drawn.
        If lVMax <= lVMin Then Return
        Dim lDebX As Single = mGraphVitesse.mGr.CoordX(mDebDist)
        Dim lFinX As Single = mGraphVitesse.mGr.CoordX(mFinDist)
        Dim lRec As New Rectangle(mGraphVitesse.mGr.MargeGaucheDroite.X + lDebX, mGraphVitesse.mGr.MargeHautBas.X, lFinX - lDebX, P2.Height - mGraphVitesse.mGr.MargeHautBas.X - mGraphVitesse.mGr.MargeHautBas.Y)
        Dim lColor As Color = MyColor.OpacityColor(Color.Gray, 20)
        Dim lBrush As New SolidBrush(lColor)
        e.Graphics.FillRectangle(lBrush, lRec)
        lBrush.Dispose()
        Dim lPen As New Pen(Color.Gray, 1)
        e.Graphics.DrawLine(lPen, New Point(mGraphVitesse.mGr.MargeGaucheDroite.X + lDebX, mGraphVitesse.mGr.MargeHautBas.X), New Point(mGraphVitesse.mGr.MargeGaucheDroite.X + lDebX, P2.Height - mGraphVitesse.mGr.MargeHautBas.Y))
        e.Graphics.DrawLine(lPen, New Point(mGraphVitesse.mGr.MargeGaucheDroite.X + lFinX, mGraphVitesse.mGr.MargeHautBas.X), New Point(mGraphVitesse.mGr.MargeGaucheDroite.X + lFinX, P2.Height - mGraphVitesse.mGr.MargeHautBas.Y))
        lPen.Dispose()
    End Sub

    Private Sub SetBornes()
        ' X of each converted point is the distance; Y is not used.
        Dim lP1 As PointF = mGraph.GetReelleCoordonnesFromGraph(mP1.X, mP1.Y)
        Dim lP2 As PointF = mGraph.GetReelleCoordonnesFromGraph(mP2.X, mP2.Y)
        Lock = True
        ' Bounds are ordered whatever the drag direction: dragging from 5.2 back to 3.1 gives
        ' start 3.1 and end 5.2. A frozen bound keeps its value.
        If lP1.X > lP2.X Then
            If Not DebFiger.Checked Then
                DistanceDeb.Text = lP2.X.ToString
                mDebDist = lP2.X
            End If
            If Not FinFiger.Checked Then
                DistanceFin.Text = lP1.X.ToString
                mFinDist = lP1.X
            End If
        Else
            If Not DebFiger.Checked Then
                DistanceDeb.Text = lP1.X.ToString
                mDebDist = lP1.X
            End If
            If Not FinFiger.Checked Then
                DistanceFin.Text = lP2.X.ToString
                mFinDist = lP2.X
            End If
        End If
        Lock = False
    End Sub

    Private Sub SetInfoParcours(ByVal index As Integer)
        ' The two SetInfo calls fill InfosPositionDistance and InfosPositionVitesse for the index,
        ' which the lines below read.
        mTrace.SetInfoPositionDistance(index, False)
        mTrace.SetInfoPositionVitesse(index, False)
        Distance1.Text = mTrace.InfosPositionDistance.DistTot.ToString("# ##0.00 " & mTrace.GetUnite)
        Altitude.Text = mTrace.InfosPositionDistance.AltitudeMax.ToString("# ##0 m")
        ' Temps is read as an OLE Automation date, and only its time of day is shown.
        Dim lDate As DateTime = DateTime.FromOADate(mTrace.InfosPositionVitesse.Temps)
        TempsPos.Text = lDate.ToLongTimeString
    End Sub

End Class
End Namespace
