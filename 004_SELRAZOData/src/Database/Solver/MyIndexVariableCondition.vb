' Describes one index search condition on a variable, or on integer values when IsN is set. The
' condition holds an operation with one value, a range of two values, or a list for IN. AddOp
' folds a second bound on the same variable into a Between operation, using GetOperation's table
' and swapping the values so the lower bound comes first. GetOperateur turns operator text into
' the enum, and GetNotOperateur gives its negation. SolveEqual writes the values into two variable
' sets and sends them to the matching range or equality search of a MyDatabaseIndex, while
' MyVariableComparer orders the values case-insensitively.
Imports Selrazo.Config
Imports Selrazo.Parseur
Imports Selrazo.Data.Database.Index

Namespace Database.Solver

Public Class MyIndexVariableCondition

    Public Var As MyVariable

    ''' <summary>
    ''' Defaults to Equal, which the parameterless constructor leaves unchanged.
    ''' </summary>
    Public mOperation As TypeOperation = TypeOperation.Equal
    ''' <summary>
    ''' mValue1 and mValue2 keep the values as given. The ToSolve copies are what SolveEqual uses,
    ''' and AddOp may swap them to put the lower bound first.
    ''' </summary>
    Public mValue1
    Public mValue2
    Public mValueToSolve1
    Public mValueToSolve2

    ''' <summary>
    ''' Parsed values of an IN condition; LValuesToSolve is filled in step with the same items.
    ''' </summary>
    Public LValues As New ArrayList
    Public LValuesToSolve As New ArrayList
    ''' <summary>
    ''' When set, values are converted to Int32 instead of to Var's type, and this constructor path
    ''' never sets Var.
    ''' </summary>
    Public IsN As Boolean

    Public IsSwitchable As Boolean = True

#Region "Resultate"
    Public RIDs As MyRowIDArray
#End Region
    Public mComparer As New MyVariableComparer

    Public Sub New()

    End Sub

    ''' <summary>
    ''' For IN, the text "('a','b')" loses its outer parentheses and is cut at commas. Each item
    ''' then loses its enclosing single quotes and is converted to Var's type, giving "a" and "b".
    ''' Any other operation converts the whole text as one value.
    ''' </summary>
    Public Sub New(ByVal Var As MyVariable, ByVal Op As TypeOperation, ByVal Value As String)
        Me.Var = Var
        mOperation = Op

        If Op = TypeOperation.In Then
            If Value.StartsWith("(") And Value.EndsWith(")") Then
                Value = Value.Substring(1, Value.Length - 2)
            End If
            Dim ls As MyStringArray = MyCodeFonctions.GetArrayValues(Value, ",")
            For i As Integer = 0 To ls.Count - 1
                If ls(i).StartsWith("'") And ls(i).EndsWith("'") Then
                    ls(i) = ls(i).Substring(1, ls(i).Length - 2)
                End If
                LValues.Add(MyVariable.GetValue(ls(i), Var.mType))
                LValuesToSolve.Add(LValues(LValues.Count - 1))
            Next
        Else
            mValue1 = MyVariable.GetValue(Value, Var.mType)
            mValueToSolve1 = mValue1
        End If
    End Sub

    ''' <summary>
    ''' Same parsing for integer conditions, but values go through CDbl and Convert.ToInt32, which
    ''' rounds to even: "2.7" gives 3 and "2.5" gives 2. A non-numeric single value becomes 0,
    ''' whereas a non-numeric IN item makes CDbl throw.
    ''' </summary>
    Public Sub New(ByVal IsN As Boolean, ByVal Op As TypeOperation, ByVal Value As String)
        Me.IsN = IsN
        mOperation = Op

        If Op = TypeOperation.In Then

            If Value.StartsWith("(") And Value.EndsWith(")") Then
                Value = Value.Substring(1, Value.Length - 2)
            End If
            Dim ls As MyStringArray = MyCodeFonctions.GetArrayValues(Value, ",")
            For i As Integer = 0 To ls.Count - 1
                If ls(i).StartsWith("'") And ls(i).EndsWith("'") Then
                    ls(i) = ls(i).Substring(1, ls(i).Length - 2)
                End If
                LValues.Add(Convert.ToInt32(CDbl(ls(i))))
                LValuesToSolve.Add(LValues(LValues.Count - 1))
            Next
        Else
            If IsNumeric(Value) Then
                mValue1 = Convert.ToInt32(CDbl(Value))
                mValueToSolve1 = mValue1
            Else
                mValue1 = Convert.ToInt32(0)
                mValueToSolve1 = mValue1
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds the second bound of a range. Under IsN the value is converted to an integer as in the
    ''' IsN constructor; otherwise it is converted to Var's type.
    ''' </summary>
    Public Sub AddOp(ByVal Op As TypeOperation, ByVal Value As String)

        If IsN Then
            If IsNumeric(Value) Then
                mValue2 = Convert.ToInt32(CDbl(Value))
            Else
                mValue2 = Convert.ToInt32(0)
            End If
            mValueToSolve2 = mValue2
        Else
            mValue2 = MyVariable.GetValue(Value, Var.mType)
            mValueToSolve2 = mValue2
        End If

        Dim lNewOp As TypeOperation
        Dim lComparison As Integer

        ' Example: after "x < 10", AddOp(SupeieurStrict, "2") gives BetweenStrict with 10 and 2.
        ' The comparer returns 1, so the values are swapped to 2 and 10. An operator pair outside
        ' GetOperation's table leaves mOperation unchanged but still overwrites the second value.
        lNewOp = GetOperation(mOperation, Op)
        lComparison = mComparer.Compare(mValueToSolve1, mValueToSolve2)

        Select Case lNewOp
            Case TypeOperation.BetweenOuEqual, TypeOperation.BetweenStrict, _
            TypeOperation.BetweenStrictEqual, TypeOperation.BetweenEqualStrict
                ' Only a first value greater than the second is swapped; equal or already ordered
                ' values stay as they are. Order matters because each Between name describes the
                ' lower bound first.
                If lComparison = 1 Then
                    Dim o As Object
                    o = mValueToSolve1
                    Me.mValueToSolve1 = Me.mValueToSolve2
                    mValueToSolve2 = o
                ElseIf lComparison = -1 Then 'Comparison entre Op1 et Op2

                ElseIf lComparison = 0 Then

                End If
        End Select
        mOperation = lNewOp
    End Sub

    ''' <summary>
    ''' Combines a first and a second bound into a range. The two words of a Between name read lower
    ''' bound, then upper bound: x &lt;= a with x &gt; b gives BetweenStrictEqual, strict below and
    ''' inclusive above. Any pair not listed, such as Equal with anything or a Between with
    ''' anything, returns Op1.
    ''' </summary>
    Public Function GetOperation(ByVal Op1 As TypeOperation, ByVal Op2 As TypeOperation) As TypeOperation
        Select Case Op1
            Case TypeOperation.InferieurOuEqual
                Select Case Op2
                    Case TypeOperation.SuperieurOuEqual
                        Return TypeOperation.BetweenOuEqual
                    Case TypeOperation.SupeieurStrict
                        Return TypeOperation.BetweenStrictEqual
                End Select

            Case TypeOperation.InferieurStrict
                Select Case Op2
                    Case TypeOperation.SuperieurOuEqual
                        Return TypeOperation.BetweenEqualStrict
                    Case TypeOperation.SupeieurStrict
                        Return TypeOperation.BetweenStrict
                End Select

            Case TypeOperation.SupeieurStrict
                Select Case Op2
                    Case TypeOperation.InferieurOuEqual
                        Return TypeOperation.BetweenStrictEqual
                    Case TypeOperation.InferieurStrict
                        Return TypeOperation.BetweenStrict
                End Select

            Case TypeOperation.SuperieurOuEqual
                Select Case Op2
                    Case TypeOperation.InferieurOuEqual
                        Return TypeOperation.BetweenOuEqual
                    Case TypeOperation.InferieurStrict
                        Return TypeOperation.BetweenEqualStrict
                End Select

            Case Else
                Return Op1
        End Select
        Return Op1
    End Function

    Public Enum TypeOperation
        Equal
        InferieurStrict
        SupeieurStrict
        InferieurOuEqual
        SuperieurOuEqual
        BetweenOuEqual
        BetweenStrict
        BetweenStrictEqual
        BetweenEqualStrict
        [In]
        Aucun
        Different
        NotIn
    End Enum

    ''' <summary>
    ''' Text is compared after upper-casing, so "in" matches IN. NOT IN is only recognised as the
    ''' single word "NOTIN", and anything else gives Aucun.
    ''' </summary>
    Public Shared Function GetOperateur(ByVal Op As String) As TypeOperation
        Op = Op.ToUpper
        If Op = "=" Then
            Return TypeOperation.Equal
        ElseIf Op = "<" Then
            Return TypeOperation.InferieurStrict
        ElseIf Op = ">" Then
            Return TypeOperation.SupeieurStrict
        ElseIf Op = "<=" Then
            Return TypeOperation.InferieurOuEqual
        ElseIf Op = ">=" Then
            Return TypeOperation.SuperieurOuEqual
        ElseIf Op = "<>" Then
            Return TypeOperation.Different
        ElseIf Op = "IN" Then
            Return TypeOperation.In
        ElseIf Op = "NOTIN" Then
            Return TypeOperation.NotIn
        End If
        Return TypeOperation.Aucun
    End Function

    ''' <summary>
    ''' Returns the complement of each comparison, so NOT x &gt;= 5 becomes x &lt; 5, and swaps IN
    ''' with NOTIN. Between operations and Aucun give Aucun.
    ''' </summary>
    Public Shared Function GetNotOperateur(ByVal Op As TypeOperation) As TypeOperation
        Select Case Op
            Case TypeOperation.Different
                Return TypeOperation.Equal
            Case TypeOperation.SuperieurOuEqual
                Return TypeOperation.InferieurStrict
            Case TypeOperation.InferieurOuEqual
                Return TypeOperation.SupeieurStrict
            Case TypeOperation.SupeieurStrict
                Return TypeOperation.InferieurOuEqual
            Case TypeOperation.InferieurStrict
                Return TypeOperation.SuperieurOuEqual
            Case TypeOperation.Equal
                Return TypeOperation.Different
            Case TypeOperation.NotIn
                Return TypeOperation.In
            Case TypeOperation.In
                Return TypeOperation.NotIn
        End Select
        Return TypeOperation.Aucun
    End Function

    ''' <summary>
    ''' True when a second bound on the same variable closes a range with this one (x &gt; 2 then x
    ''' &lt; 10), so AddOp merges the two into one Between condition. A range already closed keeps
    ''' its bounds (GetOperation gives it back as it is).
    ''' </summary>
    Public Function IsMergeableOperateur(ByVal Op As TypeOperation) As Boolean
        If GetOperation(mOperation, Op) = mOperation Then Return False
        Select Case GetOperation(mOperation, Op)
            Case TypeOperation.BetweenOuEqual, TypeOperation.BetweenStrict, TypeOperation.BetweenStrictEqual, TypeOperation.BetweenEqualStrict
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Stores the solve values under Var's name, the first value in VS1 and the second in VS2, then
    ''' reads the index key parts by position from both sets. A unique index uses all its variables;
    ''' otherwise the last one is left out of the key. If VS1 lacks a part, or VS2 lacks one for a
    ''' Between, the result is an empty MyRowIDArray.
    ''' </summary>
    Public Function SolveEqual(ByVal IX As MyDatabaseIndex, ByVal VS1 As MyVariables, ByVal VS2 As MyVariables) As MyRowIDArray
        Dim lOP As TypeOperation
        Dim IsBetween As Boolean = False
        Dim IsSimpleOperateur As Boolean = False

        lOP = Me.mOperation
        ' Between operations use both bound arrays, while the four one-sided comparisons use only
        ' the first. Everything else, including Equal, Different and In, falls to SearchEgal on
        ' the first values.
        IsBetween = (lOP = TypeOperation.BetweenOuEqual OrElse lOP = TypeOperation.BetweenStrict OrElse _
            lOP = TypeOperation.BetweenStrictEqual OrElse lOP = TypeOperation.BetweenEqualStrict)
        IsSimpleOperateur = (lOP = TypeOperation.InferieurOuEqual OrElse lOP = TypeOperation.InferieurStrict OrElse _
            lOP = TypeOperation.SupeieurStrict OrElse lOP = TypeOperation.SuperieurOuEqual)

        ' Both sets are written before the key is read, so the key part for Var picks up this
        ' condition's values.
        VS1.Variable(Me.Var.Nom).Valeur = mValueToSolve1
        VS2.Variable(Me.Var.Nom).Valeur = mValueToSolve2

        If (IX.IsUnique) Then

            Dim lVS1 As MyVariable
            Dim lVS2 As MyVariable
            Dim lStringValueS1(IX.mVariables.Count - 1) As String
            Dim lStringValueS2(IX.mVariables.Count - 1) As String

            For i As Integer = 0 To IX.mVariables.Count - 1
                lVS1 = VS1(i)
                lVS2 = VS2(i)
                If lVS1 IsNot Nothing Then
                    lStringValueS1(i) = lVS1.Valeur
                Else
                    Return New MyRowIDArray
                End If
                If IsBetween Then
                    If lVS2 IsNot Nothing Then
                        lStringValueS2(i) = lVS2.Valeur
                    Else
                        Return New MyRowIDArray
                    End If
                End If
            Next

            If IsBetween Then
                Select Case lOP
                    Case MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                        Return IX.SearchBetweenEgalStrict(lStringValueS1, lStringValueS2)
                    Case MyIndexVariableCondition.TypeOperation.BetweenOuEqual
                        Return IX.SearchBetween(lStringValueS1, lStringValueS2)
                    Case MyIndexVariableCondition.TypeOperation.BetweenStrict
                        Return IX.SearchBetweenStrict(lStringValueS1, lStringValueS2)
                    Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual
                        Return IX.SearchBetweenStrictEgal(lStringValueS1, lStringValueS2)
                End Select
            Else
                If IsSimpleOperateur Then
                    Select Case lOP
                        Case MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                            Return IX.SearchInferieurOuEgal(lStringValueS1)
                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                            Return IX.SearchInferieurStrict(lStringValueS1)
                        Case MyIndexVariableCondition.TypeOperation.SupeieurStrict
                            Return IX.SearchSuperieurStrict(lStringValueS1)
                        Case MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                            Return IX.SearchSuperieurOuEgal(lStringValueS1)
                    End Select
                Else
                    Return IX.SearchEgal(lStringValueS1, False)
                End If
            End If

        Else
            Dim lVS1 As MyVariable
            Dim lVS2 As MyVariable
            ' One slot fewer than the index has variables. With a single-variable index these
            ' arrays are empty and the loop never runs.
            Dim lStringValueS1(IX.mVariables.Count - 2) As String
            Dim lStringValueS2(IX.mVariables.Count - 2) As String

            For i As Integer = 0 To IX.mVariables.Count - 2
                lVS1 = VS1(i)
                lVS2 = VS2(i)
                If lVS1 IsNot Nothing Then
                    lStringValueS1(i) = lVS1.Valeur
                Else
                    Return New MyRowIDArray
                End If
                If IsBetween Then
                    If lVS2 IsNot Nothing Then
                        lStringValueS2(i) = lVS2.Valeur
                    Else
                        Return New MyRowIDArray
                    End If
                End If
            Next

            If IsBetween Then
                Select Case lOP
                    Case MyIndexVariableCondition.TypeOperation.BetweenEqualStrict
                        Return IX.SearchBetweenEgalStrict(lStringValueS1, lStringValueS2)
                    Case MyIndexVariableCondition.TypeOperation.BetweenOuEqual
                        Return IX.SearchBetween(lStringValueS1, lStringValueS2)
                    Case MyIndexVariableCondition.TypeOperation.BetweenStrict
                        Return IX.SearchBetweenStrict(lStringValueS1, lStringValueS2)
                    Case MyIndexVariableCondition.TypeOperation.BetweenStrictEqual
                        Return IX.SearchBetweenStrictEgal(lStringValueS1, lStringValueS2)
                End Select
            Else
                If IsSimpleOperateur Then
                    Select Case lOP
                        Case MyIndexVariableCondition.TypeOperation.InferieurOuEqual
                            Return IX.SearchInferieurOuEgal(lStringValueS1)
                        Case MyIndexVariableCondition.TypeOperation.InferieurStrict
                            Return IX.SearchInferieurStrict(lStringValueS1)
                        Case MyIndexVariableCondition.TypeOperation.SupeieurStrict
                            Return IX.SearchSuperieurStrict(lStringValueS1)
                        Case MyIndexVariableCondition.TypeOperation.SuperieurOuEqual
                            Return IX.SearchSuperieurOuEgal(lStringValueS1)
                    End Select
                Else
                    Return IX.SearchEgal(lStringValueS1, False)
                End If
            End If
        End If
    End Function


End Class

#Region "Comparer"
''' <summary>
''' Delegates to a CaseInsensitiveComparer for the current culture, so "abc" and "ABC" compare as
''' equal. AddOp relies on the sign of the result to order range bounds.
''' </summary>
Public Class MyVariableComparer
    Implements IComparer
    Private ObjectCompare As New CaseInsensitiveComparer
    Public IsUnique As Boolean
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim Retour As Integer = 0
        Retour = ObjectCompare.Compare(x, y)
        Return Retour
    End Function

End Class
#End Region
End Namespace
