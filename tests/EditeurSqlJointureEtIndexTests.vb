Imports Xunit

''' <summary>
''' A JOIN of the embedded database on a table with an index, and a WHERE whose OR joins a condition
''' the index solves to an expression that only the parser reads.
''' </summary>
<Collection("Config")>
Public Class EditeurSqlJointureEtIndexTests

    ''' <summary>
    ''' With an index on a column of ON, the join copies each side's row as bytes, row number included:
    ''' the row-number columns of the result are as wide as those bytes, so every row is read back whole,
    ''' and UPDATE ... FROM finds its rows by them.
    ''' </summary>
    <Fact>
    Public Sub UneJointureSurUneTableIndexeeDonneDesLignesEntieres()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("CREATE TABLE RAYONS (RAYON VARCHAR(3), NOMRAYON VARCHAR(20))", "ALTER TABLE RAYONS ADD INDEX IDX_RAYON (RAYON)")
        For Each R As String In {"'FRU','Fruits'", "'HYG','Hygiene'", "'BOU','Boulangerie'"}
            T.Sql("INSERT INTO RAYONS (RAYON,NOMRAYON) VALUES (" & R & ")")
        Next
        T.Sql("SELECT P.REF, R.NOMRAYON FROM ARTICLES AS P INNER JOIN RAYONS AS R ON P.RAYON = R.RAYON ORDER BY P.REF")
        Assert.Equal("A01 Fruits|A02 Fruits|A03 Hygiene|A04 Hygiene|A05 Boulangerie",
                     String.Join("|", T.Resultat().Select(Function(L) L(0).Trim & " " & L(1).Trim)))
        ' UPDATE ... FROM finds the rows to change by the row-number column of its join, filtered by its WHERE.
        T.Sql("UPDATE ARTICLES SET LIBELLE = 'X' FROM ARTICLES AS P INNER JOIN RAYONS AS R ON P.RAYON = R.RAYON WHERE R.NOMRAYON = 'Hygiene'",
              "SELECT LIBELLE FROM ARTICLES")
        Assert.Equal("Pomme Poire X X Pain Riz Sel", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub

    ''' <summary>
    ''' UPDATE of the indexed column rebuilds the index, so a WHERE on the new value finds the row.
    ''' </summary>
    <Fact>
    Public Sub UnUpdateDeLaColonneIndexeeEstTrouveParLIndex()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("UPDATE ARTICLES SET REF = 'A99' WHERE LIBELLE = 'Pomme'", "SELECT LIBELLE FROM ARTICLES WHERE REF = 'A99'")
        Assert.Equal("Pomme", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub

    ''' <summary>
    ''' BULK VALUES fills the columns named in its list, in that list's order.
    ''' </summary>
    <Fact>
    Public Sub UnBulkValuesSuitLOrdreDesColonnesListees()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("INSERT INTO ARTICLES (LIBELLE,RAYON,REF,PRIX) BULK VALUES ('Miel','EPI','A08',6)",
              "SELECT REF, LIBELLE FROM ARTICLES WHERE RAYON = 'EPI'")
        Assert.Equal("A06 Riz|A07 Sel|A08 Miel", String.Join("|", T.Resultat().Select(Function(L) L(0).Trim & " " & L(1).Trim)))
    End Sub

    ''' <summary>
    ''' CREATE DATABASE on a folder that already holds a table file takes that table in.
    ''' </summary>
    <Fact>
    Public Sub UneBaseCreeeSurUnDossierPrendSesTables()
        Dim T As New DataTests
        T.NouvellesBases()
        Dim Dossier As String = IO.Path.Combine(SELRAZO.Config.Déclarations.AppRacine, "Stock")
        IO.Directory.CreateDirectory(Dossier)
        Dim Ta As New SELRAZO.Data.MyTable
        Ta.NouveauFichier = IO.Path.Combine(Dossier, "PRODUITS.selrazo")
        Dim V As New SELRAZO.Parseur.MyVariables
        V.Add("NOM", "C", "", "Nom", 10)
        Ta.InitTab(V)
        V.SetValues({"Miel"})
        Ta.RempliTab(V, False)
        Ta.RempliFin()
        Ta.CloseTable()
        T.Sql("CREATE DATABASE STOCK PATH '" & Dossier & "'", "USE STOCK", "SELECT NOM FROM PRODUITS")
        Assert.Equal("Miel", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub

    ''' <summary>
    ''' An OR part that the solver can't read, after one it solves, leaves the whole WHERE to the parser.
    ''' </summary>
    <Fact>
    Public Sub UnOuAvecUneExpressionGardeSesLignes()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("SELECT REF FROM ARTICLES WHERE RAYON = 'FRU' Or PRIX + 0 > 3")
        Assert.Equal("A01 A02 A03 A04", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub
End Class
