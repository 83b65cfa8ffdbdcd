' Shows a raster group's rectangle, its width-to-height ratio and zoom limits in a dialog, which
' closes with OK or Cancel.
Imports Selrazo.Parseur.GeoProjections

Namespace Formes.Dessin.Rasters
Public Class DessinGroupeRastersProprietes : Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Private mR As MyRectangleF
    Private mZoomInf As Double
    Private mZoomSup As Double

    Sub New(ByVal R As MyRectangleF, ByVal Rs As Carte.Couches.Rasters.MyRasters)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Zoom limits are read from Rs only inside this test, so with no rectangle they stay 0 and
        ' Load shows 0 for both.
        If R IsNot Nothing Then
            mR = R
            X.Text = mR.X().ToString
            Y.Text = mR.Y().ToString
            W.Text = mR.Width.ToString
            H.Text = mR.Height.ToString
            Rapport.Text = (mR.Width / mR.Height).ToString
            mZoomInf = Rs.ZoomLimiteInf
            mZoomSup = Rs.ZoomLimiteSup
        End If

    End Sub


    Private Sub DessinGroupeRastersProprietes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Shows limits as whole percentages: 0.25 becomes 25; CInt rounds half to even, so 0.125
        ' gives 12.
        Sup.Text = CInt(100 * mZoomSup).ToString
        Inf.Text = CInt(100 * mZoomInf).ToString
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Fermer.Click
        ' Setting DialogResult closes a form shown with ShowDialog and hands this value to the
        ' caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
