Imports System.IO
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports Xunit

''' <summary>
''' The data part as the program runs it (a new data folder, as DataTests makes it): the eigenvalues of a
''' correspondence analysis, the data grid scrolled to a table's last row, and the file list of the
''' table picker.
''' </summary>
<Collection("Config")>
Public Class DataAfcEtControlesTests
    Private ReadOnly Donnees As New DataTests

    ''' <summary>
    ''' Writes WORK.Nom with numeric columns, one array of values a row.
    ''' </summary>
    Private Shared Function Table(ByVal Nom As String, ByVal Colonnes As String, ByVal Lignes As IEnumerable(Of String())) As MyTable
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("WORK." & Nom, ".selrazo", False)
        Dim V As New MyVariables
        For Each C As String In Colonnes.Split(" "c)
            V.Add(C, "N", "", "")
        Next
        T.InitTab(V)
        For Each L As String() In Lignes
            V.SetValues(L)
            T.RempliTab(V, False)
        Next
        T.RempliFin()
        T.CloseTable()
        Return New MyTable With {.Fichier = T.Fichier}
    End Function

    ''' <summary>
    ''' The matrix S of an AFC, as ClasseAFC hands it on: its eigenvalues are 1 (the trivial axis),
    ''' 0.3 and 0.1, with (1, -1, 0) and (1, 1, -2) as the vectors of the last two. The trivial
    ''' axis is dropped: two eigenvalues and two vectors come out, the last one an eigenvector too.
    ''' </summary>
    <Fact>
    Public Sub AfcRendLesValeursPropresSansLAxeTrivial()
        Dim S As MyTable = Table("AFCS", "A B C", {New String() {"0,5", "0,2", "0,3"}, New String() {"0,2", "0,5", "0,3"}, New String() {"0,3", "0,3", "0,4"}})
        Dim VP As New MyTable, VectP As New MyTable, Err As Integer
        Global.SELRAZO.Data.Fonctions.m_VP_Tables.Val_Vect_Propre_AFC_Table(S, VP, VectP, Err, "WORK.AFCVP", "WORK.AFCVECTP")
        VP = New MyTable With {.Fichier = Fonctions.RenvoiFichier("WORK.AFCVP", ".selrazo", False)}
        VectP = New MyTable With {.Fichier = Fonctions.RenvoiFichier("WORK.AFCVECTP", ".selrazo", False)}
        Assert.Equal(2, VP.N)
        Assert.Equal(0.3, Double.Parse(VP.RecupLigneTexte(1)(0)), 3)
        Assert.Equal(0.1, Double.Parse(VP.RecupLigneTexte(2)(0)), 3)
        Assert.Equal(2, VectP.VariablesAttributs.Count)
        Dim Dernier() As Double = Enumerable.Range(1, 3).Select(Function(i) Double.Parse(VectP.RecupLigneTexte(i)(1))).ToArray
        Assert.Equal(1, Math.Round(Dernier(0) / Dernier(1), 2))
        Assert.Equal(-2, Math.Round(Dernier(2) / Dernier(1), 2))
        VP.CloseTable()
        VectP.CloseTable()
    End Sub

    ''' <summary>
    ''' The data grid of a 1500-row table scrolled down to its last row: the block shown is the
    ''' last one, rows 1401 to 1500.
    ''' </summary>
    <Fact>
    Public Sub LaGrilleDefileJusquALaDerniereLigne()
        Dim T As MyTable = Table("LONGUE", "X", Enumerable.Range(1, 1500).Select(Function(i) New String() {i.ToString}))
        Using P As New PictureBox With {.Width = 400, .Height = 300}
            Dim Grille As New Tableaux(T, P)
            Grille.SelectTableau(1500)
            Assert.Equal(1401, Grille.SelectedTab.MinL)
            Assert.Equal(1500, Grille.SelectedTab.MaxL)
        End Using
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' A folder holding two CSV files and a table, listed in the table picker: whatever the icons
    ''' of the CSV files, the listing goes through and shows the table.
    ''' </summary>
    <Fact>
    Public Sub LExplorateurListeUnDossierDeDeuxFichiersCsv()
        Dim Dossier As String = Path.Combine(Déclarations.AppRacine, "Liste")
        Directory.CreateDirectory(Dossier)
        File.WriteAllText(Path.Combine(Dossier, "a.csv"), "X;Y")
        File.WriteAllText(Path.Combine(Dossier, "b.csv"), "X;Y")
        File.Copy(Table("VILLES", "POP", {New String() {"139"}}).Fichier, Path.Combine(Dossier, "villes.selrazo"))
        Using Explo As New Global.SELRAZO.Data.Formes.ExploTableDrop
            Explo.Init_Explorateur()
            Explo.Rafraichir(Dossier & Path.DirectorySeparatorChar)
            Dim Liste = CynorelFenetresTests.Controle(Of Selrazo.Windows.Forms.ListView)(Explo, "ListView1")
            Assert.Contains("villes.selrazo", Liste.Items.Cast(Of ListViewItem).Select(Function(I) I.Text))
        End Using
    End Sub

End Class
