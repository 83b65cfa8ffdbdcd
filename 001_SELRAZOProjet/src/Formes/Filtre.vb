' Dialog for a Where condition and the output table of a filter. The condition is typed in Syntaxe
' or built by the phrase assistant, which gets the variables passed to the constructor. Syntaxe
' and TOut are public, and the caller reads them once the form returns OK.
Namespace Formes
    ''' <summary>
    ''' Filter of the Filtre tool: the Where condition on the source table's variables (typed, or
    ''' built with the phrase assistant) and the output table; the caller reads Syntaxe and TOut on
    ''' OK.
    ''' </summary>
    Public Class Filtre
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle

        ''' <summary>
        ''' Read by the caller as the Where condition, exactly as typed or as the assistant produced
        ''' it.
        ''' </summary>
        Public WithEvents Syntaxe As New System.Windows.Forms.TextBox
        Public WithEvents TOut As New Selrazo.Data.EXCELTableMMT
        Private WithEvents BoutonAssistant As New System.Windows.Forms.Button
        Private WithEvents BoutonOK As New System.Windows.Forms.Button
        Private WithEvents BoutonAnnuler As New System.Windows.Forms.Button
        ''' <summary>
        ''' Kept only to be handed to the phrase assistant.
        ''' </summary>
        Private Vs As Selrazo.Parseur.MyVariables

        Public Sub New(ByVal Vs As Selrazo.Parseur.MyVariables)
            MyBase.New()
            Me.Vs = Vs
            Me.Text = "Filtre"
            Me.ClientSize = New Size(328, 224)
            Dim Titre As New Label
            Titre.Text = "Condition (Where)"
            Titre.SetBounds(8, 8, 200, 16)
            Syntaxe.Multiline = True
            Syntaxe.SetBounds(8, 24, 312, 56)
            BoutonAssistant.Text = "Assistant..."
            BoutonAssistant.SetBounds(224, 84, 96, 24)
            TOut.SetBounds(8, 112, 304, 72)
            BoutonOK.Text = "OK"
            BoutonOK.SetBounds(144, 192, 84, 24)
            BoutonAnnuler.Text = "Annuler"
            BoutonAnnuler.SetBounds(236, 192, 84, 24)
            PanelControls.Controls.AddRange(New Control() {Titre, Syntaxe, BoutonAssistant, TOut, BoutonOK, BoutonAnnuler})
        End Sub

        Private Sub BoutonAssistant_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonAssistant.Click
            Dim frmAssistPHRASE As New Selrazo.Data.AssistPHRASE(Vs)
            ' Only OK from the assistant changes the condition, and it replaces the whole text
            ' rather than appending. On any other result, Syntaxe keeps what was typed.
            If frmAssistPHRASE.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Syntaxe.Text = frmAssistPHRASE.GetSyntaxe
            End If
            ' Runs whatever the assistant returned, after GetSyntaxe has been read.
            frmAssistPHRASE.Close()
        End Sub

        Private Sub BoutonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonOK.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Private Sub BoutonAnnuler_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BoutonAnnuler.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
    End Class
End Namespace
