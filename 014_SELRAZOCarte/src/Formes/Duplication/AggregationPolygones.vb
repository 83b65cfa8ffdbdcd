' Builds a polygon grouping program from a template embedded in the assembly. Placeholders are
' filled from the grouping variable, the output name, an optional filter, and the kept and
' aggregated variable lists. IsValide must pass before GetSyntaxe builds the text. Button3 passes
' that text to VisualiserPGM listeners, while Button1 saves the map to a temporary XML file,
' raises Compile, reloads that saved map and can add the output layer. The factory given to the
' constructor supplies the attribute variables for the list and both selectors.
Imports Selrazo.Carte.PGM
Imports Selrazo.Carte.Couches
Imports Selrazo.Utilities
Imports Selrazo.Config

Namespace Formes.Duplication
Public Class AggregationPolygones
    Inherits Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Raised only by Button1_Click, always with Silent and Forced both False.
    ''' </summary>
    Public Event Compile(ByVal Code As String, Silent As Boolean, Forced As Boolean)
    Public Event AffichePGM(ByVal Code As String)
    Public Event VisualiserPGM(ByVal Code As Object)
    ''' <summary>
    ''' Assigned only in the constructor, and the source of the attribute table, the map and its
    ''' control.
    ''' </summary>
    Private IA As MyCoucheFactory

    Sub New(ByVal IA As MyCoucheFactory)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        Me.IA = IA
        MyKeepVars.Variables = IA.TableSELRAZO.VariablesAttributs
        ' Only the aggregation selector is limited to numeric variables, while the keep selector
        ' offers every attribute variable.
        MyStatVars.IsNumericOnly = True
        MyStatVars.Variables = IA.TableSELRAZO.VariablesAttributs
    End Sub

    Private Sub MMTListeVariablesPolygones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' If there is no variable list, the grouping list is left as designed.
        If IA.TableSELRAZO IsNot Nothing AndAlso IA.TableSELRAZO.VariablesAttributs IsNot Nothing Then
            Liste.Items.Clear()

            For i As Integer = 0 To IA.TableSELRAZO.VariablesAttributs.Count - 1
                Liste.Items.Add(IA.TableSELRAZO.VariablesAttributs()(i).Nom)
            Next
        End If
    End Sub

    Protected Sub onVisualiserPGM(ByVal Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub

    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        ' The sentence builder works on the same attribute variables, and only an OK result
        ' replaces the filter text.
        Dim X As New Data.AssistPHRASE(IA.TableSELRAZO.VariablesAttributs)
        If X.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            Filtre.Text = X.GetSyntaxe
        End If
        X.Dispose()
    End Sub

    Private Function GetSyntaxe() As String
        Dim Res As String
        Dim _Courante As String

        Dim Ass As System.Reflection.Assembly
        Ass = System.Reflection.Assembly.GetExecutingAssembly()

        Dim Reader As IO.StreamReader

        Reader = New IO.StreamReader(Ass.GetManifestResourceStream("Selrazo.Carte.PGM.ProcRegroupe.mat"))
        ' The default source is the table file with its extension changed to msh.
        _Courante = IO.Path.ChangeExtension(IA.TableSELRAZO.Fichier, "msh")

        Res = Reader.ReadToEnd
        Reader.Close()

        ' With no filter, the flag is 0 and the background, filter and temporary placeholders
        ' become empty.
        If Filtre.Text = "" Then
            Res = Res.Replace("##ISFILTRE##", "0")
            Res = Res.Replace("##IAFOND##", "")
            Res = Res.Replace("##FILTRE##", "")
            Res = Res.Replace("##IATEMP##", "")
        Else
            Res = Res.Replace("##ISFILTRE##", "1")
            ' The unfiltered msh goes into IAFOND. _Courante is then switched to a new temporary
            ' Regroupe msh, so ##SOURCE## below names the filtered temporary file instead of the
            ' original one.
            Res = Res.Replace("##IAFOND##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(_Courante))
            _Courante = Fonctions.GetFreeFile("TEMP", "Regroupe", ".msh")
            Res = Res.Replace("##IATEMP##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(_Courante))
            ' The filter text is escaped before it is inserted into the program text.
            Res = Res.Replace("##FILTRE##", MyCodeFonctions.SetEchappement(Filtre.Text))
        End If

        Dim Keep As List(Of String)
        Dim Stat As List(Of String)
        Keep = MyKeepVars.GetListeVSSelectionnees
        Stat = MyStatVars.GetListeVSSelectionnees

        Res = Res.Replace("##SOURCE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(_Courante))
        Res = Res.Replace("##GROUPBY##", Liste.Text)
        Res = Res.Replace("##SORTIE##", FDest.Text)

        If Keep.Count > 0 Then
            ' Selected names are joined with spaces, so variables A and B give Keep = 'A B'.
            Dim ListeVar As String = "Keep = '" & String.Join(" ", Keep.ToArray) & "'"
            Res = Res.Replace("##KEEP##", ListeVar)
        Else
            Res = Res.Replace("##KEEP##", "")
        End If

        If Stat.Count > 0 Then
            Dim ListeVar As String = "VarAggregees = '" & String.Join(" ", Stat.ToArray) & "'"
            Res = Res.Replace("##AGGREGE##", ListeVar)
        Else
            Res = Res.Replace("##AGGREGE##", "")
        End If

        ' The sort key is always the grouping variable, matching ##GROUPBY##.
        Res = Res.Replace("##SORT##", "SortBy = '" & Liste.Text & "'")
        Return Res
    End Function

    ''' <summary>
    ''' Checks run in order, output first and then the grouping variable. The first missing value
    ''' shows a message and returns False.
    ''' </summary>
    Private Function IsValide() As Boolean
        If FDest.Text = "" Then
            MsgBox("Vous devez choisir un fichier de sortie", MsgBoxStyle.Information, "Regroupement")
            Return False
        End If

        If Liste.Text = "" Then
            MsgBox("Vous devez choisir une variable de regroupement", MsgBoxStyle.Information, "Regroupement")
            Return False
        End If

        Return True
    End Function
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            Dim _Code As String = GetSyntaxe()
            onVisualiserPGM(_Code)
        End If
    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        If IsValide() = False Then Exit Sub

        Dim _Carte As CartesControl = IA.CarteControl

        Dim FICH As String = Fonctions.GetFreeFile("TEMP", "Regroupement", "mic")
        ' The map is saved before compiling and reloaded from this file afterwards, so it returns
        ' to its state before the run.
        IA.Carte.SaveXML(FICH)

        Dim Code As String = GetSyntaxe()

        If IsGenere.Checked Then
            RaiseEvent AffichePGM(Code)
        End If

        RaiseEvent Compile(Code, False, False)
        _Carte.mCarte.SetOpenXML(FICH, False)

        If IsResultat.Checked Then
            ' The output is stored as a library-dot-name, which is resolved here to a full msh
            ' path before the layer is added.
            _Carte.AjouteMSH(Config.CONFIG.GENERAL.mLibs.GetFullPath(FDest.Text, "msh"), "", True)
        End If

        _Carte.P.Invalidate()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK

    End Sub

    Private Sub Fermer_Click(sender As System.Object, e As System.EventArgs) Handles Fermer.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        Dim X As New Windows.Forms.Librairies.SaveFile

        X.Filter = Config.LANGMESSAGES.GetStringByNumber("Filtre.2")
        X.IsValideNameCouche = True
        If X.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Only names that pass the MSH or SELRAZO path check are kept, as a library-dot-name.
            ' Otherwise a warning is shown and FDest keeps its previous value.
            If Base.MyFichier.IsValidePathMSHorSELRAZO(X.FileName) Then
                FDest.Text = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(X.FileName)
            Else
                Config.LANGMESSAGES.GetAvertissement("Carte.57")
            End If
        End If
    End Sub

End Class
End Namespace
