Imports Xunit

''' <summary>
''' The embedded database's WHERE solver and its indexes kept in step with an edited row.
''' </summary>
<Collection("Config")>
Public Class DataSolveurEtIndexTests

    ''' <summary>
    ''' A row of a base's table edited in the data table window (Modifs hands it to UpdateRow with the changed
    ''' columns): its new REF is found through the index on REF, and an index on the last column does not stop the edit.
    ''' </summary>
    <Fact>
    Public Sub UneLigneModifieeSeRetrouveParSesIndex()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("ALTER TABLE ARTICLES ADD INDEX IDX_RAYON (RAYON)")
        Dim Articles = SELRAZO.Data.Declarations.DataBases.Item("BOUTIQUE").Item("ARTICLES")
        Dim Changees As New SELRAZO.Data.Database.Index.MyRowIDArray
        Changees.Add(0)
        Assert.True(Articles.UpdateRow(1, {"B01", "Pomme", "2,35", "FRU"}, Changees))
        For Each Cas As String() In {New String() {"SELECT LIBELLE FROM ARTICLES WHERE REF = 'B01'", "Pomme"},
                                      New String() {"SELECT LIBELLE FROM ARTICLES WHERE REF = 'A01'", ""},
                                      New String() {"SELECT REF FROM ARTICLES WHERE RAYON = 'FRU'", "B01 A02"}}
            T.Sql(Cas(0))
            Assert.Equal(Cas(1), String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
        Next
    End Sub

    ''' <summary>
    ''' An AND whose first part the solver can't read, before a NOT part: the whole WHERE is read by the parser and the
    ''' first part is kept.
    ''' </summary>
    <Fact>
    Public Sub UnEtQueLeSolveurNeLitPasGardeSaPremierePartie()
        Dim T As DataTests = EditeurSqlDifferentEtCheckTests.Articles()
        T.Sql("SELECT REF FROM ARTICLES WHERE PRIX + 0 > 3 And NOT (RAYON = 'HYG')")
        Assert.Equal("A02", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
    End Sub

    ''' <summary>
    ''' An inner join and an inner merge of two tables of two rows each, indexed on the column that joins them: each
    ''' gives its pairs.
    ''' </summary>
    <Fact>
    Public Sub UneJointureDeDeuxTablesDeMemeTailleDonneSesPaires()
        Dim T As New DataTests
        T.NouvellesBases()
        Dim Dossier As String = IO.Path.Combine(SELRAZO.Config.Déclarations.AppRacine, "Geo")
        IO.Directory.CreateDirectory(Dossier)
        T.Sql("CREATE DATABASE GEO PATH '" & Dossier & "'", "USE GEO",
              "CREATE TABLE VILLES (NOM VARCHAR(20), DEP VARCHAR(3))",
              "CREATE TABLE DEPS (DEP VARCHAR(3), REGION VARCHAR(20))",
              "ALTER TABLE VILLES ADD INDEX IDX_VDEP (DEP)",
              "ALTER TABLE DEPS ADD INDEX IDX_DEP (DEP)",
              "INSERT INTO VILLES (NOM,DEP) VALUES ('Lyon','69')",
              "INSERT INTO VILLES (NOM,DEP) VALUES ('Brest','29')",
              "INSERT INTO DEPS (DEP,REGION) VALUES ('69','Rhone-Alpes')",
              "INSERT INTO DEPS (DEP,REGION) VALUES ('29','Bretagne')")
        For Each Jointure As String In {"INNER JOIN", "INNER MERGE"}
            T.Sql("SELECT V.NOM, D.REGION FROM VILLES AS V " & Jointure & " DEPS AS D ON V.DEP = D.DEP ORDER BY V.NOM")
            Assert.Equal("Brest/Bretagne Lyon/Rhone-Alpes", String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim & "/" & L(1).Trim)))
        Next
    End Sub

    ''' <summary>
    ''' A join whose ON is an OR of a condition between the tables and one on the second table alone, and one whose ON
    ''' is the NOT of such an AND: each gives the pairs of rows it names.
    ''' </summary>
    <Fact>
    Public Sub UneJointureAvecOuEtNonDonneSesPaires()
        Dim T As New DataTests
        T.NouvellesBases()
        Dim Dossier As String = IO.Path.Combine(SELRAZO.Config.Déclarations.AppRacine, "Geo")
        IO.Directory.CreateDirectory(Dossier)
        T.Sql("CREATE DATABASE GEO PATH '" & Dossier & "'", "USE GEO",
              "CREATE TABLE VILLES (NOM VARCHAR(20), DEP VARCHAR(3))",
              "CREATE TABLE DEPS (DEP VARCHAR(3), REGION VARCHAR(20))",
              "ALTER TABLE DEPS ADD INDEX IDX_DEP (DEP)",
              "INSERT INTO VILLES (NOM,DEP) VALUES ('Lyon','69')",
              "INSERT INTO VILLES (NOM,DEP) VALUES ('Brest','29')",
              "INSERT INTO VILLES (NOM,DEP) VALUES ('Paris','75')",
              "INSERT INTO DEPS (DEP,REGION) VALUES ('69','Rhone-Alpes')",
              "INSERT INTO DEPS (DEP,REGION) VALUES ('29','Bretagne')")
        For Each Cas As String() In {New String() {"V.DEP = D.DEP OR D.REGION = 'Bretagne'", "Brest/Bretagne Lyon/Rhone-Alpes Lyon/Bretagne Paris/Bretagne"},
                                      New String() {"NOT (V.DEP = D.DEP And D.REGION = 'Bretagne')", "Brest/Rhone-Alpes Lyon/Rhone-Alpes Lyon/Bretagne Paris/Rhone-Alpes Paris/Bretagne"}}
            T.Sql("SELECT V.NOM, D.REGION FROM VILLES AS V INNER JOIN DEPS AS D ON " & Cas(0) & " ORDER BY V.NOM")
            Assert.Equal(Cas(1), String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim & "/" & L(1).Trim)))
        Next
    End Sub

    ''' <summary>
    ''' A cell of a base's table typed into in the data table window, then Escape: the cell gets its value back and no change
    ''' is left to write, also once the key is released.
    ''' </summary>
    <Fact>
    Public Sub UneSaisieAnnuleeParEchapNeLaisseRienAEcrire()
        EditeurSqlDifferentEtCheckTests.Articles()
        Using F As New System.Windows.Forms.Form With {.Width = 600, .Height = 400}, DC As New SELRAZO.Data.Formes.Database.DatabaseDonneeControl
            DC.Dock = System.Windows.Forms.DockStyle.Fill
            F.Controls.Add(DC)
            F.Show()
            DC.OuvreDonnees(SELRAZO.Data.Declarations.DataBases.Item("BOUTIQUE").Item("ARTICLES"))
            System.Windows.Forms.Application.DoEvents()
            Dim Evenement = Sub(C As System.Windows.Forms.Control, Nom As String, E As EventArgs) GetType(System.Windows.Forms.Control).GetMethod(Nom, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(C, {E})
            Dim Edit As System.Windows.Forms.Control = DC.Controls.Find("TEdit", True)(0)
            ' A double click on each place of the grid until the editor opens on Pomme.
            For Each P As System.Drawing.Point In Enumerable.Range(0, 40 * 15).Select(Function(i) New System.Drawing.Point(2 + 6 * (i Mod 40), 2 + 4 * (i \ 40)))
                Evenement(DC.Pold, "OnMouseDown", New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, P.X, P.Y, 0))
                Evenement(DC.Pold, "OnDoubleClick", EventArgs.Empty)
                If Edit.Visible AndAlso Edit.Text = "Pomme" Then Exit For
            Next
            Assert.Equal("Pomme", Edit.Text)
            Edit.Text = "Kiwi"
            Evenement(Edit, "OnKeyUp", New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.I))
            Assert.True(DC.HasChanges)
            Evenement(Edit, "OnKeyPress", New System.Windows.Forms.KeyPressEventArgs(ChrW(System.Windows.Forms.Keys.Escape)))
            Evenement(Edit, "OnKeyUp", New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Escape))
            Assert.Equal("Pomme", Edit.Text)
            Assert.False(DC.HasChanges)
        End Using
    End Sub
End Class
