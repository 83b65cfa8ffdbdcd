' Dialog for editing one layer's properties. The constructor loads the layer's background as a
' cloned working copy, along with its name, opacity and label. A preview panel paints that copy
' with the label on top, or with the name when the label is empty. The reset button simplifies the
' background and repaints the preview. OK and Cancel only set DialogResult; the edited values
' remain in mBack and the controls.
Imports Selrazo.Utilities.Dessin.Primitives
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Tableaux

Namespace Formes.Dessin.Calques
Public Class DessinCalqueProprietes
	Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Membres"
	''' <summary>
	''' Working background drawn in the preview; stays Nothing when no layer was passed.
	''' </summary>
	Public mBack As Selrazo.Utilities.Dessin.MyBackground
	Public Lock As Boolean = False
	Private mNom As String
#End Region

#Region "Constructeur"
	Public Sub New(ByVal oB As IBmpCalque)
		MyBase.New()

		InitializeComponent()

		If oB Is Nothing = False Then
			' Cloned so the dialog edits its own instance rather than the layer's object.
			mBack = oB.Back.Clone

			mNom = oB.Nom

			Opacite.Value = oB.Opacite
			LabelCalque.Text = oB.Label

			Me.Text = "Calque : " & oB.Nom
		End If
	End Sub
#End Region

#Region "Validation"
	Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
		Me.DialogResult = DialogResult.OK
	End Sub

	Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
		Me.DialogResult = DialogResult.Cancel
	End Sub
#End Region

#Region "Aperçu"
	Private Sub PApercu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles PApercu.Paint
		' With no layer loaded there is nothing to paint, and this guards mBack.Draw.
		If mBack Is Nothing Then Exit Sub

		Dim pRect As Rectangle = PApercu.ClientRectangle
		Dim oRect As New RectangleF(pRect.X, pRect.Y, pRect.Width, pRect.Height)

		Dim o As New Drawing2D.GraphicsPath
		' The path covers the whole client area, so the background fills the panel.
		o.AddRectangle(pRect)

		mBack.Draw(e.Graphics, o, True)
		o.Dispose()

		Dim gCol As Color = Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice

		Dim pSF As New StringFormat
		pSF.LineAlignment = StringAlignment.Center
		pSF.Alignment = StringAlignment.Near

		Dim gBrush As New SolidBrush(gCol)
		' The label takes precedence; the layer name is shown only when the label is empty.
		If LabelCalque.Text <> "" Then
			e.Graphics.DrawString(LabelCalque.Text, Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, gBrush, oRect, pSF)
		Else
			e.Graphics.DrawString(mNom, Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont, gBrush, oRect, pSF)
		End If

		gBrush.Dispose()
		pSF.Dispose()
	End Sub
#End Region

	Private Sub DessinCalqueProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

	End Sub


	Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
		If mBack Is Nothing Then Exit Sub
		mBack.SetBackgroundSimple()

		' Forces PApercu_Paint to show the reset background.
		PApercu.Invalidate()
	End Sub

	Private Sub LabelCalque_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LabelCalque.TextChanged
		' Repaint so the preview text follows label edits as they are typed.
		PApercu.Invalidate()
	End Sub
End Class
End Namespace
