' Modal dialog for naming a new polygon group, closing with OK only when the name is non-empty and
' not already a key in the group collection given at construction.
Imports SELRAZO.Carte.Couches.Polygones

Namespace Formes.Dessin.Polygones
Public Class AddGroupe

#Region "Constructeur"

    Private mRs As MyGroupesPolygones

    Sub New(ByVal Rs As MyGroupesPolygones)
        ' Cet appel est requis par le concepteur.
        InitializeComponent()
        mRs = Rs
    End Sub

#End Region

#Region "Methodes"

    ''' <summary>
    ''' Tests emptiness first, so CleExiste never sees an empty name; each failure shows a message
    ''' titled with the form caption.
    ''' </summary>
    Private Function IsValide() As Boolean
        Dim valide As Boolean = True
        If NomGR.Text = "" Then
            MsgBox("Vous devez saisir un nom de groupe !", MsgBoxStyle.Information, Me.Text)
            valide = False
            Return valide
        ElseIf mRs.CleExiste(NomGR.Text) Then
            MsgBox("Le nom de groupe " & NomGR.Text & " existe déjà !", MsgBoxStyle.Information, Me.Text)
            valide = False
            Return valide
        End If
        Return valide
    End Function

#End Region

#Region "Evenements"
    Private Sub Appliquer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Appliquer.Click
        If Not IsValide() Then Exit Sub
        ' Reached only after validation; setting DialogResult closes a modally shown form.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) Handles Button2.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region

End Class
End Namespace
