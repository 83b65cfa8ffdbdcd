' Lets the user choose a program folder and a data folder, checks or creates them, runs the
' installation through LanceInstall, and can start Cynorel.exe when the form closes. On load, the
' two folder boxes are filled with current paths or fallback folders. The install button then
' validates both folders and records whether installation succeeded in IsInstall, and the close
' button reads that flag. The title bar is painted with a bitmap from an embedded resource, which
' is cached in mBitmap until the form closes, plus a title that shrinks to fit.
Imports System.IO

Public Class Chemins

    ''' <summary>
    ''' Set only by the install button; Button5 reads it so the program is launched only after a
    ''' successful install.
    ''' </summary>
    Dim IsInstall As Boolean = False


    ''' <summary>
    ''' Each missing root folder is created with MakeLibrary. If that fails, a message is shown and
    ''' False is returned before any subfolder is made.
    ''' </summary>
    Private Function IsValide() As Boolean
        If Not Directory.Exists(PGMPath.Text) Then
            If Not MakeLibrary(PGMPath.Text) Then
                MsgBox("Le chemin " + PGMPath.Text + " n'est pas valide !", MsgBoxStyle.Information, "Installation")
                Return False
            End If
        End If
        If Not Directory.Exists(DataPath.Text) Then
            If Not MakeLibrary(DataPath.Text) Then
                MsgBox("Le chemin " + DataPath.Text + " n'est pas valide !", MsgBoxStyle.Information, "Installation")
                Return False
            End If
        End If

        'Cération des dossiers utiles pendant l'utilisation du logiciel 
        MakeLibrary(DataPath.Text + "\Images")
        MakeLibrary(DataPath.Text + "\Journal")
        MakeLibrary(DataPath.Text + "\Cartes")
        MakeLibrary(DataPath.Text + "\Couleurs")
        MakeLibrary(DataPath.Text + "\DonneesSources")
        MakeLibrary(DataPath.Text + "\Aide")
        MakeLibrary(DataPath.Text + "\Temp")
        MakeLibrary(DataPath.Text + "\PGM")
        MakeLibrary(DataPath.Text + "\WORK")
        MakeLibrary(DataPath.Text + "\SYMBOLES")

        ' The subfolder results are ignored, so once both root folders exist this always returns
        ' True.
        Return True
    End Function

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If IsValide() Then
            ' Disabling Button5 keeps the form from being closed through it while the install
            ' runs.
            Button5.Enabled = False
            IsInstall = LanceInstall(Me, PGMPath.Text, DataPath.Text)
            If IsInstall Then
                MsgBox("Installation terminée avec succès !", MsgBoxStyle.Exclamation, "Installation de Cynorel")
            Else
                MsgBox("l'installation a échoué !", MsgBoxStyle.Exclamation, "Installation de Cynorel")
            End If
            Button5.Enabled = True
            IsLaunch.Enabled = True
            ' Hiding the install button means installation can run only once per opening of the
            ' form.
            Button2.Visible = False
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim Licence As DemandeLicence.SaisieLicence = New DemandeLicence.SaisieLicence()
        Licence.ShowDialog()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Launches only if the install succeeded, the executable exists in the program folder and
        ' the launch box is checked. The form closes in every case.
        If IsInstall AndAlso (File.Exists(Path.Combine(PGMPath.Text, "Cynorel.exe")) And IsLaunch.Checked) Then
            Process.Start(Path.Combine(PGMPath.Text, "Cynorel.exe"))
        End If
        Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim tmp As New FolderBrowserDialog()
        ' The dialog opens at the current path; cancelling leaves the text box unchanged.
        tmp.SelectedPath = PGMPath.Text
        If tmp.ShowDialog() = Windows.Forms.DialogResult.OK Then
            PGMPath.Text = tmp.SelectedPath
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim tmp As New FolderBrowserDialog()
        tmp.SelectedPath = DataPath.Text
        If tmp.ShowDialog() = Windows.Forms.DialogResult.OK Then
            DataPath.Text = tmp.SelectedPath
        End If
    End Sub

    Private Sub Chemins_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DataPath.Text = GetCurrentPathData()
        ' An empty result falls back to a Cynorel folder in the user's application data.
        If DataPath.Text = "" Then
            DataPath.Text = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Cynorel")
        End If

        PGMPath.Text = GetCurrentPGMPath()
        If PGMPath.Text = "" Then
            PGMPath.Text = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "Cynorel")
        End If
        ' Applies to whichever program path was chosen. For example, an empty stored path plus a
        ' non-writable Program Files gives ApplicationData\Cynorel\Program.
        If Not CheckWritePermission(PGMPath.Text) Then
            PGMPath.Text = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Cynorel", "Program")
        End If

    End Sub

    ''' <summary>
    ''' Loaded once from the embedded resource on the first paint and disposed when the form closes.
    ''' </summary>
    Private mBitmap As Bitmap
    Private Sub DrawLogo(ByVal g As Graphics)
        If mBitmap Is Nothing Then
            Dim localAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim lstream As New StreamReader(localAssembly.GetManifestResourceStream("SELRAZO.Install.BarreFenetre.bmp"))
            mBitmap = New Bitmap(lstream.BaseStream)
            lstream.Close()
        End If

        Dim m_bmp As Bitmap
        ' Forms wider than 600 get a copy scaled to the form width and the title bar height.
        ' Otherwise the cached bitmap itself is used and made transparent.
        If (Me.Width > 600) Then
            m_bmp = New Bitmap(mBitmap, Me.Width, BarreTitre.Height)
        Else
            m_bmp = mBitmap

        End If

        m_bmp.MakeTransparent(Color.White)

        g.DrawImage(m_bmp, 0, 0)
        ' Only the scaled copy is disposed; the cached bitmap is kept for later paints.
        If Not m_bmp Is mBitmap Then m_bmp.Dispose()

        ' Shifted 5 pixels up and made 5 pixels wider than the form.
        Dim Rectangle1 As New RectangleF(0, -5, Me.Width + 5, BarreTitre.Height)
        Dim sfLine As New StringFormat()
        sfLine.Alignment = StringAlignment.Center
        sfLine.LineAlignment = StringAlignment.Center
        Dim br As New SolidBrush(Color.White)
        Dim font1 As New Font(Me.Font.FontFamily, 20, System.Drawing.FontStyle.Bold)
        Dim strSize As SizeF = g.MeasureString("Installation de Cynorel " + GetVersion(), font1)

        ' Lowers the font by 2 points until the title is at most 50 high and no wider than the
        ' form. From 20 the sizes run 18, 16 and so on, and stop at 2 because the next step would
        ' reach zero.
        While strSize.Height > 50 Or strSize.Width > Me.Width
            If font1.Size - 2 <= 0 Then Exit While
            Dim font2 As New Font(Me.Font.FontFamily, font1.Size - 2, System.Drawing.FontStyle.Bold)
            font1.Dispose()
            font1 = font2
            strSize = g.MeasureString("Installation de Cynorel " + GetVersion(), font1)

        End While

        ' If shrinking ended at 2 points, the title is not drawn at all.
        If font1.Size - 2 > 0 Then g.DrawString("Installation de Cynorel " + GetVersion(), font1, br, Rectangle1, sfLine)

        font1.Dispose()
        br.Dispose()
        sfLine.Dispose()

    End Sub

    Private Sub BarreTitre_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles BarreTitre.Paint
        DrawLogo(e.Graphics)
    End Sub

    Private Sub MyToolBoxStyle_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Releases the cached title bitmap when the form closes.
        If Not mBitmap Is Nothing Then
            mBitmap.Dispose()
        End If
    End Sub
End Class
