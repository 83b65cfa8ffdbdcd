Namespace Formes
Public Class SaisieLicenceGPS
    ''' <summary>
    ''' Shows the local machine name in upper case when the form loads.
    ''' </summary>
    Private Sub SaisieLicenceGPS_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Machine.Text = System.Environment.MachineName.ToUpper
    End Sub

    ''' <summary>
    ''' Shared by all six key boxes. It upper-cases the text, cuts it to 4 characters and moves any
    ''' extra into the next box. For example, pasting "ABCDEFGH" into T1 leaves "ABCD" and puts
    ''' "EFGH" into T2, which raises T2's own handler in turn, so a long paste flows on through the
    ''' boxes.
    ''' </summary>
    Private Sub T2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles T1.TextChanged, _
                                                                                            T2.TextChanged, _
                                                                                            T3.TextChanged, _
                                                                                            T4.TextChanged, _
                                                                                            T5.TextChanged, _
                                                                                            T6.TextChanged
        Dim T As TextBox = sender
        ' Takes the box number from the second character of the control name, so "T3" gives 3.
        ' This works only while names are "T" plus one digit.
        Dim Numerot As Integer = T.Name.Substring(1, 1)
        Dim Lettre As String = T.Name.Substring(0, 1)
        ' Slots 1 to 6 match the box numbers, and slot 0 stays unused.
        Dim Arr(6) As TextBox
        If Lettre = "T" Then
            Arr(1) = T1
            Arr(2) = T2
            Arr(3) = T3
            Arr(4) = T4
            Arr(5) = T5
            Arr(6) = T6
        End If
        ' Setting Text moves the caret, so its position is saved here and restored after
        ' upper-casing.
        Dim P As Integer = T.SelectionStart
        T.Text = T.Text.ToUpper
        T.SelectionStart = P
        If T.Text.Length > 4 Then
            Dim S As String = T.Text
            T.Text = S.Substring(0, 4)
            ' T6 has no next box, so anything past its fourth character is dropped.
            If Numerot < 6 Then
                Arr(Numerot + 1).Text = S.Substring(4)
            End If
        End If
        If T.Text.Length = 4 Then
            ' Once a box is full, focus moves to the next control in tab order, wrapping around at
            ' the end.
            SelectNextControl(T, True, True, False, True)
        End If

    End Sub

    ''' <summary>
    ''' The licence is valid only with a non-empty user and exactly 4 characters in each of the six
    ''' boxes.
    ''' </summary>
    Public Function IsValideLicence() As Boolean
        If User.Text = "" Then Return False
        If T1.Text.Length <> 4 Then Return False
        If T2.Text.Length <> 4 Then Return False
        If T3.Text.Length <> 4 Then Return False
        If T4.Text.Length <> 4 Then Return False
        If T5.Text.Length <> 4 Then Return False
        If T6.Text.Length <> 4 Then Return False
        Return True
    End Function

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If IsValideLicence() Then
            Selrazo.Config.MyLicenceGPSProvider.MyLicenceGPS.SetLicence(User.Text, Me.GetNumeroDeLicence)
        End If
        ' This message and the OK result follow whether or not the licence was stored.
        MsgBox(Selrazo.Config.MyLicenceGPSProvider.MyLicenceGPS.GetInfoLicence & vbCrLf & "Vos informations ont été prises en compte et seront effectives au prochain démarrage.", MsgBoxStyle.Information, "Licence")
        Me.DialogResult = Windows.Forms.DialogResult.OK

    End Sub


    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Function GetNumeroDeLicence() As String
        ' Gives a 24-character key with no separators when the form is valid.
        Return T1.Text & T2.Text & T3.Text & T4.Text & T5.Text & T6.Text
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim Utilisateur As String = Selrazo.Config.MyLicenceGPSProvider.MyLicenceGPS.GetLicenceUser
            Dim URL As String = "http:\\www.cynorel.example\php\Cynorel.php?var=GPS"
            If Utilisateur <> "" Then
                ' The user name is escaped so that spaces or '&' cannot break the query string.
                URL &= "&UTILISATEUR=" & Uri.EscapeDataString(Utilisateur)
            End If
            URL &= "&FROM=LICENCE_GPS"
            Process.Start(URL)
        Catch ex As Exception
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Config.13")
        End Try
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Opens the licence request form modally; its result is not used.
        Dim S As New DemandeDeLicenceGPS
        S.ShowDialog()
    End Sub
End Class
End Namespace
