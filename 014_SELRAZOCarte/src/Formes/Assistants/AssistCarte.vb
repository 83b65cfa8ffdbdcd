' A seven-step wizard that builds map-creation code. Etape holds the current step, and SetState
' rebuilds the caption, the button-bar state, the height and which of the three step panels is
' shown each time the step changes. Previous and Next move Etape by one. Next from the map-opening
' step first has the CartesControl open the chosen file and stays put unless a map with an
' attribute table results. Panel events enable or disable Next. Finish joins a timestamp header
' with the two panels' syntax and raises it before closing with OK.
Imports Selrazo
Namespace Formes.Assistants
Public Class AssistCARTE
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Raised on Finish with the generated syntax, just before the form's DialogResult is set to
    ''' OK.
    ''' </summary>
    Event Compile(ByVal Code As String)
    Event AffichePGM(ByVal Code As String)

    ''' <summary>
    ''' Member order matters: SetState shows Etape + 1 as the step number, and Previous/Next add or
    ''' subtract one, so Accueil is step 1 of 7 and ChoixVarAnalyse step 7 of 7.
    ''' </summary>
    Private Enum EtapeEnum
        Accueil
        OuvreMSH
        ChoixID
        ImportXLS
        OuvreSELRAZO
        ChoixVarIDMIG
        ChoixVarAnalyse
    End Enum

    ''' <summary>
    ''' Given at construction; Next at the OuvreMSH step opens the file through it and then inspects
    ''' its mCarte.
    ''' </summary>
    Private mCC As CartesControl
    Private Etape As EtapeEnum = EtapeEnum.Accueil

    Public Sub New(ByVal CC As CartesControl)
        InitializeComponent()
        mCC = CC
    End Sub

    Private Sub AssistEXCEL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        SetState()
    End Sub

    Private Sub SetState()

        ' The enum is zero-based, so ChoixID (value 2) gives "étape 3 / 7", and each step appends
        ' its own caption after that.
        Me.Text = "Création de carte: étape " & (Etape + 1).ToString & " / 7"

        Select Case Etape
            Case EtapeEnum.Accueil
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentKO
                ' Height fits the panel plus the button bar plus a 20-pixel margin, and Left
                ' centres the panel, e.g. form width 500 and panel width 400 give Left 50.
                Me.Height = MSHAccuei11.Height + MSHBoutons1.Height + 20
                MSHAccuei11.Left = (Me.Width - MSHAccuei11.Width) / 2
                MSHAccuei11.Top = 0
                MSHAccuei11.Visible = True
                MSHOuvre1.Visible = False
                MSHChoixIDVar1.Visible = False
            Case EtapeEnum.OuvreMSH
                Me.Text &= " Ouverture de fond de carte"
                Me.Height = MSHOuvre1.Height + MSHBoutons1.Height + 20
                MSHOuvre1.Left = (Me.Width - MSHOuvre1.Width) / 2
                MSHOuvre1.Top = 0
                ' On returning to this step, Next is enabled only if a MSH file is already chosen.
                If MSHOuvre1.IsFichierMSH Then
                    MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
                Else
                    MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantKOPrecedentOK
                End If
                MSHOuvre1.Visible = True
                MSHAccuei11.Visible = False
                MSHChoixIDVar1.Visible = False
            Case EtapeEnum.ChoixID
                Me.Text &= " Choix de l'identifiant du fond de carte"
                Me.Height = MSHChoixIDVar1.Height + MSHBoutons1.Height + 20
                MSHChoixIDVar1.Left = (Me.Width - MSHChoixIDVar1.Width) / 2
                MSHChoixIDVar1.Top = 0
                ' Next starts disabled here until the ID panel raises OKForSuivant.
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantKOPrecedentOK
                MSHOuvre1.Visible = False
                MSHAccuei11.Visible = False
                MSHChoixIDVar1.Visible = True
            ' None of the three panels is shown for this step or the three after it; only the
            ' caption and button bar change.
            Case EtapeEnum.ImportXLS
                Me.Text &= " Import de données Excel"
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
                MSHOuvre1.Visible = False
                MSHAccuei11.Visible = False
                MSHChoixIDVar1.Visible = False
            Case EtapeEnum.OuvreSELRAZO
                Me.Text &= " Jointure des données avec la carte"
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
                MSHOuvre1.Visible = False
                MSHAccuei11.Visible = False
                MSHChoixIDVar1.Visible = False
            Case EtapeEnum.ChoixVarIDMIG
                Me.Text &= " Choix de la variable de jointure"
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
                MSHOuvre1.Visible = False
                MSHAccuei11.Visible = False
                MSHChoixIDVar1.Visible = False
            Case EtapeEnum.ChoixVarAnalyse
                Me.Text &= " Choix de la variable d'analyse"
                ' The last step replaces Next with Finish, so Etape never passes ChoixVarAnalyse.
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.PrecedentOKFinOK
                MSHOuvre1.Visible = False
                MSHAccuei11.Visible = False
                MSHChoixIDVar1.Visible = False
        End Select

    End Sub

    ''' <summary>
    ''' Only the OuvreMSH and ChoixID steps react, so these panel events have no effect at other
    ''' steps.
    ''' </summary>
    Private Sub NotOKForSuivant() Handles MSHOuvre1.NotOKForSuivant, MSHChoixIDVar1.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMSH
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantKOPrecedentOK
            Case EtapeEnum.ChoixID
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantKOPrecedentOK
        End Select
    End Sub

    Private Sub OKForSuivant() Handles MSHOuvre1.OKForSuivant, MSHChoixIDVar1.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMSH
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
            Case EtapeEnum.ChoixID
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
            Case EtapeEnum.ImportXLS
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
            Case EtapeEnum.OuvreSELRAZO
                MSHBoutons1.State = MSHBoutons.TypeDeBarre.SuivantOKPrecedentOK
        End Select
    End Sub

    Private Sub ExcelBoutons1_OKFermer() Handles MSHBoutons1.OKFermer
        ' Closing reports Cancel and raises no syntax.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub ExcelBoutons1_OKFin() Handles MSHBoutons1.OKFin
        Dim Syntaxe As String = GetSyntaxe()
        If Syntaxe <> CStr(Nothing) Then
            If MSHBoutons1.Genere.Checked Then
                ' The program text is shown before it is compiled.
                RaiseEvent AffichePGM(Syntaxe)
            End If
            RaiseEvent Compile(Syntaxe)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Function GetSyntaxe() As String
        Dim Syntaxe As String


        ' The header comes first, followed by the opening panel's syntax and then the ID panel's,
        ' in that fixed order.
        Syntaxe = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf

        Syntaxe &= MSHOuvre1.GetSyntaxe
        Syntaxe &= MSHChoixIDVar1.GetSyntaxe

        Return Syntaxe

    End Function

    Private Sub ExcelBoutons1_OKPrecedent() Handles MSHBoutons1.OKPrecedent
        ' There is no lower-bound check; at Accueil the bar state SuivantOKPrecedentKO disables
        ' Previous.
        Etape -= 1
        SetState()
    End Sub

    Private Sub ExcelBoutons1_OKSuivant() Handles MSHBoutons1.OKSuivant
        If Etape = EtapeEnum.OuvreMSH Then
            ' The file is reopened each time Next is pressed at this step, and on either failure
            ' Etape stays unchanged so the user can retry.
            mCC.OuvreMSH(MSHOuvre1.Fichier, "", True)
            If mCC.mCarte Is Nothing Then
                MsgBox("Un problème est survenu lors de l'ouverture du fond de carte", MsgBoxStyle.Exclamation, "Assistant de démarrage")
                Exit Sub
            ElseIf mCC.mCarte.TableSELRAZO Is Nothing Then
                MsgBox("Aucune table d'attributs n'est associée au fond de carte, réessayez.", MsgBoxStyle.Exclamation, "Assistant de démarrage")
                Exit Sub
            Else
                ' The ID panel receives the attribute table's file before SetState makes it
                ' visible.
                MSHChoixIDVar1.SetFichier(mCC.mCarte.TableSELRAZO.Fichier)
            End If
        End If
        Etape += 1
        SetState()
    End Sub

End Class
End Namespace
