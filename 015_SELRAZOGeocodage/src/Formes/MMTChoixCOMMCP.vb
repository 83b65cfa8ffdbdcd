' A two-step wizard dialog: first a file is opened in MmtOuvre1, then the commune, postal code,
' address and country variables are picked in MmtSelectCOMMCP. Etape drives SetState, which shows
' one panel, resizes the form and sets the button bar. The child panels raise OKForSuivant or
' NotOKForSuivant to enable or disable the forward button for the current step. Moving forward
' loads the file's variable list into the selection panel. Finishing copies the choices into the
' public fields and sets DialogResult to OK.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Parseur
Imports Selrazo.Data

Namespace Formes
Public Class MMTChoixCOMMCP
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    Private Enum EtapeEnum As Integer
        OuvreMMT = 0
        SelectVariables = 1
    End Enum
    ''' <summary>
    ''' Starts at step 0; the title shows Etape + 1, so OuvreMMT reads as step 1 / 2.
    ''' </summary>
    Private Etape As EtapeEnum = EtapeEnum.OuvreMMT
    ''' <summary>
    ''' These public results are filled only in MMTBoutons1_OKFin, so callers should read them only
    ''' after an OK result.
    ''' </summary>
    Public ICOMM As String
    Public ICP As String
    Public IADRESSE As String
    Public IPAYS As String
    Public IsCOMMCP As Boolean
    Public IsCODECOMM As Boolean
    Public IsCOMM As Boolean
    Public IsADRESSE As Boolean

    Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Sub New(ByVal Path As String)
        MyBase.New()
        InitializeComponent()
        ' Preloads the path into the opener's Base text box before Load runs.
        MmtOuvre1.Base.Text = Path
    End Sub

    Private Sub AssistMMTRenomme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetState()
        ' A file already recognised as a SELRAZO file skips the first step and goes straight to
        ' variable selection.
        If MmtOuvre1.IsFichierSELRAZO Then MMTBoutons1_OKSuivant()
    End Sub

    Private Sub SetState()
        Me.Text = "Selection des variables Commune et Code Postal : étape " & (Etape + 1).ToString & " / 2"
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.Height = MmtOuvre1.Height + MmtBoutons1.Height + 70
                ' Centres the panel horizontally; for example, a form width of 500 and a panel
                ' width of 400 give Left = 50.
                MmtOuvre1.Left = (Me.Width - MmtOuvre1.Width) / 2
                MmtOuvre1.Top = 0
                ' When the opener already recognises the file, Next starts enabled; otherwise it
                ' waits for OKForSuivant.
                If MmtOuvre1.IsFichierSELRAZO Then
                    MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                MmtOuvre1.Visible = True
                MmtSelectCOMMCP.Visible = False

            Case EtapeEnum.SelectVariables
                Me.Height = MmtSelectCOMMCP.Height + MmtBoutons1.Height + 70
                MmtSelectCOMMCP.Left = (Me.Width - MmtSelectCOMMCP.Width) / 2
                MmtSelectCOMMCP.Top = 0
                MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.PrecedentOKFinKO
                MmtSelectCOMMCP.Visible = True
                MmtOuvre1.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' Both panels share these handlers, so the bar state follows the current step rather than
    ''' which panel raised the event.
    ''' </summary>
    Private Sub NotOKForSuivant() Handles MmtOuvre1.NotOKForSuivant, MmtSelectCOMMCP.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.SelectVariables
                MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub

    Private Sub OKForSuivant() Handles MmtOuvre1.OKForSuivant, MmtSelectCOMMCP.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
            Case EtapeEnum.SelectVariables
                MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub

    Private Sub MMTBoutons1_OKFermer() Handles MmtBoutons1.OKFermer
        ' Closing gives Cancel and leaves the public result fields unset.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub MMTBoutons1_OKFin() Handles MmtBoutons1.OKFin
        Me.ICOMM = MmtSelectCOMMCP.TCommune.Text
        Me.ICP = MmtSelectCOMMCP.TCP.Text
        Me.IADRESSE = MmtSelectCOMMCP.TAdresse.Text
        Me.IPAYS = MmtSelectCOMMCP.TPays.Text
        Me.IsCODECOMM = MmtSelectCOMMCP.IsCODECOMM.Checked
        Me.IsCOMM = MmtSelectCOMMCP.IsCOMM.Checked
        Me.IsCOMMCP = MmtSelectCOMMCP.IsCOMMCP.Checked
        Me.IsADRESSE = MmtSelectCOMMCP.IsADRESSE.Checked
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub MMTBoutons1_OKPrecedent() Handles MmtBoutons1.OKPrecedent
        ' Step 1 shows Precedent disabled, so this runs from step 2 and returns Etape to OuvreMMT.
        Etape -= 1
        SetState()
    End Sub

    ''' <summary>
    ''' Load also calls this directly to skip the opening step.
    ''' </summary>
    Private Sub MMTBoutons1_OKSuivant() Handles MmtBoutons1.OKSuivant
        If Etape = EtapeEnum.OuvreMMT Then
            Try
                Dim Val1 As New MyTable
                Val1.Fichier = MmtOuvre1.Fichier
                Dim Golf1 As MyVariables = Val1.VariablesAttributs
                ' The table is closed straight after reading the attributes; only the variable
                ' list is kept.
                Val1.CloseTable()
                MmtSelectCOMMCP.Variables = Golf1
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
                ' This cancels the increment below, so a failed read leaves Etape unchanged (0 →
                ' -1 → 0), and SetState redraws step 1.
                Etape -= 1
            End Try
        End If
        Etape += 1
        SetState()
    End Sub

End Class
End Namespace
