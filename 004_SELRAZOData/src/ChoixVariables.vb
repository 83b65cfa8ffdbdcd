' Dialog wrapping the MmtSelect control to choose variables of a table. The constructor stores the
' table and the preselected list, Load hands both to the control, and SelectedVariables exposes
' the control's list once the dialog is closed.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Editeur
Imports Selrazo.Matrice

Imports ADODB
Imports Selrazo.Windows.Forms
Public Class ChoixVariables
	Public mTa As MyTable
	Public mArraySelected As ArrayList
	Public Sub New(ByVal Ta As MyTable, ByVal ArraySelected As ArrayList)
		MyBase.New()

		'Cet appel est requis par le concepteur Windows Form.
		InitializeComponent()
		mTa = Ta
		mArraySelected = ArraySelected
	End Sub

#Region " Init "
	''' <summary>
	''' Load runs after the constructor, so mTa must already be set. Its mVariables is read here.
	''' </summary>
	Private Sub ChoixVars_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		MmtSelect.Variables = mTa.mVariables
		MmtSelect.VariablesSelectionnees = mArraySelected
	End Sub
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		' OK yields DialogResult.OK only when at least one variable is selected, and Cancel
		' otherwise. The caller therefore never gets OK with an empty list.
		If MmtSelect.VariablesSelectionnees.Count > 0 Then
			DialogResult = System.Windows.Forms.DialogResult.OK
		Else
			DialogResult = System.Windows.Forms.DialogResult.Cancel
		End If
	End Sub
	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
		DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub
#End Region
	''' <summary>
	''' Reads and writes the control's list directly, so it reflects whatever the user changed in
	''' MmtSelect.
	''' </summary>
	Public Property SelectedVariables() As ArrayList
		Get
			Return MmtSelect.VariablesSelectionnees
		End Get
		Set(ByVal Value As ArrayList)
			MmtSelect.VariablesSelectionnees = Value
		End Set
	End Property

End Class
