' Dialog that, given a position tool, relabels itself, widens both numeric ranges and preloads the
' object's X and Y coordinates; its two buttons close it with OK or Cancel.
Imports Selrazo.Utilities

Namespace Formes
Public Class Positions
    Inherits Windows.Forms.MyToolBoxStyle
    Private IsLock As Boolean = True
    Public Sub New(ByVal IO As Outils.MyOutilPosition)
        InitializeComponent()
        If Not IO Is Nothing Then
            Text = "Position"
            Label7.Text = "X"
            Label1.Text = "Y"
            ' Ranges are widened before the values are assigned, since each coordinate must
            ' already fit within -1000 to 5000 when set.
            X.Minimum = -1000
            Y.Minimum = -1000

            X.Maximum = 5000
            Y.Maximum = 5000
            X.Value = CDec(IO.PositionObjet.X)
            Y.Value = CDec(IO.PositionObjet.Y)
        End If
    End Sub
    
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

End Class
End Namespace
