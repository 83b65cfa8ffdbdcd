' Windows Forms dialog where the user picks a program folder and a data folder, installs into them
' and may then start Cynorel.exe. Load fills both paths with defaults, Button3 and Button4 let the
' user browse to change them, Button2 checks the folders and runs Main.LanceInstall, and Button5
' closes the dialog. The IsInstall field carries the install result from Button2 to Button5.
Imports System.IO

Public Class Chemins

    ''' <summary>
    ''' Stays False until Main.LanceInstall returns True in Button2_Click, so Button5 never launches
    ''' anything before a successful install.
    ''' </summary>
    Private IsInstall As Boolean = False
    ''' <summary>
    ''' Checks the program folder first, then the data folder. Each must exist or be created by
    ''' Main.MakeLibrary, and the first failure shows the localized "Install.6" message with PATH
    ''' replaced by that path and returns False before any data subfolder is made.
    ''' </summary>
    Private Function IsValide() As Boolean

        If Not Directory.Exists(Me.PGMPath.Text) AndAlso Not Main.MakeLibrary(Me.PGMPath.Text) Then
            MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.6", "PATH", Me.PGMPath.Text), MsgBoxStyle.Information, Main.LANGMESSAGES.GetStringByNumber("Avertissement"))
            Return False
        End If

        If Not Directory.Exists(Me.DataPath.Text) AndAlso Not Main.MakeLibrary(Me.DataPath.Text) Then
            MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.6", "PATH", Me.DataPath.Text), MsgBoxStyle.Information, Main.LANGMESSAGES.GetStringByNumber("Avertissement"))
            Return False
        End If

        ' The results of these subfolder calls are ignored, so a failure here still lets IsValide
        ' return True.
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "Images"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "Journal"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "Cartes"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "Couleurs"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "DonneesSources"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "Aide"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "Temp"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "PGM"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "WORK"))
        Main.MakeLibrary(Path.Combine(Me.DataPath.Text, "SYMBOLES"))

        Return True

    End Function

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        ' If validation fails, nothing changes and Button2 stays visible, so the user can fix the
        ' paths and try again.
        If Me.IsValide Then
            ' Button5 is disabled while the install runs, so the dialog cannot be closed through
            ' it in the meantime.
            Me.Button5.Enabled = False
            Me.IsInstall = Main.LanceInstall(Me, Me.PGMPath.Text, Me.DataPath.Text)
            If Me.IsInstall Then
                MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.2") & " ", MsgBoxStyle.Exclamation, Main.LANGMESSAGES.GetStringByNumber("Install.1"))
            Else
                MsgBox(Main.LANGMESSAGES.GetStringByNumber("Install.3"), MsgBoxStyle.Exclamation, Main.LANGMESSAGES.GetStringByNumber("Install.1"))
            End If
            Me.Button5.Enabled = True
            Me.IsLaunch.Enabled = True
            ' Hiding Button2 after any install attempt, whether it succeeded or not, allows only
            ' one attempt per showing of the dialog.
            Me.Button2.Visible = False
        End If


    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim demande As New DemandeContact()
        demande.ShowDialog()
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        ' Launching needs a successful install, an existing Cynorel.exe and the box checked. The
        ' box can only be changed after an install attempt.
        If Me.IsInstall AndAlso (File.Exists(Path.Combine(Me.PGMPath.Text, "Cynorel.exe")) And Me.IsLaunch.Checked) Then
            Process.Start(Path.Combine(Me.PGMPath.Text, "Cynorel.exe"))
        End If
        ' Setting DialogResult on a modal form closes it with OK, whether or not the program was
        ' started.
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim openDlg = New FolderBrowserDialog()
        ' Starts the browser at the current text. If the dialog is cancelled, the path is left
        ' unchanged.
        openDlg.SelectedPath = Me.PGMPath.Text
        If openDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.PGMPath.Text = openDlg.SelectedPath
        End If

    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim openDlg = New FolderBrowserDialog()
        openDlg.SelectedPath = Me.DataPath.Text
        If openDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Me.DataPath.Text = openDlg.SelectedPath
        End If
    End Sub

    Private Sub Chemins_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        ' The data path comes from MyTelechargement.GetCurrentPathData, or ApplicationData\Cynorel
        ' if that is empty. If the path is not writable, it falls back to UserProfile\Cynorel,
        ' which is not checked again.
        Me.DataPath.Text = MyTelechargement.GetCurrentPathData()
        If Me.DataPath.Text = "" Then
            Me.DataPath.Text = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Cynorel")
        End If
        If Not MyTelechargement.CheckWritePermission(Me.DataPath.Text) Then
            Me.DataPath.Text = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Cynorel")
        End If

        ' Same order as for the data path, with ProgramFilesX86\Cynorel as the default when
        ' MyTelechargement.GetCurrentPGMPath returns an empty string.
        Me.PGMPath.Text = MyTelechargement.GetCurrentPGMPath()
        If Me.PGMPath.Text = "" Then
            Me.PGMPath.Text = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFilesX86), "Cynorel")
        End If

        ' Without write access, the program goes under the user's ApplicationData folder, in
        ' Cynorel\Program.
        If Not MyTelechargement.CheckWritePermission(Me.PGMPath.Text) Then
            Me.PGMPath.Text = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Cynorel")
            Me.PGMPath.Text = System.IO.Path.Combine(Me.PGMPath.Text, "Program")
        End If

        Me.LabelVersion.Text = MyTelechargement.GetVersion()
        ' " (x86)" is always added after the version text.
        Me.LabelVersion.Text &= " (x86)"

    End Sub

End Class
