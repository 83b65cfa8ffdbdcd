' A form control where the user picks a grouping variable and a set of analysed variables from a
' table file, then turns those choices into the text of a STAT procedure. Setting Fichier loads
' the table, and its variable list goes to Variables, whose setter clears earlier choices and
' refills both list views. The click handlers and SetIndexID/SetIndexValeur move variables between
' Vars, VarsAdd and VClass, rebuilding the views after each change. GetSyntaxe reads that shared
' state plus the checked options, and returns an empty string until a grouping variable exists.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Parseur
Imports Selrazo.Data

Namespace Formes.Tableaux
Public Class MyStatDesc

  Dim mFile As String
  Dim Ta As MyTable
  Dim LVSup As String

  Public Sub New()
    ' Cette ligne d'appel de la méthode est requise par le Concepteur.
    InitializeComponent()

    ' The style must be enabled first; WinForms rejects a transparent BackColor on a control that
    ' does not support it.
    Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
    Me.BackColor = Color.Transparent

    ' Ajoutez une initialisation quelconque après l'appel InitializeComponents().

  End Sub

  Sub MyStatDesc_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

  End Sub

#Region "Variables"
  ''' <summary>
  ''' Vars feeds ListVar and VarsAdd feeds LVAL; SetIndexID removes the grouping variable from Vars,
  ''' so Vars is not always the table's full list.
  ''' </summary>
  Dim Vars As MyVariables
  Dim VarsAdd As MyVariables

  Dim VClass As MyVariable

  Friend ReadOnly Property VarID() As MyVariable
    Get
      Return VClass
    End Get
  End Property


  Friend ReadOnly Property VariablesValeur() As MyVariables
    Get
      Return VarsAdd
    End Get
  End Property

  Friend Property Variables() As MyVariables
    Get
      Return Vars
    End Get
    Set(ByVal value As MyVariables)
      Vars = value

      ' A fresh VarsAdd and a cleared VClass drop choices made for the previous table, so
      ' GetSyntaxe cannot emit names from it.
      VarsAdd = New MyVariables
      VClass = Nothing
      ListeVariables()
    End Set
  End Property

#End Region

  Public Property Fichier() As String
    Get
      Return mFile
    End Get
    Set(ByVal Value As String)
      ' In VB this comparison is true for both Nothing and "", so either leaves the current file
      ' untouched.
      If Value = vbNullString Then Exit Property
      mFile = Value

      ' A path that does not exist is still kept in mFile, which GetSyntaxe uses for the Table
      ' name, but no variables are loaded.
      If System.IO.File.Exists(mFile) Then
        Ta = New MyTable()
        Ta.Fichier = Value
        Me.Variables = Ta.VariablesAttributs
        If Vars IsNot Nothing Then _
          ListeVariables()
      End If

    End Set
  End Property

  Private Function ListeVariables()
    ListeVariables(ListVar, Vars)
    ListeVariables(LVAL, VarsAdd)
  End Function

  Private Function ListeVariables(ByVal LView As Windows.Forms.ListView, ByVal Vs As MyVariables)
    ' Columns are cleared and re-added on every call so repeated refreshes do not stack duplicate
    ' headers; Vs must not be Nothing or Vs.Count throws.
    LView.Columns.Clear()
    LView.BeginUpdate()
    LView.Items.Clear()

    LView.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
    LView.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
    LView.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
    LView.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

    Dim i As Integer
    Dim V As MyVariable
    Dim C As ListViewItem
    Dim St As String
    Dim T As String

    For i = 0 To Vs.Count - 1
      St = Vs(i).Nom
      C = New ListViewItem(St)
      T = Vs(i).mType.ToString
      C.SubItems.Add(T)
      C.SubItems.Add(Vs(i).mFormat)
      C.SubItems.Add(Vs(i).Label)
      ' Image 0 marks numeric variables, image 1 all others.
      If MyVariable.IsTypeNumeric(Vs(i).mType) Then
        LView.Items.Add(C).ImageIndex = 0
      Else
        LView.Items.Add(C).ImageIndex = 1
      End If
    Next i
    LView.EndUpdate()

  End Function


  ''' <summary>
  ''' St is ByRef, so the caller's string grows; St "A" with Code "B" becomes "AB" plus a newline.
  ''' </summary>
  Public Function AddCode(ByRef St As String, ByVal Code As String)
    St = St & Code & vbNewLine
  End Function


  Public Function GetSyntaxe(ByVal FileOut As String) As String

    If VClass Is Nothing Then Return ""

    Dim msg As String
    Dim Vr As MyVariable
    Dim C As ListViewItem
    Dim St As String
    Dim i As Integer
    Dim j As Integer

    msg = "" & _
            "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbNewLine & _
      vbNewLine
    AddCode(msg, "Proc STAT ;")

    AddCode(msg, "  Table " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFile) & " ;")
    AddCode(msg, "  Class " & VClass.Nom & " ;")

    St = "  Var"
    ' With VarsAdd empty this still writes "  Var ;".
    For i = 0 To VarsAdd.Count - 1
      Vr = VarsAdd(i)
      St = St & " " & Vr.Nom
    Next i
    AddCode(msg, St & " ;")

    Dim MetF As String = ""
    ' The ElseIf chain emits at most one keyword, the first checked in this order; with none
    ' checked the Fonctions line is left out.
    If N.Checked Then
      MetF = MetF & "N "
    ElseIf SUM.Checked Then
      MetF = MetF & "SUM "
    ElseIf MEAN.Checked Then
      MetF = MetF & "MEAN "
    ElseIf MIN.Checked Then
      MetF = MetF & "MIN "
    ElseIf MAX.Checked Then
      MetF = MetF & "MAX "
    ElseIf ET.Checked Then
      MetF = MetF & "STD "
    ElseIf V.Checked Then
      MetF = MetF & "VAR "
    ElseIf SKEW.Checked Then
      MetF = MetF & "SKEWNESS "
    ElseIf KURT.Checked Then
      MetF = MetF & "KURTOSIS "
    End If
    If MetF <> "" Then _
      AddCode(msg, "  Fonctions " & MetF & ";")

    If Q.Checked And LQ.Text <> "" Then
      ' A quantile such as "abc" fails IsNumeric and is skipped without notice.
      If IsNumeric(LQ.Text) Then
        AddCode(msg, "  Quantile " & LQ.Text & " ;")
      End If
    End If


    AddCode(msg, "  TabOut " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(FileOut) & " ;")
    AddCode(msg, "FinProc ;")

    ' The second block opens the output table, e.g. prefix "M_" with variable AGE gives "M_AGE =
    ' AGE ;" and later "Drop AGE _FONCTION_ ;"; with no prefix only "Drop _FONCTION_ ;" is
    ' written.
    AddCode(msg, "  Tab " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(FileOut) & " ;")
    AddCode(msg, "    Ouvre " & Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(FileOut) & " ;")
    St = ""
    ' The emptiness test and the new names both use the trimmed prefix.
    If Prefix.Text.Trim <> "" Then
      For i = 0 To VarsAdd.Count - 1
        Vr = VarsAdd(i)
        AddCode(msg, Prefix.Text.Trim & Vr.Nom & " = " & Vr.Nom & " ;")
        St = St & " " & Vr.Nom
      Next i
    End If
    AddCode(msg, "Drop" & St & " _FONCTION_ ;")

    AddCode(msg, "Fintab ;")

    Return msg
  End Function

  ''' <summary>
  ''' Index points into Vars; the previous grouping variable goes back into Vars and the new one is
  ''' taken out, so ListVar never offers it for analysis.
  ''' </summary>
  Friend Sub SetIndexID(ByVal Index As Integer)
    Dim V As MyVariable
    V = Variables(Index)
    If V IsNot Nothing Then
      TID.Text = V.Nom
      If VClass IsNot Nothing AndAlso Not Vars.VariableExiste(VClass.Nom) Then Vars.Add(VClass)
      VClass = V
      Vars.Remove(VClass.Nom)
      ListeVariables()
    End If
  End Sub

  ''' <summary>
  ''' A variable already in VarsAdd is ignored; a type C variable also forces the N option, the only
  ''' function allowed for it.
  ''' </summary>
  Friend Sub SetIndexValeur(ByVal Index As Integer)
    Dim V As MyVariable
    V = Variables(Index)
    If V IsNot Nothing Then
      If Not VarsAdd.VariableExiste(V.Nom) Then
        VarsAdd.Add(V)
        ListeVariables()
        If V.mType = MyVariable.TypeDeVariable.C Then
          MsgBox("La variable étant de type caractère (C)," & vbNewLine & _
                 "la seule fonction possible pour les statistiques descriptives est N", MsgBoxStyle.Information, "Statistiques descriptives")
          N.Checked = True
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' Each selected item overwrites VClass, so the last selected wins; unlike SetIndexID, the choice
  ''' stays in Vars, and the first computed variable met aborts the whole handler.
  ''' </summary>
  Private Sub AddID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddID.Click
    Dim i As Integer
    Dim L As ListViewItem
    For i = 0 To ListVar.Items.Count - 1
      L = ListVar.Items(i)
      If L.Selected Then
        If VarsAdd.VariableExiste(L.Text) Then
          MsgBox("Vous ne pouvez choisir comme variable de regroupement une variable calculée", MsgBoxStyle.Information, "Aggrégation")
          Exit Sub
        End If
        TID.Text = L.Text
        VClass = Vars.Variable(L.Text)
      End If
    Next i
  End Sub


  ''' <summary>
  ''' Exit For at the grouping variable stops the scan, but variables added before it stay in
  ''' VarsAdd and are still listed, because Ajout is already True.
  ''' </summary>
  Private Sub AddValeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddValeur.Click
    Dim i As Integer
    Dim L As ListViewItem
    Dim V As MyVariable
    Dim Ajout As Boolean = False
    For i = 0 To ListVar.Items.Count - 1
      L = ListVar.Items(i)
      If L.Selected Then
        If Vars.VariableExiste(L.Text) Then
          V = Vars.Variable(L.Text)
          If VClass IsNot Nothing Then
            If VClass.Nom = V.Nom Then
              MsgBox("Vous ne pouvez pas calculer de statistiques sur la variable de regroupement", MsgBoxStyle.Information, "Aggrégation")
              Exit For
            End If
          End If
          If Not VarsAdd.VariableExiste(V.Nom) Then
            VarsAdd.Add(V)
            If Not MyVariable.IsTypeNumeric(V.mType) Then
              MsgBox("La variable étant de type caractère (C)," & vbNewLine & _
                     "la seule fonction possible pour les statistiques descriptives est N", MsgBoxStyle.Information, "Statistiques descriptives")
              N.Checked = True
            End If
            ' ListVar is rebuilt once after the loop, since a rebuild clears its selection.
            Ajout = True
          End If
        End If
      End If
    Next i
    If Ajout Then ListeVariables()
  End Sub

  ''' <summary>
  ''' Only the first selected LVAL item is removed, since the loop exits after one removal and
  ''' refresh.
  ''' </summary>
  Private Sub RemoveValeur_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    Dim i As Integer
    Dim L As ListViewItem
    Dim V As MyVariable
    For i = 0 To LVAL.Items.Count - 1
      L = LVAL.Items(i)
      If L.Selected Then
        If VarsAdd.VariableExiste(L.Text) Then
          V = VarsAdd.Variable(L.Text)
          VarsAdd.Remove(L.Text)
          ListeVariables()
          Exit For
        End If
      End If
    Next i
  End Sub
End Class
End Namespace
