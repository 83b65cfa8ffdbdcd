Partial Public Class Formulaire

    Private mLicence As String

    Public Sub New(ByVal Lic As String)
        InitializeComponent()
        mLicence = Lic
    End Sub

    ''' <summary>
    ''' Affiche la licence
    ''' </summary>
    Private Sub Formulaire_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Licence.Text = mLicence
    End Sub

    ''' <summary>
    ''' Fermer Form
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Setting DialogResult closes the dialog when it is shown modally.
        Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>
    ''' Charge la licence dans le presse papier
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Copies the stored licence rather than the text box contents, so the whole text is taken
        ' whatever is selected.
        Clipboard.SetDataObject(mLicence)
    End Sub

End Class
