''' <summary>
''' A list of Link entries: Add builds each entry from a text and a URL, and Item reads by index.
''' </summary>
Public Class Links
    Inherits CollectionBase

    Public Sub Add(ByVal sM As String, ByVal sUrl As String)
        Me.List.Add(New Link(sM, sUrl))
    End Sub

    Default Public ReadOnly Property Item(ByVal iIndex As Integer) As Link
        Get
            Return Me.List.Item(iIndex)
        End Get
    End Property

End Class
