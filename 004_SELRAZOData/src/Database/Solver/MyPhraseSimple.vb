' Parses one comparison "left OP right", optionally preceded by NOT, against the columns of a
' table. The parser finds which side names a column of DT or the "_N_" name, and keeps the other
' side as the value. It also keeps the operator, with any NOT folded in, and the item list for IN.
' When neither side is a column of DT, the phrase is parsed again against DT2 and kept in
' PhraseDT2. MyPhraseSolverArray is a typed list of MyPhraseSolver.
Imports Selrazo.Config
Imports Selrazo.Parseur

Namespace Database.Solver
Public Class MyPhraseSimple

    Public DT As MyDatabaseTable
    Public DT2 As MyDatabaseTable
    Public PhraseDT2 As MyPhraseSimple
    Public Var As New MyVariable
    Public IsN As Boolean = False
    Public mPhrase As String
    Public [Alias] As String
    Public Alias2 As String
    Public mValue As String
    Public LValues As New MyStringArray
    Public IsValide As Boolean = False
    Public IsSwitchable As Boolean = True
    Public [IsNot] As Boolean = False

    Public Operateur As MyIndexVariableCondition.TypeOperation
    ''' <summary>
    ''' DT must be set because its Alias is read; DT2 may be Nothing. Phrase and both aliases are
    ''' stored first because ValidatePhraseSimple reads them.
    ''' </summary>
    Sub New(ByVal DT As MyDatabaseTable, ByVal DT2 As MyDatabaseTable, ByVal Phrase As String)
        Me.DT = DT
        Me.DT2 = DT2
        Me.Phrase = Phrase
        [Alias] = DT.Alias
        If DT2 IsNot Nothing Then
            Alias2 = DT2.Alias
        End If
        IsValide = ValidatePhraseSimple()

    End Sub
    ''' <summary>
    ''' Phrase contenant l'operation 
    ''' Format = VAR1 OP VAR2
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Phrase() As String
        Get
            Return mPhrase
        End Get
        Set(ByVal Value As String)
            mPhrase = Value
        End Set
    End Property

    Public Function ValidatePhraseSimple() As Boolean
        Dim lVars As MyVariables
        Dim lsOperation As MyStringArray
        Dim LOP As String


        lVars = DT.Table.mVariables
        If Phrase = "" Then
            Return False
        End If

        ' Tokens are cut at spaces, and the empty tokens left by repeated spaces are removed. A
        ' valid phrase must leave exactly three tokens, or four with a leading NOT, so a value
        ' cannot contain spaces: "A IN (1, 2)" fails while "A IN (1,2)" passes.
        lsOperation = MyCodeFonctions.GetArrayValues(Phrase, " ")

        For i As Integer = lsOperation.Count - 1 To 0 Step -1
            If lsOperation(i) = "" Then
                lsOperation.RemoveAt(i)
            End If
        Next

        If lsOperation.Count = 4 AndAlso lsOperation(0).ToUpper = "NOT" Then
            [IsNot] = True
            lsOperation.RemoveAt(0)
        End If

        If lsOperation.Count = 3 Then
            Dim var1 As String
            Dim var2 As String
            LOP = lsOperation(1)

            var1 = lsOperation(0)
            var2 = lsOperation(2)
            ' Removing "__" & Alias & "_" lets a name qualified with this table's alias match a
            ' column.
            Dim lVar1 As String = MyEditeurFonctions.ReplaceChaineCase(var1, "__" & [Alias] & "_", "")
            Dim lVar2 As String = MyEditeurFonctions.ReplaceChaineCase(var2, "__" & [Alias] & "_", "")
            'Si VAR est la variable
            If lVar1.ToUpper = "_N_" Or lVar2.ToUpper = "_N_" _
            Or lVars.VariableExiste(lVar1) Or lVars.VariableExiste(lVar2) Then
                ' "_N_" is looked for on either side before any column name, left side before
                ' right; mValue keeps the other token exactly as written.
                If lVar1.ToUpper = "_N_" Then
                    IsN = True
                    mValue = var2
                ElseIf lVar2.ToUpper = "_N_" Then
                    IsN = True
                    mValue = var1
                ElseIf lVars.VariableExiste(lVar1) Then
                    Var = lVars.Variable(lVar1)
                    mValue = var2
                ElseIf lVars.VariableExiste(lVar2) Then
                    Var = lVars.Variable(lVar2)
                    mValue = var1
                End If

                ' IsSwitchable becomes False when the value is a literal of the column's kind: "A
                ' = 5" with a numeric A, "_N_ = 3", or "NAME = 'x'" with a non-numeric NAME. A
                ' value that is another name, as in "A = B", leaves it True.
                If IsNumeric(mValue) And (MyVariable.IsTypeNumeric(Var.mType) Or IsN) Then
                    IsSwitchable = False
                ElseIf MyVariable.IsTypeNumeric(Var.mType) = False Then
                    If mValue.StartsWith("'") And mValue.EndsWith("'") Then
                        IsSwitchable = False
                    Else
                        IsSwitchable = True
                    End If
                Else
                    IsSwitchable = True
                End If
            Else 'Si VAR n'est pas la variable
                'DT2 est la table associée a Var
                If DT2 IsNot Nothing Then
                    ' The same text is parsed against DT2 alone and accepted only when it is valid
                    ' there and compares to a literal. This returns before the operator is read,
                    ' so Operateur keeps its default value and the parsed details live in
                    ' PhraseDT2.
                    PhraseDT2 = New MyPhraseSimple(DT2, Nothing, Me.Phrase)
                    If PhraseDT2.IsValide And PhraseDT2.IsSwitchable = False Then
                        'Il faut dire que Cette Clause est inversable
                        IsSwitchable = PhraseDT2.IsSwitchable
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If

            ' Example: "NOT A >= 5" yields IsNot, Var A and value "5", with SuperieurOuEqual
            ' turned into InferieurStrict.
            Operateur = MyIndexVariableCondition.GetOperateur(LOP)
            If Operateur = MyIndexVariableCondition.TypeOperation.Aucun Then
                Return False
            ElseIf Operateur = MyIndexVariableCondition.TypeOperation.In Then
                ' For IN, mValue keeps the list text and LValues holds its comma-separated items,
                ' quotes kept.
                mValue = MyCodeFonctions.GetStringDansParentheses(mValue, 0)
                LValues = MyCodeFonctions.GetArrayValues(mValue, ",")
            End If

            If [IsNot] Then
                Operateur = MyIndexVariableCondition.GetNotOperateur(Operateur)
            End If

        Else
            Return False
        End If
        Return True
    End Function

End Class


Public Class MyPhraseSolverArray
    Inherits ArrayList

    ''' <summary>
    ''' Indexeur Par default
    ''' </summary>
    ''' <param name="Index"></param>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Default Property Item(ByVal Index As Integer) As MyPhraseSolver
        Get
            ' CType throws InvalidCastException if an item that is not a MyPhraseSolver was stored
            ' through the base ArrayList methods.
            Return CType(MyBase.Item(Index), MyPhraseSolver)
        End Get
        Set(ByVal Value As MyPhraseSolver)
            MyBase.Item(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Ajout d'un element à la Collection
    ''' </summary>
    ''' <param name="T">element à rajouter</param>
    ''' <remarks></remarks>
    Public Overloads Sub Add(ByVal T As MyPhraseSolver)
        MyBase.Add(T)
    End Sub

    ''' <summary>
    ''' Insertion d'un element dans à la Collection
    ''' </summary>
    ''' <param name="Index">Index de l'element à inseret</param>
    ''' <param name="T">element à rajouter</param>
    ''' <remarks></remarks>
    Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyPhraseSolver)
        MyBase.Insert(Index, T)
    End Sub

End Class
End Namespace
