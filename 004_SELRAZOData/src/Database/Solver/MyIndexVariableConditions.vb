' Collects the conditions a query puts on index variables and turns them into a set of row IDs.
' Entries are keyed by upper-cased variable name. The Add overloads merge compatible operators on
' the same variable and store incompatible ones under numbered keys, while the "_N_" key holds
' conditions on the row number itself. Solve can first replace the values to solve with values
' read from the current row bytes. It then folds all entries into one operator and one pair of
' bounds, and either lists row numbers against the table size or searches the index.
Imports Selrazo.Parseur
Imports Selrazo.Data.Database.Index

Namespace Database.Solver
	''' <summary>
	''' Built for either a table (row-number conditions) or an index (variable conditions). The
	''' constructor used decides which of DT or IX the parameterless Solve can use.
	''' </summary>
	Public Class MyIndexVariableConditions
        Inherits DictionaryBase
		Public DT As MyDatabaseTable
		Public IX As MyDatabaseIndex
        ''' <summary>
        ''' Set by the "_N_" Add overload. It makes Solve answer from row numbers over DT instead of
        ''' from IX.
        ''' </summary>
        Private IsN As Boolean
		''' <summary>
		''' Becomes true once any Add call passes IsSwitchable and is never reset. It makes
		''' Solve(DT, ABytes, Vars) call SwitchValeurs first.
		''' </summary>
		Public IsSwitchable As Boolean = False
		Public RIDs As MyRowIDArray
		Public Sub New(ByVal DT As MyDatabaseTable)
			Me.DT = DT
		End Sub
		Public Sub New(ByVal IX As MyDatabaseIndex)
			Me.IX = IX
		End Sub
		Default Public Property Item(ByVal VarName As String) As MyIndexVariableCondition
			Get
				' Any exception in the lookup, such as an entry that is not a
				' MyIndexVariableCondition, is swallowed and Nothing is returned. A missing key
				' also yields Nothing from the underlying hashtable.
				Try
					Return DirectCast(Me.Dictionary(VarName), MyIndexVariableCondition)
				Catch ex As Exception
				End Try
			End Get
			Set(ByVal Value As MyIndexVariableCondition)
				Me.Dictionary(VarName) = Value
			End Set
        End Property
		''' <summary>
		''' Throws if the key is already present, as the underlying dictionary does. The other
		''' overloads check or generate keys before calling it.
		''' </summary>
		Public Sub Add(ByVal VarName As String, ByVal P As MyIndexVariableCondition)
			Dictionary.Add(VarName, P)
		End Sub
		Public Sub Add(ByVal Var As MyVariable, ByVal Op As MyIndexVariableCondition.TypeOperation, ByVal Value As String, ByVal IsSwitchable As Boolean)
			If IsSwitchable Then Me.IsSwitchable = True
			' For a non-numeric variable, a value wrapped in single quotes loses them, so "'abc'"
			' becomes "abc". A lone "'" has length 1 and is kept as it is.
			If Not MyVariable.IsTypeNumeric(Var.mType) Then
				If Value.StartsWith("'") And Value.EndsWith("'") And Value.Length > 1 Then
					Value = Value.Substring(1, Value.Length - 2)
				End If
			End If
			' Keys are the upper-cased name, so conditions on "age" and "AGE" meet in one entry.
			If Not Dictionary.Contains(Var.Nom.ToUpper) Then
				Dim C As New MyIndexVariableCondition(Var, Op, Value)
				Add(Var.Nom.ToUpper, C)
			Else
				Dim C As MyIndexVariableCondition = Item(Var.Nom.ToUpper)
				' An operator the existing condition accepts is folded into it. Otherwise the new
				' condition goes under a numbered key such as "_1_AGE", which Solve(IX) later
				' splits out and intersects.
				If C.IsMergeableOperateur(Op) Then
					C.AddOp(Op, Value)
				Else
					Dim C3 As New MyIndexVariableCondition(Var, Op, Value)
					Add(GetFreeID(Var.Nom.ToUpper), C3)
				End If
			End If
		End Sub
		Public Sub Add(ByVal _N_ As Boolean, ByVal Op As MyIndexVariableCondition.TypeOperation, ByVal Value As String, ByVal IsSwitchable As Boolean)
            ' The Boolean argument only picks this overload. Conditions here are on the row number
            ' and always share the single "_N_" key.
            IsN = True
			If IsSwitchable Then Me.IsSwitchable = True
			' Quotes are stripped whatever the value, since there is no variable type to check.
			If Value.StartsWith("'") And Value.EndsWith("'") And Value.Length > 1 Then
				Value = Value.Substring(1, Value.Length - 2)
			End If
			If Not Dictionary.Contains("_N_") Then
                Dim C As New MyIndexVariableCondition(True, Op, Value)
				Add("_N_", C)
			Else
				' Unlike the variable overload, every further operator is merged with AddOp, with
				' no mergeability check.
				Item("_N_").AddOp(Op, Value)
			End If
		End Sub
		''' <summary>
		''' Tries "_1_V", "_2_V" and so on, and returns the first key not yet used. With "_1_AGE"
		''' taken, the result is "_2_AGE".
		''' </summary>
		Private Function GetFreeID(ByVal V As String) As String
			Dim i As Integer = 1
			While Dictionary.Contains("_" & i.ToString & "_" & V)
				i += 1
			End While
			Return "_" & i.ToString & "_" & V
		End Function
		''' <summary>
		''' The DT passed in is used both for SwitchValeurs and for row-number solving, while the
		''' index path uses the IX field given at construction. Switching rewrites the values to
		''' solve in place, so the same object can answer again for each new row.
		''' </summary>
		Public Function Solve(ByVal DT As MyDatabaseTable, ByVal ABytes As MyVariablesBytesArray, ByVal Vars As MyVariables) As MyRowIDArray
			If IsSwitchable Then SwitchValeurs(DT, ABytes, Vars)
            If IsN Then
                Return Solve(DT)
            Else
                Return Solve(IX)
            End If
        End Function
        ''' <summary>
        ''' Solves with the values already stored, using the DT or IX field. The instance must have
        ''' been built with the one that matches IsN.
        ''' </summary>
        Public Function Solve() As MyRowIDArray
            If IsN Then
                Return Solve(DT)
            Else
                Return Solve(IX)
            End If
        End Function
        ''' <summary>
        ''' Solves row-number conditions. The loop folds every entry into one operator OP and two
        ''' bounds: Str, the first value of the last entry seen, and StrF. Row numbers from 1 to
        ''' DT.Table.N are then listed directly, with no index lookup.
        ''' </summary>
        Private Function Solve(ByVal DT As MyDatabaseTable) As MyRowIDArray
            Dim Str As String = ""
            Dim StrF As String = ""
            ' OP starts as BetweenOuEqual, so a first between condition of any other kind sets its
            ' own operator.
            Dim OP As MyIndexVariableCondition.TypeOperation = MyIndexVariableCondition.TypeOperation.BetweenOuEqual
            Dim FOP As Boolean = False
            Dim Filtre As Boolean = False
            For Each DE As DictionaryEntry In Me
                Dim C As MyIndexVariableCondition = DE.Value
                Str = C.mValueToSolve1
                Select Case C.mOperation
                    ' Once a between is seen, FOP stays true and any later comparison is ignored.
                    ' StrF takes the between's second value as upper bound.
                    Case MyIndexVariableCondition.TypeOperation.BetweenOuEqual, MyIndexVariableCondition.TypeOperation.BetweenStrict, MyIndexVariableCondition.TypeOperation.BetweenStrictEqual, MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                        FOP = True
                        StrF = C.mValueToSolve2
                        Select Case C.mOperation
                            ' Two betweens with different open ends fold to a range open at both
                            ' ends. For example, BetweenStrictEqual followed by BetweenEqualStrict
                            ' gives BetweenStrict.
                            Case MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                                Select Case OP
                                    Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual : OP = MyIndexVariableCondition.TypeOperation.BetweenStrict
                                    Case MyIndexVariableCondition.TypeOperation.BetweenStrict : OP = MyIndexVariableCondition.TypeOperation.BetweenStrict
                                    Case Else : OP = MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                                End Select
                            Case MyIndexVariableCondition.TypeOperation.BetweenStrict : OP = MyIndexVariableCondition.TypeOperation.BetweenStrict
                            Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual
                                OP = C.mOperation
                            Case Else
                                OP = C.mOperation
                        End Select
                        Exit Select
                    Case MyIndexVariableCondition.TypeOperation.InferieurStrict, MyIndexVariableCondition.TypeOperation.SupeieurStrict, MyIndexVariableCondition.TypeOperation.InferieurOuEqual, MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                        ' Comparisons count only while no between has been seen. A strict bound
                        ' already in OP is kept over a non-strict one, so InferieurStrict followed
                        ' by InferieurOuEqual stays InferieurStrict.
                        If FOP = False Then
                            Filtre = True
                            Select Case C.mOperation
                                Case MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal : OP = MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict : OP = MyIndexVariableCondition.TypeOperation.InferieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                    End Select
                                Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal, MyIndexVariableCondition.TypeOperation.InferieurOuEqual : OP = MyIndexVariableCondition.TypeOperation.InferieurStrict
                                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict, MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.InferieurStrict
                                    End Select
                                Case MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal : OP = MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                        Case MyIndexVariableCondition.TypeOperation.SupeieurStrict : OP = MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                    End Select
                                Case MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal, MyIndexVariableCondition.TypeOperation.SuperieurOuEqual : OP = MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                    End Select
                            End Select
                            ' The comparison value becomes StrF, the bound the less-than cases
                            ' read. The greater-than cases read Str instead.
                            StrF = C.mValueToSolve1
                        End If
                    ' Each listed value is solved as a separate equality through a fresh instance,
                    ' and the results are united. The method returns here, so the other entries do
                    ' not affect the result.
                    Case MyIndexVariableCondition.TypeOperation.In
                        Dim RID As New MyRowIDArray
                        For I = 0 To C.LValues.Count - 1
                            Dim C2 As New MyIndexVariableCondition(True, MyIndexVariableCondition.TypeOperation.Equal, CStr(C.LValues.Item(I)))
                            Dim S2 As New MyIndexVariableConditions(DT)
                            S2.Add("_N_", C2)
                            RID = MyRowIDArray.Union(RID, S2.Solve(DT))
                        Next I
                        Return RID
                    Case Else
                        ' Equality and any other operator set StrF to the same value as Str.
                        StrF = C.mValueToSolve1
                End Select
            Next DE
            ' Non-numeric bounds give an empty result. StrF is only checked when a between needs
            ' it.
            If Not IsNumeric(Str) Then
                Return New MyRowIDArray
            ElseIf FOP = True AndAlso Not IsNumeric(StrF) Then
                Return New MyRowIDArray
            End If
            Dim _I_ As Integer = Convert.ToInt32(Str)
            Dim S_I_ As Integer = Convert.ToInt32(StrF)
            Dim R As New MyRowIDArray
            ' Every range is clamped to 1..DT.Table.N. With bounds 3 and 7 and N = 5,
            ' BetweenOuEqual gives 3, 4, 5 and BetweenStrict gives 4, 5. A lower bound above the
            ' upper one gives an empty loop.
            If FOP Then 'Between
                Select Case OP
                    Case MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                        For I As Integer = Math.Max(1, _I_) To Math.Min(S_I_ - 1, DT.Table.N)
                            R.Add(I)
                        Next I
                    Case MyIndexVariableCondition.TypeOperation.BetweenOuEqual
                        For I As Integer = Math.Max(1, _I_) To Math.Min(S_I_, DT.Table.N)
                            R.Add(I)
                        Next I
                    Case MyIndexVariableCondition.TypeOperation.BetweenStrict
                        For I As Integer = Math.Max(1, _I_ + 1) To Math.Min(S_I_ - 1, DT.Table.N)
                            R.Add(I)
                        Next I
                    Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual
                        For I As Integer = Math.Max(1, _I_ + 1) To Math.Min(S_I_, DT.Table.N)
                            R.Add(I)
                        Next
                    Case Else
                End Select
            Else
                ' One-sided ranges run to the table ends. With N = 10 and value 4, InferieurStrict
                ' gives 1 to 3 and SuperieurOuEqual gives 4 to 10.
                If Filtre Then
                    Select Case OP
                        Case MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                            For I As Integer = 1 To Math.Min(S_I_, DT.Table.N)
                                R.Add(I)
                            Next I
                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                            For I As Integer = 1 To Math.Min(S_I_ - 1, DT.Table.N)
                                R.Add(I)
                            Next I
                        Case MyIndexVariableCondition.TypeOperation.SupeieurStrict
                            For I As Integer = Math.Max(1, _I_ + 1) To DT.Table.N
                                R.Add(I)
                            Next I
                        Case MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                            For I As Integer = Math.Max(1, _I_) To DT.Table.N
                                R.Add(I)
                            Next I
                    End Select
                Else
                    ' Equality yields the single row number when it lies within 1..N, and an empty
                    ' result otherwise.
                    If _I_ >= 1 And _I_ <= DT.Table.N Then
                        R.Add(_I_)
                    End If
                End If
            End If
            Return R
        End Function
        Private Function Solve(ByVal IX As MyDatabaseIndex) As MyRowIDArray
            ' A second condition on a variable, under its numbered key (GetFreeID), is solved in the
            ' first one's place; the rows of the set without it and with it are intersected.
            For Each DE As DictionaryEntry In Me
                Dim C1 As MyIndexVariableCondition = DE.Value
                If CStr(DE.Key) <> C1.Var.Nom.ToUpper Then
                    ' Recursion ends because Sans drops the numbered entry and Avec holds it under
                    ' the plain name, replacing the condition that was there. Each call therefore
                    ' has one numbered key fewer.
                    Dim Sans As New MyIndexVariableConditions(IX), Avec As New MyIndexVariableConditions(IX)
                    For Each DE2 As DictionaryEntry In Me
                        If Not DE2.Key.Equals(DE.Key) Then Sans.Add(DE2.Key, DE2.Value) : Avec.Add(DE2.Key, DE2.Value)
                    Next
                    Avec(C1.Var.Nom.ToUpper) = C1
                    Return MyRowIDArray.Intersect(Sans.Solve(IX), Avec.Solve(IX))
                End If
            Next DE
            Dim IDs As New MyRowIDArray
            Dim FOP As Boolean = False, Filtre As Boolean = False
            ' The clones give two full key vectors, lower (From) and upper (To), so setting their
            ' values leaves the index's own variables unchanged.
            Dim VarsFrom As MyVariables = IX.mVariables.Clone
            Dim VarsTo As MyVariables = IX.mVariables.Clone
            Dim OP As MyIndexVariableCondition.TypeOperation = MyIndexVariableCondition.TypeOperation.BetweenOuEqual
            For Each DE As DictionaryEntry In Me
                Dim C As MyIndexVariableCondition = DE.Value
                ' Every condition writes its first value as the lower key. The upper key comes
                ' from the second value for a between and from the first value otherwise.
                VarsFrom.Variable(C.Var.Nom).Valeur = CStr(C.mValueToSolve1)
                Select Case C.mOperation
                    Case MyIndexVariableCondition.TypeOperation.BetweenOuEqual, MyIndexVariableCondition.TypeOperation.BetweenStrict, MyIndexVariableCondition.TypeOperation.BetweenStrictEqual, MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                        FOP = True
                        VarsTo.Variable(C.Var.Nom).Valeur = CStr(C.mValueToSolve2)
                        Select Case C.mOperation
                            Case MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                                Select Case OP
                                    Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual : OP = MyIndexVariableCondition.TypeOperation.BetweenStrict
                                    Case MyIndexVariableCondition.TypeOperation.BetweenStrict : OP = MyIndexVariableCondition.TypeOperation.BetweenStrict
                                    Case Else : OP = MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                                End Select
                            Case MyIndexVariableCondition.TypeOperation.BetweenStrict : OP = MyIndexVariableCondition.TypeOperation.BetweenStrict
                            Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual
                                OP = C.mOperation
                            Case Else
                                OP = C.mOperation
                        End Select
                    ' Folding works as in the row-number path, with one addition. Different
                    ' replaces OP outright and is later answered as the union of the strictly
                    ' lower and strictly higher rows.
                    Case MyIndexVariableCondition.TypeOperation.InferieurStrict, MyIndexVariableCondition.TypeOperation.SupeieurStrict, MyIndexVariableCondition.TypeOperation.InferieurOuEqual, MyIndexVariableCondition.TypeOperation.SuperieurOuEqual, MyIndexVariableCondition.TypeOperation.Different
                        If FOP = False Then
                            Filtre = True
                            Select Case C.mOperation
                                Case MyIndexVariableCondition.TypeOperation.Different : OP = C.mOperation
                                Case MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal : OP = MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict : OP = MyIndexVariableCondition.TypeOperation.InferieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                    End Select
                                Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal, MyIndexVariableCondition.TypeOperation.InferieurOuEqual : OP = MyIndexVariableCondition.TypeOperation.InferieurStrict
                                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict, MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.InferieurStrict
                                    End Select
                                Case MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal : OP = MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                        Case MyIndexVariableCondition.TypeOperation.SupeieurStrict : OP = MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                    End Select
                                Case MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                    Select Case OP
                                        Case MyIndexVariableCondition.TypeOperation.Equal, MyIndexVariableCondition.TypeOperation.SuperieurOuEqual : OP = MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                        Case Else : OP = MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                    End Select
                            End Select
                            VarsTo.Variable(C.Var.Nom).Valeur = CStr(C.mValueToSolve1)
                        End If
                    ' Each listed value is looked up as an equality with the key vectors built so
                    ' far, and the results are united. The method returns here.
                    Case MyIndexVariableCondition.TypeOperation.In
                        For I = 0 To C.LValues.Count - 1
                            Dim C2 As New MyIndexVariableCondition(C.Var, MyIndexVariableCondition.TypeOperation.Equal, CStr(C.LValues.Item(I)))
                            IDs = MyRowIDArray.Union(IDs, C2.SolveEqual(IX, VarsFrom, VarsTo))
                        Next I
                        Return IDs
                    Case Else
                        VarsTo.Variable(C.Var.Nom).Valeur = CStr(C.mValueToSolve1)
                End Select
            Next DE
            ' A unique index uses every index variable as a key part. If a clone has no variable
            ' at a position, the search stops with the empty IDs.
            If IX.IsUnique = True Then
                Dim TVF(IX.mVariables.Count - 1) As String, TVT(IX.mVariables.Count - 1) As String
                For I As Integer = 0 To IX.mVariables.Count - 1
                    Dim VF As MyVariable = VarsFrom.Item(I)
                    Dim VT As MyVariable = VarsTo.Item(I)
                    If Not VF Is Nothing Then TVF(I) = VF.Valeur Else Return IDs
                    ' The upper key is only gathered when a between is being solved.
                    If FOP Then If Not VT Is Nothing Then TVT(I) = VT.Valeur Else Return IDs
                Next
                ' A between is searched with both key vectors, while comparisons and equality use
                ' only the lower one.
                If FOP Then 'Between
                    Select Case OP
                        Case MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                            Return IX.SearchBetweenEgalStrict(TVF, TVT)
                        Case MyIndexVariableCondition.TypeOperation.BetweenOuEqual
                            Return IX.SearchBetween(TVF, TVT)
                        Case MyIndexVariableCondition.TypeOperation.BetweenStrict
                            Return IX.SearchBetweenStrict(TVF, TVT)
                        Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual
                            Return IX.SearchBetweenStrictEgal(TVF, TVT)
                        Case Else
                    End Select
                Else
                    If Filtre Then
                        Select Case OP
                            Case MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                Return IX.SearchInferieurOuEgal(TVF)
                            Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                                Return IX.SearchInferieurStrict(TVF)
                            Case MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                Return IX.SearchSuperieurStrict(TVF)
                            Case MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                Return IX.SearchSuperieurOuEgal(TVF)
                            Case MyIndexVariableCondition.TypeOperation.Different
                                Return MyRowIDArray.Union(IX.SearchInferieurStrict(TVF), IX.SearchSuperieurStrict(TVF))
                        End Select
                    Else
                        ' With no between or comparison, an exact search on the full key is made.
                        Return IX.SearchEgal(TVF, False)
                    End If
                End If
            Else
                ' These arrays hold Count - 1 parts, so for a non-unique index the last index
                ' variable never enters the key.
                Dim TVF(IX.mVariables.Count - 2) As String, TVT(IX.mVariables.Count - 2) As String
                For I As Integer = 0 To IX.mVariables.Count - 2
                    Dim VF As MyVariable = VarsFrom.Item(I)
                    Dim VT As MyVariable = VarsTo.Item(I)
                    ' A missing lower key part here returns a new empty array rather than IDs.
                    ' Both are empty at this point, since an In condition has already returned.
                    If VF IsNot Nothing Then TVF(I) = VF.Valeur Else Return New MyRowIDArray
                    If FOP Then If Not VT Is Nothing Then TVT(I) = VT.Valeur Else Return IDs
                Next
                If FOP Then 'Between
                    Select Case OP
                        Case MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                            Return IX.SearchBetweenEgalStrict(TVF, TVT)
                        Case MyIndexVariableCondition.TypeOperation.BetweenOuEqual
                            Return IX.SearchBetween(TVF, TVT)
                        Case MyIndexVariableCondition.TypeOperation.BetweenStrict
                            Return IX.SearchBetweenStrict(TVF, TVT)
                        Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual
                            Return IX.SearchBetweenStrictEgal(TVF, TVT)
                        Case Else
                    End Select
                Else
                    If Filtre Then
                        Select Case OP
                            Case MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                                Return IX.SearchInferieurOuEgal(TVF)
                            Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                                Return IX.SearchInferieurStrict(TVF)
                            Case MyIndexVariableCondition.TypeOperation.SupeieurStrict
                                Return IX.SearchSuperieurStrict(TVF)
                            Case MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                                Return IX.SearchSuperieurOuEgal(TVF)
                            Case MyIndexVariableCondition.TypeOperation.Different
                                Return MyRowIDArray.Union(IX.SearchInferieurStrict(TVF), IX.SearchSuperieurStrict(TVF))
                        End Select
                    Else
                        Return IX.SearchEgal(TVF, False)
                    End If
                End If
            End If
        End Function
        ''' <summary>
        ''' For each condition, removes "__" &amp; alias &amp; "_" from the written values. When
        ''' what remains names a variable of Vars, that variable's value for the current row is read
        ''' from ABytes and replaces the value to solve. mValue1 and mValue2 keep the written text,
        ''' so the next row is switched from the same source.
        ''' </summary>
        Public Function SwitchValeurs(ByVal DT As MyDatabaseTable, ByVal ABytes As MyVariablesBytesArray, ByVal Vars As MyVariables) As MyIndexVariableConditions
            For Each DE As DictionaryEntry In Me
                Dim C As MyIndexVariableCondition = DE.Value
                Dim S1 As String = ""
                If Not C.mValue1 = Nothing Then S1 = Selrazo.Config.MyEditeurFonctions.ReplaceChaineCase(C.mValue1, "__" & DT.Alias & "_", "")
                Dim S2 As String = ""
                If Not C.mValue2 = Nothing Then S2 = Selrazo.Config.MyEditeurFonctions.ReplaceChaineCase(C.mValue2, "__" & DT.Alias & "_", "")
                ' S1 and S2 stay empty when the written value is Nothing. They then only switch if
                ' Vars reports a variable for that name.
                If Vars.VariableExiste(S1) Then
                    Dim i1 As Integer = Vars.IndiceVariable(S1)
                    C.mValueToSolve1 = ABytes.GetValue(i1, Vars, Vars.EncodeIN)
                End If
                If Vars.VariableExiste(S2) Then
                    Dim i2 As Integer = Vars.IndiceVariable(S2)
                    C.mValueToSolve2 = ABytes.GetValue(i2, Vars, Vars.EncodeIN)
                End If
            Next DE
        End Function
	End Class
End Namespace
