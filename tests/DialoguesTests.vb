Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Xunit

''' <summary>
''' Dialogs and editors as the main window opens them: each test starts the program as CynorelFenetresTests does,
''' whose answers to modal windows (Reponses, Messages) and menu clicks it uses.
''' </summary>
<Collection("Cynorel")>
Public Class DialoguesTests
    Implements IDisposable

    Private ReadOnly Programme As New CynorelFenetresTests

    Public Sub Dispose() Implements IDisposable.Dispose
        Programme.Dispose()
    End Sub

    Private Shared Iterator Function Boutons(ByVal Parent As Control) As IEnumerable(Of System.Windows.Forms.Button)
        For Each C As Control In Parent.Controls
            If TypeOf C Is System.Windows.Forms.Button Then Yield CType(C, System.Windows.Forms.Button)
            For Each B As System.Windows.Forms.Button In Boutons(C)
                Yield B
            Next
        Next
    End Function

    ''' <summary>Fenêtre > Librairies, twice: the second opening reads the texts the first one wrote in the XML folder.</summary>
    <Fact>
    Public Sub LesLibrairiesGardentLeursTextesALaSecondeOuverture()
        Dim Textes As New List(Of String)
        For i = 1 To 2
            Programme.Reponses(GetType(Selrazo.Windows.Forms.Library)) =
                Sub(F)
                    Textes.Add(String.Join("|", Boutons(F).Select(Function(B) B.Text)))
                    F.DialogResult = DialogResult.Cancel
                End Sub
            Programme.Fenetre(11)
        Next
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Assert.Equal({"...|Ajouter|Supprimer|Fermer", "...|Ajouter|Supprimer|Fermer"}, Textes)
    End Sub

    ''' <summary>
    ''' The map window's symbol library opens on SYMBOLES; a symbol edited from it (the editor's second opening)
    ''' and saved with Enregistrer updates its .mis.
    ''' </summary>
    <Fact>
    Public Sub UnSymboleDeLaBibliothequeEnregistreMetAJourSonFichier()
        Dim Fichier As String = Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("SYMBOLES"), "carre.mis")
        Selrazo.Utilities.Symboles.MySymbole.Open("MissingFile", True).Save(Fichier)
        Dim Items As Integer = Selrazo.Utilities.Symboles.MySymbole.Open(Fichier).Count
        Dim Listes As String = ""
        Programme.Reponses(GetType(Selrazo.Utilities.Formes.Proprietes.SymbolesBibliotheque)) =
            Sub(F)
                Dim Liste As ComboBox = CynorelFenetresTests.Controle(Of ComboBox)(F, "LSymboles")
                Listes = String.Join("|", Liste.Items.Cast(Of String))
                Liste.Text = "carre"
                Programme.Reponses(GetType(Selrazo.Utilities.Formes.Proprietes.SymboleProprietes)) = Sub(E) E.DialogResult = DialogResult.Cancel
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                Programme.Reponses(GetType(Selrazo.Utilities.Formes.Proprietes.SymboleProprietes)) =
                    Sub(E)
                        Dim S = CType(E, Selrazo.Utilities.Formes.Proprietes.SymboleProprietes).mS
                        S.Add(CType(S(0).Clone, Selrazo.Utilities.Symboles.ISymboleItem))
                        Dim Enregistrer = Boutons(E).FirstOrDefault(Function(B) B.Text = "Enregistrer")
                        If Enregistrer IsNot Nothing Then Enregistrer.PerformClick()
                        E.DialogResult = DialogResult.Cancel
                    End Sub
                CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                F.DialogResult = DialogResult.Cancel
            End Sub
        CynorelFenetresTests.Controle(Of Selrazo.Carte.CartesControl)(Cynorel.Champs.CC(0), "CartesControl1").GestionBibliothequeSymbol()
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Assert.Equal("carre", Listes)
        Assert.Equal(Items + 1, Selrazo.Utilities.Symboles.MySymbole.Open(Fichier).Count)
        Assert.Equal({Fichier}, Directory.GetFiles(Path.GetDirectoryName(Fichier)).Concat(Directory.GetFiles(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "*.mis")))
    End Sub

    ''' <summary>Programme's Fichier > Ouvrir, twice: the second script takes the first one's place.</summary>
    <Fact>
    Public Sub UnSecondScriptOuvertRemplaceLePremier()
        Programme.Fenetre(3)
        Dim RT = CynorelFenetresTests.Controle(Of Selrazo.Editeur.EditeurControl_old)(Cynorel.Champs.PGM(0), "RT")
        For Each Script As String In {"Tab Work.Un ; X = 1 ; Stock ; FinTab ;" & vbLf, "Tab Work.Deux ; X = 2 ; Stock ; FinTab ;" & vbLf}
            Dim Nom As String = Script.Split("."c, " "c)(2) & ".mat"
            File.WriteAllText(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("PGM"), Nom), Script)
            Programme.Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
                Sub(F)
                    CynorelFenetresTests.Controle(Of Control)(F, "Nom").Text = Nom
                    CynorelFenetresTests.Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
                End Sub
            Programme.Clic(Déclarations.NEWLANG.GetItemByNumber("PGM.1").ToString, 1)
            ' The caret after the script's closing line break, where a click below the script puts it.
            RT.Text1.Select(RT.Text1.TextLength, 0)
        Next
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Assert.Equal("Tab Work.Deux ; X = 2 ; Stock ; FinTab ;", RT.Text1.Text.Trim)
    End Sub

    ''' <summary>Projet: the pointer over a tool of the palette shows its help tip over the palette.</summary>
    <Fact>
    Public Sub LaPaletteDuProjetMontreLAideDeLOutilSurvole()
        Programme.Fenetre(6)
        Dim Groupe = CynorelFenetresTests.Controle(Of Selrazo.Projet.OutilGroup)(Cynorel.Champs.Maman, "OutilDonnees")
        ' The tools panel pinned open, the group opened by a click on its title, then painted, which lays its tools out.
        Dim Panneau As Object = CynorelFenetresTests.Controle(Of Control)(Cynorel.Champs.Maman, "PanelExplo")
        Panneau.Epingle = True
        Dim Fin As Date = Now.AddSeconds(5)
        While Panneau.DeroulementEnCours AndAlso Now < Fin
            Application.DoEvents()
        End While
        Groupe.Ouvert = True
        Groupe.Refresh()
        Dim Outil As Rectangle = Groupe.Items(0).Outil.Bounds
        Dim Survol As New MouseEventArgs(MouseButtons.None, 0, Outil.X + Outil.Width \ 2, Outil.Y + Outil.Height \ 2, 0)
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Groupe, {Survol})
        Dim Aide = CType(GetType(Selrazo.Projet.OutilGroup).GetField("mToolObjet", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Groupe), Control)
        Assert.True(Aide.Visible)
        Assert.NotEqual("", Aide.Text)
        Assert.Same(Control.FromHandle(Déclarations.ToolBarProjetIntPtr), Aide.Parent)
        ' The Outils group opened and painted draws its position tool, background included.
        Dim Outils = CynorelFenetresTests.Controle(Of Selrazo.Projet.OutilGroup)(Cynorel.Champs.Maman, "OutilTool")
        Outils.Ouvert = True
        Using B As New Bitmap(Outils.Width, Outils.Height)
            Outils.DrawToBitmap(B, New Rectangle(0, 0, B.Width, B.Height))
        End Using
    End Sub

    ''' <summary>A title's text dialog (Paramètres > police, couleur) opens on the Titre preset.</summary>
    <Fact>
    Public Sub LeDialogueDeTexteSOuvreSurUnTexteDesPresets()
        Dim Largeur As Decimal = 0
        Programme.Reponses(GetType(Selrazo.Utilities.Formes.Proprietes.TexteSimple)) =
            Sub(F)
                Largeur = CynorelFenetresTests.Controle(Of NumericUpDown)(F, "WrapCount").Value
                F.DialogResult = DialogResult.Cancel
            End Sub
        Assert.False(New Selrazo.Utilities.Dessin.MyTexte("Titre").SetProprietes(True, True))
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Assert.Equal(15D, Largeur)
    End Sub

    ''' <summary>Bases de données: a query with '>' typed in the SQL editor, the key released after Shift.</summary>
    <Fact>
    Public Sub LEditeurSqlPrendUneRequeteAvecSuperieur()
        Programme.Fenetre(4)
        Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of Selrazo.Editeur.DatabaseEditeurControl)(Cynorel.Champs.BDD(0), "RT").Text1
        For Each Frappe In {("a", Keys.A), (">", Keys.OemPeriod), ("b", Keys.B)}
            RT.SelectedText = Frappe.Item1
            Touche(RT, "OnKeyUp", Frappe.Item2)
            Application.DoEvents()
        Next
        Assert.True(Programme.Messages.Count = 0, String.Join(vbLf, Programme.Messages))
        Assert.Equal("a>b", RT.Text.Replace(" ", ""))
    End Sub

End Class
