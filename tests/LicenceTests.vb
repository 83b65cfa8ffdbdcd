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

End Class
