' A dialog that edits a copy of a GPS-track annotation and previews it live. Load fills the text
' box, the series list and the offset spinners from that copy, and shows route statistics and the
' values at the annotation's point. Each later edit writes into mMark and invalidates panel P,
' whose Paint draws the annotation against the trace at the panel centre. The buttons only set
' DialogResult, so the edited copy is left in the public mMark.
Namespace Formes.Dessin.Traces
Partial Public Class MarkProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public mMark As Couches.Traces.MyAnnotation
    Public mTrace As Couches.Traces.MyTraceGPS
    Private mListeSeries As List(Of Utilities.MySerie)
    ''' <summary>
    ''' Starts True so the handlers ignore the events raised while Load fills the controls; Load
    ''' clears it as its very last step.
    ''' </summary>
    Private Lock As Boolean = True
    Public Sub New(Trace As Couches.Traces.MyTraceGPS, Mark As Couches.Traces.MyAnnotation)
        MyBase.New()
        InitializeComponent()
        If Not Mark Is Nothing Then
            ' Cloning keeps the caller's annotation unchanged whatever the user does, including
            ' Cancel.
            Me.mMark = CType(Mark.Clone, Couches.Traces.MyAnnotation)
            mTrace = Trace
        End If
        AddHandler P.MouseMove, AddressOf P_MouseMove
        ' Both spinners share one handler, which rebuilds the whole offset from the two values.
        AddHandler OffsetY.ValueChanged, AddressOf OffsetY_ValueChanged
        AddHandler OffsetX.ValueChanged, AddressOf OffsetY_ValueChanged
    End Sub
    Private Sub ProfilTraceGPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosing

    End Sub
    Private Sub ProfilTraceGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Texte.Text = mMark.mMacrotexte

        ListeMacro.Items.Clear()
        ' The blank first entry keeps index 0 for "no series", so list item i+1 matches
        ' mListeSeries(i); ListeMacro_SelectedIndexChanged relies on this shift.
        ListeMacro.Items.Add("")
        mListeSeries = mTrace.GetListeInfosPosition(mMark.mIndex)
        For i As Integer = 0 To mListeSeries.Count - 1
            ListeMacro.Items.Add(mListeSeries(i).Label)
        Next
        ' Setting a spinner Value outside its Minimum..Maximum throws, so a stored offset out of
        ' range leaves the spinners at their current values.
        Try
            OffsetX.Value = CDec(mMark.mPositionRelative.X)
            OffsetY.Value = CDec(mMark.mPositionRelative.Y)
        Catch ex As Exception

        End Try
        SetInfoParcours()
        P.Invalidate()
        Lock = False
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim T As Utilities.Dessin.MyTexte
        T = New Utilities.Dessin.MyTexte(mMark.mTexte)
        If T Is Nothing Then Return
        ' The name is stored and the preview redrawn only when SetProprietes returns True.
        If T.SetProprietes(False, False) Then
            mMark.mTexte = T.Nom
            P.Invalidate()
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim T As Utilities.Dessin.MyPuce
        T = New Utilities.Dessin.MyPuce(mMark.mPuce)
        If T Is Nothing Then Return
        If T.SetProprietes() Then
            mMark.mPuce = T.Nom
            P.Invalidate()
        End If
    End Sub

    Private Sub Texte_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Texte.TextChanged
        If Lock Then Exit Sub
        mMark.mMacrotexte = Me.Texte.Text
        P.Invalidate()
    End Sub
    Private Sub SetInfoParcours()
        Dim Unite As String = mTrace.InfosParcours.Unite
        ' These calls refresh InfosPositionDistance and InfosPositionVitesse for the annotation's
        ' point before they are read below.
        mTrace.SetInfoPositionDistance(mMark.mIndex, True)
        mTrace.SetInfoPositionVitesse(mMark.mIndex, False)
        ' The space in the format is a literal, not the culture separator: 12345.6 shows as "12
        ' 345.60" followed by the unit text.
        DistTot.Text = mTrace.InfosParcours.DistTot.ToString("# ##0.00" & Unite)
        AltMin.Text = mTrace.InfosParcours.AltitudeMin.ToString("# ##0 m")
        AltMax.Text = mTrace.InfosParcours.AltitudeMax.ToString("# ##0 m")
        DenivpTot.Text = mTrace.InfosParcours.DenivelePositif.ToString("# ##0 m")
        DenivmTot.Text = mTrace.InfosParcours.DeniveleNegatif.ToString("# ##0 m")
        Distance1.Text = mTrace.InfosPositionDistance.DistTot.ToString("# ##0.00" & Unite)
        Altitude.Text = mTrace.InfosPositionDistance.AltitudeMax.ToString("# ##0 m")
        Denivp.Text = mTrace.InfosPositionDistance.DenivelePositif.ToString("# ##0 m")
        Denivm.Text = mTrace.InfosPositionDistance.DeniveleNegatif.ToString("# ##0 m")
        ' The percent format multiplies by 100, so a slope of 0.053 shows as "5.30 %".
        pctPente.Text = mTrace.InfosPositionDistance.Pente.ToString("0.00 %")
        If Not mTrace.mSelLongLat Is Nothing Then
            Longitude.Text = mTrace.mSelLongLat.X.ToString("0.000000")
            Latitude.Text = mTrace.mSelLongLat.Y.ToString("0.000000")
        End If
        ' Times are durations in OLE Automation days, shown in hours: 0.5 shows as 12:00:00 and
        ' 1.25 as 30:00:00.
        TempsPos.Text = Fonctions.FormatDuree(mTrace.InfosPositionVitesse.Temps)
        TempsTot.Text = Fonctions.FormatDuree(mTrace.InfosParcours.TempsTot)
        ' The speed unit is the distance unit and the time unit joined by a slash.
        Unite = mTrace.InfosParcours.Unite & "/" & mTrace.InfosPositionVitesse.Unite

        VInst.Text = mTrace.InfosPositionVitesse.Vitesse.ToString("0.00 " & Unite)
        VMax.Text = mTrace.InfosParcours.VitesseMax.ToString("0.00 " & Unite)
        VMin.Text = mTrace.InfosParcours.VitesseMin.ToString("0.00 " & Unite)
        VMoy.Text = mTrace.InfosParcours.Vitesse.ToString("0.00 " & Unite)

    End Sub
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
        ' The panel centre is the anchor the offset is measured from, the same origin P_MouseMove
        ' uses.
        mMark.Draw(e.Graphics, mTrace, CInt(P.Width / 2), CInt(P.Height / 2))
    End Sub

    ''' <summary>
    ''' The spinners give the note's offset from its point.
    ''' </summary>
    Private Sub OffsetY_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Lock Then Exit Sub
        mMark.mPositionRelative = New Point(CInt(OffsetX.Value), CInt(OffsetY.Value))
        P.Invalidate()
    End Sub

    ''' <summary>
    ''' A left drag in the preview places the note relative to its point, drawn at the centre.
    ''' </summary>
    Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If Lock OrElse e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
        ' The mouse position becomes an offset from the centre, clamped to the spinner range: on a
        ' 200-pixel-wide panel, x = 150 gives 50. Setting Value raises ValueChanged, which stores
        ' the offset and redraws.
        OffsetX.Value = Math.Max(OffsetX.Minimum, Math.Min(OffsetX.Maximum, CDec(e.X - P.Width \ 2)))
        OffsetY.Value = Math.Max(OffsetY.Minimum, Math.Min(OffsetY.Maximum, CDec(e.Y - P.Height \ 2)))
    End Sub

    Private Sub ListeMacro_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeMacro.SelectedIndexChanged
        If Lock Then Return
        ' Index 0 (the blank entry) and -1 (nothing selected) add nothing.
        If ListeMacro.SelectedIndex > 0 Then
            ' Appending to Texte raises TextChanged, which copies the new macro text into the
            ' annotation and redraws.
            Me.Texte.Text &= "&" & mListeSeries(ListeMacro.SelectedIndex - 1).Nom.ToLower
        End If
    End Sub
End Class
End Namespace
