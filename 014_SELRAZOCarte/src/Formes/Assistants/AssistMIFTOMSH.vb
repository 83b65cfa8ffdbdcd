' Collects either a single MIF source file or a source folder, each with an optional destination,
' and turns the choice into MIFTOMSH procedure text. The browse buttons only fill the text fields.
' Nothing is checked until Button6 calls GetSyntaxe, which reads the fields at that moment. The
' text goes out through the AffichePGM and Compile events, so the host decides what to do with it.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Windows.Forms

Namespace Formes.Assistants
''' <summary>
''' Assistant de cynoreln MIF/MID en SHAPE
''' </summary>
Public Class AssistMIFTOMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
#Region "Evènements"

    ''' <summary>
    ''' Evènement pour indiquer que le programme est prêt pour la compilation.
    ''' </summary>
    ''' <param name="Code">Code PGM</param>
    Public Event Compile(ByVal Code As String)

    ''' <summary>
    ''' Evènement pour indiquer que le programme peut être écrit comme source pour un Editeur.
    ''' </summary>
    ''' <param name="Code">Code PGM</param>
    Public Event AffichePGM(ByVal Code As String)

#End Region

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Only fills FSource; GetSyntaxe later checks that the field names an existing file before
        ' using it.
        Dim f As New Selrazo.Windows.Forms.Librairies.OpenFile
        f.Filter = "Mapinfo Interchange (*.mif)|*.mif"
        If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.FSource.Text = f.FileName
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim f As New Selrazo.Windows.Forms.Librairies.SaveFile
        f.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
        f.IsValideNameCouche = True
        If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.FDest.Text = f.FileName
        End If

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Both folder buttons share the FD dialog and open at the last visited folder. They update
        ' that shared setting only on OK, so cancelling leaves it unchanged.
        Me.FD.SelectedPath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        If Me.FD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.RSource.Text = Me.FD.SelectedPath
            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = Me.FD.SelectedPath
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.FD.SelectedPath = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        If Me.FD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Me.RDest.Text = Me.FD.SelectedPath
            Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited = Me.FD.SelectedPath
        End If
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Setting DialogResult closes a modally shown form; no procedure text is built or raised
        ' here.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim s As String
        s = GetSyntaxe()
        ' VB compares a String with Nothing as if Nothing were empty, so the empty string returned
        ' after the warning skips both events.
        If s <> Nothing Then
            If Me.Genere.Checked Then
                RaiseEvent AffichePGM(s)
            End If
            ' Compile is raised whether or not Genere is checked; AffichePGM only comes first when
            ' it is checked.
            RaiseEvent Compile(s)
        End If
    End Sub

    Private Function GetSyntaxe() As String
        Dim s As String

        ' The folder pair takes priority: if RSource is an existing directory, FSource and FDest
        ' are ignored even when filled. Example: an empty RSource with FSource naming an existing
        ' .mif file falls through to the file branch.
        If System.IO.Directory.Exists(RSource.Text) Then
            s = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
            s = s & "Proc MIFTOMSH ;" & vbCrLf
            s = s & "  RepSource " & RSource.Text & " ;" & vbCrLf
            ' RepDest is written only for an existing folder; an invalid RDest is left out without
            ' any message.
            If System.IO.Directory.Exists(RDest.Text) Then
                s = s & "  RepDest " & RDest.Text & " ;" & vbCrLf
            End If
            s = s & "Finproc ;" & vbCrLf
        ElseIf System.IO.File.Exists(Me.FSource.Text) Then
            s = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
            s = s & "Proc MIFTOMSH ;" & vbCrLf
            s = s & "  FichierMIF " & FSource.Text & " ;" & vbCrLf
            ' Unlike RDest, FDest is only checked for being non-empty, not for existence.
            If FDest.Text <> Nothing Then
                s = s & "  FichierMSH " & FDest.Text & " ;" & vbCrLf
            End If
            s = s & "Finproc ;" & vbCrLf
        Else
            MsgBox("Un nom de table .mif source est requis", MsgBoxStyle.Exclamation, LANGMESSAGES.GetStringByNumber("Avertissement"))
            Return ""
        End If
        Return s
    End Function

End Class
End Namespace
