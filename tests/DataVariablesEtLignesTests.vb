Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Config.Configuration
Imports SELRAZO.Data
Imports Selrazo.Langage
Imports Xunit

''' <summary>
''' Variables added or changed from the data windows and the attribute wizard: the light data control's Ajouter une
''' variable, the wizard's added variables (MMTAjouter) and lengths (MyVariablesLongCtrl), and the line editor's
''' Ajouter une ligne, in a new data folder as in DataProceduresTests; the dialogs they open are answered as a user
''' would.
''' </summary>
<Collection("Config")>
Public Class DataVariablesEtLignesTests

    Private ReadOnly D As String

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture
        D = Path.Combine(Path.GetTempPath(), "SelrazoM6_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        Directory.CreateDirectory(Path.Combine(D, "Temp"))
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(D, "Temp"))
        Déclarations.RepTemp = Path.Combine(D, "Temp")
        MyCONFIG.LoadProcedures()
        If Déclarations.TabFonctions.Count = 0 Then MyCONFIG.LoadFonctions()
        LangageTests.DeclareBases()
        m_FonctionsDivers.TextPRG = New ClasseLangage
        TextPRG.Compile("Tab Work.Villes ; Length NOM = 10 ; NOM = 'Lyon' ; POP = 513.3 ; Stock ; NOM = 'Brest' ; POP = 139 ; Stock ; FinTab ;")
    End Sub

    Private Shared Function Table(ByVal Nom As String) As MyTable
        Return New MyTable With {.Fichier = Fonctions.RenvoiFichier(Nom, ".selrazo", False)}
    End Function

    ''' <summary>The next Ajouter une variable dialog filled in (only the fields given), then Appliquer.</summary>
    Private Shared Sub Repondre(ByVal Champs As Dictionary(Of String, String))
        Dim Minuteur As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Minuteur.Tick, Sub()
                                      Dim F As Form = Application.OpenForms.OfType(Of AjouterVariable).FirstOrDefault(Function(A) A.Modal)
                                      If F Is Nothing Then Return
                                      Minuteur.Dispose()
                                      For Each C As KeyValuePair(Of String, String) In Champs
                                          F.Controls.Find(C.Key, True)(0).Text = C.Value
                                      Next
                                      CType(F.Controls.Find("Button1", True)(0), System.Windows.Forms.Button).PerformClick()
                                      ' Refused: closed, so that the job goes on.
                                      If F.DialogResult = DialogResult.None Then F.DialogResult = DialogResult.Cancel
                                  End Sub
        Minuteur.Start()
    End Sub

    ''' <summary>
    ''' The light data control (a chart's or a trace's table) > Ajouter une variable: a text variable given a label
    ''' and a formula is added to the table with the length given, its label and values.
    ''' </summary>
    <Fact>
    Public Sub LeControleLegerAjouteUneVariableQuiALabel()
        Using C As New DonneeControlLight
            AddHandler C.CompileSilent, Sub(Code, Silent) TextPRG.Compile(Code, Silent)
            AddHandler C.CopieFicSansDecomp, AddressOf m_FonctionsDivers.CopieFicSansDecomp
            C.OuvreDonnees(Table("Work.Villes").Fichier)
            Repondre(New Dictionary(Of String, String) From {{"Nom", "PAYS"}, {"VType", "C"}, {"L", "10"}, {"Label", "Pays"}, {"Synt", "'FR'"}})
            C.AjouteVar()
            C.Close()
        End Using
        Dim T As MyTable = Table("Work.Villes")
        Dim V As Selrazo.Parseur.MyVariables = T.VariablesAttributs()
        Assert.Equal(3, V.Count)
        Assert.Equal({"PAYS", "Pays", "10"}, {V(2).Nom, V(2).Label, V(2).Longueur.ToString})
        Assert.Equal({"FR", "FR"}, {T.RecupLigneTexte(1)(2).Trim, T.RecupLigneTexte(2)(2).Trim})
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' A map's data (the data control as its background, ID NOM) > Valeurs distinctes: a value with an apostrophe
    ''' selected, Rechercher finds its row.
    ''' </summary>
    <Fact>
    Public Sub UneValeurDistincteAvecApostropheSeRetrouve()
        TextPRG.Compile("Tab Work.Iles ; Length NOM = 10 ; NOM = 'Lyon' ; Stock ; NOM = 'L\'Isle' ; Stock ; FinTab ;")
        Dim Trouvees As Selrazo.Config.Index.MyRowIDArray = Nothing
        Using DC As New DonneeControl
            DC.OuvreDonnees(Table("Work.Iles").Fichier)
            DC.IsFond = True
            DC.SetID("NOM")
            AddHandler DC.ResultatRechercheMultiple, Sub(A) Trouvees = A
            Using F As New ValeursDistinctDC(DC, Table("Work.Iles").VariablesAttributs.Variable("NOM"), New ArrayList From {"Lyon", "L'Isle"})
                F.Show()
                CType(F.Controls.Find("Liste", True)(0), ListBox).SetSelected(1, True)
                CType(F.Controls.Find("Button1", True)(0), System.Windows.Forms.Button).PerformClick()
            End Using
        End Using
        Assert.Equal({1}, Trouvees.Cast(Of Integer).ToArray)
    End Sub

    ''' <summary>
    ''' The attribute wizard's added variables (AssistMMT2): a text variable whose default holds a quote, opened again
    ''' and applied as it is, keeps its type, and PROC ATTRIBUTS2 adds it with that default.
    ''' </summary>
    <Fact>
    Public Sub LAssistantGardeLeTypeEtLaValeurParDefautDUneVariableAjoutee()
        Using F As New Form, A As New MMTAjouter
            F.Controls.Add(A)
            F.Show()
            GetType(MMTAjouter).GetProperty("Variables", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(A, Table("Work.Villes").VariablesAttributs())
            Dim Ajout As System.Windows.Forms.Button = CType(A.Controls.Find("AddSuppr", True)(0), System.Windows.Forms.Button)
            Repondre(New Dictionary(Of String, String) From {{"Nom", "PAYS"}, {"VType", "C"}, {"L", "10"}, {"Defaut", "l'Ain"}})
            Ajout.PerformClick()
            CType(A.Controls.Find("LAdd", True)(0), Selrazo.Windows.Forms.ListView).Items(0).Selected = True
            Repondre(New Dictionary(Of String, String))
            Ajout.PerformClick()
            TextPRG.Compile("Proc ATTRIBUTS2 ; Table 'WORK.Villes' ; TabOut 'WORK.VILLES2' ;" & vbCrLf & A.SyntaxeATTRIBUTS & "Finproc ;")
        End Using
        Dim T As MyTable = Table("WORK.VILLES2")
        Assert.Equal(Selrazo.Parseur.MyVariable.TypeDeVariable.C, T.VariablesAttributs()(2).mType)
        Assert.Equal({"l'Ain", "l'Ain"}, {T.RecupLigneTexte(1)(2).Trim, T.RecupLigneTexte(2)(2).Trim})
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' The attribute wizard's lengths (AssistMMT): a length typed as a decimal number is left out of the code the
    ''' wizard writes, the whole-number one is kept.
    ''' </summary>
    <Fact>
    Public Sub UneLongueurDecimaleNArretePasLAssistant()
        TextPRG.Compile("Tab Work.Villes ; Ouvre Work.Villes ; Length PAYS = 2 ; PAYS = 'FR' ; FinTab ;")
        Using F As New Form, L As New Formes.MyVariablesLongCtrl
            F.Controls.Add(L)
            F.Show()
            GetType(Formes.MyVariablesLongCtrl).GetProperty("Variables", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(L, Table("Work.Villes").VariablesAttributs())
            Application.DoEvents()
            Dim Longueur = Function(Nom As String) L.Controls.Find("Panel1", True)(0).Controls.OfType(Of Formes.MyVariableLongCtrl).
                Single(Function(R) R.mVar.Nom = Nom).Controls.Find("VLabel", True)(0)
            Longueur("NOM").Text = "12,5"
            Longueur("PAYS").Text = "3"
            Assert.Equal("  Longueur Nom = 'PAYS' Longueur = 3 ;" & vbNewLine, L.Syntaxe2)
        End Using
    End Sub

    ''' <summary>
    ''' The line editor shown for a map's own data (no new line there), then for a data table: Ajouter une ligne is
    ''' offered again.
    ''' </summary>
    <Fact>
    Public Sub LEditeurDeLigneRendLAjoutApresLesDonneesDUneCarte()
        Using F As New Form, ED As New Formes.MyLigneEditeurCtrl, Fond As New DonneeControl, Donnees As New DonneeControl
            F.Controls.Add(ED)
            F.Show()
            Fond.OuvreDonnees(Table("Work.Villes").Fichier)
            Fond.IsFond = True
            Donnees.OuvreDonnees(Table("Work.Villes").Fichier)
            ED.Open(Fond)
            Assert.False(ED.Controls.Find("Button1", True)(0).Visible)
            ED.Open(Donnees)
            Assert.True(ED.Controls.Find("Button1", True)(0).Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Rows copied from a spreadsheet (a tab between fields, CR LF after each row) pasted into the data control: the
    ''' table made from them keeps every character of the last field.
    ''' </summary>
    <Fact>
    Public Sub UnCollerGardeLeDernierChampEntier()
        Using C As New DonneeControl
            AddHandler C.CompileSilent, Sub(Code, Silent) TextPRG.Compile(Code, Silent)
            Clipboard.SetDataObject("NOM" & vbTab & "POP" & vbCrLf & "Lyon" & vbTab & "513" & vbCrLf & "Brest" & vbTab & "139" & vbCrLf, True)
            C.CollerDuPressePapier()
        End Using
        Dim T As MyTable = Table("TEMP.ImportCopierColler")
        Assert.Equal({"Lyon|513", "Brest|139"}, {1, 2}.Select(Function(i) String.Join("|", T.RecupLigneTexte(i).Select(Function(V) V.Trim))).ToArray)
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' Structure de la table: a variable added, moved up with its arrow, then Appliquer: the table has it between NOM and
    ''' POP, and keeps its rows.
    ''' </summary>
    <Fact>
    Public Sub UneVariableAjouteeMonteDansLaStructure()
        Using S As New Formes.Variables.StructureTable(Table("Work.Villes"))
            Dim Ajouter As Control = S.Controls.Find("Button1", True)(0)
            Dim Lignes As Control = S.Controls.Find("Panel1", True)(0)
            S.Show()
            CType(Ajouter, System.Windows.Forms.Button).PerformClick()
            CType(Lignes.Controls(2).Controls.Find("Button3", True)(0), System.Windows.Forms.Button).PerformClick()
            CType(S.Controls.Find("Appliquer", True)(0), System.Windows.Forms.Button).PerformClick()
        End Using
        Dim T As MyTable = Table("Work.Villes")
        Dim V As Selrazo.Parseur.MyVariables = T.VariablesAttributs()
        Assert.Equal({"NOM", "VAR1", "POP"}, {V(0).Nom, V(1).Nom, V(2).Nom})
        Assert.Equal("Lyon||513,3", String.Join("|", T.RecupLigneTexte(1).Select(Function(x) x.Trim)))
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' Structure de la table opened without a table: Ajouter, with no structure loaded, adds no row and throws nothing.
    ''' </summary>
    <Fact>
    Public Sub SansTableAjouterNeFaitRien()
        Using S As New Formes.Variables.StructureTable(Nothing)
            S.Show()
            CType(S.Controls.Find("Button1", True)(0), System.Windows.Forms.Button).PerformClick()
            Assert.Empty(S.Controls.Find("Panel1", True)(0).Controls)
        End Using
    End Sub

    ''' <summary>
    ''' The variable chooser given a table's variables, POP picked for removal: the variables it gives back lack POP, and
    ''' its own still hold it, still picked.
    ''' </summary>
    <Fact>
    Public Sub LeChoixDeVariablesRendUneCopieSansCellesOtees()
        Using C As New MyChoixVariable
            C.Variables = Table("Work.Villes").VariablesAttributs()
            C.VariablesSelectionnees = New ArrayList From {"POP"}
            Assert.Equal(1, C.GetNewVariables(C.Variables).Count)
            Assert.Equal(2, C.Variables.Count)
            Assert.Equal({"POP"}, C.GetListeVSSelectionnees())
        End Using
    End Sub

    ''' <summary>
    ''' The attribute wizard's removals (AssistMMT2), POP picked: the variables it gives back lack POP, and the
    ''' background's or table's own list handed in still holds it.
    ''' </summary>
    <Fact>
    Public Sub LAssistantOteUneVariableDUneCopie()
        Using A As New MMTSupprime
            Dim Vars As Selrazo.Parseur.MyVariables = Table("Work.Villes").VariablesAttributs()
            GetType(MMTSupprime).GetField("mSuppr", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(A, New ArrayList From {"POP"})
            Assert.Equal(1, A.GetNewVariables(Vars).Count)
            Assert.Equal(2, Vars.Count)
        End Using
    End Sub
End Class
