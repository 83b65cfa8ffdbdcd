''' <summary>
''' Holds shared state for the language runtime and general helpers. The state is a macro object, a
''' language object, a table of macro variables and run flags. The helpers include string routines
''' used in parsing (quote map, parenthesis matching, condition normalising, field scanning), small
''' in-place sorts, free file naming and number and time formatting.
''' </summary>
Public Module m_FonctionsDivers

    Public Mac As New ClasseMacro
    Public TextPRG As New ClasseLangage
    Public MacroVars As New Hashtable
    Public IsBreak As Boolean
    Public IsBusy As Boolean
    Public IsNoNotes As Boolean
    Public IsInLoad As Boolean
    Public IsSyntInLog As Boolean
    Dim StrInfo As String

    ''' <summary>
    ''' Delegates to a new ClasseEtapeData instance on each call.
    ''' </summary>
    Sub CopieFicSansDecomp(ByVal Tabin As String, ByVal TabOut As String, ByVal KeepVars As String)
        Dim Etp As New ClasseEtapeData
        Etp.CopieFicSansDecomp(Tabin, TabOut, KeepVars)
    End Sub

    ''' <summary>
    ''' Fills InQuote for positions 1 to Len(St); element 0 stays False. An opening quote and the
    ''' characters after it are True, and a closing quote is False. For example, a"b"c gives
    ''' positions 1 to 5 as False, True, True, False, False.
    ''' </summary>
    Sub InQuoteTab(ByVal St As String, ByRef InQuote() As Boolean, ByVal CharQuote As String)
        Dim I As Integer, V As Boolean = False
        ReDim InQuote(Len(St))
        For I = 1 To Len(St)
            If Mid(St, I, 1) = CharQuote Then
                V = Not (V)
            End If
            InQuote(I) = V
        Next
    End Sub

    ''' <summary>
    ''' posdeb is the 1-based position of an opening parenthesis. The scan counts depth and returns
    ''' the position just after the matching ")". For example, "f(a(b))" with posdeb 2 returns 8. If
    ''' the parenthesis is never closed, the result is Len(St)+1.
    ''' </summary>
    Function FermePar(ByVal St As String, ByVal posdeb As Integer) As Integer
        Dim pos, NOuvr As Integer

        pos = posdeb + 1

        NOuvr = 1
        Do While NOuvr > 0 AndAlso pos <= Len(St)
            If Mid(St, pos, 1) = "(" Then
                NOuvr = NOuvr + 1
            ElseIf Mid(St, pos, 1) = ")" Then
                NOuvr = NOuvr - 1
            End If
            pos = pos + 1
        Loop

        FermePar = pos
    End Function

    ''' <summary>
    ''' Replacements are plain substrings and run in order; "ElseIf " goes before "If " so that no
    ''' "Else" is left behind. Operator words need a space on both sides: "a ne b" becomes "a
    ''' &lt;&gt; b".
    ''' </summary>
    Function FormatCond(ByVal St As String) As String 'Supprime les mots Where While...
        St = Trim(St)
        St = Replace(St, "While ", vbNullString)
        St = Replace(St, "ElseIf ", vbNullString)
        St = Replace(St, "If ", vbNullString)
        St = Replace(St, "Select ", vbNullString)
        St = Replace(St, "Case ", vbNullString)
        St = Replace(St, " Then", vbNullString)
        St = Replace(St, "Where ", vbNullString)
        St = Replace(St, " ne ", " <> ")
        St = Replace(St, " lt ", " < ")
        St = Replace(St, " gt ", " > ")
        St = Replace(St, " eq ", " = ")
        St = Replace(St, " le ", " <= ")
        St = Replace(St, " ge ", " >= ")
        Return St
    End Function

    ''' <summary>
    ''' Insertion sort of U in place; T receives the original index of each sorted element. For
    ''' example, U {"b","a","c"} becomes {"a","b","c"}, with T {1,0,2}.
    ''' </summary>
    Sub TriString(ByRef U() As String, ByRef T() As Integer)
        Dim A, B, C As Integer, s As String
        ReDim T(UBound(U))

        'Initialisation du tableau de Tri

        For A = 0 To UBound(U)
            T(A) = A
        Next

        For A = 1 To UBound(U)
            C = A
            While U(C) < U(C - 1)
                s = U(C - 1)
                B = T(C - 1)

                U(C - 1) = U(C)
                T(C - 1) = T(C)

                U(C) = s
                T(C) = B

                If C = 1 Then Exit While
                C = C - 1
            End While
            If U(1) < U(0) Then
                s = U(0)
                B = T(0)

                U(0) = U(1)
                T(0) = T(1)

                U(1) = s
                T(1) = B

                C = C - 1
            End If
        Next

    End Sub 'Trie un string

    ''' <summary>
    ''' Trims the list and collapses repeated spaces, then returns the pos-th field (1-based) split
    ''' on charact. For example, Scan("a  bb c", 2) gives "bb".
    ''' </summary>
    Function Scan(ByVal Liste As String, ByVal pos As Integer, Optional ByVal charact As String = " ") As String
        Dim i As Integer, j As Integer, k As Integer, St As Integer
        Liste = Trim(Liste)
        While InStr(Liste, "  ") > 0
            Liste = Replace(Liste, "  ", " ")
        End While

        j = 0
        For i = 1 To pos
            j = j + 1
            k = j
            Do While Not (Mid(Liste, j, 1) = charact) And j <= Len(Liste)
                j = j + 1
            Loop

            St = j - k
        Next
        Return Mid(Liste, k, St)
    End Function 'Renvoi un champ d'une liste

    ''' <summary>
    ''' Returns the largest of Ta(1) through Ta(UBound); element 0 is not compared. If a comparison
    ''' throws, the loop stops and the largest value found so far is returned.
    ''' </summary>
    Function Max(ByVal Ta() As Object) As Object 'Renvoi le maximum d'un Tableau

        Dim I As Integer
        Max = Ta(1)

        Try
            For I = 2 To UBound(Ta)
                If Ta(I) > Max Then
                    Max = Ta(I)
                End If
            Next
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Ascending insertion sort over U(1) to U(UBound); U(0) is left where it is.
    ''' </summary>
    Sub TriDouble(ByRef U() As Double) 
        Dim A, B As Integer, s As Double


        For A = 2 To UBound(U)
            B = A
            While U(B) < U(B - 1)
                s = U(B - 1)
                U(B - 1) = U(B)
                U(B) = s
                If B = 2 Then Exit While
                B = B - 1
            End While
            If U(2) < U(1) Then
                s = U(1)
                U(1) = U(2)
                U(2) = s
                B = B - 1
            End If
        Next

    End Sub 'Trie un Double

    Sub TriObject(ByRef U() As Object) 'Trie un Object
        Dim A, B As Integer, s As Object


        For A = 2 To UBound(U)
            B = A
            While U(B) < U(B - 1)
                s = U(B - 1)
                U(B - 1) = U(B)
                U(B) = s
                If B = 2 Then Exit While
                B = B - 1
            End While
            If U(2) < U(1) Then
                s = U(1)
                U(1) = U(2)
                U(2) = s
                B = B - 1
            End If
        Next

    End Sub 'Trie un Object

    ''' <summary>
    ''' Tries Path\Nom1.Extension, Nom2 and so on, and returns the first path that does not exist.
    ''' With "c:\t", "out" and "txt", and out1.txt present, it returns "c:\t\out2.txt".
    ''' </summary>
    Function GetFreeFile(ByVal Path As String, ByVal Nom As String, ByVal Extension As String) As String
        Dim B As Short
        For B = 1 To 32767
            If Not System.IO.File.Exists(Path + "\" + Nom + CStr(B) + "." + Extension) Then
                Return (Path + "\" + Nom + CStr(B) + "." + Extension)
            End If
        Next
    End Function 'Renvoi le nom d'un fichier libre

    ''' <summary>
    ''' Formats as HH:MM:SS,mmm, with each unit taken as the remainder after the larger ones. For
    ''' example, 65.042 seconds gives 0 hours, 1 minute, 5 seconds and 42 ms, so "00:01:05,042".
    ''' </summary>
    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        Dim Heures, Minutes, Secondes As Short, SMiliSecondes As Short
        Dim STRH As String
        Dim STRMin As String
        Dim STRs As String
        Dim STRms As String

        Heures = Math.Floor(TSpan.TotalHours)
        Minutes = Math.Floor(TSpan.TotalMinutes) - Heures * 60
        Secondes = Math.Floor(TSpan.TotalSeconds) - Heures * 3600 - Minutes * 60
        SMiliSecondes = Math.Floor(TSpan.TotalMilliseconds) - Heures * 3600000L - Minutes * 60000 - Secondes * 1000

        STRH = CType(Heures, String)
        STRMin = CType(Minutes, String)
        STRs = CType(Secondes, String)
        STRms = CType(SMiliSecondes, String)

        If STRH.Length = 1 Then
            STRH = "0" + STRH
        End If
        If STRMin.Length = 1 Then
            STRMin = "0" + STRMin
        End If
        If STRs.Length = 1 Then
            STRs = "0" + STRs
        End If

        If STRms.Length = 1 Then
            STRms = "00" + STRms
        End If
        If STRms.Length = 2 Then
            STRms = "0" + STRms
        End If
        Return (STRH + ":" + STRMin + ":" + STRs + "," + STRms)
    End Function

    ''' <summary>
    ''' Rounds to two decimals through Single, so 3.14159 gives "3.14". A value that will not
    ''' convert is returned as its own string.
    ''' </summary>
    Function FormatD2(ByVal St As Object) As String
        Dim X As Single
        Try
            X = CType(St, Single)
            X = Math.Round(X, 2)
            Return CType(X, String)
        Catch ex As Exception
            Return CType(St, String)
        End Try

    End Function

End Module
