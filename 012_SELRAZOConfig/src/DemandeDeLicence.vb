''' <summary>
''' A Windows Forms dialog that gathers a user's identity and contact details to request a full or
''' evaluation licence. GetTextAdresse builds a web address carrying every field as a query
''' parameter, along with the licence user, machine name and major version. Button3 opens that
''' address in the default handler after IsValid passes and then closes the dialog. Button2 shows
''' the same parameters as a table in a Formulaire. Button1 opens a quote page without checking the
''' fields.
''' </summary>
Public Class DemandeDeLicence
    Inherits System.Windows.Forms.Form

    Private Sub DemandeDeLicence_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The upper-cased machine name fills the Machine box, which IsValid requires to be
        ' non-empty and which GetTextAdresse sends as the Machine parameter.
        Machine.Text = System.Environment.MachineName.ToUpper
        ' Each caption comes from the key "Selrazo.Config." & Name & "." & control name, where
        ' Name is the form's own Name property.
        Me.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Text")
        Me.Label1.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label1")
        Me.Label2.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label2")
        Me.Label3.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label3")
        Me.Label4.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label4")
        Me.Label5.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label5")
        Me.Label6.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label6")
        Me.Label7.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label7")
        Me.Label8.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label8")
        Me.Label9.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label9")
        Me.Label13.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label13")
        Me.Label15.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Label15")
        Me.GroupBox1.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".GroupBox1")
        Me.Button1.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Button1")
        Me.IsEvaluation.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".IsEvaluation")
        Me.IsComplet.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".IsComplet")
        Me.Button4.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Button4")
        Me.Button3.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Button3")
        Me.Aide.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Aide")
        Me.Button2.Text = LANGMESSAGES.GetStringByNumber("Selrazo.Config." & Name & ".Button2")
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' An invalid form is not reported here: the dialog simply closes with Cancel.
        If (IsValid()) Then
            Dim adresse As String=GetTextAdresse()
            Try
                Process.Start(adresse)
                ' Setting DialogResult on a modal form closes it, so OK is returned only once
                ' Process.Start has not thrown.
                Me.DialogResult = Windows.Forms.DialogResult.OK
            Catch ex As Exception
                ' If the address cannot be opened, a warning is shown and DialogResult is left
                ' unset, so the dialog stays open.
                LANGMESSAGES.GetAvertissement("Config.11")
            End Try
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Sub

    Private Function GetTextAdresse() As String
        Dim typelicence As String
        ' PRENOM.Substring(0, 2) needs at least two characters, which IsValid guarantees in both
        ' callers. For example, NOM " Van Dam " and PRENOM "Lea" give "VanDam_Le", then
        ' "VANDAM_LE".
        Dim logname As String = NOM.Text.Trim.Replace(" ", "") & "_" & PRENOM.Text.Substring(0, 2)
        logname = logname.ToUpper
        ' When IsComplet is unchecked, the request is always an evaluation.
        If Me.IsComplet.Checked Then
            typelicence = "Complete"
        Else
            typelicence = "Evaluation"
        End If
        Dim content As String = "http:\\www.editeur.example\php\LicenceLogiciel.php?var=Direct"
        ' Field texts are appended as typed. age and comment are sent empty, and logname is used
        ' for login, pwd and pwd2.
        content = content & "&nom=" & NOM.Text _
                            & "&prenom=" & PRENOM.Text _
                            & "&adresse=" & ADRESSE.Text _
                            & "&ville=" & VILLE.Text _
                            & "&cp=" & CP.Text _
                            & "&profession=" & PROF.Text _
                            & "&age=&email=" & EMAIL.Text _
                            & "&telpro=" & TFIXE.Text _
                            & "&telperso=" & TPORT.Text _
                            & "&comment=&licence=" & typelicence _
                            & "&login=" & logname _
                            & "&pwd=" & logname _
                            & "&pwd2=" & logname


        ' UTILISATEUR is added only when a licence user exists, while Machine and version are
        ' always appended.
        Dim user As String = MyLicenceProvider.MyLicence.GetLicenceUser
            If user <> "" Then
                content = content & "&UTILISATEUR=" & user
            End If
            content = content & "&Machine=" & Machine.Text
            content = content & "&version=" & MyLicenceProvider.MyLicence.GetMajorVersion
            Return content
    End Function

    Private Function IsValid() As Boolean
        If Me.NOM.Text = "" Then Return False
        If Me.Machine.Text = "" Then Return False
        ' These checks cover the two-character minimum that GetTextAdresse relies on for PRENOM.
        If Me.NOM.Text.Length < 2 Then Return False
        If Me.PRENOM.Text = "" Then Return False
        If Me.PRENOM.Text.Length < 2 Then Return False
        If Me.EMAIL.Text = "" Then Return False
        If Me.EMAIL.Text.IndexOf("@") < 0 Then Return False
        If Me.EMAIL.Text.IndexOf(".") < 0 Then Return False
        If Me.EMAIL.Text.LastIndexOf(".") < Me.EMAIL.Text.IndexOf("@") Then Return False
        Return True
    End Function

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            Dim user As String = MyLicenceProvider.MyLicence.GetLicenceUser
            ' The quote request needs none of the form fields, so it skips IsValid. On failure it
            ' shows the same warning as Button3 and does not close the dialog.
            Dim content As String = "http:\\www.editeur.example\php\LogicielDevis.php?var=FromLogiciel"
            If user <> "" Then
                content = content & "&UTILISATEUR=" & user
        End If
            Process.Start(content)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("Config.11")
        End Try
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If (IsValid()) Then
            Dim adresse As String = GetTextAdresse()

            ' Mise en forme du texte avec un retour par & 
            Dim tabStr As String()
            Dim tabStr2 As String()
            ' Splitting on & leaves the base address and var=Direct in element 0, which the loop
            ' skips by starting at 1.
            tabStr = adresse.Split("&"c)
            Dim rslt As String = ""
            Dim var As String
            Dim i As Integer
            For i = 1 To tabStr.Length - 1
                var = tabStr(i)
                tabStr2 = var.Split("="c)
                rslt = rslt & tabStr2(0) & vbTab & vbTab & "=" & vbTab
                If tabStr2.Length > 1 Then
                    rslt = rslt & tabStr2(1)
                End If
                rslt = rslt & vbCrLf
            Next

            Dim F As New Formulaire(rslt)
            F.ShowDialog()
        Else
            ' Unlike Button3, an invalid form here raises a warning and keeps the dialog open.
            LANGMESSAGES.GetAvertissement("Config.12")
        End If
    End Sub
End Class
