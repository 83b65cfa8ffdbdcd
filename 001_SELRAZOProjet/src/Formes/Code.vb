Namespace Formes
    ''' <summary>
    ''' Script editor of the Code tool: the tool's script in the coloured script editor, with OK and
    ''' Annuler; the caller reads Editeur.Text1 on OK.
    ''' </summary>
    Public Class Code
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        Public WithEvents Editeur As New Selrazo.Editeur.EditeurControl_old
        Private WithEvents BoutonOK As New System.Windows.Forms.Button
        Private WithEvents BoutonAnnuler As New System.Windows.Forms.Button
        Private mCode As String

        Public Sub New(ByVal Code As String)
            MyBase.New()
            mCode = Code
            Me.Text = "Code"
            Me.ClientSize = New Size(640, 480)
            Me.StartPosition = FormStartPosition.CenterParent
            BoutonOK.Text = "OK"
            BoutonAnnuler.Text = "Annuler"
            Dim Bas As New FlowLayoutPanel
            Bas.Dock = DockStyle.Bottom
            Bas.Height = 32
            Bas.FlowDirection = FlowDirection.RightToLeft
            Bas.Controls.Add(BoutonAnnuler)
            Bas.Controls.Add(BoutonOK)
            Editeur.Dock = DockStyle.Fill
            PanelControls.Controls.Add(Editeur)
            PanelControls.Controls.Add(Bas)
        End Sub

        Private Sub Code_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' The editor creates its colouring class in its own Load, which has run by now.
            Editeur.mClasseEditeur.IsActive = True
            If mCode <> "" Then Editeur.AjoutePGMText(mCode)
        End Sub

        Private Sub BoutonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonOK.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub BoutonAnnuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonAnnuler.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
    End Class
End Namespace
