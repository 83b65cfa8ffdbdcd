''' <summary>
''' A form that collects a person's contact details and asks for a licence request. On load it fills
''' in the machine name. Submitting or copying both pass through IsValid first, then GetTextAdresse,
''' which builds one query-string address. Submitting opens that address with the system's default
''' handler. Copying splits the same address back into name/value lines and shows them in a
''' Formulaire dialog. Setting DialogResult on submit or cancel ends the modal dialog.
''' </summary>
Public Class DemandeDeLicence
    Inherits MyToolBoxStyle

    Private Sub DemandeDeLicence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Machine.Text = Environment.MachineName.ToUpper()
    End Sub

    'Soumission du formulaire
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

        'on vérifie d'abord que tous les champs sont correctement remplis
        If IsValid() Then
            ' When IsValid fails, this path does nothing and leaves the form open with no message;
            ' the copy button shows a message instead.
            Dim Adresse As String = GetTextAdresse()
            Try
                Process.Start(Adresse)
                ' The form closes with OK only when Process.Start did not throw.
                Me.DialogResult = DialogResult.OK
            Catch ex As Exception
                MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.7"), MsgBoxStyle.Information, Main.LANGMESSAGES.GetStringByNumber("Avertissement"))
                ' If Process.Start throws, for example when no handler is available for the
                ' address, the user gets a warning and the form closes with Cancel.
                Me.DialogResult = DialogResult.Cancel
            End Try
        End If

    End Sub


    'Fermer le formulaire
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    'Retourne l'adresse du site php qui gère les demandes de licence auquelle on ajoute les paramètres
    'du formulaire
    Private Function GetTextAdresse() As String
        Dim sty As String
        ' Uses the surname with spaces removed, then an underscore, then the first two characters
        ' of the first name. For example "de la Cruz" and "Marie" give "DELACRUZ_MA" after
        ' upper-casing. Substring(0, 2) needs at least two characters, which IsValid guarantees
        ' before any caller reaches this line.
        Dim Login As String = NOM.Text.Trim.Replace(" ", "") + "_" + PRENOM.Text.Substring(0, 2)
        Login = Login.ToUpper()
        If IsComplet.Checked Then
            sty = "Complete"
        Else
            sty = "Evaluation"
        End If
        ' Every user-entered value is escaped, so any '&' or '=' it contains cannot break the
        ' split in Button2_Click. The licence type is one of two fixed words, and age and comment
        ' are always sent empty. The same login value is sent as login, pwd and pwd2.
        Dim Retour As String = "http://www.editeur.example/php/DemandeLicence.php" + "?var=Direct" + "&nom=" + Uri.EscapeDataString(NOM.Text) + _
            "&prenom=" + Uri.EscapeDataString(PRENOM.Text) + _
            "&adresse=" + Uri.EscapeDataString(ADRESSE.Text) + _
            "&ville=" + Uri.EscapeDataString(VILLE.Text) + _
            "&cp=" + Uri.EscapeDataString(CP.Text) + _
            "&profession=" + Uri.EscapeDataString(PROF.Text) + _
            "&age=" + _
            "&email=" + Uri.EscapeDataString(EMAIL.Text) + _
            "&telpro=" + Uri.EscapeDataString(TFIXE.Text) + _
            "&telperso=" + Uri.EscapeDataString(TPORT.Text) + _
            "&comment=" + _
            "&licence=" + sty + _
            "&login=" + Uri.EscapeDataString(Login) + _
            "&pwd=" + Uri.EscapeDataString(Login) + _
            "&pwd2=" + Uri.EscapeDataString(Login)
        Dim utilisateur As String = MyLicenceProvider.MyLicence.GetLicenceUser()
        ' The user parameter is added only when the licence provider returns a non-empty user.
        If utilisateur <> "" Then
            Retour &= "&UTILISATEUR=" & Uri.EscapeDataString(utilisateur)
        End If
        Retour &= "&Machine=" & Uri.EscapeDataString(Machine.Text)
        Retour &= "&version=" & MyLicenceProvider.MyLicence.GetMajorVersion
        Retour &= "&from=DEMANDE_LICENCE"
        Return Retour
    End Function

    'renvoie True si tous les champs nécessaires sont remplis
    Private Function IsValid() As Boolean
        If NOM.Text = "" Then Return False
        If Machine.Text = "" Then Return False
        If NOM.Text.Length < 2 Then Return False
        If PRENOM.Text = "" Then Return False
        If PRENOM.Text.Length < 2 Then Return False
        If EMAIL.Text = "" Then Return False
        ' The address must contain an '@' and a '.', and the last '.' must come after the first
        ' '@'. For example "a.b@c" fails because the dot is at index 1 and the '@' is at index 3.
        If EMAIL.Text.IndexOf("@") < 0 Then Return False
        If EMAIL.Text.IndexOf(".") < 0 Then Return False
        'le dernier point est-il aprés le @
        If EMAIL.Text.LastIndexOf(".") < EMAIL.Text.IndexOf("@") Then
            Return False
        End If
        Return True
    End Function

    'Presentation des licences
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim Adresse As String
            Dim utilisateur As String = MyLicenceProvider.MyLicence.GetLicenceUser()

            Adresse = "http:\\www.editeur.example\php\Presentation.php" + "?var=FromDemandeLicence"
            If utilisateur <> "" Then
                Adresse &= "&UTILISATEUR=" & Uri.EscapeDataString(utilisateur)
            End If

            Process.Start(Adresse)
        Catch ex As Exception
            MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.7"), MsgBoxStyle.Information, Main.LANGMESSAGES.GetStringByNumber("Avertissement"))
        End Try

    End Sub

    'affiche le champs de formulaire pour le copier/coller
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsValid() Then
            Dim Adresse As String = GetTextAdresse()
            Dim Texte As String = Adresse
            Dim Retour As String = ""
            Dim Parametres() As String = Texte.Split("&"c)
            Dim ItemTemp() As String
            ' The loop starts at index 1, so the base address and the var=Direct pair before the
            ' first '&' are not shown.
            For i As Integer = 1 To Parametres.Length - 1
                ItemTemp = Parametres(i).Split("="c)
                Retour &= ItemTemp(0) & vbTab & vbTab & "=" & vbTab
                If ItemTemp.Length > 1 Then
                    ' Values are unescaped so the copied text shows readable characters.
                    ' Parameters with an empty value, such as age, print only their name.
                    Retour &= Uri.UnescapeDataString(ItemTemp(1))
                End If
                Retour &= vbNewLine
            Next
            Dim Frm As New Formulaire(Retour)
            Frm.ShowDialog()
        Else
            MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.8"), MsgBoxStyle.Information, Main.LANGMESSAGES.GetStringByNumber("Avertissement"))
        End If
    End Sub

End Class
