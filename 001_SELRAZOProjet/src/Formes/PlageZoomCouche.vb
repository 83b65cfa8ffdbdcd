' Dialog that preloads the lower and upper zoom values from the given tool object and closes with
' OK or Cancel through its two buttons.
Imports Selrazo.Utilities

Namespace Formes
Public Class PlageZoomCouche
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public Sub New(ByVal IO As Outils.MyOutilPlageZoomCouche)
        InitializeComponent()
        ' With no tool object, both controls keep their designer defaults.
        If Not IO Is Nothing Then
            ZoomInf.Value = IO.ZoomInf
            ZoomSup.Value = IO.ZoomSup
        End If
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace
