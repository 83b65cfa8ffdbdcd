Namespace Formes.Calques
    Partial Class CalqueControl
        Inherits System.Windows.Forms.UserControl

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso Not (components Is Nothing) Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
            If mGR IsNot Nothing Then
                If mGR.Carte IsNot Nothing Then
                    RemoveHandler mGR.Carte.DessinChanged, AddressOf Initialisation
                End If
            End If
        End Sub

        ' REMARQUE : la procédure suivante est requise par le Concepteur Windows Form
        ' Elle peut être modifiée à l'aide du Concepteur Windows Form.  
        ' Ne la modifiez pas à l'aide de l'éditeur de code.
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            '
            'CalqueControl
            '
            Me.AutoScroll = True
            Me.Name = "CalqueControl"
        End Sub

    End Class
End Namespace
