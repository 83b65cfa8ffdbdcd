Namespace Formes
    ''' <summary>
    ''' Shows a generated script (EditeurControl_old.VisualiserPGM, the project flowchart's syntax)
    ''' in a coloured script editor.
    ''' </summary>
    Public Class ViewCode
        Inherits System.Windows.Forms.Form

        Friend WithEvents RT As New EditeurControl_old
        Private mCode As String

        Public Sub New(ByVal Code As String)
            mCode = Code
            Me.Text = "Code"
            Me.Size = New System.Drawing.Size(640, 480)
            Me.StartPosition = FormStartPosition.CenterParent
            RT.Dock = DockStyle.Fill
            Me.Controls.Add(RT)
        End Sub

        Private Sub ViewCode_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
            ' The editor creates its colouring class in its own Load, which has run by now.
            RT.mClasseEditeur.IsActive = True
            RT.AjoutePGMText(mCode)
        End Sub
    End Class
End Namespace
