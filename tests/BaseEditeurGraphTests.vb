Imports System.IO
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports SELRAZO.Graph
Imports Xunit

''' <summary>
''' AND in a WHERE of the embedded database, Enter in the SQL editor, Undo and Redo of the
''' chart window.
''' </summary>
<Collection("Config")>
Public Class BaseEditeurGraphTests

    <Fact>
    Public Sub UnWhereAvecAndDonneLesLignesQuiRepondentAuxDeuxConditions()
        Dim T As New DataTests
        T.NouvellesBases()
        Dim Dossier As String = Path.Combine(Déclarations.AppRacine, "Magasins")
        Directory.CreateDirectory(Dossier)
        T.Sql("CREATE DATABASE MAGASINS PATH '" & Dossier & "'", "USE MAGASINS",
              "CREATE TABLE PRODUITS (REF VARCHAR(3), LIBELLE VARCHAR(20), PRIX DOUBLE, RAYON VARCHAR(3))",
              "ALTER TABLE PRODUITS ADD INDEX IDX_REF (REF)",
              "INSERT INTO PRODUITS (REF,LIBELLE,PRIX,RAYON) VALUES ('P01','Pomme',2.35,'FRU')",
              "INSERT INTO PRODUITS (REF,LIBELLE,PRIX,RAYON) VALUES ('P02','Poire',3.3,'FRU')",
              "INSERT INTO PRODUITS (REF,LIBELLE,PRIX,RAYON) VALUES ('P03','Savon',4.5,'HYG')",
              "INSERT INTO PRODUITS (REF,LIBELLE,PRIX,RAYON) VALUES ('P04','Lessive',12.9,'HYG')")
        For Each Cas As String() In {New String() {"PRIX > 2 And PRIX < 10", "Pomme Poire Savon"},
                                      New String() {"RAYON = 'FRU' And PRIX > 3", "Poire"},
                                      New String() {"PRIX < 10 And PRIX > 2", "Pomme Poire Savon"},
                                      New String() {"PRIX >= 2.35 And PRIX <= 4.5", "Pomme Poire Savon"}}
            T.Sql("SELECT LIBELLE FROM PRODUITS WHERE " & Cas(0))
            Assert.Equal(Cas(1), String.Join(" ", T.Resultat().Select(Function(L) L(0).Trim)))
        Next
    End Sub

    ''' <summary>
    ''' Statements typed line by line, ';' on an American keyboard (OemSemicolon) and on a French
    ''' one (OemPeriod), each text box event raised as a key press raises it.
    ''' </summary>
    <Fact>
    Public Sub DansLEditeurSqlEntreeApresUneInstructionOuvreUneNouvelleLigne()
        Dim Lignes() As String = {"Select REF, LIBELLE From PRODUITS Where RAYON = 'HYG' ;", vbLf, "Select LIBELLE From PRODUITS Where PRIX < 3 ;", vbLf}
        For Each PointVirgule As Keys In {Keys.OemSemicolon, Keys.OemPeriod}
            Dim RT As RichTextBox = Affiche(New DatabaseEditeurControl).Text1
            For Each Saisie As String In Lignes
                Dim K As Keys = If(Saisie = vbLf, Keys.Enter, PointVirgule)
                Touche(RT, "OnKeyDown", K)
                RT.Select(RT.Text.Length, 0)
                RT.SelectedText = Saisie
                Touche(RT, "OnKeyUp", K)
            Next
            Assert.Equal(String.Concat(Lignes), RT.Text, ignoreCase:=True)
            RT.FindForm.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' A chart of PROC GRAPH saved as .mmg and opened as the chart window opens it; the bars' width
    ''' changed and its snapshot taken as the property grid does, then Objets > Annuler and Rétablir.
    ''' </summary>
    <Fact>
    Public Sub UnGraphiqueOuvertAnnuleEtRetablitSaPremiereModificationAvecSesCouleurs()
        Dim D As String = GraphTests.Bibliotheque()
        GraphTests.TableVentes(D)
        GraphTests.ProcGraph(New GraphControl().NouveauGraph(), "MinMax XMin=2000 XMax=2004 YMin=0 YMax=14",
                             "Series Type=Barre Table=WORK.ventes Vars=A,B VarX=X", "SaveAs Fichier=WORK.ventes MMG")
        Dim GR As New GraphControl
        GR.OuvrirGraph(Path.Combine(D, "ventes.mmg"))
        Dim Barres As Func(Of MyBarre) = Function() CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre)
        Dim Largeur As Double = Barres().Largeur
        Dim Couleurs As String = Barres().Schema.GetXMLAll(0)
        Barres().Largeur = 0.6
        GR.Graph.SaveSnapshot()
        GR.Undo()
        Assert.Equal(Largeur, Barres().Largeur)
        Assert.Equal(Couleurs, Barres().Schema.GetXMLAll(0))
        GR.Redo()
        Assert.Equal(0.6, Barres().Largeur, 3)
        Assert.Equal(Couleurs, Barres().Schema.GetXMLAll(0))
        ' A change made after an Undo replaces the undone one: its own Undo gives the chart as opened.
        GR.Undo()
        Barres().Largeur = 0.8
        GR.Graph.SaveSnapshot()
        GR.Undo()
        Assert.Equal(Largeur, Barres().Largeur)
    End Sub
End Class
