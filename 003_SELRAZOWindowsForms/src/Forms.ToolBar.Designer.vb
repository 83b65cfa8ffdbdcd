Partial Class ToolBar

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Dim tBarItem As ToolBarButton
        If disposing Then
            For Each tBarItem In Items
                tBarItem.Dispose()
            Next tBarItem
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.mTTip = New System.Windows.Forms.ToolTip(Me.components)

    End Sub

End Class
