Imports System.Threading
Imports Microsoft.Win32
Imports SELRAZO.Config
Imports Xunit

''' <summary>
''' A CHECK or DEFAULT added by ALTER TABLE ... ADD CONSTRAINT, as the SQL editor writes it, is
''' saved to the base's system files (and so is a DROP CONSTRAINT) and still in force once the bases are opened
''' again, by the program's start too; a DEFAULT goes on its own column.
''' </summary>
<Collection("Config")>
Public Class EditeurSqlContraintesTests

    ''' <summary>A CHECK added, then dropped, each time kept once the bases are opened again.</summary>
    <Fact>
    Public Sub UneContrainteCheckAjouteeResteApresReouverture()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("CREATE TABLE STOCKS (REF VARCHAR(3), QTE DOUBLE)",
              MyEditeurFonctions.NettoyeSyntaxe("Alter Table STOCKS Add Constraint CK_Q Check (QTE >= 0)", True))
        T.NouvellesBases()
        T.Sql("USE BOUTIQUE", "INSERT INTO STOCKS (REF,QTE) VALUES ('A01',-2)", "INSERT INTO STOCKS (REF,QTE) VALUES ('A02',5)")
        ' Dropped by ALTER TABLE, it stays dropped.
        T.Sql("ALTER TABLE STOCKS DROP CONSTRAINT CHECK CK_Q")
        T.NouvellesBases()
        T.Sql("USE BOUTIQUE", "INSERT INTO STOCKS (REF,QTE) VALUES ('A03',-3)", "SELECT REF FROM STOCKS")
        Assert.Equal("A02 A03", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub

    ''' <summary>
    ''' A number on the second column and a text on the third, each filling its own column when it is left out.
    ''' </summary>
    <Fact>
    Public Sub UneValeurParDefautAjouteeVaSurSaColonneEtReste()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("CREATE TABLE STK2 (REF VARCHAR(3), QTE DOUBLE, DEPOT VARCHAR(10))",
              MyEditeurFonctions.NettoyeSyntaxe("Alter Table STK2 Add Constraint DF_Q Default (0) For QTE", True),
              MyEditeurFonctions.NettoyeSyntaxe("Alter Table STK2 Add Constraint DF_D Default ('Nord') For DEPOT", True))
        T.NouvellesBases()
        T.Sql("USE BOUTIQUE", "INSERT INTO STK2 (REF) VALUES ('B01')", "INSERT INTO STK2 (QTE,DEPOT) VALUES (4,'Sud')",
              "SELECT REF, QTE, DEPOT FROM STK2")
        Assert.Equal({"B01|0|Nord", "|4|Sud"}, T.Resultat().Select(Function(L) String.Join("|", L.Select(Function(x) x.Trim))).ToArray)
    End Sub

    ''' <summary>
    ''' A dump with NODROP SQL keeps a text default and a CHECK whose lines are longer than 127
    ''' characters, and the base restored from it has them in force (the default as the text it was).
    ''' </summary>
    <Fact>
    Public Sub UnDumpSansDropGardeLesLonguesContraintes()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        Dim Dossier2 As String = IO.Path.Combine(Déclarations.AppRacine, "Boutique2")
        IO.Directory.CreateDirectory(Dossier2)
        T.Sql("CREATE TABLE LIVRAISONS_ENTREPOT_PORT (CODE VARCHAR(3), QUANTITE_LIVREE DOUBLE, ZONE_LIVRAISON VARCHAR(20))",
              "ALTER TABLE LIVRAISONS_ENTREPOT_PORT ADD CONSTRAINT DF_LIVRAISONS_ENTREPOT_ZONE DEFAULT ('Zone Sud Ouest Port') FOR ZONE_LIVRAISON",
              "ALTER TABLE LIVRAISONS_ENTREPOT_PORT ADD CONSTRAINT CK_LIVRAISONS_ENTREPOT_PORT_QUANTITE_MINIMALE CHECK (QUANTITE_LIVREE >= 0)",
              "DUMP DATABASE BOUTIQUE INTO 'WORK.boutique' NODATABASE NODROP SQL",
              "RESTORE DATABASE BOUTIQUE2 PATH '" & Dossier2 & "' DUMP 'WORK.boutique'", "USE BOUTIQUE2",
              "INSERT INTO LIVRAISONS_ENTREPOT_PORT (CODE,QUANTITE_LIVREE) VALUES ('L01',-6)",
              "INSERT INTO LIVRAISONS_ENTREPOT_PORT (CODE,QUANTITE_LIVREE) VALUES ('L02',6)", "SELECT CODE, ZONE_LIVRAISON FROM LIVRAISONS_ENTREPOT_PORT")
        Assert.Equal({"L02|Zone Sud Ouest Port"}, T.Resultat().Select(Function(L) String.Join("|", L.Select(Function(x) x.Trim))).ToArray)
    End Sub

    ''' <summary>
    ''' A binary dump with NODROP keeps a view and an index header longer than 127 characters, and the
    ''' table dumped after that index; the restored base has all three.
    ''' </summary>
    <Fact>
    Public Sub UnDumpBinaireSansDropGardeLaLongueVueEtLIndex()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        Dim Dossier3 As String = IO.Path.Combine(Déclarations.AppRacine, "Boutique3")
        IO.Directory.CreateDirectory(Dossier3)
        T.Sql("CREATE TABLE RAYONS (RAYON VARCHAR(3), NOM VARCHAR(20))", "INSERT INTO RAYONS (RAYON,NOM) VALUES ('FRU','Fruits')",
              "INSERT INTO RAYONS (RAYON,NOM) VALUES ('HYG','Hygiene')",
              "CREATE TABLE LIVRAISONS_ENTREPOT_PRINCIPAL (CODE VARCHAR(3), DATE_LIVRAISON VARCHAR(10), ZONE_LIVRAISON VARCHAR(10))",
              "INSERT INTO LIVRAISONS_ENTREPOT_PRINCIPAL (CODE,DATE_LIVRAISON,ZONE_LIVRAISON) VALUES ('L01','2026-12-01','Nord')",
              "ALTER TABLE LIVRAISONS_ENTREPOT_PRINCIPAL ADD INDEX IDX_LIVRAISONS_ENTREPOT_PRINCIPAL_CODE_DATE_ZONE (CODE,DATE_LIVRAISON,ZONE_LIVRAISON)",
              "CREATE VIEW V_ARTICLES_RAYONS_CHERS AS SELECT A.REF, A.LIBELLE, A.PRIX, R.NOM FROM ARTICLES AS A INNER JOIN RAYONS AS R ON A.RAYON = R.RAYON WHERE A.PRIX > 3",
              "DUMP DATABASE BOUTIQUE INTO 'WORK.boutique3' NODATABASE NODROP",
              "RESTORE DATABASE BOUTIQUE3 PATH '" & Dossier3 & "' DUMP 'WORK.boutique3'", "USE BOUTIQUE3", "SELECT REF FROM V_ARTICLES_RAYONS_CHERS")
        Assert.Equal("A02 A03 A04", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim).OrderBy(Function(x) x)))
        T.Sql("SELECT NOM FROM RAYONS")
        Assert.Equal("Fruits Hygiene", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
        Assert.NotNull(SELRAZO.Data.Declarations.DataBases("BOUTIQUE3").Indexs("IDX_LIVRAISONS_ENTREPOT_PRINCIPAL_CODE_DATE_ZONE"))
    End Sub

    ''' <summary>
    ''' A primary key and a foreign key made by ALTER TABLE are saved, carried by a dump (the child table,
    ''' made after its parent, comes first in it), and the restored base, opened again, still refuses a duplicate
    ''' key and a row with no parent.
    ''' </summary>
    <Fact>
    Public Sub DesClesFaitesParScriptPassentLeDumpEtLaReouverture()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        Dim Dossier4 As String = IO.Path.Combine(Déclarations.AppRacine, "Boutique4")
        IO.Directory.CreateDirectory(Dossier4)
        T.Sql("CREATE TABLE RAYONS (RAYON VARCHAR(3), NOM VARCHAR(20))", "CREATE TABLE PRODUITS (CODE VARCHAR(3), RAYON VARCHAR(3))",
              "INSERT INTO RAYONS (RAYON,NOM) VALUES ('FRU','Fruits')", "ALTER TABLE RAYONS ADD PRIMARYKEY PK_RAYONS (RAYON)",
              "ALTER TABLE PRODUITS ADD FOREIGNKEY FK_PRODUITS_RAYON (RAYON) REFERENCE RAYONS",
              "DUMP DATABASE BOUTIQUE INTO 'WORK.boutique4' NODATABASE SQL",
              "RESTORE DATABASE BOUTIQUE4 PATH '" & Dossier4 & "' DUMP 'WORK.boutique4'")
        T.NouvellesBases()
        T.Sql("USE BOUTIQUE4", "INSERT INTO RAYONS (RAYON,NOM) VALUES ('FRU','Doublon')", "INSERT INTO PRODUITS (CODE,RAYON) VALUES ('P01','FRU')",
              "INSERT INTO PRODUITS (CODE,RAYON) VALUES ('P02','XXX')", "SELECT NOM FROM RAYONS")
        Assert.Equal("Fruits", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
        T.Sql("SELECT CODE FROM PRODUITS")
        Assert.Equal("P01", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub

    ''' <summary>
    ''' The program started again on the same data folder, as a new process (no function table loaded yet): the
    ''' bases it opens at start read their constraints with the operators known, so QTE &lt; 100 lets 5 in.
    ''' </summary>
    <Fact>
    Public Sub UneContrainteLueAuDemarrageDuProgrammeSApplique()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("CREATE TABLE STOCKS (REF VARCHAR(3), QTE DOUBLE)", "ALTER TABLE STOCKS ADD CONSTRAINT CK_Q CHECK (QTE < 100)")
        ' What the start sets for the whole process, put back for the tests that follow.
        Dim Etat As Object() = {Déclarations.CONFIG, Selrazo.Langage.m_FonctionsDivers.TextPRG, Déclarations.Encodings,
                                Déclarations.AccesCynorel, Déclarations.AccesModuleGeocodage, Déclarations.AccesModuleOrganigramme, Déclarations.AccesModuleGPS, SELRAZO.Data.Declarations.DataBases}
        Dim Retenues As String
        Using Cle As New CleCynorel
            Using R As RegistryKey = Registry.CurrentUser.CreateSubKey(MyLicenceProvider.MyLicence.GetCheminCleLicence())
                R.SetValue("DataPath", Déclarations.AppRacine)
            End Using
            Déclarations.TabFonctions.Clear()
            Déclarations.TabLogiques.Clear()
            Déclarations.Encodings = New MyEncodings
            Déclarations.CONFIG = New Configuration.MyCONFIG()
            Selrazo.Langage.m_FonctionsDivers.TextPRG = New Selrazo.Langage.ClasseLangage
            Call New Cynorel.ONE_INSTANCE_APP.MyStart().Suite()
            Dim Fin As Date = Now.AddSeconds(20)
            While SELRAZO.Data.Declarations.DataBases.IsLoad And Now < Fin
                Thread.Sleep(50)
            End While
            T.Sql("USE BOUTIQUE", "INSERT INTO STOCKS (REF,QTE) VALUES ('A01',5)", "INSERT INTO STOCKS (REF,QTE) VALUES ('A02',150)",
                  "SELECT REF FROM STOCKS")
            Retenues = String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim))
            Cynorel.Champs.Maman.Dispose()
            Cynorel.Champs.Maman = Nothing
        End Using
        Déclarations.CONFIG = Etat(0)
        Selrazo.Langage.m_FonctionsDivers.TextPRG = Etat(1)
        Déclarations.Encodings = Etat(2)
        Déclarations.AccesCynorel = Etat(3)
        Déclarations.AccesModuleGeocodage = Etat(4)
        Déclarations.AccesModuleOrganigramme = Etat(5)
        Déclarations.AccesModuleGPS = Etat(6)
        SELRAZO.Data.Declarations.DataBases = Etat(7)
        Assert.Equal("A01", Retenues)
    End Sub
End Class
