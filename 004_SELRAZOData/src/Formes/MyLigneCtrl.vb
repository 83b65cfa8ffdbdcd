' A row editor that shows one value-editing control per variable in a list, stacked in Panel1,
' with a draggable splitter setting a shared width for the name column. ChargeLigne builds the
' controls and aligns the names to the widest one. WidthNomChange spreads any width change,
' whether it comes from a child control or from the splitter, to Label1 and every control. Valider
' writes edited texts back into the list by control position.
Imports Selrazo.Parseur

Namespace Formes
Public Class MyLigneCtrl
	Public mVars As MyVariablesArray
	Private IsLock As Boolean = True
	Public LockEventChargement As Boolean = False

#Region "Methodes : Evenements"

#End Region

#Region "Methodes : Chargement des données"

	Public Sub ChargeLigne(ByVal Vars As MyVariablesArray)
		If Vars Is Nothing Then Return

		mVars = Vars
		Panel1.Controls.Clear()
		' Each control docked to the top is placed above those added before it, so adding in
		' reverse puts item 0 at the top. Panel1 index j therefore maps to item Count-1-j.
		For i = mVars.Count - 1 To 0 Step -1
			Dim mv As MyVariable = mVars.Item(i)
			Dim Ctrl As New MyVariableValeurCtrl(mv, mv.Valeur, False)
			AddHandler Ctrl.WidthNomChange, AddressOf WidthNomChange
			Ctrl.Dock = DockStyle.Top
			Panel1.Controls.Add(Ctrl)
		Next

		Dim LargeurVar As Integer = GetLargeurVars()
		' A Nothing sender makes every control and Label1 take the widest measured name width.
		WidthNomChange(Nothing, LargeurVar)
		Panel1.AutoScroll = True


		Me.ResumeLayout()

	End Sub

	Private Sub WidthNomChange(ByVal Sender As Object, ByVal Width As Integer)
		Me.SuspendLayout()
		Panel1.AutoScroll = False
		' Label1 is kept 20 wider than the name column; when the splitter is the sender, Label1
		' already has its width.
		If Sender IsNot Label1 Then Label1.Width = Width + 20

		For i = 0 To If(mVars Is Nothing, -1, mVars.Count - 1)
			Dim mVar = mVars.Item(i)
			Dim Ctrl As MyVariableValeurCtrl = GetControlByNameVar(mVar.Nom)
			' The control that raised the change already has the new width, so it is skipped.
			If Ctrl IsNot Sender Then Ctrl.SetWidthNom(Width)
		Next
		Panel1.AutoScroll = True
		Me.ResumeLayout()
	End Sub


	Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableValeurCtrl
		For Each Ctrl As Control In Panel1.Controls
			If TypeOf Ctrl Is MyVariableValeurCtrl AndAlso CType(Ctrl, MyVariableValeurCtrl).mVar.Nom = Nom Then
				Return CType(Ctrl, MyVariableValeurCtrl)
			End If
		Next
		Return Nothing
	End Function

	''' <summary>
	''' Starts at 10 and keeps the widest name in each control's font, rounded by CInt; for example,
	''' 42.6 and 57.3 give 57.
	''' </summary>
	Private Function GetLargeurVars() As Integer
		Dim g As Graphics = CreateGraphics()
		Dim LargeurVar As Integer = 10
		For Each Ctrl As Control In Panel1.Controls
			If TypeOf Ctrl Is MyVariableValeurCtrl Then
				Dim Texte As String = CType(Ctrl, MyVariableValeurCtrl).mVar.Nom
				Dim Size As SizeF = g.MeasureString(Texte, CType(Ctrl, MyVariableValeurCtrl).Font)
				If Size.Width > LargeurVar Then LargeurVar = CInt(Size.Width)
			End If
		Next

		g.Dispose()

		Return LargeurVar

	End Function

	Public Sub Valider()
		For Each Ctrl As Control In Panel1.Controls
			' Only changed controls are committed and copied back.
			If TypeOf Ctrl Is MyVariableValeurCtrl AndAlso CType(Ctrl, MyVariableValeurCtrl).HasChange Then
				CType(Ctrl, MyVariableValeurCtrl).Valide()
				Dim Nom As String = CType(Ctrl, MyVariableValeurCtrl).mVar.Nom
				Dim Valeur As String = CType(Ctrl, MyVariableValeurCtrl).VValue.Text
				' Reverses the load order; with 3 items, control index 0 updates item 2.
				mVars.Item(mVars.Count - 1 - Panel1.Controls.IndexOf(Ctrl)).Valeur = Valeur
			End If
		Next

	End Sub

	Private Function GetIndiceVariable(ByVal Nom As String) As Integer
		For i = 0 To mVars.Count - 1
			If mVars.Item(i).Nom = Nom Then Return i
		Next
		Return Nothing
	End Function

	Private Function HasChanges() As Boolean
		For Each Ctrl As Control In Panel1.Controls
			' True as soon as any control reports a change.
			If TypeOf Ctrl Is MyVariableValeurCtrl AndAlso CType(Ctrl, MyVariableValeurCtrl).HasChange Then
				Return True
			End If
		Next
		Return False
	End Function
#End Region

#Region "Methodes : Mouvement du splitter"

	Private Sub DeplacementSplitterDebut(ByVal x As Integer, ByVal y As Integer)

	End Sub

	Private Sub DeplacementSplitterEnCours(ByVal x As Integer, ByVal y As Integer)
		' e.X is relative to the splitter, so adding its left edge gives the new label width; the
		' name column gets that width minus 20.
		Label1.Width = Splitter.Location.X + x
		WidthNomChange(Label1, Label1.Width - 20)
	End Sub

	Private Sub DeplacementSplitterFin(ByVal x As Integer, ByVal y As Integer)
		DeplacementSplitterEnCours(x, y)
		WidthNomChange(Label1, Label1.Width - 20)
	End Sub
#End Region

#Region "Methodes : Evenements"
	Private Sub Splitter_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseDown
		If e.Button = MouseButtons.Left Then
			DeplacementSplitterDebut(e.X, e.Y)
		End If
	End Sub

	Private Sub Splitter_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseEnter
		Cursor = Cursors.SizeWE
	End Sub

	Private Sub Splitter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Splitter.MouseLeave
		Cursor = Cursors.Default
	End Sub

	Private Sub Splitter_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseMove
		If e.Button = MouseButtons.Left Then
			DeplacementSplitterEnCours(e.X, e.Y)
		End If
	End Sub

	Private Sub Splitter_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Splitter.MouseUp
		If e.Button = MouseButtons.Left Then
			DeplacementSplitterFin(e.X, e.Y)
		End If
	End Sub
#End Region

End Class
End Namespace
