' Splits a condition phrase into its AND clauses and sorts each clause into one of three places.
' Clauses written "NOT (...)" become negated sub-solvers. Parenthesized groups and IN lists become
' sub-solvers, with each IN list first rewritten as a chain of comparisons. Every other comparison
' stays in this list as a simple phrase. GetPhraseFirstLevel later joins the three parts back into
' one AND phrase, and IsValide tells whether every clause parsed.
Imports Selrazo.Config

Namespace Database.Solver
Public Class MyAndPhraseSimpleArray
    Inherits ArrayList

    Public Phrase As String
    Public IsValide As Boolean
    Public DT As MyDatabaseTable
    Public DT2 As MyDatabaseTable
    ''' <summary>
    ''' Sub-solvers for clauses written "NOT (...)", each marked with IsNotClause; the list itself
    ''' only holds MyPhraseSimple items.
    ''' </summary>
    Public NotArraySolver As New MyPhraseSolverArray
    ''' <summary>
    ''' Sub-solvers for clauses that open with "(" and for IN clauses after their rewrite.
    ''' </summary>
    Public InArraySolver As New MyPhraseSolverArray

    Public Sub New(ByVal DT As MyDatabaseTable, ByVal DT2 As MyDatabaseTable, ByVal Phrase As String)
        Dim lsClause As MyStringArray
        Dim lsClauseStrutcreted As String
        Dim i As Integer
        Dim j As Integer
        Dim lCLauseSolver As MyPhraseSolver
        Dim lCLauseSolver1 As MyPhraseSolver
        Dim lper As MyPhraseSimple
        Dim lInClause As String
        Dim lInClauseSolver As MyPhraseSolver

        Me.Phrase = Phrase
        Me.DT = DT
        Me.DT2 = DT2

        ' The phrase is cleaned first, and each piece obtained with the " AND " separator is then
        ' handled on its own.
        lsClauseStrutcreted = MyEditeurFonctions.NettoyeSyntaxe(Phrase, False)
        lsClause = MyCodeFonctions.GetArrayValues(lsClauseStrutcreted, " AND ")

        ' Starts valid. The first clause that fails sets False and leaves at once, so later
        ' clauses are never read and the lists keep whatever was added before the failure.
        IsValide = True
        For i = 0 To lsClause.Count - 1
            ' Both "NOT(" and "NOT (" are accepted, but only when the clause also ends with ")".
            ' "NOT A = 1" without parentheses falls through to MyPhraseSimple, which folds the NOT
            ' into the operator itself.
            If (lsClause(i).ToUpper.StartsWith("NOT(") Or lsClause(i).ToUpper.StartsWith("NOT (")) _
                And lsClause(i).EndsWith(")") Then
                'NOT (
                lsClause(i) = MyCodeFonctions.GetStringDansParentheses(lsClause(i), 1)
                lCLauseSolver = New MyPhraseSolver(DT, DT2, lsClause(i))
                If lCLauseSolver.IsValide Then
                    lCLauseSolver.IsNotClause = True
                    NotArraySolver.Add(lCLauseSolver)
                    IsValide = True
                Else
                    IsValide = False
                    Exit Sub
                End If
            ElseIf lsClause(i).ToUpper.StartsWith("(") Then
                lsClause(i) = MyCodeFonctions.GetStringDansParentheses(lsClause(i), 0)
                lCLauseSolver1 = New MyPhraseSolver(DT, DT2, lsClause(i))
                If lCLauseSolver1.IsValide Then
                    InArraySolver.Add(lCLauseSolver1)
                    IsValide = True
                Else
                    IsValide = False
                    Exit Sub
                End If
            Else
                lper = New MyPhraseSimple(DT, DT2, lsClause(i))
                If lper.IsValide Then
                    ' IN is expanded into a sub-phrase: "C IN (1,2)" becomes "C = 1 OR C = 2".
                    ' With IsNot set, the pieces are joined as "C <> 1 AND C <> 2". Values are
                    ' appended as written, quotes included, after the column name Var.Nom.
                    If lper.Operateur = MyIndexVariableCondition.TypeOperation.In Then
                        lInClause = ""
                        For j = 0 To lper.LValues.Count - 1
                            If lper.IsNot Then
                                If j > 0 Then
                                    lInClause &= " AND "
                                End If
                                lInClause &= lper.Var.Nom & " <> " & lper.LValues(j)
                            Else
                                If j > 0 Then
                                    lInClause &= " OR "
                                End If
                                lInClause &= lper.Var.Nom & " = " & lper.LValues(j)
                            End If
                        Next
                        lInClauseSolver = New MyPhraseSolver(DT, DT2, lInClause)
                        If lInClauseSolver.IsValide Then
                            InArraySolver.Add(lInClauseSolver)
                            IsValide = True
                        Else
                            IsValide = False
                            Exit Sub
                        End If
                    Else
                        ' Any other valid comparison is kept in this list; GetPhraseFirstLevel
                        ' writes it back only if it is switchable.
                        Me.Add(lper)
                    End If
                Else
                    IsValide = False
                    Exit Sub
                End If
            End If
        Next
    End Sub
''' <summary>
''' Indexeur Par default
''' </summary>
''' <param name="Index"></param>
''' <value></value>
''' <returns></returns>
''' <remarks></remarks>
    Public Default Property Item(ByVal Index As Integer) As MyPhraseSimple
        Get
            Return CType(MyBase.Item(Index), MyPhraseSimple)
        End Get
        Set(ByVal Value As MyPhraseSimple)
            MyBase.Item(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Ajout d'un element à la Collection
    ''' </summary>
    ''' <param name="T">element à rajouter</param>
    ''' <remarks></remarks>
    Public Overloads Sub Add(ByVal T As MyPhraseSimple)
        MyBase.Add(T)
    End Sub
    ''' <summary>
    ''' Insertion d'un element dans à la Collection
    ''' </summary>
    ''' <param name="Index">Index de l'element à inseret</param>
    ''' <param name="T">element à rajouter</param>
    ''' <remarks></remarks>
    Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyPhraseSimple)
        MyBase.Insert(Index, T)
    End Sub

    ''' <summary>
    ''' Rebuilds an AND phrase in a fixed order: all NOT clauses first, then all groups, then only
    ''' the simple comparisons whose IsSwitchable is True; the rest are dropped. For example, NOT
    ''' solver "B = 3", group "C = 1 OR C = 2" and switchable "A = X" give "NOT (B = 3) AND (C = 1
    ''' OR C = 2) AND A = X", if those are their mPhrase values. Returns "" when nothing qualifies.
    ''' </summary>
    Public Function GetPhraseFirstLevel() As String
        Dim i As Integer

        Dim lPhrase As String
        Dim lNb As Integer

        lPhrase = ""
        lNb = 0

        For i = 0 To NotArraySolver.Count - 1


            ' lNb counts the parts already written, so only the first part is written without a
            ' leading " AND ".
            If lNb = 0 Then
                lPhrase = "NOT (" & NotArraySolver(i).mPhrase & ")"
            Else
                lPhrase &= " AND NOT (" & NotArraySolver(i).mPhrase & ")"
            End If
            lNb += 1
        Next

        For i = 0 To InArraySolver.Count - 1

            If lNb = 0 Then
                lPhrase = "(" & InArraySolver(i).mPhrase & ")"
            Else
                lPhrase &= " AND (" & InArraySolver(i).mPhrase & ")"
            End If
            lNb += 1
        Next


        For i = 0 To Me.Count - 1
            If Me.Item(i).IsSwitchable Then
                If lNb = 0 Then
                    lPhrase = Me.Item(i).mPhrase
                Else
                    lPhrase &= " AND " & Me.Item(i).mPhrase
                End If
                lNb += 1
            End If

        Next

        Return lPhrase

    End Function

End Class
End Namespace
