Imports System.IO
Imports System.Reflection
Imports Selrazo.Config
Imports Selrazo.Utilities.Formes.Proprietes
Imports Selrazo.Utilities.Formes.Tableaux
Imports Selrazo.Utilities.Tableaux
Imports Xunit

''' <summary>
''' The style, table and statistics dialogs of the utilities driven as a user drives them: their
''' fields set, their handlers raised.
''' </summary>
<Collection("Config")>
Public Class UtilitiesDialoguesTests

    Private Shared Function DossierVide() As String
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoUtilitiesM3_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Return D
    End Function

    Private Shared Function Membre(F As Object, Nom As String) As Object
        Dim T As Type = F.GetType()
        Dim Flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim P As PropertyInfo = T.GetProperty(Nom, Flags)
        If P IsNot Nothing Then Return P.GetValue(F, Nothing)
        Return T.GetField(Nom, Flags).GetValue(F)
    End Function

    Private Shared Sub Appel(F As Object, Nom As String, ParamArray Args() As Object)
        F.GetType().GetMethod(Nom, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(F, Args)
    End Sub

    ''' <summary>
    ''' A table whose columns were all deleted: raising its row spinner gives it a column again.
    ''' </summary>
    <Fact>
    Public Sub TableauSansColonneAugmenteSesLignes()
        DossierVide()
        Dim T As New MyTableau
        Using F As New DessinTableaux(Nothing, New MyTableaux)
            F.GetType().GetField("mTableau", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(F, T)
            Dim Lignes As NumericUpDown = CType(Membre(F, "Lignes"), NumericUpDown)
            Lignes.Value = 2
            Assert.Equal(1, T.Count)
        End Using
    End Sub

    ''' <summary>
    ''' Statistics by group with a prefix of spaces only: the script keeps the computed columns
    ''' under their own names, and the table dialog is handed those names.
    ''' </summary>
    <Fact>
    Public Sub StatistiquesAvecUnPrefixeDEspacesGardentLeursColonnes()
        Dim D As String = DossierVide()
        Dim Vars As New Selrazo.Parseur.MyVariables
        Vars.Add("ZONE", Selrazo.Parseur.MyVariable.TypeDeVariable.C, "", "", 4)
        Vars.Add("POP", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Using F As New ValeursFonction(Path.Combine(D, "communes.selrazo"))
            Dim S As MyStatDesc = F.MyStatDesc1
            S.GetType().GetProperty("Variables", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(S, Vars, Nothing)
            Appel(S, "SetIndexID", 0)
            Appel(S, "SetIndexValeur", 0)
            CType(Membre(S, "Prefix"), Control).Text = "  "
            Dim Script As String = F.Syntaxe
            Assert.Contains("Drop _FONCTION_ ;", Script)
            Assert.DoesNotContain("POP = POP", Script)
            Assert.Equal("POP", F.VarValeur(0).Nom)
        End Using
    End Sub

    ''' <summary>
    ''' Two variables selected in the list, one click on the add button: both are computed.
    ''' </summary>
    <Fact>
    Public Sub StatistiquesAjoutentToutesLesVariablesSelectionnees()
        DossierVide()
        Dim Vars As New Selrazo.Parseur.MyVariables
        Vars.Add("POP", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Vars.Add("SURF", Selrazo.Parseur.MyVariable.TypeDeVariable.Double, "", "")
        Using S As New MyStatDesc
            S.GetType().GetProperty("Variables", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(S, Vars, Nothing)
            Dim Liste As Selrazo.Windows.Forms.ListView = CType(Membre(S, "ListVar"), Selrazo.Windows.Forms.ListView)
            Liste.Items(0).Selected = True
            Liste.Items(1).Selected = True
            Appel(S, "AddValeur_Click", S, EventArgs.Empty)
            Dim Ajoutees As Selrazo.Parseur.MyVariables = CType(Membre(S, "VariablesValeur"), Selrazo.Parseur.MyVariables)
            Assert.Equal(2, Ajoutees.Count)
        End Using
    End Sub

    ''' <summary>
    ''' A colour code typed in lower case in the scheme dialog colours its swatch.
    ''' </summary>
    <Fact>
    Public Sub CodeCouleurEnMinusculesColoreLaPastille()
        DossierVide()
        Using F As New SchemaCouleurs
            Dim Code As Control = CType(Membre(F, "DV1"), Control)
            Code.Text = "#ff8000"
            Dim Pastille As PictureBox = CType(Membre(F, "DC1"), PictureBox)
            Assert.Equal(Color.FromArgb(255, 128, 0).ToArgb, Pastille.BackColor.ToArgb)
        End Using
    End Sub

    ''' <summary>
    ''' The transparent colour picked on the image of a symbol, then cancelled: the colour stays.
    ''' </summary>
    <Fact>
    Public Sub CouleurTransparenteAnnuleeNeChangePas()
        Dim D As String = DossierVide()
        Dim Fichier As String = Path.Combine(D, "image.bmp")
        Using B As New Bitmap(8, 8)
            B.Save(Fichier, Imaging.ImageFormat.Bmp)
        End Using
        Dim Im As New Selrazo.Utilities.Symboles.MySymboleItemImage With {.FullPath = Fichier}
        Using F As New SymboleImageProprietes(Im)
            CType(Membre(F, "IsTransparent"), CheckBox).Checked = True
            Dim Trans As PictureBox = CType(Membre(F, "PTrans"), PictureBox)
            Trans.BackColor = Color.White
            Dim T As New System.Windows.Forms.Timer With {.Interval = 50}
            AddHandler T.Tick, Sub()
                                   For Each Fo As Form In Application.OpenForms
                                       Dim C = TryCast(Fo, ChoixCouleurTransparent)
                                       If C IsNot Nothing Then
                                           C.P.BackColor = Color.Red
                                           C.DialogResult = DialogResult.Cancel
                                           Exit For
                                       End If
                                   Next
                               End Sub
            T.Start()
            Appel(F, "TransIcone_Click", F, EventArgs.Empty)
            T.Stop()
            Assert.Equal(Color.White.ToArgb, Trans.BackColor.ToArgb)
        End Using
    End Sub

    ''' <summary>
    ''' The border dialogs opened with no border: they show a new default border to edit.
    ''' </summary>
    <Fact>
    Public Sub BordureSansBordSOuvre()
        DossierVide()
        For Each F As Form In New Form() {New BordReseauSimple(Nothing), New BordReseau(Nothing)}
            Using F
                F.Show()
                Assert.NotNull(Membre(F, "mBord"))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' The title dialog opened with no title: it shows a new title to edit.
    ''' </summary>
    <Fact>
    Public Sub TitreSansTitreSOuvre()
        DossierVide()
        Using F As New DessinTitreProprietes(Nothing)
            F.Show()
            Assert.Equal("Center", CType(Membre(F, "Alignement"), Control).Text)
        End Using
    End Sub

End Class
