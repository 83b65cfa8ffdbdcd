' Dialog prefilled with a value list, a nesting flag and an anchor choice, closed with OK or
' Cancel.
Namespace Formes
Public Class LegendesDiagrammes

    Public Sub New(ByVal Liste As String, ByVal IsImbrique As Boolean, ByVal A As Selrazo.Carte.Base.Divers.AncreEnum)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        TAncre.Items.Clear()
        ' Lists every AncreEnum name, so the anchor text set next matches one of the items.
        For Each valeur As String In [Enum].GetNames(GetType(Selrazo.Carte.Base.Divers.AncreEnum))
            TAncre.Items.Add(valeur)
        Next
        TAncre.Text = A.ToString

        ListeVal.Text = Liste
        Me.IsImbrique.Checked = IsImbrique

    End Sub
    ''' <summary>
    ''' Starts True and is cleared only when the form loads, so it stays True while the constructor
    ''' fills the controls.
    ''' </summary>
    Dim Lock As Boolean = True

    Private Sub DefLegende_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Lock = False
    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        DialogResult = DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = DialogResult.Cancel
    End Sub

End Class
End Namespace
