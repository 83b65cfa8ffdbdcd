Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports Xunit

''' <summary>
''' The script editor as PgmEdit hosts it: an EditeurControl_old on a shown form, colouring on.
''' </summary>
<Collection("WinForms")>
Public Class EditeurScriptTests
    Private ReadOnly F As New Form
    Private ReadOnly E As New EditeurControl_old

    Public Sub New()
        E.Dock = DockStyle.Fill
        F.Controls.Add(E)
        F.Show()
        Application.DoEvents()
        E.mClasseEditeur.IsActive = True
    End Sub

    Private Shared Sub Touche(ByVal RT As RichTextBox, ByVal Nom As String, ByVal K As Keys)
        GetType(Control).GetMethod(Nom, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(RT, {New KeyEventArgs(K)})
    End Sub

    Private Shared Function Couleur(ByVal RT As RichTextBox, ByVal Mot As String) As Color
        RT.Select(RT.Text.IndexOf(Mot), Mot.Length)
        Return RT.SelectionColor
    End Function

    <Fact>
    Public Sub OuvrirUnScriptColorieMotsClesEtCommentaire()
        Dim Fichier As String = Path.GetTempFileName()
        File.WriteAllText(Fichier, "Proc TRI;" & vbLf & "$ trie la table;" & vbLf & "Finproc;")
        E.OuvrePGM(Fichier)
        Dim RT As RichTextBox = E.Text1
        Assert.Equal("Proc TRI;" & vbLf & "$ trie la table;" & vbLf & "Finproc;", RT.Text)
        Assert.Equal(Path.GetFileName(Fichier), E.File)
        Assert.Equal(Déclarations.CONFIG.EDITEUR.TabProc.Couleur, Couleur(RT, "Proc"))
        Assert.Equal(Déclarations.CONFIG.EDITEUR.TabProc.Couleur, Couleur(RT, "Finproc"))
        Assert.Equal(Déclarations.CONFIG.EDITEUR.Commentaires.Couleur, Couleur(RT, "trie la table"))
        Assert.Equal(Déclarations.CONFIG.EDITEUR.NORMALE.Couleur, Couleur(RT, "TRI"))
    End Sub

    <Fact>
    Public Sub AnnulerPuisRetablirRestaurentLeTexte()
        Dim RT As RichTextBox = E.Text1
        RT.Text = "Tab a;"
        Touche(RT, "OnKeyDown", Keys.B)
        RT.Select(RT.TextLength, 0)
        RT.SelectedText = " b=1;"
        E.Undo()
        Assert.Equal("Tab a;", RT.Text)
        E.Redo()
        Assert.Equal("Tab a; b=1;", RT.Text)
    End Sub

    <Fact>
    Public Sub UneAbreviationSeDevelopperParTab()
        Déclarations.CONFIG.EDITEUR.Abbreviations.Add("ptr", "Proc TRI;")
        Dim RT As RichTextBox = E.Text1
        RT.Text = "PTR"
        RT.Select(3, 0)
        Touche(RT, "OnKeyUp", Keys.R)
        RT.SelectedText = vbTab
        Touche(RT, "OnKeyUp", Keys.Tab)
        Assert.Equal("Proc TRI;", RT.Text)
    End Sub
End Class
