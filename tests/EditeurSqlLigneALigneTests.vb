Imports Xunit

''' <summary>
''' A WHERE of the embedded database that is solved row by row (a decimal literal written with a dot, which the
''' fr-FR culture of DataTests does not take as a number), with the indexed column REF selected.
''' </summary>
<Collection("Config")>
Public Class EditeurSqlLigneALigneTests

    ''' <summary>
    ''' The index of the source table is rebuilt on the result at the selected column's number, counted from 1.
    ''' </summary>
    <Fact>
    Public Sub UnWhereAvecUnNombreAPointDonneLesLignesEtLeurIndex()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        For Each Cas As String() In {New String() {"PRIX > 3.3", "A03 A04"},
                                      New String() {"PRIX < 2.5 And RAYON = 'FRU'", "A01"}}
            T.Sql("SELECT REF FROM ARTICLES WHERE " & Cas(0))
            Assert.Equal(Cas(1), String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
        Next
    End Sub
End Class
