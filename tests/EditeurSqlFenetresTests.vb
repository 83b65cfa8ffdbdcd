Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports Xunit

''' <summary>
''' The data table window and the database window of Cynorel started as Main starts it (the fixture of
''' CynorelFenetresTests): a structure change after a search, a dump in SQL syntax restored, and statements typed a
''' key at a time in the SQL editor.
''' </summary>
<Collection("Cynorel")>
Public Class EditeurSqlFenetresTests

    ''' <summary>
    ''' Données: a search (right click > Rechercher, NOM, 'ren', Rechercher, Fermer), then right click > Structure de
    ''' la table..., a label changed, Appliquer: the table file is rewritten with the label and its rows.
    ''' </summary>
    <Fact>
    Public Sub LaStructureSeChangeApresUneRecherche()
        Using Fenetres As New CynorelFenetresTests
            Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Tab Work.COMMUNES ; NOM = 'Rennes' ; POP = 220 ; SURF = 50 ; Stock ; NOM = 'Brest' ; POP = 139 ; SURF = 49 ; Stock ; NOM = 'Vannes' ; POP = 54 ; SURF = 32 ; Stock ; FinTab ;", True)
            Dim Fichier As String = Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "COMMUNES.selrazo")
            Fenetres.Fenetre(2)
            Cynorel.Champs.DonC(0).OuvreDONNEES(Fichier)
            Dim DC = CynorelFenetresTests.Controle(Of Selrazo.Data.DonneeControl)(Cynorel.Champs.DonC(0), "DC")
            Dim Menu = Function(Entree As Integer)
                           DC.ContexteMenu()
                           Dim M As ContextMenuStrip = CynorelFenetresTests.Controle(Of Control)(DC, "Pold").ContextMenuStrip
                           M.Show(DC, Point.Empty)
                           M.Items(Entree).PerformClick()
                           M.Close()
                           Return M
                       End Function
            ' Rechercher: NOM, 'ren', Rechercher, Fermer.
            Menu(6)
            Dim R As Form = Application.OpenForms("Rechercher")
            CynorelFenetresTests.Controle(Of Control)(R, "Variables").Text = "NOM"
            CynorelFenetresTests.Controle(Of Control)(R, "Valeur").Text = "ren"
            CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(R, "Button1").PerformClick()
            CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(R, "Button2").PerformClick()
            Application.DoEvents()
            ' Structure de la table...: the first variable's label changed, Appliquer.
            Fenetres.Reponses(GetType(Selrazo.Data.Formes.Variables.StructureTable)) = Sub(F)
                                                                                          Dim Label As Control = CynorelFenetresTests.Controle(Of Control)(F, "VLabel")
                                                                                          Label.Text = "Commune"
                                                                                          GetType(Control).GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Label, {EventArgs.Empty})
                                                                                          Try
                                                                                              CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Appliquer").PerformClick()
                                                                                          Catch ex As Exception
                                                                                              Fenetres.Messages.Add(ex.Message)
                                                                                              F.Close()
                                                                                          End Try
                                                                                      End Sub
            Menu(7)
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("Commune", DC.Table.VariablesAttributs.Item(0).Label)
            Assert.Equal(3, DC.Table.N)
        End Using
    End Sub

    ''' <summary>
    ''' A base dumped with SQL syntax (its Insert block longer than 127 bytes) and restored as another base: each
    ''' table comes back with all its rows.
    ''' </summary>
    <Fact>
    Public Sub UnDumpSqlSeRestaureAvecToutesSesLignes()
        Using Fenetres As New CynorelFenetresTests
            Dim Dossier As String = Path.Combine(Fenetres.Donnees, "Magasins")
            Dim Dossier2 As String = Path.Combine(Fenetres.Donnees, "Magasins2")
            Directory.CreateDirectory(Dossier)
            Directory.CreateDirectory(Dossier2)
            Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; Create Database MAGASINS Path '" & Dossier & "' ; Use MAGASINS ;" &
                "Create Table PRODUITS (ID DOUBLE, NOM VARCHAR(10), PRIX DOUBLE, RAYON VARCHAR(3)) ;" &
                "Insert Into PRODUITS (ID,NOM,PRIX,RAYON) Values (1,'Pomme',2.35,'FRU') ; Insert Into PRODUITS (ID,NOM,PRIX,RAYON) Values (2,'Poire',3.3,'FRU') ;" &
                "Insert Into PRODUITS (ID,NOM,PRIX,RAYON) Values (3,'Savon',4.5,'HYG') ; Insert Into PRODUITS (ID,NOM,PRIX,RAYON) Values (4,'Lessive',12.9,'HYG') ;" &
                "Create Table RAYONS (RAYON VARCHAR(3)) ; Insert Into RAYONS (RAYON) Values ('FRU') ;" &
                "Dump Database MAGASINS Into 'WORK.magsql' NoDatabase Sql ; FinDatabase ;", True)
            Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; Restore Database MAG2 Path '" & Dossier2 & "' Dump 'WORK.magsql' ; FinDatabase ;", True)
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal(4, Selrazo.Data.Declarations.DataBases.Item("MAG2").Item("PRODUITS").Table.N)
            Assert.Equal(1, Selrazo.Data.Declarations.DataBases.Item("MAG2").Item("RAYONS").Table.N)
        End Using
    End Sub

    ''' <summary>Types Texte in the SQL editor a key at a time, each text box event raised as the key raises it.</summary>
    Private Shared Sub Tape(ByVal RT As RichTextBox, ByVal Texte As String)
        For Each C As Char In Texte
            Dim K As Keys = If(Char.IsLetterOrDigit(C), CType(AscW(Char.ToUpper(C)), Keys), If(C = " "c, Keys.Space, If(C = ";"c, Keys.OemPeriod, If(C = ChrW(10), Keys.Enter, Keys.D5))))
            Touche(RT, "OnKeyDown", K)
            RT.SelectedText = C
            Touche(RT, "OnKeyUp", K)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Bases de données: statements typed with Enter between them, the second holding 'NAME (' that the editor
    ''' writes 'NAME(' when ';' is typed: each statement stands on its own line.
    ''' </summary>
    <Fact>
    Public Sub EntreeApresUneTableOuvreUneNouvelleLigne()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(4)
            Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of DatabaseEditeurControl)(Cynorel.Champs.BDD(0), "RT").Text1
            Tape(RT, "Create Table RAYONS (RAYON VARCHAR(3)) ;" & vbLf & "Create Table ORDRES (ID DOUBLE, NOM VARCHAR(10)) ;" & vbLf & "Select NOM From ORDRES ;")
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("Create Table RAYONS(RAYON VARCHAR(3)) ;" & vbLf & "Create Table ORDRES(ID DOUBLE, NOM VARCHAR(10)) ;" & vbLf & "Select NOM From ORDRES ;", RT.Text)
        End Using
    End Sub

    ''' <summary>Bases de données: names that begin with a keyword (or, and) typed a key at a time keep their case.</summary>
    <Fact>
    Public Sub UnNomTapeGardeSaCasse()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(4)
            Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of DatabaseEditeurControl)(Cynorel.Champs.BDD(0), "RT").Text1
            Tape(RT, "Create Table ORIGINES (ANDES DOUBLE) ;")
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("Create Table ORIGINES(ANDES DOUBLE) ;", RT.Text)
        End Using
    End Sub
End Class
