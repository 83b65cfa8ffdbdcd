' Static helpers for scanning script-like code text, where single quotes delimit literals and a
' backslash escapes a quote or another backslash. Most methods first build two per-character masks
' over the same string: InQuoteArray flags positions inside a literal, and InLevelArray gives the
' nesting depth for a delimiter pair, starting at 1. Keyword and separator searches then accept a
' match only where the depth is 1 and the position is not quoted, and compare in upper case.
' ReplaceChaine keeps its mask aligned with the text while it edits, and NettoyeCode chains
' several ReplaceChaine calls to normalise whitespace. The three List subclasses at the end carry
' these masks and results.
Imports System.Text

Public Class MyCodeFonctions


    ''' <summary>
    ''' Delimiter of string literals; every quote-aware method in this class builds its mask from
    ''' it.
    ''' </summary>
    Public Const CharQuote As String = "'"
    ''' <summary>
    ''' Escape marker placed before a quote so that quote does not open or close a literal.
    ''' </summary>
    Public Const CaractereEchappement As String = "\"
    Public Const ListeCharSpe As String = ";+-*/^=() "
    ''' <summary>
    ''' Used by IsOperateurMath as a plain substring source, so the trailing space also counts as an
    ''' operator.
    ''' </summary>
    Public Const ListeMathChar As String = "+-*/^()=<> "

    Enum TypeWhereAreWe
        NoWhere
        inTAB
        inPROC
        inCLASSE
        inMATRIX
        inCOMMENTAIRE
        inDATABASE
    End Enum


#Region "Code"

    ''' <summary>
    ''' Substring test rather than a single-character test: "&lt;" and "&lt;&gt;" both return True
    ''' because "&lt;&gt;" occurs in ListeMathChar, and an empty string returns True because IndexOf
    ''' of an empty string is 0.
    ''' </summary>
    Public Shared Function IsOperateurMath(ByVal St As String) As Boolean
        If MyCodeFonctions.ListeMathChar.IndexOf(St) > -1 Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Prefixes every quote with the escape marker, e.g. it's becomes it\'s; an empty input returns
    ''' an empty string.
    ''' </summary>
    Public Shared Function SetEchappement(ByVal St As String) As String
        Dim StOut As String = ""
        If St.Length > 0 Then
            StOut = St.Replace(MyCodeFonctions.CharQuote, MyCodeFonctions.CaractereEchappement & MyCodeFonctions.CharQuote)
        End If
        Return StOut
    End Function

    ''' <summary>
    ''' Inverse of SetEchappement: only a backslash directly followed by a quote is removed, so
    ''' other backslashes stay as they are.
    ''' </summary>
    Public Shared Function SupprimeEchappement(ByVal St As String) As String
        Dim StOut As String = ""
        If St.Length > 0 Then
            StOut = St.Replace(MyCodeFonctions.CaractereEchappement & MyCodeFonctions.CharQuote, MyCodeFonctions.CharQuote)
        End If
        Return StOut
    End Function

    ''' <summary>
    ''' Replaces every unquoted occurrence of CharIn by CharOut. Text is first passed through
    ''' SupprimeCommentaires, so segments starting with "$" disappear even when nothing is replaced.
    ''' </summary>
    Public Shared Function ReplaceChaine(ByVal StBD As StringBuilder, ByVal CharIn As String, ByVal CharOut As String) As StringBuilder
        ' StBD now refers to a new builder, so the StringBuilder passed by the caller is left
        ' unchanged.
        StBD = SupprimeCommentaires(StBD.ToString)
        ' The quote mask is built once and then patched after each replacement so its indices keep
        ' matching StBD.
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(StBD.ToString, MyCodeFonctions.CharQuote)

        ' In Visual Basic a string compared with Nothing is also equal when it is empty, so an
        ' empty CharOut simply deletes matches.
        If CharOut = Nothing Then
            CharOut = ""
        End If

        ' An empty CharIn returns here; otherwise IndexOf would match at every position.
        If CharIn = Nothing Then
            Return StBD
        End If

        ' Length change per replacement, used to patch the mask; replacing two spaces by one gives
        ' -1, so one mask entry is removed at Pos.
        Dim Ecart As Integer = CharOut.Length - CharIn.Length
        Dim Pos As Integer = StBD.ToString.IndexOf(CharIn)

        Do While Pos >= 0 And Pos < StBD.Length
            If Not InQuoteArray(Pos) Then
                StBD.Remove(Pos, CharIn.Length)
                StBD.Insert(Pos, CharOut)

                If Ecart > 0 Then
                    For j As Integer = 1 To Ecart
                        InQuoteArray.Insert(Pos, False)
                    Next
                ElseIf Ecart < 0 Then
                    For j As Integer = 1 To -Ecart
                        InQuoteArray.RemoveAt(Pos)
                    Next
                End If
                ' The search restarts after the inserted text, so text produced by this
                ' replacement is not scanned again from its start.
                Pos = StBD.ToString.IndexOf(CharIn, Pos + CharOut.Length)
            Else
                ' Inside a literal the scan advances one character at a time until it leaves the
                ' quoted region.
                Pos = Pos + 1
                If InQuoteArray.Count <= Pos Then
                    Exit Do
                End If

                ' Once outside the literal, jump straight to the next occurrence; a hit that lands
                ' inside another literal is stepped through again by the branch above.
                If Not InQuoteArray(Pos) Then
                    Pos = StBD.ToString.IndexOf(CharIn, Pos)
                End If
            End If
        Loop

        Return StBD
    End Function
    ''' <summary>
    ''' String overload: wraps the text in a builder and returns the replaced text.
    ''' </summary>
    Public Shared Function ReplaceChaine(ByVal St As String, ByVal CharIn As String, ByVal CharOut As String) As String
        Dim sb As New StringBuilder(St)
        Return MyCodeFonctions.ReplaceChaine(sb, CharIn, CharOut).ToString
    End Function

    ''' <summary>
    ''' Builds a 0-based mask with one entry per character, true while inside a literal; the opening
    ''' quote is flagged true and the closing quote false, so a'b'c gives F,T,T,F,F. An unterminated
    ''' literal leaves the rest of the string true.
    ''' </summary>
    Public Shared Function InQuoteArray(ByVal St As String, ByVal Quote As String) As MyBooleanArray
        Dim OkOBS As Boolean = False
        Dim i As Integer
        Dim EnChaine As Boolean = False
        Dim QuoteArray As New MyBooleanArray

        For i = 1 To Len(St)
            ' A second backslash cancels the first, so \\ is a literal backslash and a quote after
            ' it still toggles the literal state.
            If (Mid(St, i, 1) = MyCodeFonctions.CaractereEchappement) And OkOBS Then
                OkOBS = False
            ElseIf Mid(St, i, 1) = MyCodeFonctions.CaractereEchappement Then
                OkOBS = True
            ElseIf Mid(St, i, 1) = Quote And Not OkOBS Then 'quote simple
                EnChaine = Not EnChaine
            Else
                OkOBS = False
            End If
            QuoteArray.Add(EnChaine)
        Next
        Return QuoteArray
    End Function

    ''' <summary>
    ''' Depth is recorded after the current character is read, so an opening delimiter already
    ''' carries the raised depth and a closing one the lowered depth: f(a)b with "(" and ")" gives
    ''' 1,2,2,1,1. Delimiters inside literals are ignored.
    ''' </summary>
    Public Shared Function InLevelArray(ByVal St As String, ByVal DebChar As String, ByVal FinChar As String) As MyIntegerArray
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim LevelArray As New MyIntegerArray
        Dim ContenuParentheses As Integer = 1

        For i As Integer = 0 To St.Length - 1
            If Not InQuoteArray(i) Then
                If St.Substring(i, 1) = DebChar Then
                    ContenuParentheses = ContenuParentheses + 1
                ElseIf St.Substring(i, 1) = FinChar Then
                    ContenuParentheses = ContenuParentheses - 1
                End If
            End If
            LevelArray.Add(ContenuParentheses)
        Next
        Return LevelArray
    End Function

    ''' <summary>
    ''' Returns the text inside the first "(" found at or after Index and its matching ")", counting
    ''' nested pairs outside literals; f(a(b)c) from index 0 gives a(b)c.
    ''' </summary>
    Public Shared Function GetStringDansParentheses(ByVal St As String, ByVal Index As Integer) As String
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim LevelArray As MyIntegerArray = InLevelArray(St, "/*", "*/")
        Dim NivParentheses As Integer = 0

        Dim DebPar As Integer
        Dim FinPar As Integer = -1
        DebPar = St.IndexOf("(", Index)
        If DebPar = -1 Then Return ""
        For i As Integer = DebPar To St.Length - 1
            If Not InQuoteArray(i) And LevelArray(i) = 1 Then
                If St.Substring(i, 1) = "(" Then
                    NivParentheses = NivParentheses + 1
                ElseIf St.Substring(i, 1) = ")" Then
                    NivParentheses = NivParentheses - 1
                    If NivParentheses = 0 Then
                        FinPar = i
                        Exit For
                    End If
                End If
            End If
        Next
        ' Covers both the unmatched case, where FinPar stays -1, and the empty pair "()", which
        ' both return an empty string.
        If FinPar - DebPar - 1 > 0 Then
            Return St.Substring(DebPar + 1, FinPar - DebPar - 1)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns the trimmed text between top-level Word1 and Word2. Word1 is accepted as " W " or as
    ''' "W " at the start or after a non-alphanumeric character; Ecart is the number of spaces
    ''' around the keyword to skip. For SELECT a FROM t with SELECT and FROM, Word1 matches at 0
    ''' with Ecart 1, " FROM " at 8, and the result is a.
    ''' </summary>
    Public Shared Function GetStringBetweenWords(ByVal St As String, ByVal Word1 As String, ByVal Word2 As String) As String
        Dim StartValue As Integer
        Dim StartValueWord1 As Integer
        Dim StartValueWord2 As Integer
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim InLevelParenthesisArray As MyIntegerArray = InLevelArray(St, "(", ")")
        Dim Ecart As Integer = 2

        StartValueWord1 = GetFirstIndexFirstLevel(St, " " & Word1.Trim.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        StartValueWord2 = GetFirstIndexFirstLevel(St, Word1.Trim.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        ' The bare form is preferred only if it comes first, and the check on the preceding
        ' character stops a match inside a longer word such as XSELECT.
        If StartValueWord2 > -1 AndAlso (StartValueWord2 = 0 OrElse Not Char.IsLetterOrDigit(St(StartValueWord2 - 1))) AndAlso (StartValueWord2 < StartValueWord1 Or StartValueWord1 = -1) Then
            StartValueWord1 = StartValueWord2
            Ecart = 1
        End If

        ' Word2 is searched only in its spaced form; GetFirstIndexFirstLevel also accepts it
        ' without the trailing space at the very end of the string.
        StartValueWord2 = GetFirstIndexFirstLevel(St, " " & Word2.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        If StartValueWord1 > -1 Then
            If StartValueWord2 > StartValueWord1 + Word1.Length + Ecart Then
                Return St.Substring(StartValueWord1 + Word1.Length + Ecart, StartValueWord2 - StartValueWord1 - Word1.Length - Ecart).Trim
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Uses the same keyword location as GetStringBetweenWords and returns everything after it,
    ''' trimmed; WHERE x = 1 with where gives x = 1, because matching ignores case.
    ''' </summary>
    Public Shared Function GetStringAfterWord(ByVal St As String, ByVal Word1 As String) As String
        Dim StartValue As Integer
        Dim StartValueWord1 As Integer
        Dim StartValueWord2 As Integer
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim InLevelParenthesisArray As MyIntegerArray = InLevelArray(St, "(", ")")
        Dim Ecart As Integer = 2

        StartValueWord1 = GetFirstIndexFirstLevel(St, " " & Word1.Trim.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        StartValueWord2 = GetFirstIndexFirstLevel(St, Word1.Trim.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        If StartValueWord2 > -1 AndAlso (StartValueWord2 = 0 OrElse Not Char.IsLetterOrDigit(St(StartValueWord2 - 1))) AndAlso (StartValueWord2 < StartValueWord1 Or StartValueWord1 = -1) Then
            StartValueWord1 = StartValueWord2
            Ecart = 1
        End If


        If StartValueWord1 > -1 Then
            Return St.Substring(StartValueWord1 + Word1.Length + Ecart).Trim
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Only the spaced form " W " is searched, so a word at the very start of St is not found,
    ''' while a word at the very end is found through the end-of-string rule in
    ''' GetFirstIndexFirstLevel.
    ''' </summary>
    Public Shared Function HasWordFirstLevel(ByVal St As String, ByVal Word1 As String) As Boolean
        Dim StartValue As Integer
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim InLevelParenthesisArray As MyIntegerArray = InLevelArray(St, "(", ")")

        StartValue = GetFirstIndexFirstLevel(St, " " & Word1.Trim.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)

        If StartValue > -1 Then Return True

        Return False
    End Function

    ''' <summary>
    ''' Case-insensitive substring test that ignores only quoted starting positions, with no word
    ''' boundary or parenthesis check: SELECTION contains SELECT. If Word1 is longer than St the
    ''' loop does not run and False is returned.
    ''' </summary>
    Public Shared Function HasWord(ByVal St As String, ByVal Word1 As String) As Boolean
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)

        For i As Integer = 0 To St.Length - Word1.Length
            If Not InQuoteArray(i) Then
                If St.Substring(i, Word1.Length).ToUpper = Word1.ToUpper Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Returns the text after top-level Word1 up to the nearest top-level terminator from Words.
    ''' For SELECT a, b FROM t WHERE x with FROM and {WHERE}, FROM is found at 11 with Ecart 2,
    ''' content starts at 17, " WHERE " is at 18, and the result is t.
    ''' </summary>
    Public Shared Function GetStringAfterWordBeforeWords(ByVal St As String, ByVal Word1 As String, ByVal Words As ArrayList, ByVal IsStrIfNotEnd As Boolean) As String
        Dim StartValue As Integer
        Dim StartValueWord1 As Integer
        Dim StartValueWord2 As Integer
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim InLevelParenthesisArray As MyIntegerArray = InLevelArray(St, "(", ")")
        Dim Ecart As Integer = 2


        StartValueWord1 = GetFirstIndexFirstLevel(St, " " & Word1.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        StartValueWord2 = GetFirstIndexFirstLevel(St, Word1.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        If StartValueWord2 > -1 AndAlso (StartValueWord2 = 0 OrElse Not Char.IsLetterOrDigit(St(StartValueWord2 - 1))) AndAlso (StartValueWord2 < StartValueWord1 Or StartValueWord1 = -1) Then
            StartValueWord1 = StartValueWord2
            Ecart = 1
        End If

        If StartValueWord1 > -1 Then
            If InLevelParenthesisArray(StartValueWord1) > 1 Then
                'Parcourir pour trouver ceux avec le même NivParentheses
                Do While InLevelParenthesisArray(StartValueWord1) > 1
                    StartValueWord1 = St.ToUpper.IndexOf(" " & Word1.ToUpper & " ", StartValueWord1 + 1)
                    If StartValueWord1 = -1 Then Exit Do
                Loop
                If StartValueWord1 > -1 Then Ecart = 2
            End If
        End If

        ' Each terminator equal to Word1 is skipped; for the others the nearest unquoted depth-1
        ' spaced match after the content start is kept in StartValueMIN.
        If StartValueWord1 > -1 Then
            Dim StartValueMIN As Integer = -1
            For i As Integer = 0 To Words.Count - 1
                If CStr(Words(i)).ToUpper <> Word1.ToUpper Then
                    StartValueWord2 = St.ToUpper.IndexOf(" " & CStr(Words(i)).ToUpper & " ", StartValueWord1 + Word1.Length + Ecart)
                    Do While StartValueWord2 > -1 AndAlso (InLevelParenthesisArray(StartValueWord2) <> 1 Or InQuoteArray(StartValueWord2))
                        StartValueWord2 = St.ToUpper.IndexOf(" " & CStr(Words(i)).ToUpper & " ", StartValueWord2 + 1)
                    Loop
                    If StartValueWord2 > StartValueWord1 And (StartValueWord2 < StartValueMIN Or StartValueMIN = -1) Then
                        If InLevelParenthesisArray(StartValueWord2) = 1 And Not InQuoteArray(StartValueWord2) Then
                            StartValueMIN = StartValueWord2
                        End If
                    Else
                        ' Fallback for a terminator that ends the string without a trailing space:
                        ' " W" must sit exactly at St.Length - W.Length - 1.
                        StartValueWord2 = St.ToUpper.IndexOf(" " & CStr(Words(i)).ToUpper, StartValueWord1 + Word1.Length + Ecart)
                        If StartValueWord2 = St.Length - CStr(Words(i)).Length - 1 And (StartValueWord2 < StartValueMIN Or StartValueMIN = -1) Then
                            If InLevelParenthesisArray(StartValueWord2) = 1 And Not InQuoteArray(StartValueWord2) Then
                                StartValueMIN = StartValueWord2
                            End If
                        End If
                    End If
                End If
            Next
            ' With no terminator found, IsStrIfNotEnd chooses between the whole rest of the string
            ' and an empty result.
            If StartValueMIN > -1 Then
                Return St.Substring(StartValueWord1 + Word1.Length + Ecart, StartValueMIN - StartValueWord1 - Word1.Length - Ecart).Trim
            ElseIf IsStrIfNotEnd Then
                Return St.Substring(StartValueWord1 + Word1.Length + Ecart).Trim
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Returns the first unquoted depth-1 index where Word1 starts, ignoring case. The masks must
    ''' be built from a string whose indices line up with St. If Word1 ends with a space, a match
    ''' without that space is also accepted when it ends the string: for St A FROM and Word1 " FROM
    ''' ", i = 6 - 6 + 1 = 1 matches.
    ''' </summary>
    Public Shared Function GetFirstIndexFirstLevel(ByVal St As String, ByVal Word1 As String, ByVal InQuote As MyBooleanArray, ByVal InLevelParentheses As MyIntegerArray) As Integer
        Dim Pos As Integer
        For i As Integer = 0 To St.Length - 1
            If InLevelParentheses(i) = 1 And Not InQuote(i) Then
                If St.ToUpper.IndexOf(Word1.ToUpper, i) = i Then
                    Return i
                Else
                    Pos = St.ToUpper.IndexOf(Word1.TrimEnd.ToUpper, i)
                    If Pos = i And St.Length - Word1.Length + 1 = i Then
                        Return i
                    End If
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Mirror of GetFirstIndexFirstLevel scanning from the end; it checks only the depth mask, and
    ''' GetStringBeforeWordAfterWords checks the quote flag on the index it gets back.
    ''' </summary>
    Public Shared Function GetLastIndexFirstLevel(ByVal St As String, ByVal Word1 As String, ByVal InQuote As MyBooleanArray, ByVal InLevelParentheses As MyIntegerArray) As Integer
        Dim Pos As Integer
        For i As Integer = St.Length - 1 To 0 Step -1
            If InLevelParentheses(i) = 1 Then
                If St.ToUpper.IndexOf(Word1.ToUpper, i) = i Then
                    Return i
                Else
                    Pos = St.ToUpper.IndexOf(Word1.TrimEnd.ToUpper, i)
                    If Pos = i And St.Length - Word1.Length + 1 = i Then
                        Return i
                    End If
                End If
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' Returns the text from the last top-level word in Words that precedes Word1, up to Word1; the
    ''' preceding word itself is included. For SELECT a FROM t WHERE x with WHERE and {FROM}, St1 is
    ''' SELECT a FROM t, " FROM " is found at 8, and the result is FROM t.
    ''' </summary>
    Public Shared Function GetStringBeforeWordAfterWords(ByVal St As String, ByVal Word1 As String, ByVal Words As ArrayList, ByVal IsStrIfNotEnd As Boolean) As String
        Dim StartValue As Integer
        Dim StartValueWord1 As Integer
        Dim StartValueWord2 As Integer
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim InLevelParenthesisArray As MyIntegerArray = InLevelArray(St, "(", ")")
        Dim Ecart As Integer = 2

        StartValueWord1 = GetFirstIndexFirstLevel(St, " " & Word1.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        StartValueWord2 = GetFirstIndexFirstLevel(St, Word1.ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
        If StartValueWord2 > -1 AndAlso (StartValueWord2 = 0 OrElse Not Char.IsLetterOrDigit(St(StartValueWord2 - 1))) AndAlso (StartValueWord2 < StartValueWord1 Or StartValueWord1 = -1) Then
            StartValueWord1 = StartValueWord2
            Ecart = 1
        End If

        If StartValueWord1 > -1 Then
            If InLevelParenthesisArray(StartValueWord1) > 1 Then
                'Parcourir pour trouver ceux avec le même NivParentheses
                Do While InLevelParenthesisArray(StartValueWord1) > 1
                    StartValueWord1 = St.ToUpper.IndexOf(" " & Word1.ToUpper & " ", StartValueWord1 + 1)
                    If StartValueWord1 = -1 Then Exit Do
                Loop
                If StartValueWord1 > -1 Then Ecart = 2
            End If
        End If

        If StartValueWord1 > -1 Then
            ' Only the prefix before Word1 is searched; the full-string masks stay valid for it
            ' because prefix indices match.
            Dim St1 As String = St.Substring(0, StartValueWord1)

            Dim StartValueMAX As Integer = -1
            For i As Integer = 0 To Words.Count - 1
                If CStr(Words(i)).ToUpper <> Word1.ToUpper Then

                    StartValueWord2 = GetLastIndexFirstLevel(St1, " " & CStr(Words(i)).ToUpper & " ", InQuoteArray, InLevelParenthesisArray)
                    If StartValueWord2 < StartValueWord1 And (StartValueWord2 > StartValueMAX Or StartValueMAX = -1) Then
                        If StartValueWord2 = -1 Then
                            StartValueMAX = StartValueWord2
                        ElseIf InLevelParenthesisArray(StartValueWord2) = 1 And Not InQuoteArray(StartValueWord2) Then
                            StartValueMAX = StartValueWord2
                        End If
                    End If
                End If
            Next

            ' With no preceding word, IsStrIfNotEnd chooses between the whole prefix and an empty
            ' result.
            If StartValueMAX > -1 Then
                Return St.Substring(StartValueMAX, StartValueWord1 - StartValueMAX).Trim
            ElseIf IsStrIfNotEnd Then
                Return St.Substring(0, StartValueWord1).Trim
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Collapses each run of spaces outside literals to one space. The walk runs backwards so each
    ''' removal shifts only positions already visited and the masks built from the original string
    ''' still apply; a   b becomes a b.
    ''' </summary>
    Public Shared Function RemoveBlanks(ByVal St As String) As String
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim LevelParenthesis As MyIntegerArray = InLevelArray(St, "/*", "*/")

        For i As Integer = St.Length - 2 To 0 Step -1
            If Not InQuoteArray(i) And LevelParenthesis(i) = 1 Then
                If St.Substring(i, 2) = "  " Then
                    St = St.Remove(i + 1, 1)
                End If
            End If
        Next
        Return St
    End Function

    ''' <summary>
    ''' Splits St on Separateur at parenthesis depth 1 outside literals, keeping empty pieces
    ''' untrimmed: f(a,b),'x,y',c with "," gives f(a,b), 'x,y' and c, and a trailing separator adds
    ''' a final empty piece. Matching uses the upper-cased text and the separator as given, so a
    ''' separator with letters must be passed in upper case.
    ''' </summary>
    Public Shared Function GetArrayValues(ByVal St As String, ByVal Separateur As String) As MyStringArray
        Dim Debut As Integer
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim LevelParenthesis As MyIntegerArray = InLevelArray(St, "(", ")")
        Dim StUpper As String = St.ToUpper
        Dim Tab As New MyStringArray

        Debut = 0
        For i As Integer = 0 To St.Length - Separateur.Length
            ' The loop variable jumps to the next occurrence; when none is left it is moved to the
            ' end so the loop stops.
            i = StUpper.IndexOf(Separateur, i)
            If i > -1 Then
                If Not InQuoteArray(i) And LevelParenthesis(i) = 1 Then
                    If i - Debut > 0 Then
                        Dim Social As String = St.Substring(Debut, i - Debut)
                        Tab.Add(Social)
                    Else
                        Tab.Add("")
                    End If
                    Debut = i + Separateur.Length
                End If
            Else
                i = St.Length - Separateur.Length
            End If
        Next
        ' The last piece is added even when empty, so an empty St yields one empty entry.
        If Debut <= St.Length Then
            If Debut = St.Length Then
                Tab.Add("")
            Else
                Dim Social As String = St.Substring(Debut)
                Tab.Add(Social)
            End If
        End If
        Return Tab
    End Function

    ''' <summary>
    ''' Like GetArrayValues but with caller-chosen nesting delimiters and a test at every position;
    ''' pieces are trimmed, and one pair of outer parentheses is stripped, so (a),b gives a and b.
    ''' </summary>
    Public Shared Function GetFirstLevelArrayValues(ByVal St As String, ByVal Separateur As String, ByVal CharOpen As String, ByVal CharClose As String) As MyStringArray
        Dim Debut As Integer
        Dim InQuoteArray As MyBooleanArray = MyCodeFonctions.InQuoteArray(St, MyCodeFonctions.CharQuote)
        Dim LevelParenthesisArray As MyIntegerArray = InLevelArray(St, CharOpen, CharClose)
        Dim Tab As New MyStringArray

        Debut = 0
        For i As Integer = 0 To St.Length - Separateur.Length
            If (Not InQuoteArray(i) And St.ToUpper.Substring(i, Separateur.Length) = Separateur) _
                AndAlso LevelParenthesisArray(i) = 1 Then
                If i - Debut > 0 Then
                    Dim Social As String = St.Substring(Debut, i - Debut)
                    If Social.Trim.StartsWith("(") And Social.Trim.EndsWith(")") Then
                        Social = Social.Trim.Substring(1, Social.Trim.Length - 2)
                    End If
                    Tab.Add(Social.Trim)
                Else
                    Tab.Add("")
                End If
                Debut = i + Separateur.Length
            End If
        Next
        If Debut <= St.Length Then
            If Debut = St.Length Then
                Tab.Add("")
            Else
                Dim Social As String = St.Substring(Debut)
                If Social.Trim.StartsWith("(") And Social.Trim.EndsWith(")") Then
                    Social = Social.Trim.Substring(1, Social.Trim.Length - 2)
                End If
                Tab.Add(Social.Trim)
            End If
        End If
        Return Tab
    End Function


    ''' <summary>
    ''' Splits on every semicolon, including ones inside literals, and drops each segment whose
    ''' trimmed text starts with "$" together with its separator: a;$note;b gives a;b and a; ;b
    ''' gives a;;b. If the dropped segment is the last one, the semicolon before it stays, so a;$x
    ''' gives a;.
    ''' </summary>
    Public Shared Function SupprimeCommentaires(ByVal St As String) As StringBuilder
        Dim sb As New StringBuilder
        Dim OkComment As String
        Dim Tab As String()

        Tab = Split(St, ";")
        OkComment = ""

        For i As Integer = 0 To Tab.Length - 1
            If Tab(i).Trim.StartsWith("$") Then
                'SKIP
            Else
                If Tab(i).Trim <> "" Then
                    sb.Append(Tab(i))
                    If i < Tab.Length - 1 Then
                        sb.Append(";")
                    End If
                Else
                    If i < Tab.Length - 1 Then
                        sb.Append(";")
                    End If
                End If
            End If
        Next
        Return sb
    End Function
    Public Shared Function NettoyeCode(ByVal St As String) As String
        Dim sb As New StringBuilder(St)
        Return MyCodeFonctions.NettoyeCode(sb).ToString
    End Function
    ''' <summary>
    ''' Line breaks become spaces first, so the following "; " and " ;" rules also tighten
    ''' separators that sat at line ends. Tabs are removed and double spaces are halved, all outside
    ''' literals, and every step also drops "$" segments through ReplaceChaine.
    ''' </summary>
    Public Shared Function NettoyeCode(ByVal StBD As StringBuilder) As StringBuilder
        StBD = MyCodeFonctions.ReplaceChaine(StBD, vbLf, " ")
        StBD = MyCodeFonctions.ReplaceChaine(StBD, vbCr, " ")
        StBD = MyCodeFonctions.ReplaceChaine(StBD, vbTab, "")
        StBD = MyCodeFonctions.ReplaceChaine(StBD, "; ", ";")
        StBD = MyCodeFonctions.ReplaceChaine(StBD, " ;", ";")
        StBD = MyCodeFonctions.ReplaceChaine(StBD, "  ", " ")
        Return StBD
    End Function

#End Region

End Class

''' <summary>
''' String list used for split results; the Add overload appends each element of another list
''' through the base Add(String).
''' </summary>
Public Class MyStringArray
    Inherits List(Of String)

    Public Overloads Sub Add(ByVal l As List(Of String))
        For i As Integer = 0 To l.Count - 1
            Me.Add(l(i))
        Next
    End Sub
    ''' <summary>
    ''' Returns a new list with the same elements, so adding to or removing from the copy leaves the
    ''' original untouched.
    ''' </summary>
    Public Function Clone() As MyStringArray
        Dim MyTab As New MyStringArray

        For i As Integer = 0 To Me.Count - 1
            MyTab.Add(Me.Item(i))
        Next
        Return MyTab
    End Function

End Class
''' <summary>
''' Holds the per-character quote masks; Clone copies the values into an independent list.
''' </summary>
Public Class MyBooleanArray
    Inherits List(Of Boolean)

    Public Function Clone() As MyBooleanArray
        Dim MyTab As New MyBooleanArray

        For i As Integer = 0 To Me.Count - 1
            MyTab.Add(Me.Item(i))
        Next
        Return MyTab
    End Function
End Class
''' <summary>
''' Holds the per-character depth masks; Clone copies the values into an independent list.
''' </summary>
Public Class MyIntegerArray
    Inherits List(Of Integer)

    Public Function Clone() As MyIntegerArray
        Dim MyTab As New MyIntegerArray

        For i As Integer = 0 To Me.Count - 1
            MyTab.Add(Me.Item(i))
        Next
        Return MyTab
    End Function
End Class
