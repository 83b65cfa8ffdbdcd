Namespace Symboles

    ''' <summary>
    ''' Script editor for the action of a custom toolbar button (and the map's macro editor): the
    ''' code is edited in the script editor control; OK returns it in Syntaxe.
    ''' </summary>
    Public Class EditeurActionPersonnalisee
        Inherits Form

        Private ReadOnly RT As New Selrazo.Editeur.EditeurControl_old With {.Dock = DockStyle.Fill}

        Public Sub New(ByVal Syntaxe As String)
            Text = "Action personnalisée"
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Size(560, 380)
            Dim Boutons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
            Dim Annuler As New Button With {.Text = "Annuler", .DialogResult = DialogResult.Cancel}
            Dim OK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
            Boutons.Controls.AddRange({Annuler, OK})
            Controls.Add(RT)
            Controls.Add(Boutons)
            AcceptButton = OK
            CancelButton = Annuler
            RT.Text1.Text = If(Syntaxe, "")
        End Sub

        ''' <summary>
        ''' The code as edited.
        ''' </summary>
        Public ReadOnly Property Syntaxe As String
            Get
                Return RT.Text1.Text
            End Get
        End Property

    End Class

End Namespace
