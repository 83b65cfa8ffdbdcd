''' <summary>
''' "Formats" tab of AssistTABLE: the host fills the library and table, and hands back the chosen
''' variable through SetVar when the tab asks for it with GetVar.
''' </summary>
Public Class TabFormat : Inherits System.Windows.Forms.UserControl

    Public mFile, mLib As String
    Event GetVar()
    Event FormatChanged()
    Event FormatCode(ByVal StrCode As String)

    Private WithEvents Variable As New System.Windows.Forms.TextBox
    Private WithEvents Choisir As New System.Windows.Forms.Button

    Sub New()
        MyBase.New()
        Variable.SetBounds(8, 8, 200, 20)
        Choisir.SetBounds(214, 7, 30, 22)
        Choisir.Text = "..."
        Me.Controls.Add(Variable)
        Me.Controls.Add(Choisir)
    End Sub

    Private Sub Choisir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Choisir.Click
        RaiseEvent GetVar()
    End Sub

    Public Sub SetVar(ByVal V As String)
        Variable.Text = V
    End Sub
End Class
