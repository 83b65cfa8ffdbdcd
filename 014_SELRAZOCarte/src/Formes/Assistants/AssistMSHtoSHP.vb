' Collects an existing mesh source path and a shapefile destination path, turns them into a short
' MSHTOSHP procedure script and passes that script to the host through events. Clicking Button6
' builds the script with GetSyntaxe, and an empty result means validation failed, so no event is
' raised.
Imports Selrazo.Windows.Forms.Librairies
Namespace Formes.Assistants
Public Class AssistMSHtoSHP
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim b As New OpenFile
        b.Filter = Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
        If b.ShowDialog = System.Windows.Forms.DialogResult.OK Then Me.FSource.Text = b.FileName
    End Sub
    'SHP
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim b As New SaveFile
        b.Filter = "ESRI Shapefiles (*.shp)|*.shp"
        If b.ShowDialog = System.Windows.Forms.DialogResult.OK Then Me.FDest.Text = b.FileName
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Public Event Compile(Code As String)
    Public Event AffichePGM(Code As String)
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim CC As String = GetSyntaxe()

        If CC <> "" Then
            ' When Genere is checked, the host receives AffichePGM before Compile for the same
            ' script.
            If Genere.Checked Then RaiseEvent AffichePGM(CC)
            RaiseEvent Compile(CC)
        End If
    End Sub
    Private Function GetSyntaxe() As String

        ' And does not short-circuit, so both tests always run; the source must exist on disk,
        ' while the destination only needs to be non-empty.
        If IO.File.Exists(FSource.Text) And FDest.Text <> Nothing Then
            ' The script's first line records the generation date and time.
            Dim CC As String = "$ Code généré le " & Now.ToLongDateString & " à " + Now.ToShortTimeString + " ;" + vbCrLf + vbCrLf
            CC += "Proc MSHTOSHP ;" + vbCrLf
            CC += "  FichierMSH " + Me.FSource.Text + " ;" + vbCrLf
            CC += "  FichierSHP " + Me.FDest.Text + " ;" + vbCrLf
            CC += "Finproc ;" + vbCrLf

            Return CC
        Else
            MsgBox("Les deux fichiers .msh sources et un chemin de destination sont requis", MsgBoxStyle.Exclamation, Selrazo.Config.Déclarations.LANGMESSAGES.GetStringByNumber("Avertissement"))
        End If
        ' The empty string tells Button6_Click that nothing should be raised.
        Return ""
    End Function
End Class
End Namespace
