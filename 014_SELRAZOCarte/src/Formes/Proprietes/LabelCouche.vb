' A small dialog shows the label text passed to its constructor in LibelleCouche. It closes with
' OK through Button1 or Cancel through Fermer.
Imports Selrazo.Windows.Forms

Namespace Formes.Proprietes
Public Class LabelCouche
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public Lock As Boolean

    Public Sub New(ByVal Libelle As String)
        ' Lock is set before InitializeComponent and the assignment of Libelle, and is cleared
        ' only on Load. The TextChanged handler therefore ignores the text that is set during
        ' construction.
        Lock = True
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        LibelleCouche.Text = Libelle

    End Sub
    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub LabelCouche_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = False
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LibelleCouche.TextChanged
        If Lock Then Exit Sub

    End Sub
End Class
End Namespace
