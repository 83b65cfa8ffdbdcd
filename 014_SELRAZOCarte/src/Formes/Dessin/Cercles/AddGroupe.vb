' Dialog that asks for a new circle-group name and returns OK only once the name passes validation
' against the supplied group collection; cancelling closes it without any checks.
Imports SELRAZO.Carte.Couches.Cercles

Namespace Formes.Dessin.Cercles
Public Class AddGroupe
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Private mRs As SELRAZO.Carte.Couches.Cercles.MyGroupesCercles

    Public Sub New(ByVal Rs As SELRAZO.Carte.Couches.Cercles.MyGroupesCercles)
        MyBase.New()
        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mRs = Rs
    End Sub

    ''' <summary>
    ''' Rejects an empty name first, then a name for which CleExiste reports an existing key; either
    ''' case shows a message and returns False, so the dialog stays open.
    ''' </summary>
    Private Function IsValide() As Boolean
        If NomGR.Text = "" Then
            MsgBox("Vous devez saisir un nom de groupe !", MsgBoxStyle.Information, Text)
            Return False
        End If

        If mRs.CleExiste(NomGR.Text) Then
            MsgBox("Le nom de groupe " & NomGR.Text & " existe déjà !", MsgBoxStyle.Information, Text)
            Return False
        End If
        Return True

    End Function

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If IsValide() Then
            DialogResult = DialogResult.OK
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        DialogResult = DialogResult.Cancel
    End Sub
End Class
End Namespace
