' Edits a banner: the text can come from the first line of a file picked in the "CARTES" library,
' and a font dialog and a colour dialog change its look. The OK and Cancel buttons record the
' choice in IsApplique and hide the form rather than closing it, so the instance and its values
' stay readable afterwards.
Imports Selrazo.Utilities

Namespace Formes.Proprietes
Public Class Bandeau
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private FRead As System.IO.StreamReader
    ''' <summary>
    ''' Starts False, is set True only by Button1 and is set back to False by Button2.
    ''' </summary>
    Public IsApplique As Boolean = False

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim Fopen As New Selrazo.Windows.Forms.Librairies.OpenFile
        Fopen.InitialLibrairie = "CARTES"
        Fopen.Filter = "Fichier de valeurs Cynorel (*.TXT)|*.TXT"
        Dim res As DialogResult = Fopen.ShowDialog
        If res = System.Windows.Forms.DialogResult.OK Then
            Me.OuvreTexteBandeau(Fopen.FileName)
        End If
    End Sub

    Private Sub OuvreTexteBandeau(ByVal Path As String)
        ' If the path does not exist, nothing happens and the current banner text is kept.
        If System.IO.File.Exists(Path) Then ' alors on l'ouvre

            FRead = New System.IO.StreamReader(Path, System.Text.Encoding.GetEncoding("iso-8859-1")) ' Convertit les valeurs de l'ASCII étendu Windows en ASCII

            ' Lit le texte
            Me.TBandeau.Text = FRead.ReadLine
            FRead.Close()

        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        IsApplique = True
        Me.Hide()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        IsApplique = False
        Me.Hide()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        FD.ShowDialog()
        Me.Invalidate(True)
    End Sub
    Private Sub PText_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles PText.Click
        Dim P As PictureBox
        ' The sender is cast to PictureBox, so this handler only suits picture boxes.
        P = sender
        ' Ouvre une zone de dialogue pour choisir la couleur
        CDCol.Color = P.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        ' CDCol.Color was preset to the current colour, so cancelling the dialog leaves BackColor
        ' unchanged.
        P.BackColor = CDCol.Color
    End Sub
    Private Sub FD_Apply(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FD.Apply
    End Sub

End Class
End Namespace
