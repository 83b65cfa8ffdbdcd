Namespace Formes.Calques
    Partial Class CalqueControl
        Inherits System.Windows.Forms.UserControl

        Protected Overloads Overrides Sub Dispose( _
         ByVal disposing As Boolean)
            ' Déclenchée lorsque le code d'un Dispose() externe
            ' Ou via l'Integrated Development Environment (IDE) 
            If disposing Then
                If Not (components Is Nothing) Then
                    components.Dispose()
                End If
            End If

            MyBase.Dispose(disposing)


            If mGR IsNot Nothing Then
                If mGR.Carte IsNot Nothing Then
                    RemoveHandler mGR.Carte.DessinChanged, AddressOf Me.Initialisation
                End If
            End If


        End Sub

        ' Requise par le Concepteur Windows Form
        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
            '
            'CalqueControl
            '
            Me.AutoScroll = True
            Me.Name = "CalqueControl"

        End Sub

    End Class
End Namespace
