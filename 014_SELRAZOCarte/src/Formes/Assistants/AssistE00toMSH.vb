' Builds the text of an E00TOMSH procedure from paths picked in the dialog and passes it to
' listeners through events. The browse handlers fill the source and destination boxes, either a
' single .e00 file with its output file or a pair of directories. The generate handler calls
' GetSyntaxe, raises AffichePGM with the text if asked, then raises Compile.
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Config
Namespace Formes.Assistants
Public Class AssistE00toMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Event Compile(ByVal Code As String)
    Public Event AffichePGM(ByVal Code As String)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim F As OpenFile = New OpenFile
        F.Filter = "Fichier E00 (*.e00)|*.e00"
        If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FSource.Text = F.FileName
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim F As SaveFile = New SaveFile
        F.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        F.IsValideNameCouche = True
        If F.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            FDest.Text = F.FileName
        End If
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Both directory pickers share FD, start from the last visited directory and write the
        ' chosen path back, so the next browse opens there.
        FD.SelectedPath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        If FD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            RSource.Text = FD.SelectedPath
            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = FD.SelectedPath
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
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
        Dim Cmd As String = GetSyntaxe()
        ' GetSyntaxe returns an empty string when no source is valid, and VB treats Nothing as an
        ' empty string in this comparison, so neither event is raised then.
        If Cmd <> Nothing Then
            ' AffichePGM is raised before Compile, so listeners see the text before compilation
            ' starts.
            If Genere.Checked Then
                RaiseEvent AffichePGM(Cmd)
            End If
            RaiseEvent Compile(Cmd)
        End If
    End Sub

    Private Function GetSyntaxe() As String
        Dim STR As String
        ' A source directory takes precedence: if RSource names an existing directory, FSource is
        ' ignored even when it also names an existing file.
        If IO.Directory.Exists(RSource.Text) Then
            STR = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
            STR &= "Proc E00TOMSH ;" & vbCrLf
            STR &= "  RepSource " & RSource.Text & " ;" & vbCrLf
            ' RepDest is written only if the destination directory already exists; otherwise the
            ' line is left out.
            If IO.Directory.Exists(RDest.Text) Then
                STR &= "  RepDest " & RDest.Text & " ;" & vbCrLf
            End If
            STR &= "Finproc ;" & vbCrLf
            Return STR
        ElseIf IO.File.Exists(FSource.Text) Then
            STR = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
            STR &= "Proc E00TOMSH ;" & vbCrLf
            STR &= "  FichierE00 " & FSource.Text & " ;" & vbCrLf
            ' Unlike RepDest, the output file is not checked for existence, so any non-empty FDest
            ' text is written.
            If FDest.Text <> Nothing Then
                STR &= "  FichierMSH " & FDest.Text & " ;" & vbCrLf
            End If
            STR &= "Finproc ;" & vbCrLf
            Return STR
        Else
            ' Execution then reaches the empty return below, which Button6_Click treats as no
            ' command.
            MsgBox("Un nom de table .e00 source est requis", MsgBoxStyle.Exclamation, LANGMESSAGES.GetStringByNumber("Avertissement"))
        End If
        Return ""
    End Function

End Class
End Namespace
