' Dialog that picks the variable of a statistics report among the numeric variables supplied, and
' edits the report's background. Both are done on a clone made in the constructor. Only OK writes
' the chosen name into mRapp.Var, so the caller keeps mRapp on OK and drops it otherwise.
Namespace Formes
    ''' <summary>
    ''' Statistics report of the RapportStatistique tool: the variable it describes, among the
    ''' background's numeric variables, and its background; edited on a copy (mRapp) that the caller
    ''' takes on OK.
    ''' </summary>
    Public Class Rapport
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        Public mRapp As Selrazo.Carte.Couches.Rapports.MyRapportStatistique
        Private WithEvents Variable As New System.Windows.Forms.ComboBox
        Private WithEvents BoutonFond As New System.Windows.Forms.Button
        Private WithEvents BoutonOK As New System.Windows.Forms.Button
        Private WithEvents BoutonAnnuler As New System.Windows.Forms.Button

        Public Sub New(ByVal Vs As Selrazo.Parseur.MyVariables, ByVal R As Selrazo.Carte.Couches.Rapports.MyRapportStatistique)
            MyBase.New()
            mRapp = DirectCast(R.Clone, Selrazo.Carte.Couches.Rapports.MyRapportStatistique)
            Me.Text = "Rapport statistique"
            Me.ClientSize = New Size(328, 104)
            ' DropDownList stops free typing, so Variable.Text is one of the numeric names or
            ' empty.
            Variable.DropDownStyle = ComboBoxStyle.DropDownList
            For i As Integer = 0 To Vs.Count - 1
                If Selrazo.Parseur.MyVariable.IsTypeNumeric(Vs(i).mType) Then Variable.Items.Add(Vs(i).Nom)
            Next
            ' If the report's current variable is not among the numeric names, nothing is
            ' selected, and OK does nothing until a name is picked.
            Variable.SelectedItem = mRapp.Var
            Variable.SetBounds(8, 8, 200, 21)
            BoutonFond.Text = "Fond..."
            BoutonFond.SetBounds(216, 8, 104, 24)
            BoutonOK.Text = "OK"
            BoutonOK.SetBounds(144, 72, 84, 24)
            BoutonAnnuler.Text = "Annuler"
            BoutonAnnuler.SetBounds(236, 72, 84, 24)
            PanelControls.Controls.AddRange(New Control() {Variable, BoutonFond, BoutonOK, BoutonAnnuler})
        End Sub

        Private Sub BoutonFond_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonFond.Click
            ' The background dialog works on the clone's background, so its changes are dropped
            ' too when the form is cancelled.
            mRapp.mBackground.SetBackgroundSimple()
        End Sub

        ''' <summary>
        ''' OK needs a variable.
        ''' </summary>
        Private Sub BoutonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonOK.Click
            If Variable.Text = "" Then Exit Sub
            mRapp.Var = Variable.Text
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub BoutonAnnuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonAnnuler.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
    End Class
End Namespace
