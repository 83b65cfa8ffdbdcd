' Gathers a person's details on a form to request a GPS licence and turns them into a query
' address that is opened with Process.Start, which hands it to the system's default handler.
' Loading the form fills in the uppercased machine name. IsValid gates both the send and preview
' buttons, and each of them then builds the same address through GetTextAdresse. The preview
' button shows each parameter on its own line in a Formulaire dialog instead of opening the
' address. A separate button opens the licences page, adding the current licence user when there
' is one.
Imports Selrazo.Config
Namespace Formes
Partial Public Class DemandeDeLicenceGPS

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub DemandeDeLicenceGPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' IsValid rejects an empty machine name, so this prefill is what normally lets validation
        ' pass.
        Me.Machine.Text = System.Environment.MachineName.ToUpper
    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If IsValid() Then

            Dim St As String = GetTextAdresse()
            Try
                Process.Start(St)
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                ' A failure to open the address shows the "Config.11" warning rather than
                ' propagating.
                Déclarations.LANGMESSAGES.GetAvertissement("Config.11")
            End Try

            Me.DialogResult = DialogResult.Cancel
        Else

            Return
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Private Function GetTextAdresse() As String
        Dim lic As String
        ' Substring(0, 2) throws on a first name shorter than two characters, which IsValid rules
        ' out first. For example, "de la Roche" and "Marie" give "DELAROCHE_MA".
        Dim Login As String = Me.NOM.Text.Trim.Replace(" ", "") + "_" + Me.PRENOM.Text.Substring(0, 2)
        Login = Login.ToUpper

        If IsComplet.Checked Then
            lic = "Complete"
        Else
            lic = "Evaluation"
        End If

        Dim St As String = "http:\\www.editeur.example\php\DemandeLicence.php?var=GPS"
        ' Field values are appended as typed, and the same login value is sent as login, pwd and
        ' pwd2.
        St = St + "&nom=" + Me.NOM.Text + "&prenom=" + Me.PRENOM.Text + "&adresse=" + Me.ADRESSE.Text + "&ville=" + Me.VILLE.Text + "&cp=" + Me.CP.Text + "&profession=" + Me.PROF.Text + "&age=&email=" + Me.EMAIL.Text + "&telpro=" + Me.TFIXE.Text + "&telperso=" + Me.TPORT.Text + "&comment=&licence=" + lic + "&login=" + Login + "&pwd=" + Login + "&pwd2=" + Login
        Dim U As String = Selrazo.Config.MyLicenceGPSProvider.MyLicenceGPS.GetLicenceUser
        ' The UTILISATEUR parameter is added only when a licence user is known.
        If U <> "" Then
            St = St + "&UTILISATEUR=" + U
        End If
        St = St + "&Machine=" + Me.Machine.Text
        St = St + "&version=" + MyLicenceGPSProvider.MyLicenceGPS.GetMajorVersion
        St = St + "&from=LICENCE_GPS"
        Return St
    End Function

    Private Function IsValid() As Boolean
        If Me.NOM.Text = "" Then
            Return False
        End If
        If Me.Machine.Text = "" Then
            Return False
        End If
        If Me.NOM.Text.Length < 2 Then
            Return False
        End If

        If Me.PRENOM.Text = "" Then
            Return False
        End If
        If Me.PRENOM.Text.Length < 2 Then
            Return False
        End If

        If Me.EMAIL.Text = "" Then
            Return False
        Else
            If Me.EMAIL.Text.IndexOf("@") < 0 OrElse Me.EMAIL.Text.IndexOf(".") < 0 OrElse Me.EMAIL.Text.LastIndexOf(".") < Me.EMAIL.Text.IndexOf("@") Then
                Return False
            End If
        End If

        Return True
    End Function


    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim U As String = Selrazo.Config.MyLicenceGPSProvider.MyLicenceGPS.GetLicenceUser
            Dim St As String = "http:\\www.editeur.example\php\Licences.php?var=GPS"
            If U <> "" Then
                St = St + "&UTILISATEUR=" + U
            End If
            Process.Start(St)
        Catch ex As Exception
            Déclarations.LANGMESSAGES.GetAvertissement("Config.11")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Me.IsValid Then
            Dim St As String = GetTextAdresse()


            Dim lstP As String() = St.Split("&"c)
            Dim Ch As String = ""
            Dim lst As String()
            ' Starting at 1 skips the base address and the var=GPS piece. Each remaining
            ' "name=value" becomes a tab-aligned line, and a piece without "=" keeps an empty
            ' value.
            For i As Integer = 1 To lstP.Length - 1
                Dim P As String = lstP(i)
                lst = P.Split("="c)
                Ch += lst(0) + ChrW(9) + ChrW(9) + "=" + ChrW(9)
                If lst.Length > 1 Then
                    Ch += lst(1)
                End If
                Ch += vbCrLf
            Next
            Dim F As New Formulaire(Ch)

            F.ShowDialog()
        Else
            ' Invalid input shows the "Config.12" warning instead of the preview.
            Déclarations.LANGMESSAGES.GetAvertissement("Config.12")
        End If
    End Sub
End Class
End Namespace
