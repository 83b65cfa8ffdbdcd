' Lets the user define new variables on top of an existing set and turns them into script text.
' The existing variables, given through Variables, are listed in ListVar. The additions live in
' mAdd and are listed in LAdd, while mSyntaxe maps each added name, upper-cased, to an optional
' expression entered in the AjouterVariable dialog. Variables must be assigned before the add
' button is used, because the dialog and the duplicate check both read Vs. Callers then read
' SyntaxeAvecCode and SyntaxeATTRIBUTS or merge the additions through GetNewVariables, and
' ClearModif empties mAdd and mSyntaxe.
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

Public Class MMTAjouter
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Existing variables, shown in ListVar and used to reject added names that already exist
    ''' there.
    ''' </summary>
    Private Vs As MyVariables
    ''' <summary>
    ''' Variables added in this control, in the order they were entered; this order is kept in both
    ''' generated texts.
    ''' </summary>
    Friend mAdd As MyVariables = New MyVariables
    ''' <summary>
    ''' Expression text per added variable, keyed by upper-cased name so lookups ignore case; an
    ''' empty string means no expression.
    ''' </summary>
    Private mSyntaxe As Hashtable = New Hashtable

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' The style has to be enabled before a transparent BackColor is assigned, otherwise
        ' WinForms rejects the color.
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        Me.BackColor = System.Drawing.Color.Transparent
        ' Insertion order fixes the image indexes used by both lists: 0 for numeric types, 1 for
        ' character type.
        IL1.Images.Clear()
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("VariableAnalyse", True, New RectangleF(0, 0, 16, 16)))

    End Sub
	 Friend Property Variables() As MyVariables
        Get
            Return Me.Vs
        End Get
        Set(ByVal value As MyVariables)
            Me.Vs = value
            ' Assigning a new set rebuilds ListVar and, through it, LAdd.
            Me.ListeVariables()
        End Set
    End Property

    Public ReadOnly Property SyntaxeAvecCode() As String
        Get
            Dim Rep As String = ""
            If mAdd.Count > 0 Then
                For i As Integer = 0 To mAdd.Count - 1
                    ' Only additions with a non-empty expression are written here. For example, a
                    ' character variable NOM of length 20 with expression X yields "Length NOM =
                    ' 20 ;", a Label line and "NOM = X ;", while other types get Declare and
                    ' Format lines instead of Length.
                    If mSyntaxe.Contains(mAdd(i).Nom.ToUpper) AndAlso mSyntaxe(mAdd(i).Nom.ToUpper) <> "" Then
                        If mAdd(i).mType = MyVariable.TypeDeVariable.C Then
                            Rep &= "  Length " & mAdd(i).Nom & " = " & mAdd(i).Longueur.ToString & " ;" & vbCrLf
                            Rep &= "  Label = '" & MyCodeFonctions.SetEchappement(mAdd(i).Label) & "' ;" & vbCrLf
                            Rep &= "  " & mAdd(i).Nom & " = " & CStr(mSyntaxe(mAdd(i).Nom.ToUpper)) & " ;" & vbCrLf

                        Else
                            Rep &= "  Declare " & mAdd(i).Nom & " " & mAdd(i).mType.ToString & " ;" & vbCrLf
                            Rep &= "  Format " & mAdd(i).Nom & " = " & mAdd(i).mFormat & " ;" & vbCrLf
                            Rep &= "  Label = '" & MyCodeFonctions.SetEchappement(mAdd(i).Label) & "' ;" & vbCrLf
                            Rep &= "  " & mAdd(i).Nom & " = " & CStr(mSyntaxe(mAdd(i).Nom.ToUpper)) & " ;" & vbCrLf
                        End If
                    End If
                Next
            End If
            Return Rep
        End Get
    End Property

    Public ReadOnly Property SyntaxeATTRIBUTS() As String
        Get
            Dim Rep As String = ""
            Dim b As Boolean

            If mAdd.Count > 0 Then
                For i As Integer = 0 To mAdd.Count - 1
                    ' b stays True only when there is no expression, so each added variable
                    ' appears in exactly one of SyntaxeAvecCode and SyntaxeATTRIBUTS.
                    b = True
                    If mSyntaxe.Contains(mAdd(i).Nom.ToUpper) AndAlso mSyntaxe(mAdd(i).Nom.ToUpper) <> "" Then
                        b = False
                    End If
                    If b Then
                        If mAdd(i).mType = MyVariable.TypeDeVariable.C Then
                            Rep &= "  Ajouter Nom = '" & mAdd(i).Nom & "' Type = " & mAdd(i).mType.ToString & " Longueur = " & mAdd(i).Longueur.ToString & " Label = '" & MyCodeFonctions.SetEchappement(mAdd(i).Label) & "' ValeurDefaut = '" & MyCodeFonctions.SetEchappement(mAdd(i).Valeur) & "' ;" & vbCrLf
                        Else
                            ' Reading this property writes 0 into an empty default of a
                            ' non-character variable, so the change stays in mAdd and appears in
                            ' LAdd on the next refresh.
                            If mAdd(i).Valeur = "" Then
                                mAdd(i).Valeur = 0
                            End If
                            Rep &= "  Ajouter Nom = '" & mAdd(i).Nom & "' Type = " & mAdd(i).mType.ToString & " Format = '" & MyCodeFonctions.SetEchappement(mAdd(i).mFormat.ToString) & "' Label = '" & MyCodeFonctions.SetEchappement(mAdd(i).Label) & "' ValeurDefaut = '" & MyCodeFonctions.SetEchappement(mAdd(i).Valeur) & "' ;" & vbCrLf
                        End If
                    End If
                Next
            End If
            Return Rep
        End Get
    End Property

    Public Function GetNewVariables(ByVal Vars As MyVariables) As MyVariables
        ' The additions are appended after the variables already in Vars, in mAdd order.
        Dim Rep As MyVariables = Vars
        For i As Integer = 0 To mAdd.Count - 1
            Rep.Add(mAdd(i))
        Next
        Return Rep
    End Function

#Region "Affichage"

    Private Function ListeVariables()
        '===============Remplissage de la liste deroulante ===============
        Dim lvi As ListViewItem
        Dim toto1, toto, VarName As String
        
		' Columns are rebuilt on each call, so their headers always use the current LANGMESSAGES
		' text.
		ListVar.Columns.Clear()

        ListVar.BeginUpdate()
        ListVar.Items.Clear()

        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)

        For i As Integer = 0 To Vs.Count - 1
            VarName = Vs(i).Nom
            lvi = New ListViewItem(VarName)

            toto = Vs(i).mType.ToString
            lvi.SubItems.Add(toto)
            toto1 = Vs(i).mFormat
            lvi.SubItems.Add(toto1)
            lvi.SubItems.Add(Vs(i).Label)
            ' A row whose type is neither numeric nor "C" is built but never added to the list.
            If MyVariable.IsTypeNumeric(Vs(i).mType) Then
                ListVar.Items.Add(lvi).ImageIndex = 0
            Else
                If toto = "C" Then ListVar.Items.Add(lvi).ImageIndex = 1
            End If
        Next
        ' LAdd is refreshed while ListVar is still inside BeginUpdate, so both lists are filled in
        ' one pass.
        Listes()
        ListVar.EndUpdate()
    End Function

    Private Function Listes()
        Dim VarName As String
        Dim lvi As ListViewItem
        Dim toto1, toto As String
        LAdd.Columns.Clear()
        LAdd.BeginUpdate()
        LAdd.Items.Clear()
		
		LAdd.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Variables"), 100, HorizontalAlignment.Left)
        LAdd.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
        LAdd.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 50, HorizontalAlignment.Left)
        LAdd.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 150, HorizontalAlignment.Left)
        ' LAdd has one more column than ListVar, holding the default value of each addition.
        LAdd.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.ValeursDefaut"), 150, HorizontalAlignment.Left)

        For i As Integer = 0 To mAdd.Count - 1
            VarName = mAdd(i).Nom
            lvi = New ListViewItem(VarName)

            toto = mAdd(i).mType.ToString
            lvi.SubItems.Add(toto)
            toto1 = mAdd(i).mFormat
            lvi.SubItems.Add(toto1)
            lvi.SubItems.Add(mAdd(i).Label)
            lvi.SubItems.Add(mAdd(i).Valeur)
            If MyVariable.IsTypeNumeric(mAdd(i).mType) Then
                LAdd.Items.Add(lvi).ImageIndex = 0
            Else
                If toto = "C" Then LAdd.Items.Add(lvi).ImageIndex = 1
            End If
        Next
        LAdd.EndUpdate()
    End Function

#End Region

#Region "Function bouton"

    Private Sub AddSuppr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddSuppr.Click
        Dim ltmp As AjouterVariable = New AjouterVariable(Me.Vs, False)
        Dim Type As MyVariable.TypeDeVariable
        Dim Vars As MyVariable
        ' Prefills the dialog from the selected additions; when several are selected the last one
        ' found in mAdd wins, and with none selected the dialog opens empty.
        For i As Integer = 0 To LAdd.Items.Count - 1
            If LAdd.Items(i).Selected Then
                If mAdd.VariableExiste(LAdd.Items(i).Text) Then
                    Vars = mAdd.Variable(LAdd.Items(i).Text)
                    ltmp.VType.Text = Vars.mType.ToString
                    ltmp.Nom.Text = Vars.Nom
                    ltmp.F.Text = Vars.mFormat
                    ltmp.Label.Text = Vars.Label
                    ltmp.L.Text = Vars.Longueur.ToString
                    ltmp.Defaut.Text = Vars.Valeur
                    ltmp.Synt.Text = CStr(mSyntaxe(Vars.Nom.ToUpper))
                End If
            End If
        Next
        If ltmp.ShowDialog = DialogResult.OK Then
            ' A name that already exists in Vs is dropped without any message.
            If Not mAdd.VariableExiste(ltmp.Nom.Text) Then
                If Not Vs.VariableExiste(ltmp.Nom.Text) Then
                    Type = MyVariable.GetTypeVariable(ltmp.VType.Text)
                    If MyVariable.IsTypeNumeric(Type) Then
                        mAdd.Add(ltmp.Nom.Text, Type, ltmp.F.Text, ltmp.Label.Text)
                    Else
                        ' Non-numeric types need L.Text convertible by CInt, otherwise an
                        ' InvalidCastException is raised here.
                        mAdd.Add(ltmp.Nom.Text, Type, ltmp.F.Text, ltmp.Label.Text, CInt(ltmp.L.Text))
                    End If
                    If ltmp.HasSyntaxe Then
                        mSyntaxe.Add(ltmp.Nom.Text.ToUpper, ltmp.GetSyntaxe)
                    Else
                        mSyntaxe.Add(ltmp.Nom.Text.ToUpper, "")
                    End If
                    ' The default is set after Add because the Add overloads used here take no
                    ' default value.
                    If mAdd.VariableExiste(ltmp.Nom.Text) Then
                        mAdd.Variable(ltmp.Nom.Text).Valeur = ltmp.Defaut.Text
                    End If
                End If
            Else
                ' Only reached when the name typed matches an existing addition; renaming a
                ' prefilled variable goes through the branch above instead, adding a new entry and
                ' keeping the old one.
                Vars = mAdd.Variable(ltmp.Nom.Text)
                Vars.mType = MyVariable.GetTypeVariable(ltmp.VType.Text)
                Vars.mFormat = ltmp.F.Text
                Vars.Label = ltmp.Label.Text
                ' Length is updated only for character type; for other types the previous length
                ' is kept.
                If Vars.mType = MyVariable.TypeDeVariable.C Then Vars.Longueur = CInt(ltmp.L.Text)
                Vars.Valeur = ltmp.Defaut.Text
                ' The expression is replaced with GetSyntaxe whether or not HasSyntaxe is true.
                mSyntaxe.Item(Vars.Nom.ToUpper) = ltmp.GetSyntaxe
            End If
            Me.Listes()
        End If
    End Sub

    Private Sub DelSuppr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DelSuppr.Click
        ' LAdd rows stay in place until Listes runs, so indexes remain valid while mAdd entries
        ' are removed.
        For i As Integer = 0 To LAdd.Items.Count - 1
            If LAdd.Items(i).Selected Then
                If mAdd.VariableExiste(LAdd.Items(i).Text) Then
                    mAdd.Remove(LAdd.Items(i).Text)
                    ' The upper-cased key matches the keys written in AddSuppr_Click.
                    mSyntaxe.Remove(LAdd.Items(i).Text.ToUpper)
                End If
            End If
        Next
        Me.Listes()
    End Sub
#End Region

    ''' <summary>
    ''' Discards every addition and its expression; Vs and ListVar are left unchanged.
    ''' </summary>
    Friend Sub ClearModif()
        mAdd.Clear()
        mSyntaxe.Clear()
        Me.Listes()

    End Sub
End Class
