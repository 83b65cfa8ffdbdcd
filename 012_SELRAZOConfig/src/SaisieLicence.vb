''' <summary>
''' A license entry dialog. On load it shows the uppercased machine name and sets its captions in
''' the current language. It collects three keys, T, G and P, each typed into six boxes of four
''' characters; typed text is uppercased, overflow spills into the next box of the same group, and
''' focus moves on once a box is full. After the dialog closes with OK, callers use the Is…
''' functions to check the user name and each key, and the GetNumero… functions to read each key as
''' one string.
''' </summary>
Public Class SaisieLicence

    Private Sub SaisieLicence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Machine.Text = System.Environment.MachineName.ToUpper

        'Actualisation de la langue
        Me.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Text"))
        ' The resource key is the namespace, the form name and the control name, for example
        ' "Selrazo.Config.SaisieLicence.Label1". Renaming a control changes its key.
        Me.Button4.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Button4"))
        Me.Button3.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Button3"))
        Me.Label1.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Label1"))
        Me.Label2.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Label2"))
        Me.Label4.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Label4"))
        Me.Button1.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Button1"))
        Me.IsAfficheLicence.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "IsAfficheLicence"))
        Me.Button2.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Button2"))
        Me.Label6.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Label6"))
        Me.Label7.Text = LANGMESSAGES.GetStringByNumber(String.Concat("Selrazo.Config", ".", Me.Name, ".", "Label7"))
    End Sub

    ''' <summary>
    ''' One handler serves all eighteen key boxes. It relies on each name being one group letter
    ''' followed by one digit from 1 to 6: n is the box position and s chooses which six boxes fill
    ''' tbT.
    ''' </summary>
    Private Sub T1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T1.TextChanged, T2.TextChanged, T3.TextChanged, T4.TextChanged, T5.TextChanged, T6.TextChanged, G6.TextChanged, G5.TextChanged, G4.TextChanged, G3.TextChanged, G2.TextChanged, G1.TextChanged, P6.TextChanged, P5.TextChanged, P4.TextChanged, P3.TextChanged, P2.TextChanged, P1.TextChanged
        Dim t As TextBox = sender
        Dim n As Integer = CInt(t.Name.Substring(1, 1))
        Dim s As String = t.Name.Substring(0, 1)
        ' Declaring tbT(6) gives slots 0 to 6; slot 0 stays empty so that an index equals the
        ' digit in the box name.
        Dim tbT(6) As TextBox
        If s = "T" Then
            tbT(1) = Me.T1
            tbT(2) = Me.T2
            tbT(3) = Me.T3
            tbT(4) = Me.T4
            tbT(5) = Me.T5
            tbT(6) = Me.T6
        ElseIf s = "G" Then
            tbT(1) = Me.G1
            tbT(2) = Me.G2
            tbT(3) = Me.G3
            tbT(4) = Me.G4
            tbT(5) = Me.G5
            tbT(6) = Me.G6
        ElseIf s = "P" Then
            tbT(1) = Me.P1
            tbT(2) = Me.P2
            tbT(3) = Me.P3
            tbT(4) = Me.P4
            tbT(5) = Me.P5
            tbT(6) = Me.P6
        End If
        ' Assigning Text moves the caret, so its position is saved first and restored after
        ' uppercasing so typing continues in place.
        Dim pos As Integer = t.SelectionStart
        t.Text = t.Text.ToUpper
        t.SelectionStart = pos
        ' Pasting "ABCDEFGH" into T2 keeps "ABCD" and writes "EFGH" into T3, which fires this
        ' handler again for T3, so a long paste cascades through the following boxes; text beyond
        ' box 6 is dropped.
        If t.Text.Length > 4 Then
            Dim c As String = t.Text
            t.Text = c.Substring(0, 4)
            If n < 6 Then tbT(n + 1).Text = c.Substring(4)
        End If
        If t.Text.Length = 4 Then
            ' Moves forward in tab order with wrap-around, so the form's tab order must follow the
            ' box order for typing to flow from one box to the next.
            MyBase.SelectNextControl(t, True, True, False, True)
        End If

    End Sub

    ''' <summary>
    ''' An empty date counts as valid. Otherwise the text must parse with the current culture; on
    ''' failure, warning "Config.10" is shown and False blocks the OK button.
    ''' </summary>
    Public Function IsValideDate() As Boolean
        If DateExp.Text = "" Then Return True
        Try
            Dim d As Date = Date.Parse(DateExp.Text)
            Return True
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("Config.10")
            Return False
        End Try
    End Function
    ''' <summary>
    ''' True only when no user name is entered and PGM has text.
    ''' </summary>
    Public Function IsPGM() As Boolean
        'Est ce une licence de programme spéciale
        If User.Text = "" AndAlso Not PGM.Text = "" Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Checks lengths only, not characters. Because the TextChanged handler trims each box to four
    ''' characters, this amounts to requiring all six boxes full plus a user name.
    ''' </summary>
    Public Function IsValideLicence() As Boolean
        'User,T1,T2,T3,T4,T5,T6)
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
    ''' Same rule as IsValideLicence, applied to the G boxes.
    ''' </summary>
    Public Function IsValideLicenceGEOCODAGE() As Boolean
        'User,G1,G2,G3,G4,G5,G6)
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
    ''' Same rule as IsValideLicence, applied to the P boxes.
    ''' </summary>
    Public Function IsValideLicenceGPS() As Boolean
        'User,P1,P2,P3,P4,P5,P6)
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
        ' OK checks only the date; license checks are left to whoever reads the dialog afterwards.
        If Not IsValideDate() Then Exit Sub
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Public Function GetNumeroDeLicence() As String
        ' Joins the boxes in order, giving 24 characters once IsValideLicence is true and fewer
        ' when boxes are incomplete.
        Dim sNum As String = T1.Text + T2.Text + T3.Text + T4.Text + T5.Text + T6.Text
        Return sNum
    End Function
    Public Function GetNumeroDeLicenceGEOCODAGE() As String
        Dim sNum As String = G1.Text + G2.Text + G3.Text + G4.Text + G5.Text + G6.Text
        Return sNum
    End Function
    Public Function GetNumeroDeLicenceGPS() As String
        Dim sNum As String = P1.Text + P2.Text + P3.Text + P4.Text + P5.Text + P6.Text
        Return sNum
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim UTI As String = MyLicenceProvider.MyLicence.GetLicenceUser
            ' The current licence user is escaped before being appended, so spaces or "&" in the
            ' name cannot break the query. Any exception from the user lookup or from
            ' Process.Start shows warning "Config.13".
            Dim u As String = "http:\\www.editeur-logiciel.example\php\Licences.php?var=FromInfosDemandeLicence"
            If UTI <> "" Then u &= "&UTILISATEUR=" & Uri.EscapeDataString(UTI)
            Process.Start(u)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("Config.13")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Modal; its result is ignored and the fields of this dialog are not changed.
        Dim f As New DemandeDeLicence
        f.ShowDialog()
    End Sub

End Class
