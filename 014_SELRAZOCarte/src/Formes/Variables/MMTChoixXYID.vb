' Two-step dialog that asks for a SELRAZO table, reads its attribute variables and lets the user
' pick X, Y and identifier variables plus an optional projection. Etape tracks the step, and
' SetState lays out the matching panel. Readiness events from both panels switch the button bar
' between enabled and disabled Suivant or Fin. OKSuivant converts the parser's variables into a
' Base.Variables.MyVariables list for the selection panel. OKFin copies the chosen names into IX,
' IY and ID, and the projection into PR, before closing with OK.
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Carte.Base
Imports Selrazo.Config


Namespace Formes.Variables
Public Class MMTChoixXYID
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
    ''' Prefills the file box with Path, so that Load can jump to step 2 when the path is a SELRAZO
    ''' file.
    ''' </summary>
    Public Sub New(ByVal Path As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.MmtOuvre1.Base.Text = Path
        Dim MyTab As New MyTable
        MyTab.Fichier = Path
    End Sub

#End Region

    Private Enum EtapeEnum
        OuvreMMT = 0
        SelectVariables = 1
    End Enum

    Dim Etape As EtapeEnum = EtapeEnum.OuvreMMT
    Public IX$, IY$, ID$
    ''' <summary>
    ''' Assigned only in OKFin, and only when the panel reports a projection; otherwise it keeps its
    ''' previous value, which is Nothing on a new dialog.
    ''' </summary>
    Public PR As GeoProjections.IProjection

    Private Sub AssistMMTRenomme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.SetState()
        If Me.MmtOuvre1.IsFichierSELRAZO Then
            Me.MMTBoutons1_OKSuivant()
        End If

        ' Runs after the possible jump to step 2, so the selector receives the default projection
        ' whichever step is showing.
        Me.MmtSelectXY.SetProjection(GeoProjections.MyProjections.GetDefautProjection)
    End Sub

    Private Sub SetState()
        Me.Text = "Selection des variables X, Y et identifiant : étape " & (Etape + 1).ToString & " / 2"
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.Height = Me.MmtOuvre1.Height + MmtBoutons1.Height + 20
                Me.MmtOuvre1.Left = (Me.Width - Me.MmtOuvre1.Width) / 2
                Me.MmtOuvre1.Top = 0
                If Me.MmtOuvre1.IsFichierSELRAZO Then
                    Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                Me.MmtOuvre1.Visible = True
                Me.MmtSelectXY.Visible = False

            Case EtapeEnum.SelectVariables
                Me.Height = Me.MmtSelectXY.Height + MmtBoutons1.Height + 20
                Me.MmtSelectXY.Left = (Me.Width - Me.MmtSelectXY.Width) / 2
                Me.MmtSelectXY.Top = 0
                Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinKO
                Me.MmtSelectXY.Visible = True
                Me.MmtOuvre1.Visible = False
        End Select
    End Sub

    Private Sub NotOKForSuivant() Handles MmtSelectXY.NotOKForSuivant, MmtOuvre1.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                MmtBoutons1.State = MMTBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.SelectVariables
                MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub

    Private Sub OKForSuivant() Handles MmtSelectXY.OKForSuivant, MmtOuvre1.OKForSuivant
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
        Me.IX = Me.MmtSelectXY.TX.Text
        Me.IY = Me.MmtSelectXY.TY.Text
        Me.ID = Me.MmtSelectXY.ID.Text
        'Projection
        If Me.MmtSelectXY.IsProj Then
            Me.PR = Me.MmtSelectXY.Projection
            ' Stores the chosen projection through SaveAsDefautProjection; Load seeds the selector
            ' from GetDefautProjection.
            GeoProjections.MyProjections.SaveAsDefautProjection(Me.PR)
        End If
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
                Dim Variables As Selrazo.Parseur.MyVariables
                ' The inner Finally closes the table even when reading the attributes throws; the
                ' exception still reaches the outer Catch.
                Try
                    Variables = MyTab.VariablesAttributs
                Finally
                    MyTab.CloseTable()
                End Try
                Dim MyVars As New Base.Variables.MyVariables
                ' Copies each parsed variable through AddImport; an empty table gives an empty
                ' list, and the loop body never runs.
                For i As Integer = 0 To Variables.Count - 1
                    MyVars.AddImport(Variables(i))
                Next
                Me.MmtSelectXY.Variables = MyVars
            Catch ex As Exception
                LANGMESSAGES.GetAvertissement(ex.Message)
                ' Cancels the increment below, so a failed read keeps the dialog on step 1.
                Etape -= 1
            End Try
        End If
        Etape += 1
        Me.SetState()

        'Check si x et y ok pour envoi du bouton suivant
        If Etape = EtapeEnum.SelectVariables AndAlso Me.MmtSelectXY.TX.Text <> "" AndAlso Me.MmtSelectXY.TY.Text <> "" AndAlso Me.MmtSelectXY.IsOKForSuivant = "" Then
            Me.MmtBoutons1.State = MMTBoutons.TypeDeBarre.PrecedentOKFinOK
        End If
    End Sub
End Class
End Namespace
