' Dialog that shows the shared data configuration in a property grid and, after each edit, has the
' given data control apply the change and redraw.
Imports Selrazo.Config

Public Class ProprietesDonnees
    Public Donnees As DonneeControl
    Sub New(ByVal DC As DonneeControl)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Donnees = dc
    End Sub

#Region "programmes"

    Private Sub ListeObj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The grid edits the shared configuration object, not the DonneeControl passed to the
        ' constructor.
        propGrid.SelectedObject = Déclarations.CONFIG.DONNEES
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub propGrid_PropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propGrid.PropertyValueChanged
        Donnees.ChangePropriete()
        Donnees.Invalidate()
    End Sub

#End Region

End Class
