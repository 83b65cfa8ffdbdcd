''' <summary>
''' Holds one entry's display text and its URL as two read-write properties; Links stores these
''' entries, and Chenillard shows each Text in turn and opens the URL on click.
''' </summary>
Public Class Link

#Region "Properties"
    Private _sText As String
    Public Property Text() As String
        Get
            Return _sText
        End Get
        Set(ByVal Value As String)
            _sText = Value
        End Set
    End Property

    Private _sURL As String
    Public Property URL() As String
        Get
            Return _sURL
        End Get
        Set(ByVal Value As String)
            _sURL = Value
        End Set
    End Property

#End Region

#Region "Sub New"
    Public Sub New(ByVal sText As String, ByVal sURL As String)
        Me.Text = sText
        Me.URL = sURL
    End Sub
#End Region

End Class
