' A small dialog that asks for a group name. It returns OK only when the name field is not empty.
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D

Imports SELRAZO.Carte.Formes.Dessin.Dessin2D.Data

Namespace Formes.Duplication

    Public Class GetNomGroupe
        Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

        Public Sub New()

            ' Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()

        End Sub


        ''' <summary>
        ''' Setting DialogResult closes a dialog that was shown modally. If the name is empty, the
        ''' user gets a warning and the dialog stays open.
        ''' </summary>
        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            If NomGR.Text <> "" Then
                DialogResult = System.Windows.Forms.DialogResult.OK
            Else
                MsgBox("Vous devez saisir un nom de groupe", MsgBoxStyle.Exclamation, "Attention")
            End If
        End Sub

    End Class

End Namespace
