' A two-step wizard dialog for exporting a SELRAZO data file. Step one chooses the source file in
' MMTOuvre1, and step two chooses the target name, library, extension and header option in
' EXCELSauve1, while ExcelBoutons1 provides the navigation and finish buttons. Etape holds the
' current step, and every navigation handler changes it before calling SetState to redraw the
' form. On finish, GetSyntaxe fills an embedded program template with the chosen values and the
' form raises Compile. Callers handle the Compile, AffichePGM and VisualiserPGM events to run,
' show or preview the generated code.
Imports Selrazo.Config
Public Class AssistEXPORTER
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Public Event Compile(Code As String, Silent As Boolean, Forced As Boolean)
    Public Event AffichePGM(Code As String)
    Public Event VisualiserPGM(Code As Object)

    Private Enum EtapeEnum
        OuvreMMT
        SauveEXCEL
    End Enum

    ''' <summary>
    ''' Starts at OuvreMMT, whose enum value is 0, so the title reads "étape 1 / 2".
    ''' </summary>
    Dim Etape As EtapeEnum = EtapeEnum.OuvreMMT

    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

    End Sub

    Public Sub New(Path As String)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ' Preselects the source file, so the SetState call in Load can enable Suivant straight
        ' away if IsFichierSELRAZO is true.
        MMTOuvre1.Fichier = Path
    End Sub

    Private Sub AssistEXPORTER_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetState()
    End Sub

    Private Sub SetState()
        ' The enum value is shifted by one for display, so SauveEXCEL (value 1) gives "étape 2 /
        ' 2".
        Me.Text = "Assistant d'exportation de données : étape " & (Etape + 1).ToString & " / 2"
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ' Suivant starts enabled only when the chosen file is recognised as a SELRAZO
                ' file; the handlers below update it as MMTOuvre1 reports changes.
                If MMTOuvre1.IsFichierSELRAZO Then
                    ExcelBoutons1.State = Selrazo.Data.EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    ExcelBoutons1.State = Selrazo.Data.EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                MMTOuvre1.Visible = True
                EXCELSauve1.Visible = False
            Case EtapeEnum.SauveEXCEL
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinOK
                EXCELSauve1.Visible = True
                MMTOuvre1.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' This is raised only by MMTOuvre1, but it still branches on Etape so the right button set is
    ''' used on either step.
    ''' </summary>
    Private Sub NotOKForSuivant() Handles MMTOuvre1.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ExcelBoutons1.State = Selrazo.Data.EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.SauveEXCEL
                ExcelBoutons1.State = Selrazo.Data.EXCELBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub

    Private Sub OKForSuivant() Handles MMTOuvre1.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ExcelBoutons1.State = Selrazo.Data.EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
            Case EtapeEnum.SauveEXCEL
                ExcelBoutons1.State = Selrazo.Data.EXCELBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub

    Private Sub ExcelBoutons1_OKFermer() Handles ExcelBoutons1.OKFermer
        ' Setting DialogResult on a modal form closes it and returns Cancel to the caller.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ExcelBoutons1_OKFin() Handles ExcelBoutons1.OKFin
        Dim Syntaxe As String = GetSyntaxe()
        ' In VB, comparing a string with Nothing also matches an empty string, so this test
        ' behaves like the one in ViewSyntaxe.
        If Syntaxe = Nothing Then Exit Sub
        RaiseEvent Compile(Syntaxe, False, False)
        ' Event handlers run synchronously, so any Compile handler has already finished when this
        ' existence check runs.
        If IO.File.Exists(Config.Fonctions.RenvoiFichier(EXCELSauve1.Fichier, ".selrazo", False)) Then
            LANGMESSAGES.GetAvertissement("Le fichier " & EXCELSauve1.Fichier & " a été créé avec succès")
        Else
            LANGMESSAGES.GetAvertissement("Echec lors de la création du fichier " & EXCELSauve1.Fichier & ". Consultez le journal d'exécution.")
        End If
        ' The generated program is shown only when the Genere box is ticked, and only after
        ' compilation.
        If ExcelBoutons1.Genere.Checked Then
            RaiseEvent AffichePGM(Syntaxe)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub ExcelBoutons1_ViewSyntaxe() Handles ExcelBoutons1.ViewSyntaxe
        Dim Syntaxe As String = GetSyntaxe()
        If Syntaxe = "" Then Exit Sub
        onVisualiserPGM(Syntaxe)
    End Sub

    Protected Sub onVisualiserPGM(Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub

    Private Function GetSyntaxe() As String
        Dim Output As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Output &= vbCrLf
        Dim m As System.Reflection.Assembly
        m = System.Reflection.Assembly.GetExecutingAssembly()
        ' The template text contains ##NAME## style placeholders, which are replaced below.
        Dim stream As System.IO.Stream = m.GetManifestResourceStream("Selrazo.Data.PGM.ExportTable.mat")
        Dim sr As New System.IO.StreamReader(stream)
        Output &= sr.ReadToEnd
        sr.Close()

        Output = Output.Replace("##NOM##", EXCELSauve1.Nom)
        Output = Output.Replace("##LIBRAIRIE##", EXCELSauve1.Librairie)
        Output = Output.Replace("##TABLE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Config.Fonctions.RenvoiFichier(MMTOuvre1.Fichier, ".selrazo", False)))
        ' XLSX is written back to the EXCELSauve1 control itself, so the change persists after
        ' this call, and ##EXTENSION## receives XLS.
        If EXCELSauve1.Ext.ToUpper() = "XLSX" Then
            EXCELSauve1.Ext = "XLS"
        End If
        Output = Output.Replace("##EXTENSION##", EXCELSauve1.Ext.ToUpper())
        Dim Sep = ""
        ' For example, CSV gives COMMA, DAT gives TAB, XLS gives no separator line, and any other
        ' extension falls back to COMMA.
        If EXCELSauve1.Ext.ToUpper() = "CSV" Then
            Sep &= "  Separateur = 'COMMA'"
        ElseIf EXCELSauve1.Ext.ToUpper() = "DAT" Then
            Sep &= "  Separateur = 'TAB'"
        ElseIf EXCELSauve1.Ext.ToUpper() = "XLS" Then

        Else
            Sep &= "  Separateur = 'COMMA'"
        End If
        Output = Output.Replace("##SEPARATEUR##", Sep)
        ' An unchecked header box inserts NoHeader, while a checked box just removes the
        ' placeholder.
        If EXCELSauve1.IsHeader.Checked = False Then
            Output = Output.Replace("##HEADER##", "NoHeader")
        Else
            Output = Output.Replace("##HEADER##", "")
        End If
        ' These placeholders are always removed, because this wizard offers no column or sort
        ' choices.
        Output = Output.Replace("##KEEP##", "")
        Output = Output.Replace("##BY##", "")

        Return Output
    End Function

    Private Sub ExcelBoutons1_OKPrecedent() Handles ExcelBoutons1.OKPrecedent
        ' Etape moves back one step with no bounds check here, and SetState then redraws the form
        ' for the new step.
        Etape -= 1
        SetState()
    End Sub

    Private Sub ExcelBoutons1_OKSuivant() Handles ExcelBoutons1.OKSuivant
        Etape += 1
        SetState()
    End Sub

End Class
