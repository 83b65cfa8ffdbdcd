' Runs a two-step wizard that opens a data file and then lets the user name the fields for flow
' identifier, origin, destination and value. Etape holds the current step; SetState resizes the
' form and shows only that step's control. The button bar is updated whenever either child control
' reports that moving on is or is not allowed. Leaving the first step loads the file's attribute
' variables into the selection control, and finishing copies the four chosen names into the public
' fields and closes with OK.
#Region " Imports "
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Config
#End Region

Namespace Formes.Variables
Public Class MMTChoixFlux
    Public ID, IDOri, IDDest, Valeur As String
    Private mCarte As MyCartes

    Public Sub New(ByVal Cs As MyCartes)
        MyBase.New()

        'ajout au constructeur

        mCarte = Cs

        'cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()
    End Sub
    Public Sub New(ByVal Path As String, ByVal Cs As MyCartes)
        MyBase.New()

        'ajout au constructeur

        mCarte = Cs

        'cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        ' A given path fills the open control, which may let Load skip straight to the second
        ' step.
        MmtOuvre1.Base.Text = Path


    End Sub

#Region "Public Declarations"

    ' Variables that keep track of the current step.
    Dim Etape As EtapeEnum = EtapeEnum.OuvreMMT
    Private Enum EtapeEnum
        OuvreMMT
        SelectVariables
    End Enum
#End Region
#Region "WizardWithPictures_Load"

    ''' <summary>
    ''' The map is handed to the selection control before the first layout; if the open step already
    ''' holds a valid file, the wizard advances at once.
    ''' </summary>
    Private Sub AssistMMTRenomme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MmtSelectFlux1.SetCarte(mCarte)
        SetState()
        If Me.MmtOuvre1.IsFichierSELRAZO Then
            Me.MMTBoutons1_OKSuivant()
        End If
    End Sub

#End Region
#Region "SetState"

    Private Sub SetState()
        ' Set each wizard Step: 
        Text = "Selection des variables ID et Valeur : étape " & (Etape + 1).ToString & " / 2"

        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ' Height minus ClientSize.Height is the frame size, so the client area fits the
                ' step control plus the button bar exactly.
                Height = MmtOuvre1.Height + MmtBoutons1.Height + Height - ClientSize.Height
                ' Centres horizontally: a form 400 wide with a 300 wide control gives Left = 50.
                MmtOuvre1.Left = CInt((Width - MmtOuvre1.Width) / 2)
                MmtOuvre1.Top = 0
                If MmtOuvre1.IsFichierSELRAZO Then
                    Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                MmtOuvre1.Visible = True
                MmtSelectFlux1.Visible = False
            Case EtapeEnum.SelectVariables
                Height = MmtSelectFlux1.Height + MmtBoutons1.Height + Height - ClientSize.Height
                MmtSelectFlux1.Left = CInt((Width - MmtSelectFlux1.Width) / 2)
                MmtSelectFlux1.Top = 0

                Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinKO
                MmtSelectFlux1.Visible = True
                MmtOuvre1.Visible = False

        End Select
    End Sub

#End Region
#Region "NotOKForSuivant"

    Private Sub NotOKForSuivant() Handles MmtSelectFlux1.NotOKForSuivant, MmtOuvre1.NotOKForSuivant
        ' Only the current step's bar state changes; the second step keeps Previous enabled either
        ' way.
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO

            Case EtapeEnum.SelectVariables
                Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub
#End Region
#Region "OKForSuivant"

    Private Sub OKForSuivant() Handles MmtSelectFlux1.OKForSuivant, MmtOuvre1.OKForSuivant
        Select Case Etape

            Case EtapeEnum.OuvreMMT
                Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO

            Case EtapeEnum.SelectVariables
                Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub
#End Region

#Region "MMTBoutons1_OKFermer"

    Private Sub MMTBoutons1_OKFermer() Handles MmtBoutons1.OKFermer
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

#End Region
#Region "MMTBoutons1_OKFin"

    Private Sub MMTBoutons1_OKFin() Handles MmtBoutons1.OKFin
        ' These values are read before closing so the caller finds the four names in ID, IDOri,
        ' IDDest and Valeur.
        ID = Me.MmtSelectFlux1.TID.Text
        IDOri = Me.MmtSelectFlux1.TIDOri.Text
        IDDest = Me.MmtSelectFlux1.TIDDest.Text
        Valeur = Me.MmtSelectFlux1.TVAL.Text

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

#End Region
#Region "MMTBoutons1_OKPrecedent"

    Private Sub MMTBoutons1_OKPrecedent() Handles MmtBoutons1.OKPrecedent
        ' Every bar state set on the first step disables Previous, so this only runs from the
        ' second step.
        Etape -= 1
        SetState()

    End Sub

#End Region
#Region "MMTBoutons1_OKSuivant"

    Private Sub MMTBoutons1_OKSuivant() Handles MmtBoutons1.OKSuivant
        If Etape = EtapeEnum.OuvreMMT Then
            ' Mettre en place la propriete variable non reservees de la Mmtselect
            Try
                Dim TD As New Selrazo.Data.MyTable
                TD.Fichier = MmtOuvre1.Fichier
                Dim VD As Selrazo.Parseur.MyVariables = TD.VariablesAttributs
                Dim VC As New Selrazo.Carte.Base.Variables.MyVariables
                ' Each attribute variable of the file is copied into the map's own variable
                ' collection for the selection control.
                For i As Integer = 0 To VD.Count - 1
                    VC.AddImport(VD(i))
                Next
                MmtSelectFlux1.Variables = VC
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
                ' Lowering Etape here cancels the increment below, so on failure the wizard stays
                ' on the opening step after the warning.
                Etape -= 1
            End Try
        End If

        Etape += 1
        SetState()


    End Sub
#End Region

End Class
End Namespace
