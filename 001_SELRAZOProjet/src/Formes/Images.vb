' Lets the user pick an image file and a colour before closing with OK or Cancel. The file button
' fills the path and size boxes from the chosen picture. Clicking the PTrans picture box edits
' that box's own back colour through a colour dialog.
Imports Selrazo.Utilities.Chaines
Imports Selrazo.Utilities.Undo
Imports Selrazo.Carte 
Imports Selrazo.Parseur
Imports Selrazo.Windows.Forms
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Config.Déclarations

Namespace Formes
Public Class Images
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub DessinImagesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Setting DialogResult closes a modal dialog and returns OK to the code that called
        ' ShowDialog.
        DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel

    End Sub


    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim fileform As New OpenFile
        fileform.InitialDirectory = Selrazo.Config.Déclarations.CONFIG.GENERAL.Libs.Item("IMAGES")
        fileform.Filter = "Fichier Image (*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf)|*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png;*.emf;*.wmf"
        If fileform.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The bitmap is opened only to read its dimensions; Using disposes it at once so the
            ' image file is not left locked.
            Using _IMG As Bitmap = New Bitmap(fileform.FileName)
                Path.Text = fileform.FileName
                ' Width and Height are pixel counts converted to text, so a 640 by 480 picture
                ' shows 640 and 480.
                TailleX.Text = _IMG.Width
                TailleY.Text = _IMG.Height
            End Using
        End If
    End Sub
 
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PTrans.Click
        Dim _PIC As PictureBox = sender
        ' Seeding the dialog with the current back colour makes it open on the colour already
        ' shown.
        CDCol.Color = _PIC.BackColor
        CDCol.ShowDialog()
        Me.Invalidate(True)
        _PIC.BackColor = CDCol.Color

    End Sub

End Class
End Namespace
