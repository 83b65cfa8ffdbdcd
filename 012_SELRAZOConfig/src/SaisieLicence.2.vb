''' <summary>
''' Licence-entry dialog that collects three licence keys, each split across six four-character
''' boxes (the T, G and P series), along with a user name, a programming code and an expiry date.
''' One shared TextChanged handler upper-cases input, caps each box at four characters, pushes
''' overflow into the next box of the same series and moves focus on once a box is full. The public
''' Is... functions check that entries are complete, and the Get... functions join the six boxes of
''' a series into one key. The OK button closes the dialog only when the expiry date is empty or
''' parses.
''' </summary>
Public Class SaisieLicence

    Private Sub SaisieLicence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Machine.Text = System.Environment.MachineName.ToUpper
    End Sub

    Private Sub T1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles G1.TextChanged, G2.TextChanged, G3.TextChanged, G4.TextChanged, G5.TextChanged, G6.TextChanged, T1.TextChanged, T2.TextChanged, T3.TextChanged, T4.TextChanged, T5.TextChanged, T6.TextChanged, P1.TextChanged, P2.TextChanged, P3.TextChanged, P4.TextChanged, P5.TextChanged, P6.TextChanged
        ' Tous les changements de txt
        Dim tb As TextBox = CType(sender, TextBox)
        ' The first character of the control name selects the series and the second gives the
        ' position, so "T3" yields StrText "T" and NumText 3.
        Dim NumText As Integer = CInt(tb.Name.Substring(1, 1))
        Dim StrText As String = tb.Name.Substring(0, 1)
        ' Slot 0 stays unused so that NumText indexes slots 1 to 6 directly.
        Dim LsTextBox(6) As TextBox
        If StrText = "T" Then
            LsTextBox(1) = T1
            LsTextBox(2) = T2
            LsTextBox(3) = T3
            LsTextBox(4) = T4
            LsTextBox(5) = T5
            LsTextBox(6) = T6
        ElseIf StrText = "G" Then
            LsTextBox(1) = G1
            LsTextBox(2) = G2
            LsTextBox(3) = G3
            LsTextBox(4) = G4
            LsTextBox(5) = G5
            LsTextBox(6) = G6
        ElseIf StrText = "P" Then
            LsTextBox(1) = P1
            LsTextBox(2) = P2
            LsTextBox(3) = P3
            LsTextBox(4) = P4
            LsTextBox(5) = P5
            LsTextBox(6) = P6
        End If
        Dim selstart As Integer
        ' Assigning Text resets the caret, so it is saved and restored; the TextChanged raised by
        ' that assignment then finds the text already upper-case.
        selstart = tb.SelectionStart
        tb.Text = tb.Text.ToUpper()
        tb.SelectionStart = selstart

        ' Pasting "ABCDEFGH" into T2 leaves "ABCD" in T2 and writes "EFGH" into T3, whose own
        ' handler trims again and cascades further; overflow in box 6 is dropped.
        If tb.Text.Length > 4 Then
            Dim str As String = tb.Text
            tb.Text = str.Substring(0, 4)
            If NumText < 6 Then
                LsTextBox(NumText + 1).Text = str.Substring(4)
            End If
        End If
        ' se positioner sur le suivant 
        ' si controle plein
        If tb.Text.Length = 4 Then
            ' Focus follows tab order, with wrap-around, rather than jumping to the next box by
            ' name.
            SelectNextControl(tb, True, True, False, True)
        End If
    End Sub
    Public Function IsValideDate() As Boolean
        ' control validit de la date
        If DateExp.Text = "" Then
            ' An empty expiry date counts as valid, so the dialog can close without one.
            Return True
        End If
        Try
            ' Parsing follows the current culture; any failure shows the jj/mm/aaaa hint and
            ' returns False.
            Dim dt As DateTime = DateTime.Parse(DateExp.Text)
            Return True
        Catch x As Exception

            MsgBox("Le format de la date d'expiration n'est pas bon." + vbCrLf + _
                 "Le bon format est jj/mm/aaaa", MsgBoxStyle.Information, "Date d'expiration")
            Return False
        End Try
    End Function
    Public Function IsPGM() As Boolean
        ' control de la programcation   

        If User.Text <> "" Then Return False
        If PGM.Text = "" Then Return False
        Return True
    End Function
    Public Function IsValideLicence() As Boolean
        ' control la saisie complete de la licence
        If User.Text = "" Then Return False
        ' The change handler keeps each box at four characters or fewer, so these checks test
        ' completeness: a full key is six groups of exactly four.
        If T1.Text.Length <> 4 Then Return False
        If T2.Text.Length <> 4 Then Return False
        If T3.Text.Length <> 4 Then Return False
        If T4.Text.Length <> 4 Then Return False
        If T5.Text.Length <> 4 Then Return False
        If T6.Text.Length <> 4 Then Return False
        Return True
    End Function

    Public Function IsValideLicenceGEOCODAGE() As Boolean
        ' control la saisie complete de la licence
        If User.Text = "" Then Return False
        If G1.Text.Length <> 4 Then Return False
        If G2.Text.Length <> 4 Then Return False
        If G3.Text.Length <> 4 Then Return False
        If G4.Text.Length <> 4 Then Return False
        If G5.Text.Length <> 4 Then Return False
        If G6.Text.Length <> 4 Then Return False
        Return True
    End Function
    Public Function IsValideLicenceGPS() As Boolean
        ' control la saisie complete de la licence
        If User.Text = "" Then Return False
        If P1.Text.Length <> 4 Then Return False
        If P2.Text.Length <> 4 Then Return False
        If P3.Text.Length <> 4 Then Return False
        If P4.Text.Length <> 4 Then Return False
        If P5.Text.Length <> 4 Then Return False
        If P6.Text.Length <> 4 Then Return False
        Return True
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Setting DialogResult closes the modal dialog; only the date is checked here.
        If IsValideDate() Then Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub
    Public Function GetNumeroDeLicence() As String
        Dim str As String
        ' A complete key gives a 24-character string; partial boxes are joined as they are.
        str = T1.Text + _
        T2.Text + _
        T3.Text + _
        T4.Text + _
        T5.Text + _
        T6.Text
        Return str
    End Function
    Public Function GetNumeroDeLicenceGEOCODAGE() As String
        Dim str As String
        str = G1.Text + _
        G2.Text + _
        G3.Text + _
        G4.Text + _
        G5.Text + _
        G6.Text
        Return str
    End Function
    Public Function GetNumeroDeLicenceGPS() As String
        Dim str As String
        str = P1.Text + _
        P2.Text + _
        P3.Text + _
        P4.Text + _
        P5.Text + _
        P6.Text
        Return str
    End Function
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' demarre le navigateur pour aller sur la page d'achat de licence
        Try
            ' The user name comes from the licence provider, not from the User box, and is
            ' URI-escaped before being appended to the query.
            Dim utilisateur As String = MyLicenceProvider.MyLicence.GetLicenceUser()
            Dim UrlDemnaded As String
            UrlDemnaded = "http:\\www.licences-geo.example\php\Portail.php?var=FromInfosDemandeLicence"
            If utilisateur <> "" Then
                UrlDemnaded = UrlDemnaded & "&UTILISATEUR=" & Uri.EscapeDataString(utilisateur)
            End If
            ' Any exception, including a missing browser executable, ends in the same message.
            System.Diagnostics.Process.Start("IExplore.exe", UrlDemnaded)
        Catch ex As Exception
            MsgBox("Cette procédure nécessite la présence d'Internet Explorer sur votre poste de travail" + vbCrLf + _
            "Vous pouvez obtenir la clé en vous inscrivant sur le site www.licences-geo.example")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim dmd As New DemandeDeLicence
        ' The request dialog is shown modally and its result is not used.
        dmd.ShowDialog()

    End Sub


End Class
