' Collects a licence request (identity, address, contacts and licence kind) and turns it into a
' query string for the licence server's request page, which is opened in the default browser
' through the shell. IsValid gates both the send button and the preview button. GetTextAdresse
' builds the string that both of them use. The preview splits that same string back into
' name/value lines.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config

Namespace Formes
Public Class DemandeDeLicence


    Private Sub DemandeDeLicence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The machine name is filled in upper case at load, and IsValid rejects the form if it is
        ' empty.
        Machine.Text = System.Environment.MachineName.ToUpper
    End Sub

    ''' <summary>
    ''' Sends the request only when IsValid passes; an invalid form does nothing here and shows no
    ''' warning. If the shell fails to start the address, warning Config.11 is shown.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If IsValid = True Then
            Dim MyText As String = GetTextAdresse()
            Try
                System.Diagnostics.Process.Start(MyText)
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Catch ex As System.Exception
                LANGMESSAGES.GetAvertissement("Config.11")
            End Try

            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    Private Function GetTextAdresse() As String
        Dim lic As String
        ' Login and both passwords share one value: the surname without spaces, an underscore,
        ' then the first two characters of the first name, all upper-cased. For example, "De La
        ' Cruz" and "maria" give "DELACRUZ_MA". Substring needs at least two characters, which
        ' IsValid guarantees.
        Dim pass As String = NOM.Text.Trim.Replace(" ", "") + "_" + PRENOM.Text.Substring(0, 2)
        pass = pass.ToUpper
        If IsComplet.Checked = True Then
            lic = "Complete"
        Else
            lic = "Evaluation"
        End If

        Dim MyText As String = "http:\\www.logiciel-licences.example\php\LicenceLogiciel.php?var=" + "FromLight"
        MyText += "&nom=" + NOM.Text
        MyText += "&prenom=" + PRENOM.Text
        MyText += "&adresse=" + ADRESSE.Text
        MyText += "&ville=" + VILLE.Text
        MyText += "&cp=" + CP.Text
        MyText += "&profession=" + PROF.Text
        MyText += "&age=" + "" + "&email=" + EMAIL.Text
        MyText += "&telpro=" + TFIXE.Text
        MyText += "&telperso=" + TPORT.Text
        MyText += "&comment=" + "" + "&licence=" + lic
        MyText += "&login=" + pass
        MyText += "&pwd=" + pass
        MyText += "&pwd2=" + pass
        ' The user parameter is added only when the licence provider reports a non-empty user.
        Dim utilisateur As String = MyLicenceProvider.MyLicence.GetLicenceUser
        If utilisateur <> "" Then
            MyText += "&UTILISATEUR=" + utilisateur
        End If
        MyText += "&Machine=" + Machine.Text
        MyText += "&version=" + MyLicenceProvider.MyLicence.GetMajorVersion
        MyText += "&from=" + "DEMANDE_LICENCE"
        Return MyText
    End Function
    ''' <summary>
    ''' Accepts the form only when the surname and first name each have at least two characters, the
    ''' machine name is set, and the e-mail holds an '@' followed somewhere later by a '.'.
    ''' </summary>
    Private Function IsValid() As Boolean
        If NOM.Text = "" Then
            Return False
        End If
        If Machine.Text = "" Then

            Return False
        End If

        If NOM.Text.Length < 2 Then
            Return False
        End If
        If PRENOM.Text = "" Then

            Return False
        End If

        If PRENOM.Text.Length < 2 Then
            Return False
        End If
        If EMAIL.Text = "" Then
            Return False
        End If
        If EMAIL.Text.IndexOf("@") < 0 Then
            Return False
        End If
        If EMAIL.Text.IndexOf(".") < 0 Then
            Return False
        End If
        If EMAIL.Text.LastIndexOf(".") < EMAIL.Text.IndexOf("@") Then
            Return False
        End If
        Return True

    End Function

    ''' <summary>
    ''' Opens the general software page, adding the licence user when one exists; a launch failure
    ''' shows warning Config.11.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim MyText As String
            Dim utilisateur As String = MyLicenceProvider.MyLicence.GetLicenceUser
            MyText = "http:\\www.logiciel-licences.example\php\Logiciel.php?var=" + "FromLight"
            If utilisateur <> "" Then
                MyText += "&UTILISATEUR=" + utilisateur
            End If
            System.Diagnostics.Process.Start(MyText)
        Catch ex As System.Exception
            LANGMESSAGES.GetAvertissement("Config.11")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsValid Then
            Dim s As String = GetTextAdresse()
            ' Index 0 holds the base address and the var parameter, so the loop starts at 1. A
            ' value containing '&' or '=' is shown only up to that character.
            Dim tab1() As String = s.Split("&"c)
            Dim msg As String = ""
            For i As Integer = 1 To tab1.Length - 1
                Dim tab2() As String = tab1(i).Split("="c)
                msg += tab2(0) + vbTab + vbTab + "=" + vbTab
                If tab2.Length > 1 Then
                    msg += tab2(1)
                End If
                msg += vbCrLf
            Next
            ' Shows the name/value lines in a modal Formulaire; an invalid form gives warning
            ' Config.12 instead.
            Dim f As Formulaire = New Formulaire(msg)
            f.ShowDialog()
        Else
            LANGMESSAGES.GetAvertissement("Config.12")
        End If
    End Sub
End Class
End Namespace
