' Collects a source .ai file and a destination folder, turns them into a short AITOMSH procedure
' script and hands it to listeners through the events. Button6 drives the flow: GetSyntaxe checks
' both paths and builds the text, then AffichePGM (only when Genere is checked) and Compile are
' raised in that order with the same script.
Imports Selrazo.Config.Déclarations
Namespace Formes.Assistants
Public Class AssistAItoMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Event Compile(ByVal Code As String)
    Public Event AffichePGM(ByVal Code As String)

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim FD As New Selrazo.Windows.Forms.Librairies.OpenFile
        FD.Filter = "Fichier AI (*.ai)|*.ai"
        If FD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            FSource.Text = FD.FileName
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Browsing starts at the last folder visited, and a confirmed choice is written back to
        ' the shared configuration so later dialogs reopen there.
        FD.SelectedPath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        If FD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            RDest.Text = FD.SelectedPath
            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = FD.SelectedPath
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim C As String = GetSyntaxe()
        ' GetSyntaxe returns "" when a check fails, and a VB string compared with Nothing equals
        ' "", so no event is raised then.
        If C <> Nothing Then
            If Genere.Checked Then
                RaiseEvent AffichePGM(C)
            End If
            RaiseEvent Compile(C)
        End If

    End Sub
    Private Function GetSyntaxe() As String

        ' The source file is checked before the folder, so when both are missing only the file
        ' message appears.
        If System.IO.File.Exists(FSource.Text) Then
            Dim C As String

            C = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf

            C = C & "Proc AITOMSH ;" & vbCrLf
            C = C & "  FichierAI " & FSource.Text & " ;" & vbCrLf
            'Répertoire de destination
            If System.IO.Directory.Exists(RDest.Text) Then
                C = C & "  RepDest " & RDest.Text & " ;" & vbCrLf
            Else
                MsgBox("Un répertoire de destination est requis", MsgBoxStyle.Exclamation, LANGMESSAGES.GetStringByNumber("Avertissement"))
                Return ""
            End If

            C = C & "Finproc ;" & vbCrLf

            Return C
        Else
            MsgBox("Un nom de fichier .ai source est requis", MsgBoxStyle.Exclamation, LANGMESSAGES.GetStringByNumber("Avertissement"))
            Return ""
        End If

    End Function


End Class
End Namespace
