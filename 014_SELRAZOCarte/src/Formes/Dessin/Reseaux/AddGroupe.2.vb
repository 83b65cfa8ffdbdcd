Namespace Formes.Dessin.Reseaux
Public Class AddGroupe
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle
    Dim mRs As SELRAZO.Carte.Couches.Reseaux.MyGroupesReseaux

    ''' <summary>
    ''' Initialiser la fenêtre d'ajout de groupe de réseaux
    ''' </summary>
    ''' <param name="Rs">Une collection de groupes de réseaux</param>
    Public Sub New(ByVal Rs As SELRAZO.Carte.Couches.Reseaux.MyGroupesReseaux)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mRs = Rs
    End Sub

    Private Function IsValide() As Boolean
        ' Only the empty string is refused; a name of spaces goes on to the duplicate check.
        If NomGR.Text = "" Then
            MsgBox("Vous devez saisir un nom de groupe !", MsgBoxStyle.Information, Me.Text)
            Return False
        ElseIf mRs.CleExiste(NomGR.Text) Then
            MsgBox("Le nom de groupe " & NomGR.Text & " existe déjà !", MsgBoxStyle.Information, Me.Text)
            Return False
        Else
            Return True
        End If
    End Function

    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        ' DialogResult is set only for a valid name, so a refused entry leaves a modal dialog open
        ' for correction.
        If Me.IsValide Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Closes a modal dialog with no name check.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
