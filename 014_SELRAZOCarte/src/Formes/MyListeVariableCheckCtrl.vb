' Lists a set of parsed variables as one MyVariableCheckCtrl per variable, stacked in Panel1, and
' raises its own Selected and CheckChanged events when a child raises its own. Open stores the
' variables and rebuilds the children. The selection and check handlers then walk the variables in
' order and find each child by variable name, so they rely on Open having loaded a child for every
' variable. When IsSingleChecked is set, checking any child unchecks all the others.
Imports System.Drawing
Imports System.ComponentModel
Imports Selrazo.Carte.Base.Variables
Imports Selrazo.Parseur

Namespace Formes
Partial Public Class MyListeVariableCheckCtrl
	Friend mVars As Parseur.MyVariables
	Private mIsSingleCheck As Boolean = False	'Un seul élément peut-être Checker
	Private IsLock As Boolean = True
	Public LockEventChargement As Boolean = False

	Public Event Selected(ByVal Sender As MyVariableCheckCtrl)
	Public Event CheckChanged(ByVal Sender As MyVariableCheckCtrl)

	Public Sub New()
		' Cet appel est requis par le concepteur.
		InitializeComponent()
		' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
	End Sub

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Visible), DefaultValue("False")> _
	Public Property IsSingleChecked() As Boolean
		Get
			Return mIsSingleCheck
		End Get
		Set(ByVal value As Boolean)
			mIsSingleCheck = value
		End Set
	End Property

	<DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)> _
	Public Property SelectedItem() As String
		Get
			' Returns the name of the first variable, in list order, whose IsSupplementaire flag
			' is set, or an empty string when nothing is loaded or no flag is set.
			If mVars IsNot Nothing Then
				Dim oVar As MyVariableCheckCtrl
				For Z As Integer = 0 To mVars.Count - 1
					Dim V As Selrazo.Parseur.MyVariable = mVars.Item(Z)
					oVar = GetControlByNameVar(V.Nom)
					If oVar.mVar.IsSupplementaire Then
						Return oVar.mVar.Nom
					End If
				Next
			End If
			Return ""
		End Get
		Set(ByVal value As String)
			' The name must match a loaded variable; the child is selected first, then SelectItem
			' unselects the rest and raises Selected.
			Dim oVar As MyVariableCheckCtrl = GetControlByNameVar(value)
			oVar.SelectItem()
			SelectItem(oVar)
		End Set
	End Property

	Private Sub StructureVars_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
		IsLock = False
	End Sub

	Public Sub Open(ByVal Vs As Parseur.MyVariables)
		mVars = Vs
		ChargeCtrl()
	End Sub

	Private Sub ChargeCtrl()
		' Old children are copied out before clearing, so their handlers can be detached and they
		' can be disposed once they are out of the panel.
		Dim Anciens(Panel1.Controls.Count - 1) As Control
		Panel1.Controls.CopyTo(Anciens, 0)
		Panel1.Controls.Clear()
		For Each Ctrl As Control In Anciens
			If TypeOf (Ctrl) Is MyVariableCheckCtrl Then
				Dim oAncien As MyVariableCheckCtrl = CType(Ctrl, MyVariableCheckCtrl)
				RemoveHandler oAncien.Selected, AddressOf SelectItem
				RemoveHandler oAncien.CheckChanged, AddressOf CheckChangedCtrl
				oAncien.Dispose()
			End If
		Next

		If mVars IsNot Nothing Then
			SuspendLayout()
			Panel1.AutoScroll = False
			Dim oVar As MyVariableCheckCtrl
			' Controls docked to the top stack in reverse order of adding, so the loop goes from
			' last to first. For A, B, C the adds are C, B, A, and A ends up at the top.
			For Z As Integer = mVars.Count - 1 To 0 Step -1
				Dim V As Selrazo.Parseur.MyVariable = mVars.Item(Z)
				'Creation spécifique pour les checkboxes
				oVar = New MyVariableCheckCtrl(V)
				AddHandler oVar.Selected, AddressOf SelectItem
				AddHandler oVar.CheckChanged, AddressOf CheckChangedCtrl
				oVar.Dock = DockStyle.Top
				Panel1.Controls.Add(oVar)
			Next
			Panel1.AutoScroll = True
			ResumeLayout()

			For Z As Integer = 0 To mVars.Count - 1
				Dim V As Selrazo.Parseur.MyVariable = mVars.Item(Z)
				oVar = GetControlByNameVar(V.Nom)
				oVar.Invalidate(True)
			Next

		End If
	End Sub

	Private Sub CheckChangedCtrl(ByVal Sender As MyVariableCheckCtrl)
		' Runs on every check change, even an uncheck, and clears any other checked child before
		' the event is raised.
		If mIsSingleCheck Then
			Dim oVar As MyVariableCheckCtrl
			For Z As Integer = 0 To mVars.Count - 1
				Dim V As Selrazo.Parseur.MyVariable = mVars.Item(Z)
				oVar = GetControlByNameVar(V.Nom)
				If oVar IsNot Sender Then
					If oVar.Checked Then
						oVar.Checked = False
						oVar.Invalidate(True)
					End If
				End If
			Next
		End If

		Sender.Invalidate(True)
		RaiseEvent CheckChanged(Sender)

	End Sub


	Private Sub SelectItem(ByVal Sender As MyVariableCheckCtrl)
		Dim oVar As MyVariableCheckCtrl
		For Z As Integer = 0 To mVars.Count - 1
			Dim V As Selrazo.Parseur.MyVariable = mVars.Item(Z)
			oVar = GetControlByNameVar(V.Nom)
			If oVar IsNot Sender Then
				oVar.UnSelectItem()
			End If
		Next
		RaiseEvent Selected(Sender)
	End Sub

	

	''' <summary>
	''' Scans the panel's children in collection order and returns the first with that variable
	''' name, or Nothing when none matches.
	''' </summary>
	Private Function GetControlByNameVar(ByVal Nom As String) As MyVariableCheckCtrl
		For Each Ctrl As Control In Panel1.Controls
			If TypeOf (Ctrl) Is MyVariableCheckCtrl Then
				If CType(Ctrl, MyVariableCheckCtrl).mVar.Nom = Nom Then
					Return Ctrl
				End If
			End If
		Next
		Return Nothing
	End Function


	Private Sub Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint
		Dim r As New Rectangle(0, 0, Panel1.Width, Panel1.Height)
		e.Graphics.FillRectangle(Brushes.White, r)
	End Sub

End Class
End Namespace
