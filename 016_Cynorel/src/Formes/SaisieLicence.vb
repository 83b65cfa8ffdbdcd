' Lets the user type a licence key and an optional geocoding key, each split over six
' four-character boxes, and shows the machine name. One shared handler keeps every box upper case,
' spills overflow into the next box of the same row and moves focus on when a box is full. On
' apply, each key is checked and assembled separately and passed to the licence object only if it
' is complete. Other buttons cancel, open an information page or show the licence request form.
Namespace Formes
''' <summary>
''' Formulaire permettant de saisir une licence.
''' </summary>
Public Class SaisieLicence
    ''' <summary>
    ''' Chargement du formulaire.
    ''' </summary>
    Private Sub SaisieLicence_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Machine.Text = System.Environment.MachineName.ToUpper
    End Sub
    ''' <summary>
    ''' Changement du contenu des textbox.
    ''' </summary>
    Private Sub T2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles T2.TextChanged, T1.TextChanged, T6.TextChanged, T5.TextChanged, T4.TextChanged, T3.TextChanged, G6.TextChanged, G5.TextChanged, G4.TextChanged, G3.TextChanged, G2.TextChanged, G1.TextChanged
        ' Relies on box names being one letter (T or G) followed by the box position 1 to 6; that
        ' digit picks the row array and the next box.
        Dim b As TextBox = sender
        Dim Num As Integer = b.Name.Substring(1, 1)
        Dim Var As String = b.Name.Substring(0, 1)
        ' Slot 0 stays empty so the index matches the digit in the box names.
        Dim Tb(6) As TextBox
        If Var = "T" Then
            Tb(1) = T1 : Tb(2) = T2 : Tb(3) = T3 : Tb(4) = T4 : Tb(5) = T5 : Tb(6) = T6
        ElseIf Var = "G" Then
            Tb(1) = G1 : Tb(2) = G2 : Tb(3) = G3 : Tb(4) = G4 : Tb(5) = G5 : Tb(6) = G6
        End If
        ' Assigning Text moves the caret, so its position is saved and restored to keep typing in
        ' place.
        Dim Start As Integer = b.SelectionStart
        b.Text = b.Text.ToUpper
        b.SelectionStart = Start
        ' A paste of "ABCD1234EFGH" into T1 leaves "ABCD" and sends "1234EFGH" to T2, whose own
        ' TextChanged keeps "1234" and passes "EFGH" to T3; in box 6 the excess is dropped.
        If b.Text.Length > 4 Then
            Dim Val As String = b.Text
            b.Text = Val.Substring(0, 4)
            If Num < 6 Then
                Tb(Num + 1).Text = Val.Substring(4)
            End If
        End If
        ' A full box sends focus to the next control in tab order.
        If b.Text.Length = 4 Then
            SelectNextControl(sender, True, True, False, True)
        End If
    End Sub
    ''' <summary>
    ''' Retourne un boulean indiquand si la saisie Licence est valide.
    ''' </summary>
    Public Function IsValideLicence() As Boolean
        ' Valid only with a non-empty user name and exactly four characters in each of the six
        ' boxes, giving a 24-character key.
        If User.Text = "" Then Return False
        If T1.Text.Length <> 4 Then Return False
        If T2.Text.Length <> 4 Then Return False
        If T3.Text.Length <> 4 Then Return False
        If T4.Text.Length <> 4 Then Return False
        If T5.Text.Length <> 4 Then Return False
        If T6.Text.Length <> 4 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Retourne un boulean indiquand si la saisie Licence de GEOCODAGE est valide.
    ''' </summary>
    Public Function IsValideLicenceGEOCODAGE() As Boolean
        If User.Text = "" Then Return False
        If G1.Text.Length <> 4 Then Return False
        If G2.Text.Length <> 4 Then Return False
        If G3.Text.Length <> 4 Then Return False
        If G4.Text.Length <> 4 Then Return False
        If G5.Text.Length <> 4 Then Return False
        If G6.Text.Length <> 4 Then Return False
        Return True
    End Function
    ''' <summary>
    ''' Appliquer
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' The two keys are applied independently, so an incomplete one is skipped silently; the
        ' message and the OK result follow whatever was saved.
        If Me.IsValideLicence = True Then Selrazo.Config.MyLicenceProvider.MyLicence.SetLicence(Me.User.Text, Me.GetNumeroDeLicence)
        If Me.IsValideLicenceGEOCODAGE Then Selrazo.Config.MyLicenceProvider.MyLicence.SetLicenceGEOCODAGE(Me.GetNumeroDeLicenceGEOCODAGE)
        MsgBox(Selrazo.Config.MyLicenceProvider.MyLicence.GetInfoLicence & vbCrLf & "Vos informations ont été prises en compte et seront effectives au prochain démarrage.", vbInformation, "Licence")
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub
    ''' <summary>
    ''' Fermer
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub
    ''' <summary>
    ''' Retourne le numéro de licence saisie à l'interface.
    ''' </summary>
    Public Function GetNumeroDeLicence() As String
        ' Joins the six boxes in order; the result is 24 characters only after IsValideLicence
        ' succeeds.
        Return T1.Text & T2.Text & T3.Text & T4.Text & T5.Text & T6.Text
    End Function
    ''' <summary>
    ''' Retourne le numéro de licence GEOCODAGE saisie à l'interface.
    ''' </summary>
    Public Function GetNumeroDeLicenceGEOCODAGE() As String
        Return G1.Text & G2.Text & G3.Text & G4.Text & G5.Text & G6.Text
    End Function
    ''' <summary>
    ''' Aller sur le site web.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim Util As String = Selrazo.Config.MyLicenceProvider.MyLicence.GetLicenceUser
            Dim Str As String = "http:\\www.editeur.example\php\info.php?var=FromLight"
            ' The user parameter is added only when the current licence has a user name.
            If Util <> "" Then Str += "&UTILISATEUR=" & Util
            Str += "&FROM=LICENCE_LIGHT"
            Process.Start(Str)
        Catch ex As Exception
            ' Any failure to open the page shows a localized warning instead of an error.
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Config.13")
        End Try
    End Sub
    ''' <summary>
    ''' Demande de licence.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Opens the request form modally; its result is not used here.
        Dim F As New DemandeDeLicence
        F.ShowDialog()
    End Sub
End Class
End Namespace
