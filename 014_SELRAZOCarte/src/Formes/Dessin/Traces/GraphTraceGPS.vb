' Dialog that edits one graph of a GPS trace, reached through mGraph, in place. Load copies the
' graph's settings into the controls while Lock is set, so the change handlers ignore the filling
' and only user edits are written back. Each handler parses its controls into mGraph, then
' RefreshGraph renders a bitmap that P_Paint draws along with the mouse overlays. Editing with the
' mouse writes the text boxes, which fire the same TextChanged handler. HasAncrageChanged is
' raised on size, anchor or stacking changes for whoever opened the dialog.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Traces
Imports Selrazo.Graph
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Base.Divers


Namespace Formes.Dessin.Traces
Public Class GraphTraceGPS
	Inherits Selrazo.Windows.Forms.MyToolBoxStyle

	Public mGraph As MyTraceGraph
	Public HasAncrageChanged As Boolean
	Public mTrace As MyTraceGPS
	Public IsNewGraph As Boolean
	Dim Lock As Boolean

	Private mBMPGraph As Bitmap

	Public Sub New()
		InitializeComponent()
		' The panel's mouse events are wired here rather than through Handles clauses.
		AddHandler P.MouseDown, AddressOf P_MouseDown
		AddHandler P.MouseLeave, AddressOf P_MouseLeave
		AddHandler P.MouseMove, AddressOf P_MouseMove
		AddHandler P.MouseUp, AddressOf P_MouseUp
	End Sub

	''' <summary>
	''' Graph is one of Trace's graphs, edited in place; IsNew asks for the duplicate check.
	''' </summary>
	Public Sub New(ByVal Trace As MyTraceGPS, ByVal Graph As MyTraceGraph, ByVal IsNew As Boolean)
		Me.New()
		mTrace = Trace
		mGraph = Graph
		IsNewGraph = IsNew
		' Stays set until Load ends, so no handler writes into the graph before the controls hold
		' its values.
		Lock = True
	End Sub

	Private Sub GraphTraceGPS_Disposed(ByVal sender As Object, ByVal e As System.EventArgs)
		If mBMPGraph IsNot Nothing Then mBMPGraph.Dispose()
	End Sub
	Private Sub InitListeVarY()
		mVarY.Items.Clear()
		' In interval mode the Y list offers interval-type labels, one per GraphIntervalleType
		' value; otherwise it offers the trace's series names. Setting Text here can raise
		' SelectedIndexChanged, so callers set Lock first.
		If mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
			For Each oGIT As GraphIntervalleType In [Enum].GetValues(GetType(GraphIntervalleType))
				mVarY.Items.Add(MyTraceGraph.GetLibelleIntervalleType(oGIT))
			Next
			mVarY.Text = MyTraceGraph.GetLibelleIntervalleType(mGraph.mIntervalleType)
		Else
			Dim mListe As List(Of String) = mTrace.mAttributeSeries.mSeries.GetListeSeries
			For nI As Integer = 0 To mListe.Count - 1
				mVarY.Items.Add(mListe(nI))
			Next
			mVarY.Text = mGraph.mVarY
		End If
	End Sub
	Private Sub GraphTraceGPS_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
		Lock = True
		VInterDistance.Text = mGraph.mIntervalleDistance.ToString
		' The interval is stored as an OLE date fraction of a day, so 0.0625 is shown as "01:30".
		VInterTemps.Text = DateTime.FromOADate(mGraph.mIntervalleTemps).ToString("HH:mm")
		Ancrage.Items.Clear()
		For Each oStr As String In [Enum].GetNames(GetType(Selrazo.Carte.Base.Divers.AncreEnum))
			Ancrage.Items.Add(oStr)
		Next
		Ancrage.Text = mGraph.mAncre.ToString
		mVarX.Items.Clear()
		Dim mListe As List(Of String) = mTrace.mAttributeSeries.mSeries.GetListeSeries
		For nI As Integer = 0 To mListe.Count - 1
			mVarX.Items.Add(mListe(nI))
		Next
		mVarX.Text = mGraph.mVarX
		InitListeVarY()
		IsInter.Checked = mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle
		PasX.Text = mGraph.mPasX.ToString
		PasY.Text = mGraph.mPasY.ToString
		MinX.Text = mGraph.mMinX.ToString
		MinY.Text = mGraph.mMinY.ToString
		MaxX.Text = mGraph.mMaxX.ToString
		MaxY.Text = mGraph.mMaxY.ToString
		VLiss.Text = mGraph.oP.mMinIntervalleTemps.ToString
		TLiss.Text = mGraph.oP.mMinIntervalleDistance.ToString
		ALiss.Text = mGraph.oP.mMinIntervalleDistanceAltitude.ToString
		BX.Text = mGraph.Bounds.X.ToString
		BY.Text = mGraph.Bounds.Y.ToString
		BW.Text = mGraph.Bounds.Width.ToString
		BH.Text = mGraph.Bounds.Height.ToString
		IsAffiche.Checked = mGraph.IsAffiche
		IsAutoAxe.Checked = mGraph.mIsAutoAxe
		' The number formats come from the attribute series; the boxes are disabled and only
		' display them.
		FY.Text = mGraph.oP.mAttributeSeries(mGraph.mVarY).mFormat
		FX.Text = mGraph.oP.mAttributeSeries(mGraph.mVarX).mFormat
		FX.Enabled = False
		FY.Enabled = False
		If mGraph.SerieX.IsDate Then
			' The interval count passed is range divided by step, capped at 20: a one-day range
			' (1.0) with an hourly step (1/24) gives 24, so 20 is used to pick the time step type
			' and its format.
			Dim mAPT As MyGraph.TypePasTime = mGraph.mGr.GetTypePasTime(mGraph.mMinX, mGraph.mMaxX, CInt(Math.Min((mGraph.mMaxX - mGraph.mMinX) / mGraph.mPasX, 20)))
			FX.Text = mGraph.mGr.GetFormatAutoTime(mAPT)
			' In manual mode the step is a day fraction and is shown as a time in that format; in
			' auto mode the box keeps the raw number, read as an interval count.
			If Not mGraph.mIsAutoAxe Then
				Dim oDAtex As DateTime = DateTime.FromOADate(mGraph.mPasX)
				PasX.Text = oDAtex.ToString(FX.Text)
			End If
		End If
		If mGraph.SerieY.IsDate Then
			Dim mAPT As MyGraph.TypePasTime = mGraph.mGr.GetTypePasTime(mGraph.mMinY, mGraph.mMaxY, CInt(Math.Min((mGraph.mMaxY - mGraph.mMinY) / mGraph.mPasY, 20)))
			FY.Text = mGraph.mGr.GetFormatAutoTime(mAPT)
			If Not mGraph.mIsAutoAxe Then
				Dim oDatey As DateTime = DateTime.FromOADate(mGraph.mPasY)
				PasY.Text = oDatey.ToString(FY.Text)
			End If
		End If
		If Not mGraph.mIsAutoAxe Then
			LPasX.Text = "Pas x"
			LPasY.Text = "Pas y"
		Else
			LPasX.Text = "N inter"
			LPasY.Text = "N inter"
		End If
		' A cached bitmap is copied rather than shared, so this form can dispose its own copy
		' without touching the graph's.
		If mGraph.mBMPGraph Is Nothing Then RefreshGraph() Else mBMPGraph = New Bitmap(mGraph.mBMPGraph)
		Lock = False
	End Sub
	Private Sub RefreshGraph()
		' Renders at the panel's current size; the image replaces the one P_Paint draws.
		mBMPGraph = mGraph.GetGraph(P.Width, P.Height, True)
		P.Invalidate()
	End Sub
	Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
		RefreshGraph()
	End Sub
	Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
		If IsInter.Checked Then mGraph.ViewIntervalles()
	End Sub
	Private Sub Intervalle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles VLiss.TextChanged, TLiss.TextChanged, ALiss.TextChanged
		If Lock Then Exit Sub
		' A failed parse sets the value to 0. SetAttributsData then recomputes the data, but the
		' graph is not redrawn until a refresh.
		Integer.TryParse(VLiss.Text, mGraph.oP.mMinIntervalleTemps)
		Integer.TryParse(TLiss.Text, mGraph.oP.mMinIntervalleDistance)
		Integer.TryParse(ALiss.Text, mGraph.oP.mMinIntervalleDistanceAltitude)
		mGraph.oP.SetAttributsData()
	End Sub
	Private Sub MinX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
	 MinX.TextChanged, MaxX.TextChanged, MinY.TextChanged, MaxY.TextChanged, _
	 BX.TextChanged, BY.TextChanged, BW.TextChanged, BH.TextChanged, PasX.TextChanged, PasY.TextChanged, VInterDistance.TextChanged, VInterTemps.TextChanged

		' Lock keeps this handler from running again while it works; every box is reread whichever
		' one changed.
		If Lock Then Exit Sub
		Lock = True

		If mGraph.SerieX.IsDate And Not IsAutoAxe.Checked Then
			Dim oTS As New TimeSpan
			TimeSpan.TryParse(PasX.Text, oTS)
			' A time step is converted from ticks to days, with one second (1/86400) as the floor:
			' "00:15" gives 9e9 ticks / 8.64e11 = 0.0104 day. An empty or invalid entry parses to
			' 0 ticks and becomes one second.
			mGraph.mPasX = Math.Max(1 / 24 / 60 / 60, oTS.Ticks / (24 * 60 * 60 * 10 ^ 7))
		Else
			' Uses the current culture; a failed parse leaves the step at 0.
			Double.TryParse(PasX.Text, mGraph.mPasX)
		End If
		If mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
			If mGraph.SerieX.IsDate() Then
				Dim oTS As New TimeSpan
				TimeSpan.TryParse(VInterTemps.Text, oTS)
				mGraph.mIntervalleTemps = Math.Max(1 / 24 / 60 / 60, oTS.Ticks / (24 * 60 * 60 * 10 ^ 7))
			Else
				Double.TryParse(VInterDistance.Text, mGraph.mIntervalleDistance)
			End If
		End If
		If mGraph.SerieY.IsDate And Not IsAutoAxe.Checked Then
			Dim oTS As New TimeSpan
			TimeSpan.TryParse(PasY.Text, oTS)
			mGraph.mPasY = Math.Max(1 / 24 / 60 / 60, oTS.Ticks / (24 * 60 * 60 * 10 ^ 7))
		Else
			Double.TryParse(PasY.Text, mGraph.mPasY)
		End If

		Double.TryParse(MinX.Text, mGraph.mMinX)
		Double.TryParse(MaxX.Text, mGraph.mMaxX)
		Double.TryParse(MinY.Text, mGraph.mMinY)
		Double.TryParse(MaxY.Text, mGraph.mMaxY)

		Integer.TryParse(VLiss.Text, mGraph.oP.mMinIntervalleTemps)
		Integer.TryParse(TLiss.Text, mGraph.oP.mMinIntervalleDistance)
		Integer.TryParse(ALiss.Text, mGraph.oP.mMinIntervalleDistanceAltitude)

		Dim mR As Rectangle = mGraph.Bounds
		Dim x As Double = mR.X
		Dim y As Double = mR.Y
		Dim w As Double = mR.Width
		Dim h As Double = mR.Height
		' The position is read from the boxes only for a floating anchor; otherwise the current X
		' and Y are kept and only the size is taken.
		If mGraph.mAncre = AncreEnum.Flottant Then
			Double.TryParse(BX.Text, x)
			Double.TryParse(BY.Text, y)
		End If
		Double.TryParse(BW.Text, w)
		Double.TryParse(BH.Text, h)
		' CInt rounds to the nearest integer, with halves going to even, so a width of 120.5
		' becomes 120.
		Dim oNewR As New Rectangle(CInt(x), CInt(y), CInt(w), CInt(h))
		' Bounds are written and the flag raised only on a real change; nothing is redrawn here.
		If Not mR.Equals(oNewR) Then
			mGraph.Bounds = oNewR
			HasAncrageChanged = True
		End If
		Lock = False
	End Sub
	Private Sub BSpline_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BSpline.Click
		' Each style button opens an editor seeded with the current style name; when SetProprietes
		' returns True the chosen name is stored and the graph redrawn.
		Dim mG As New MySpline(mGraph.mSpline)
		If mG IsNot Nothing AndAlso mG.SetProprietes Then
			mGraph.mSpline = mG.Nom
			RefreshGraph()
		End If
	End Sub
	Private Sub BAxe_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BAxe.Click
		Dim mG As New MyAbscisse(mGraph.mBord)
		If mG IsNot Nothing AndAlso mG.SetProprietes Then
			mGraph.mBord = mG.Nom
			RefreshGraph()
		End If
	End Sub
	Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
		Dim mG As New MyCadre(mGraph.mGr, mGraph.mCadre)
		If mG IsNot Nothing AndAlso mG.SetProprietes Then
			mGraph.mCadre = mG.Nom
			RefreshGraph()
		End If
	End Sub
	Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
		Dim mG As New MyLabelOrdonnee(mGraph.mTexteGauche)
		If mG IsNot Nothing AndAlso mG.SetProprietes Then
			mGraph.mTexteGauche = mG.Nom
			RefreshGraph()
		End If
	End Sub
	Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
		Dim mG As New MyLabelAbscisse(mGraph.mTexteBas)
		If mG IsNot Nothing AndAlso mG.SetProprietes Then
			mGraph.mTexteBas = mG.Nom
			RefreshGraph()
		End If
	End Sub
	Private Sub Button7_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button7.Click
		Dim mG As New MyLabelTitre(mGraph.mTexteTitre)
		If mG IsNot Nothing AndAlso mG.SetProprietes Then
			' The title name is stored only if NomExist accepts it.
			If MyLabelTitre.NomExist(mG.Nom) Then
				mGraph.mTexteTitre = mG.Nom
				RefreshGraph()
			End If
		End If
	End Sub
	Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
		' Bar styles apply only to interval graphs; otherwise the button does nothing.
		If mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
			Dim mG As New MyBarre(mGraph.mBarre)
			If mG IsNot Nothing AndAlso mG.SetProprietes Then
				If MyBarre.NomExist(mG.Nom) Then
					mGraph.mBarre = mG.Nom
					RefreshGraph()
				End If
			End If
		End If
	End Sub
	Private Sub IsAutoAxe_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsAutoAxe.CheckedChanged
		If Lock Then Exit Sub
		mGraph.mIsAutoAxe = IsAutoAxe.Checked
		' Switching modes changes what the step boxes mean, so their labels change too; their
		' values are reread at the next edit.
		If Not mGraph.mIsAutoAxe Then
			LPasX.Text = "Pas x"
			LPasY.Text = "Pas y"
		Else
			LPasX.Text = "N inter"
			LPasY.Text = "N inter"
		End If
		RefreshGraph()
	End Sub
	Private Sub IsAffiche_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsAffiche.CheckedChanged
		If Lock Then Exit Sub
		' Display visibility is stored without a redraw.
		mGraph.IsAffiche = IsAffiche.Checked
	End Sub
	Private Sub IsInter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsInter.CheckedChanged
		If Lock Then Exit Sub
		If IsInter.Checked Then
			mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle
		Else
			mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Normal
		End If
		' The Y list is rebuilt under Lock so its Text change cannot trigger the variable handler
		' too early. That handler is then called with IsInter as sender, so it also rereads the
		' interval value.
		Lock = True
		InitListeVarY()
		Lock = False
		mVarX_SelectedIndexChanged(sender, e)
	End Sub
	Private Sub mVarX_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mVarX.SelectedIndexChanged, mVarY.SelectedIndexChanged
		If Lock Then Exit Sub
		mGraph.mVarX = mVarX.Text
		' Y is read as an interval-type label or a series name depending on the graph type.
		If mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
			mGraph.mIntervalleType = MyTraceGraph.GetIntervalleTypeFromLibelle(mVarY.Text)
		Else
			mGraph.mVarY = mVarY.Text
		End If
		' Axis limits are recomputed for the new variables and written back under Lock, so the box
		' changes do not write back again.
		mGraph.InitialiseBounds()
		Lock = True
		MinX.Text = mGraph.mMinX.ToString
		MinY.Text = mGraph.mMinY.ToString
		MaxX.Text = mGraph.mMaxX.ToString
		MaxY.Text = mGraph.mMaxY.ToString

		' A date X step in manual mode is re-read as a time, whichever list changed. Otherwise
		' it is re-read as a plain number.
		If mGraph.SerieX.IsDate And Not IsAutoAxe.Checked Then
			Dim oTS As New TimeSpan
			TimeSpan.TryParse(PasX.Text, oTS)
			mGraph.mPasX = Math.Max(1 / 24 / 60 / 60, oTS.Ticks / (24 * 60 * 60 * 10 ^ 7))
		Else
			Double.TryParse(PasX.Text, mGraph.mPasX)
		End If
		' The interval value is reread only when X or the graph type changed, not when only Y
		' changed.
		If (sender Is mVarX Or sender Is IsInter) And mGraph.mTypeGraph = MyTraceGraph.TypeGraph.Intervalle Then
			If mGraph.SerieX.IsDate Then
				Dim oTS As New TimeSpan
				TimeSpan.TryParse(VInterTemps.Text, oTS)
				mGraph.mIntervalleTemps = Math.Max(1 / 24 / 60 / 60, oTS.Ticks / (24 * 60 * 60 * 10 ^ 7))
			Else
				Double.TryParse(VInterDistance.Text, mGraph.mIntervalleDistance)
			End If
		End If
		If mGraph.SerieY.IsDate And Not IsAutoAxe.Checked Then
			Dim oTS As New TimeSpan
			TimeSpan.TryParse(PasY.Text, oTS)
			mGraph.mPasY = Math.Max(1 / 24 / 60 / 60, oTS.Ticks / (24 * 60 * 60 * 10 ^ 7))
		Else
			Double.TryParse(PasY.Text, mGraph.mPasY)
		End If
		RefreshGraph()
		Lock = False
	End Sub
	Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
		mTrace.mAttributeSeries.View()
	End Sub
	Private Sub Ancrage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Ancrage.SelectedIndexChanged
		If Lock Then Exit Sub
		' Case is ignored; on failure TryParse stores the enum's default value.
		[Enum].TryParse(Ancrage.Text, True, mGraph.mAncre)
		If mGraph.mAncre = AncreEnum.Flottant Then
			BX.Enabled = True
			BY.Enabled = True
		Else
			' For a fixed anchor the current rectangle is passed through the Bounds setter again
			' under the new anchor, and the position boxes are locked.
			mGraph.Bounds = mGraph.Bounds
			BX.Enabled = False
			BY.Enabled = False
		End If
		' Anchoring is recomputed for everything the dock manager handles, not just this graph.
		mTrace.oParent.oC.DockManager.RecalculAncrage()
		HasAncrageChanged = True
	End Sub
	Public Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles P.Paint
		If mBMPGraph IsNot Nothing Then
			e.Graphics.DrawImage(mBMPGraph, 0, 0)
			' The drag rectangle is drawn as a translucent goldenrod fill with a violet border.
			If RBounds.Width > 0 And RBounds.Height > 0 Then
				Dim oCoul As Color = MyColor.OpacityColor(Color.PaleGoldenrod, 50)
				Dim oSB As New SolidBrush(oCoul)
				e.Graphics.FillRectangle(oSB, RBounds)
				oSB.Dispose()
				Dim oP As New Pen(Color.Violet, 2)
				e.Graphics.DrawRectangle(oP, RBounds)
				oP.Dispose()
			End If
			' MargeGaucheDroite.X is the left margin and MargeHautBas holds the top (X) and bottom
			' (Y) margins. From the left margin to the pointer, the plot area is shaded gray with
			' a vertical line at the pointer; Point.Empty, set on leave, hides it.
			If mPointDist.X > mGraph.mGr.MargeGaucheDroite.X Then
				Dim [oR] As New Rectangle(mGraph.mGr.MargeGaucheDroite.X, mGraph.mGr.MargeHautBas.X, mPointDist.X - mGraph.mGr.MargeGaucheDroite.X, P.Height - mGraph.mGr.MargeHautBas.X - mGraph.mGr.MargeHautBas.Y)
				Dim oCoul As Color = MyColor.OpacityColor(Color.Gray, 20)
				Dim oSB As New SolidBrush(oCoul)
				e.Graphics.FillRectangle(oSB, [oR])
				oSB.Dispose()
				Dim oP As New Pen(Color.Gray, 1)
				e.Graphics.DrawLine(oP, New Point(mPointDist.X, mGraph.mGr.MargeHautBas.X), New Point(mPointDist.X, P.Height - mGraph.mGr.MargeHautBas.Y))
				oP.Dispose()
			End If
		End If
	End Sub
	''' <summary>
	''' Without a button the pointer's distance is marked on the graph; a left drag draws the
	''' rectangle RBounds, whose range becomes the axes' minimum and maximum on release.
	''' </summary>
	Private Sub P_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		If e.Button <> System.Windows.Forms.MouseButtons.Left Then Exit Sub
		' Both corners start at the click point, so a click without movement leaves an empty
		' rectangle.
		mP1 = e.Location
		mP2 = e.Location
		RBounds = Rectangle.Empty
	End Sub
	Private Sub P_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		If e.Button = System.Windows.Forms.MouseButtons.Left Then
			mP2 = e.Location
			' Using min and max lets a drag go in any direction: from (200,50) to (100,150) gives
			' left 100, top 50, width and height 100.
			RBounds = Rectangle.FromLTRB(Math.Min(mP1.X, mP2.X), Math.Min(mP1.Y, mP2.Y), Math.Max(mP1.X, mP2.X), Math.Max(mP1.Y, mP2.Y))
		Else
			' Without a button pressed, only the distance marker follows the pointer.
			mPointDist = e.Location
		End If
		P.Invalidate()
	End Sub
	Private Sub P_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
		If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse mGraph.mGr Is Nothing Then Exit Sub
		If RBounds.Width > 0 And RBounds.Height > 0 Then
			' Pixel corners are converted to data coordinates, and min and max are taken in case
			' an axis runs backwards. Each box assignment fires MinX_TextChanged, so the graph's
			' limits are already updated when RefreshGraph runs.
			Dim BasGauche As PointF = mGraph.GetReelleCoordonnesFromGraph(RBounds.Left, RBounds.Bottom)
			Dim HautDroit As PointF = mGraph.GetReelleCoordonnesFromGraph(RBounds.Right, RBounds.Top)
			MinX.Text = Math.Min(BasGauche.X, HautDroit.X).ToString
			MaxX.Text = Math.Max(BasGauche.X, HautDroit.X).ToString
			MinY.Text = Math.Min(BasGauche.Y, HautDroit.Y).ToString
			MaxY.Text = Math.Max(BasGauche.Y, HautDroit.Y).ToString
			RefreshGraph()
		End If
		' The rectangle is cleared after every left release, so a plain click leaves the limits
		' unchanged.
		RBounds = Rectangle.Empty
		P.Invalidate()
	End Sub
	Private Sub P_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
		mPointDist = Point.Empty
		P.Invalidate()
	End Sub
	''' <summary>
	''' Drag rectangle in panel pixels, between the press point mP1 and the current point mP2;
	''' mPointDist is the pointer position used for the distance marker.
	''' </summary>
	Dim RBounds As Rectangle
	Public mPointDist As Point
	Public mP1 As Point
	Public mP2 As Point
	Private Sub Button9_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button9.Click
		' Stacking order is changed on the trace's graph entry with this graph's Id, through the
		' dock manager.
		mTrace.oParent.oC.DockManager.BringTofront(mTrace.mGraphs.Item(mGraph.Id))
		HasAncrageChanged = True
	End Sub
	Private Sub Button10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button10.Click
		mTrace.oParent.oC.DockManager.SendToBack(mTrace.mGraphs.Item(mGraph.Id))
		HasAncrageChanged = True
	End Sub
	Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
		' Setting DialogResult closes a modal dialog with OK; Fermer below closes it with Cancel.
		Me.DialogResult = System.Windows.Forms.DialogResult.OK
	End Sub
	Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
		DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub
	Private Overloads Function IsValide(ByVal CheckInter As Boolean) As Boolean
		' For a new normal graph, an X/Y pair that already exists in the trace is refused.
		If mTrace.mGraphs.GraphNormalExist(mVarX.Text, mVarY.Text) And Not IsInter.Checked And IsNewGraph Then
			MsgBox("Le graphique choisit est déjà activé, vous ne pouvez pas l'ajouter à nouveau", MsgBoxStyle.Information, "Graphiques")
			Return False
		End If
		If IsInter.Checked Then
			' In interval mode the interval box must parse as a time for a date X series, or as a
			' number otherwise.
			If mTrace.mAttributeSeries(mVarX.Text).IsDate Then
				Dim oTS As New TimeSpan
				If Not TimeSpan.TryParse(VInterTemps.Text, oTS) Then
					MsgBox("Vous devez définir un intervalle de temps valide", MsgBoxStyle.Information, "Graphiques")
					Return False
				End If
			Else
				Dim oLen As Double = 0
				' A comma is replaced by a point and parsed with the invariant culture, so "2,5"
				' and "2.5" both give 2.5.
				If Not Double.TryParse(VInterDistance.Text.Replace(",", "."), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, oLen) Then
					MsgBox("Vous devez définir un intervalle de distance valide", MsgBoxStyle.Information, "Graphiques")
					Return False
				End If
			End If
		End If
		Return True
	End Function
End Class
End Namespace
