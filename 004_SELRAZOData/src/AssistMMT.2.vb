' Runs a six-step modal wizard that collects table attribute changes and turns them into the text
' of an ATTRIBUTS2 procedure. The Etape field holds the current step. The button bar's Suivant and
' Précédent events move it by one, and SetState then shows only that step's panel, resizes the
' form around it and enables the right buttons. Before the first four steps are left, the next
' panel receives its variables, either from the list given to the constructor or read again from
' the chosen file. On Fin, GetSyntaxe joins each panel's fragment, Compile carries the text out
' and the dialog closes with OK.
Imports SELRAZO.Config
Imports SELRAZO.Parseur
Imports System.IO
Imports SELRAZO.Data.Formes

Public Class AssistMMT
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Raised here only from OKFin, with Silent and Forced both False.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' Values are step indexes: navigation adds or subtracts 1 and the title shows value + 1, so
    ''' the declaration order is the order of the wizard.
    ''' </summary>
    Private Enum EtapeEnum
        OuvreMMT = 0
        LabelsVariables
        FormatsVariables
        LongueurVariables
        RenommeVariables
        TableMMT
    End Enum

    Dim Etape As EtapeEnum = EtapeEnum.OuvreMMT
    Public Event AffichePGM(ByVal Code As String)

    ''' <summary>
    ''' When the constructor supplies this list, every step receives it instead of reading the file
    ''' again.
    ''' </summary>
    Dim mVars As MyVariables
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub
    ''' <summary>
    ''' Calling OKSuivant directly loads the labels panel and moves Etape to LabelsVariables, so the
    ''' wizard opens on step 2. If loading fails, a warning is shown and it stays on step 1.
    ''' </summary>
    Public Sub New(ByVal Path As String)
        MyBase.New()
        Me.InitializeComponent()
        Me.MMTOuvre1.Fichier = Path
        Me.ExcelBoutons1_OKSuivant()
    End Sub
    ''' <summary>
    ''' The lengths panel is not preassigned here; it receives Vs when the wizard leaves the formats
    ''' step.
    ''' </summary>
    Public Sub New(ByVal Path As String, ByVal Vs As MyVariables)
        MyBase.New()
        Me.InitializeComponent()
        Me.MMTOuvre1.Fichier = Path
        mVars = Vs
        Me.MMTLabels1.Variables = Vs
        Me.MMTFormats1.Variables = Vs
        Me.MMTRenomme1.Variables = Vs
        Me.ExcelBoutons1_OKSuivant()
    End Sub
    ''' <summary>
    ''' Runs after the constructor, so SetState lays out whichever step the constructor reached.
    ''' </summary>
    Private Sub AssistMMTRenomme_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.TableMMT1.ExtensionFichier = "selrazo"
        SetState()
    End Sub
    ''' <summary>
    ''' Every case follows one pattern: fit the height, centre the current panel, set the button
    ''' bar, then hide every other panel.
    ''' </summary>
    Private Sub SetState()
        ' For example, Etape = TableMMT (5) gives "étape 6 / 6".
        Me.Text = "Attributs de table : étape " & (Etape + 1).ToString & " / 6"
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                ' The extra 20 pixels sit under the panel and button bar. Centring: with Width 600
                ' and a panel 500 wide, Left = 50.
                Me.Height = Me.MMTOuvre1.Height + Me.ExcelBoutons1.Height + 20
                Me.MMTOuvre1.Left = CInt((Me.Width - Me.MMTOuvre1.Width) / 2)
                Me.MMTOuvre1.Top = 0
                ' Suivant is allowed only for a SELRAZO file, and Précédent is always disabled on
                ' the first step.
                If Me.MMTOuvre1.IsFichierSELRAZO Then
                    Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
                Else
                    Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
                End If
                Me.MMTOuvre1.Visible = True
                Me.MMTFormats1.Visible = False
                Me.MMTLongueurs1.Visible = False
                Me.MMTLabels1.Visible = False
                Me.MMTRenomme1.Visible = False
                Me.TableMMT1.Visible = False
            Case EtapeEnum.LabelsVariables
                Me.Height = Me.MMTLabels1.Height + Me.ExcelBoutons1.Height + 20
                Me.MMTLabels1.Left = CInt((Me.Width - Me.MMTLabels1.Width) / 2)
                Me.MMTLabels1.Top = 0
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentOK
                Me.MMTLabels1.Visible = True
                Me.MMTFormats1.Visible = False
                Me.MMTRenomme1.Visible = False
                Me.MMTLongueurs1.Visible = False
                Me.MMTOuvre1.Visible = False
                Me.TableMMT1.Visible = False

            Case EtapeEnum.FormatsVariables
                Me.Height = Me.MMTFormats1.Height + Me.ExcelBoutons1.Height + 20
                Me.MMTFormats1.Left = CInt((Me.Width - Me.MMTFormats1.Width) / 2)
                Me.MMTFormats1.Top = 0
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentOK
                Me.MMTFormats1.Visible = True
                Me.MMTLabels1.Visible = False
                Me.MMTRenomme1.Visible = False
                Me.MMTLongueurs1.Visible = False
                Me.MMTOuvre1.Visible = False
                Me.TableMMT1.Visible = False

            Case EtapeEnum.LongueurVariables
                Me.Height = Me.MMTLongueurs1.Height + Me.ExcelBoutons1.Height + 20
                Me.MMTLongueurs1.Left = CInt((Me.Width - Me.MMTLongueurs1.Width) / 2)
                Me.MMTLongueurs1.Top = 0
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentOK
                Me.MMTLongueurs1.Visible = True
                Me.MMTFormats1.Visible = False
                Me.MMTLabels1.Visible = False
                Me.MMTRenomme1.Visible = False
                Me.MMTOuvre1.Visible = False
                Me.TableMMT1.Visible = False

            Case EtapeEnum.RenommeVariables
                Me.Height = Me.MMTRenomme1.Height + Me.ExcelBoutons1.Height + 20
                Me.MMTRenomme1.Left = CInt((Me.Width - Me.MMTRenomme1.Width) / 2)
                Me.MMTRenomme1.Top = 0
                ' A Nothing or empty message means the rename choices allow moving on; any other
                ' text disables Suivant.
                Dim strMsg As String = Me.MMTRenomme1.mRenomme.IsOKForSuivant
                If strMsg = Nothing Then
                    Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentOK
                Else
                    Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentOK
                End If
                Me.MMTRenomme1.Visible = True
                Me.MMTFormats1.Visible = False
                Me.MMTLabels1.Visible = False
                Me.MMTLongueurs1.Visible = False
                Me.MMTOuvre1.Visible = False
                Me.TableMMT1.Visible = False

            Case EtapeEnum.TableMMT
                Me.Height = Me.TableMMT1.Height + Me.ExcelBoutons1.Height + 20
                Me.TableMMT1.Left = CInt((Me.Width - Me.TableMMT1.Width) / 2)
                Me.TableMMT1.Top = 0
                ' Fin starts disabled and is enabled only when a panel raises OKForSuivant while
                ' this step is current.
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinKO
                Me.TableMMT1.Visible = True
                Me.MMTFormats1.Visible = False
                Me.MMTLabels1.Visible = False
                Me.MMTLongueurs1.Visible = False
                Me.MMTOuvre1.Visible = False
                Me.MMTRenomme1.Visible = False

        End Select
    End Sub

    ''' <summary>
    ''' Passed straight to the rename panel.
    ''' </summary>
    Public WriteOnly Property ListeVariablesRequises() As String
        Set(ByVal value As String)
            Me.MMTRenomme1.ListeVariablesRequises = value
        End Set
    End Property

    ''' <summary>
    ''' Shared by three panels. Only the open, rename and output-table steps change the bar; on the
    ''' other steps the event has no effect.
    ''' </summary>
    Private Sub NotOKForSuivant() Handles MMTRenomme1.NotOKForSuivant, TableMMT1.NotOKForSuivant, MMTOuvre1.NotOKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
            Case EtapeEnum.RenommeVariables
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentOK
            Case EtapeEnum.TableMMT
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinKO
        End Select
    End Sub

    ''' <summary>
    ''' The mirror of NotOKForSuivant for the same three steps; on the last step it enables Fin.
    ''' </summary>
    Private Sub OKForSuivant() Handles MMTRenomme1.OKForSuivant, TableMMT1.OKForSuivant, MMTOuvre1.OKForSuivant
        Select Case Etape
            Case EtapeEnum.OuvreMMT
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentKO
            Case EtapeEnum.RenommeVariables
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantOKPrecedentOK
            Case EtapeEnum.TableMMT
                Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinOK
        End Select
    End Sub
    ''' <summary>
    ''' Setting DialogResult on a modal form closes it with Cancel.
    ''' </summary>
    Private Sub ExcelBoutons1_OKFermer() Handles ExcelBoutons1.OKFermer
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    ''' <summary>
    ''' Compiles the generated text first, shows it as well if the Genere box is checked, then
    ''' closes the dialog with OK.
    ''' </summary>
    Private Sub ExcelBoutons1_OKFin() Handles ExcelBoutons1.OKFin
        Dim pPgm As String = GetSyntaxe()
        If pPgm <> Nothing Then
            RaiseEvent Compile(pPgm, False, False)
            If Me.ExcelBoutons1.Genere.Checked = True Then
                RaiseEvent AffichePGM(pPgm)
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Output is a dated comment line, then "Proc ATTRIBUTS2", the source table as library.name
    ''' taken from the file path, the output table typed on the last step, one fragment per panel
    ''' (labels, formats, lengths, renames) and "Finproc".
    ''' </summary>
    Public Function GetSyntaxe() As String
        Dim strMsg As String
        strMsg = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
        strMsg &= "Proc ATTRIBUTS2 ;" & vbCrLf & _
                    "  Table '" & Fonctions.Get_Librairie_Dot_Nom_FromFile(Me.MMTOuvre1.Fichier) & "' ;" & vbCrLf & _
                    "  TabOut '" & Me.TableMMT1.Nom.Text & "' ;" & vbCrLf
        strMsg &= Me.MMTLabels1.Syntaxe2
        strMsg &= Me.MMTFormats1.Syntaxe2
        strMsg &= Me.MMTLongueurs1.Syntaxe2
        strMsg &= Me.MMTRenomme1.mRenomme.GetSyntaxe2
        strMsg &= "Finproc ;" & vbCrLf
        Return strMsg
    End Function

    ''' <summary>
    ''' Each panel transforms the list produced by the one before, in the same order as the
    ''' generated syntax, so the result reflects all four steps.
    ''' </summary>
    Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
        Dim pVars1 As MyVariables = Me.MMTLabels1.GetNewVariables(Vars)
        Dim pVars2 As MyVariables = Me.MMTFormats1.GetNewVariables(pVars1)
        Dim pVars3 As MyVariables = Me.MMTLongueurs1.GetNewVariables(pVars2)
        Dim pVars4 As MyVariables = Me.MMTRenomme1.mRenomme.GetNewVariables(pVars3)
        Return pVars4
    End Function

    ''' <summary>
    ''' Précédent is disabled on step 1, so Etape does not go below 0. Panels keep the variables
    ''' they already hold.
    ''' </summary>
    Private Sub ExcelBoutons1_OKPrecedent() Handles ExcelBoutons1.OKPrecedent
        Etape -= 1
        SetState()
    End Sub

    ''' <summary>
    ''' Each branch fills the panel of the step being entered, using mVars when given or a fresh
    ''' read of the file otherwise, then Etape moves on.
    ''' </summary>
    Private Sub ExcelBoutons1_OKSuivant() Handles ExcelBoutons1.OKSuivant
        If Etape = EtapeEnum.OuvreMMT Then
            Try
                If Not mVars Is Nothing Then
                    Me.MMTLabels1.Variables = mVars
                Else
                    Dim t As New MyTable()
                    t.Fichier = Me.MMTOuvre1.Fichier
                    Me.MMTLabels1.Variables = t.VariablesAttributs()
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Avertissement")
                ' Cancels the increment below: Etape 0 becomes -1 and then 0 again, so the wizard
                ' stays on the open-file step.
                Etape -= 1
            End Try
        ElseIf Etape = EtapeEnum.LabelsVariables Then
            If Not mVars Is Nothing Then
                Me.MMTFormats1.Variables = mVars
            Else
                Dim t As New MyTable()
                t.Fichier = Me.MMTOuvre1.Fichier
                Me.MMTFormats1.Variables = t.VariablesAttributs()
            End If
        ElseIf Etape = EtapeEnum.FormatsVariables Then
            If Not mVars Is Nothing Then
                Me.MMTLongueurs1.Variables = mVars
            Else
                Dim t As New MyTable()
                t.Fichier = Me.MMTOuvre1.Fichier
                Me.MMTLongueurs1.Variables = t.VariablesAttributs()
            End If
        ElseIf Etape = EtapeEnum.LongueurVariables Then
            If Not mVars Is Nothing Then
                Me.MMTRenomme1.Variables = mVars
            Else
                Dim t As New MyTable()
                t.Fichier = Me.MMTOuvre1.Fichier
                Me.MMTRenomme1.Variables = t.VariablesAttributs()
            End If
        ElseIf Etape = EtapeEnum.RenommeVariables Then

        End If
        Etape += 1
        SetState()
    End Sub
End Class
