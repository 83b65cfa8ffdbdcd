' The dialog builds its controls in code inside the base form's PanelControls, and its buttons
' only set DialogResult. Both answers stay in the Friend fields. Nothing here links the checkbox
' to the text box, so a label can still be typed while IsMissing is checked.
Namespace Formes.Variables
    ''' <summary>
    ''' Asks for the category to give the selected items: a label, or the missing value. The caller
    ''' reads Libelle and IsMissing after OK.
    ''' </summary>
    Public Class ValeurCategorielle
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' These fields are Friend so the caller can read them after ShowDialog returns.
        ''' </summary>
        Friend Libelle As New TextBox With {.Location = New Point(80, 8), .Size = New Size(190, 20)}
        Friend IsMissing As New CheckBox With {.Text = "Valeur manquante", .Location = New Point(8, 36), .AutoSize = True}
        Friend WithEvents OK As New Button With {.Text = "OK", .Location = New Point(104, 64), .Size = New Size(80, 24)}
        Friend WithEvents Annuler As New Button With {.Text = "Annuler", .Location = New Point(190, 64), .Size = New Size(80, 24)}

        Public Sub New()
            Name = "ValeurCategorielle"
            Text = "Valeur catégorielle"
            PanelControls.Controls.AddRange(New Control() {New Label With {.Text = "Catégorie", .Location = New Point(8, 10), .AutoSize = True}, Libelle, IsMissing, OK, Annuler})
        End Sub

        ''' <summary>
        ''' On a modal form, setting DialogResult closes it and returns that value from ShowDialog.
        ''' </summary>
        Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
            DialogResult = DialogResult.OK
        End Sub

        Private Sub Annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Annuler.Click
            DialogResult = DialogResult.Cancel
        End Sub
    End Class
End Namespace
