' Runs one step of a small data language: program lines are normalized, classified and compiled
' into per-line expression parsers. They then run against rows read from one or more input tables,
' or from a join of two, and the kept variables are written to an output table or added to a
' database table. A caller sets OptionsTableSortie first if needed, then Synthaxe, Tabs or
' DatabaseTable, and then calls Execute. Execute opens the tables, builds the shared variable set,
' applies the declarative lines once, and calls ExecuteSynthaxe for each row, or once per table
' when STOCK lines drive the writing. ExecuteSynthaxe hands IF, SELECT, FOR and WHILE blocks to
' handlers that recurse into sub-ranges. AddLigne applies WHERE and DELETE, fixes the output
' layout and maintains the _N_ counter.
Imports Selrazo.Data
Imports Selrazo.Data.Database
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.MyCodeFonctions
Imports System.IO

Public Class ClasseEtapeData
    Private Parm() As Object
    Private T As New MyTable
    ''' <summary>
    ''' Input tables opened by TabsOpen, used from index 1 upward; index 0 is only filled by
    ''' CopieFicSansDecomp.
    ''' </summary>
    Private TabOld() As MyTable
    ''' <summary>
    ''' Output table; Tabs sets its file, and AddLigne writes rows into it whenever no DatabaseTable
    ''' is set.
    ''' </summary>
    Private TabNew As New MyTable
    ''' <summary>
    ''' When set, rows are added through AddRow instead of being written to TabNew, and the
    ''' PRIMARYKEY and FOREIGNKEY lines take effect.
    ''' </summary>
    Private mDTTable As MyDatabaseTable
    Private TJOIN As New Selrazo.Data.Procedures.ClasseJOIN
    ''' <summary>
    ''' One expression parser per program line, at the same index as Synt; created in Synthaxe and
    ''' given its phrase by InitFormatPhrase.
    ''' </summary>
    Private CalcLigne() As Parseur.ClasseParseur
    Private CalcNew As New Parseur.ClasseParseur
    ''' <summary>
    ''' Parser for the WHERE line chosen by Where; AddLigne evaluates it for each candidate row.
    ''' </summary>
    Private CalcWhereCond As New Parseur.ClasseParseur
    ''' <summary>
    ''' Scratch parser whose phrase is replaced on each use, by SELECT comparisons and by FOR
    ''' bounds.
    ''' </summary>
    Private CalcTemp As New Parseur.ClasseParseur
    Private Lang As New ClasseLangage
    Private Chaine As String
    Private TDeb() As Integer
    Private NVar() As Integer
    ''' <summary>
    ''' Working variable set: input attributes added by VarTab, plus _N_ and the assigned, RETAIN,
    ''' FOR and DECLARE variables created during setup.
    ''' </summary>
    Private Variables As New Parseur.MyVariables
    ''' <summary>
    ''' Program lines as given, plus any lines appended from the output options; the keyword tests
    ''' read these raw lines.
    ''' </summary>
    Private Synt() As String
    Private SyntType() As String
    ''' <summary>
    ''' Same lines with word comparison operators turned into symbols and the spaces around =, &lt;
    ''' and &gt; removed; the parsing passes read these.
    ''' </summary>
    Private SyntValue() As String
    ''' <summary>
    ''' Per-line result of FormatCond, used as the phrase of condition lines.
    ''' </summary>
    Private SyntFormat() As String
    ''' <summary>
    ''' Right-hand side of assignment lines, filled by InitFormatPhrase.
    ''' </summary>
    Private SyntPhrase() As String
    Private SyntLogic() As Boolean
    ''' <summary>
    ''' Kind of each line, filled once by InitFormatTypeSyntaxe and read by the dispatcher and by
    ''' every block-end scan.
    ''' </summary>
    Private SyntTypeSyntaxe() As TypeSyntaxe
    Private ListeRetain As String
    Private TabTriBulle() As Integer
    Private NomTriBulle() As String
    ''' <summary>
    ''' Number of rows stored so far. At 0 the next stored row is treated as the first, which makes
    ''' AddLigne build the layout again.
    ''' </summary>
    Private Passage As Long
    ''' <summary>
    ''' True once AddLigne has built the output layout.
    ''' </summary>
    Private LayoutFait As Boolean
    ''' <summary>
    ''' Index of the WHERE line, or -1 when there is none.
    ''' </summary>
    Private WhereCond As Integer
    ''' <summary>
    ''' ForOK and WhileOK are raised by the loop handlers; while either is set, AddLigne leaves
    ''' variable values in place instead of clearing them after storing a row.
    ''' </summary>
    Private ForOK As Boolean
    ''' <summary>
    ''' Result of the WHERE test for the current row; ExecuteSynthaxe sets it True through its ByRef
    ''' argument before each run, so rows pass when there is no WHERE line.
    ''' </summary>
    Private WhereOK As Boolean
    ''' <summary>
    ''' Set by a DELETE line; AddLigne consumes it and clears it.
    ''' </summary>
    Private DeleteOK As Boolean
    Private WhileOK As Boolean
    ''' <summary>
    ''' Join variables collected by ByVar, separated by spaces and followed by a trailing space.
    ''' </summary>
    Private ByV As String
    ''' <summary>
    ''' Output table options. The Synthaxe setter reads them, so they have to be set before
    ''' Synthaxe.
    ''' </summary>
    Private OpSortie As String
    Private Message As String
    ''' <summary>
    ''' Byte size of one output row over the kept variables, computed together with the layout.
    ''' </summary>
    Private ByteCount As Integer
    ''' <summary>
    ''' Indices into Variables of the kept, non-dropped variables, in output column order.
    ''' </summary>
    Private AKeepIndices As New Config.Index.MyRowIDArray
    ''' <summary>
    ''' For each input table, the position in Variables of each of its attributes, cached when Ligne
    ''' reads the first row.
    ''' </summary>
    Private AArrayVarIndex() As Config.Index.MyRowIDArray
    ''' <summary>
    ''' Progress and warning messages; TabNew's own messages are forwarded here while Execute runs.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)

    ''' <summary>
    ''' Kind of each program line; Normal covers assignments and any line that no keyword test
    ''' recognizes.
    ''' </summary>
    Private Enum TypeSyntaxe
        IsOuvre = 0
        IsKeep
        IsDrop
        IsLength
        IsFormat
        IsLabel
        IsWhere
        IsRetain
        LoopFOR
        LoopWHILE
        LoopIF
        LoopSELECT
        IsMacVar
        IsListeMacVar
        IsStock
        IsDelete
        IsElseIf
        IsElse
        IsEndIF
        IsCase
        IsEndSelect
        IsWend
        IsNext
        IsDeclare
        IsPrimaryKey
        IsForeignKey
        IsDefaultValue
        IsCheckValue
        Normal = 32
    End Enum

    Public Sub New()
    End Sub

    Public WriteOnly Property Tabs() As String
        Set(ByVal Value As String)
            'Par Sécurité on rajoute l'extention .selrazo à la table de sortie
            TabNew.Fichier = RenvoiFichier(Value, ".selrazo", False)
        End Set
    End Property

    ''' <summary>
    ''' Takes text of the form "Ouvre t1 t2 ...". Element 0 is the keyword, so tables start at index
    ''' 1, which matches TabsClose, GetEncoding and the row loop in Execute. ReDim Preserve keeps
    ''' the tables already present while resizing. The temporary join table is not announced because
    ''' Execute has already logged the join.
    ''' </summary>
    Public WriteOnly Property TabsOpen() As String
        Set(ByVal Value As String)
            Dim Tab() As String
            Dim i As Short
            Tab = Split(Value, " ")
            ReDim Preserve TabOld(UBound(Tab))
            ReDim Preserve AArrayVarIndex(UBound(Tab))
            For i = 1 To UBound(Tab)
                If UCase(Tab(i)) <> "TEMP._TEMPJOIN" Then
                    onInfoLog(vbTab & vbTab & "Ouverture de la table " & UCase(Tab(i)))
                End If
                TabOld(i) = New MyTable
                'Par Sécurité on rajoute l'extention .selrazo à la table d'entrée
                TabOld(i).Fichier = RenvoiFichier(Tab(i), ".selrazo", False)
                AArrayVarIndex(i) = New Config.Index.MyRowIDArray()
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Acts only on text starting with BY. The names after it are appended with a trailing space,
    ''' so "BY id date" adds "id date " to ByV. Because it appends, a second assignment adds to the
    ''' earlier names rather than replacing them.
    ''' </summary>
    Public WriteOnly Property ByVar() As String
        Set(ByVal Value As String)
            Dim ByTab() As String
            Dim i As Short
            ByTab = Split(Value, " ")
            If UCase(ByTab(0)) = "BY" Then
                For i = 1 To UBound(ByTab)
                    ByV &= ByTab(i) & " "
                Next i
            End If
        End Set
    End Property

    'OPTIONS D'EXECUTION

    Public WriteOnly Property OptionsTableSortie() As String
        Set(ByVal Value As String)
            OpSortie = Value
        End Set
    End Property

    ''' <summary>
    ''' Copies the lines and gives each its own parser, then appends lines built from
    ''' OptionsTableSortie (which can lengthen Synt), then sizes the parallel arrays to the final
    ''' line count.
    ''' </summary>
    Public WriteOnly Property Synthaxe() As String()
        Set(ByVal Value As String())
            Dim Index As Short, i As Short
            ReDim Synt(UBound(Value))
            ReDim SyntValue(UBound(Value))
            ReDim SyntPhrase(UBound(Value))
            ReDim SyntType(UBound(Value))
            ReDim CalcLigne(UBound(Value))
            For Index = 0 To UBound(Synt)
                Synt(Index) = Value(Index)
                CalcLigne(Index) = New Parseur.ClasseParseur
            Next Index
            If OpSortie <> "" Then
                RajoutOptionsTableSortie(OpSortie)
            End If
            ' Resized again because RajoutOptionsTableSortie may have added lines; CalcLigne keeps
            ' the original count until InitFormatPhrase extends it.
            ReDim SyntValue(UBound(Synt))
            ReDim SyntType(UBound(Synt))
            ReDim SyntPhrase(UBound(Synt))

            For Index = 0 To UBound(Synt)
                'On unifie la syntaxe des opérateurs de comparaison
                Dim St As New System.Text.StringBuilder(Synt(Index))
                St = ReplaceChaine(St, " ne ", "<>")
                St = ReplaceChaine(St, " lt ", "<")
                St = ReplaceChaine(St, " gt ", ">")
                St = ReplaceChaine(St, " eq ", "=")
                St = ReplaceChaine(St, " le ", "<=")
                St = ReplaceChaine(St, " ge ", ">=")
                St = ReplaceChaine(St, " >= ", ">=")
                St = ReplaceChaine(St, " <= ", "<=")
                St = ReplaceChaine(St, " <> ", "<>")
                St = ReplaceChaine(St, " =", "=")
                St = ReplaceChaine(St, "= ", "=")
                St = ReplaceChaine(St, " <", "<")
                St = ReplaceChaine(St, " >", ">")
                St = ReplaceChaine(St, "< ", "<")
                St = ReplaceChaine(St, "> ", ">")


                SyntValue(Index) = St.ToString
            Next Index
        End Set
    End Property

    ''' <summary>
    ''' Loads a row given as strings, matching values to the table's attributes by position; values
    ''' beyond the attribute count are ignored.
    ''' </summary>
    Default Public WriteOnly Property Ligne_(ByVal Index As Integer) As String()
        Set(ByVal Value As String())
            Dim Attr As Parseur.MyVariables
            Dim i As Integer
            Attr = TabOld(Index).VariablesAttributs
            For i = 0 To Value.Length - 1
                If i < Attr.Count Then
                    Variables.Variable(Attr(i).Nom).Valeur = Value(i)
                End If
            Next i
        End Set
    End Property

    ''' <summary>
    ''' Decodes a raw row into the table's attribute variables with the table's input encoding, then
    ''' copies each attribute's bytes into the matching working variable.
    ''' </summary>
    Public WriteOnly Property Ligne(ByVal Index As Integer) As Byte()
        Set(ByVal Value() As Byte)
            Dim Attr As Parseur.MyVariables = TabOld(Index).VariablesAttributs
            Dim var As Parseur.MyVariable
            Dim i As Integer

            Attr.SetValues(Value, TabOld(Index).EncodeIN, True)

            ' The name lookup runs only for the first row of each table, and later rows reuse the
            ' cached positions. This depends on VarTab having added every attribute to Variables
            ' and on the attribute order staying the same from row to row.
            If AArrayVarIndex(Index).Count = 0 Then
                For i = 0 To Attr.Count - 1
                    var = Attr(i)
                    AArrayVarIndex(Index).Add(Variables.IndiceVariable(var.Nom))
                Next i
            End If
            Dim var2 As Parseur.MyVariable

            For i = 0 To Attr.Count - 1
                var = Attr(i)
                var2 = Variables(AArrayVarIndex(Index)(i))
                Variables.SetValue(var2, var.B, TabOld(Index).EncodeIN, True)
            Next i
        End Set
    End Property

    Public Property DatabaseTable() As MyDatabaseTable
        Get
            Return mDTTable
        End Get
        Set(ByVal Value As MyDatabaseTable)
            mDTTable = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the first input table's encoding once tables are open; without input tables, the output
    ''' encoding is used.
    ''' </summary>
    Public Function GetEncoding() As System.Text.Encoding
        If Not Me.TabOld Is Nothing Then
            Return Me.TabOld(1).EncodeIN
        Else
            Return Me.TabNew.EncodeOUT
        End If
    End Function


    ''' <summary>
    ''' Adds a copy of each attribute that is not yet in Variables, so when tables share a column
    ''' name, the first table's definition is the one kept.
    ''' </summary>
    Public Sub VarTab(ByVal Index As Integer)
        Dim Attr As Parseur.MyVariables
        Dim i As Integer
        Attr = TabOld(Index).VariablesAttributs
        For i = 0 To Attr.Count - 1
            If Variables.IsNouvelleVariable(Attr(i).Nom) Then
                Variables.Add(CType(Attr(i).Clone, Parseur.MyVariable))
            End If
        Next i
    End Sub

    Public Sub TabsClose()
        Dim i As Short
        For i = 1 To UBound(TabOld)
            TabOld(i).CloseTable()
        Next i
    End Sub

    ''' <summary>
    ''' Resetting the counter makes the next AddLigne treat its row as the first and rebuild the
    ''' output layout.
    ''' </summary>
    Public Sub PremiereLigne(ByVal Ta As MyTable)
        Passage = 0
    End Sub

#Region "Fonctions"

    ''' <summary>
    ''' True when a DECLARE line names Nom as its first variable and some line assigns Nom directly.
    ''' After DeclareType, a DECLARE line reads like "DECLARE X = C", so token 1 is the name. The
    ''' assignment test pads = with spaces, so "X=5" splits into X, =, 5 and matches. The result is
    ''' False when nothing matches.
    ''' </summary>
    Private Function HasDeclareAndInit(ByVal Nom As String) As Boolean
        Dim i As Integer
        'DECLARE Var = 'Commentaire'
        'Cherche s'il y a une ligne DECLARE et une initialisation
        For i = 0 To SyntValue.Length - 1
            If IsDeclare(i) Then
                Dim RepeatSplit() As String = SyntValue(i).Split(" ")
                If RepeatSplit(1).ToUpper = Nom.ToUpper Then
                    'Vérifie si la variable est directement initialisée
                    Dim RepeatSplit3() As String
                    Dim CompactSplit As String
                    For i2 = 0 To SyntValue.Length - 1
                        CompactSplit = SyntValue(i2).Replace("=", " = ")
                        RepeatSplit3 = CompactSplit.Split(" ")
                        If RepeatSplit3.Length > 1 Then
                            If RepeatSplit3(0).ToUpper = Nom.ToUpper And RepeatSplit3(1) = "=" Then
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Same search for LENGTH lines. "LENGTH X=20" is padded to "LENGTH X = 20", so token 1 is the
    ''' name, and a line such as "X=..." counts as its initialization.
    ''' </summary>
    Private Function HasLengthAndInit(ByVal Nom As String) As Boolean
        Dim i As Integer
        'LENGTH Var = 'Commentaire'
        'Cherche s'il y a une ligne LENGTH et une initialisation
        For i = 0 To SyntValue.Length - 1
            If IsLength(i) Then
                Dim RepeatSplit() As String = SyntValue(i).Replace("=", " = ").Split(" ")
                If RepeatSplit(1).ToUpper = Nom.ToUpper Then
                    Dim RepeatSplit3() As String
                    Dim CompactSplit As String
                    For i2 = 0 To SyntValue.Length - 1
                        CompactSplit = SyntValue(i2).Replace("=", " = ")
                        RepeatSplit3 = CompactSplit.Split(" ")
                        If RepeatSplit3.Length > 1 Then
                            If RepeatSplit3(0).ToUpper = Nom.ToUpper And RepeatSplit3(1) = "=" Then
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Called once per candidate row, or once per row at each STOCK line. It evaluates WHERE and
    ''' then either stores the row or, when DELETE ran, counts the row as deleted without storing
    ''' it.
    ''' </summary>
    Public Sub AddLigne(ByVal Ta As MyTable)

        ' The WHERE parser is recalculated only when its expression uses variables; a constant
        ' condition keeps the result computed when its phrase was set.
        If Me.WhereCond > -1 Then
            If Me.CalcWhereCond.IsUseVariable Then
                Me.CalcWhereCond.PasseVariablesValues(Me.Variables)
                Me.CalcWhereCond.Calcule()
            End If
            WhereOK = Me.CalcWhereCond.Resultat
        End If


        If WhereOK And Not DeleteOK Then

            If mDTTable Is Nothing Then
                If Passage = 0 Or Not LayoutFait Then
                    Dim i As Integer
                    Dim CurVar As Parseur.MyVariable
                    ' Character variables without a DECLARE or LENGTH initialization grow to the
                    ' length of their current value, so the first stored row sets their width. For
                    ' example, Longueur 3 with the value "ABCDE" becomes 5.
                    For i = 0 To Me.Variables.Count - 1
                        CurVar = Variables(i)
                        If CurVar.mType = Parseur.MyVariable.TypeDeVariable.C AndAlso _
                            (Not HasDeclareAndInit(CurVar.Nom) And _
                            Not HasLengthAndInit(CurVar.Nom)) Then

                            If CurVar.Valeur Is Nothing Then
                                CurVar.Valeur = ""
                            End If
                            ' Byte-backed values are decoded to text first, so their length is
                            ' measured in characters of the input encoding.
                            If CurVar.IsByte Then
                                CurVar.Valeur = CurVar.GetValue(GetEncoding())
                            End If
                            If CurVar.Valeur.Length > CurVar.Longueur Then CurVar.Longueur = CurVar.Valeur.Length
                        End If
                    Next i
                    ' InitTab receives the final lengths. Only kept, non-dropped variables become
                    ' output columns, through AKeepIndices.
                    Ta.InitTab(Me.Variables)

                    Dim CurVar2 As Parseur.MyVariable
                    For i = 0 To Me.Variables.Count - 1
                        CurVar2 = Variables(i)
                        If CurVar2.IsKeep And Not CurVar2.IsDrop Then
                            AKeepIndices.Add(i)
                        End If
                    Next


                    ByteCount = Parseur.MyVariables.GetBytesCount(Me.Variables, Me.AKeepIndices, Ta.EncodeOUT, True)
                    LayoutFait = True
                End If
                ' _N_ holds the number of the next row: after the first stored row, Passage is 1
                ' and _N_ becomes 2, matching the 1 that InitNewNom gives it before any row.
                Passage += 1
                AffecteValue("_N_", CStr(Passage + 1))

                Ta.RempliBrut(Parseur.MyVariables.GetBytes(Me.Variables, ByteCount, Me.AKeepIndices, Ta.EncodeOUT, True))


            Else
                Passage += 1
                AffecteValue("_N_", CStr(Passage + 1))
                ' Database output: if AddRow refuses the row, the counter and _N_ are put back, so
                ' the rejected row is not counted.
                If mDTTable.AddRow(Variables) Then
                    'Ok
                Else
                    Passage -= 1
                    AffecteValue("_N_", CStr(Passage + 1))
                End If
            End If

            ' Inside a FOR or WHILE, values are kept so the loop can keep building on them;
            ' otherwise every variable is cleared before the next row.
            If Not ForOK And Not WhileOK Then
                ResetValeurs()
            End If
        ElseIf DeleteOK Then
            Passage += 1
            If Not Me.mDTTable Is Nothing Then
                mDTTable.DeleteRow(CInt(Passage))
            End If
            AffecteValue("_N_", CStr(Passage + 1))
            If Not ForOK And Not WhileOK Then
                ResetValeurs()
            End If
            DeleteOK = False
        End If
    End Sub

    Private Sub ResetValeurs()
        Variables.ClearValeurs()
    End Sub

    ''' <summary>
    ''' Pads both the list and the name with spaces so only whole names match: " A BC " contains "
    ''' BC " but not " B ".
    ''' </summary>
    Private Function IsRetainVar(ByVal V As String) As Boolean
        'On balaye la chaine des retain
        Dim TestListeRetain As String
        TestListeRetain = " " & ListeRetain.ToUpper.Trim & " "
        If TestListeRetain.IndexOf(" " & V.ToUpper & " ") >= 0 Then Return True
    End Function
#End Region

#Region "Syntaxes"

    ''' <summary>
    ''' Each KEEP line first marks every variable as dropped and then keeps the listed names, so the
    ''' last KEEP line decides the result; unknown names are ignored.
    ''' </summary>
    Public Sub Keep()
        Dim Index As Integer, St() As String, i As Integer
        For Index = 0 To UBound(Synt)
            If IsKeep(Index) Then
                St = Split(Trim(Synt(Index)), " ")
                'On vide les Keeps précédents
                Dim CurVar As Parseur.MyVariable
                For i = 0 To Variables.Count - 1
                    CurVar = Variables(i)
                    CurVar.IsDrop = True
                    CurVar.IsKeep = False
                Next i

                For i = 1 To UBound(St)
                    If Variables.VariableExiste(St(i)) Then
                        Variables.Variable(St(i)).IsKeep = True
                        Variables.Variable(St(i)).IsDrop = False
                    End If
                Next i
            End If
        Next Index
    End Sub

    ''' <summary>
    ''' Each DROP line first marks every variable except _N_ as kept, then drops the listed names.
    ''' Because Execute runs Drop after Keep, a DROP line marks as kept again the variables that a
    ''' KEEP line had left out.
    ''' </summary>
    Public Sub Drop()
        Dim Index As Integer, St() As String, i As Integer
        For Index = 0 To UBound(Synt)
            If IsDrop(Index) Then
                St = Split(Trim(Synt(Index)), " ")
                'On vide les Drops précédents
                Dim CurVar As Parseur.MyVariable
                For i = 0 To Variables.Count - 1
                    CurVar = Variables(i)
                    If CurVar.Nom <> "_N_" Then
                        CurVar.IsDrop = False
                        CurVar.IsKeep = True
                    End If
                Next i

                For i = 1 To UBound(St)
                    If Variables.VariableExiste(St(i)) Then
                        Variables.Variable(St(i)).IsKeep = False
                        Variables.Variable(St(i)).IsDrop = True
                    End If
                Next i
            End If
        Next Index
    End Sub

    ''' <summary>
    ''' When several WHERE lines exist, the last one is used. WhereCond stays -1 when there is none,
    ''' and AddLigne then skips the test.
    ''' </summary>
    Public Sub Where()
        Dim i As Integer
        WhereCond = -1
        For i = 0 To UBound(Me.Synt)
            If IsWhere(i) Then
                WhereCond = i
                CalcWhereCond.Phrase = SyntFormat(WhereCond)
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Handles "LABEL A = 'Text here'". The normalized line "LABEL A='Text here'" is rejoined after
    ''' the keyword and split on =, giving A and 'Text here'. Surrounding quotes are removed and \'
    ''' becomes a quote, so the label is Text here. Text after a second = is not part of the label,
    ''' and unknown names are ignored.
    ''' </summary>
    Public Sub Label()
        Dim i As Integer, Li As Integer
        Dim SynTest As String
        Dim StTest() As String
        Dim s As String
        For i = 0 To Synt.Length - 1
            If IsLabel(i) Then
                SynTest = SyntValue(i).Trim
                StTest = SynTest.Split(" ")
                SynTest = StTest(1)
                If StTest.Length > 2 Then
                    For Li = 2 To StTest.Length - 1
                        SynTest &= " " & StTest(Li)
                    Next Li
                End If
                StTest = SynTest.Split("=")
                If Variables.VariableExiste(StTest(0)) Then
                    If StTest(1).Length >= 2 Then
                        If StTest(1).StartsWith("'") And StTest(1).EndsWith("'") Then
                            s = StTest(1).Substring(1, StTest(1).Length - 2)
                        Else
                            s = StTest(1)
                        End If
                    Else
                        s = StTest(1)
                    End If
                    ' The \' sequence is only unescaped when more than two characters remain.
                    If s.Length > 2 Then
                        s = s.Replace("\'", "'")
                    End If
                    Variables.Variable(StTest(0)).Label = s
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' For "LENGTH X = 20", normalized to "LENGTH X=20", X gets length 20 and an undefined type
    ''' becomes character. A non-numeric length or an unknown name leaves the variable unchanged.
    ''' </summary>
    Public Sub Longueur()
        Dim i As Integer, Li As Integer
        Dim SynTest As String
        Dim StTest() As String

        For i = 0 To Synt.Length - 1
            If IsLength(i) Then
                SynTest = SyntValue(i).Trim
                StTest = SynTest.Split(" ")
                SynTest = StTest(1)
                If StTest.Length > 2 Then
                    For Li = 2 To StTest.Length - 1
                        SynTest &= " " & StTest(Li)
                    Next Li
                End If
                StTest = SynTest.Split("=")
                If Variables.VariableExiste(StTest(0)) AndAlso _
                    StTest.Length > 1 AndAlso _
                    IsNumeric(StTest(1)) Then
                    If Variables.Variable(StTest(0)).mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                        Variables.Variable(StTest(0)).mType = Parseur.MyVariable.TypeDeVariable.C
                    End If
                    Variables.Variable(StTest(0)).Longueur = StTest(1)
                End If

            End If
        Next i
    End Sub


    ''' <summary>
    ''' Reads "DECLARE A B = TYPE" or "DECLARE A B = VARCHAR(20)". The = is padded with spaces and
    ''' written back into SyntValue, the last token is the type, and the tokens between the keyword
    ''' and the type are candidate names, each checked by IsValidNomVariable. Existing variables
    ''' receive the type only while it is still undefined; new names are created with it.
    ''' </summary>
    Public Sub DeclareType()
        Dim StTest() As String
        Dim V As Parseur.MyVariable.TypeDeVariable
        Dim i As Integer
        Dim NomVar As String
        Dim i2 As Integer
        For i = 0 To Synt.Length - 1
            If IsDeclare(i) Then
                SyntValue(i) = SyntValue(i).Replace("=", " = ")
                StTest = SyntValue(i).Trim.Split(" ")
                If StTest.Length > 2 Then
                    ' Type names match TypeDeVariable member names without regard to case.
                    V = GetTypeVariable(StTest(StTest.Length - 1))
                    If V <> Parseur.MyVariable.TypeDeVariable.NonDefini Then
                        For i2 = 1 To StTest.Length - 2
                            'Vérifie le type indiqué
                            If Parseur.MyVariable.IsValidNomVariable(StTest(i2)) Then
                                If Variables.VariableExiste(StTest(i2)) Then
                                    If Variables.Variable(StTest(i2)).mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                                        Variables.Variable(StTest(i2)).mType = V
                                    End If
                                Else
                                    PutNewNom(StTest(i2), V.ToString)
                                End If
                            End If
                        Next i2
                    ElseIf StTest(StTest.Length - 1).ToUpper.StartsWith("VARCHAR(") Then
                        ' Substring(8) removes "VARCHAR(" and Remove drops the closing
                        ' parenthesis, so VARCHAR(20) gives 20. The length is applied even to
                        ' variables whose type was already set.
                        NomVar = StTest(StTest.Length - 1).Substring(8)
                        NomVar = NomVar.Remove(NomVar.Length - 1, 1)
                        If IsNumeric(NomVar) Then
                            'Récupérer la longueur au format VARCHAR(20)
                            For i2 = 1 To StTest.Length - 2
                                'Vérifie le type indiqué
                                If Parseur.MyVariable.IsValidNomVariable(StTest(i2)) Then
                                    If Variables.VariableExiste(StTest(i2)) Then
                                        If Variables.Variable(StTest(i2)).mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                                            Variables.Variable(StTest(i2)).mType = Parseur.MyVariable.TypeDeVariable.C
                                        End If
                                        Variables.Variable(StTest(i2)).Longueur = CInt(NomVar)
                                    Else
                                        PutNewNom(StTest(i2), "C")
                                        If Variables.VariableExiste(StTest(i2)) Then
                                            Variables.Variable(StTest(i2)).Longueur = CInt(NomVar)
                                        End If
                                    End If
                                End If
                            Next i2
                        End If
                    End If
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Acts only with a database table. The raw line "PRIMARYKEY PK = A,B" is normalized to
    ''' "PRIMARYKEY PK=A,B", which splits into two tokens and then into the key name PK and the
    ''' fields A and B.
    ''' </summary>
    Public Sub SetPrimaryKey()
        If mDTTable IsNot Nothing Then
            Dim i As Integer
            Dim StTest() As String
            Dim PK As MyPrimaryKey
            Dim VarIndexes As ArrayList
            Dim Ok As Boolean
            Dim KeyName As String
            Dim Champs() As String
            Dim ik As Integer
            For i = 0 To Synt.Length - 1
                If IsPrimaryKey(i) Then
                    'Get the primary key
                    PK = mDTTable.GetPrimaryKey

                    StTest = SyntValue(i).Trim.Split(" ")
                    If StTest.Length = 2 Then
                        StTest = StTest(1).Split("=")
                        KeyName = StTest(0).ToUpper

                        Champs = StTest(1).Split(",")
                        VarIndexes = New ArrayList
                        Ok = True
                        ' If any field is unknown, a warning is logged for each one and the key is
                        ' left untouched.
                        For ik = 0 To Champs.Length - 1
                            If Not Variables.VariableExiste(Champs(ik)) Then
                                Ok = False
                                onInfoLog("ATTENTION:" & vbTab & _
                                       "La variable " & Champs(ik) & " n'existe pas, la clé primaire n'a pas été définie.")
                            Else
                                ' Stored positions are one more than the variable's index in
                                ' Variables.
                                VarIndexes.Add(Variables.IndiceVariable(Champs(ik)) + 1)
                            End If
                        Next ik

                        If Ok Then
                            ' An existing key is renamed only when no other key already uses the
                            ' new name, and then its fields are replaced; without a key, a new one
                            ' is registered for this table.
                            If PK IsNot Nothing Then
                                If PK.KeyName <> KeyName Then
                                    If Not mDTTable.DataBase.PrimaryKeys.KeyNameExiste(KeyName) Then
                                        PK.KeyName = KeyName
                                    End If
                                End If
                                PK.ModifyKey(VarIndexes, True)

                                mDTTable.DataBase.ForeignKeys.SaveSystemFile()

                            Else
                                mDTTable.DataBase.PrimaryKeys.Add(mDTTable.DataBase, KeyName, mDTTable.ID_OBJECT, VarIndexes)
                            End If
                        End If

                    End If
                End If
            Next i
        End If
    End Sub
    ''' <summary>
    ''' The raw line "FOREIGNKEY FK = A,B REFERENCE T" normalizes to "FOREIGNKEY FK=A,B REFERENCE
    ''' T": token 1 holds the name and fields, and token 3 holds the referenced table. Every check
    ''' runs before the key is abandoned, so each missing table or variable is logged.
    ''' </summary>
    Public Sub SetForeignKey()
        If mDTTable IsNot Nothing Then
            Dim i As Integer
            Dim StTest() As String
            Dim VarIndexes As ArrayList
            Dim Ok As Boolean
            Dim KeyName, ReferenceTable As String
            Dim Champs() As String
            Dim Champs2() As String
            Dim ik As Integer
            For i = 0 To Synt.Length - 1
                If IsForeignKey(i) Then
                    StTest = SyntValue(i).Trim.Split(" ")
                    Ok = True
                    'Syntaxe:
                    '   FOREIGNKEY CLE=CHAMP1,CHAMP2 REFERENCE TABLE 
                    Champs2 = StTest(1).Split("=")
                    KeyName = Champs2(0).ToUpper
                    ReferenceTable = StTest(3).ToUpper

                    If Not mDTTable.DataBase.TableExiste(ReferenceTable) Then
                        Ok = False
                        onInfoLog("ATTENTION:" & vbTab & _
                               "La table de référence " & ReferenceTable & " n'existe pas, la clé étrangère n'a pas été définie.")
                    End If

                    Champs = Champs2(1).Split(",")
                    VarIndexes = New ArrayList
                    For ik = 0 To Champs.Length - 1
                        If Not Variables.VariableExiste(Champs(ik)) Then
                            Ok = False
                            onInfoLog("ATTENTION:" & vbTab & _
                                   "La variable " & Champs(ik) & " n'existe pas, la clé étrangère n'a pas été définie.")
                        Else
                            VarIndexes.Add(Variables.IndiceVariable(Champs(ik)) + 1)
                        End If
                    Next ik

                    If Ok Then
                        ' An existing key with this name is updated only when it belongs to this
                        ' table; a key owned by another table is left unchanged without a message.
                        If mDTTable.DataBase.ForeignKeys.KeyNameExiste(KeyName) Then
                            'Mettre à jour la clé
                            Dim MyFK As MyForeignKey = mDTTable.DataBase.ForeignKeys(KeyName)
                            If MyFK.TableID = mDTTable.ID_OBJECT Then
                                Dim DT As MyDatabaseTable = mDTTable.DataBase(ReferenceTable)
                                MyFK.ModifyKey(VarIndexes, DT.ID_OBJECT)

                                mDTTable.DataBase.ForeignKeys.SaveSystemFile()
                            End If
                        Else
                            'Créer la clé
                            Dim DTRef As MyDatabaseTable = mDTTable.DataBase(ReferenceTable)
                            If DTRef IsNot Nothing Then
                                mDTTable.DataBase.ForeignKeys.Add(mDTTable.DataBase, KeyName, _
                               mDTTable.ID_OBJECT, VarIndexes, DTRef.ID_OBJECT)

                            End If
                        End If

                    End If


                End If
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Case-insensitive match against the enum member names; NonDefini when none match.
    ''' </summary>
    Private Function GetTypeVariable(ByVal T As String) As Parseur.MyVariable.TypeDeVariable
        Dim s As String
        Dim i As Integer
        Dim TypV() As String
        TypV = System.Enum.GetNames(GetType(Parseur.MyVariable.TypeDeVariable))
        For i = 0 To TypV.Length - 1
            s = TypV(i)
            If s.ToUpper = T.ToUpper Then
                Return CType([Enum].Parse(GetType(Parseur.MyVariable.TypeDeVariable), s), Parseur.MyVariable.TypeDeVariable)
            End If
        Next i
        Return Parseur.MyVariable.TypeDeVariable.NonDefini
    End Function

    ''' <summary>
    ''' Reads "FORMAT D=dd MM yyyy N=0.00". Every + is first turned into ;, then tokens without =
    ''' are glued to the previous token with &amp;, giving "D=dd&amp;MM&amp;yyyy N=0.00". D
    ''' therefore gets "dd MM yyyy" and N gets "0.00", so each format runs until the next token
    ''' containing =.
    ''' </summary>
    Public Sub NouveauFormat()
        Dim Index As Integer, NV As Integer
        Dim vFormat() As String, SynTmp As String, Ta() As String

        For Index = 0 To UBound(Synt)
            If IsFormat(Index) Then

                Ta = Split(Trim(SyntValue(Index)), " ")
                SynTmp = Ta(1)
                If UBound(Ta) > 1 Then
                    For NV = 2 To UBound(Ta)
                        SynTmp = SynTmp & " " & Ta(NV)
                    Next NV
                End If
                ' The jump pair repeats the replacement until no + is left.
                GoTo TraiteFormat
TraiteEnoutilise:
                SynTmp = Replace(SynTmp, "+", ";")
TraiteFormat:
                If InStr(1, SynTmp, "+") > 0 Then GoTo TraiteEnoutilise

                vFormat = Split(SynTmp, " ")
                SynTmp = vFormat(0)
                NV = UBound(vFormat)
                If NV > 0 Then
                    For NV = 1 To UBound(vFormat)
                        If InStr(1, vFormat(NV), "=") = 0 Then
                            SynTmp = SynTmp & "&" & vFormat(NV)
                        Else
                            SynTmp = SynTmp & " " & vFormat(NV)
                        End If
                    Next
                End If

                Dim ListeVar() As String = Split(SynTmp, " ")
                For NV = 0 To ListeVar.Length - 1
                    vFormat = Split(ListeVar(NV), "=")
                    If Variables.VariableExiste(vFormat(0)) Then
                        Variables.Variable(vFormat(0)).mFormat = vFormat(1).Replace("&", " ")
                    End If
                Next NV
            End If
        Next Index
    End Sub

    ''' <summary>
    ''' Only character and numeric types are assigned; any other type leaves the variable as it is.
    ''' </summary>
    Public Sub AffecteValue(ByVal NomV As String, ByVal V As String, ByVal Typ As Parseur.MyVariable.TypeDeVariable)
        If Typ = Parseur.MyVariable.TypeDeVariable.C Then
            AffecteValue(NomV, V)
        ElseIf Parseur.MyVariable.IsTypeNumeric(Typ) Then
            AffecteValue(NomV, V)
        End If
    End Sub
    ''' <summary>
    ''' Clearing IsByte makes the value read as text from then on; unknown names are ignored.
    ''' </summary>
    Public Sub AffecteValue(ByVal NomV As String, ByVal V As String)
        If Variables.VariableExiste(NomV) Then
            Variables.Variable(NomV).Valeur = V
            Variables.Variable(NomV).IsByte = False
        End If
    End Sub

    Public Sub AffecteType(ByVal NomV As String, ByVal Typ As Parseur.MyVariable.TypeDeVariable)
        If Variables.VariableExiste(NomV) Then
            Variables.Variable(NomV).mType = Typ
        End If
    End Sub

    Public Sub AffecteType(ByVal NomV As String)
        'On affecte le type numérique à la variable
        If Variables.VariableExiste(NomV) Then
            Variables.Variable(NomV).mType = Parseur.MyVariable.TypeDeVariable.Numeric
        End If
    End Sub

    Public Function GetValue(ByVal NomV As String, ByVal Text As System.Text.Encoding) As String
        Return Variables.GetValue(NomV, Text)
    End Function

    ''' <summary>
    ''' Evaluates assignment line j, normalized as "X=expr", into variable X. The parser is rerun
    ''' only when its expression uses variables. An undefined variable takes the type the parser
    ''' reports. For a character variable, the literal '' gives an empty value; for numeric types, a
    ''' lone . or , gives the empty value.
    ''' </summary>
    Public Sub CalculValeur(ByVal j As Integer)
        Dim NomV() As String, Variable As Parseur.MyVariable
        NomV = Split(Trim(SyntValue(j)), "=")
        'Gestion colonnes
        If Me.CalcLigne(j).IsUseVariable Then
            Me.CalcLigne(j).PasseVariablesValues(Me.Variables)
            Me.CalcLigne(j).Calcule()
        End If

        Variable = Variables.Variable(NomV(0))
        If Variable Is Nothing Then Exit Sub

        Variable.IsByte = False
        If Variable.mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
            Variable.mType = Parseur.MyVariable.GetTypeVariable(CalcLigne(j).RenvoiType)
        End If
        If Variable.mType = Parseur.MyVariable.TypeDeVariable.C Then
            If NomV(1).Trim <> "''" Then
                Variable.Valeur = CStr(CalcLigne(j).Resultat)
            Else
                'alors la valeur est vide 
                Variable.Valeur = ""
            End If

        ElseIf Variable.mType = Parseur.MyVariable.TypeDeVariable.[Decimal] Then
            If NomV(1).Trim <> "." And NomV(1).Trim <> "," Then
                Variable.Valeur = CalcLigne(j).Resultat
                ' An empty result also compares equal to Nothing here, so it is stored as 0.
                If Variable.Valeur = Nothing Then Variable.Valeur = "0"
            Else
                'alors la valeur est 0 forcément 
                Variable.Valeur = "0"
            End If
        Else
            ' An empty numeric value is stored as ",", the same marker PutNewNom gives new
            ' non-character variables, while [Decimal] (packed numeric) uses "0".
            If NomV(1).Trim <> "." And NomV(1).Trim <> "," Then
                Variable.Valeur = CalcLigne(j).Resultat
                If Variable.Valeur = Nothing Then Variable.Valeur = ","
            Else
                Variable.Valeur = ","
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the whole step: it resolves a join or the table list of an Ouvre line, runs the setup
    ''' passes, executes the lines per row or per table, and finally reports a user interruption as
    ''' an exception.
    ''' </summary>
    Public Sub Execute() 'Très spécialisé
        Dim Index As Integer, i As Integer, Col() As String, s As String
        Message = ""

        If IsJoin() Then
            ' For "LEFTJOIN A B", the join type is parsed from the keyword itself. Tables with
            ' options are replaced by temporary tables, and tokens 1 and 2 are the two table
            ' names.
            s = TableWithOptions([Enum].GetName(GetType(Selrazo.Data.Procedures.ClasseJOIN.TypeDeJointure), GetTypeJoin()), Trim(Me.Synt(0)))
            Dim ParamJointure() As String = s.Trim.Split(" ")

            If File.Exists(RenvoiFichier(ParamJointure(1), ".selrazo", False)) Then
                TJOIN.Table1 = ParamJointure(1)
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & _
                              "Le fichier " & RenvoiFichier(ParamJointure(1), ".selrazo", False) & " n'existe pas." & vbCrLf & _
                              "ERREUR:" & vbTab & _
                              "Le traitement est interrompu. ")
            End If

            If File.Exists(RenvoiFichier(ParamJointure(2), ".selrazo", False)) Then
                TJOIN.Table2 = ParamJointure(2)
                onInfoLog(vbTab & vbTab & _
                          "Ouverture des tables " & UCase(ParamJointure(1)) & " et " & UCase(ParamJointure(2)) & " pour la jointure")
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & _
                                               "Le fichier " & RenvoiFichier(ParamJointure(2), ".selrazo", False) & " n'existe pas." & vbCrLf & _
                                               "ERREUR:" & vbTab & _
                                               "Le traitement est interrompu. ")
            End If

            ' With a BY line in second place, the join runs on those variables and the program is
            ' rebuilt without that line. ["LEFTJOIN A B", "BY ID", "X=1"] becomes ["Ouvre
            ' TEMP._TempJoin", "X=1"], which goes through Synthaxe again for normalization.
            ' Without BY, only the first line is replaced.
            If UBound(Synt) > 0 Then
                If UCase(Mid(Trim(Synt(1)), 1, 2)) = "BY" Then
                    'Gestion des variables de jointure
                    ByVar = Trim(Synt(1))
                    If ByV = "" Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & _
                                                        "Aucune variable recensée dans l'instruction BY." & vbCrLf & _
                                                        "ERREUR: Le traitement est interrompu.")
                    End If
                    Try
                        TJOIN.VarsBy = ByV
                        TJOIN.TypeJoint = GetTypeJoin()
                        TJOIN.Execute()
                    Catch ex As Exception
                        Throw New InvalidCastException(ex.Message)
                    End Try
                    onInfoLog(vbTab & vbTab & "Variables de jointure: " & UCase(ByV))
                    ReDim Col(UBound(Synt) - 1)
                    Col(0) = "Ouvre TEMP._TempJoin"
                    If UBound(Synt) > 1 Then
                        For i = 2 To UBound(Synt)
                            Col(i - 1) = Synt(i)
                        Next
                    End If
                    Synthaxe = Col
                Else
                    onInfoLog("ATTENTION:" & vbTab & "Pas de clause BY, la jointure est effectuée de manière brute.")
                    TJOIN.Execute()
                    Synt(0) = "Ouvre temp._TempJoin"
                End If
            Else
                onInfoLog("ATTENTION:" & vbTab & "Pas de clause BY, la jointure est effectuée de manière brute.")
                TJOIN.Execute()
                Synt(0) = "Ouvre temp._TempJoin"
            End If

        End If

        ' For "Ouvre A B(keep = (x))", TableWithOptions first turns B into a temporary table.
        ' Every named file must exist, and at least one table must be named.
        If IsOuvre() Then
            s = TableWithOptions("Ouvre", Trim(Me.Synt(0)))
            Col = Split(Trim(s), " ")

            If UBound(Col) > 0 Then
                For i = 1 To UBound(Col)
                    If Not File.Exists(RenvoiFichier(Col(i), ".selrazo", False)) Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & _
                                        "Le fichier " & RenvoiFichier(Col(i), ".selrazo", False) & " n'existe pas." & vbCrLf & _
                                        "ERREUR: Le traitement est interrompu. ")
                    End If
                Next i
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & _
                                               "L'instruction OUVRE doit être suivie d'un nom de table." & vbCrLf & _
                                               "ERREUR: Le traitement est interrompu. ")
            End If

            TabsOpen = Trim(s)

            ' Input attributes become working variables before InitNewNom runs, so assignments to
            ' existing columns reuse those variables.
            For Index = 1 To UBound(TabOld)
                VarTab(Index)
            Next Index
        End If

        ' These setup steps run in a fixed order. InitNewNom creates the variables that Keep,
        ' Drop, NouveauFormat, Label, Longueur and DeclareType look up. InitFormatCond fills
        ' SyntFormat before Where reads it. DeclareType rewrites DECLARE lines of SyntValue
        ' before InitFormatPhrase parses them. InitFormatTypeSyntaxe must finish before
        ' InitFormatPhrase, which finds the SELECT of each CASE line through SyntTypeSyntaxe,
        ' and before any ExecuteSynthaxe call, because the dispatch and every block-end scan
        ' read it.
        InitNewNom(UBound(Synt))
        InitFormatCond()
        Keep()
        Drop()
        NouveauFormat()
        Where()
        Label()
        Longueur()
        DeclareType()
        SetPrimaryKey()
        SetForeignKey()
        InitFormatTypeSyntaxe()
        InitFormatPhrase()
        If Message <> "" Then Exit Sub
        IsLogicSynt()

        AddHandler TabNew.InfoLog, AddressOf onInfoLog
        ' File output with input tables: without STOCK, each row of each table is loaded, the
        ' whole program runs, and AddLigne stores the row. The PremiereLigne call after the first
        ' row's run resets the counter so that row starts the layout. With STOCK, the program runs
        ' once per table and the STOCK lines read and store the rows.
        If mDTTable Is Nothing Then
            If IsOuvre() Then
                'Manage Encoding
                TabNew.EncodeIN = TabOld(1).EncodeIN

                Try
                    If IsStockInSynt() Then
                        For i = 1 To UBound(TabOld)
                            If i = 1 Then
                                Me.PremiereLigne(TabNew)
                                ExecuteSynthaxe(i, WhereOK)
                            Else
                                ExecuteSynthaxe(i, WhereOK)
                            End If
                        Next i
                        TabNew.RempliFin()
                    Else

                        For i = 1 To UBound(TabOld)
                            For Index = 1 To TabOld(i).N
                                Ligne(i) = TabOld(i).RecupLigne(Index)
                                ExecuteSynthaxe(i, WhereOK)
                                If Index = 1 And i = 1 Then
                                    Me.PremiereLigne(TabNew)
                                End If
                                Me.AddLigne(TabNew)
                            Next Index
                        Next i
                        TabNew.RempliFin()
                    End If
                Catch
                    TabsClose()
                    RemoveHandler TabNew.InfoLog, AddressOf onInfoLog
                    Throw
                End Try
                TabsClose()
            Else
                'Manage Encoding
                TabNew.EncodeIN = System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
                If Not IsStockInSynt() Then
                    ExecuteSynthaxe(i, WhereOK)
                    Me.PremiereLigne(TabNew)
                    Me.AddLigne(TabNew)
                Else
                    ExecuteSynthaxe(i, WhereOK)
                End If
                TabNew.RempliFin()
            End If
        Else
            ' Database mode only executes the program when a STOCK line is present.
            If IsStockInSynt() Then
                ExecuteSynthaxeDataBase(i, WhereOK)
            End If
        End If
        RemoveHandler TabNew.InfoLog, AddressOf onInfoLog

        ' IsBreak signals a user interruption; it is cleared so that the next run starts fresh.
        If IsBreak Then
            IsBreak = False
            Throw New InvalidCastException("ATTENTION:" & vbTab & _
                                           "Le traitement a été interrompu !")
        End If

    End Sub

    Public Sub ExecuteSynthaxeDataBase(ByVal Index As Integer, ByRef WhereOK As Boolean, Optional ByVal deb As Integer = 0, Optional ByVal fin As Integer = -1)
    End Sub

    ''' <summary>
    ''' Runs lines deb to fin (-1 means the last line) for input table Index. The FOR, WHILE, IF and
    ''' SELECT handlers run their inner lines through nested calls on sub-ranges and return the
    ''' index of the closing line. Assigning that index to i makes Next i resume just after the
    ''' block.
    ''' </summary>
    Public Sub ExecuteSynthaxe(ByVal Index As Integer, ByRef WhereOK As Boolean, Optional ByVal deb As Integer = 0, Optional ByVal fin As Integer = -1)
        Dim j As Integer, i As Integer
        Dim OldStock As Integer

        ' Passage at 0 also passes this test, so the window is refreshed on every call until the
        ' first row is stored.
        If Int(Passage / 1000) = Passage / 1000 Then
            'Actualisation de la fenêtre toutes les 1000 lignes
            System.Windows.Forms.Application.DoEvents()
        End If
        ' An interruption finalizes and then deletes the partial output file before stopping.
        If IsBreak Then
            TabNew.RempliFin()
            TabNew.EffaceFichier()
            RemoveHandler TabNew.InfoLog, AddressOf onInfoLog

            Throw New InvalidCastException("ATTENTION:" & vbTab & _
                                            "Le traitement a été interrompu !")
        End If
        OldStock = deb
        j = deb
        If fin = -1 Then fin = UBound(Synt)
        ' Sets the caller's flag, usually the WhereOK field, so a missing WHERE line lets every
        ' row through.
        WhereOK = True
        For i = deb To fin
            ' Only the first line can be the Ouvre line, and Execute has already opened its
            ' tables.
            If i = 0 AndAlso SyntTypeSyntaxe(i) = TypeSyntaxe.IsOuvre Then GoTo Suivant

            'Keep, Drop, Length, Declare, Primary Key, Foreign Key, Default Value, Check Value,
            'Format, Label, Where, Retain
            If SyntTypeSyntaxe(i) = TypeSyntaxe.IsKeep Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsDrop Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsLength Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsDeclare Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsPrimaryKey Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsForeignKey Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsDefaultValue Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsCheckValue Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsFormat Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsLabel Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsWhere Or _
                SyntTypeSyntaxe(i) = TypeSyntaxe.IsRetain Then
                'Ces instructions ne sont pas exécutées ligne à ligne
                GoTo Suivant
            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.LoopFOR Then
                i = GestionDuFOR(Index, i)

            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.LoopWHILE Then
                i = GestionDuWHILE(Index, i)

            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.LoopIF Then
                i = GestionDuIF(Index, i)

            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.LoopSELECT Then
                i = GestionDuSELECT(Index, i)

            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.IsMacVar Then
                GestionDuMACVAR(Index, i)

            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.IsListeMacVar Then
                GestionDuLISTEMACVAR(Index, i)

            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.IsStock Then
                GestionDuSTOCK(Index, i, OldStock)

            ElseIf SyntTypeSyntaxe(i) = TypeSyntaxe.IsDelete Then
                GestionDuDELETE()
                ResetValeurs()
                Exit For
            Else
                CalculValeur(i)
            End If
Suivant:
        Next i
    End Sub

    ''' <summary>
    ''' Runs the matching branch of an IF block and returns the position of its ENDIF. Take program
    ''' lines at indices 3 IF, 4 x=1, 5 ELSE, 6 x=2, 7 ENDIF. A true condition finds ELSE at 5 and
    ''' ENDIF at 7, so 4..4 runs. A false one jumps to 5, the scan from there reaches ENDIF at 7,
    ''' and 6..6 runs. Either way, 7 is returned.
    ''' </summary>
    Private Function GestionDuIF(ByVal Index As Integer, ByVal deb As Short) As Short
        Dim EnumCompteJour As Boolean
        EnumCompteJour = True
        ' This local WhileOK hides the field, so IF blocks do not touch the flag that keeps values
        ' between rows.
        Dim BoolWhileOk As Boolean, WhileOK As Boolean
        Dim EndNextWord As Short
        Dim NextWord As String
        NextWord = ""
        Dim EndENDIF As Short

        If Me.CalcLigne(deb).IsUseVariable Then
            Me.CalcLigne(deb).PasseVariablesValues(Me.Variables)
            Me.CalcLigne(deb).Calcule()
        End If
        WhileOK = CalcLigne(deb).Resultat()
        If WhileOK = False Then
            ' A false condition walks the chain marker by marker; each EndLoopIF call starts at
            ' the current marker and reports the next ELSEIF, ELSE or ENDIF at the same depth.
            While WhileOK = False
                EndLoopIF(Synt, deb, NextWord, EndNextWord, EndENDIF)
                deb = EndNextWord
                If NextWord = "ENDIF" Then
                    Return EndENDIF
                ElseIf NextWord = "ELSEIF" Then
                    If Me.CalcLigne(deb).IsUseVariable Then
                        Me.CalcLigne(deb).PasseVariablesValues(Me.Variables)
                        Me.CalcLigne(deb).Calcule()
                    End If

                    WhileOK = Me.CalcLigne(deb).Resultat()

                    If WhileOK Then
                        EndLoopIF(Synt, deb, NextWord, EndNextWord, EndENDIF)
                        ExecuteSynthaxe(Index, BoolWhileOk, deb + 1, EndNextWord - 1)
                        Return EndENDIF
                    End If
                ElseIf NextWord = "ELSE" Then
                    EndLoopIF(Synt, deb, NextWord, EndNextWord, EndENDIF)
                    ExecuteSynthaxe(Index, BoolWhileOk, deb + 1, EndNextWord - 1)
                    Return EndENDIF
                End If
            End While
        ElseIf WhileOK = EnumCompteJour Then
            EndLoopIF(Synt, deb, NextWord, EndNextWord, EndENDIF)
            ExecuteSynthaxe(Index, BoolWhileOk, deb + 1, EndNextWord - 1)
            Return EndENDIF
        End If
    End Function

    ''' <summary>
    ''' Compares the SELECT expression with each CASE in turn by evaluating "(select) = (case)" in
    ''' CalcTemp. It runs the first matching CASE, or the ELSE when none match, and returns the
    ''' ENDSELECT position. Markers of nested SELECTs are not seen, because EndLoopSELECT only
    ''' reports depth 1.
    ''' </summary>
    Private Function GestionDuSELECT(ByVal Index As Integer, ByVal deb As Short) As Short
        CalcTemp.PasseVariables(Me.Variables, GetEncoding)
        Dim WhileOK As Boolean
        Dim EndNextWord As Short, PosENDSELECT As Short
        Dim NextWord As String
        Dim SelectWith As String = SyntFormat(deb)
        Dim ValSelectWith As Boolean
        ValSelectWith = False
        While True
            EndLoopSELECT(Synt, deb, NextWord, EndNextWord, PosENDSELECT)
            deb = EndNextWord
            If NextWord = "ENDSELECT" Then
                Return PosENDSELECT
            ElseIf NextWord = "CASE" Then
                CalcTemp.Phrase = "(" & SelectWith & ") = (" & SyntFormat(deb) & ")"
                CalcTemp.Calcule()
                ValSelectWith = CalcTemp.Resultat
                If ValSelectWith Then
                    EndLoopSELECT(Synt, deb, NextWord, EndNextWord, PosENDSELECT)
                    ExecuteSynthaxe(Index, WhileOK, deb + 1, EndNextWord - 1)
                    Return PosENDSELECT
                End If
            ElseIf NextWord = "ELSE" Then
                EndLoopSELECT(Synt, deb, NextWord, EndNextWord, PosENDSELECT)
                ExecuteSynthaxe(Index, WhileOK, deb + 1, EndNextWord - 1)
                Return PosENDSELECT
            End If
        End While
    End Function

    ''' <summary>
    ''' Evaluates the condition before each pass, so a false condition runs the body zero times. The
    ''' body is the range between WHILE and WEND, and the WEND position is returned. Raising the
    ''' WhileOK field keeps AddLigne from clearing values while the loop runs.
    ''' </summary>
    Private Function GestionDuWHILE(ByVal Index As Integer, ByVal deb As Short) As Short
        Dim WhileOK As Boolean
        Me.WhileOK = True
        Dim RetLoopWhile As Short
        RetLoopWhile = EndLoopWHILE(Synt, deb)
        CalcLigne(deb).PasseVariablesValues(Me.Variables)
        CalcLigne(deb).Calcule()
        WhileOK = CalcLigne(deb).Resultat
        While WhileOK
            ExecuteSynthaxe(Index, WhileOK, deb + 1, RetLoopWhile - 1)
            CalcLigne(deb).PasseVariablesValues(Me.Variables)
            CalcLigne(deb).Calcule()
            WhileOK = CalcLigne(deb).Resultat

            If IsBreak Then
                IsBreak = False
                Throw New InvalidCastException("ATTENTION: Le traitement a été interrompu !")
            End If
        End While
        Return RetLoopWhile
    End Function

    ''' <summary>
    ''' Parses "FOR I = 1 TO 10 STEP 2" from the raw line: token 1 is the variable, 3 the start, 5
    ''' the end and 7 the optional step, which defaults to 1. Each bound must be a single token,
    ''' because the line is split on spaces.
    ''' </summary>
    Private Function GestionDuFOR(ByVal Index As Integer, ByVal deb As Short) As Short
        Dim ForX As Double, BoolForOk As Boolean
        Dim ForDeb As Double, ForFin As Double, ForPas As Double
        ForOK = True
        Dim RetEndLoopFor As Short
        RetEndLoopFor = EndLoopFOR(Synt, deb)
        'Analyse des paramètres de COUNTER
        Dim String1() As String = Split(Trim(Synt(deb)), " ")


        CalcTemp.PasseVariables(Me.Variables, GetEncoding)
        CalcTemp.Phrase = String1(3)
        CalcTemp.Calcule()
        ForDeb = CalcTemp.Resultat
        CalcTemp.Phrase = String1(5)
        CalcTemp.Calcule()
        ForFin = CalcTemp.Resultat
        If UBound(String1) = 7 Then
            CalcTemp.Phrase = String1(7)
            CalcTemp.Calcule()
            ForPas = CalcTemp.Resultat
        Else
            ForPas = 1
        End If

        For ForX = ForDeb To ForFin Step ForPas
            If ForX = ForDeb Then
                'On affecte le type de la variable de boucle avant de lui donner sa valeur
                AffecteType(String1(1))
            End If
            AffecteValue(String1(1), ForX)
            ExecuteSynthaxe(Index, BoolForOk, deb + 1, RetEndLoopFor - 1)
            ForX = CDbl(GetValue(String1(1), TabNew.EncodeOUT))

            If IsBreak Then
                IsBreak = False
                Throw New InvalidCastException("ATTENTION: Le traitement a été interrompu !")
            End If
        Next ForX
        Return RetEndLoopFor
    End Function

    ''' <summary>
    ''' For "MACVAR total, a+b", the whole line is upper-cased, giving the name TOTAL and the
    ''' expression A+B, so literal text in the expression is upper-cased too. IsMacVar only
    ''' classifies lines that contain a comma, so the split below always finds one.
    ''' </summary>
    Private Sub GestionDuMACVAR(ByVal Index As Integer, ByVal deb As Short)
        Dim MV As String = Me.Synt(deb).ToUpper.Replace("MACVAR", "").Trim
        Dim NomVMac As String = Mid(MV, 1, InStr(1, MV, ",") - 1).Trim
        Dim ExpressionMac As String = Mid(MV, NomVMac.Length + 2)
        Dim Cal As New Parseur.ClasseParseur
        Cal.PasseVariables(Me.Variables, GetEncoding)
        Cal.Phrase = ExpressionMac.Trim
        Cal.Calcule()

        Mac.AddMacVar(NomVMac.ToUpper, Cal.Resultat)
    End Sub

    ''' <summary>
    ''' For "LISTEMACVAR L, NOM, SPACE", the name is L, the expression NOM and the separator word
    ''' SPACE, which maps to a blank; TAB and COMMA map likewise, and any other text is used as is.
    ''' Without a third part, the separator is a comma. The expression ends at its first comma.
    ''' </summary>
    Private Sub GestionDuLISTEMACVAR(ByVal Index As Integer, ByVal deb As Short)
        Dim CaracSep As String = ","
        Dim MV As String = Me.Synt(deb).ToUpper.Replace("LISTEMACVAR", "").Trim
        Dim NomVMac As String = MV.Substring(0, MV.IndexOf(",")).Trim
        Dim tmp As String = MV.Remove(0, MV.IndexOf(",") + 1)
        Dim ExpressionMac As String
        If tmp.IndexOf(",") > 0 Then
            ExpressionMac = tmp.Substring(0, tmp.IndexOf(","))
            tmp = tmp.Remove(0, tmp.IndexOf(",") + 1)
            CaracSep = tmp.Trim
        Else
            ExpressionMac = tmp.Trim
        End If
        Dim Cal As New Parseur.ClasseParseur
        Cal.PasseVariables(Me.Variables, GetEncoding)
        Cal.Phrase = ExpressionMac
        Cal.Calcule()

        Select Case CaracSep.ToUpper
            Case "SPACE"
                CaracSep = " "
            Case "TAB"
                CaracSep = vbTab
            Case "COMMA"
                CaracSep = ","
        End Select


        Mac.AddToMacVar(NomVMac.ToUpper, Cal.Resultat, CaracSep)
    End Sub

    ''' <summary>
    ''' Writes rows at a STOCK line. Without input tables, the lines since the previous STOCK (or
    ''' from the first line) run again through a nested call, and the current values are stored
    ''' once. With input tables, every row of table Index is reloaded, the lines between the
    ''' previous STOCK and this one run, and the row is stored, so each STOCK line writes all input
    ''' rows again.
    ''' </summary>
    Private Sub GestionDuSTOCK(ByVal Index As Integer, ByVal deb As Short, ByRef OldStock As Short)
        If Not IsOuvre() Then
            If Passage = 0 Then
                If deb - OldStock > 1 Then
                    ExecuteSynthaxe(Index, WhereOK, OldStock + 1, deb - 1)
                ElseIf deb > 0 And OldStock = 0 Then
                    ExecuteSynthaxe(Index, WhereOK, 0, deb - 1)
                End If
                PremiereLigne(TabNew)
            ElseIf Passage > 0 And deb - OldStock > 1 Then
                ExecuteSynthaxe(Index, WhereOK, OldStock + 1, deb - 1)
            ElseIf Passage > 0 And (deb > 0 And OldStock = 0) Then
                ExecuteSynthaxe(Index, WhereOK, 0, deb - 1)
            End If

            AddLigne(TabNew)
        Else
            Dim i As Integer
            Dim DebStock As Short
            If IsStock(OldStock) Then
                DebStock = OldStock + 1
            Else
                DebStock = OldStock
            End If
            For i = 1 To TabOld(Index).N
                Ligne(Index) = TabOld(Index).RecupLigne(i)
                If deb - DebStock > 0 Then
                    ExecuteSynthaxe(Index, WhereOK, DebStock, deb - 1)
                End If
                AddLigne(TabNew)
            Next
        End If
        ' Passed back by reference so the next STOCK starts after this one.
        OldStock = deb
    End Sub

    Private Sub GestionDuDELETE()
        DeleteOK = True
    End Sub

#Region "Tests de Syntaxe"
    ''' <summary>
    ''' The keyword tests read the raw lines and compare the first space-separated token without
    ''' regard to case.
    ''' </summary>
    Private Function IsOuvre() As Boolean
        Dim St() As String
        IsOuvre = False
        St = Split(Trim(Synt(0)), " ")
        If UCase(St(0)) = "OUVRE" Then
            IsOuvre = True
        End If
    End Function

    ''' <summary>
    ''' The eight keywords are names of TypeDeJointure, which GetTypeJoin parses directly from the
    ''' same token.
    ''' </summary>
    Private Function IsJoin() As Boolean
        Dim St() As String
        IsJoin = False
        St = Me.Synt(0).ToUpper.Trim.Split(" ")
        If St(0) = "FULLJOIN" Or _
            St(0) = "RIGHTJOIN" Or _
            St(0) = "LEFTJOIN" Or _
            St(0) = "INNERJOIN" Or _
            St(0) = "FULLMERGE" Or _
            St(0) = "RIGHTMERGE" Or _
            St(0) = "LEFTMERGE" Or _
            St(0) = "INNERMERGE" Then
            IsJoin = True
        End If
    End Function

    Private Function GetTypeJoin() As Selrazo.Data.Procedures.ClasseJOIN.TypeDeJointure
        Dim St() As String
        St = Me.Synt(0).ToUpper.Trim.Split(" ")
        Return CType([Enum].Parse(GetType(Selrazo.Data.Procedures.ClasseJOIN.TypeDeJointure), St(0)), Selrazo.Data.Procedures.ClasseJOIN.TypeDeJointure)
    End Function

    Private Function IsBy() As Boolean
        Dim St() As String
        IsBy = False
        St = Split(Trim(Synt(0)), " ")
        If UCase(St(0)) = "BY" Then
            IsBy = True
        End If
    End Function

    Private Function IsKeep(ByVal j As Integer) As Boolean
        Dim St() As String
        IsKeep = False
        St = Split(Trim(Synt(j)), " ")
        If UCase(St(0)) = "KEEP" Then
            IsKeep = True
        End If
    End Function

    Private Function IsDrop(ByVal j As Integer) As Boolean
        Dim St() As String
        IsDrop = False
        St = Split(Trim(Synt(j)), " ")
        If UCase(St(0)) = "DROP" Then
            IsDrop = True
        End If
    End Function

    Private Function IsRetain(ByVal j As Integer) As Boolean
        Dim St() As String
        St = Synt(j).Trim.Split(" ")
        If St(0).ToUpper = "RETAIN" Then Return True
    End Function

    Private Function IsLength(ByVal j As Integer) As Boolean
        Dim St() As String
        IsLength = False
        St = Split(Trim(Synt(j)), " ")
        If UCase(St(0)) = "LENGTH" Then
            IsLength = True
        End If
    End Function

    Private Function IsDeclare(ByVal j As Integer) As Boolean
        Dim St() As String
        IsDeclare = False
        St = Split(Trim(Synt(j)), " ")
        If UCase(St(0)) = "DECLARE" Then
            IsDeclare = True
        End If
    End Function

    Private Function IsPrimaryKey(ByVal j As Integer) As Boolean
        Dim St() As String
        IsPrimaryKey = False
        St = Split(Trim(Synt(j)), " ")
        ' The raw line keeps its spaces around =, so "PRIMARYKEY PK = A,B" has = as token 2;
        ' written without those spaces, it is not taken as a key line.
        If UCase(St(0)) = "PRIMARYKEY" AndAlso St.Length > 3 AndAlso St(2) = "=" Then
            IsPrimaryKey = True
        End If
    End Function

    Private Function IsForeignKey(ByVal j As Integer) As Boolean
        Dim St() As String
        IsForeignKey = False
        St = Split(Trim(Synt(j)), " ")
        ' Needs the spaced form "FOREIGNKEY FK = A,B REFERENCE T", with = as token 2 and REFERENCE
        ' as token 4.
        If UCase(St(0)) = "FOREIGNKEY" AndAlso _
            St.Length > 5 AndAlso _
            St(2) = "=" AndAlso _
            UCase(St(4)) = "REFERENCE" Then
            IsForeignKey = True
        End If
    End Function

    Private Function IsDefaultValue(ByVal j As Integer) As Boolean
        Dim St() As String
        IsDefaultValue = False
        St = Split(Trim(Synt(j)), " ")
        If UCase(St(0)) = "DEFAULTVALUE" Then
            IsDefaultValue = True
        End If
    End Function

    Private Function IsCheckValue(ByVal j As Integer) As Boolean
        Dim St() As String
        IsCheckValue = False
        St = Split(Trim(Synt(j)), " ")
        If UCase(St(0)) = "CHECKVALUE" Then
            IsCheckValue = True
        End If
    End Function

    Private Function IsFormat(ByVal j As Integer) As Boolean
        Dim Tmp() As String
        IsFormat = False
        Tmp = Synt(j).Trim.Split(" ")
        ' A keyword followed by = is an assignment to a variable of that name, not a FORMAT line;
        ' LABEL, WHERE and WHILE follow the same rule.
        If Tmp(0).ToUpper = "FORMAT" AndAlso Tmp.Length > 2 AndAlso Tmp(1) <> "=" Then
            IsFormat = True
        End If
    End Function

    Private Function IsLabel(ByVal j As Integer) As Boolean
        Dim Tmp() As String
        IsLabel = False
        Tmp = Synt(j).Trim.Split(" ")
        'LABEL VAR=STRING ON
        If Tmp(0).ToUpper = "LABEL" AndAlso Tmp.Length > 2 AndAlso Tmp(1) <> "=" Then
            IsLabel = True
        End If
    End Function

    Private Function IsWhere(ByVal j As Integer) As Boolean
        Dim Tmp() As String
        IsWhere = False
        Tmp = Synt(j).Trim.Split(" ")
        'WHERE a = 0
        If Tmp(0).ToUpper = "WHERE" AndAlso Tmp.Length >= 2 AndAlso Tmp(1) <> "=" Then
            IsWhere = True
        End If
    End Function

    Private Function IsStock(ByVal j As Integer) As Boolean
        Dim St() As String
        IsStock = False
        St = Split(Trim(Synt(j)), " ")
        ' STOCK and DELETE count only when they stand alone on their line.
        If UCase(St(0)) = "STOCK" And St.Length = 1 Then
            IsStock = True
        End If
    End Function

    Private Function IsDelete(ByVal j As Integer) As Boolean
        Dim Tmp() As String
        Tmp = Synt(j).Trim.Split(" ")
        If Tmp(0).ToUpper = "DELETE" And Tmp.Length = 1 Then
            IsDelete = True
        End If
    End Function

    Private Function IsStockInSynt() As Boolean
        Dim i As Integer
        For i = 0 To UBound(Synt)
            If IsStock(i) Then Return True
        Next i
    End Function

    ''' <summary>
    ''' False when an earlier STOCK line exists, or when an earlier FOR's variable differs from the
    ''' start token of its line, compared as text.
    ''' </summary>
    Private Function IsFirstStock(ByVal j As Integer) As Boolean
        Dim i As Integer, Tmp() As String
        If j > 0 Then
            For i = 0 To j - 1
                Tmp = Synt(i).Trim.Split(" ")
                If Tmp(0).ToUpper = "STOCK" And Tmp.Length = 1 Then
                    Return False
                ElseIf Tmp(0).ToUpper = "FOR" And Tmp.Length > 3 Then
                    'FOR I = 2 TO 6 STEP 1
                    If Me.GetValue(Tmp(1), Me.TabNew.EncodeOUT) <> Tmp(3) Then
                        Return False
                    End If
                End If
            Next i
        End If
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Follows the keywords FOR, =, TO, STEP in order. For "FOR I = 1 TO 10", FOR, = and TO match
    ''' and AVarBoucle reaches 3; adding STEP makes it 4; both counts are accepted.
    ''' </summary>
    Private Function LoopFOR(ByVal St As String) As Boolean
        Dim String1() As String
        Dim OpeneriBoucle() As String = {"FOR", "=", "TO", "STEP"}
        Dim i As Short, AVarBoucle As Short
        St = St.ToUpper.Trim
        String1 = St.Split(" ")
        If String1(0) <> OpeneriBoucle(0) Then Exit Function
        AVarBoucle = 0
        For i = 0 To CShort(String1.Length - 1)
            ' After a keyword matches, i is advanced once more, so the token that follows it (a
            ' name or a bound) is skipped.
            If String1(i) = OpeneriBoucle(AVarBoucle) And UBound(String1) > AVarBoucle Then AVarBoucle = AVarBoucle + 1 : i = i + 1
        Next i
        If AVarBoucle = 3 Or AVarBoucle = 4 Then LoopFOR = True Else LoopFOR = False
    End Function

    Private Function IsNEXT(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        If String1(0) = "NEXT" Then IsNEXT = True Else IsNEXT = False
    End Function

    Private Function LoopWHILE(ByVal St As String) As Boolean
        Dim String1() As String
        St = St.ToUpper.Trim
        String1 = St.Split(" ")

        If String1(0) = "WHILE" AndAlso _
            String1.Length > 1 AndAlso _
            String1(1) <> "=" Then
            LoopWHILE = True
        Else : LoopWHILE = False
        End If
    End Function
    Private Function IsWEND(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        If String1(0) = "WEND" Then IsWEND = True Else IsWEND = False
    End Function
    Private Function LoopIF(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        ' IF and ELSEIF need at least three tokens, with THEN as the last one.
        If UBound(String1) >= 2 And String1(0) = "IF" And String1(UBound(String1)) = "THEN" Then
            LoopIF = True
        Else
            LoopIF = False
        End If
    End Function
    Private Function IsELSEIF(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        If UBound(String1) >= 2 And String1(0) = "ELSEIF" And String1(UBound(String1)) = "THEN" Then
            IsELSEIF = True
        Else
            IsELSEIF = False
        End If
    End Function
    Private Function IsELSE(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        If String1(0) = "ELSE" Then
            IsELSE = True
        Else
            IsELSE = False
        End If
    End Function
    Private Function IsENDIF(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        If String1(0) = "ENDIF" Then
            IsENDIF = True
        Else
            IsENDIF = False
        End If
    End Function

    Private Function LoopSELECT(ByVal St As String) As Boolean
        Dim String1() As String
        LoopSELECT = False
        String1 = Split(Trim(UCase(St)), " ")
        If UBound(String1) >= 1 And String1(0) = "SELECT" Then
            LoopSELECT = True
        End If
    End Function

    Private Function IsCASE(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        If UBound(String1) >= 1 And String1(0) = "CASE" Then
            IsCASE = True
        Else
            IsCASE = False
        End If
    End Function
    Private Function IsENDSELECT(ByVal St As String) As Boolean
        Dim String1() As String = Split(Trim(UCase(St)), " ")
        If String1(0) = "ENDSELECT" Then
            IsENDSELECT = True
        Else
            IsENDSELECT = False
        End If
    End Function

    ''' <summary>
    ''' Scans forward from deb, counting nested IF and ENDIF through SyntTypeSyntaxe. The first ELSE
    ''' or ELSEIF at depth 1 is reported with its position. When none is met before the matching
    ''' ENDIF, NextWord stays ENDIF and posNextWord is that ENDIF. Reaching the end without a
    ''' matching ENDIF raises an error.
    ''' </summary>
    Private Sub EndLoopIF(ByVal Synt() As String, ByVal deb As Short, ByRef NextWord As String, ByRef posNextWord As Short, ByRef posENDIF As Short)
        NextWord = "ENDIF"
        Dim NIF As Short = 1
        deb = deb + 1
        While deb <= UBound(Synt)
            If SyntTypeSyntaxe(deb) = TypeSyntaxe.LoopIF Then
                NIF = NIF + 1
            ElseIf SyntTypeSyntaxe(deb) = TypeSyntaxe.IsEndIF Then
                NIF = NIF - 1
            End If
            If NIF = 0 Then
                If NextWord = "ENDIF" Then
                    posNextWord = deb
                End If
                posENDIF = deb
                Exit Sub
            ElseIf NIF = 1 And SyntTypeSyntaxe(deb) = TypeSyntaxe.IsElse And NextWord = "ENDIF" Then
                NextWord = "ELSE"
                posNextWord = deb
            ElseIf NIF = 1 And SyntTypeSyntaxe(deb) = TypeSyntaxe.IsElseIf And NextWord = "ENDIF" Then
                NextWord = "ELSEIF"
                posNextWord = deb
            End If
            deb = deb + 1
        End While
        Throw New InvalidCastException("Erreur: Problème de syntaxe dans la clause IF, un ENDIF est nécessaire !")
    End Sub

    ''' <summary>
    ''' Same scan for SELECT blocks, reporting the first CASE or ELSE at depth 1 and the matching
    ''' ENDSELECT.
    ''' </summary>
    Private Sub EndLoopSELECT(ByVal Synt() As String, ByVal deb As Integer, ByRef NextWord As String, ByRef posNextWord As Short, ByRef PosENDSELECT As Short)
        NextWord = "ENDSELECT"
        Dim NSELECT As Integer = 1
        deb = deb + 1
        While deb <= UBound(Synt)
            If SyntTypeSyntaxe(deb) = TypeSyntaxe.LoopSELECT Then
                NSELECT += 1
            ElseIf SyntTypeSyntaxe(deb) = TypeSyntaxe.IsEndSelect Then
                NSELECT -= 1
            End If
            If NSELECT = 0 Then
                If NextWord = "ENDSELECT" Then
                    posNextWord = deb
                End If
                PosENDSELECT = deb
                Exit Sub
            ElseIf NSELECT = 1 And SyntTypeSyntaxe(deb) = TypeSyntaxe.IsElse And NextWord = "ENDSELECT" Then
                NextWord = "ELSE"
                posNextWord = deb
            ElseIf NSELECT = 1 And SyntTypeSyntaxe(deb) = TypeSyntaxe.IsCase And NextWord = "ENDSELECT" Then
                NextWord = "CASE"
                posNextWord = deb
            End If
            deb = deb + 1
        End While
        Throw New InvalidCastException("Erreur: Problème de syntaxe dans la clause SELECT, un ENDSELECT est nécessaire !")
    End Sub
    ''' <summary>
    ''' Walks backwards over nested SELECT and ENDSELECT lines to the SELECT that owns a CASE. The
    ''' scan stops before the first line, so -1 is returned when that SELECT sits on the first line.
    ''' </summary>
    Private Function DebLoopSELECT(ByVal deb As Integer) As Integer
        Dim NSELECT As Integer = 1
        deb = deb - 1
        While deb > 0
            If SyntTypeSyntaxe(deb) = TypeSyntaxe.IsEndSelect Then
                NSELECT += 1
            ElseIf SyntTypeSyntaxe(deb) = TypeSyntaxe.LoopSELECT Then
                NSELECT -= 1
                If NSELECT = 0 Then
                    Return deb
                End If
            End If
            deb -= 1
        End While
        Return -1
    End Function

    ''' <summary>
    ''' Returns the NEXT that matches the FOR at deb, counting nested FORs, or raises an error when
    ''' there is none.
    ''' </summary>
    Private Function EndLoopFOR(ByVal Synt() As String, ByVal deb As Integer) As Integer
        Dim NFOR As Integer = 1
        deb = deb + 1
        While deb <= UBound(Synt)
            If SyntTypeSyntaxe(deb) = TypeSyntaxe.LoopFOR Then
                NFOR = NFOR + 1
            ElseIf SyntTypeSyntaxe(deb) = TypeSyntaxe.IsNext Then
                NFOR = NFOR - 1
            End If
            If NFOR = 0 Then
                Return deb
            End If
            deb = deb + 1
        End While

        Throw New InvalidCastException("Erreur: Problème de syntaxe dans la boucle FOR, un NEXT est nécessaire !")
    End Function

    ''' <summary>
    ''' Returns the first STOCK at or after deb, or 0, the function's default result, when there is
    ''' none.
    ''' </summary>
    Private Function EndSTOCK(ByVal Synt() As String, ByVal deb As Integer) As Integer
        Dim NFOR As Integer = 1
        While deb <= UBound(Synt)
            If SyntTypeSyntaxe(deb) = TypeSyntaxe.IsStock Then
                Return deb
            End If
            deb = deb + 1
        End While
    End Function
    ''' <summary>
    ''' Returns the WEND that matches the WHILE at deb, counting nested WHILEs, or raises an error
    ''' when there is none.
    ''' </summary>
    Private Function EndLoopWHILE(ByVal Synt() As String, ByVal deb As Integer) As Integer
        Dim NWhile As Integer = 1
        deb = deb + 1
        While deb <= UBound(Synt)
            If SyntTypeSyntaxe(deb) = TypeSyntaxe.LoopWHILE Then
                NWhile = NWhile + 1
            ElseIf SyntTypeSyntaxe(deb) = TypeSyntaxe.IsWend Then
                NWhile = NWhile - 1
            End If
            If NWhile = 0 Then
                Return deb
            End If
            deb = deb + 1
        End While
        Throw New InvalidCastException("Erreur: Problème de syntaxe dans la boucle WHILE, un WEND est nécessaire !")
    End Function

    ''' <summary>
    ''' True as soon as one character is an arithmetic operator, a parenthesis, a comparison sign or
    ''' a space.
    ''' </summary>
    Private Function IsOperation(ByVal St As String) As Boolean
        Dim i As Integer
        IsOperation = False
        For i = 1 To St.Length
            If InStr(1, "+-*/^()=<> ", Mid(St, i, 1)) > 0 Then Return True
        Next i
    End Function

    ''' <summary>
    ''' A MACVAR line needs text after the keyword that contains a comma, separating the name from
    ''' the expression.
    ''' </summary>
    Private Function IsMacVar(ByVal j As Integer) As Boolean
        Dim Concat As String = ""
        If UBound(Synt) >= j Then
            Dim St() As String = Split(Synt(j), " ")
            If St.Length > 1 And St(0).Trim.ToUpper = "MACVAR" Then
                Dim i As Integer
                For i = 1 To UBound(St)
                    Concat &= St(i)
                Next i
                If InStr(1, Concat, ",") > 0 Then Return True
            End If
        End If
    End Function

    Private Function IsListeMacVar(ByVal j As Integer) As Boolean
        Dim Concat As String = ""
        If UBound(Synt) >= j Then
            Dim St() As String = Split(Synt(j), " ")
            If St.Length > 1 And St(0).Trim.ToUpper = "LISTEMACVAR" Then
                Dim i As Integer
                For i = 1 To UBound(St)
                    Concat &= St(i)
                Next i
                If InStr(1, Concat, ",") > 0 Then Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Marks the lines that hold AND, OR or NOT as separate words, apart from structural lines. The
    ''' Or on the InStr positions is bitwise, so the result is non-zero exactly when at least one
    ''' word is found.
    ''' </summary>
    Private Sub IsLogicSynt()
        Dim i As Short, St() As String
        ReDim SyntLogic(UBound(Synt))
        For i = 0 To UBound(Synt)
            St = Synt(i).ToUpper.Split(" ")
            SyntLogic(i) = False
            If Not (St(0) = "OUVRE" Or _
                St(0) = "KEEP" Or _
                St(0) = "FORMAT" Or _
                St(0) = "LENGTH" Or _
                St(0) = "FOR" Or _
                St(0) = "STOCK" Or _
                St(0) = "NEXT" Or _
                St(0) = "FULLJOIN" Or _
                St(0) = "LEFTJOIN" Or _
                St(0) = "RIGHTJOIN" Or _
                St(0) = "INNERJOIN" Or _
                St(0) = "FULLMERGE" Or _
                St(0) = "LEFTMERGE" Or _
                St(0) = "RIGHTMERGE" Or _
                St(0) = "INNERMERGE") AndAlso _
                (InStr(UCase(Synt(i)), " AND ") Or _
                InStr(UCase(Synt(i)), " OR ") Or _
                InStr(UCase(Synt(i)), " NOT ")) <> 0 Then
                SyntLogic(i) = True
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Creates _N_ as a hidden, retained numeric variable set to 1, then walks the upper-cased raw
    ''' lines. "X = ..." creates X with an undefined type, provided the = stands apart as token 1.
    ''' "FOR I = ..." creates a numeric I, and RETAIN lines create retained variables.
    ''' </summary>
    Private Sub InitNewNom(ByVal fin As Integer)
        Dim i As Integer
        Dim St() As String

        PutNewNomSansKeep("_N_", "N", True)
        AffecteValue("_N_", CStr(1))

        For i = 0 To fin
            St = Synt(i).ToUpper.Trim.Split(" ")
            If St.Length > 1 Then
                If St(1) = "=" Then
                    'alors on initialise ou assigne la variable
                    If Variables.IsNouvelleVariable(St(0)) Then
                        PutNewNom(St(0), "NonDefini")
                    End If
                ElseIf St(0) = "RETAIN" Then
                    'On calcule les nouvelles variables
                    If Variables.IsNouvelleVariable(St(1)) Then
                        If St.Length > 2 Then
                            ' RETAIN CODE 'abc' creates a character variable holding 'ABC', quotes
                            ' and upper case included; RETAIN N 5 creates a numeric 5; RETAIN N
                            ' alone creates a numeric 0.
                            If St(2).StartsWith("'") Then
                                PutNewNom(St(1), "C", True)
                                Dim j As Integer
                                Dim s As String = ""
                                For j = 2 To St.Length - 1
                                    s &= St(j) & " "
                                Next j
                                AffecteValue(St(1), s.Trim)
                            Else
                                PutNewNom(St(1), "N", True)
                                AffecteValue(St(1), St(2))
                            End If
                        Else
                            PutNewNom(St(1), "N", True)
                            AffecteValue(St(1), "0")
                        End If
                    End If
                ElseIf St(0) = "FOR" And St.Length > 2 AndAlso St(2) = "=" Then
                    If Variables.IsNouvelleVariable(St(1)) Then
                        PutNewNom(St(1), "N")
                    End If
                End If
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Creates a variable that is left out of the output (not kept, dropped); nothing happens when
    ''' the name already exists.
    ''' </summary>
    Private Sub PutNewNomSansKeep(ByVal St As String, ByVal Typ As String)
        Dim TESTTVAR As Parseur.MyVariable
        If Variables.IsNouvelleVariable(St) Then
            TESTTVAR = New Parseur.MyVariable
            TESTTVAR.SetParams(St.ToUpper, Typ)
            TESTTVAR.IsKeep = False
            TESTTVAR.IsDrop = True
            If TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.C _
                Or TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                TESTTVAR.Valeur = ""
            Else
                TESTTVAR.Valeur = ","
            End If
            Variables.Add(TESTTVAR)
        End If
    End Sub

    Private Sub PutNewNomSansKeep(ByVal St As String, ByVal Typ As String, ByVal IsRetain As Boolean)
        Dim TESTTVAR As Parseur.MyVariable
        If Variables.IsNouvelleVariable(St) Then
            TESTTVAR = New Parseur.MyVariable
            TESTTVAR.SetParams(St.ToUpper, Typ)
            TESTTVAR.IsKeep = False
            TESTTVAR.IsDrop = True
            TESTTVAR.IsRetain = IsRetain
            If TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.C _
                Or TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                TESTTVAR.Valeur = ""
            Else
                TESTTVAR.Valeur = ","
            End If
            Variables.Add(TESTTVAR)
        End If
    End Sub

    ''' <summary>
    ''' Adds a variable under its upper-cased name and leaves its keep flags at their defaults; an
    ''' existing name is left as it is.
    ''' </summary>
    Private Sub PutNewNom(ByVal St As String, ByVal Typ As String)
        Dim TESTTVAR As Parseur.MyVariable
        If Variables.IsNouvelleVariable(St) Then
            TESTTVAR = New Parseur.MyVariable
            TESTTVAR.SetParams(St.ToUpper, Typ)
            If TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.C _
               Or TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                TESTTVAR.Valeur = ""
            Else
                TESTTVAR.Valeur = ","
            End If
            Variables.Add(TESTTVAR)
        End If
    End Sub

    Private Sub PutNewNom(ByVal St As String, ByVal Typ As String, ByVal IsRetain As Boolean)
        Dim TESTTVAR As Parseur.MyVariable
        If Variables.IsNouvelleVariable(St) Then
            TESTTVAR = New Parseur.MyVariable
            TESTTVAR.SetParams(St.ToUpper, Typ)
            TESTTVAR.IsRetain = IsRetain
            If TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.C _
                Or TESTTVAR.mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                TESTTVAR.Valeur = ""
            Else
                TESTTVAR.Valeur = ","
            End If
            Variables.Add(TESTTVAR)
        End If
    End Sub

    ''' <summary>
    ''' Gives each line's parser its variables and phrase according to the line kind. Condition
    ''' lines use the FormatCond text, and a CASE gets "(select) = (case)" built from its SELECT.
    ''' WHERE fills CalcWhereCond. Any other line containing = is an assignment whose right-hand
    ''' side becomes the phrase.
    ''' </summary>
    Private Sub InitFormatPhrase()
        Dim i As Integer, F() As String, IndNom As Integer
        Dim DebLoop As Integer
        ' Extends CalcLigne to cover lines appended after the parsers were created in Synthaxe.
        ReDim Preserve CalcLigne(UBound(SyntPhrase))
        For i = 0 To UBound(Synt)
            F = Split(SyntValue(i), "=")

            If LoopIF(SyntValue(i)) Then
                CalcLigne(i).PasseVariables(Me.Variables, GetEncoding)
                CalcLigne(i).Phrase = SyntFormat(i)
            ElseIf IsELSEIF(SyntValue(i)) Then
                CalcLigne(i).PasseVariables(Me.Variables, GetEncoding)
                CalcLigne(i).Phrase = SyntFormat(i)

            ElseIf LoopFOR(SyntValue(i)) Then
                CalcLigne(i).PasseVariables(Me.Variables, GetEncoding)
                CalcLigne(i).Phrase = SyntFormat(i)
            ElseIf IsCASE(SyntValue(i)) Then
                CalcLigne(i).PasseVariables(Me.Variables, GetEncoding)
                DebLoop = DebLoopSELECT(i)
                If DebLoop > 0 Then
                    CalcLigne(i).Phrase = "(" & SyntFormat(DebLoop) & ") = (" & SyntFormat(i) & ")"
                End If
            ElseIf LoopWHILE(SyntValue(i)) Then
                CalcLigne(i).PasseVariables(Me.Variables, GetEncoding)
                CalcLigne(i).Phrase = SyntFormat(i)
            ElseIf IsWhere(i) Then
                CalcWhereCond.PasseVariables(Me.Variables, GetEncoding)
                CalcWhereCond.Phrase = SyntFormat(i)
            ElseIf InStr(SyntValue(i), "=") > 0 Then
                If CalcLigne(i) Is Nothing Then
                    CalcLigne(i) = New Parseur.ClasseParseur
                End If
                CalcLigne(i).PasseVariables(Me.Variables, GetEncoding)
                ' For "TOTAL=A+B", the phrase is "A+B", and an undefined TOTAL takes the type the
                ' parser reports for it.
                SyntPhrase(i) = Trim(Mid(SyntValue(i), InStr(SyntValue(i), "=") + 1))
                CalcLigne(i).Phrase = SyntPhrase(i)
                IndNom = GetIndiceNom(F(0).Trim.ToUpper)
                If IndNom > -1 AndAlso _
                    Variables(IndNom).mType = Parseur.MyVariable.TypeDeVariable.NonDefini Then
                    Variables(IndNom).mType = Parseur.MyVariable.GetTypeVariable(CalcLigne(i).RenvoiType)
                End If
            End If

        Next i
    End Sub

    ''' <summary>
    ''' The tests run in a fixed order, and each line is classified by the first test it passes.
    ''' Declarative keywords are checked before block keywords, and a line that matches none is
    ''' Normal.
    ''' </summary>
    Private Sub InitFormatTypeSyntaxe()
        ReDim Preserve SyntTypeSyntaxe(UBound(SyntPhrase))
        For j As Integer = 0 To UBound(Synt)
            If j = 0 And IsOuvre() Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsOuvre
            ElseIf IsKeep(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsKeep
            ElseIf IsDrop(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsDrop
            ElseIf IsLength(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsLength
            ElseIf IsDeclare(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsDeclare
            ElseIf IsPrimaryKey(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsPrimaryKey
            ElseIf IsForeignKey(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsForeignKey
            ElseIf IsDefaultValue(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsDefaultValue
            ElseIf IsCheckValue(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsCheckValue
            ElseIf IsFormat(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsFormat
            ElseIf IsLabel(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsLabel
            ElseIf IsWhere(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsWhere
            ElseIf IsRetain(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsRetain
            ElseIf LoopFOR(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.LoopFOR
            ElseIf IsNEXT(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsNext
            ElseIf LoopIF(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.LoopIF
            ElseIf IsELSEIF(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsElseIf
            ElseIf IsELSE(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsElse
            ElseIf IsENDIF(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsEndIF
            ElseIf LoopSELECT(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.LoopSELECT
            ElseIf IsCASE(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsCase
            ElseIf IsENDSELECT(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsEndSelect
            ElseIf LoopWHILE(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.LoopWHILE
            ElseIf IsWEND(Synt(j)) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsWend
            ElseIf IsMacVar(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsMacVar
            ElseIf IsListeMacVar(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsListeMacVar
            ElseIf IsStock(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsStock
            ElseIf IsDelete(j) Then
                SyntTypeSyntaxe(j) = TypeSyntaxe.IsDelete
            Else
                SyntTypeSyntaxe(j) = TypeSyntaxe.Normal
            End If
        Next j
    End Sub

    ''' <summary>
    ''' Exact, case-sensitive comparison; names are stored upper-cased, so callers upper-case the
    ''' name first.
    ''' </summary>
    Private Function GetIndiceNom(ByVal Nom As String) As Integer
        Dim i As Integer
        For i = 0 To Variables.Count - 1
            If Variables(i).Nom = Nom Then
                Return i
            End If
        Next
        Return -1
    End Function

    Private Sub InitFormatCond()
        Dim i As Integer
        ReDim SyntFormat(UBound(Synt))
        For i = 0 To UBound(Synt)
            SyntFormat(i) = FormatCond(Synt(i))
        Next i
    End Sub

    ''' <summary>
    ''' Rewrites a table list such as "Ouvre A B(keep = (x))". Plain names are copied, and each name
    ''' followed by options is replaced by the temporary table that TraiteTable builds, numbered
    ''' from 1 in order. A line without any ( is returned unchanged. The example gives "Ouvre A
    ''' temp._Ouvre1" once double spaces are collapsed.
    ''' </summary>
    Private Function TableWithOptions(ByVal Methode As String, ByVal St As String) As String
        Dim St2 As String
        Dim N1 As Integer, N2 As Integer, Id As Integer, D As Integer, NV2 As Integer
        Dim NomTable As String, St1 As String, OpTable As String
        ' Starts the search after the keyword and the space that follows it.
        D = Len(Methode) + 2

        St2 = St
        Id = InStr(D, St, "(")
        If Id = 0 Then
            TableWithOptions = St
            Exit Function
        Else
            TableWithOptions = Methode
        End If
        Dim IdA As Integer
        N1 = 1
        N2 = D
        While N2 < Len(St)
            Id = InStr(N2, St, "(")
            NV2 = InStr(N2, St, " ")
            If NV2 = 0 And Id = 0 Then
                Exit While
            End If
            ' A space before the next (, or no ( left at all, means the next token is a plain
            ' name; otherwise the text up to the ( is a table with options.
            If NV2 <= Id Then
                If NV2 > 0 Then
                    St1 = Mid(St, N2, NV2 - N2 + 1)
                    TableWithOptions = TableWithOptions & " " & St1
                Else
                    St1 = Mid(St, N2, Len(St))
                    TableWithOptions = TableWithOptions & " " & St1
                    Exit While
                End If
                N2 = NV2 + 1
            Else
                NomTable = Mid(St, N2, Id - N2)
                IdA = FermePar(St, Id + 1)
                OpTable = Mid(St, Id + 1, IdA - Id - 2)
                TableWithOptions = TableWithOptions & " " & TraiteTable(NomTable, OpTable, N1)
                N1 = N1 + 1
                N2 = IdA + 1
            End If
        End While

        TableWithOptions = TableWithOptions.Replace("  ", " ")
    End Function

    ''' <summary>
    ''' Builds and compiles a small program that copies Table into temp._OuvreN. WHERE = (cond)
    ''' becomes an IF that deletes the rows where the condition fails, and RENAME = (old = new)
    ''' becomes the line "new = old" plus a drop of old. KEEP adds a Keep line, and DROP adds names
    ''' to drop.
    ''' </summary>
    Private Function TraiteTable(ByVal Table As String, ByVal Op As String, ByVal Indice As Integer) As String
        Dim Prog As String, Col() As String, V As String, Var1 As Short, VarTmp As String, Par As Short
        Prog = "Tab temp._Ouvre" & Format(Indice) & ";Ouvre " & Table & " ;"
        If InStr(1, UCase(Op), "WHERE = (") <> 0 Then
            ' The offset 9 is the length of "WHERE = (", so V starts just inside the parenthesis;
            ' V is then cut to its first Par - 2 characters, using the position FermePar gives.
            V = Mid(Op, InStr(1, UCase(Op), "WHERE = (") + 9, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)
            Prog = Prog & "If Not (" & V & ") Then;"
            Prog = Prog & "Delete;"
            Prog = Prog & "EndIf;"
        End If

        If InStr(1, UCase(Op), "RENAME = (") <> 0 Then


            V = Mid(Op, InStr(1, UCase(Op), "RENAME = (") + 10, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)
            Col = Split(V, " ")
            Var1 = 0
            VarTmp = ""
            ' Renames come in triples: "a = b c = d" gives the lines "b = a" and "d = c", and
            ' queues a and c for dropping.
            While Var1 + 2 <= UBound(Col)
                Prog = Prog & Col(Var1 + 2) & " " & Col(Var1 + 1) & " " & Col(Var1) & " ;"
                VarTmp = VarTmp & Col(Var1) & " "
                Var1 = Var1 + 3
            End While
        End If

        If InStr(1, UCase(Op), "KEEP = (") <> 0 Then
            V = Mid(Op, InStr(1, UCase(Op), "KEEP = (") + 8, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)
            Prog = Prog & " Keep " & V & ";"
            ' A KEEP option discards the drops queued by RENAME; the Keep line already drops every
            ' name it does not list.
            VarTmp = ""
        End If
        If InStr(1, UCase(Op), "DROP = (") <> 0 Then
            V = Mid(Op, InStr(1, UCase(Op), "DROP = (") + 8, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)
            VarTmp = VarTmp & V
        End If
        If VarTmp <> "" Then Prog = Prog & " Drop " & Trim(VarTmp) & ";"

        Prog = Prog & "Fintab;"
        TextPRG.Compile(Prog, True, True)
        ' The caller puts this name in place of the original table in the table list.
        TraiteTable = "temp._Ouvre" & Format(Indice)
    End Function

    ''' <summary>
    ''' Turns output options into program lines. A WHERE condition is joined with And to each WHERE
    ''' line, or added as a new line. Each RENAME triple adds "new = old", and KEEP adds a Keep
    ''' line. The old names of renames (unless KEEP is given) and the DROP names are appended to the
    ''' first DROP line, or to a new one.
    ''' </summary>
    Private Sub RajoutOptionsTableSortie(ByVal Op As String)
        Dim V As String, St() As String, Var1 As Integer, VarTmp As String, OkWhere As Boolean, Par As Integer, i As Integer

        If InStr(1, UCase(Op), "WHERE = (") <> 0 Then
            'NE PAS PASSER TOUT EN MAJUSCULE
            V = Mid(Op, InStr(1, UCase(Op), "WHERE = (") + 9, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)

            OkWhere = False
            For i = 0 To UBound(Synt)
                If IsWhere(i) Then
                    Synt(i) = Synt(i) & " And " & V
                    OkWhere = True
                End If
            Next i
            If Not OkWhere Then
                ReDim Preserve Synt(UBound(Synt) + 1)
                Synt(UBound(Synt)) = "Where " & V
            End If
        End If

        If InStr(1, UCase(Op), "RENAME = (") <> 0 Then
            V = Mid(Op, InStr(1, UCase(Op), "RENAME = (") + 10, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)

            St = Split(V, " ")

            Var1 = 0
            VarTmp = ""

            While Var1 + 2 <= UBound(St)
                ReDim Preserve Synt(UBound(Synt) + 1)
                Synt(UBound(Synt)) = St(Var1 + 2) & " " & St(Var1 + 1) & " " & St(Var1)
                VarTmp = VarTmp & St(Var1) & " "
                Var1 = Var1 + 3
            End While
        End If

        If InStr(1, UCase(Op), "KEEP = (") <> 0 Then
            V = Mid(Op, InStr(1, UCase(Op), "KEEP = (") + 8, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)

            ReDim Preserve Synt(UBound(Synt) + 1)
            Synt(UBound(Synt)) = "Keep " & V
            VarTmp = ""
        End If

        If InStr(1, UCase(Op), "DROP = (") <> 0 Then
            V = Mid(Op, InStr(1, UCase(Op), "DROP = (") + 8, Len(Op))
            Par = FermePar(V, 1)
            If Par > 0 Then V = Mid(V, 1, Par - 2)

            VarTmp = VarTmp & V
        End If

        If VarTmp <> "" Then
            OkWhere = False
            ' Only the first DROP line receives the names.
            For i = 0 To UBound(Synt)
                If IsDrop(i) Then
                    Synt(i) = Synt(i) & " " & VarTmp
                    OkWhere = True
                    Exit For
                End If
            Next i
            If Not OkWhere Then
                ReDim Preserve Synt(UBound(Synt) + 1)
                Synt(UBound(Synt)) = "Drop " & VarTmp
            End If
        End If

    End Sub

    ''' <summary>
    ''' With a keep list, copies only the listed columns of Source into a new FullDest file, keeping
    ''' the source encoding; names are upper-cased and unknown ones are ignored. Without a list, the
    ''' file is copied as is, overwriting FullDest.
    ''' </summary>
    Public Sub CopieFicSansDecomp(ByVal Source As String, ByVal FullDest As String, Optional ByVal KeepVar As String = "")
        Dim St() As String, TabKeep As Parseur.MyVariables
        'Hypothèse: Source et destination existent
        If KeepVar <> "" Then
            TabOld = New MyTable(0) {}
            TabOld(0) = New MyTable
            TabOld(0).Fichier = RenvoiFichier(Source, ".selrazo", False)
            Dim Attr As Parseur.MyVariables = Me.TabOld(0).VariablesAttributs

            'Destination
            TabNew.NouveauFichier = RenvoiFichier(FullDest, ".selrazo", False)
            Dim i As Integer
            TabNew.EncodeOUT = TabOld(0).EncodeIN
            St = Split(Trim(KeepVar.ToUpper), " ")

            Dim CurVar As Parseur.MyVariable
            For i = 0 To Attr.Count - 1
                CurVar = Attr(i)
                CurVar.IsDrop = True
                CurVar.IsKeep = False
            Next i

            For i = 0 To UBound(St)
                If Attr.VariableExiste(St(i)) Then
                    Attr.Variable(St(i)).IsKeep = True
                    Attr.Variable(St(i)).IsDrop = False
                End If
            Next i

            TabKeep = Attr.GetKeepVars
            TabNew.InitTab(TabKeep)

            TabNew.RempliBrutFromTable(TabOld(0), True)

        Else
            'Pas de Keep donc on recopie le fichier
            File.Copy(RenvoiFichier(Source, ".selrazo", False), _
                      RenvoiFichier(FullDest, ".selrazo", False), _
                      True)
        End If
    End Sub


#End Region

    ''' <summary>
    ''' Single point where InfoLog is raised; Execute also attaches it as the handler for TabNew's
    ''' messages while it runs.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
End Class
