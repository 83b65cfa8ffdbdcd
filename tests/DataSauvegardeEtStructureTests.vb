Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Cynorel started as Main starts it (the fixture of CynorelFenetresTests): a SQL dump without its drops whose
''' statements are each 128 bytes or more, restored; and a search on a map's data before its table's structure is
''' changed in the data table window.
''' </summary>
<Collection("Cynorel")>
Public Class DataSauvegardeEtStructureTests

    ''' <summary>
    ''' Base active > Sauvegarder with "Syntaxe SQL" and without "Inclure les DROP", then Restaurer: the Create Table,
    ''' the index and the view, each 128 bytes or more, come back with the table's rows.
    ''' </summary>
    <Fact>
    Public Sub UnDumpSqlSansDropRestaureSesLonguesInstructions()
        Using Fenetres As New CynorelFenetresTests
            Dim Dossier As String = Path.Combine(Fenetres.Donnees, "Villes")
            Dim Dossier2 As String = Path.Combine(Fenetres.Donnees, "Villes2")
            Directory.CreateDirectory(Dossier)
            Directory.CreateDirectory(Dossier2)
            Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; Create Database VILLES Path '" & Dossier & "' ; Use VILLES ;" &
                "Create Table COMMUNES (CODEINSEE VARCHAR(5), NOMCOMMUNE VARCHAR(30), DEPARTEMENT VARCHAR(30), REGION VARCHAR(30), POPULATION DOUBLE) ;" &
                "Insert Into COMMUNES (CODEINSEE,NOMCOMMUNE,DEPARTEMENT,REGION,POPULATION) Values ('35238','Rennes','Ille-et-Vilaine','Bretagne',220000) ;" &
                "Insert Into COMMUNES (CODEINSEE,NOMCOMMUNE,DEPARTEMENT,REGION,POPULATION) Values ('29019','Brest','Finistere','Bretagne',139000) ;" &
                "Alter Table COMMUNES Add Non Unique Index IDXCOMMUNESPARCODEINSEEPUISNOMPUISDEPARTEMENT (CODEINSEE,NOMCOMMUNE,DEPARTEMENT,REGION) ;" &
                "Create View GRANDESCOMMUNESDEBRETAGNE As Select CODEINSEE, NOMCOMMUNE, DEPARTEMENT, POPULATION From COMMUNES Where REGION = 'Bretagne' ;" &
                "Dump Database VILLES Into 'WORK.villessql' NoDatabase NoDrop Sql ; FinDatabase ;", True)
            Selrazo.Langage.m_FonctionsDivers.TextPRG.Compile("Database SOURCES ; Restore Database VILLES2 Path '" & Dossier2 & "' Dump 'WORK.villessql' ; FinDatabase ;", True)
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Dim Base = Selrazo.Data.Declarations.DataBases.Item("VILLES2")
            Assert.True(Base.TableExiste("COMMUNES"))
            Assert.Equal(2, Base.Item("COMMUNES").Table.N)
            Assert.Equal(1, Base.Item("COMMUNES").GetArrayIndexs().Count)
            Assert.Equal(1, Base.Vues.Count)
        End Using
    End Sub

    ''' <summary>
    ''' A map opened (zones.msh), CODE 'Z5' searched from the map (Table attributaire > Rechercher), then its table
    ''' opened in the data table window and its structure changed (a label, Appliquer): the file keeps its rows.
    ''' </summary>
    <Fact>
    Public Sub LaStructureSeChangeApresUneRechercheSurLaCarte()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
                Sub(F)
                    CynorelFenetresTests.Controle(Of Control)(F, "Nom").Text = "zones.msh"
                    CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                End Sub
            Fenetres.FermeFenetres()
            Fenetres.Fenetre(0)
            Dim CC = CynorelFenetresTests.Controle(Of Selrazo.Carte.CartesControl)(Cynorel.Champs.CC(0), "CartesControl1")
            ' The search window's Rechercher: CODE, 'Z5', not a whole word.
            Assert.Equal(1, CC.mCarte.Where("CODE", "Z5", False, True, False).Count)
            Dim Fichier As String = CC.mCarte.TableSELRAZO.Fichier
            Fenetres.Fenetre(2)
            Cynorel.Champs.DonC(0).OuvreDONNEES(Fichier)
            Dim DC = CynorelFenetresTests.Controle(Of Selrazo.Data.DonneeControl)(Cynorel.Champs.DonC(0), "DC")
            ' Right click > Structure de la table...: the first variable's label changed, Appliquer.
            Fenetres.Reponses(GetType(Selrazo.Data.Formes.Variables.StructureTable)) =
                Sub(F)
                    Dim Label As Control = CynorelFenetresTests.Controle(Of Control)(F, "VLabel")
                    Label.Text = "Code"
                    GetType(Control).GetMethod("OnLeave", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Label, {EventArgs.Empty})
                    Try
                        CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Appliquer").PerformClick()
                    Catch ex As Exception
                        Fenetres.Messages.Add(ex.Message)
                        F.Close()
                    End Try
                End Sub
            DC.ContexteMenu()
            Dim M As ContextMenuStrip = CynorelFenetresTests.Controle(Of Control)(DC, "Pold").ContextMenuStrip
            M.Show(DC, Point.Empty)
            M.Items(7).PerformClick()
            M.Close()
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("Code", DC.Table.VariablesAttributs.Item(0).Label)
            Assert.Equal(9, DC.Table.N)
        End Using
    End Sub
End Class
