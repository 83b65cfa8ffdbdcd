Imports System.IO
Imports SELRAZO.Config
Imports Xunit

''' <summary>
''' '&lt;&gt;' in a WHERE of the embedded database, and a CHECK constraint added by ALTER TABLE.
''' </summary>
<Collection("Config")>
Public Class EditeurSqlDifferentEtCheckTests

    ''' <summary>A base of 7 articles, one of RAYON 'BOU', indexed on REF.</summary>
    Friend Shared Function Articles() As DataTests
        Dim T As New DataTests
        T.NouvellesBases()
        Dim Dossier As String = Path.Combine(Déclarations.AppRacine, "Boutique")
        Directory.CreateDirectory(Dossier)
        T.Sql("CREATE DATABASE BOUTIQUE PATH '" & Dossier & "'", "USE BOUTIQUE",
              "CREATE TABLE ARTICLES (REF VARCHAR(3), LIBELLE VARCHAR(20), PRIX DOUBLE, RAYON VARCHAR(3))",
              "ALTER TABLE ARTICLES ADD INDEX IDX_REF (REF)")
        For Each A As String In {"'A01','Pomme',2.35,'FRU'", "'A02','Poire',3.3,'FRU'", "'A03','Savon',4.5,'HYG'", "'A04','Lessive',12.9,'HYG'",
                                 "'A05','Pain',1.2,'BOU'", "'A06','Riz',1.8,'EPI'", "'A07','Sel',0.9,'EPI'"}
            T.Sql("INSERT INTO ARTICLES (REF,LIBELLE,PRIX,RAYON) VALUES (" & A & ")")
        Next
        Return T
    End Function

    <Fact>
    Public Sub UnWhereAvecDifferentDonneLesLignesQuiDifferent()
        Dim T As DataTests = Articles()
        T.Sql("CREATE VIEW HORSBOU AS SELECT REF, LIBELLE FROM ARTICLES WHERE RAYON <> 'BOU'")
        For Each Cas As String() In {New String() {"SELECT LIBELLE FROM ARTICLES WHERE RAYON <> 'BOU'", "Pomme Poire Savon Lessive Riz Sel"},
                                      New String() {"SELECT LIBELLE FROM ARTICLES WHERE REF <> 'A99'", "Pomme Poire Savon Lessive Pain Riz Sel"},
                                      New String() {"SELECT LIBELLE FROM ARTICLES WHERE REF <> 'A03'", "Pomme Poire Lessive Pain Riz Sel"},
                                      New String() {"SELECT LIBELLE FROM ARTICLES WHERE PRIX > 2 And RAYON <> 'HYG'", "Pomme Poire"},
                                      New String() {"SELECT LIBELLE FROM HORSBOU", "Pomme Poire Savon Lessive Riz Sel"}}
            T.Sql(Cas(0))
            Assert.Equal(Cas(1), String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
        Next
    End Sub

    ''' <summary>
    ''' ALTER TABLE ... ADD CONSTRAINT ... CHECK, as the SQL editor writes it (MyDatabaseLigne.FormatLigne): the
    ''' constraint is kept, an INSERT that breaks it is refused, one that keeps it goes in, and a SELECT (whose
    ''' temporary table is dropped with its constraints) gives it.
    ''' </summary>
    <Fact>
    Public Sub UneContrainteCheckAjouteeRefuseUneLigneQuiLaViole()
        Dim T As DataTests = Articles()
        T.Sql("CREATE TABLE STOCKS (REF VARCHAR(3), QTE DOUBLE)",
              MyEditeurFonctions.NettoyeSyntaxe("Alter Table STOCKS Add Constraint CK_Q Check (QTE >= 0)", True),
              "INSERT INTO STOCKS (REF,QTE) VALUES ('A01',-1)",
              "INSERT INTO STOCKS (REF,QTE) VALUES ('A02',5)",
              "SELECT REF FROM STOCKS")
        Assert.Equal("CK_Q", SELRAZO.Data.Declarations.DataBases.Item("BOUTIQUE").CheckConstraints.Item("CK_Q").KeyName)
        Assert.Equal("A02", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub
End Class
