''' <summary>
''' Shows an embedded bitmap at its own size, then a timer counts down, fades the form out and
''' closes it, and afterwards brings the main window Champs.Maman forward through Invoke.
''' </summary>
Public Class Ouverture
    Dim Compteur As Integer = 150
    Private Sub Ouverture_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim Ressource As New System.Drawing.Bitmap(Asm.GetManifestResourceStream("Cynorel.Presentation.bmp"))
        Me.Width = Ressource.Width
        Me.Height = Ressource.Height
        Me.P.Image = Ressource
        Me.T.Enabled = True
    End Sub

    Private Sub T_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles T.Tick
        Compteur -= 1
        ' Opacity stays unchanged while the count runs from 149 down to 101; from 100 down, each
        ' tick lowers it by 0.01, so 50 gives 0.5.
        If Compteur <= 100 And Compteur >= 0 Then Me.Opacity = Compteur / 100
        If Compteur = 0 Then
            Me.T.Enabled = False
            Me.Close()
            If Champs.Maman Is Nothing OrElse Not Champs.Maman.Visible Then Exit Sub
            Dim Act As New Champs.SetBringMamanToFrontCallBack(AddressOf Champs.SetBringMamanToFront)
            Champs.Maman.Invoke(Act)
        End If
    End Sub
End Class
