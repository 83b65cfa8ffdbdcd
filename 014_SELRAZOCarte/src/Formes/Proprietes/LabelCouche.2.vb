' Dialog that shows a layer label passed to its constructor and closes with OK or Cancel from its
' two buttons; the caller reads DialogResult and the LibelleCouche text box.
Namespace Formes.Proprietes
Public Class LabelCouche
    ''' <summary>
    ''' Stays True from construction until Load, so the constructor's text assignment raises
    ''' TextChanged while the lock is still set.
    ''' </summary>
    Public Lock As Boolean = True
    Public Sub New(ByVal Libelle As String)

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        LibelleCouche.Text = Libelle
        'Ajoutez une initialisation quelconque après l'appel InitializeComponent().

    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub LabelCouche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' From here on, edits the user makes reach the TextChanged handler past its lock check.
        Lock = False
    End Sub

    Private Sub LabelCouche_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LibelleCouche.TextChanged
        If Lock = True Then Exit Sub

    End Sub
End Class
End Namespace
