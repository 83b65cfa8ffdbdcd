Public Class Formulaire
    Private mLicence As String
    Public Sub New(ByVal Lic As String)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mLicence = Lic
    End Sub

    Private Sub Formulaire_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Replaces the designer placeholder text with the licence passed to the constructor.
        Licence.Text = mLicence
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' On a form opened with ShowDialog, setting DialogResult closes it and returns OK.
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Clipboard.SetDataObject(mLicence)
    End Sub
End Class
