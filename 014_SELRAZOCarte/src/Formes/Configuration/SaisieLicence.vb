' Dialog for entering a user name, two license keys of six four-character groups each (the T row
' and the G row) and an optional expiry date. One shared typing handler uppercases each group,
' caps it at four characters, spills any excess into the next box of the same row and moves focus
' on once a group is full. The OK button sets IsApplique only when the date is accepted, and
' Cancel clears it. Both buttons hide the form rather than close it, so IsApplique and the
' concatenated keys can still be read afterwards.
Namespace Formes.Configuration
Public Class SaisieLicence
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    ''' <summary>
    ''' True only after OK with an accepted date; reset to False by Cancel.
    ''' </summary>
    Public IsApplique As Boolean = False

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Box names must be one letter plus one digit: the letter selects the row and the digit (1–6)
    ''' is the group's position, used to find the next box.
    ''' </summary>
    Private Sub T1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles G6.TextChanged, G5.TextChanged, G4.TextChanged, G3.TextChanged, G2.TextChanged, G1.TextChanged, T6.TextChanged, T5.TextChanged, T4.TextChanged, T3.TextChanged, T2.TextChanged, T1.TextChanged
        Dim T As Selrazo.Windows.Forms.TextBox = CType(sender, Selrazo.Windows.Forms.TextBox)
        Dim N As Integer = CInt(T.Name.Substring(1, 1))
        Dim L As String = T.Name.Substring(0, 1)
        ' Index 0 stays empty so slots match the digits in the box names.
        Dim ListText(6) As Selrazo.Windows.Forms.TextBox

        If L = "T" Then
            ListText(1) = T1
            ListText(2) = T2
            ListText(3) = T3
            ListText(4) = T4
            ListText(5) = T5
            ListText(6) = T6
        ElseIf L = "G" Then
            ListText(1) = G1
            ListText(2) = G2
            ListText(3) = G3
            ListText(4) = G4
            ListText(5) = G5
            ListText(6) = G6
        End If
        ' Reassigning Text moves the caret, so its position is saved and restored.
        Dim Select_V As Integer = T.SelectionStart
        T.Text = T.Text.ToUpper
        T.SelectionStart = CShort(Select_V)
        ' Pasting "ABCDEFGH" into T2 leaves "ABCD" and sets T3 to "EFGH". That assignment raises
        ' T3's own TextChanged, so longer input cascades across boxes; in box 6 the excess is
        ' dropped.
        If T.Text.Length > 4 Then
            Dim T_ As String = T.Text
            T.Text = T_.Substring(0, 4)
            If N + 1 <= 6 Then
                ListText(N + 1).Text = T_.Substring(4)
            End If
        End If
        If T.Text.Length = 4 Then
            ' Moves forward in tab order, wrapping past the last control.
            Me.SelectNextControl(T, True, True, False, True)
        End If
    End Sub

    ''' <summary>
    ''' Checks only the user name and the T row; the G row and the date are not examined.
    ''' </summary>
    Public Function IsValideLicence() As Boolean
        If User.Text = "" Then
            Return False
        End If
        If T1.Text.Length <> 4 Then
            Return False
        End If
        If T2.Text.Length <> 4 Then
            Return False
        End If
        If T3.Text.Length <> 4 Then
            Return False
        End If
        If T4.Text.Length <> 4 Then
            Return False
        End If
        If T5.Text.Length <> 4 Then
            Return False
        End If
        If T6.Text.Length <> 4 Then
            Return False
        End If
        Return True
    End Function

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValideDate() = True Then
            IsApplique = True
            Me.Hide()
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        IsApplique = False
        Me.Hide()
    End Sub

    ''' <summary>
    ''' An empty date counts as valid. Any text DateTime.Parse accepts under the current culture
    ''' passes.
    ''' </summary>
    Public Function IsValideDate() As Boolean
        If DateExp.Text = "" Then
            Return True
        End If
        Dim D As DateTime
        Try
            D = DateTime.Parse(DateExp.Text)
        Catch e As Exception
            MsgBox("Le format de la date d'expiration n'est pas bon." + vbCrLf + _
                   "Le bon format est jj/mm/aaaa", MsgBoxStyle.Information, "Date d'expiration")
            Return False
        End Try
        Return True
    End Function

    Public Function GetNumeroDeLicence() As String
        ' With every group full this yields 24 characters.
        Return T1.Text + T2.Text + T3.Text + T4.Text + T5.Text + T6.Text
    End Function

    Public Function GetNumeroDeLicenceGEOCODAGE() As String
        Return G1.Text + G2.Text + G3.Text + G4.Text + G5.Text + G6.Text
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The licensed user name is escaped before going into the query string. Any launch
            ' failure is reported as Internet Explorer being absent.
            Process.Start("IExplore.exe", "http:\\www.editeur.example\php\inscription.php?var=DemandeLicence&Utilisateur=" + Uri.EscapeDataString(Config.MyLicenceProvider.MyLicence.GetLicenceUser()))
        Catch ex As Exception
            MsgBox("Cette procédure nécessite la présence d'Internet Explorer sur votre poste de travail", MsgBoxStyle.Information, "Internet Explorer")
        End Try
    End Sub
End Class
End Namespace
