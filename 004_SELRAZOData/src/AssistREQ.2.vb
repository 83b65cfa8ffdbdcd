''' <summary>
''' Dialog that turns what the user entered in TabSQL1 into program text and passes it to listening
''' code through three events. Button1 raises VisualiserPGM with the bare syntax as a preview;
''' Button2 adds a timestamp header, raises Compile and then AffichePGM, and disposes the form;
''' Button3 closes it.
''' </summary>
Public Class AssistREQ
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim Code As String

        Code = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Dim Syntaxe As String = TabSQL1.GetSyntaxe
        Code = Code & Syntaxe
        ' The test uses Syntaxe rather than Code, because Code always holds the header and is
        ' never empty.
        If Syntaxe <> "" Then
            onCompile(Code)
            onAffichePGM(Code)
            ' Handlers run synchronously before this, so the form is still usable inside them.
            Me.Dispose()
        Else
            MsgBox("Aucun code n'a été généré !" & vbCrLf & "Vérifiez que vous avez bien rempli les champs ""Table SELRAZO"" et ""Clause FROM""")
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim Code As String
        ' Unlike Button2, the preview sends no header and leaves the form open.
        Code = TabSQL1.GetSyntaxe
        ' Empty syntax is ignored silently here, with no message.
        If Code <> "" Then
            Me.onVisualiserPGM(Code)
        End If
    End Sub

#Region " Evènements personnalisés "

    'Evènement VisualiserPGM(Code)
    Public Event VisualiserPGM(ByVal Code As String)

    ' Méthode lançant l'évènement VisualiserPGM
    Protected Sub onVisualiserPGM(ByVal Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub

    'Evènement AffichePGM(Code)
    Public Event AffichePGM(ByVal Code As String)

    ' Méthode lançant l'évènement AffichePGM
    Protected Sub onAffichePGM(ByVal Code As String)
        RaiseEvent AffichePGM(Code)
    End Sub

    'Evènement Compile(Code)
    Public Event Compile(ByVal Code As String)

    ' Méthode lançant l'évènement Compile
    Protected Sub onCompile(ByVal Code As String)
        RaiseEvent Compile(Code)
    End Sub

#End Region

End Class
