' A six-step wizard form: it opens a SELRAZO table file, walks through pages for the labels,
' formats, lengths and renames of its variables, then a target table page, and finally builds a
' "Proc ATTRIBUTS2" script from those pages. Etape holds the current step. The button bar's
' Suivant and Précédent handlers move it by one and call SetState, which sizes the form to the
' active page, centres that page, shows only it and sets the button bar state. Before each
' advance, the page of the next step receives its variables, either from the list given to the
' constructor or by reading the table file again. On Fin, the script goes out through Compile, and
' also through AffichePGM when Genere is checked, and the dialog closes with OK.
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Editeur

Partial Public Class AssistMMT
  Inherits MyToolBoxStyle

  ''' <summary>
  ''' Compile is raised only from the Fin handler, always with Silent and Forced set to False.
  ''' </summary>
  Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
  Public Event AffichePGM(ByVal Code As String)

#Region " Windows Form Designer generated code "

	''' <summary>
	''' Etape moves by adding or subtracting one, so the member order is the wizard order. The title
	''' shows Etape + 1 over TableMMT + 1, so the first step reads "étape 1 / 6".
	''' </summary>
	Private Enum EtapeEnum
		OuvreMMT
		LabelsVariables
		FormatsVariables
		LongueurVariables
		RenommeVariables
		TableMMT
	End Enum
	Private Etape As EtapeEnum = EtapeEnum.OuvreMMT
	Public Sub New()
		MyBase.New()
		InitializeComponent()
	End Sub
  ''' <summary>
  ''' Calling the Suivant handler directly opens the form already on the labels step. If reading the
  ''' file fails, Etape goes 0 to -1 in the catch and back to 0 at the increment, so the form stays
  ''' on the opening step.
  ''' </summary>
  Public Sub New(ByVal Path As String)
		MyBase.New()
    InitializeComponent()
    Me.MMTOuvre1.Fichier = Path
    Me.ExcelBoutons1_OKSuivant()
  End Sub
	''' <summary>
	''' Because mVars is set, every later advance reuses Vs instead of reading the file. The lengths
	''' page is the only one that gets Vs later, when the wizard leaves the formats step.
	''' </summary>
	Public Sub New(ByVal Path As String, ByVal Vs As MyVariables)
		MyBase.New()
		InitializeComponent()
		Me.MMTOuvre1.Fichier = Path
		mVars = Vs
    Me.MMTLabels1.Variables = Vs
    Me.MMTFormats1.Variables = Vs
    Me.MMTRenomme1.Variables = Vs
    Me.ExcelBoutons1_OKSuivant()
	End Sub

#End Region

	''' <summary>
	''' When this is Nothing, each advance builds a new MyTable from the chosen file to obtain the
	''' variables.
	''' </summary>
	Private mVars As MyVariables

	''' <summary>
	''' SetState may already have run from a constructor; running it again here lays out the form
	''' after loading.
	''' </summary>
	Private Sub AssistMMTRenomme_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Me.TableMMT1.ExtensionFichier = "selrazo"
		SetState()
	End Sub

	Private Sub SetState()
		Me.Text = "Attributs de table : étape " & (Etape + 1).ToString & " / " & (EtapeEnum.TableMMT + 1).ToString
		Select Case Etape
			Case EtapeEnum.OuvreMMT
				' Every step sizes the form to the page height plus the button bar plus a 20-pixel
				' margin. It centres the page horizontally: a 600-wide form with a 500-wide page
				' gives Left = 50.
				Me.Height = Me.MMTOuvre1.Height + Me.ExcelBoutons1.Height + 20
        Me.MMTOuvre1.Left = CInt((Me.Width - Me.MMTOuvre1.Width) / 2)
				Me.MMTOuvre1.Top = 0
        ' Next is enabled only for a SELRAZO table file. Previous stays disabled on the first
        ' step, which keeps Etape from going below zero.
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
        ' The Suivant button of the rename step depends on the message from the rename object;
        ' only a Nothing message enables it.
        Dim Message As String = Me.MMTRenomme1.mRenomme.IsOKForSuivant
        If Message = Nothing Then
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
        ' The last step always starts with Fin disabled, until TableMMT1 raises OKForSuivant.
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
  ''' This value is passed on only to the rename page.
  ''' </summary>
  Public WriteOnly Property ListeVariablesRequises() As String
    Set(ByVal Value As String)
      Me.MMTRenomme1.ListeVariablesRequises = Value
    End Set
  End Property

#Region " Evènements Excel Boutons "

  ''' <summary>
  ''' Pages report a change in validity. Only the opening, rename and table steps react, with the
  ''' same bar states that SetState uses for them. Events raised during the other steps change
  ''' nothing.
  ''' </summary>
  Private Sub NotOKForSuivant() Handles MMTRenomme1.NotOKForSuivant, MMTOuvre1.NotOKForSuivant, TableMMT1.NotOKForSuivant
    Select Case Etape
      Case EtapeEnum.OuvreMMT
        Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentKO
      Case EtapeEnum.RenommeVariables
        Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.SuivantKOPrecedentOK
      Case EtapeEnum.TableMMT
        Me.ExcelBoutons1.State = EXCELBoutons.TypeDeBarre.PrecedentOKFinKO
    End Select
  End Sub
  Private Sub OKForSuivant() Handles MMTRenomme1.OKForSuivant, MMTOuvre1.OKForSuivant, TableMMT1.OKForSuivant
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
  ''' Closing produces no script and returns Cancel.
  ''' </summary>
  Private Sub ExcelBoutons1_OKFermer() Handles ExcelBoutons1.OKFermer
		Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
	End Sub
	Private Sub ExcelBoutons1_OKFin() Handles ExcelBoutons1.OKFin
    Dim Code As String = Me.GetSyntaxe()
		If Code <> Nothing Then
      ' Compile is raised before DialogResult is set, so its handlers run while the form is still
      ' open.
      RaiseEvent Compile(Code, False, False)
			If Me.ExcelBoutons1.Genere.Checked Then
        RaiseEvent AffichePGM(Code)
			End If
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
		End If
  End Sub

  ''' <summary>
  ''' Builds the script as a header line with the current date and time, the Proc line, a Table line
  ''' naming the opened file in library.name form, and a TabOut line taken from the name field. The
  ''' labels, formats, lengths and renames statements follow in that order, then Finproc.
  ''' </summary>
  Public Function GetSyntaxe() As String
    Dim Code As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & System.Environment.NewLine & System.Environment.NewLine
    Code &= "Proc ATTRIBUTS2 ;" & System.Environment.NewLine
    Code &= "  Table '" & Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Me.MMTOuvre1.Fichier) & "' ;" & System.Environment.NewLine
    Code &= "  TabOut '" & Me.TableMMT1.Nom.Text & "' ;" & System.Environment.NewLine
    Code &= Me.MMTLabels1.Syntaxe2
    Code &= Me.MMTFormats1.Syntaxe2
    Code &= Me.MMTLongueurs1.Syntaxe2
    Code &= Me.MMTRenomme1.mRenomme.GetSyntaxe2
    Code &= "Finproc ;" & System.Environment.NewLine
    Return Code
  End Function
	''' <summary>
	''' Each page takes the result of the previous one, so renames are applied last, on top of the
	''' label, format and length changes.
	''' </summary>
	Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
    Dim Vs As MyVariables = Me.MMTLabels1.GetNewVariables(Vars)
    Vs = Me.MMTFormats1.GetNewVariables(Vs)
    Vs = Me.MMTLongueurs1.GetNewVariables(Vs)
    Vs = Me.MMTRenomme1.mRenomme.GetNewVariables(Vs)
		Return Vs
	End Function

  ''' <summary>
  ''' There is no lower-bound check here, because SetState disables Précédent on the first step.
  ''' </summary>
  Private Sub ExcelBoutons1_OKPrecedent() Handles ExcelBoutons1.OKPrecedent
    Etape -= 1
    SetState()
  End Sub
  Private Sub ExcelBoutons1_OKSuivant() Handles ExcelBoutons1.OKSuivant
    ' Each branch loads the page of the step being entered before Etape is incremented. Only the
    ' first branch catches errors; the other branches let an exception from reading the file
    ' propagate.
    If Etape = EtapeEnum.OuvreMMT Then
      Try
        If Not mVars Is Nothing Then
          Me.MMTLabels1.Variables = mVars
        Else
          ' A new MyTable is built from the chosen file at each advance, so the file is read again
          ' every time.
          Dim M As New MyTable
          M.Fichier = Me.MMTOuvre1.Fichier
          Dim VS As Selrazo.Parseur.MyVariables = M.VariablesAttributs
          Me.MMTLabels1.Variables = VS
        End If
      Catch ex As Exception
        Selrazo.Config.Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
        Etape -= 1
      End Try
    ElseIf Etape = EtapeEnum.LabelsVariables Then
      If Not mVars Is Nothing Then
        Me.MMTFormats1.Variables = mVars
      Else
        Dim M As New MyTable
        M.Fichier = Me.MMTOuvre1.Fichier
        Dim VS As Selrazo.Parseur.MyVariables = M.VariablesAttributs
        Me.MMTFormats1.Variables = VS
      End If
    ElseIf Etape = EtapeEnum.FormatsVariables Then
      If Not mVars Is Nothing Then
        Me.MMTLongueurs1.Variables = mVars
      Else
        Dim M As New MyTable
        M.Fichier = Me.MMTOuvre1.Fichier
        Dim VS As Selrazo.Parseur.MyVariables = M.VariablesAttributs
        Me.MMTLongueurs1.Variables = VS
      End If
    ElseIf Etape = EtapeEnum.LongueurVariables Then
      If Not mVars Is Nothing Then
        Me.MMTRenomme1.Variables = mVars
      Else
        Dim M As New MyTable
        M.Fichier = Me.MMTOuvre1.Fichier
        Dim VS As Selrazo.Parseur.MyVariables = M.VariablesAttributs
        Me.MMTRenomme1.Variables = VS
      End If
    ElseIf Etape = EtapeEnum.RenommeVariables Then
    End If
    ' Leaving the rename step for the table step needs no loading, so that branch is empty and the
    ' code goes straight to the increment.
    Etape += 1
    SetState()
  End Sub
#End Region

End Class
