Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Selrazo.Config
Imports Xunit

''' <summary>
''' The main window's Fenêtre menu: each entry opens its window, whose own menus and toolbar take the main window's
''' menu bar and toolbar place. Each test starts the program as Champs.Main starts it (Suite, then the main window
''' shown) on a new data folder, with tests/data in its SOURCES library. The modal windows a job opens are answered by the test (Reponses); any
''' other is closed and its title kept in Messages.
''' </summary>
<Collection("Cynorel")>
Public Class CynorelFenetresTests
    Implements IDisposable

    Private ReadOnly Cle As New CleCynorel
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Public ReadOnly Donnees As String = Path.Combine(Path.GetTempPath(), "cynorel-fenetres-" & Guid.NewGuid.ToString("N"))
    Public ReadOnly Messages As New List(Of String)
    Public ReadOnly Reponses As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Repondus As New HashSet(Of Form)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Donnees)
        Using R As RegistryKey = Registry.CurrentUser.CreateSubKey(MyLicenceProvider.MyLicence.GetCheminCleLicence())
            R.SetValue("DataPath", Donnees)
        End Using
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
        Dim Demarrage As New Cynorel.ONE_INSTANCE_APP.MyStart
        ' A new process starts from an empty configuration (earlier tests of this process filled its libraries)
        Déclarations.CONFIG = New Configuration.MyCONFIG()
        ' and a new language, whose events only this start handles.
        Selrazo.Langage.m_FonctionsDivers.TextPRG = New Selrazo.Langage.ClasseLangage
        Demarrage.Suite()
        Dim Fin As Date = Now.AddSeconds(20)
        While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        Dim Sources As String = Déclarations.CONFIG.GENERAL.mLibs("SOURCES")
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Sources, Path.GetFileName(F)), True)
        Next
        Dim Conversion As New Selrazo.Carte.Formats.Externes.MyMIFtoMSH(Path.Combine(Sources, "zones.mif"), Path.Combine(Sources, "zones.msh"))
        ' A new install opens an empty map window at start, whose map the user is asked for: no answer.
        Cynorel.Champs.Maman.Show()
        ' Wide enough for the map window's thirteen menus to stand in the bar (none in its overflow).
        Cynorel.Champs.Maman.Size = New System.Drawing.Size(1600, 1000)
        ' The databases' end of loading looks for the main window each second, then fills the explorer.
        Attendre(2500)
        Messages.Clear()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The journal's lines reach its window through threads that wait for this thread's messages.
        Attendre(500)
        Cynorel.Champs.Maman.Close()
        ' A chart window only hides itself when asked to close, which keeps the main window open.
        Cynorel.Champs.Maman.Dispose()
        Attendre(500)
        OublieLesMenus()
        Gardien.Stop()
        ' As in a new process: no main window yet (the databases' end of loading waits for it), no chart window.
        Cynorel.Champs.Maman = Nothing
        Cynorel.Champs.Graph = Nothing
        Thread.CurrentThread.CurrentCulture = Culture
        Cle.Dispose()
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not F.Modal OrElse Repondus.Contains(F) Then Continue For
            Dim R As Action(Of Form) = Nothing
            Repondus.Add(F)
            If Reponses.TryGetValue(F.GetType, R) Then
                Reponses.Remove(F.GetType)
                F.BeginInvoke(Sub() R(F))
            Else
                Messages.Add(F.GetType.Name & ": " & F.Text)
                F.DialogResult = DialogResult.Cancel
            End If
        Next
    End Sub

    Public Shared Function Controle(Of T As Control)(ByVal Parent As Control, ByVal Nom As String) As T
        Return CType(Parent.Controls.Find(Nom, True)(0), T)
    End Function

    Private Shared Iterator Function Descendants(ByVal Parent As Control) As IEnumerable(Of Control)
        For Each C As Control In Parent.Controls
            Yield C
            For Each E As Control In Descendants(C)
                Yield E
            Next
        Next
    End Function

    ''' <summary>The main window's menu bar, as the active window builds it.</summary>
    Public Function Menus() As MenuStrip
        Return Controle(Of MenuStrip)(Cynorel.Champs.Maman, "MenuStrip1")
    End Function

    ''' <summary>Clicks an entry (Index as its handler counts) of the main window's menu of that title.</summary>
    Public Sub Clic(ByVal Titre As String, ByVal Index As Integer)
        Dim Menu As ToolStripMenuItem = Menus().Items.OfType(Of ToolStripMenuItem).First(Function(I) I.Text = Titre)
        Menu.ShowDropDown()
        Menu.DropDownItems(Index).PerformClick()
        Menu.HideDropDown()
        Application.DoEvents()
    End Sub

    ''' <summary>Clicks an entry of the main window's Fenêtre menu (Index as its handler counts).</summary>
    Public Sub Fenetre(ByVal Index As Integer)
        Clic(NEWLANG("Mother.11"), Index)
    End Sub

    ''' <summary>The texts of the main window's top menus.</summary>
    Public Function TitresMenus() As String()
        Return Menus().Items.Cast(Of ToolStripItem).Select(Function(I) I.Text).ToArray
    End Function

    ''' <summary>The main window's menu bar: the active window's menus (by their ids), then Données, Fenêtre and Aide.</summary>
    Private Sub MenusSont(ByVal ParamArray Ids() As String)
        Dim Attendus = Ids.Concat({"Carte.10", "Mother.11", "Mother.12"}).Select(Function(Id) NEWLANG(Id))
        Assert.Equal(Attendus, TitresMenus().Where(Function(T) T <> ""))
    End Sub

    ''' <summary>The visible toolbar panel's strips and their items.</summary>
    Public Function Barre(ByVal Nom As String) As System.Windows.Forms.ToolStrip()
        Dim P As FlowLayoutPanel = Controle(Of FlowLayoutPanel)(Cynorel.Champs.Maman, Nom)
        Assert.True(P.Visible, Nom)
        Return P.Controls.OfType(Of System.Windows.Forms.ToolStrip).ToArray
    End Function

    Public Sub FermeFenetres()
        For Each F As Form In Cynorel.Champs.Maman.MdiChildren
            F.Close()
        Next
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub CarteOuvreUneFenetreDeCarteSurLeFondChoisi()
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.OpenFile)) =
            Sub(F)
                Controle(Of Control)(F, "Nom").Text = "zones.msh"
                Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        ' The empty map window of the start closed: the entry opens a new one and asks for its map.
        FermeFenetres()
        Fenetre(0)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(1, Cynorel.Champs.CC.Count)
        Dim CC = Controle(Of Selrazo.Carte.CartesControl)(Cynorel.Champs.CC(0), "CartesControl1")
        Assert.Equal(9, CC.mCarte.Count)
        ' The opening's wait screen has closed: the main window takes input again.
        Dim Fin As Date = Now.AddSeconds(5)
        While Not Cynorel.Champs.Maman.Enabled AndAlso Now < Fin
            Attendre(100)
        End While
        Assert.True(Cynorel.Champs.Maman.Enabled)
        MenusSont("Carte.1", "Carte.2", "Carte.3", "Carte.4", "Carte.5", "Carte.6", "Carte.6bis", "Carte.7", "Carte.8", "Carte.9")
        Assert.NotEmpty(Barre("ToolBarCarte"))
    End Sub

    ''' <summary>
    ''' A strip of the map toolbar dragged by its grip floats in its own window; that window, moved with the mouse
    ''' over the toolbar, puts the strip back, wherever the main window stands on the screen.
    ''' </summary>
    <Fact>
    Public Sub UneBarreDetacheeRevientSurLaBarreDeLaCarte()
        Cynorel.Champs.Maman.Location = New System.Drawing.Point(300, 150)
        Dim Panneau = Controle(Of FlowLayoutPanel)(Cynorel.Champs.Maman, "ToolBarCarte")
        Dim Strip = Barre("ToolBarCarte")(0)
        Dim Souris = Sub(Nom As String, P As System.Drawing.Point) GetType(Control).GetMethod(Nom, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Strip, {New MouseEventArgs(MouseButtons.Left, 1, P.X, P.Y, 0)})
        Dim Grip = Strip.GripRectangle.Location + New System.Drawing.Size(2, 2)
        Souris("OnMouseDown", Grip)
        Souris("OnMouseMove", Grip + New System.Drawing.Size(10, 10))
        Dim Hote = Application.OpenForms.OfType(Of Cynorel.frmToolStripHost).Single
        Assert.False(Panneau.Controls.Contains(Strip))
        ' Moved by its caption (as the window system reports a drag) with the mouse over the toolbar.
        Cursor.Position = Panneau.PointToScreen(New System.Drawing.Point(20, 5))
        GetType(Control).GetMethod("OnMove", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Hote, {EventArgs.Empty})
        Application.DoEvents()
        Assert.True(Panneau.Controls.Contains(Strip))
    End Sub

    Private Shared Function NEWLANG(ByVal Id As String) As String
        Return Déclarations.NEWLANG.GetItemByNumber(Id).ToString
    End Function

    <Fact>
    Public Sub GPSOuvreLaFenetreDesTraces()
        Fenetre(1)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(1, Cynorel.Champs.GPSC.Count)
        Assert.NotEmpty(Barre("ToolbarGPS"))
        MenusSont("GPS.1", "GPS.2", "GPS.3", "GPS.4", "GPS.5")
    End Sub

    <Fact>
    Public Sub DonneesOuvreLaTable()
        Fenetre(2)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(1, Cynorel.Champs.DonC.Count)
        Assert.NotEmpty(Barre("ToolbarDONNEES"))
        MenusSont("Donnees.1", "Donnees.2", "Donnees.3")
    End Sub

    <Fact>
    Public Sub ProgrammeExecuteLeScriptParF8()
        Fenetre(3)
        Assert.Equal(1, Cynorel.Champs.PGM.Count)
        Assert.NotEmpty(Barre("ToolbarPGM"))
        MenusSont("PGM.1", "PGM.2", "PGM.3", "PGM.4")
        Dim RT = Controle(Of Selrazo.Editeur.EditeurControl_old)(Cynorel.Champs.PGM(0), "RT")
        RT.Text1.Text = "Tab Work.Essai ; X = 6 ; Y = X * 7 ; Stock ; FinTab ;"
        ' F8 (Outils > Exécuter), as the message loop hands the key down to the editor
        Dim Touche As Message = Message.Create(RT.Text1.Handle, &H100, New IntPtr(Keys.F8), IntPtr.Zero)
        Assert.True(RT.Text1.PreProcessMessage(Touche))
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Dim T As New Selrazo.Data.MyTable
        T.Fichier = Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "Essai.selrazo")
        Assert.Equal(1, T.N)
        Assert.Equal("42", T.RecupLigneTexte(1)(1).Trim)
        T.CloseTable()
        ' Ctrl+S (Fichier > Enregistrer) saves the script, not the map of the map window opened at start, whose
        ' hidden toolbar has the same key.
        Reponses(GetType(Selrazo.Windows.Forms.Librairies.SaveFile)) =
            Sub(F)
                Controle(Of Control)(F, "Nom").Text = "essai"
                Controle(Of System.Windows.Forms.Button)(F, "Button2").PerformClick()
            End Sub
        Dim Arguments() As Object = {Message.Create(RT.Text1.Handle, &H100, New IntPtr(Keys.S), IntPtr.Zero), Keys.Control Or Keys.S}
        Assert.True(CBool(GetType(Control).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(RT.Text1, Arguments)))
        Assert.Contains("Stock ; FinTab", File.ReadAllText(Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("PGM"), "essai.mat")))
    End Sub

    ''' <summary>The script editor's Assistants > Macros: a macro saved there is called by the next script.</summary>
    <Fact>
    Public Sub MacroEnregistreeDansLEditeurEstAppeleeParLeScript()
        Fenetre(3)
        Reponses(GetType(Cynorel.MacrosEditeur)) =
            Sub(F)
                Dim Champs = Descendants(F).OfType(Of TextBox).ToArray
                Champs(0).Text = "Ligne"
                Champs(1).Text = "V"
                Descendants(F).OfType(Of Selrazo.Editeur.EditeurControl_old).Single.Text1.Text = "X = &V ; Y = &V * 2 ; Stock ;"
                Descendants(F).OfType(Of System.Windows.Forms.Button).First(Function(B) B.Text = "Enregistrer").PerformClick()
                F.Close()
            End Sub
        Clic(NEWLANG("PGM.4"), 1)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Controle(Of Selrazo.Editeur.EditeurControl_old)(Cynorel.Champs.PGM(0), "RT").Text1.Text = "Tab Work.M ; %Ligne(5) ; FinTab ;"
        Clic(NEWLANG("PGM.3"), 0)
        Dim T As New Selrazo.Data.MyTable
        T.Fichier = Path.Combine(Déclarations.CONFIG.GENERAL.mLibs("WORK"), "M.selrazo")
        Assert.Equal({"5", "10"}, T.RecupLigneTexte(1).Select(Function(V) V.Trim).ToArray)
        T.CloseTable()
    End Sub

    <Fact>
    Public Sub UneFenetreDejaOuverteRevientAvecSesMenus()
        Fenetre(3)
        Fenetre(4)
        MenusSont("BDD.1", "BDD.2", "BDD.3", "BDD.4", "BDD.5", "BDD.6")
        Fenetre(3)
        Assert.Equal(1, Cynorel.Champs.PGM.Count)
        MenusSont("PGM.1", "PGM.2", "PGM.3", "PGM.4")
        Assert.NotEmpty(Barre("ToolbarPGM"))
    End Sub

    <Fact>
    Public Sub BasesDeDonneesOuvreLEditeurSQL()
        Fenetre(4)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(1, Cynorel.Champs.BDD.Count)
        Assert.NotEmpty(Barre("ToolbarDB"))
        MenusSont("BDD.1", "BDD.2", "BDD.3", "BDD.4", "BDD.5", "BDD.6")
    End Sub

    <Fact>
    Public Sub GraphiqueOuvreLaFenetreDesGraphiques()
        Fenetre(5)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.NotNull(Cynorel.Champs.Graph)
        Assert.NotEmpty(Barre("ToolbarGRAPH"))
        MenusSont("GRAPH.1", "GRAPH.2", "GRAPH.3", "GRAPH.4", "GRAPH.5")
    End Sub

    ''' <summary>Édition > Graphique suivant on the last chart, then Graphique précédent on the first: the chart stays (the scroll bar threw).</summary>
    <Fact>
    Public Sub GraphiqueSuivantSurLeDernierGardeLeGraphique()
        Fenetre(5)
        Dim VS = Controle(Of ScrollBar)(Cynorel.Champs.Graph, "VS")
        Clic(NEWLANG("GRAPH.2"), 0)
        Assert.Equal(VS.Maximum, VS.Value)
        Clic(NEWLANG("GRAPH.2"), 1)
        Assert.Equal(VS.Minimum, VS.Value)
    End Sub

    <Fact>
    Public Sub ProjetOuvreLOrganigramme()
        Fenetre(6)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(1, Cynorel.Champs.ProjetC.Count)
        Assert.NotEmpty(Barre("ToolbarPROJET"))
        MenusSont("PROJET.1", "PROJET.2")
    End Sub

    <Fact>
    Public Sub JournalEtExplorateurSeMontrentEtSeCachent()
        Dim Journal = Controle(Of Control)(Cynorel.Champs.Maman, "PanelJournal")
        Dim Explo = Controle(Of Control)(Cynorel.Champs.Maman, "PanelExplo")
        ' With no window open, the menu bar holds the main window's own menus.
        FermeFenetres()
        MenusSont()
        Dim J As Boolean = Journal.Visible, E As Boolean = Explo.Visible
        Fenetre(8)
        Fenetre(9)
        Assert.Equal(Not J, Journal.Visible)
        Assert.Equal(Not E, Explo.Visible)
    End Sub

    ''' <summary>
    ''' A journal that reaches its 100000 lines goes on in a new file, and the full one keeps its lines (it was emptied
    ''' and written again, and the new file was never made).
    ''' </summary>
    <Fact>
    Public Sub UnJournalPleinContinueDansUnNouveauFichier()
        Dim Plein As String = Déclarations.CONFIG.JOURNAL.mFile
        Dim Lignes As String = File.ReadAllText(Plein)
        Dim Fonctions As Type = GetType(Cynorel.MyParent).Assembly.GetType("Cynorel.Fonctions")
        ' As after 100000 lines written in this run.
        Fonctions.GetField("CountRowsJournal", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, 100000)
        Fonctions.GetMethod("InfoLog").Invoke(Nothing, {"NOTE:" & vbTab & "suite"})
        Assert.Equal(Lignes, File.ReadAllText(Plein))
        Assert.NotEqual(Plein, Déclarations.CONFIG.JOURNAL.mFile)
        Assert.Equal("NOTE:" & vbTab & "suite", File.ReadAllText(Déclarations.CONFIG.JOURNAL.mFile).Trim)
    End Sub

    <Fact>
    Public Sub LibrairiesOuvreLaGestionDesLibrairies()
        Dim Listees As Integer = -1
        Reponses(GetType(Selrazo.Windows.Forms.Library)) =
            Sub(F)
                Listees = Descendants(F).OfType(Of ListView).Single.Items.Count
                F.DialogResult = DialogResult.Cancel
            End Sub
        Fenetre(11)
        Assert.True(Messages.Count = 0, String.Join(vbLf, Messages))
        Assert.Equal(Déclarations.CONFIG.GENERAL.mLibs.Count, Listees)
    End Sub

End Class
