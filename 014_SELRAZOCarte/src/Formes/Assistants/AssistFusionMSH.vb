' Collects two existing source files and a destination path through file dialogs, turns them into
' the text of a FUSIONMSH procedure, and raises events so the host can display and compile that
' text. The three text boxes are the only state, and Button6 reads them all at once.
#Region "Imports"

Imports Selrazo.Windows.Forms
Imports Selrazo.Config.Déclarations

#End Region
Namespace Formes.Assistants
Public Class AssistFusionMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Event Compile(ByVal Code As String)
    Public Event AffichePGM(ByVal Code As String)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim O As New Selrazo.Windows.Forms.Librairies.OpenFile
        O.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        If O.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            F1Source.Text = O.FileName
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim O As New Selrazo.Windows.Forms.Librairies.SaveFile
        O.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        ' The destination is chosen through a save dialog, so the file need not exist yet;
        ' GetSyntaxe only requires this box to be non-empty.
        O.IsValideNameCouche = True
        If O.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            FDest.Text = O.FileName
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim O As New Selrazo.Windows.Forms.Librairies.OpenFile
        O.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        If O.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            F2Source.Text = O.FileName
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Only sets the dialog result, which closes a modal dialog without raising either event.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim txt As String = GetSyntaxe()
        ' In VB an empty string equals Nothing, so the "" returned on invalid input raises no
        ' event.
        If Not txt = Nothing Then
            ' When Genere is checked, AffichePGM is raised before Compile, both with the same
            ' text.
            If Genere.Checked Then
                RaiseEvent AffichePGM(txt)
            End If
            RaiseEvent Compile(txt)
        End If
    End Sub

    Private Function GetSyntaxe() As String
        ' File.Exists is false for an empty path, so blank source boxes fail here too.
        If System.IO.File.Exists(F1Source.Text) And _
        System.IO.File.Exists(F2Source.Text) And _
        Not FDest.Text = Nothing Then
            Dim s As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
            s &= "Proc FUSIONMSH ;" & vbCrLf
            ' Paths are inserted unquoted, e.g. "  Fichier1MSH C:\a.msh ;".
            s &= "  Fichier1MSH " & F1Source.Text & " ;" & vbCrLf
            s &= "  Fichier2MSH " & F2Source.Text & " ;" & vbCrLf
            s &= "  Sortie Fichier = " & FDest.Text & " ;" & vbCrLf
            s &= "Finproc ;" & vbCrLf
            Return s
        Else
            MsgBox("Les deux fichiers .msh sources et un chemin de destination sont requis", MsgBoxStyle.Exclamation, LANGMESSAGES.GetStringByNumber("Avertissement"))
            Return ""
        End If
    End Function

End Class
End Namespace
