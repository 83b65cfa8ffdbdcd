' Shows a dialog that asks for a group name. It closes with OK only when the name is non-empty and
' is not already a key of the list given to the constructor. Button2 closes with Cancel and does
' no check.
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

Namespace Formes.Dessin.Flux
Partial Public Class AddGroupe
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mRs As Couches.MyListeCouches

    Public Sub New(ByVal Rs As Couches.MyListeCouches)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mRs = Rs
    End Sub

    Private Function IsValide() As Boolean
        If NomGR.Text = "" Then
            LANGMESSAGES.GetAvertissement("Carte.158")
            Return False
        End If
        ' A duplicate name returns False after the warning call, so Appliquer_Click leaves
        ' DialogResult unset and the dialog stays open.
        If mRs.CleExiste(NomGR.Text) Then
            LANGMESSAGES.GetAvertissement("Carte.132", "GR", NomGR.Text)
            Return False
        End If
        Return True
    End Function

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If IsValide() = True Then
            DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
