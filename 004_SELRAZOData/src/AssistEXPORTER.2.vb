''' <summary>
''' A two-step wizard builds the text of an Excel export procedure. The first step picks the source
''' file through MMTOuvre1, and the second sets the output name and library through EXCELSauve1.
''' Etape holds the current step: the OKSuivant and OKPrecedent handlers move it by one and call
''' SetState, which resizes the form, shows the panel for that step and sets the button bar state.
''' On OKFin, GetSyntaxe assembles the procedure from both panels, raises it through Compile and,
''' when Genere is checked, through AffichePGM, then closes the dialog with OK.
''' </summary>
Public Class AssistEXPORTER
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event AffichePGM(ByVal Code As String)

    Private Enum EtapeEnum
        OuvreMMT
        SauveEXCEL
    End Enum

    ''' <summary>
    ''' Starts on the first step; the numeric value plus one is the step number in the title, so
    ''' OuvreMMT shows 1 / 2.
    ''' </summary>
    Private Etape As EtapeEnum = EtapeEnum.OuvreMMT

    Sub New()
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

    End Sub

    Sub New(ByVal Path As String)
        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' Presetting the file lets SetState enable Suivant at load when IsFichierSELRAZO accepts
        ' it.
        MMTOuvre1.Fichier = Path
    End Sub

    Private Sub AssistEXPORTER_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetState()
    End Sub

    Private Sub SetState()
        ' The total of 2 is fixed and matches the two EtapeEnum members.
        Me.Text = "Assistant d'exportation vers Excel : étape " & (Etape + 1).ToString & " / " & (2).ToString
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ' The form height is the visible panel plus the button bar plus a 20 pixel margin,
                ' and the panel is centred: a form 500 wide with a panel 400 wide gives Left = 50.
                Me.Height = MMTOuvre1.Height + ExcelBoutons1.Height + 20
                MMTOuvre1.Left = CInt((Me.Width - MMTOuvre1.Width) / 2)
                MMTOuvre1.Top = 0
                ' Suivant is enabled only when the chosen file is accepted, and Precedent stays
                ' disabled on the first step.
                If MMTOuvre1.IsFichierSELRAZO() Then
                    ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                MMTOuvre1.Visible = True
                EXCELSauve1.Visible = False
            Case EtapeEnum.SauveEXCEL
                Me.Height = EXCELSauve1.Height + ExcelBoutons1.Height + 20
                EXCELSauve1.Left = CInt((Me.Width - EXCELSauve1.Width) / 2)
                EXCELSauve1.Top = 0
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinOK
                EXCELSauve1.Visible = True
                MMTOuvre1.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Only MMTOuvre1 raises this event; on the SauveEXCEL step it disables Fin instead of Suivant.
    ''' </summary>
    Private Sub NotOKForSuivant() Handles MMTOuvre1.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.SauveEXCEL
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub

    Private Sub OKForSuivant() Handles MMTOuvre1.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
            Case EtapeEnum.SauveEXCEL
                ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub

    Private Sub ExcelBoutons1_OKFermer() Handles ExcelBoutons1.OKFermer
        ' Closing returns Cancel, so no code is compiled or shown.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ExcelBoutons1_OKFin() Handles ExcelBoutons1.OKFin
        Dim Code As String = GetSyntaxe()
        If Code <> Nothing Then
            ' Compile is raised neither silent nor forced, and the code is displayed afterwards
            ' only on request.
            RaiseEvent Compile(Code, False, False)
            If ExcelBoutons1.Genere.Checked Then
                RaiseEvent AffichePGM(Code)
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Function GetSyntaxe() As String
        Dim Code As String
        ' The header is a $ comment stamped with the current date and time, and each statement
        ' ends with " ;".
        Code = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        Code &= "Proc EXPORT ;" & vbCrLf
        ' Nom and Librairie are quoted, while the table name on the next line is inserted as-is.
        Code &= "  Fichier NOM = '" & EXCELSauve1.Nom & "' LIBRAIRIE = '" & EXCELSauve1.Librairie & "' EXTENSION = XLS ;" & vbCrLf
        Code &= "  Table " & MMTOuvre1.Fichier & " ;" & vbCrLf
        Code &= "Finproc ;" & vbCrLf
        Return Code
    End Function

    Private Sub ExcelBoutons1_OKPrecedent() Handles ExcelBoutons1.OKPrecedent
        ' Steps back by one and redraws, and SetState then recomputes the form size and buttons
        ' for that step.
        Etape = CType(Etape - 1, EtapeEnum)
        SetState()
    End Sub

    Private Sub ExcelBoutons1_OKSuivant() Handles ExcelBoutons1.OKSuivant
        Etape = CType(Etape + 1, EtapeEnum)
        SetState()
    End Sub
End Class
