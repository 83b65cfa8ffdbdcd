' Dialog for editing each entry's Valeur in mCarte. Init fills CL with the identifiers, and
' choosing one shows its value. Button1 stores the edited text. Button3 or Button4 hides the form
' with IsApplique set to true or false for the caller to read.
Namespace Formes.Divers
Public Class Valeurs

    Public IsApplique As Boolean = False
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public mCarte As New Base.MyCartes

    Public Function Init()
        Dim i As Integer
        CL.Items.Clear()
        For i = 0 To mCarte.Count - 1
            CL.Items.Add(mCarte(i).Identifiant)

        Next i
        ' Selects the first entry when mCarte is not empty.
        If CL.Items.Count > 0 Then CL.Text = CL.Items(0)

    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        IsApplique = True
        Me.Hide()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        IsApplique = False
        Me.Hide()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Valeur.Text Is Nothing Then Exit Sub
        ' The entry is found by its identifier text, and dots become commas before the value is
        ' stored.
        mCarte(CL.Text).Valeur = Valeur.Text.Replace(".", ",")

    End Sub
    Private Sub CL_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CL.SelectedIndexChanged
        Dim m As Base.MyCarte
        m = mCarte(CL.SelectedIndex)
        Valeur.Text = m.Valeur.ToString

    End Sub
End Class
End Namespace
