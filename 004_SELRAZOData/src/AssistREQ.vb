Public Class AssistREQ
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs the query: the header comment is prepended, Compile is raised before AffichePGM, then
    ''' the dialog ends with OK, which gives the windows under it back. Empty syntax only shows the
    ''' warning and leaves the form open.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim StrCode As String
        StrCode = TabSQL1.GetSyntaxe
        If StrCode <> "" Then
            StrCode = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf & StrCode
            onCompile(StrCode)
            onAffichePGM(StrCode)
            Me.DialogResult = DialogResult.OK
        Else
            Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement("Data.23")
        End If
    End Sub

    ''' <summary>
    ''' Preview sends the raw syntax without the header, and empty syntax is ignored without a
    ''' warning.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim StrCode As String
        StrCode = TabSQL1.GetSyntaxe
        If StrCode <> "" Then
            onVisualiserPGM(StrCode)
        End If
    End Sub

    Public Event Compile(ByVal Code As String)
    Public Event AffichePGM(ByVal Code As String)
    Public Event VisualiserPGM(ByVal Code As String)

    Protected Sub onVisualiserPGM(ByVal Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub
    Protected Sub onAffichePGM(ByVal Code As String)
        RaiseEvent AffichePGM(Code)
    End Sub
    Protected Sub onCompile(ByVal Code As String)
        RaiseEvent Compile(Code)
    End Sub

End Class
