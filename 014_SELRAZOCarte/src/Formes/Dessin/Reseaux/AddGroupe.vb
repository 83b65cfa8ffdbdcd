' Dialog that accepts a group name only if it is non-empty and not already a key in the given
' layer list, returning OK or Cancel through DialogResult.
Imports Selrazo.Windows.Forms, Selrazo.Utilities.DonneesInternettes, Selrazo.Utilities.STRINGFORMAT
Namespace Formes.Dessin.Reseaux
Public Class AddGroupe
    Inherits MyToolBoxStyle

    Friend mRs As Selrazo.Carte.Couches.MyListeCouches


    Public Sub New(ByVal Rs As Selrazo.Carte.Couches.MyListeCouches)

        MyBase.New()

        'Cet appel est requis par le designer.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mRs = Rs
    End Sub
    Private Function IsValide() As Boolean
        If NomGR.Text = "" Then
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.158")
            Return False
        End If
        ' The name is checked as a key of the list given to the constructor; a match warns with
        ' the typed text and rejects it.
        If mRs.CleExiste(NomGR.Text) Then
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Carte.132", "GR", NomGR.Text)
            Return False
        End If

        Return True
    End Function
    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        ' DialogResult is set only after validation passes, so invalid input leaves the dialog
        ' open.
        If IsValide Then
            Me.DialogResult = DialogResult.OK
        End If

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

End Class
End Namespace
