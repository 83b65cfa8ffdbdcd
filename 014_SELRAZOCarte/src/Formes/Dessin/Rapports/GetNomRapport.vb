' Modal dialog that asks for a report name and returns OK only once the name box is filled;
' otherwise it stays open and reports message Carte.158.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms

Namespace Formes.Dessin.Rapports


    Public Class GetNomRapport
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle


        Sub New()
            InitializeComponent()

        End Sub

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

            ' Only a completely empty box is rejected, so a name of spaces alone still returns OK.
            If NomGR.Text <> "" Then
                Me.DialogResult = DialogResult.OK


            Else
                LANGMESSAGES.GetAvertissement("Carte.158")

            End If

        End Sub

    End Class
End Namespace
