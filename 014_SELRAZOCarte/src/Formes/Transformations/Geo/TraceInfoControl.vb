' Shows the figures of the map control's selected GPS trace and one of its charts, and links the
' pointer's place on the chart to a point on the map. SetCarteControl binds to a map control that
' has a map and subscribes Initialisation to its trace-change event. Initialisation reprojects the
' trace points into the map's projection, lists the trace's charts and makes the first one active.
' RefreshGraphs puts the active chart's bitmap into mBMPDist, which P_Paint draws with a shaded
' band up to the pointer. Moving over the chart sets the trace's selected index, recomputes its
' position figures, refreshes the labels and marks the matching projected point on the map.
Imports System.Threading
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Utilities
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Config

Namespace Formes.Transformations.Geo

Partial Public Class TraceInfoControl

#Region "Variables"

    ''' <summary>
    ''' Map control set by SetCarteControl, which keeps it only when its Carte is set.
    ''' </summary>
    Public CC As ICarteControl
    Public mTrace As MyTraceGPS

    ''' <summary>
    ''' Entry of mSelPoints at the selected index, which StartTh hands to the map as its selection
    ''' point.
    ''' </summary>
    Private mSelPoint As Parseur.GeoProjections.MyTriPoint
    ''' <summary>
    ''' Trace points in the map's projection, indexed like mTrace.mOp, so one selected index
    ''' addresses both.
    ''' </summary>
    Private mSelPoints As Parseur.GeoProjections.MyTriPointArray
    ''' <summary>
    ''' Point taken from mTrace.mOp in the trace's own projection, used only for the longitude and
    ''' latitude labels.
    ''' </summary>
    Private mSelLongLat As Parseur.GeoProjections.MyTriPoint
    ''' <summary>
    ''' Chart bitmap drawn by P_Paint; when it is Nothing the panel stays blank.
    ''' </summary>
    Private mBMPDist As Bitmap

    Private LockThread As Boolean
    ''' <summary>
    ''' Raised while the chart list is refilled or switched, so SelectedIndexChanged and P_MouseMove
    ''' do nothing during that time.
    ''' </summary>
    Private Lock As Boolean

    Private mActiveGraph As MyTraceGraph

    Dim mPtThread As Point
    ''' <summary>
    ''' Last pointer location on the chart. After the pointer leaves it is Point.Empty, whose X of
    ''' zero makes P_Paint skip the band unless the left margin is negative.
    ''' </summary>
    Public mPointDist As Point

    Public Delegate Sub RefreshInfoDelegate()
    Public Delegate Sub RefreshPointsMAPDelegate(ByVal x As Integer, ByVal y As Integer)

    ''' <summary>
    ''' Run by SetInfos through Invoke, so it must be assigned before SetInfos is called.
    ''' </summary>
    Public mRefresh As RefreshInfoDelegate

#End Region

    Public Sub New()
        InitializeComponent()
        AddHandler P.MouseMove, AddressOf P_MouseMove
        AddHandler P.MouseLeave, AddressOf P_MouseLeave
    End Sub

    Public Sub ProjectionsControl_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC1
    End Sub

    ''' <summary>
    ''' A control without a map is not kept, and replacing with one sets CC to Nothing.
    ''' Initialisation runs at the end in every case, so passing the same control again still
    ''' reloads the selected trace.
    ''' </summary>
    Public Sub SetCarteControl(ByVal CC As ICarteControl)

        If Me.CC Is Nothing Then
            If Not CC Is Nothing Then
                If Not CC.Carte Is Nothing Then
                    Me.CC = CC
                    AddHandler Me.CC.TraceActiveChanged, AddressOf Initialisation
                End If
            End If
        Else
            If Not CC Is Me.CC Then
                If Not Me.CC.Carte Is Nothing Then
                    RemoveHandler Me.CC.TraceActiveChanged, AddressOf Initialisation
                End If
                Me.CC = CC
                If Not Me.CC Is Nothing Then
                    If Not Me.CC.Carte Is Nothing Then
                        AddHandler Me.CC.TraceActiveChanged, AddressOf Initialisation
                    Else
                        Me.CC = Nothing
                    End If
                End If
            End If
        End If
        Initialisation()


    End Sub


    Private Sub Initialisation()
        If CC Is Nothing Then Exit Sub
        mTrace = CC.SelectedTrace
        If mTrace Is Nothing Then Exit Sub
        Lock = True

        ' mSelPoints follows the map's projection, while mTrace.mOp remains the source for the
        ' coordinate labels.
        mSelPoints = mTrace.mOp.Clone.GetTransfromProjection(mTrace.mProjectionSource, CC.Carte.Projection)
        ChangeGraph.Items.Clear()

        ' Labels are added in the order of mGraphs, so a list index equals a graph index, which
        ' ChangeGraph_SelectedIndexChanged relies on.
        For i As Integer = 0 To mTrace.mGraphs.Count - 1
            ChangeGraph.Items.Add(mTrace.mGraphs.Item(i).Libelle)
        Next
        ' The first graph becomes active when there is one.
        If mTrace.mGraphs.Count > 0 Then
            ChangeGraph.Text = mTrace.mGraphs.Item(0).Libelle
            mActiveGraph = mTrace.mGraphs.Item(0)
        Else
            mActiveGraph = Nothing
        End If

        ' Released only after mActiveGraph points at the new trace's chart, so the mouse handler
        ' never pairs the new trace with an old chart.
        Lock = False
        RefreshGraphs(True)
        P.Invalidate()

    End Sub

    Private Sub ChangeGraph_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeGraph.SelectedIndexChanged
        If Lock Then Exit Sub
        If mTrace Is Nothing Then Exit Sub

        Lock = True
        ' Uses the list index directly as the index into mGraphs, relying on the order set by
        ' Initialisation.
        mActiveGraph = mTrace.mGraphs.Item(ChangeGraph.SelectedIndex)
        If mActiveGraph Is Nothing = False Then
            RefreshGraphs(True)
        End If
        Lock = False
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        If mActiveGraph Is Nothing = False Then
            RefreshGraphs(True)
        End If
    End Sub

    ''' <summary>
    ''' With Forced False a chart bitmap already held by the graph is reused. With True it is always
    ''' redrawn at P's current width and height.
    ''' </summary>
    Private Sub RefreshGraphs(ByVal Forced As Boolean)


        If mTrace Is Nothing = False Then
            If mTrace.mGraphs.Count > 0 Then
                If Forced = False Then
                    If mActiveGraph.mBMPGraph Is Nothing = False Then
                        mBMPDist = mActiveGraph.mBMPGraph
                    Else
                        mBMPDist = mActiveGraph.GetGraph(P.Width, P.Height, True)
                    End If
                Else
                    mBMPDist = mActiveGraph.GetGraph(P.Width, P.Height, True)
                End If
            Else
                mBMPDist = Nothing
            End If
        Else
            mBMPDist = Nothing
        End If
        P.Invalidate()
    End Sub

    Private Sub SetInfoParcours()
        If mTrace Is Nothing Then Exit Sub

        Dim sUnite As String = mTrace.GetUnite()

        ' The unit is appended to the pattern, so its characters become format literals. For
        ' example, 1234.5 gives "1 234.50" followed by the unit, with the current culture's
        ' decimal separator.
        DistTot.Text = mTrace.InfosParcours.DistTot.ToString("# ##0.00" & sUnite)

        AltMin.Text = mTrace.InfosParcours.AltitudeMin.ToString("# ##0 m")
        AltMax.Text = mTrace.InfosParcours.AltitudeMax.ToString("# ##0 m")
        DenivpTot.Text = mTrace.InfosParcours.DenivelePositif.ToString("# ##0 m")
        DenivmTot.Text = mTrace.InfosParcours.DeniveleNegatif.ToString("# ##0 m")

    End Sub

    Private Sub SetInfoPositionDistance()
        If mTrace Is Nothing Then Exit Sub

        Dim sUnite As String = mTrace.GetUnite()

        Distance1.Text = mTrace.InfosPositionDistance.DistTot.ToString("# ##0.00" & sUnite)

        Altitude.Text = mTrace.InfosPositionDistance.AltitudeMax.ToString("# ##0 m")
        Denivp.Text = mTrace.InfosPositionDistance.DenivelePositif.ToString("# ##0 m")
        Denivm.Text = mTrace.InfosPositionDistance.DeniveleNegatif.ToString("# ##0 m")
        pctPente.Text = mTrace.InfosPositionDistance.Pente.ToString("0.0") & " %"

        'Point values
        If mSelLongLat Is Nothing = False Then
            Longitude.Text = mSelLongLat.X.ToString("0.000000")
            Latitude.Text = mSelLongLat.Y.ToString("0.000000")
        End If
    End Sub

    Private Sub SetInfoPositionVitesse()
        If mTrace Is Nothing Then Exit Sub


        ' Temps and TempsTot are durations in days, shown in hours: 0.5 gives 12:00:00, and 1.25
        ' gives 30:00:00.
        TempsPos.Text = Fonctions.FormatDuree(mTrace.InfosPositionVitesse.Temps)

        TempsTot.Text = Fonctions.FormatDuree(mTrace.InfosParcours.TempsTot)

        Dim sUnite As String = mTrace.GetUniteVitesse()
        ' The instant speed comes from the position figures, while maximum, minimum and average
        ' come from the whole-route figures.
        VInst.Text = mTrace.InfosPositionVitesse.Vitesse.ToString("0.00 " & sUnite)
        VMax.Text = mTrace.InfosParcours.VitesseMax.ToString("0.00 " & sUnite)
        VMin.Text = mTrace.InfosParcours.VitesseMin.ToString("0.00 " & sUnite)
        VMoy.Text = mTrace.InfosParcours.Vitesse.ToString("0.00 " & sUnite)

    End Sub

    Public Sub RefreshInfos()
        SetInfoParcours()
        SetInfoPositionDistance()
        SetInfoPositionVitesse()
    End Sub

    ''' <summary>
    ''' Called directly from P_MouseMove on the control's thread. It recomputes the figures for
    ''' mTrace.mSelIndex, refreshes the labels and chart, and moves the map's marker; x and y are
    ''' not read.
    ''' </summary>
    Private Sub StartTh(ByVal x As Integer, ByVal y As Integer)

        If mTrace Is Nothing Then Exit Sub

        mTrace.SetInfoPositionDistance(mTrace.mSelIndex, False)
        mTrace.SetInfoPositionVitesse(mTrace.mSelIndex, False)


        mSelPoint = mSelPoints.Item(mTrace.mSelIndex)
        mSelLongLat = mTrace.mOp.Item(mTrace.mSelIndex)

        RefreshInfos()
        P.Invalidate()

        ' The map receives the projected point, while the labels show the unprojected mSelLongLat.
        CC.SelPoint = mSelPoint.ToPointF
        CC.Picture.Invalidate()

    End Sub

    Private Sub SetInfos()

        If mTrace Is Nothing Then Exit Sub

        ' LockThread is raised only while the trace computes, before the refresh is handed to the
        ' control's thread.
        LockThread = True
        mTrace.SetInfoPositionDistance(mTrace.mSelIndex, True)
        mTrace.SetInfoPositionVitesse(mTrace.mSelIndex, False)
        LockThread = False

        ' Control.Invoke runs mRefresh on the thread that owns the control and waits for it to
        ' finish.
        Me.Invoke(mRefresh)

        P.Invalidate()
    End Sub

    ''' <summary>
    ''' The pointer's place along the chart picks the trace point whose figures are shown and
    ''' which is marked on the chart and on the map.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Lock OrElse mTrace Is Nothing OrElse mActiveGraph Is Nothing OrElse mActiveGraph.mGr Is Nothing OrElse mSelPoints Is Nothing Then Exit Sub
        Dim i As Integer = mTrace.GetIndexFromGraphPosition(mActiveGraph, e.X, e.Y)
        ' The index must be valid in both mSelPoints and mTrace.mOp because StartTh reads both at
        ' that index.
        If i < 0 OrElse i >= mSelPoints.Count OrElse i >= mTrace.mOp.Count Then Exit Sub
        mPointDist = e.Location
        mTrace.mSelIndex = i
        StartTh(e.X, e.Y)
    End Sub

    ''' <summary>
    ''' Leaving the chart clears the position shown on it.
    ''' </summary>
    Private Sub P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        mPointDist = Point.Empty
        ' Only the chart's marker is cleared; CC.SelPoint keeps the last point sent to the map.
        mSelPoint = Nothing
        P.Invalidate()
    End Sub

    Public Sub P_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        If mTrace Is Nothing Then Exit Sub

        If Not mBMPDist Is Nothing Then
            e.Graphics.DrawImage(mBMPDist, 0, 0)

            ' Left margin is MargeGaucheDroite.X, top is MargeHautBas.X and bottom is
            ' MargeHautBas.Y. With left 40, top 10, bottom 30, height 200 and pointer X 140, the
            ' band is (40, 10, 100, 160) and the line runs at x 140 from y 10 to 170.
            If mPointDist.X > mActiveGraph.mGr.MargeGaucheDroite.X Then
                Dim NewRec As New Rectangle(mActiveGraph.mGr.MargeGaucheDroite.X, mActiveGraph.mGr.MargeHautBas.X, mPointDist.X - mActiveGraph.mGr.MargeGaucheDroite.X, P.Height - mActiveGraph.mGr.MargeHautBas.Y - mActiveGraph.mGr.MargeHautBas.X)
                Dim C1 As Color = MyColor.OpacityColor(Color.Gray, 20)
                Dim Br1 As New SolidBrush(C1)
                e.Graphics.FillRectangle(Br1, NewRec)
                Br1.Dispose()


                Dim Pn1 As New Pen(Color.Gray, 1)
                e.Graphics.DrawLine(Pn1, New Point(mPointDist.X, mActiveGraph.mGr.MargeHautBas.X), New Point(mPointDist.X, P.Height - mActiveGraph.mGr.MargeHautBas.Y))
                Pn1.Dispose()

            End If
        End If
    End Sub

End Class
End Namespace
