' Helpers host an editor control on a shown form, raise its key events through Control's protected
' On... methods, read back the colour of a word, and write a script to a temporary file. The
' script-editor, SQL-editor and journal tests below build on them. xUnit builds a test class anew
' for each Fact, so each script test gets a new editor from the field initializers, with colouring
' turned on by the constructor. The journal test points the journal at a new folder, then appends
' to the file and reads it again.
Imports System.Drawing
Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports Xunit

Friend Module Editeurs
    ''' <summary>Shows the control on a form, as the program's windows host it.</summary>
    Friend Function Affiche(Of T As Control)(ByVal C As T) As T
        Dim F As New Form
        C.Dock = DockStyle.Fill
        F.Controls.Add(C)
        F.Show()
        ' Lets the new form handle its pending messages, such as layout, before the caller types
        ' into the control; a caller that wants the form gone reaches it through FindForm.
        Application.DoEvents()
        Return C
    End Function

    ''' <summary>Raises a key event of the text box, as a key press does.</summary>
    Friend Sub Touche(ByVal RT As RichTextBox, ByVal Evenement As String, ByVal K As Keys)
        ' Looked up on Control but invoked on the text box, so the call goes to the editor's
        ' overrides and its handlers run as for a real key; Evenement must name a protected
        ' one-argument method such as OnKeyDown or OnKeyUp.
        GetType(Control).GetMethod(Evenement, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(RT, {New KeyEventArgs(K)})
    End Sub

    ''' <summary>The colour of every character of Mot in the text, or Empty when they differ.</summary>
    Friend Function Couleur(ByVal RT As RichTextBox, ByVal Mot As String) As Color
        ' Only the first occurrence is checked; an absent word gives -1, and Select then throws
        ' for the negative start.
        Dim Debut As Integer = RT.Text.IndexOf(Mot)
        RT.Select(Debut, 1)
        Dim C As Color = RT.SelectionColor
        ' For "Proc" at index 0, characters 1 to 3 are each compared with character 0; a
        ' one-letter word skips the loop.
        For i = 1 To Mot.Length - 1
            RT.Select(Debut + i, 1)
            If RT.SelectionColor <> C Then Return Color.Empty
        Next
        Return C
    End Function

    Friend Function Script(ByVal Texte As String) As String
        ' The returned name is unique; its file part is what E.File is expected to report after
        ' OuvrePGM.
        Dim Fichier As String = Path.GetTempFileName()
        File.WriteAllText(Fichier, Texte)
        Return Fichier
    End Function
End Module

''' <summary>
''' The script editor as PgmEdit hosts it: an EditeurControl_old on a shown form, colouring on.
''' </summary>
<Collection("Config")>
Public Class EditeurScriptTests
    Private ReadOnly E As EditeurControl_old = Affiche(New EditeurControl_old)
    Private ReadOnly RT As RichTextBox = E.Text1
    Private ReadOnly Editeur As Configuration.Editeur = Déclarations.CONFIG.EDITEUR

    Public Sub New()
        E.mClasseEditeur.IsActive = True
    End Sub

    <Fact>
    Public Sub OuvrirUnScriptGardeSesLignesEtColorieMotsClesEtCommentaire()
        Dim Fichier As String = Script("Proc TRI;" & vbLf & "$ trie la table;" & vbLf & "Finproc;")
        E.OuvrePGM(Fichier)
        Assert.Equal("Proc TRI;" & vbLf & "$ trie la table;" & vbLf & "Finproc;", RT.Text)
        Assert.Equal(Path.GetFileName(Fichier), E.File)
        Assert.Equal(Editeur.TabProc.Couleur, Couleur(RT, "Proc"))
        Assert.Equal(Editeur.TabProc.Couleur, Couleur(RT, "Finproc"))
        Assert.Equal(Editeur.Commentaires.Couleur, Couleur(RT, "trie la table"))
    End Sub

    <Fact>
    Public Sub TaperUneInstructionPuisEntreeLaColorieEtMarqueLeTexteModifie()
        Dim Modifie As Boolean
        AddHandler E.MyTextChanged, Sub() Modifie = True
        ' Each chunk is appended at the end, then the key that ends it is raised: Enter for a line
        ' break, the semicolon key otherwise.
        For Each Saisie As String In {"Proc TRI;", vbLf, "$ trie la table;", vbLf}
            RT.Select(RT.Text.Length, 0)
            RT.SelectedText = Saisie
            Touche(RT, "OnKeyUp", If(Saisie = vbLf, Keys.Enter, Keys.OemSemicolon))
        Next
        Assert.Equal("Proc TRI;" & vbLf & "$ trie la table;" & vbLf, RT.Text)
        Assert.Equal(Editeur.TabProc.Couleur, Couleur(RT, "Proc"))
        Assert.Equal(Editeur.Commentaires.Couleur, Couleur(RT, "trie la table"))
        Assert.True(Modifie)
    End Sub

    <Fact>
    Public Sub AnnulerPuisRetablirRestaurentLeTexte()
        RT.Text = "Tab a;"
        ' The key down comes before the edit, as typing would, so Undo is expected to go back to
        ' "Tab a;".
        Touche(RT, "OnKeyDown", Keys.B)
        RT.Select(RT.TextLength, 0)
        RT.SelectedText = " b=1;"
        E.Undo()
        Assert.Equal("Tab a;", RT.Text)
        E.Redo()
        Assert.Equal("Tab a; b=1;", RT.Text)
    End Sub

    <Fact>
    Public Sub UneAbreviationSeDeveloppeParTab()
        ' The key is lower case while the text holds PTR, so expansion is expected to ignore case;
        ' nothing here removes the entry from the shared configuration.
        Editeur.Abbreviations.Add("ptr", "Proc TRI;")
        RT.Text = "PTR"
        RT.Select(3, 0)
        Touche(RT, "OnKeyUp", Keys.R)
        RT.SelectedText = vbTab
        ' The typed tab is in the text when OnKeyUp fires; TrimEnd drops any trailing whitespace
        ' left after the expansion.
        Touche(RT, "OnKeyUp", Keys.Tab)
        Assert.Equal("Proc TRI;", RT.Text.TrimEnd())
    End Sub
End Class

<Collection("Config")>
Public Class EditeurSqlEtJournalTests
    <Fact>
    Public Sub LEditeurSqlColorieMotsClesEtCommentaire()
        Dim E As DatabaseEditeurControl = Affiche(New DatabaseEditeurControl)
        E.OuvrePGMSQL(Script("Select nom From communes;" & vbLf & "$ fin;"))
        Dim RT As RichTextBox = E.Text1
        Assert.Equal("Select nom From communes;" & vbLf & "$ fin;", RT.Text)
        Assert.Equal(Déclarations.CONFIG.EDITEUR.TabProc.Couleur, Couleur(RT, "Select"))
        Assert.Equal(Déclarations.CONFIG.EDITEUR.TabProc.Couleur, Couleur(RT, "From"))
        ' A table name keeps the normal colour while Select and From take the keyword colour.
        Assert.Equal(Déclarations.CONFIG.EDITEUR.NORMALE.Couleur, Couleur(RT, "communes"))
        Assert.Equal(Déclarations.CONFIG.EDITEUR.Commentaires.Couleur, Couleur(RT, "fin"))
    End Sub

    <Fact>
    Public Sub LeJournalAfficheLaLigneAjoutee()
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoJournal_" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", D)
        ' A new GUID-named folder gives a journal that holds only the line written next.
        Déclarations.CONFIG.JOURNAL.mFile = Path.Combine(D, "Journal.log")
        File.WriteAllText(Déclarations.CONFIG.JOURNAL.mFile, "NOTE: table lue" & vbCrLf)
        Dim L As LogControl = Affiche(New LogControl)
        L.AjouteJOURNALText("")
        Assert.Equal(1, L.Log.N)
        File.AppendAllText(Déclarations.CONFIG.JOURNAL.mFile, "ERREUR: variable X inconnue" & vbCrLf)
        L.AjouteJOURNALText("")
        Assert.Equal(2, L.Log.N)
        Assert.Equal("ERREUR: variable X inconnue", L.Log.RecupLigne(2))
    End Sub
End Class
