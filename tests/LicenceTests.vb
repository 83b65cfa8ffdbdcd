Imports DemandeLicence
Imports Xunit

<Collection("Cynorel")>
Public Class LicenceTests

    <Fact>
    Public Sub WrongKeyIsStoredButRefused()
        Using New CleCynorel
            ' What the key-entry form's "Appliquer" does with a user name and six blocks of four characters.
            MyLicenceProvider.MyLicence.SetLicence("Dupont", "ABCDEFGHIJKLMNOPQRSTUVWX", "", "", "")

            Assert.Equal("ABCDEFGHIJKLMNOPQRSTUVWX", MyLicenceProvider.MyLicence.GetLicenceKey())
            Assert.False(MyLicenceProvider.IsValidKey(MyLicenceProvider.MyLicence.GetLicenceKey(), MyLicenceProvider.MyLicence.GetLicenceDateExp()))
            ' The message the form shows when it closes.
            Assert.StartsWith("Vous n'avez pas de licence ou la clé saisie est invalide.", MyLicenceProvider.MyLicence.GetInfoLicence())
        End Using
    End Sub

    <Fact>
    Public Sub NarrowRequestFormPaintsItsTitleBarAgain()
        ' At 600 pixels or less the title bar draws the loaded logo itself; the second paint needs it still whole.
        Using F As New DemandeDeLicence
            F.Width = 500
            Dim Barre As Control = F.Controls.Find("BarreTitre", True)(0)
            For Fois As Integer = 1 To 2
                CarteExplorateurTests.Peint(Barre).Dispose()
            Next
        End Using
    End Sub

End Class
