' Two-step dialog that asks for a SELRAZO table, reads its attribute variables and lets the user
' pick an ID variable and a value variable. Etape holds the current step, and SetState lays out
' and shows the panel for that step. The OKForSuivant and NotOKForSuivant events from both panels
' switch the button bar between enabled and disabled states. OKSuivant loads the variables into
' the selection panel before advancing. OKFin copies the two chosen names into the public ID and
' Valeur fields and closes with OK, so callers should read them only after DialogResult.OK.
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Carte.Base
Imports Selrazo.Config

Namespace Formes.Variables
Public Class MMTChoixValeur
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region " Windows Form Designer generated code "

    'The Windows Form Designer requires the following procedure
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Prefills the file box with Path, so that Load skips straight to step 2 when this path is
    ''' already a SELRAZO file.
    ''' </summary>
    Public Sub New(ByVal Path As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.MmtOuvre1.Base.Text = Path
    End Sub

#End Region

    Private Enum EtapeEnum
        OuvreMMT = 0
        SelectVariables = 1
    End Enum

    ''' <summary>
    ''' The +1 and -1 step arithmetic relies on the enum values being 0 and 1.
    ''' </summary>
    Dim Etape As EtapeEnum = EtapeEnum.OuvreMMT
    Public ID$, Valeur$

    Private Sub AssistMMTRenomme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetState()
        If Me.MmtOuvre1.IsFichierSELRAZO Then
            ' Reuses the Suivant handler, so the variables are loaded exactly as if the user had
            ' clicked Suivant.
            Me.MMTBoutons1_OKSuivant()
        End If
    End Sub

    Private Sub SetState()
        ' The title shows Etape+1, so OuvreMMT (0) gives "étape 1 / 2".
        Me.Text = "Selection des variables ID et Valeur : étape " & (Etape + 1).ToString & " / 2"
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.Height = Me.MmtOuvre1.Height + MmtBoutons1.Height + 20
                ' Centres the panel: a 400-wide form with a 300-wide panel gives Left = 50.
                Me.MmtOuvre1.Left = (Me.Width - Me.MmtOuvre1.Width) / 2
                Me.MmtOuvre1.Top = 0
                If Me.MmtOuvre1.IsFichierSELRAZO Then
                    Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                Me.MmtOuvre1.Visible = True
                Me.MmtSelectValeur1.Visible = False

            Case EtapeEnum.SelectVariables
                Me.Height = Me.MmtSelectValeur1.Height + MmtBoutons1.Height + 20
                Me.MmtSelectValeur1.Left = (Me.Width - Me.MmtSelectValeur1.Width) / 2
                Me.MmtSelectValeur1.Top = 0
                Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinKO
                Me.MmtSelectValeur1.Visible = True
                Me.MmtOuvre1.Visible = False
        End Select
    End Sub

    Private Sub NotOKForSuivant() Handles MmtSelectValeur1.NotOKForSuivant, MmtOuvre1.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.SelectVariables
                MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub

    Private Sub OKForSuivant() Handles MmtSelectValeur1.OKForSuivant, MmtOuvre1.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
            Case EtapeEnum.SelectVariables
                MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub

    Private Sub MMTBoutons1_OKFermer() Handles MmtBoutons1.OKFermer
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub MMTBoutons1_OKFin() Handles MmtBoutons1.OKFin
        ' ID and Valeur are assigned only here; closing through Fermer returns Cancel and leaves
        ' them unassigned.
        Me.ID = Me.MmtSelectValeur1.TID.Text
        Me.Valeur = Me.MmtSelectValeur1.TVAL.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub MMTBoutons1_OKPrecedent() Handles MmtBoutons1.OKPrecedent
        Etape -= 1
        Me.SetState()
    End Sub

    Private Sub MMTBoutons1_OKSuivant() Handles MmtBoutons1.OKSuivant
        If Etape = EtapeEnum.OuvreMMT Then
            'load variables
            Try
                Dim MyTab As New MyTable
                MyTab.Fichier = Me.MmtOuvre1.Fichier
                Dim Variables As Selrazo.Parseur.MyVariables = MyTab.VariablesAttributs
                MyTab.CloseTable()
                Me.MmtSelectValeur1.Variables = Variables
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
                ' Stepping back here cancels the increment below, so a failed read leaves the
                ' dialog on step 1 after the warning.
                Etape -= 1
            End Try
        End If
        Etape += 1
        Me.SetState()
    End Sub
End Class
End Namespace
