''' <summary>
''' A form that collects a contact's identity, address, phone numbers and email, checks them with
''' IsValid and builds a query string with GetTextAdresse. Button3 opens that string with
''' Process.Start and sets the dialog result, while Button4 only cancels. Button2_Click splits the
''' same string into tab-aligned name and value lines and shows them in a Formulaire dialog.
''' GetTextAdresse must run only after IsValid succeeds, because it takes the first two characters
''' of the first name.
''' </summary>
Public Class DemandeContact
    Inherits SELRAZO.Install2.MyToolBoxStyle

#Region "Chargement de la form"
    Private Sub DemandeContact_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If (IsValid()) Then
            Dim largs As String = Me.GetTextAdresse()
            Try
                ' Process.Start hands the string to the shell, which opens it with the default
                ' handler; if that throws, the localized "Install.7" warning is shown instead.
                System.Diagnostics.Process.Start(largs)
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Catch ex As System.Exception
                MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.7"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Main.LANGMESSAGES.GetStringByNumber("Avertissement"))
            End Try
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
        Return
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Return
    End Sub

    Private Function GetTextAdresse() As String
        ' For NOM "Le Roy " and PRENOM "Marie" this gives "LeRoy_Ma", then "LEROY_MA";
        ' Substring(0, 2) throws on a first name shorter than two characters, which IsValid rules
        ' out.
        Dim my_pas_login As String = Me.NOM.Text.Trim().Replace(" ", "") & "_" & Me.PRENOM.Text.Substring(0, 2)
        my_pas_login = my_pas_login.ToUpper()
        'Construction du lien
        Dim url As String = "http://www.cynorel.example/php/LicenceCynorel.php?var=Direct"

        'On fabrique le mail avec tous les elements
        url += "&nom=" + Me.NOM.Text
        url += "&prenom=" + Me.PRENOM.Text
        url += "&adresse=" + Me.ADRESSE.Text
        url += "&ville=" + Me.VILLE.Text
        url += "&cp=" + Me.CP.Text
        url += "&profession=" + Me.PROF.Text
        url += "&age=" + "&email=" + Me.EMAIL.Text
        url += "&telpro=" + Me.TFIXE.Text
        url += "&telperso=" + Me.TPORT.Text
        'login et password contiennent le nom SANS espace et le debut du prenom, séparés par "_"
        url += "&login=" + my_pas_login
        url += "&pwd=" + my_pas_login
        url += "&pwd2=" + my_pas_login

        Dim my_user As String = MyLicenceProvider.MyLicence.GetLicenceUser()
        ' The UTILISATEUR parameter is added only when the licence reports a non-empty user.
        If (Not my_user = "") Then
            url += "&UTILISATEUR=" + my_user
        End If
        url += "&Machine=" + "CONTACT"
        url += "&version=" + MyLicenceProvider.MyLicence.GetMajorVersion()
        url += "&from=" + "DEMANDE_LICENCE"
        Return url
    End Function

    Private Function IsValid() As Boolean
        'Controle des données L'utilisateur doit avoir saisi les infos nom, prenom et email
        If (NOM.Text = "") Then
            Return False
        End If
        If (NOM.Text.Length < 2) Then
            Return False
        End If
        If (PRENOM.Text = "") Then
            Return False
        End If
        If (PRENOM.Text.Length < 2) Then
            Return False
        End If

        If (EMAIL.Text = "") Then
            Return False
        End If
        If (Not (EMAIL.Text.IndexOf("@") >= 0)) Then
            Return False
        End If
        If (Not (EMAIL.Text.IndexOf(".") >= 0)) Then
            Return False
        End If
        If (Not (EMAIL.Text.LastIndexOf(".") >= EMAIL.Text.IndexOf("@"))) Then
            Return False
        End If
        Return True
    End Function

#End Region

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If (Me.IsValid()) Then
            Dim largs As String = Me.GetTextAdresse()
            Dim travel_largs As String() = largs.Split(New Char() {"&"c})
            Dim strLargs As String = ""
            Dim travail As String() = Nothing
            ' The loop starts at index 1 to skip the base address and its "var=Direct" part before
            ' the first "&"; "nom=Dupont" becomes "nom", two tabs, "=", a tab and "Dupont", then
            ' CR LF.
            For i As Integer = 1 To travel_largs.Length - 1
                Dim extract_for_line As String = travel_largs(i)
                travail = extract_for_line.Split(New Char() {"="c})
                strLargs += travail(0) & Chr(9) & Chr(9) & "=" & Chr(9)
                ' A piece with no "=" still yields its name, but with an empty value.
                If (travail.Length > 1) Then
                    strLargs += travail(1)
                End If
                strLargs += Chr(13) & Chr(10)
            Next
            Dim fo As New Formulaire(strLargs)
            fo.ShowDialog()
        Else
            ' An invalid entry shows the localized "Install.8" warning and opens no dialog.
            MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.8"), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, Main.LANGMESSAGES.GetStringByNumber("Avertissement"))
        End If
    End Sub
End Class
