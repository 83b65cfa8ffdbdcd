''' <summary>
''' Carries a proposed label through the ValidateLabelEdit events; handlers may rewrite Label or set
''' the inherited Cancel, which starts false.
''' </summary>
Public Class ValidateLabelEditEventArgs
    Inherits System.ComponentModel.CancelEventArgs
    Private mlabel As String
    Sub New(ByVal label As String)
        mlabel = label
        Me.Cancel = False
    End Sub
    Public Property Label() As String
        Get
            Return mlabel
        End Get
        Set(ByVal value As String)
            mlabel = value
        End Set
    End Property
End Class
