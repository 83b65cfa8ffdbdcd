' Resolves a WHERE phrase into sets of row ids for a table DT and an optional second table DT2,
' using the database's indexes. The constructor splits the phrase on top-level OR into child
' solvers, unwraps NOT(...) into one complemented child, or else hands the AND conjunction to
' MyAndPhraseSimpleArray. Conditions that are not switchable are solved at once into RIDsNotSwitch
' and RIDsNotSwitch2, while switchable ones are bound to covering indexes as
' MyIndexVariableConditions. Indexes are picked greedily from the widest, and temporary indexes
' built for uncovered variables are tracked in IXToDrop, which Dispose unregisters. At run time
' Solve(ABytes, Vars) first pushes the values through SwitchValeurs and then combines the
' condition results; IsValide False means the phrase could not be mapped this way.
Imports Selrazo.Data.Database.Index
Imports Selrazo.Config
Imports Selrazo.Parseur
Namespace Database.Solver
    Public Class MyPhraseSolver
        Public mVariables As New MyVariables
        ' Contient la phrase complete (clause where)
        Public mPhrase As String
        ''' <summary>
        ''' Main table: its indexes, its row count N and its alias drive the solving, and every
        ''' condition whose simple phrase carries no PhraseDT2 applies to it.
        ''' </summary>
        Public DT As MyDatabaseTable
        ''' <summary>
        ''' Optional second table, may be Nothing; then every DT2 step (index scan, temporary
        ''' indexes, RIDsNotSwitch2) is skipped.
        ''' </summary>
        Public DT2 As MyDatabaseTable
        Public [Alias] As String
        ''' <summary>
        ''' Set True only once the whole phrase has been mapped to row-id sets and indexes; with
        ''' False the caller cannot use Solve for this phrase.
        ''' </summary>
        Public IsValide As Boolean = False
        ''' <summary>
        ''' True when the AND conjunction has at least one switchable IsN condition; those
        ''' conditions go into IVCsN on the table itself rather than into an index.
        ''' </summary>
        Public HasNClause As Boolean = False
        ''' <summary>
        ''' True when this solver wraps NOT(...) and its child still needs run-time values, so Solve
        ''' complements the child's full result against the row count.
        ''' </summary>
        Public IsNotClause As Boolean = False
        ''' <summary>
        ''' Child solvers that still hold run-time work: one for each such OR part, or the single
        ''' NOT child. When it is not empty, SwitchValeurs and Solve delegate to it.
        ''' </summary>
        Private ArraySolver As New MyPhraseSolverArray
        ''' <summary>
        ''' Set only for a plain AND phrase; it stays Nothing for OR and NOT phrases, which is why
        ''' several methods test it before use.
        ''' </summary>
        Private ArrayAndPhrasesSimples As MyAndPhraseSimpleArray
        ''' <summary>
        ''' Switchable DT variables not yet covered by a chosen index; entries are removed as
        ''' indexes are picked, and any leftover makes the phrase invalid.
        ''' </summary>
        Private ListeVars As New MyVariablesArray
        ''' <summary>
        ''' Non-switchable DT variables still uncovered; leftovers get temporary one-column indexes
        ''' in CreeIndexNotSwitch.
        ''' </summary>
        Private ListeVarsNotSwithable As New MyVariablesArray
        ''' <summary>
        ''' Same role as ListeVarsNotSwithable, for the variables of DT2 conditions.
        ''' </summary>
        Private ListeVarsNotSwithable2 As New MyVariablesArray

        ''' <summary>
        ''' Filled alongside the three working lists but never trimmed by index selection, so they
        ''' keep every variable the phrase used.
        ''' </summary>
        Public KeepListeVars As New MyVariablesArray
        Public KeepListeVarsNotSwithable As New MyVariablesArray
        Public KeepListeVarsNotSwithable2 As New MyVariablesArray

        ''' <summary>
        ''' Conditions of the switchable IsN clauses, built on DT itself rather than on an index and
        ''' solved as one set.
        ''' </summary>
        Private IVCsN As MyIndexVariableConditions
        ''' <summary>
        ''' One condition set for each chosen switchable index, rebuilt by ConstruitIVCs.
        ''' </summary>
        Private IVCsArray As New MyIndexVariableConditionsArray

        ' Contient les index qui peuvent être utilisés par la phrase
        Private IXArray As New MyDatabaseIndexArray
        ''' <summary>
        ''' Indexes of DT2, gathered in the same scan as IXArray.
        ''' </summary>
        Private IXArray2 As New MyDatabaseIndexArray

        ''' <summary>
        ''' Indexes chosen to cover the switchable variables; ConstruitIVCs builds one condition set
        ''' over each.
        ''' </summary>
        Public IXUsableArray As New MyDatabaseIndexArray

        ''' <summary>
        ''' Indexes used for the non-switchable variables of DT; ConstruitIVCsNotSwitch solves the
        ''' ones it finds there once, during construction.
        ''' </summary>
        Public IXUsableArrayNotSwitch As New MyDatabaseIndexArray
        Public IXUsableArrayNotSwitch2 As New MyDatabaseIndexArray

        ''' <summary>
        ''' Temporary indexes this solver created and registered in the database; Dispose removes
        ''' them.
        ''' </summary>
        Public IXToDrop As New MyDatabaseIndexArray


        ''' <summary>
        ''' Rows fixed at construction by conditions that need no run-time value; Nothing means no
        ''' such restriction. For an OR phrase it is the union of the parts, for NOT the complement
        ''' of the child's.
        ''' </summary>
        Public RIDsNotSwitch As MyRowIDArray
        ''' <summary>
        ''' The same for DT2; Solve does not read it, callers get it through GetFirstLevelRIDs2.
        ''' </summary>
        Public RIDsNotSwitch2 As MyRowIDArray
        ''' <summary>
        ''' Union of the rows of OR parts that were fully resolved at construction; Solve adds it
        ''' back into the OR result.
        ''' </summary>
        Private RIDsOrResolved As MyRowIDArray

        ''' <summary>
        ''' Builds the plan for Where over DT and DT2. Three shapes are handled: a top-level OR, a
        ''' single NOT(...), or an AND conjunction; only the last goes on to index selection, the
        ''' other two exit early. Sub-solvers are built by recursion, so nested OR and NOT phrases
        ''' are taken apart to any depth.
        ''' </summary>
        Public Sub New(ByVal DT As MyDatabaseTable, ByVal DT2 As MyDatabaseTable, ByVal Where As String)

            Me.DT = DT
            Me.DT2 = DT2
            mPhrase = Where
            [Alias] = DT.Alias
            ' voir si c'est un phrase multi niveaux

            Dim Phrase As String = MyEditeurFonctions.NettoyeSyntaxe(Me.Phrase, False)
            ' Splits on " OR " only at the first parenthesis level, so a parenthesised OR stays
            ' inside one part.
            Dim PhrasesOr As MyStringArray = MyCodeFonctions.GetFirstLevelArrayValues(Phrase, " OR ", "(", ")")

            If PhrasesOr.Count > 1 Then
                ' Boucler et décomposer les phrases
                Dim i As Integer = 0
                ' Each part becomes its own solver; construction-time rows are unioned, since a
                ' row satisfying any part satisfies the OR.
                For i = 0 To PhrasesOr.Count - 1
                    Dim Msolver As New MyPhraseSolver(DT, DT2, PhrasesOr(i))
                    If Msolver.IsValide Then
                        If Msolver.RIDsNotSwitch IsNot Nothing Then
                            If Me.RIDsNotSwitch Is Nothing Then
                                Me.RIDsNotSwitch = Msolver.RIDsNotSwitch
                            Else
                                Me.RIDsNotSwitch = MyRowIDArray.Union(Me.RIDsNotSwitch, Msolver.RIDsNotSwitch)
                            End If
                        End If
                        If Msolver.RIDsNotSwitch2 IsNot Nothing Then
                            If Me.RIDsNotSwitch2 Is Nothing Then
                                Me.RIDsNotSwitch2 = Msolver.RIDsNotSwitch2
                            Else
                                Me.RIDsNotSwitch2 = MyRowIDArray.Union(Me.RIDsNotSwitch2, Msolver.RIDsNotSwitch2)
                            End If
                        End If
                        ' A part is kept for Solve only when some run-time work remains. A part
                        ' fully resolved here contributes its rows through RIDsOrResolved.
                        If Msolver.GetPhraseFirstLevel <> "" Then
                            Me.ArraySolver.Add(Msolver)
                        ElseIf Me.RIDsOrResolved Is Nothing Then
                            Me.RIDsOrResolved = Msolver.RIDsNotSwitch
                        ElseIf Msolver.RIDsNotSwitch IsNot Nothing Then
                            Me.RIDsOrResolved = MyRowIDArray.Union(Me.RIDsOrResolved, Msolver.RIDsNotSwitch)
                        End If
                    Else
                        ' The rows of the parts solved so far are dropped: the caller's parser then
                        ' reads the whole phrase.
                        Me.RIDsNotSwitch = Nothing
                        Me.RIDsNotSwitch2 = Nothing
                        Me.IsValide = False
                        Exit Sub
                    End If
                Next
                ' No index scan is done for an OR phrase: each part has already chosen its own
                ' indexes.
                Me.IsValide = True
                Exit Sub
            Else
                ' phrase simple, construire les variantes and, les tester et les appliquer
                If PhrasesOr.Count = 1 AndAlso (Phrase.ToUpper.StartsWith("NOT(") And Phrase.EndsWith(")")) Then
                    ' Inversion de la phrase et retour
                    Phrase = MyCodeFonctions.GetStringDansParentheses(Phrase, 1)
                    ' The inner phrase is solved as an ordinary phrase; its construction-time rows
                    ' are then complemented against DT.Table.N, or DT2's N, because NOT of a fixed
                    ' set of rows is the rest of the table.
                    Dim Msolver As New MyPhraseSolver(DT, DT2, Phrase)
                    If Msolver.IsValide Then
                        If Msolver.RIDsNotSwitch IsNot Nothing Then
                            If Me.RIDsNotSwitch Is Nothing Then
                                Me.RIDsNotSwitch = MyRowIDArray.Complementaire(Msolver.RIDsNotSwitch, Me.DT.Table.N)
                            Else
                                Me.RIDsNotSwitch = MyRowIDArray.Intersect(Me.RIDsNotSwitch, MyRowIDArray.Complementaire(Msolver.RIDsNotSwitch, Me.DT.Table.N))
                            End If
                        End If
                        If Msolver.RIDsNotSwitch2 IsNot Nothing Then
                            If Me.RIDsNotSwitch2 Is Nothing Then
                                Me.RIDsNotSwitch2 = MyRowIDArray.Complementaire(Msolver.RIDsNotSwitch2, Me.DT2.Table.N)
                            Else
                                Me.RIDsNotSwitch2 = MyRowIDArray.Intersect(Me.RIDsNotSwitch2, MyRowIDArray.Complementaire(Msolver.RIDsNotSwitch2, Me.DT2.Table.N))
                            End If
                        End If
                        ' If the child still needs run-time values it is kept, and IsNotClause
                        ' makes Solve complement the child's whole result.
                        If Msolver.GetPhraseFirstLevel <> "" Then
                            Me.ArraySolver.Add(Msolver)
                            Me.IsNotClause = True
                        End If
                        Me.IsValide = True
                    Else
                        Me.IsValide = False
                    End If
                    Exit Sub
                Else
                    ' Phrase simple, construire les variantes and, les tester et les appliquer
                    Me.ArrayAndPhrasesSimples = New MyAndPhraseSimpleArray(DT, DT2, Phrase)
                    ' CONSTRUIRE LES IVCSN ET L'ENUMERER SI ELLES SONT POSSIBLES
                    ' mais aussi
                    ' Construire la liste des variables 
                    Me.IVCsN = New MyIndexVariableConditions(Me.DT)
                    ' A failed AND breakdown makes the whole phrase invalid before any index is
                    ' looked at.
                    If Me.IsPhrasesSimplesOK Then

                        Dim j As Integer
                        ' Nested phrases inside the AND that were fully resolved are folded in now
                        ' by intersection; those still holding run-time work are combined in Solve
                        ' instead.
                        For j = 0 To Me.ArrayAndPhrasesSimples.InArraySolver.Count - 1
                            ' I1x7=1 AND ((I1x38=4 OR I1x31=35 ) AND (I1x14>18 or I1x14<8 ) AND (I1x25<18 or I1x25>8) AND (d1x33=1293840000 OR d1x33=13290720000 or d1x33=13290720000) )
                            ' ATTENTION POUR L'INSTANT ON CONSIDERERA UN AND DONC , ON NE MODIFIE PAS LA PHRASE ON TESTE LA VARIABLE vi avec les differents or
                            If Me.ArrayAndPhrasesSimples.InArraySolver(j).GetPhraseFirstLevel = "" Then
                                If Me.RIDsNotSwitch Is Nothing Then
                                    Me.RIDsNotSwitch = Me.ArrayAndPhrasesSimples.InArraySolver(j).RIDsNotSwitch
                                Else
                                    Me.RIDsNotSwitch = MyRowIDArray.Intersect(Me.RIDsNotSwitch, Me.ArrayAndPhrasesSimples.InArraySolver(j).RIDsNotSwitch)
                                End If

                                If Me.RIDsNotSwitch2 Is Nothing Then
                                    Me.RIDsNotSwitch2 = Me.ArrayAndPhrasesSimples.InArraySolver(j).RIDsNotSwitch2
                                Else
                                    Me.RIDsNotSwitch2 = MyRowIDArray.Intersect(Me.RIDsNotSwitch2, Me.ArrayAndPhrasesSimples.InArraySolver(j).RIDsNotSwitch2)
                                End If

                            End If
                        Next
                        Dim i As Integer
                        ' Sorts each simple condition: a non-switchable IsN condition is solved
                        ' right away on DT, other non-switchable variables wait for an index,
                        ' switchable variables go to ListeVars, and switchable IsN conditions only
                        ' set HasNClause.
                        For i = 0 To Me.ArrayAndPhrasesSimples.Count - 1
                            If Not Me.ArrayAndPhrasesSimples(i).IsSwitchable Then
                                ' Si c'est une clause expression index
                                If Me.ArrayAndPhrasesSimples(i).IsN Then
                                    Dim mIVC As New MyIndexVariableConditions(Me.DT)
                                    mIVC.Add(True, Me.ArrayAndPhrasesSimples(i).Operateur, Me.ArrayAndPhrasesSimples(i).mValue, False)
                                    If Me.RIDsNotSwitch Is Nothing Then
                                        Me.RIDsNotSwitch = mIVC.Solve
                                    Else
                                        Me.RIDsNotSwitch = MyRowIDArray.Intersect(Me.RIDsNotSwitch, mIVC.Solve)
                                    End If
                                ElseIf Not Me.ListeVarsNotSwithable.Contains(Me.ArrayAndPhrasesSimples(i).Var) Then
                                    ' Si la variable n'est pas switchable, on ne la mets pas en index
                                    If Me.ArrayAndPhrasesSimples(i).PhraseDT2 Is Nothing Then
                                        Me.ListeVarsNotSwithable.Add(Me.ArrayAndPhrasesSimples(i).Var)
                                        Me.KeepListeVarsNotSwithable.Add(Me.ArrayAndPhrasesSimples(i).Var)
                                    Else
                                        Me.ListeVarsNotSwithable2.Add(Me.ArrayAndPhrasesSimples(i).PhraseDT2.Var)
                                        Me.KeepListeVarsNotSwithable2.Add(Me.ArrayAndPhrasesSimples(i).PhraseDT2.Var)
                                    End If
                                End If
                            Else
                                If Not Me.ArrayAndPhrasesSimples(i).IsN Then
                                    ' Duplicates are skipped, so two conditions on the same
                                    ' variable need only one index column.
                                    If Not Me.ListeVars.Contains(Me.ArrayAndPhrasesSimples(i).Var) Then
                                        Me.ListeVars.Add(Me.ArrayAndPhrasesSimples(i).Var)
                                        Me.KeepListeVars.Add(Me.ArrayAndPhrasesSimples(i).Var)
                                    End If
                                Else
                                    Me.HasNClause = True
                                End If
                            End If
                        Next
                    Else
                        Me.IsValide = False
                        Exit Sub
                    End If
                End If
            End If
            ' Gathers every registered index of DT and of DT2. Because of the ElseIf, an index of
            ' DT is never put in IXArray2, even when DT2 is the same table.
            Dim x As DictionaryEntry
            For Each x In Me.DT.DataBase.Indexs
                Dim DBIndex As MyDatabaseIndex = CType(x.Value, MyDatabaseIndex)
                If DBIndex.TABLE_ID = Me.DT.ID_OBJECT Then
                    Me.IXArray.Add(DBIndex)
                ElseIf DT2 IsNot Nothing Then
                    If DBIndex.TABLE_ID = Me.DT2.ID_OBJECT Then
                        Me.IXArray2.Add(DBIndex)
                    End If
                End If
            Next
            ' Without any index on DT, only a phrase made of IsN conditions can still be solved.
            If Not Me.HasNClause And Me.IXArray.Count = 0 Then
                Me.IsValide = False
                Exit Sub
            End If
            ' Only switchable IsN conditions remain; they are solved on DT directly, so no index
            ' choice is needed.
            If Me.HasNClause And Me.ListeVars.Count = 0 And Me.ListeVarsNotSwithable.Count = 0 And Me.ListeVarsNotSwithable2.Count = 0 Then
                Me.IsValide = True
                Me.ConstruitIVCsN()
                Exit Sub
            Else
                If Me.HasNClause Then Me.ConstruitIVCsN()
                ' The widest index sets the starting width of the greedy passes below.
                Dim MaxVars As Integer = 0
                ' connaitre le nob max de variables sur un index 
                Dim i As Integer
                For i = 0 To Me.IXArray.Count - 1
                    If Me.IXArray(i).mVariables.Count > MaxVars Then MaxVars = Me.IXArray(i).mVariables.Count
                Next
                Dim MaxVars2 As Integer = 0
                ' connaitre le nob max de variables sur un index 
                For i = 0 To Me.IXArray2.Count - 1
                    If Me.IXArray2(i).mVariables.Count > MaxVars2 Then MaxVars2 = Me.IXArray2(i).mVariables.Count
                Next
                Dim nbvar As Integer
                ' Greedy pass from widest to narrowest: an index is taken when each of its
                ' variables other than _N_ is still an uncovered non-switchable variable, and
                ' those variables are then removed. Example: uncovered {A, B} with indexes (A, B)
                ' and (A): (A, B) is taken at width 2, and (A) no longer qualifies at width 1
                ' because A is gone.
                For nbvar = MaxVars To 1 Step -1
                    Dim j As Integer

                    For j = 0 To Me.IXArray.Count - 1
                        If Me.IXArray(j).mVariables.Count = nbvar Then
                            ' Verifier que les variables sont dans la liste des vars, des not swithable ou des NUM
                            Dim NoNotswitch As Boolean = True
                            Dim k As Integer
                            For k = 0 To Me.IXArray(j).mVariables.Count - 1
                                If Me.IXArray(j).mVariables(k).Nom <> "_N_" AndAlso Not Me.ListeVarsNotSwithable.ContainsName(Me.IXArray(j).mVariables(k).Nom) Then
                                    NoNotswitch = False
                                End If
                            Next
                            If NoNotswitch Then
                                ' Si toutes les variables ne sont pas switchable , on ajoute l'index a la liste
                                Me.IXUsableArrayNotSwitch.Add(Me.IXArray(j))
                                Dim m As Integer

                                For m = 0 To Me.IXArray(j).mVariables.Count - 1
                                    If Me.IXArray(j).mVariables(m).Nom <> "_N_" Then
                                        Me.ListeVarsNotSwithable.RemoveName(Me.IXArray(j).mVariables(m).Nom)
                                    End If
                                Next
                            End If
                        End If
                    Next
                Next
                If DT2 IsNot Nothing Then
                    ' Same greedy pass over DT2's indexes and its non-switchable variables.
                    For nbvar = MaxVars2 To 1 Step -1
                        Dim j As Integer

                        For j = 0 To Me.IXArray2.Count - 1
                            If Me.IXArray2(j).mVariables.Count = nbvar Then
                                ' Verifier que les variables sont dans la liste des vars, des not swithable ou des NUM
                                Dim NoNotswitch As Boolean = True
                                Dim k As Integer
                                For k = 0 To Me.IXArray2(j).mVariables.Count - 1
                                    If Me.IXArray2(j).mVariables(k).Nom <> "_N_" AndAlso Not Me.ListeVarsNotSwithable2.ContainsName(Me.IXArray2(j).mVariables(k).Nom) Then
                                        NoNotswitch = False
                                    End If
                                Next
                                If NoNotswitch Then
                                    ' Si toutes les variables ne sont pas switchable , on ajoute l'index a la liste
                                    Me.IXUsableArrayNotSwitch2.Add(Me.IXArray2(j))
                                    Dim m As Integer

                                    For m = 0 To Me.IXArray2(j).mVariables.Count - 1
                                        If Me.IXArray2(j).mVariables(m).Nom <> "_N_" Then
                                            Me.ListeVarsNotSwithable2.RemoveName(Me.IXArray2(j).mVariables(m).Nom)
                                        End If
                                    Next
                                End If
                            End If
                        Next
                    Next
                End If

                ' Must run after both passes, so leftover variables get temporary indexes and
                ' RIDsNotSwitch and RIDsNotSwitch2 are filled from the chosen indexes.
                Me.ConstruitIVCsNotSwitch()

                ' Same greedy pass for the switchable variables against DT's indexes, filling
                ' IXUsableArray.
                For nbvar = MaxVars To 1 Step -1
                    Dim j As Integer

                    For j = 0 To Me.IXArray.Count - 1
                        If Me.IXArray(j).mVariables.Count = nbvar Then
                            ' Verifier que les variables sont dans la liste des vars, des not swithable ou des NUM
                            Dim NoNotswitch As Boolean = True
                            Dim k As Integer
                            For k = 0 To Me.IXArray(j).mVariables.Count - 1
                                If Me.IXArray(j).mVariables(k).Nom <> "_N_" AndAlso Not Me.ListeVars.ContainsName(Me.IXArray(j).mVariables(k).Nom) Then
                                    NoNotswitch = False
                                End If
                            Next
                            If NoNotswitch Then
                                ' Si toutes les variables sont dans la liste, on ajoute l'index a la liste
                                Me.IXUsableArray.Add(Me.IXArray(j))
                                Dim m As Integer

                                For m = 0 To Me.IXArray(j).mVariables.Count - 1
                                    If Me.IXArray(j).mVariables(m).Nom <> "_N_" Then
                                        Me.ListeVars.RemoveName(Me.IXArray(j).mVariables(m).Nom)
                                    End If
                                Next
                            End If
                        End If
                    Next
                Next
                ' A switchable variable that no index covers makes the phrase invalid; no
                ' temporary index is built for it on this path.
                If Me.ListeVars.Count > 0 Then
                    Me.IsValide = False
                    Exit Sub
                Else
                    Me.IsValide = True
                    Me.ConstruitIVCs()
                End If
            End If
        End Sub


        ''' <summary>
        ''' False as soon as any child fails; True when children exist; otherwise the AND array's
        ''' IsValide, or True when there is no AND array.
        ''' </summary>
        Public ReadOnly Property IsPhrasesSimplesOK() As String
            Get
                Dim i As Integer
                Dim aret As Boolean = True
                For i = 0 To Me.ArraySolver.Count - 1
                    If Not Me.ArraySolver(i).IsPhrasesSimplesOK Then
                        Return False
                    End If
                Next
                If Me.ArraySolver.Count > 0 Then
                    Return True
                Else
                    If Me.ArrayAndPhrasesSimples IsNot Nothing Then
                        Return Me.ArrayAndPhrasesSimples.IsValide
                    Else
                        Return True
                    End If
                End If
            End Get
        End Property


        Property Phrase As String
            Set(value As String)
                mPhrase = value
            End Set
            Get
                Return mPhrase
            End Get
        End Property

        ''' <summary>
        ''' Pushes the run-time values of ABytes and Vars into each switchable condition set. With
        ''' children, only the children are updated; otherwise the IsN set, the nested and NOT
        ''' solvers of the AND array, and the switchable index conditions are. Sets built from
        ''' non-switchable conditions are left alone, since their rows were fixed at construction.
        ''' </summary>
        Public Function SwitchValeurs(ByVal ABytes As MyVariablesBytesArray, ByVal Vars As MyVariables) As MyIndexVariableConditions
            Dim i As Integer
            If Me.ArraySolver.Count > 0 Then
                For i = 0 To Me.ArraySolver.Count - 1
                    Me.ArraySolver(i).SwitchValeurs(ABytes, Vars)
                Next

                Exit Function
            End If
            If Me.HasNClause Then
                Me.IVCsN.SwitchValeurs(Me.DT, ABytes, Vars)
            End If
            If Me.ArrayAndPhrasesSimples IsNot Nothing Then
                For i = 0 To Me.ArrayAndPhrasesSimples.InArraySolver.Count - 1
                    Me.ArrayAndPhrasesSimples.InArraySolver(i).SwitchValeurs(ABytes, Vars)
                Next
                For i = 0 To Me.ArrayAndPhrasesSimples.NotArraySolver.Count - 1
                    Me.ArrayAndPhrasesSimples.NotArraySolver(i).SwitchValeurs(ABytes, Vars)
                Next
            End If
            For i = 0 To Me.IVCsArray.Count - 1
                If Me.IVCsArray(i).IsSwitchable Then
                    Me.IVCsArray(i).SwitchValeurs(Me.DT, ABytes, Vars)
                End If
            Next
        End Function
        ''' <summary>
        ''' Values are switched in before solving, or the condition sets would run with whatever
        ''' values they held from an earlier call.
        ''' </summary>
        Public Function Solve(ByVal ABytes As MyVariablesBytesArray, ByVal Vars As MyVariables) As MyRowIDArray
            Me.SwitchValeurs(ABytes, Vars)
            Return Me.Solve
        End Function

        ''' <summary>
        ''' For OR children the results are unioned, with the rows of parts resolved at construction.
        ''' Otherwise the N conditions, the NOT solvers,
        ''' the nested solvers still holding run-time work and the index conditions are intersected.
        ''' Without children the result is then intersected with RIDsNotSwitch. It is complemented
        ''' for a NOT clause.
        ''' Nothing means no part applied. RIDsNotSwitch2 is not used here; it is read through
        ''' GetFirstLevelRIDs2.
        ''' </summary>
        Public Function Solve() As MyRowIDArray
            Dim i As Integer
            ' Starts as Nothing; each part either seeds it or narrows it, so Nothing survives only
            ' when no part applied.
            Dim RidArray As MyRowIDArray
            If Me.ArraySolver.Count > 0 Then
                For i = 0 To Me.ArraySolver.Count - 1
                    ' The first child seeds the result and each later one is unioned into it.
                    If i = 0 Then
                        RidArray = Me.ArraySolver(i).Solve
                    Else
                        RidArray = MyRowIDArray.Union(RidArray, Me.ArraySolver(i).Solve)
                    End If
                Next
                If Me.RIDsOrResolved IsNot Nothing Then RidArray = MyRowIDArray.Union(RidArray, Me.RIDsOrResolved)
            Else
                If Me.HasNClause Then
                    RidArray = Me.IVCsN.Solve
                End If
                If Me.ArrayAndPhrasesSimples IsNot Nothing Then
                    ' Each NOT solver is a member of the AND, so its rows are intersected.
                    For i = 0 To Me.ArrayAndPhrasesSimples.NotArraySolver.Count - 1
                        If RidArray Is Nothing Then
                            RidArray = Me.ArrayAndPhrasesSimples.NotArraySolver(i).Solve
                        Else
                            RidArray = MyRowIDArray.Intersect(RidArray, Me.ArrayAndPhrasesSimples.NotArraySolver(i).Solve)
                        End If

                    Next

                    For i = 0 To Me.ArrayAndPhrasesSimples.InArraySolver.Count - 1
                        ' Nested solvers with no remaining first-level phrase are skipped; their
                        ' rows were already folded into RIDsNotSwitch at construction.
                        If Me.ArrayAndPhrasesSimples.InArraySolver(i).GetPhraseFirstLevel <> "" Then
                            If RidArray Is Nothing Then
                                RidArray = Me.ArrayAndPhrasesSimples.InArraySolver(i).Solve
                            Else
                                RidArray = MyRowIDArray.Intersect(RidArray, Me.ArrayAndPhrasesSimples.InArraySolver(i).Solve)
                            End If
                        End If
                    Next
                    For i = 0 To Me.IVCsArray.Count - 1
                        If RidArray Is Nothing Then
                            RidArray = Me.IVCsArray(i).Solve
                        Else
                            RidArray = MyRowIDArray.Intersect(RidArray, Me.IVCsArray(i).Solve)
                        End If
                    Next

                End If
            End If
            ' Only without children: for OR, RIDsNotSwitch is the union of the parts and each
            ' child already applied its own rows; for NOT, it holds the complement, which must not
            ' be mixed with complementing the child's result.
            If Me.RIDsNotSwitch IsNot Nothing AndAlso Me.ArraySolver.Count = 0 Then
                If RidArray Is Nothing Then
                    RidArray = Me.RIDsNotSwitch
                Else
                    RidArray = MyRowIDArray.Intersect(RidArray, Me.RIDsNotSwitch)
                End If
            End If
            If Me.IsNotClause Then
                Return MyRowIDArray.Complementaire(RidArray, Me.DT.Table.N)
            Else
                Return RidArray
            End If
        End Function

        ''' <summary>
        ''' True when construction fixed rows for either table.
        ''' </summary>
        Public Function HasFirstLevel() As Boolean
            If Me.RIDsNotSwitch IsNot Nothing Then Return True
            If Me.RIDsNotSwitch2 IsNot Nothing Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Falls back to every row id from 1 to N when no construction-time restriction exists;
        ''' with N = 3 that gives {1, 2, 3}. The local is Nothing at the test, so the list is
        ''' rebuilt on each call.
        ''' </summary>
        Public Function GetFirstLevelRIDs() As MyRowIDArray
            If Me.RIDsNotSwitch IsNot Nothing Then Return Me.RIDsNotSwitch
            Dim rida As MyRowIDArray
            If rida Is Nothing Then
                rida = New MyRowIDArray
                Dim I As Integer
                For I = 1 To Me.DT.Table.N
                    rida.Add(I)
                Next
            End If
            Return rida
        End Function
        ''' <summary>
        ''' Unlike GetFirstLevelRIDs there is no all-rows fallback; Nothing means DT2 was not
        ''' restricted.
        ''' </summary>
        Public Function GetFirstLevelRIDs2() As MyRowIDArray
            If Me.RIDsNotSwitch2 IsNot Nothing Then Return Me.RIDsNotSwitch2
            Return Nothing
        End Function


        ''' <summary>
        ''' Rebuilds the text of whatever still needs run-time values: kept children joined with "
        ''' AND ", children that are NOT clauses wrapped as "NOT (...)", then the AND array's own
        ''' first-level text. An empty result is how a parent decides to fold this solver's rows in
        ''' at construction. Example: children "A=1" and a NOT child "B=2" give "A=1 AND NOT (B=2)".
        ''' </summary>
        Public Function GetPhraseFirstLevel() As String
            Dim i As Integer
            Dim PhraseFinale As String = ""
            i = 0
            Dim j As Integer
            For j = 0 To Me.ArraySolver.Count - 1
                If i = 0 Then
                    If Me.ArraySolver(j).IsNotClause Then
                        PhraseFinale = "NOT (" & Me.ArraySolver(j).mPhrase & ")"
                    Else
                        PhraseFinale = Me.ArraySolver(j).mPhrase
                    End If

                Else
                    If Me.ArraySolver(j).IsNotClause Then
                        PhraseFinale = PhraseFinale & " AND NOT (" & Me.ArraySolver(j).mPhrase & ")"
                    Else
                        PhraseFinale = PhraseFinale & " AND " & Me.ArraySolver(j).mPhrase
                    End If
                End If
                i = i + 1
            Next
            If Me.ArrayAndPhrasesSimples IsNot Nothing Then
                If i = 0 Then
                    PhraseFinale = Me.ArrayAndPhrasesSimples.GetPhraseFirstLevel
                Else
                    PhraseFinale = PhraseFinale & " AND " & Me.ArrayAndPhrasesSimples.GetPhraseFirstLevel
                End If
            End If
            Return PhraseFinale
        End Function


        ''' <summary>
        ''' Rebuilds IVCsN from the switchable IsN conditions only; the non-switchable ones were
        ''' already solved into RIDsNotSwitch by the constructor.
        ''' </summary>
        Public Sub ConstruitIVCsN()
            Me.IVCsN.Clear()
            If Me.ArrayAndPhrasesSimples Is Nothing Then Exit Sub
            Dim i As Integer
            For i = 0 To Me.ArrayAndPhrasesSimples.Count - 1
                If Me.ArrayAndPhrasesSimples(i).IsN And Me.ArrayAndPhrasesSimples(i).IsSwitchable Then
                    ' Construire que pour celles qui peuvent être switchées
                    Me.IVCsN.Add(True, Me.ArrayAndPhrasesSimples(i).Operateur, Me.ArrayAndPhrasesSimples(i).mValue, Me.ArrayAndPhrasesSimples(i).IsSwitchable)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Rebuilds IVCsArray: children first, then one condition set for each chosen switchable
        ''' index, carrying every switchable non-IsN condition whose variable the index holds, so an
        ''' index on (A, B) receives both the A and the B conditions. Leftover ListeVars are first
        ''' given a temporary index.
        ''' </summary>
        Public Sub ConstruitIVCs()
            Me.IVCsArray.Clear()
            If Me.ArrayAndPhrasesSimples Is Nothing Then Exit Sub
            Dim i As Integer

            For i = 0 To Me.ArrayAndPhrasesSimples.NotArraySolver.Count - 1
                Me.ArrayAndPhrasesSimples.NotArraySolver(i).ConstruitIVCs()
            Next
            For i = 0 To Me.ArrayAndPhrasesSimples.InArraySolver.Count - 1
                Me.ArrayAndPhrasesSimples.InArraySolver(i).ConstruitIVCs()
            Next
            If Me.ListeVars.Count > 0 Then
                Me.CreeIndexSwitch()
            Else
                For i = 0 To Me.IXUsableArray.Count - 1
                    Dim DBIndex As MyDatabaseIndex = Me.IXUsableArray(i)
                    Dim MIVC As New MyIndexVariableConditions(DBIndex)
                    Dim j As Integer
                    ' Ajout de conditions proposées par les conditions non n 
                    For j = 0 To Me.ArrayAndPhrasesSimples.Count - 1
                        ' Si IsSwitchable , on ajoute sauf si c'est une _N_
                        If Not Me.ArrayAndPhrasesSimples(j).IsN And Me.ArrayAndPhrasesSimples(j).IsSwitchable Then
                            ' Si la varible existe dans l'index , on l'ajoute
                            If DBIndex.mVariables.VariableExiste(Me.ArrayAndPhrasesSimples(j).Var.Nom) Then
                                MIVC.Add(Me.ArrayAndPhrasesSimples(j).Var, Me.ArrayAndPhrasesSimples(j).Operateur, Me.ArrayAndPhrasesSimples(j).mValue, Me.ArrayAndPhrasesSimples(j).IsSwitchable)
                            End If
                        End If
                    Next
                    Me.IVCsArray.Add(MIVC)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Solves the non-switchable conditions once, index by index, into RIDsNotSwitch and
        ''' RIDsNotSwitch2; the rows of each index are intersected with what is already there.
        ''' Leftover uncovered variables first get temporary indexes, which call back here. Nothing
        ''' happens without an AND array.
        ''' </summary>
        Public Sub ConstruitIVCsNotSwitch()
            If Me.ArrayAndPhrasesSimples Is Nothing Then Exit Sub
            If Me.ListeVarsNotSwithable.Count > 0 Or Me.ListeVarsNotSwithable2.Count > 0 Then
                Me.CreeIndexNotSwitch()
            Else
                Dim i As Integer
                For i = 0 To Me.IXUsableArrayNotSwitch.Count - 1
                    Dim DBIndex As MyDatabaseIndex = Me.IXUsableArrayNotSwitch(i)
                    Dim MIVC As New MyIndexVariableConditions(DBIndex)
                    Dim j As Integer
                    ' Ajout de conditions proposées par les conditions non n 
                    For j = 0 To Me.ArrayAndPhrasesSimples.Count - 1
                        ' Si non IsSwitchable , on ajoute sauf si c'est une _N_
                        If Not Me.ArrayAndPhrasesSimples(j).IsSwitchable And Not Me.ArrayAndPhrasesSimples(j).IsN Then
                            ' Si la varible existe dans l'index , on l'ajoute
                            If Me.ArrayAndPhrasesSimples(j).PhraseDT2 Is Nothing Then
                                If DBIndex.mVariables.VariableExiste(Me.ArrayAndPhrasesSimples(j).Var.Nom) Then
                                    MIVC.Add(Me.ArrayAndPhrasesSimples(j).Var, Me.ArrayAndPhrasesSimples(j).Operateur, Me.ArrayAndPhrasesSimples(j).mValue, Me.ArrayAndPhrasesSimples(j).IsSwitchable)
                                End If
                            End If
                        End If
                    Next
                    If Me.RIDsNotSwitch Is Nothing Then
                        Me.RIDsNotSwitch = MIVC.Solve
                    Else
                        Me.RIDsNotSwitch = MyRowIDArray.Intersect(Me.RIDsNotSwitch, MIVC.Solve)
                    End If
                Next
                If DT2 IsNot Nothing Then
                    For i = 0 To Me.IXUsableArrayNotSwitch2.Count - 1
                        Dim DBIndex As MyDatabaseIndex = Me.IXUsableArrayNotSwitch2(i)
                        Dim MIVC As New MyIndexVariableConditions(DBIndex)
                        Dim j As Integer
                        ' Ajout de conditions proposées par les conditions non n 
                        For j = 0 To Me.ArrayAndPhrasesSimples.Count - 1
                            ' Si non IsSwitchable , on ajoute sauf si c'est une _N_
                            If Not Me.ArrayAndPhrasesSimples(j).IsSwitchable And Not Me.ArrayAndPhrasesSimples(j).IsN Then
                                ' Si la varible existe dans l'index , on l'ajoute
                                If Me.ArrayAndPhrasesSimples(j).PhraseDT2 IsNot Nothing Then
                                    ' The DT2 side of the condition supplies the variable,
                                    ' operator and value.
                                    If DBIndex.mVariables.VariableExiste(Me.ArrayAndPhrasesSimples(j).PhraseDT2.Var.Nom) Then
                                        MIVC.Add(Me.ArrayAndPhrasesSimples(j).PhraseDT2.Var, Me.ArrayAndPhrasesSimples(j).PhraseDT2.Operateur, Me.ArrayAndPhrasesSimples(j).PhraseDT2.mValue, Me.ArrayAndPhrasesSimples(j).IsSwitchable)
                                    End If
                                End If
                            End If
                        Next
                        If Me.RIDsNotSwitch2 Is Nothing Then
                            Me.RIDsNotSwitch2 = MIVC.Solve
                        Else
                            Me.RIDsNotSwitch2 = MyRowIDArray.Intersect(Me.RIDsNotSwitch2, MIVC.Solve)
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds temporary ascending indexes over the variables that no existing index covered,
        ''' one for each variable of DT and of DT2. Variables not found in the table are skipped. No
        ''' index is created when none remain.
        ''' </summary>
        Public Sub CreeIndexNotSwitch()
            ' Construction du masque 
            Dim IndexMask As ArrayList
            Dim bits As MyOrderValueArray
            IndexMask = New ArrayList
            bits = New MyOrderValueArray
            Dim IndexMask2 As ArrayList
            Dim bits2 As MyOrderValueArray
            IndexMask2 = New ArrayList
            bits2 = New MyOrderValueArray
            Dim i As Integer
            ' One index a variable: on a key of several columns a bound on the second column is
            ' ordered after the first column's values, so RAYON = 'FRU' And PRIX > 3 searched as
            ' the key (FRU, 3) also gave every row of a later RAYON.
            For i = 0 To Me.ListeVarsNotSwithable.Count - 1
                ' Variables absent from DT get no index; the Clear below drops them anyway.
                If Me.DT.Table.mVariables.VariableExiste(Me.ListeVarsNotSwithable(i).Nom) Then
                    IndexMask = New ArrayList
                    bits = New MyOrderValueArray
                    ' The key mask holds the variable's position plus one, with one ascending sort
                    ' bit for it.
                    IndexMask.Add(Me.DT.Table.mVariables.IndiceVariable(Me.ListeVarsNotSwithable(i).Nom) + 1)
                    bits.Add(MyIndexValue.SortOrder.Asc)
                    ' A free name and a free id are taken from the database's index registry.
                    Dim idx As New MyDatabaseIndex(Me.DT.DataBase, Me.DT.DataBase.Indexs.GetFreeKeyName(Me.DT.TableName), Me.DT.DataBase.Indexs.GetFreeID, Me.DT.ID_OBJECT, IndexMask, bits, False)
                    ' The index is built, then registered and the system file saved, before the
                    ' solver uses it.
                    idx.ConstruitIndex(True)
                    Me.DT.DataBase.Indexs.Add(idx.ID_OBJECT, idx)
                    Me.DT.DataBase.Indexs.SaveSystemFile()
                    ' Kept both as usable for this phrase and in IXToDrop, so Dispose can remove
                    ' it.
                    Me.IXUsableArrayNotSwitch.Add(idx)
                    Me.IXToDrop.Add(idx)
                End If
            Next
            If Me.DT2 IsNot Nothing Then
                For i = 0 To Me.ListeVarsNotSwithable2.Count - 1
                    If Me.DT2.Table.mVariables.VariableExiste(Me.ListeVarsNotSwithable2(i).Nom) Then
                        IndexMask2 = New ArrayList
                        bits2 = New MyOrderValueArray
                        IndexMask2.Add(Me.DT2.Table.mVariables.IndiceVariable(Me.ListeVarsNotSwithable2(i).Nom) + 1)
                        bits2.Add(MyIndexValue.SortOrder.Asc)
                        Dim idx2 As New MyDatabaseIndex(Me.DT2.DataBase, Me.DT2.DataBase.Indexs.GetFreeKeyName(Me.DT2.TableName), Me.DT2.DataBase.Indexs.GetFreeID, Me.DT2.ID_OBJECT, IndexMask2, bits2, False)
                        idx2.ConstruitIndex(True)
                        Me.DT2.DataBase.Indexs.Add(idx2.ID_OBJECT, idx2)
                        Me.DT2.DataBase.Indexs.SaveSystemFile()
                        Me.IXUsableArrayNotSwitch2.Add(idx2)
                        Me.IXToDrop.Add(idx2)
                    End If
                Next
            End If
            ' The lists are emptied before calling back, so ConstruitIVCsNotSwitch takes its
            ' solving branch instead of coming back here without end.
            Me.ListeVarsNotSwithable.Clear()
            Me.ListeVarsNotSwithable2.Clear()
            Me.ConstruitIVCsNotSwitch()
        End Sub
        ''' <summary>
        ''' Builds one composite ascending index over all remaining switchable variables, in
        ''' ListeVars order, then rebuilds the condition sets. Example: ListeVars (A, C) gives a
        ''' two-column key on A, then C.
        ''' </summary>
        Public Sub CreeIndexSwitch()
            Dim m As New MyVariables
            Dim IndexMask As ArrayList
            Dim bits As MyOrderValueArray
            IndexMask = New ArrayList
            bits = New MyOrderValueArray
            Dim i As Integer
            For i = 0 To Me.ListeVars.Count - 1
                m.Add(Me.ListeVars(i))
                IndexMask.Add(Me.DT.Table.mVariables.IndiceVariable(Me.ListeVars(i).Nom) + 1)
                bits.Add(MyIndexValue.SortOrder.Asc)
            Next
            Dim idx As New MyDatabaseIndex(Me.DT.DataBase, Me.DT.DataBase.Indexs.GetFreeKeyName(Me.DT.TableName), Me.DT.DataBase.Indexs.GetFreeID, Me.DT.ID_OBJECT, IndexMask, bits, False)
            idx.ConstruitIndex(True)
            Me.DT.DataBase.Indexs.Add(idx.ID_OBJECT, idx)
            Me.DT.DataBase.Indexs.SaveSystemFile()
            Me.IXUsableArrayNotSwitch.Add(idx)
            Me.IXToDrop.Add(idx)
            ' Emptied first so that ConstruitIVCs does not call this method again.
            Me.ListeVars.Clear()
            Me.ConstruitIVCs()
        End Sub

        ''' <summary>
        ''' Removes every temporary index this solver registered. It recurses into the OR and NOT
        ''' children and into the NOT and nested solvers of the AND array, then signals a change to the
        ''' database. If it is not called, the temporary indexes stay registered.
        ''' </summary>
        Public Sub Dispose()
            Dim i As Integer
            For i = 0 To Me.IXToDrop.Count - 1
                Dim Idx As MyDatabaseIndex = Me.IXToDrop.Item(i)
                Idx.DataBase.Indexs.Remove(Idx.ID_OBJECT)
            Next
            For i = 0 To Me.ArraySolver.Count - 1
                Me.ArraySolver(i).Dispose()
            Next
            If Me.ArrayAndPhrasesSimples IsNot Nothing Then
                For i = 0 To Me.ArrayAndPhrasesSimples.NotArraySolver.Count - 1
                    Me.ArrayAndPhrasesSimples.NotArraySolver(i).Dispose()
                Next
                For i = 0 To Me.ArrayAndPhrasesSimples.InArraySolver.Count - 1
                    Me.ArrayAndPhrasesSimples.InArraySolver(i).Dispose()
                Next
            End If
            ' Emptied so a second call does not try to remove the same indexes again.
            Me.IXToDrop.Clear()
            Me.DT.DataBase.onChange()
        End Sub

    End Class
End Namespace
