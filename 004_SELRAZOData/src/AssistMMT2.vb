' A wizard form that collects attribute edits from six child editors and turns them into script
' text for compilation. Variables come either from the file chosen in MMTOuvre1 or from the
' caller, and SetVariables hands them to every editor. On confirmation, IsValide runs first, then
' GetSyntaxe builds the code. The code goes out through the Compile event, and optionally through
' AffichePGM. GetNewVariables chains the editors in the same order as GetSyntaxe, so each editor
' sees what the previous ones produced.
Imports Selrazo.Windows.Forms
Imports Selrazo.Parseur
Imports Selrazo.Config


Public Class AssistMMT2
  Inherits MyToolBoxStyle


  Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
  Public Event AffichePGM(ByVal Code As String)
  Dim mFicSource As String
  Dim mVars As MyVariables
  ''' <summary>
  ''' The mode decides whether an output table name is required and which file name is written after
  ''' Table and Ouvre.
  ''' </summary>
  Dim mMode As ModeAttributs = ModeAttributs.TableEntreeTableSortie

  Public Enum ModeAttributs
    TableEntreeTableSortie
    TableSortie
    AucuneTable
    AucuneTableSansSortie
  End Enum

  Public Property Variables() As MyVariables
    Get
      Return mVars
    End Get
    Set(ByVal Value As MyVariables)
      mVars = Value.Clone()
    End Set
  End Property
  Public Property Mode() As ModeAttributs
    Get
      Return mMode
    End Get
    Set(ByVal Value As ModeAttributs)
      mMode = Value
    End Set
  End Property

#Region "Construct"
  Sub New()
    MyBase.new()
    InitializeComponent()
  End Sub
  ''' <summary>
  ''' The file is opened at once by calling the OKForSuivant handler directly. The opener is then
  ''' hidden, and the remaining controls and the form shrink by its height.
  ''' </summary>
  Sub New(ByVal Path As String, ByVal Mode As ModeAttributs)
    MyBase.new()
    InitializeComponent()
    mMode = Mode
    MMTOuvre1.Fichier = Path
    MMTOuvre1_OKForSuivant()
    MMTOuvre1.Visible = False
    For Each C As Control In PanelControls.Controls
      C.Top -= MMTOuvre1.Height
    Next
    Height -= MMTOuvre1.Height
  End Sub
  ''' <summary>
  ''' No file is read here. In AucuneTableSansSortie mode, the given path becomes the source name
  ''' used by GetSyntaxe. mVars takes Vs directly, not through the Variables setter, so Clone is not
  ''' called.
  ''' </summary>
  Sub New(ByVal Path As String, ByVal Vs As MyVariables, ByVal Mode As ModeAttributs)
    MyBase.new()
    InitializeComponent()
    mMode = Mode
    If mMode = ModeAttributs.AucuneTableSansSortie Then
      TableMMT1.Visible = False
      mFicSource = Path
    End If

    MMTOuvre1.Visible = False
    For Each C As Control In PanelControls.Controls
      C.Top -= MMTOuvre1.Height
    Next
    Height -= MMTOuvre1.Height
    mVars = Vs
    SetVariables()
  End Sub
#End Region


#Region "Validation de l'assistant"

#Region "Validation de l'assistant"
  ''' <summary>
  ''' The dated header is always present. The Proc ATTRIBUTS2 block is added only when at least one
  ''' editor returns a fragment, and the fragments keep the fixed order below.
  ''' </summary>
  Public Function GetSyntaxe() As String
    Dim rtn As String
    Dim Rtn1 As String = "$ Code généré le " & Now.ToLongDateString() & " à " & Now.ToShortTimeString() & " ;" & vbNewLine & vbNewLine

    rtn = ""
    rtn &= MmtSupprime1.Syntaxe2
    rtn &= MMTLabels1.Syntaxe2
    rtn &= MMTFormats1.Syntaxe2
    rtn &= MMTLongueurs1.Syntaxe2
    rtn &= MMTRenomme1.mRenomme.GetSyntaxe2
    rtn &= MmtAjouter1.SyntaxeATTRIBUTS

    If rtn <> "" Then
      Rtn1 &= "Proc ATTRIBUTS2 ;" & vbNewLine
      If mMode = ModeAttributs.AucuneTableSansSortie Then
        Rtn1 &= "  Table '" & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSource) & "' ;" & vbNewLine
      Else
        Rtn1 &= "  Table '" & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(MMTOuvre1.Fichier) & "' ;" & vbNewLine
      End If
      ' TabOut is written only when an output name was typed and the mode uses an output table.
      If mMode <> ModeAttributs.AucuneTableSansSortie AndAlso TableMMT1.Nom.Text <> "" Then Rtn1 &= "  TabOut '" & TableMMT1.Nom.Text & "' ;" & vbNewLine
      Rtn1 &= rtn
      Rtn1 &= "Finproc ;" & vbNewLine
    End If

    ' Additions that carry code go in a separate Tab/Fintab block. For example, with an output
    ' table named T and a non-empty Proc block, Tab T opens T, the table that the proc writes.
    Dim Rtn2 As String = MmtAjouter1.SyntaxeAvecCode
    If Rtn2 <> "" Then
      If mMode = ModeAttributs.AucuneTableSansSortie Then
        Rtn1 &= "Tab " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSource) & " ;" & vbNewLine
        Rtn1 &= "  Ouvre " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSource) & " ;" & vbNewLine
      ElseIf rtn <> "" Then
        Rtn1 &= "Tab " & TableMMT1.Nom.Text & " ;" & vbNewLine
        Rtn1 &= "  Ouvre " & TableMMT1.Nom.Text & " ;" & vbNewLine
      Else
        Rtn1 &= "Tab " & TableMMT1.Nom.Text & " ;" & vbNewLine
        Rtn1 &= "  Ouvre " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSource) & " ;" & vbNewLine
      End If
      Rtn1 &= Rtn2
      Rtn1 &= "Fintab ;" & vbNewLine
    End If

    Return Rtn1
  End Function
  ''' <summary>
  ''' Each editor takes the previous editor's result, so the order must match GetSyntaxe.
  ''' </summary>
  Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
    Dim rtn As MyVariables
    rtn = MmtSupprime1.GetNewVariables(Vars)
    rtn = MMTLabels1.GetNewVariables(rtn)
    rtn = MMTFormats1.GetNewVariables(rtn)
    rtn = MMTLongueurs1.GetNewVariables(rtn)
    rtn = MMTRenomme1.mRenomme.GetNewVariables(rtn)
    rtn = MmtAjouter1.GetNewVariables(rtn)
    Return rtn
  End Function
#End Region

  Private Sub AssistMMT2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    TableMMT1.ExtensionFichier = "selrazo"
  End Sub

#End Region

  ''' <summary>
  ''' All six editors receive the same mVars object. Only three of them have their pending
  ''' modifications reset.
  ''' </summary>
  Private Sub SetVariables()
    MmtSupprime1.Variables = mVars
    MmtAjouter1.Variables = mVars
    MMTFormats1.Variables = mVars
    MMTLabels1.Variables = mVars
    MMTLongueurs1.Variables = mVars
    MMTRenomme1.Variables = mVars
    MMTRenomme1.ClearModif()
    MmtSupprime1.ClearModif()
    MmtAjouter1.ClearModif()
  End Sub
  ''' <summary>
  ''' Runs when the opener signals a chosen file. It reads that file's attribute variables and
  ''' redistributes them to the editors.
  ''' </summary>
  Private Sub MMTOuvre1_OKForSuivant() Handles MMTOuvre1.OKForSuivant
    Dim TSelrazo As MyTable
    TSelrazo = New MyTable()
    TSelrazo.Fichier = MMTOuvre1.Fichier
    mVars = TSelrazo.VariablesAttributs()
    SetVariables()
  End Sub

  ''' <summary>
  ''' Compile is raised as not silent and not forced. Setting DialogResult closes the form when it
  ''' is shown as a dialog.
  ''' </summary>
  Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
    If IsValide() = False Then Exit Sub
    Dim Code As String = GetSyntaxe()
    If Code = Nothing Then Exit Sub
    RaiseEvent Compile(Code, False, False)
    If IsSyntaxe.Checked Then
      RaiseEvent AffichePGM(Code)
    End If
    DialogResult = System.Windows.Forms.DialogResult.OK
  End Sub

  Private Sub Fermer_Click(sender As System.Object, e As System.EventArgs) Handles Fermer.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
  End Sub
  Private Function IsValide() As Boolean
    If mVars Is Nothing Then
      Déclarations.LANGMESSAGES.GetAvertissement("Data.25")
      Return False
    End If
    ' A plain And evaluates all three tests. The output name is required except in the two modes
    ' without a table.
    If mMode <> ModeAttributs.AucuneTable And mMode <> ModeAttributs.AucuneTableSansSortie And TableMMT1.Nom.Text = "" Then
      Déclarations.LANGMESSAGES.GetAvertissement("Data.22")
      Return False
    End If
    Return True
  End Function
End Class
