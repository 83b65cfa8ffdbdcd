' Runs a four-step wizard that imports Excel data: open a workbook, choose a sheet, rename
' variables, then name the output table. Etape holds the current step, and SetState shows only
' that step's panel, sizes the form around it and sets the button bar. Each panel raises
' OKForSuivant or NotOKForSuivant to enable or disable Next or Finish. When moving forward, the
' shared mBDD object is passed to the sheet and rename panels. On Finish, GetSyntaxe fills an
' embedded program template and raises Compile, with AffichePGM as an option, before closing with
' OK.
Imports SELRAZO.Windows.Forms

Public Class AssistEXCEL
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event AffichePGM(ByVal Code As String)
    Public Event VisualiserPGM(ByVal Code)

    ''' <summary>
    ''' One data-access object is shared by the sheet and rename panels, and GetSyntaxe reads the
    ''' chosen sheet name from its Feuille property.
    ''' </summary>
    Dim mBDD As New SELRAZO.Data.Access.MyDataAccessExcel

    ''' <summary>
    ''' The values 0 to 3 are also used as a step index: Etape is changed with += 1 and -= 1, and
    ''' Etape + 1 gives the step number shown in the title.
    ''' </summary>
    Private Enum EtapeEnum
        OuvreClasseur = 0
        ChoixFeuille = 1
        RenommeVariables = 2
        TableMMT = 3
    End Enum
    Dim Etape As EtapeEnum = EtapeEnum.OuvreClasseur

    Public Sub New()

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' When a file is supplied, the wizard is wired the same way OKSuivant does on leaving step 0,
    ''' and it starts at the sheet choice.
    ''' </summary>
    Public Sub New(ByVal Fichier As String)

        ' Cet appel est requis par le concepteur Windows Form.
        InitializeComponent()

        ExcelOuvre1.Fichier = Fichier
        ExcelFeuille1.BDD = mBDD
        ExcelFeuille1.Fichier = ExcelOuvre1.Fichier
        ' This moves from OuvreClasseur to ChoixFeuille, so the Load call to SetState opens on the
        ' sheet panel.
        Etape += 1

    End Sub

    Private Sub AssistEXCEL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ExcelTableMMT1.ExtensionFichier = "selrazo"
        Call SetState()
    End Sub

    Private Sub SetState()
        ' ici affiche l'état du premier panel ouvrir classeur, et fermer le second panel ou le troisieme  selon la navigation

        Me.Text = "Importation de données Excel: étape " & (Etape + 1).ToString & " / 4"

        Select Case Etape
            Case EtapeEnum.OuvreClasseur
                ' The form height is the panel height plus the button bar plus a 70-pixel margin.
                ' The panel is then centred horizontally, so a 600-wide form with a 400-wide panel
                ' gives Left = 100.
                Me.Height = ExcelOuvre1.Height + ExcelBoutons1.Height + 20 + 50
                ExcelOuvre1.Left = (Me.Width - ExcelOuvre1.Width) / 2
                ExcelOuvre1.Top = 0
                ' Previous is always disabled on the first step. Next is enabled only if the panel
                ' already holds a valid Excel file.
                If ExcelOuvre1.IsFichierExcel Then
                    ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If

                ExcelOuvre1.Visible = True
                ExcelFeuille1.Visible = False
                ExcelRenomme1.Visible = False
                ExcelTableMMT1.Visible = False


            Case EtapeEnum.ChoixFeuille
                Me.Height = ExcelFeuille1.Height + ExcelBoutons1.Height + 20 + 50
                ExcelFeuille1.Left = (Me.Width - ExcelFeuille1.Width) / 2
                ExcelFeuille1.Top = 0
                ' Next starts disabled on this step until the sheet panel raises OKForSuivant.
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentOK


                ExcelFeuille1.Visible = True
                ExcelOuvre1.Visible = False
                ExcelRenomme1.Visible = False
                ExcelTableMMT1.Visible = False

            Case EtapeEnum.RenommeVariables
                Me.Height = ExcelRenomme1.Height + ExcelBoutons1.Height + 20 + 50
                ExcelRenomme1.Left = (Me.Width - ExcelRenomme1.Width) / 2
                ExcelRenomme1.Top = 0
                ' In VB, comparing a string with Nothing treats it as empty, so both Nothing and
                ' "" mean the rename step is ready for Next.
                Dim Res As String = ExcelRenomme1.mRenomme.IsOKForSuivant
                If Res = Nothing Then
                    ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentOK
                Else
                    ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentOK
                End If

                ExcelRenomme1.Visible = True
                ExcelOuvre1.Visible = False
                ExcelFeuille1.Visible = False
                ExcelTableMMT1.Visible = False


            Case EtapeEnum.TableMMT
                Me.Height = ExcelTableMMT1.Height + ExcelBoutons1.Height + 20 + 50
                ExcelTableMMT1.Left = (Me.Width - ExcelTableMMT1.Width) / 2
                ExcelTableMMT1.Top = 0
                ' Finish starts disabled until the table panel raises OKForSuivant.
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinKO

                ExcelTableMMT1.Visible = True
                ExcelOuvre1.Visible = False
                ExcelFeuille1.Visible = False
                ExcelRenomme1.Visible = False

        End Select

    End Sub

    ''' <summary>
    ''' The value is passed straight to the rename panel.
    ''' </summary>
    WriteOnly Property ListeVariablesRequises() As String
        Set(ByVal value As String)

            ExcelRenomme1.ListeVariablesRequises = value


        End Set
    End Property

    ''' <summary>
    ''' One handler serves all four panels and ignores which one raised the event. The button state
    ''' depends only on Etape.
    ''' </summary>
    Private Sub NotOKForSuivant() Handles ExcelOuvre1.NotOKForSuivant, ExcelFeuille1.NotOKForSuivant, ExcelRenomme1.NotOKForSuivant, ExcelTableMMT1.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreClasseur
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.ChoixFeuille, EtapeEnum.RenommeVariables
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentOK
            Case EtapeEnum.TableMMT
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub
    Private Sub OKForSuivant() Handles ExcelOuvre1.OKForSuivant, ExcelFeuille1.OKForSuivant, ExcelRenomme1.OKForSuivant, ExcelTableMMT1.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreClasseur
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
            Case EtapeEnum.ChoixFeuille, EtapeEnum.RenommeVariables
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentOK
            Case EtapeEnum.TableMMT
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub


    Private Sub ExcelBoutons1_ViewSyntaxe() Handles ExcelBoutons1.ViewSyntaxe
        Dim syntaxe As String = GetSyntaxe()
        ' Viewing is skipped when the generated text is empty.
        If syntaxe <> "" Then onVisualiserPGM(syntaxe)

    End Sub

    Protected Sub onVisualiserPGM(ByVal Code As String)
        RaiseEvent VisualiserPGM(Code)
    End Sub

    Private Sub ExcelBoutons1_OKFermer() Handles ExcelBoutons1.OKFermer
        ' Closing with this button ends the dialog with Cancel.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ExcelBoutons1_OKFin() Handles ExcelBoutons1.OKFin
        Dim syntaxe As String = GetSyntaxe()
        ' The program is compiled with Silent False and Forced True. It is shown only when Genere
        ' is checked, and then the dialog closes with OK.
        If syntaxe <> Nothing Then
            RaiseEvent Compile(syntaxe, False, True)
            If ExcelBoutons1.Genere.Checked Then RaiseEvent AffichePGM(syntaxe)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If


    End Sub

    Function GetSyntaxe() As String
        ' The result is a dated header line followed by the embedded template text, with each
        ' placeholder replaced in turn.
        GetSyntaxe = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        GetSyntaxe &= vbCrLf
        Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
        Dim s As System.IO.Stream = a.GetManifestResourceStream("Selrazo.Data.PGM.ImportExcel.mat")
        Dim sr As New System.IO.StreamReader(s)
        GetSyntaxe += sr.ReadToEnd()
        sr.Close()
        ' SORTIE takes the table name typed in the last panel, and SOURCE takes a library-dot-name
        ' built from the workbook path.
        GetSyntaxe = GetSyntaxe.Replace("##SORTIE##", ExcelTableMMT1.Nom.Text)
        GetSyntaxe = GetSyntaxe.Replace("##SOURCE##", SELRAZO.Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(SELRAZO.Config.Fonctions.RenvoiFichier(ExcelOuvre1.Fichier)))
        ' With HDR checked, the template gets NomsDansPremiereLigne; otherwise the placeholder is
        ' simply removed.
        If ExcelFeuille1.HDR.Checked Then
            GetSyntaxe = GetSyntaxe.Replace("##NOMS##", "NomsDansPremiereLigne")
        Else
            GetSyntaxe = GetSyntaxe.Replace("##NOMS##", "")
        End If
        ' The sheet name is trimmed and quoted, so " Feuil1 " becomes Feuille = 'Feuil1'.
        GetSyntaxe = GetSyntaxe.Replace("##FEUILLE##", "Feuille = '" & mBDD.Feuille.Trim & "'")

    End Function

    Private Sub ExcelBoutons1_OKPrecedent() Handles ExcelBoutons1.OKPrecedent
        ' SetState gives the first step a PrecedentKO state, which is what keeps this decrement
        ' from being reached at OuvreClasseur.
        Etape -= 1

        Call SetState()
    End Sub

    Private Sub ExcelBoutons1_OKSuivant() Handles ExcelBoutons1.OKSuivant
        ' Before advancing, the next panel receives the shared mBDD: the sheet panel also gets the
        ' workbook path, and the rename panel receives mBDD when leaving the sheet step.
        If Etape = EtapeEnum.OuvreClasseur Then
            ExcelFeuille1.BDD = mBDD

            ExcelFeuille1.Fichier = ExcelOuvre1.Fichier
        ElseIf Etape = EtapeEnum.ChoixFeuille Then
            ExcelRenomme1.BDD = mBDD
        End If

        ' The step is advanced and then SetState runs, so the new panel and button state match the
        ' new step.
        Etape += 1
        Call SetState()
    End Sub
End Class
