' Dialog for picking one variable by name and editing its value. The names come from a MyVariables
' collection, either passed directly or taken from a table's VariablesAttributs. Choosing a name
' copies that variable into mV and fills the detail fields. Edits in Valeur go to that copy. The
' OK button only closes the dialog when the entered name resolves to a variable.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms

Public Class ValeurVariable
	Inherits Windows.Forms.MyToolBoxStyle

	''' <summary>
	''' Holds a clone of the chosen variable, so value edits never touch the entry in mVs.
	''' </summary>
	Public mV As MyVariable
	Private mVs As MyVariables
	Private mTA As MyTable

	Public Sub New(ByVal TA As MyTable)
		MyBase.New()

		'Cet appel est requis par le concepteur.
		InitializeComponent()

		'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
		mTA = TA
		mVs = TA.VariablesAttributs
	End Sub

	Public Sub New(ByVal Vs As MyVariables)
		MyBase.New()

		'Cet appel est requis par le concepteur.
		InitializeComponent()

		'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
		mVs = Vs
	End Sub

	Private Sub ProprietesVariable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		' Without a table there is no structure to edit, so that button is hidden.
		If mTA Is Nothing Then btnStructure.Visible = False
		InitListes()
	End Sub

	Public Sub InitListes()
		Vars.Items.Clear()
		For i As Integer = 0 To mVs.Count - 1
			Vars.Items.Add(mVs.Item(i).Nom)
		Next
	End Sub

	Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub

	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		Dim V As MyVariable = mVs.Variable(Vars.Text)
		If Not V Is Nothing Then
			Me.DialogResult = System.Windows.Forms.DialogResult.OK
		Else
			' An unknown name leaves the dialog open.
			Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Data.18")
		End If

	End Sub

	Private Sub Vars_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Vars.SelectedIndexChanged
		Dim V As MyVariable = mVs.Variable(Vars.Text)
		If Not V Is Nothing Then SetVariable(V)
	End Sub

	Private Sub SetVariable(ByVal V As MyVariable)
		mV = V.Clone
		Label.Text = mV.Label
		F.Text = mV.mFormat
		T.Text = mV.mType.ToString
		L.Text = mV.Longueur.ToString
		If mV.Valeur <> Nothing Then
			Valeur.Text = mV.Valeur.ToString
		Else
			Valeur.Text = ""
		End If
	End Sub

	Private Sub Valeur_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Valeur.TextChanged
		' mV stays Nothing until a name is selected, so typing before that is ignored.
		If Not mV Is Nothing Then
			mV.Valeur = Valeur.Text
		End If
	End Sub

	Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnStructure.Click
		If Not mTA Is Nothing Then
			With New Formes.Variables.StructureTable(mTA)
				If .ShowDialog() = System.Windows.Forms.DialogResult.OK Then
					' Re-reads the table's variables after the structure dialog is accepted, then
					' rebuilds the name list.
					mVs = mTA.VariablesAttributs
					InitListes()
				End If
			End With
		End If
	End Sub
End Class
