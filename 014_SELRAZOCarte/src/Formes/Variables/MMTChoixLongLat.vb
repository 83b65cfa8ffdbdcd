' A two-step wizard that first has the user open a data file, then pick the longitude and latitude
' variables from it, handing both names back through public fields. Etape holds the current step,
' and SetState rebuilds the title, form height, visible panel and button-bar state from it after
' every move. The two panels raise readiness events that switch the bar between its enabled and
' disabled Next or Finish states. Moving from step 1 to step 2 reads the file's variable
' attributes and passes them to the selection panel. Finish copies the two text boxes into
' LONGITUDE and LATITUDE and returns OK; closing returns Cancel.
Namespace Formes.Variables
Public Class MMTChoixLongLat

    ''' <summary>
    ''' The enum values 0 and 1 double as the step number shown to the user after adding 1.
    ''' </summary>
    Private Etape As EtapeEnum = EtapeEnum.OuvreMMT

    Public LONGITUDE As String
    Public LATITUDE As String

    Private Enum EtapeEnum
        OuvreMMT = 0
        SelectVariables = 1
    End Enum

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal Path As String)
        MyBase.New()
        InitializeComponent()
        Me.MmtOuvre1.Base.Text = Path
    End Sub

    Private Sub AssistMMTRenomme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetState()
        ' When IsFichierSELRAZO is already true at load, step 1 is skipped and the wizard opens on
        ' variable selection.
        If Me.MmtOuvre1.IsFichierSELRAZO() Then
            Me.MMTBoutons1_OKSuivant()
        End If
    End Sub

    Private Sub SetState()

        ' For example, on SelectVariables (1) the title ends with "étape 2 / 2".
        Me.Text = "Selection des variables Longitude et Latitude : étape " & CType(Me.Etape + 1, Integer).ToString & " / 2"
        Select Case Me.Etape
            Case EtapeEnum.OuvreMMT
                ' The height fits the visible panel and the button bar plus a 20-pixel margin, so
                ' it changes with each step.
                Me.Height = Me.MmtOuvre1.Height + Me.MmtBoutons1.Height + 20
                ' Centres the panel horizontally: with a form 400 wide and a panel 300 wide, Left
                ' becomes 50.
                Me.MmtOuvre1.Left = CType((Me.Width - Me.MmtOuvre1.Width) / 2, Integer)
                Me.MmtOuvre1.Top = 0
                If Me.MmtOuvre1.IsFichierSELRAZO() Then
                    MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                Me.MmtOuvre1.Visible = True
                Me.MmtSelectLL.Visible = False
            Case EtapeEnum.SelectVariables
                Me.Height = Me.MmtSelectLL.Height + Me.MmtBoutons1.Height + 20
                Me.MmtSelectLL.Left = CType((Me.Width - Me.MmtSelectLL.Width) / 2, Integer)
                Me.MmtSelectLL.Top = 0
                ' Finish starts disabled on entering step 2 until MmtSelectLL raises OKForSuivant.
                Me.MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.PrecedentOKFinKO
                Me.MmtSelectLL.Visible = True
                Me.MmtOuvre1.Visible = False
        End Select
    End Sub

    ''' <summary>
    ''' The same event from either panel is read according to the current step, so one handler
    ''' serves both panels.
    ''' </summary>
    Private Sub NotOKForSuivant() Handles MmtOuvre1.NotOKForSuivant, MmtSelectLL.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.SelectVariables
                Me.MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub
    Private Sub OKForSuivant() Handles MmtSelectLL.OKForSuivant, MmtOuvre1.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
            Case EtapeEnum.SelectVariables
                Me.MmtBoutons1.State = Selrazo.Data.MMTBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub

    Private Sub MMTBoutons1_OKFermer() Handles MmtBoutons1.OKFermer
        ' Closing the wizard by this route returns Cancel and leaves LONGITUDE and LATITUDE unset.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub MMTBoutons1_OKFin() Handles MmtBoutons1.OKFin
        Me.LONGITUDE = MmtSelectLL.TLONG.Text
        Me.LATITUDE = MmtSelectLL.TLAT.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub MMTBoutons1_OKPrecedent() Handles MmtBoutons1.OKPrecedent
        ' Back is only enabled in the step-2 states, so this only takes the wizard from
        ' SelectVariables back to OuvreMMT.
        Etape -= 1
        SetState()
    End Sub

    Private Sub MMTBoutons1_OKSuivant() Handles MmtBoutons1.OKSuivant
        If Etape = EtapeEnum.OuvreMMT Then
            Try
                'Ici seulement lire les attributs du fichier pour connaitre les variables
                'ETAPE 1
                Dim mTable As Selrazo.Data.MyTable = New Selrazo.Data.MyTable
                ' Only the file's attributes are read here to get its variables; the table is
                ' closed right after.
                mTable.Fichier = Me.MmtOuvre1.Fichier()
                Dim mVars As Selrazo.Parseur.MyVariables = mTable.VariablesAttributs
                mTable.CloseTable()
                Me.MmtSelectLL.Variables = mVars
            Catch ex As Exception
                Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
                ' This decrement cancels the increment below, so after a failed read the wizard
                ' stays on step 1.
                Etape -= 1
            End Try
            Etape += 1
        End If
        ' Also runs when Next fires at step 2, where it only redraws the current step without
        ' advancing.
        SetState()
    End Sub

End Class
End Namespace
