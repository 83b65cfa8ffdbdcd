' Shows an error message in a dialog and, if the send box is ticked, opens a reporting URL
' carrying the licence user and the message. The constructor stores the message, which both the
' Load handler and SendMail read later.
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Public Class MyErreurGrave
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Constructeur"
    Dim mMessage As String
    Public Sub New(ByVal Message As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mMessage = Message
        'Add any initialization after the InitializeComponent() call
    End Sub
#End Region

    Private Sub MyErreurGrave_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Titre.Text = "Une erreur mal gérée s'est produite." + vbCrLf + vbCrLf + "Afin d'améliorer la qualité du logiciel, vous pouvez envoyer le rapport d'erreur à Cynorel.fr, une mise à jour sera rapidement disponible." + vbCrLf + "Cynorel.fr sera peut-être amené à vous demander dans quel contexte s'est produite cette erreur."
        LMSG.Text = "MESSAGE: " + vbCrLf + mMessage
    End Sub

    ''' <summary>
    ''' SendMail catches its own exceptions, so DialogResult is still set to OK even when sending
    ''' fails.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' -- Envoie du mail
        If Me.IsEnvoie.Checked Then Me.SendMail()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Public Sub SendMail()
        Try

            ' -- Récupération erreur et utilisateur
            Dim mURL As String

            Dim mUtilisateur As String = MyLicenceProvider.MyLicence.GetLicenceUser()
            mURL = "http://www.cynorel.example/php/CynorelMail.php?"
            ' Parameters are appended only for a non-empty licence user; otherwise the bare URL
            ' ending in "?" is opened without the error. Escaped CRLF pairs become "%21".
            If mUtilisateur <> "" Then mURL &= "UTILISATEUR=" & Uri.EscapeDataString(mUtilisateur) & "&ERREUR=" & Uri.EscapeDataString(mMessage).Replace("%0D%0A", "%21")
            ' -- Validation du mail
            Process.Start(mURL)
        Catch ex As Exception
            ' Failures while reading the user or starting the URL end here rather than reaching
            ' Button4_Click.
            LANGMESSAGES.GetAvertissement("Config.11")
        End Try

    End Sub
End Class
