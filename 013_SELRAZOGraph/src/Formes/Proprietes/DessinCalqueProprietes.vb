' Shows a dialog that previews a layer's background and caption. The constructor copies the
' layer's background, name and label into the form's own state, and the preview box repaints from
' that copy. Resetting the background or editing the label repaints the preview, and the buttons
' only set the dialog result. Nothing here writes back to the layer, so the edits stay in mBack
' and LabelCalque.
Imports Selrazo.Artefacts
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Graph.Dessin
Imports Selrazo.Graph.Formes
Imports Selrazo.Config

Namespace Formes.Proprietes
Public Class DessinCalqueProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Public Lock As Boolean = False
    Public mBack As MyBackground
    Private mNom As String
    Public Sub New(ByVal oB As MyBMPCalque)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
        ' With no layer, mBack stays Nothing, so the preview paints nothing.
        If Not oB Is Nothing Then
            ' Cloning lets resets and previews change this copy rather than the layer's own
            ' background.
            mBack = oB.mBack.Clone
            mNom = oB.Nom
            LabelCalque.Text = oB.Label
            'Ajoutez tout code d'initialisation après l'appel InitializeComponent().
            Me.Text = "Calque : " & oB.Nom
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        'Appliquer
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = DialogResult.Cancel
    End Sub

    Private Sub PApercu_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
        If mBack Is Nothing Then Exit Sub
        Dim r As RectangleF = PApercu.ClientRectangle
        Dim m As New Drawing2D.GraphicsPath
        ' The background and text are laid out in the whole box, even when only part of it is
        ' repainted.
        m.AddRectangle(PApercu.ClientRectangle)
        ' The background is drawn first so the caption appears on top of it.
        mBack.Draw(e.Graphics, m, True)

        Dim c As Color = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
        Dim sf As New StringFormat()
        sf.LineAlignment = StringAlignment.Center
        sf.Alignment = StringAlignment.Near
        ' An empty label falls back to the layer name: label "" with name "Fond" shows "Fond".
        If LabelCalque.Text <> "" Then
            e.Graphics.DrawString(LabelCalque.Text, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, New SolidBrush(c), r, sf)
        Else
            e.Graphics.DrawString(mNom, Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, New SolidBrush(c), r, sf)
        End If
        sf.Dispose()

    End Sub

    Private Sub DessinCalqueProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Resets only the copied background; Invalidate then triggers PApercu_Paint to show it.
        mBack.SetBackgroundSimple()
        PApercu.Invalidate()
    End Sub

    Private Sub LabelCalque_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelCalque.TextChanged
        ' Repainting on each text change keeps the drawn caption in step with the text box.
        PApercu.Invalidate()
    End Sub
End Class
End Namespace
