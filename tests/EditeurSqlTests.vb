Imports System.IO
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports Xunit

''' <summary>
''' The SQL editor of the database window: its toolbar list of bases, and the case of what is typed.
''' </summary>
<Collection("Cynorel")>
Public Class EditeurSqlTests

    ''' <summary>
    ''' Fenêtres > Bases de données on a new install (base SOURCES picked), a CREATE DATABASE typed, selected and run
    ''' by Outils > Exécuter: the list holds each base once, the new one picked, and Base active acts on it.
    ''' </summary>
    <Fact>
    Public Sub UneBaseCreeeDansLEditeurSeChoisitDansLaListe()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(4)
            Dim Liste As ToolStripComboBox = Cynorel.BaseDeDonnees.GetButtonListeDB()
            Liste.SelectedItem = "SOURCES"
            Dim Dossier As String = Path.Combine(Fenetres.Donnees, "Magasins")
            Directory.CreateDirectory(Dossier)
            Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of DatabaseEditeurControl)(Cynorel.Champs.BDD(0), "RT").Text1
            RT.Text = "Create Database MAGASINS Path '" & Dossier & "' ;"
            RT.Select(0, RT.TextLength)
            Fenetres.Clic(NEWLANG.GetStringByNumber("BDD.5"), 0)
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal({"MAGASINS", "SOURCES"}, Liste.Items.Cast(Of String))
            Assert.Equal("MAGASINS", Liste.Text)
            ' Base active > Propriétés de la base, back in the editor, opens the picked base's properties.
            Liste.Focus()
            RT.Focus()
            Application.DoEvents()
            Dim Titre As String = Nothing
            Fenetres.Reponses(GetType(Selrazo.Data.Formes.Database.ListeTables)) = Sub(F)
                                                                                        Titre = F.Text
                                                                                        F.DialogResult = DialogResult.Cancel
                                                                                    End Sub
            Fenetres.Clic(NEWLANG.GetStringByNumber("BDD.4"), 0)
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("MAGASINS", Titre)
        End Using
    End Sub

    ''' <summary>
    ''' A statement typed in lower case: its keywords take their case, the names holding a keyword's letters
    ''' (RAYON, MAGASINS, ORDRE, INSEE) and the quoted text keep theirs.
    ''' </summary>
    <Fact>
    Public Sub LEditeurSqlNeChangeQueLaCasseDesMotsCles()
        Dim RT As RichTextBox = Affiche(New DatabaseEditeurControl).Text1
        Touche(RT, "OnKeyDown", Keys.OemSemicolon)
        RT.SelectedText = "select RAYON, INSEE from MAGASINS where RAYON = 'fru on' and ORDRE > 2 ;"
        Touche(RT, "OnKeyUp", Keys.OemSemicolon)
        Assert.Equal("Select RAYON, INSEE From MAGASINS Where RAYON = 'fru on' And ORDRE > 2 ;", RT.Text.TrimEnd(ChrW(10)))
        RT.FindForm.Dispose()
    End Sub
End Class
