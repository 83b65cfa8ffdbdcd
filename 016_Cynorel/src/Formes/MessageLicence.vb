Namespace Formes
    ''' <summary>
    ''' Message shown when a command needs a licence that the user does not have, with the two ways
    ''' out: request a licence, or enter one.
    ''' </summary>
    Public Class MessageLicence
        Inherits Form

        Public Sub New(ByVal Message As String)
            Me.Text = "Licence"
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ClientSize = New Size(430, 150)
            Dim Texte As New Label With {.Text = Message, .Location = New Point(12, 12), .Size = New Size(406, 90)}
            Dim Demande As New Button With {.Text = "Demande de licence", .Location = New Point(12, 112), .Size = New Size(140, 26)}
            Dim Saisie As New Button With {.Text = "Saisir une licence", .Location = New Point(158, 112), .Size = New Size(140, 26)}
            Dim Fermer As New Button With {.Text = "Fermer", .Location = New Point(338, 112), .Size = New Size(80, 26), .DialogResult = DialogResult.Cancel}
            AddHandler Demande.Click, Sub() DemandeLicence()
            AddHandler Saisie.Click, Sub() SaisieLicence()
            Me.Controls.AddRange(New Control() {Texte, Demande, Saisie, Fermer})
            Me.CancelButton = Fermer
        End Sub

        Protected Overridable Sub DemandeLicence()
            Dim F As New Formes.DemandeDeLicence
            F.ShowDialog()
        End Sub

        ''' <summary>
        ''' The key-entry form of the licence, which stores what is typed in it.
        ''' </summary>
        Protected Overridable Sub SaisieLicence()
            Dim F As New Formes.SaisieLicence
            F.ShowDialog()
        End Sub
    End Class

    ''' <summary>
    ''' The same message for the GPS module, with its own request and key-entry forms.
    ''' </summary>
    Public Class MessageLicenceGPS
        Inherits MessageLicence

        Public Sub New(ByVal Message As String)
            MyBase.New(Message)
        End Sub

        Protected Overrides Sub DemandeLicence()
            Dim F As New DemandeDeLicenceGPS
            F.ShowDialog()
        End Sub

        Protected Overrides Sub SaisieLicence()
            Dim F As New SaisieLicenceGPS
            F.ShowDialog()
        End Sub
    End Class
End Namespace
