' Dialog that sets up the annotations placed along a GPS trace and turns the trace into tables of
' intervals. Both constructors store a trace and one annotation group in mTrace and mMarks, and
' the handlers edit that group. Load fills the controls, then clears Lock. Each later control
' event writes its value back to the group and every note in it, and repaints panel P with a
' sample note. The interval buttons instead add a new table to the trace's parent and redraw it.
Option Strict On
Option Explicit On 
Imports Selrazo.Windows.Forms

Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Graphes
Imports Selrazo.Utilities.Math
Imports System.Windows.Forms

Imports Selrazo.Config

Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Utilities.Tableaux
Imports Selrazo.Utilities.Serie

Namespace Formes.Dessin.Traces
Public Class MarkTraceGPS
    Inherits MyToolBoxStyle
  ''' <summary>
  ''' Trace being edited; it is used for the preview, the position series and the interval tables.
  ''' </summary>
  Public mTrace As MyTraceGPS
  ''' <summary>
  ''' Annotation group holding the shared settings (text, bullet, offset), with the individual notes
  ''' reached by index.
  ''' </summary>
  Public mMarks As MyAnnotations
  ''' <summary>
  ''' Position series offered as macros; entry i here is entry i + 1 of ListeMacro.
  ''' </summary>
  Private mListeSeries As List(Of MySerie)
  ''' <summary>
  ''' Starts True so that Load can set the spinners and text box without their change handlers
  ''' writing back. It is also raised around programmatic sets of Texte.
  ''' </summary>
  Private Lock As Boolean = True

  Public Sub New(ByVal Trace As MyTraceGPS, ByVal Marks As MyAnnotations)

    ' Cet appel de procédure est requis par le concepteur.
    InitializeComponent()


    ' Edits what Clone returns, then points the group's oP at that trace so the group and trace
    ' stay paired.
    mTrace = CType(Trace.Clone, MyTraceGPS)
    mMarks = CType(Marks.Clone, MyAnnotations)
    mMarks.oP = mTrace

    AddHandler OffsetY.ValueChanged, AddressOf OffsetY_ValueChanged
    AddHandler OffsetX.ValueChanged, AddressOf OffsetY_ValueChanged
  End Sub
  Public Sub New(ByVal Trace As MyTraceGPS)
    ' Cet appel de procédure est requis par le concepteur.
    InitializeComponent()

    ' With a Nothing trace, both mTrace and mMarks stay Nothing, and Load would then fail on
    ' mMarks.
    If Trace IsNot Nothing Then
      mTrace = CType(Trace.Clone, MyTraceGPS)
      ' Takes the trace's first annotation group. If the trace has none, it creates one, links it
      ' and registers it in mListeMarks.
      If mTrace.mListeMarks.Count = 0 Then
        mMarks = New MyAnnotations
        mMarks.oP = mTrace
        mTrace.mListeMarks.Add(mMarks)
      Else
        mMarks = mTrace.mListeMarks.Item(0)
      End If
    End If

    ' Both spinners share one handler, which rebuilds the whole offset from both values.
    AddHandler OffsetY.ValueChanged, AddressOf OffsetY_ValueChanged
    AddHandler OffsetX.ValueChanged, AddressOf OffsetY_ValueChanged
  End Sub

  Private Sub MarkTraceGPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.FormClosing

  End Sub
  Private Sub MarkTraceGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    Texte.Text = mMarks.mMacroTexte

    ListeMacro.Items.Clear()
    ' A blank first entry means "no macro". Its index 0 is ignored by
    ' ListeMacro_SelectedIndexChanged.
    ListeMacro.Items.Add("")
    ' Series are read at the last index of mOp, the same index the preview note uses.
    mListeSeries = mTrace.GetListeInfosPosition(CType(mTrace.mOp, ArrayList).Count - 1)
    For i As Integer = 0 To mListeSeries.Count - 1
      ListeMacro.Items.Add(mListeSeries(i).Label)
    Next

    ' Setting a NumericUpDown value outside its Minimum..Maximum throws. The exception is
    ' swallowed, so the spinner keeps its designer value.
    Try
      OffsetX.Value = CType(mMarks.mOffset.X, Decimal)
    Catch ex As Exception

    End Try
    Try
      OffsetY.Value = CType(mMarks.mOffset.Y, Decimal)
    Catch ex As Exception

    End Try
    PasX.Text = "1"
    mPasPics.Text = "1"
    ' Without speed data, the time-step box and the two time-interval buttons (Button3, Button7)
    ' are disabled.
    If mTrace.InfosParcours.HasVitesse = False Then
      PasY.Enabled = False
      Button3.Enabled = False
      Button7.Enabled = False
    Else
      PasY.Text = "00:04:00"
    End If

    ' Only from here on do control events update mMarks.
    Lock = False
  End Sub
  Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.OK
  End Sub

#Region "Autres..."
  Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
  End Sub

#End Region
  Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
    ' Paints a single sample note, built from the group's properties, at the trace's last point,
    ' centred in P.
    Dim nMark As New MyAnnotation
    nMark.GetProprietesFrom(mMarks)
    nMark.oParent = mMarks
    nMark.mIndex = CType(mTrace.mOp, ArrayList).Count - 1
    nMark.Draw(e.Graphics, mTrace, CInt(P.Width / 2), CInt(P.Height / 2))
  End Sub
  Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
    ' Copies the common offset into each note's relative position, overwriting any position set
    ' per note.
    For i As Integer = 0 To mMarks.Count - 1
      mMarks(i).mPositionRelative = mMarks.mOffset
    Next
  End Sub

  

  Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
    ' A False return from SetProprietes is taken as a cancel, leaving the group unchanged.
    ' Otherwise the chosen text name and macro text go to the group and every note.
    Dim T As New MyTexte(mMarks.mTexte)
    If T Is Nothing Then Exit Sub
    T.MacroTexte = mMarks.mMacroTexte
    If T.SetProprietes(False, False) = False Then Exit Sub
    mMarks.mTexte = T.Nom
    mMarks.mMacroTexte = T.MacroTexte
    For i As Integer = 0 To mMarks.Count - 1
      mMarks(i).mTexte = T.Nom
      mMarks(i).mMacrotexte = T.MacroTexte
    Next
    Me.P.Invalidate()
  End Sub

  Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
    Dim PC As New Selrazo.Utilities.Dessin.MyPuce(mMarks.mPuce)
    If PC Is Nothing Then Exit Sub
    ' Same pattern as the text button: when accepted, the bullet name is pushed to the group and
    ' to each note.
    If PC.SetProprietes = False Then Exit Sub
    mMarks.mPuce = PC.Nom
    For i As Integer = 0 To mMarks.Count - 1
      mMarks(i).mPuce = PC.Nom
    Next

    P.Invalidate()

  End Sub


  Private Sub BSpline_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BSpline.Click
    Dim l As Double = 1
    Double.TryParse(PasX.Text, l)
    ' Regenerates the notes at a distance step read from PasX. Lock stops the refreshed Texte from
    ' being pushed back to the notes.
    mMarks.SetAutomatiquePasDistance(l)
    Lock = True
    Texte.Text = mMarks.mMacroTexte
    Lock = False
    P.Invalidate()
    MsgBox("Le nombre d'annotations est : " & mMarks.Count.ToString, MsgBoxStyle.Information, "Annotations")

  End Sub

  Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
    Dim t As System.TimeSpan
    t = New TimeSpan
    Dim Pas As Double
    System.TimeSpan.TryParse("00:04", t)
    ' A failed TryParse leaves t at zero, so the "00:04" fallback (4 minutes) is parsed again.
    If Not System.TimeSpan.TryParse(PasY.Text, t) Then System.TimeSpan.TryParse("00:04", t)
    ' Converts the duration to days, with 86400 × 10^7 ticks per day. For example, "00:04:00"
    ' gives 2.4e9 / 8.64e11 ≈ 0.00278 day. The floor is 1e-7 s expressed in days.
    Pas = System.Math.Max(0.0000001 / 86400, t.Ticks / (10000000L * 60 * 60 * 24))
    mMarks.SetAutomatiquePasTemporel(Pas)
    Lock = True
    Texte.Text = mMarks.mMacroTexte
    Lock = False
    P.Invalidate()
    MsgBox("Le nombre d'annotations est : " & mMarks.Count.ToString, MsgBoxStyle.Information, "Annotations")

  End Sub

  Private Sub Button12_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button12.Click
    Dim l As Double = 1
    Double.TryParse(mPasPics.Text, l)
    ' The peak and minimum buttons for altitude and speed all read their parameter from mPasPics.
    mMarks.SetAutomatiquePicsAltitude(l)
    Lock = True
    Texte.Text = mMarks.mMacroTexte
    Lock = False
    P.Invalidate()
    MsgBox("Le nombre d'annotations est : " & mMarks.Count.ToString, MsgBoxStyle.Information, "Annotations")

  End Sub
  Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
    Dim l As Double = 1
    Double.TryParse(mPasPics.Text, l)
    mMarks.SetAutomatiqueMinimumsAltitude(l)
    Lock = True
    Texte.Text = mMarks.mMacroTexte
    Lock = False
    P.Invalidate()
    MsgBox("Le nombre d'annotations est : " & mMarks.Count.ToString, MsgBoxStyle.Information, "Annotations")

  End Sub

  Private Sub Button15_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button15.Click
    Dim l As Double = 1
    Double.TryParse(mPasPics.Text, l)
    mMarks.SetAutomatiquePicsVitesse(l)
    Lock = True
    Texte.Text = mMarks.mMacroTexte
    Lock = False
    P.Invalidate()
    MsgBox("Le nombre d'annotations est : " & mMarks.Count.ToString, MsgBoxStyle.Information, "Annotations")
  End Sub

  Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
    Dim l As Double = 1
    Double.TryParse(mPasPics.Text, l)
    mMarks.SetAutomatiqueMinimumsVitesse(l)
    Lock = True
    Texte.Text = mMarks.mMacroTexte
    Lock = False
    P.Invalidate()
  End Sub

  Private Sub Texte_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Texte.TextChanged
    If Lock Then Return
    ' Typed text becomes the macro text of the group and of every note, then the preview is
    ' redrawn.
    mMarks.mMacroTexte = Texte.Text
    For i As Integer = 0 To mMarks.Count - 1
      mMarks(i).mMacrotexte = mMarks.mMacroTexte
    Next
    P.Invalidate()
  End Sub

  ''' <summary>
  ''' The spinners give the common offset of the notes from their points; Button4 applies it to
  ''' every note.
  ''' </summary>
  Private Sub OffsetY_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    If Lock Then Return
    mMarks.mOffset = New Point(CInt(OffsetX.Value), CInt(OffsetY.Value))
    P.Invalidate()
  End Sub

  Private Sub ListeMacro_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListeMacro.SelectedIndexChanged
    If Lock Then Return
    If ListeMacro.SelectedIndex > 0 Then
      ' Appends "&" plus the lower-cased series name. Texte's TextChanged handler then spreads the
      ' new text to the notes.
      Texte.Text &= "&" & mListeSeries(ListeMacro.SelectedIndex - 1).Nom.ToLower
    End If
  End Sub

  Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click

    Dim intervalle As Double = 1
    Double.TryParse(Me.PasX.Text, intervalle)
    ' Builds series at the PasX distance step, with time as the second quantity. The result
    ' becomes a new table on the trace's parent.
    Dim serie As MySeries = mTrace.GetSeriesIntervalle(intervalle, "DISTANCE", "TEMPS")
    Dim t As New MyTableau
    t.mTexteTitre.MacroTexte = "Intervalles " & Me.PasX.Text.Replace(",", "_")
    ' A free table ID is requested from the title, and commas in the step are shown as underscores
    ' in it. The table is added before its data source is set and it is redrawn.
    t.ID = mTrace.oParent.oC.Tableaux.GetFreeID(t.mTexteTitre.MacroTexte)
    mTrace.oParent.oC.Tableaux.Add(t)
    t.InitDatasource(serie, True)
    mTrace.oParent.oC.RedrawTableaux(t.ID)
    mTrace.oParent.oC.RedrawBMPFinal()
    mTrace.oParent.oC.Invalidate()


  End Sub

  Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
    Dim t As System.TimeSpan
    t = New TimeSpan
    Dim Pas As Double
    System.TimeSpan.TryParse("00:04", t)
    If Not System.TimeSpan.TryParse(Me.PasY.Text, t) Then System.TimeSpan.TryParse("00:04", t)
    Pas = System.Math.Max(0.0000001 / 86400, t.Ticks / (10000000L * 60 * 60 * 24))
    ' Time-step counterpart of Button5: the step in days comes from PasY as in Button3, and colons
    ' become underscores in the title.
    Dim serie As MySeries = mTrace.GetSeriesIntervalle(Pas, "TEMPS", "DISTANCE")
    Dim tt As New MyTableau
    tt.mTexteTitre.MacroTexte = "Intervalles " & Me.PasY.Text.Replace(":", "_")
    tt.ID = mTrace.oParent.oC.Tableaux.GetFreeID(tt.mTexteTitre.MacroTexte)
    mTrace.oParent.oC.Tableaux.Add(tt)
    tt.InitDatasource(serie, True)
    mTrace.oParent.oC.RedrawTableaux(tt.ID)
    mTrace.oParent.oC.RedrawBMPFinal()
    mTrace.oParent.oC.Invalidate()


  End Sub

  Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
    Dim intervalle As Double = 1
    Double.TryParse(Me.PasX.Text, intervalle)
    ' The table is created only if ViewIntervalles returns True.
    If mTrace.ViewIntervalles(intervalle, "DISTANCE", "TEMPS") Then
      Me.Button5_Click(Nothing, Nothing)
    End If
  End Sub

  Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
    Dim t As System.TimeSpan
    t = New TimeSpan
    Dim Pas As Double
    System.TimeSpan.TryParse("00:04", t)
    System.TimeSpan.TryParse(Me.PasY.Text, t)
    ' Same conversion to days as Button3. Button7 is called only when ViewIntervalles returns
    ' True.
    Pas = System.Math.Max(0.0000001 / 86400, t.Ticks / (10000000L * 60 * 60 * 24))
    If mTrace.ViewIntervalles(Pas, "TEMPS", "DISTANCE") Then
      Me.Button7_Click(Nothing, Nothing)
    End If
  End Sub
End Class
End Namespace
