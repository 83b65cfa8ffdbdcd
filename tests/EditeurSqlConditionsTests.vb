Imports Xunit

''' <summary>
''' Several conditions on one column in one AND of a WHERE of the embedded database.
''' </summary>
<Collection("Config")>
Public Class EditeurSqlConditionsTests

    ''' <summary>
    ''' Each condition keeps its rows: a second one that does not close a range with the first is not lost, nor is
    ''' a third one after a range.
    ''' </summary>
    <Fact>
    Public Sub DeuxConditionsSurUneColonneGardentChacuneLeursLignes()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        For Each Cas As String() In {New String() {"RAYON <> 'BOU' And RAYON <> 'EPI'", "A01 A02 A03 A04"},
                                      New String() {"PRIX > 4 And PRIX > 2", "A03 A04"},
                                      New String() {"RAYON = 'BOU' And RAYON = 'EPI'", ""},
                                      New String() {"PRIX > 2 And PRIX < 10 And PRIX > 4", "A03"}}
            T.Sql("SELECT REF FROM ARTICLES WHERE " & Cas(0))
            Assert.Equal(Cas(1), String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
        Next
    End Sub
End Class
