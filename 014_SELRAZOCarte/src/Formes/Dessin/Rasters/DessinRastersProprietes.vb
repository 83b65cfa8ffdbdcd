' Edits the display properties of one raster layer in a tool window that replaces its parent
' window while open. Loading hides the parent, copies the raster's transparency flag, transparent
' colour and opacity into the controls, then clears Lock. From then on, control changes are
' written back to the raster through ReinitProprietes, and the parent is asked to redraw when
' needed. Buttons rebuild the raster's tiles and open further dialogs for the same raster.
Namespace Formes.Dessin.Rasters
Public Class DessinRastersProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private oP As DessinRasters
    Friend mRaster As Selrazo.Carte.Couches.Rasters.MyRaster
    Private mAppliForm As Object
    Private mCC As CartesControl
    ''' <summary>
    ''' Starts True so the change events raised while Init fills the controls do not write
    ''' half-loaded values back to the raster.
    ''' </summary>
    Private Lock As Boolean = True
    Public Sub New(ByVal oParent As DessinRasters, ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Raster As Selrazo.Carte.Couches.Rasters.MyRaster)
        MyBase.New()
        'appel nécessaire au concepteur
        InitializeComponent()
        'ajoute toute initialisation après l'appel InitializeComponent()
        oP = oParent
        mRaster = Raster
        mAppliForm = Appliform
        mCC = CC
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub

    Private Sub DessinRastersProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The parent is shown again when this window closes.
        oP.Visible = False
        Init()
        Lock = False
    End Sub
    Private Sub DessinRastersProprietes_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        oP.Visible = True
    End Sub
    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        oP.Visible = True
        Me.Close()
    End Sub
    Private Sub Init()
        Me.IsTransparent.Checked = mRaster.IsTransparent
        Me.PTrans.BackColor = mRaster.ColorTransparent
        Me.Opac.Value = mRaster.Opacite
    End Sub
    ''' <summary>
    ''' Copies all three control values at once, so a colour picked in PTrans reaches the raster
    ''' only at the next call.
    ''' </summary>
    Private Sub ReinitProprietes(ByVal Redessine As Boolean)
        If Lock Then Exit Sub
        mRaster.IsTransparent = IsTransparent.Checked
        mRaster.ColorTransparent = PTrans.BackColor
        mRaster.Opacite = Me.Opac.Value
        If Redessine Then oP.Redraw()
    End Sub
    Private Sub Opac_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Opac.ValueChanged
        ReinitProprietes(True)
    End Sub
    Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim DIR As New Selrazo.Carte.Formes.Dessin.Images.DessinImagesRasters(Me, mAppliForm, mCC, mRaster)
        DIR.Show()
    End Sub
    Private Sub IsTransparent_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsTransparent.CheckedChanged
        ' Unlike an opacity change, this does not ask the parent to redraw.
        ReinitProprietes(False)
    End Sub
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PTrans.Click
        Dim tPic As PictureBox = CType(sender, PictureBox)
        ' Presetting the dialog with the current colour means a cancelled dialog leaves the same
        ' colour in place.
        CDCol.Color = tPic.BackColor
        Me.CDCol.ShowDialog()
        Me.Invalidate(True)
        tPic.BackColor = CDCol.Color
    End Sub
    Private Sub TransIcone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TransIcone.Click
        ' The picker works from the image file, so it is only offered when transparency is on and
        ' the file exists.
        If mRaster Is Nothing OrElse mRaster.ImageFile Is Nothing OrElse Not System.IO.File.Exists(mRaster.ImageFile.FullName) OrElse Me.IsTransparent.Checked = False Then Exit Sub
        Dim b As New Bitmap(mRaster.ImageFile.FullName)
        ' This local oP hides the parent field inside this method.
        Dim oP As New Selrazo.Utilities.Formes.Proprietes.ChoixCouleurTransparent(b, PTrans.BackColor)
        If oP.ShowDialog = DialogResult.OK Then
            PTrans.BackColor = oP.P.BackColor
        End If
        b.Dispose()
        oP.Close()
        ' Runs even when the picker was cancelled, which writes back the unchanged values.
        ReinitProprietes(False)
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ReinitProprietes(False)
        mRaster.ReCreerDalles()
        oP.Redraw()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mRaster Is Nothing Then Exit Sub
        ' Tile sizes bypass Lock and ReinitProprietes, and no redraw follows the rebuild.
        mRaster.DalleX = DalleX.Value
        mRaster.DalleY = DalleY.Value
        mRaster.ReCreerDalles()
    End Sub
End Class
End Namespace
