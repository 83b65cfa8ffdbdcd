' Edits an annotation tool through a clone made in the constructor, so the tool passed in changes
' only if the caller keeps mAnno after OK. The text box and the style button both work on
' mAnno.mT. Typing writes straight into it, and a confirmed style dialog may rewrite the text,
' which is then shown back in the box.
Namespace Formes
    ''' <summary>
    ''' Note of the Annotation tool: its text and the text style, edited on a copy (mAnno) that the
    ''' caller takes on OK.
    ''' </summary>
    Public Class Annotations
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        Public mAnno As Outils.MyOutilAnnotation
        Private WithEvents Libelle As New System.Windows.Forms.TextBox
        Private WithEvents BoutonStyle As New System.Windows.Forms.Button
        Private WithEvents BoutonOK As New System.Windows.Forms.Button
        Private WithEvents BoutonAnnuler As New System.Windows.Forms.Button

        Public Sub New(ByVal A As Outils.MyOutilAnnotation)
            MyBase.New()
            ' The clone comes first, so Annuler or closing the form leaves A as it was; every
            ' later edit goes to mAnno only.
            mAnno = DirectCast(A.Clone, Outils.MyOutilAnnotation)
            Me.Text = "Annotation"
            Me.ClientSize = New Size(328, 136)
            Libelle.Multiline = True
            ' WithEvents handlers are already wired, so this assignment raises TextChanged, which
            ' writes the same value back to mAnno.mT.
            Libelle.Text = mAnno.mT.MacroTexte
            Libelle.SetBounds(8, 8, 312, 64)
            BoutonStyle.Text = "Style du texte..."
            BoutonStyle.SetBounds(8, 80, 120, 24)
            BoutonOK.Text = "OK"
            BoutonOK.SetBounds(144, 104, 84, 24)
            BoutonAnnuler.Text = "Annuler"
            BoutonAnnuler.SetBounds(236, 104, 84, 24)
            PanelControls.Controls.AddRange(New Control() {Libelle, BoutonStyle, BoutonOK, BoutonAnnuler})
        End Sub

        Private Sub Libelle_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Libelle.TextChanged
            mAnno.mT.MacroTexte = Libelle.Text
        End Sub

        Private Sub BoutonStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonStyle.Click
            ' The box is refreshed only when SetProprietes returns True, and that refresh raises
            ' TextChanged, which stores the same text again.
            If mAnno.mT.SetProprietes(False, True) Then Libelle.Text = mAnno.mT.MacroTexte
        End Sub

        Private Sub BoutonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonOK.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub BoutonAnnuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonAnnuler.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
    End Class
End Namespace
