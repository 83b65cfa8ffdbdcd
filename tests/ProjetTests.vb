Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports SELRAZO.Config
Imports SELRAZO.Config.Configuration
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Projet
Imports SELRAZO.Projet.Formes.Controls
Imports SELRAZO.Projet.Interfaces
Imports SELRAZO.Projet.Outils
Imports Xunit

''' <summary>
''' The project flowchart as its window runs it: tools added to the canvas, linked by a right drag
''' from one to the other, set up through their own dialogs (answered by a timer, as a user would),
''' in a new data folder read in fr-FR with the language ready (TEMP, PROC templates, functions,
''' databases, as the start loads them). Config keeps its state in a shared module.
''' </summary>
<Collection("Config")>
Public Class ProjetTests
    Private ReadOnly D As String
    Private ReadOnly Fenetre As New Form
    Private ReadOnly Canevas As MyOrganControl

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        D = Path.Combine(Path.GetTempPath(), "SelrazoProjet_" & Guid.NewGuid().ToString("N"))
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
        SELRAZO.Data.Declarations.DataBases = New SELRAZO.Data.Database.MyDatabases
        Dim Fin As Date = Now.AddSeconds(20)
        While SELRAZO.Data.Declarations.DataBases.IsLoad And Now < Fin
            Thread.Sleep(50)
        End While
        Canevas = New MyOrganControl(Fenetre)
        Fenetre.Controls.Add(Canevas)
    End Sub

    ''' <summary>
    ''' WORK.VILLES, a table of three towns and their population.
    ''' </summary>
    Private Function Villes() As MyTable
        Dim T As New MyTable
        T.NouveauFichier = Fonctions.RenvoiFichier("VILLES", ".selrazo", False)
        Dim V As New MyVariables
        V.Add("NOM", "C", "", "Nom", 10)
        V.Add("POP", "N", "", "Population")
        T.InitTab(V)
        For Each L As String() In {New String() {"Lyon", "513"}, New String() {"Brest", "139"}, New String() {"Paris", "2133"}}
            V.SetValues(L)
            T.RempliTab(V, False)
        Next
        T.RempliFin()
        T.CloseTable()
        Return T
    End Function

    ''' <summary>
    ''' A tool of the palette put on the canvas at (x, y), then a click on empty space.
    ''' </summary>
    Private Function Ajoute(ByVal T As TypeOutil, ByVal x As Integer, ByVal y As Integer) As IOutil
        Canevas.AddOutil(T)
        Dim O As IOutil = Canevas.mSelOutil
        O.Position = New PointF(x, y)
        Using B As New Bitmap(600, 400), g As Graphics = Graphics.FromImage(B)
            Canevas.mOutils.Draw(g)
        End Using
        Souris("OnMouseDown", MouseButtons.Left, 5, 390)
        Souris("OnMouseUp", MouseButtons.Left, 5, 390)
        Return O
    End Function

    ''' <summary>
    ''' A right drag from the tool A to the tool B.
    ''' </summary>
    Private Sub Lie(ByVal A As IOutil, ByVal B As IOutil)
        Souris("OnMouseDown", MouseButtons.Right, CInt(A.Position.X), CInt(A.Position.Y))
        Souris("OnMouseUp", MouseButtons.Right, CInt(B.Position.X), CInt(B.Position.Y))
    End Sub

    Private Sub Souris(ByVal Evenement As String, ByVal Bouton As MouseButtons, ByVal x As Integer, ByVal y As Integer)
        GetType(Control).GetMethod(Evenement, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Canevas, {New MouseEventArgs(Bouton, 1, x, y, 0)})
    End Sub

    ''' <summary>
    ''' Answers the next window of type T that opens: Reponse fills it, then it closes with OK.
    ''' </summary>
    Private Shared Sub Repondre(Of T As Form)(ByVal Reponse As Action(Of T))
        Dim Minuterie As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Minuterie.Tick,
            Sub()
                Dim F As T = Application.OpenForms.OfType(Of T).FirstOrDefault
                If F Is Nothing Then Return
                Minuterie.Stop()
                Reponse(F)
                F.DialogResult = DialogResult.OK
            End Sub
        Minuterie.Start()
    End Sub

    Private Shared Function Controle(Of T As Control)(ByVal F As Control, ByVal Nom As String) As T
        Return CType(F.Controls.Find(Nom, True).First, T)
    End Function

    ''' <summary>
    ''' Data, filter and statistics tools linked in a chain give the filter's Tab step, then the
    ''' PROC STAT on its output, which the language runs (as the project window hands it on); the
    ''' .mip saved and opened again gives the same project and script.
    ''' </summary>
    <Fact>
    Public Sub DonneesFiltreStatistiquesSyntaxeEtFichierMip()
        Dim Table As MyTable = Villes()
        Dim Don As IOutil = Ajoute(TypeOutil.FichierDonnees, 60, 60)
        Dim Filtre As IOutil = Ajoute(TypeOutil.Filtre, 220, 60)
        Dim Stat As IOutil = Ajoute(TypeOutil.Aggregation, 380, 60)
        CType(Don, IJointurable).FichierSELRAZO = Table.Fichier
        CType(Don, IJointurable).Variables = Table.VariablesAttributs
        Lie(Don, Filtre)
        Lie(Filtre, Stat)
        Assert.Equal(2, Canevas.mOutils.mLiens.Count)

        Repondre(Of Formes.Filtre)(Sub(F)
                                       F.Syntaxe.Text = "POP > 200"
                                       F.TOut.Nom.Text = "WORK.GRANDES"
                                   End Sub)
        Filtre.SetProprietes()
        Repondre(Of Formes.Stats.Descriptives)(Sub(F)
                                                   Controle(Of SELRAZO.Windows.Forms.ListView)(F, "LVar").Items.Add("POP")
                                                   Controle(Of RadioButton)(F, "SUM").Checked = True
                                                   Controle(Of SELRAZO.Data.EXCELTableMMT)(F, "TOut").Nom.Text = "STATS"
                                               End Sub)
        Stat.SetProprietes()

        Assert.True(Canevas.HasSyntaxe)
        Dim W As String = Déclarations.CONFIG.GENERAL.mLibs.Nom(Path.GetDirectoryName(Table.Fichier))
        Dim Attendu As String =
            "Tab " & W & ".GRANDES.selrazo ;" & vbCrLf &
            "  Ouvre " & W & ".VILLES.selrazo ;" & vbCrLf &
            "  Where POP > 200 ;" & vbCrLf &
            "Fintab ;" & vbCrLf & vbCrLf &
            "Proc STAT ;" & vbCrLf &
            "  Table " & W & ".GRANDES.selrazo ;" & vbCrLf &
            "  Var POP ;" & vbCrLf &
            "  Fonctions SUM ;" & vbCrLf &
            "  TabOut WORK.STATS;" & vbCrLf &
            "FinProc ;" & vbCrLf
        Assert.Equal(Attendu, Canevas.GetSyntaxe)
        Selrazo.Langage.TextPRG.Compile(Canevas.GetSyntaxe, False)
        Dim Stats As New MyTable
        Stats.Fichier = Fonctions.RenvoiFichier("WORK.STATS", ".selrazo", False)
        Assert.Equal(1, Stats.N)
        Assert.Equal(2646, CDbl(Stats.CellCol("POP", 1)))
        Stats.CloseTable()

        Dim Mip As String = Path.Combine(D, "Projet.mip")
        Canevas.EnregistrerSous(Mip)
        Dim Rouvert As New MyOrganControl(Fenetre)
        Fenetre.Controls.Add(Rouvert)
        Rouvert.Ouvrir(Mip)
        Assert.Equal(3, Rouvert.mOutils.Count)
        Assert.Equal(2, Rouvert.mOutils.mLiens.Count)
        Assert.Equal("WORK.GRANDES" & vbCrLf & "POP > 200", Rouvert.mOutils(Filtre.Cle).Label)
        Assert.Equal(Attendu, Rouvert.GetSyntaxe)
    End Sub

    ''' <summary>
    ''' A filter whose output lies in a folder that is no library declares that folder as _TEMP2
    ''' for its Tab step and drops it after.
    ''' </summary>
    <Fact>
    Public Sub FiltreVersUnDossierHorsLibrairie()
        Dim Table As MyTable = Villes()
        Dim Don As IOutil = Ajoute(TypeOutil.FichierDonnees, 60, 60)
        Dim Filtre As IOutil = Ajoute(TypeOutil.Filtre, 220, 60)
        CType(Don, IJointurable).FichierSELRAZO = Table.Fichier
        CType(Don, IJointurable).Variables = Table.VariablesAttributs
        Lie(Don, Filtre)
        Dim Sortie As String = Path.Combine(D, "Sortie")
        Directory.CreateDirectory(Sortie)
        Repondre(Of Formes.Filtre)(Sub(F)
                                       F.Syntaxe.Text = "POP > 200"
                                       F.TOut.Nom.Text = Path.Combine(Sortie, "GRANDES")
                                   End Sub)
        Filtre.SetProprietes()

        Selrazo.Langage.TextPRG.Compile(Canevas.GetSyntaxe, False)
        Dim Grandes As New MyTable
        Grandes.Fichier = Path.Combine(Sortie, "GRANDES.selrazo")
        Assert.Equal(2, Grandes.N)
        Grandes.CloseTable()
        Assert.False(Déclarations.CONFIG.GENERAL.mLibs.NomExist("_TEMP2"))
    End Sub

    ''' <summary>
    ''' A statistics tool with no data source is refused by the validation with the reason; a
    ''' second data source refused by the filter leaves no link.
    ''' </summary>
    <Fact>
    Public Sub ValidationRefuseUnOutilNonRelie()
        Dim Stat As IOutil = Ajoute(TypeOutil.Aggregation, 60, 60)
        Assert.False(Canevas.HasSyntaxe)
        Assert.Equal("Aucune source de données n'est relié à l'objet.", Canevas.GetMessage)
        Assert.Same(Stat, Canevas.mSelErreur)

        Dim Filtre As IOutil = Ajoute(TypeOutil.Filtre, 220, 60)
        Dim Don1 As IOutil = Ajoute(TypeOutil.FichierDonnees, 60, 200)
        Dim Don2 As IOutil = Ajoute(TypeOutil.FichierDonnees, 220, 200)
        Lie(Don1, Filtre)
        Lie(Don2, Filtre)
        Assert.Equal(1, Canevas.mOutils.mLiens.Count)
        Assert.Empty(Don2.Fils)
    End Sub

    ''' <summary>
    ''' A statistics tool whose output table name is cleared writes TEMP._STATRES, and gives later
    ''' steps the file that the run wrote.
    ''' </summary>
    <Fact>
    Public Sub StatistiquesSansNomDeTableDonnentLeFichierEcrit()
        Dim Table As MyTable = Villes()
        Dim Don As IOutil = Ajoute(TypeOutil.FichierDonnees, 60, 60)
        Dim Stat As IOutil = Ajoute(TypeOutil.Aggregation, 220, 60)
        CType(Don, IJointurable).FichierSELRAZO = Table.Fichier
        CType(Don, IJointurable).Variables = Table.VariablesAttributs
        Lie(Don, Stat)
        Repondre(Of Formes.Stats.Descriptives)(Sub(F)
                                                   Controle(Of SELRAZO.Windows.Forms.ListView)(F, "LVar").Items.Add("POP")
                                                   Controle(Of RadioButton)(F, "SUM").Checked = True
                                                   Controle(Of SELRAZO.Data.EXCELTableMMT)(F, "TOut").Nom.Text = ""
                                               End Sub)
        Stat.SetProprietes()
        Selrazo.Langage.TextPRG.Compile(Canevas.GetSyntaxe, False)
        Dim Stats As New MyTable
        Stats.Fichier = CType(Stat, IJointurable).FichierSELRAZO
        Assert.Equal(2785, CDbl(Stats.CellCol("POP", 1)))
        Stats.CloseTable()
    End Sub

    ''' <summary>
    ''' In a new install the project module is restricted: the fifth tool brings the licence
    ''' message, and the script of a project of five tools is withheld.
    ''' </summary>
    <Fact>
    Public Sub LicenceLimiteQuatreOutils()
        Assert.Equal(TypeAcces.Restreint, Déclarations.AccesModuleOrganigramme)
        Dim Messages As New List(Of String)
        Dim Minuterie As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Minuterie.Tick,
            Sub()
                For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Text = "Licence du module PROJET").ToList
                    Messages.Add(F.Text)
                    F.Close()
                Next
            End Sub
        Minuterie.Start()
        For i As Integer = 1 To 4
            Ajoute(TypeOutil.FichierDonnees, 60 * i, 60)
        Next
        Assert.Empty(Messages)
        Ajoute(TypeOutil.FichierDonnees, 300, 60)
        Assert.Single(Messages)
        Assert.Equal("", Canevas.GetSyntaxe)
        Minuterie.Stop()
        Assert.Equal(2, Messages.Count)
    End Sub

    ''' <summary>
    ''' Fichier > Imprimer on a project of one tool: the print dialog opens on the project's document, letters typed in a
    ''' margin, the pointer over the preview, then Annuler (its load read the bounds of a map it has none of: "Object
    ''' reference not set"; the pointer measured the handles on the letters: "Conversion from string"; and the program
    ''' closed).
    ''' </summary>
    <Fact>
    Public Sub ImprimerOuvreLeDialogueDImpression()
        Ajoute(TypeOutil.FichierDonnees, 60, 60)
        Dim Ouvert As Boolean = False
        Dim Minuterie As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Minuterie.Tick,
            Sub()
                Dim F = Application.OpenForms.OfType(Of SELRAZO.Carte.Formes.Divers.NbPrint).FirstOrDefault
                If F Is Nothing Then Return
                Minuterie.Stop()
                Controle(Of Control)(F, "XC").Text = "abc"
                CarteGeorefTests.Souris(Controle(Of Control)(F, "P"), "OnMouseMove", 60, 40, MouseButtons.None)
                Ouvert = True
                F.DialogResult = DialogResult.Cancel
            End Sub
        Minuterie.Start()
        Canevas.ImprimerPORJET()
        Minuterie.Stop()
        Assert.True(Ouvert)
    End Sub

    ''' <summary>
    ''' The page layout preview at 4 frame pixels a preview pixel: the map's bottom-right handle
    ''' dragged 40 px right and 20 px down stays under the pointer.
    ''' </summary>
    <Fact>
    Public Sub MiseEnPageLeCoinDeLaCarteSuitLePointeur()
        Using F As New Formes.MiseEnPage
            Dim P As Control = Controle(Of PictureBox)(F, "P")
            P.Size = New Size(420, 320)
            For Each V As String() In {New String() {"X", "1600"}, New String() {"Y", "1200"}, New String() {"XC", "200"}, New String() {"YC", "200"}, New String() {"WC", "400"}, New String() {"HC", "200"}}
                Controle(Of Control)(F, V(0)).Text = V(1)
            Next
            Using B As New Bitmap(420, 320), g As Graphics = Graphics.FromImage(B)
                GetType(Control).GetMethod("OnPaint", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(P, {New PaintEventArgs(g, New Rectangle(0, 0, 420, 320))})
            End Using
            CarteGeorefTests.Souris(P, "OnMouseDown", 160, 110, MouseButtons.Left)
            CarteGeorefTests.Souris(P, "OnMouseMove", 200, 130, MouseButtons.Left)
            Assert.Equal("560", Controle(Of Control)(F, "WC").Text)
            Assert.Equal("280", Controle(Of Control)(F, "HC").Text)
        End Using
    End Sub

    ''' <summary>
    ''' The menu of a link, right-clicked while the link is selected, does nothing once a click
    ''' elsewhere has dropped the link.
    ''' </summary>
    <Fact>
    Public Sub MenuDuLienApresDeselectionNeFaitRien()
        Dim Don As IOutil = Ajoute(TypeOutil.FichierDonnees, 60, 60)
        Dim Filtre As IOutil = Ajoute(TypeOutil.Filtre, 380, 60)
        Lie(Don, Filtre)
        For Each Bouton As MouseButtons In {MouseButtons.Left, MouseButtons.Right}
            Souris("OnMouseDown", Bouton, 220, 60)
            Souris("OnMouseUp", Bouton, 220, 60)
        Next
        Dim Menu As ContextMenuStrip = Canevas.ContextMenuStrip
        Souris("OnMouseDown", MouseButtons.Left, 220, 300)
        Souris("OnMouseUp", MouseButtons.Left, 220, 300)
        Menu.Show(0, 0)
        Menu.Items(0).PerformClick()
        Menu.Close()
        Assert.Null(Canevas.mSelLien)
    End Sub

    ''' <summary>
    ''' The Propriétés item of a selected link opens its dialog, whose label comes back to the link.
    ''' </summary>
    <Fact>
    Public Sub ProprietesDuLienSelectionneRenommentLeLien()
        Lie(Ajoute(TypeOutil.FichierDonnees, 60, 60), Ajoute(TypeOutil.Filtre, 380, 60))
        For Each Bouton As MouseButtons In {MouseButtons.Left, MouseButtons.Right}
            Souris("OnMouseDown", Bouton, 220, 60)
            Souris("OnMouseUp", Bouton, 220, 60)
        Next
        Dim Lien As MyLien = Canevas.mSelLien
        Repondre(Of Formes.Proprietes.Lien)(
            Sub(F)
                F.TLibelle.Text = "Vers le filtre"
                CType(Controle(Of Control)(F, "Button1"), IButtonControl).PerformClick()
            End Sub)
        Dim Menu As ContextMenuStrip = Canevas.ContextMenuStrip
        Menu.Show(0, 0)
        Menu.Items(0).PerformClick()
        Menu.Close()
        Assert.Equal("Vers le filtre", Lien.Texte)
    End Sub

    ''' <summary>
    ''' A join of a background and a data source gives later steps the variables of both, and
    ''' leaves the background's own list as it was.
    ''' </summary>
    <Fact>
    Public Sub JointureDonneSesVariablesSansChangerLeFond()
        Dim Fond As IOutil = Ajoute(TypeOutil.FondDeCarte, 60, 60)
        Dim Don As IOutil = Ajoute(TypeOutil.FichierDonnees, 60, 250)
        Dim Jointure As IOutil = Ajoute(TypeOutil.Jointure, 300, 150)
        Dim VarsFond As New MyVariables
        VarsFond.Add("CODE", "C", "", "Code", 4)
        CType(Fond, IDiscretisable).Variables = VarsFond
        CType(Don, IJointurable).Variables = Villes.VariablesAttributs
        Lie(Fond, Jointure)
        Lie(Don, Jointure)
        Assert.Equal(3, CType(Jointure, IDiscretisable).Variables.Count)
        Assert.Equal(1, VarsFond.Count)
    End Sub

    ''' <summary>
    ''' The colours of a copied fill-colour tool, changed through its dialog, leave the original's
    ''' script as it was.
    ''' </summary>
    <Fact>
    Public Sub CopieDesCouleursSeRegleSeule()
        Dim Fond As IOutil = Ajoute(TypeOutil.FondDeCarte, 60, 60)
        Dim Couleurs As IOutil = Ajoute(TypeOutil.RemplissageCouleurs, 300, 60)
        CType(Fond, IDiscretisable).Variables = New MyVariables
        Lie(Fond, Couleurs)
        Dim Copie As IOutil = CType(Couleurs.Clone, IOutil)
        Repondre(Of SELRAZO.Utilities.Formes.Proprietes.BackZonesSimple)(Sub(F)
                                                                            F.mBack.Interieur.IsBack = True
                                                                            F.mBack.Interieur.Col1 = Color.Red
                                                                        End Sub)
        Copie.SetProprietes()
        Assert.Contains("COLOR1 = Red", CType(Copie, ISelectionnable).GenereSyntaxe)
        Assert.DoesNotContain("COLOR1 = Red", CType(Couleurs, ISelectionnable).GenereSyntaxe)
    End Sub

End Class
