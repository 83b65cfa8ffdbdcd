Namespace Formes.Dessin.Images
''' <summary>
''' Properties of one background image of the map: its file, place and size, opacity,
''' transparent colour and frame. Appliquer writes them to the image, which is already in the
''' map's collection, and redraws the map.
''' </summary>
Public Class DessinImagesProprietes
    Private oParent As DessinImages
    Private mCC As CartesControl
    Private mImages As Carte.Couches.Images.MyImages
    Public mImage As Carte.Couches.Images.MyImage
    Private Lock As Boolean = True

    Public Sub New(ByVal oP As DessinImages, ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Images As Carte.Couches.Images.MyImages, ByVal Im As Carte.Couches.Images.MyImage)
        InitializeComponent()
        oParent = oP
        mCC = CC
        mImages = Images
        mImage = Im
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private Sub DessinImagesProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Path.Text = mImage.FullPath
        X.Value = Math.Max(X.Minimum, Math.Min(X.Maximum, mImage.X))
        Y.Value = Math.Max(Y.Minimum, Math.Min(Y.Maximum, mImage.Y))
        L.Value = Math.Max(L.Minimum, Math.Min(L.Maximum, mImage.Width))
        H.Value = Math.Max(H.Minimum, Math.Min(H.Maximum, mImage.Height))
        IsProportion.Checked = mImage.ConserveProportion
        Opacite.Value = Math.Max(Opacite.Minimum, Math.Min(Opacite.Maximum, CDec(mImage.Opacite)))
        IsTransparent.Checked = mImage.IsTransparent
        PTrans.BackColor = mImage.ColorTransparent
        IsCadre.Checked = mImage.IsCadre
        Lock = False
    End Sub

    ''' <summary>
    ''' With proportions kept, a new width gives the height that the file's own width and height
    ''' give, and a new height the width.
    ''' </summary>
    Private Sub L_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles L.ValueChanged, H.ValueChanged
        If Lock OrElse Not IsProportion.Checked OrElse mImage.OriWidth = 0 OrElse mImage.OriHeight = 0 Then Exit Sub
        Lock = True
        If sender Is L Then
            H.Value = Math.Max(H.Minimum, Math.Min(H.Maximum, Math.Round(L.Value * mImage.OriHeight / mImage.OriWidth)))
        Else
            L.Value = Math.Max(L.Minimum, Math.Min(L.Maximum, Math.Round(H.Value * mImage.OriWidth / mImage.OriHeight)))
        End If
        Lock = False
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        Me.TopMost = False
        Dim ldf As New Selrazo.Windows.Forms.Librairies.OpenFile
        ldf.InitialDirectory = Config.Déclarations.CONFIG.GENERAL.Libs("IMAGES")
        ldf.Filter = "Fichier Image (*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png)|*.bmp;*.jpg;*.gif;*.tif;*.tiff;*.png"
        If ldf.ShowDialog = System.Windows.Forms.DialogResult.OK AndAlso IO.File.Exists(ldf.FileName) Then
            ' A new file gives the image its own size, which the boxes then show.
            mImage.OpenImage(ldf.FileName, True)
            Lock = True
            Path.Text = mImage.FullPath
            L.Value = Math.Max(L.Minimum, Math.Min(L.Maximum, mImage.Width))
            H.Value = Math.Max(H.Minimum, Math.Min(H.Maximum, mImage.Height))
            Lock = False
            PApercu.Invalidate()
        End If
        Me.TopMost = True
    End Sub

    Private Sub PTrans_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PTrans.Click
        If Not IO.File.Exists(mImage.FullPath) Then Exit Sub
        Dim b As New Bitmap(mImage.FullPath)
        Dim Dlg As New Selrazo.Utilities.Formes.Proprietes.ChoixCouleurTransparent(b, PTrans.BackColor)
        If Dlg.ShowDialog <> System.Windows.Forms.DialogResult.None Then PTrans.BackColor = Dlg.P.BackColor
        b.Dispose()
        Dlg.Close()
    End Sub

    Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If Not IO.File.Exists(Path.Text) Then Exit Sub
        Dim BMP As New Bitmap(Path.Text)
        e.Graphics.DrawImage(BMP, 0, 0, PApercu.Width, PApercu.Height)
        BMP.Dispose()
    End Sub

    ''' <summary>
    ''' The image takes the values shown and the map is redrawn; an image with no file yet is left
    ''' as it is.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        If Not IO.File.Exists(mImage.FullPath) Then
            MsgBox("Vous devez choisir le fichier de l'image, réessayez.", MsgBoxStyle.Information, "Image")
            Exit Sub
        End If
        mImage.X = CInt(X.Value)
        mImage.Y = CInt(Y.Value)
        mImage.Width = CInt(L.Value)
        mImage.Height = CInt(H.Value)
        mImage.ConserveProportion = IsProportion.Checked
        mImage.Opacite = CSng(Opacite.Value)
        mImage.IsTransparent = IsTransparent.Checked
        mImage.ColorTransparent = PTrans.BackColor
        mImage.IsCadre = IsCadre.Checked
        mImage.SetParentCarte(mCC.mCarte)
        mCC.mCarte.RedrawImage()
        mCC.mCarte.RedrawBMPFinal()
        mCC.P.Invalidate()
        If oParent IsNot Nothing Then oParent.ReInitListeImages()
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.Close()
    End Sub
End Class
End Namespace
