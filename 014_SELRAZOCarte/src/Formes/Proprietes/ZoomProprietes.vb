' The dialog is built entirely in code inside the base form's PanelControls. The constructor fills
' both fields from the layer. OK and Annuler only set DialogResult, so nothing is written to the
' layer here; the caller applies the values.
Namespace Formes.Proprietes
    ''' <summary>
    ''' The zoom limits of a layer, in percent of the map's zoom factor: the layer is drawn only
    ''' between ZoomInf and ZoomSup. The caller reads ZoomSup and ZoomInf after OK.
    ''' </summary>
    Public Class ZoomProprietes
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' A Maximum of 100000000 replaces the NumericUpDown default of 100, so limits above 100
        ''' percent can be entered; Minimum keeps its default of 0.
        ''' </summary>
        Friend ZoomInf As New NumericUpDown With {.Maximum = 100000000, .Location = New Point(160, 8), .Size = New Size(110, 20)}
        Friend ZoomSup As New NumericUpDown With {.Maximum = 100000000, .Location = New Point(160, 36), .Size = New Size(110, 20)}
        ''' <summary>
        ''' WithEvents is needed for the Handles clauses below.
        ''' </summary>
        Friend WithEvents OK As New Button With {.Text = "OK", .Location = New Point(104, 68), .Size = New Size(80, 24)}
        Friend WithEvents Annuler As New Button With {.Text = "Annuler", .Location = New Point(190, 68), .Size = New Size(80, 24)}

        Public Sub New(ByVal Couche As Couches.MyCoucheFactory)
            Name = "ZoomProprietes"
            Text = "Limites de zoom"
            ' The layer's value is clamped into 0..Maximum, because Value throws outside its
            ' range; a limit of -5 shows as 0.
            ZoomInf.Value = CDec(Math.Max(0, Math.Min(Couche.ZoomLimiteInf, ZoomInf.Maximum)))
            ZoomSup.Value = CDec(Math.Max(0, Math.Min(Couche.ZoomLimiteSup, ZoomSup.Maximum)))
            PanelControls.Controls.AddRange(New Control() {New Label With {.Text = "Zoom minimum (%)", .Location = New Point(8, 10), .AutoSize = True}, ZoomInf,
                                                           New Label With {.Text = "Zoom maximum (%)", .Location = New Point(8, 38), .AutoSize = True}, ZoomSup, OK, Annuler})
        End Sub

        ''' <summary>
        ''' On a modal form, setting DialogResult closes it and returns that value from ShowDialog.
        ''' </summary>
        Private Sub OK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OK.Click
            DialogResult = DialogResult.OK
        End Sub

        Private Sub Annuler_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Annuler.Click
            DialogResult = DialogResult.Cancel
        End Sub
    End Class
End Namespace
