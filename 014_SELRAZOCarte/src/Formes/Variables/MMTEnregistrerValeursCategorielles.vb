' Dialog for choosing a variable to save values into: the user picks a name from a list filled
' from the variable collection passed in, or creates a new variable through AjouterVariable. OK
' closes the dialog only when a new variable was created or the list text names an existing
' variable.
Imports Selrazo
Imports Selrazo.Utilities
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms

Namespace Formes.Variables
Public Class MMTEnregistrerValeursCategorielles
    Inherits MyToolBoxStyle

    Public mVs As MyVariables
    Public mV As MyVariable

    Public Sub New(ByVal Vars As MyVariables)
        MyBase.New()

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If Not Vars Is Nothing Then
            mVs = Vars.Clone
        End If

    End Sub


    Private Sub MMTEnregistrerValeursCategorielles_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListVar.Items.Clear()
        If Not mVs Is Nothing Then
            Dim i As Integer
            For i = 0 To mVs.Count - 1
                ' Items are added in collection order, so a list index matches an index in mVs.
                ListVar.Items.Add(mVs.Item(i).Nom)
            Next
        End If
    End Sub

    Private Sub ListVar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListVar.SelectedIndexChanged
        ' Picking an entry drops any variable created with Button3, so OK then depends on the
        ' selected name.
        mV = Nothing
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim F As New AjouterVariable(mVs, False)
        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' If that dialog is cancelled, mV keeps its previous value.
            mV = F.GetVariable
        End If
        F.Dispose()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Because of OrElse, VariableExiste is checked only when no variable was created;
        ' otherwise a message shows and the dialog stays open.
        If mV Is Nothing = False OrElse mVs.VariableExiste(ListVar.Text) = True Then Me.DialogResult = System.Windows.Forms.DialogResult.OK Else MsgBox("Vous devez sélectionner une variable ou en créer une nouvelle.", MsgBoxStyle.Information, "Enregistrement de valeurs")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
