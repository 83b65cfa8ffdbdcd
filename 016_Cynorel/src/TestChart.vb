''' <summary>
''' Form whose Load handler is empty, so loading it performs no setup of its own.
''' </summary>
Public Class TestChart

    Private Sub TestChart_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
