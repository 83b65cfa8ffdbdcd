' Recognizes commands of a small SQL-like language by checking fixed keywords at fixed word
' positions, formats elapsed times as text, and raises the class's notification events. The
' predicates that take an array expect the caller to have split the statement into words already.
' The predicates that take a string uppercase it and split it on single spaces themselves. In both
' families the word at index 2 is never tested, and each predicate checks the word count before
' reading any index, returning True only when every keyword matches. The logging helpers are gated
' on the IsLog flag, while compile and panel notifications are raised unconditionally.
Imports Selrazo.Data.Database
Imports Selrazo.Parseur
Imports Selrazo.Editeur
Namespace Database
    Partial Public Class ClasseProcDATABASE


        ''' <summary>
        ''' Expects a command already split into words and compares each word case-insensitively
        ''' through ToUpper. It matches "ALTER TABLE t DROP PRIMARYKEY x" and needs at least six
        ''' words, though index 5 is never inspected.
        ''' </summary>
        Private Function IsDropPrimary(ByVal Temp() As String) As Boolean
            ' This guard matters because And evaluates every operand, so a shorter array would
            ' throw IndexOutOfRangeException instead of returning False.
            If Temp.Length > 5 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "DROP" And Temp(4).ToUpper = "PRIMARYKEY" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Same shape as IsDropPrimary with ADD FOREIGNKEY at indexes 3 and 4; a five-word command
        ''' is rejected even when its keywords match.
        ''' </summary>
        Private Function IsAddForeign(ByVal Temp() As String) As Boolean
            If Temp.Length > 5 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ADD" And Temp(4).ToUpper = "FOREIGNKEY" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' DROP FOREIGNKEY form, with the same six-word minimum.
        ''' </summary>
        Private Function IsDropForeign(ByVal Temp() As String) As Boolean
            If Temp.Length > 5 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "DROP" And Temp(4).ToUpper = "FOREIGNKEY" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' ADD COLUMN form; six words are needed, so at least one word must follow COLUMN.
        ''' </summary>
        Private Function IsAddColumn(ByVal Temp() As String) As Boolean
            If Temp.Length > 5 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ADD" And Temp(4).ToUpper = "COLUMN" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' ALTER appears twice here, at index 0 for the statement and at index 3 for the column
        ''' action.
        ''' </summary>
        Private Function IsAlterColumn(ByVal Temp() As String) As Boolean
            If Temp.Length > 5 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ALTER" And Temp(4).ToUpper = "COLUMN" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' DROP COLUMN form, with the same six-word minimum.
        ''' </summary>
        Private Function IsDropColumn(ByVal Temp() As String) As Boolean
            If Temp.Length > 5 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "DROP" And Temp(4).ToUpper = "COLUMN" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Needs seven words because DEFAULT is read at index 6, leaving index 5 for the constraint
        ''' name, e.g. "ALTER TABLE t ADD CONSTRAINT c DEFAULT".
        ''' </summary>
        Private Function IsAddDefault(ByVal Temp() As String) As Boolean
            If Temp.Length > 6 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ADD" And Temp(4).ToUpper = "CONSTRAINT" And Temp(6).ToUpper = "DEFAULT" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' CHECK counterpart of IsAddDefault, with the same seven-word minimum and layout.
        ''' </summary>
        Private Function IsAddCheck(ByVal Temp() As String) As Boolean
            If Temp.Length > 6 Then
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "ADD" And Temp(4).ToUpper = "CONSTRAINT" And Temp(6).ToUpper = "CHECK" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Unlike the ADD forms, the kind keyword sits at index 5 directly after CONSTRAINT, so
        ''' "ALTER TABLE t DROP CONSTRAINT DEFAULT c" matches; seven words are still required.
        ''' </summary>
        Private Function IsDropConstraint(ByVal Temp() As String) As Boolean
            If Temp.Length > 6 Then
                ' The parentheses let either DEFAULT or CHECK satisfy the last condition while the
                ' other four keywords must all hold.
                If Temp(0).ToUpper = "ALTER" And Temp(1).ToUpper = "TABLE" And Temp(3).ToUpper = "DROP" And Temp(4).ToUpper = "CONSTRAINT" And (Temp(5).ToUpper = "DEFAULT" Or Temp(5).ToUpper = "CHECK") Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function


        ''' <summary>
        ''' Because the string is split on single spaces, two adjacent spaces produce an empty word
        ''' and shift the positions checked. Beyond the keywords, it requires a "(" after the first
        ''' character and ")" as the very last character, so "CREATE TABLE t (a INT)" passes but a
        ''' trailing space fails.
        ''' </summary>
        Private Function IsCreateTable(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length > 2 Then
                If TempTab(0) = "CREATE" And TempTab(1) = "TABLE" Then
                    ' With no "(" IndexOf returns -1, this block is skipped and control reaches
                    ' the final Return False.
                    If St.IndexOf("(") > 0 Then
                        If St.EndsWith(")") Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                Else
                    Return False
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Any statement of three or more words starting with DROP TABLE matches, so extra words
        ''' after the name are accepted, unlike IsDropView.
        ''' </summary>
        Private Function IsDropTable(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length > 2 Then
                If TempTab(0) = "DROP" And TempTab(1) = "TABLE" Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Needs at least six words: CREATE VIEW, a name, AS SELECT, then at least one more, e.g.
        ''' "CREATE VIEW v AS SELECT *".
        ''' </summary>
        Private Function IsCreateView(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length > 5 Then

                If TempTab(0) = "CREATE" And TempTab(1) = "VIEW" And TempTab(3) = "AS" And TempTab(4) = "SELECT" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Matches "CREATE MSH name LENGTH n"; at least five words are needed, and the word after
        ''' LENGTH is not inspected.
        ''' </summary>
        Private Function IsCreateMSH(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length > 4 Then
                If TempTab(0) = "CREATE" And TempTab(1) = "MSH" And TempTab(3) = "LENGTH" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Same layout as IsCreateMSH, with SELRAZO as the second keyword.
        ''' </summary>
        Private Function IsCreateSELRAZO(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length > 4 Then
                If TempTab(0) = "CREATE" And TempTab(1) = "SELRAZO" And TempTab(3) = "LENGTH" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Accepts INDEX, PRIMARYKEY or NON UNIQUE INDEX after "ALTER TABLE name CREATE". All three
        ''' forms need seven words, so the INDEX and PRIMARYKEY forms must be followed by at least
        ''' two more words.
        ''' </summary>
        Private Function IsCreateIDX(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length > 6 Then
                If TempTab(0) = "ALTER" And TempTab(1) = "TABLE" And TempTab(3) = "CREATE" And TempTab(4) = "INDEX" Then
                    Return True
                ElseIf TempTab(0) = "ALTER" And TempTab(1) = "TABLE" And TempTab(3) = "CREATE" And TempTab(4) = "PRIMARYKEY" Then
                    Return True
                ElseIf TempTab(0) = "ALTER" And TempTab(1) = "TABLE" And TempTab(3) = "CREATE" And TempTab(4) = "NON" And TempTab(5) = "UNIQUE" And TempTab(6) = "INDEX" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Exactly three words are required: "DROP VIEW v" matches, but any extra word rejects it.
        ''' </summary>
        Private Function IsDropView(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length = 3 Then
                If TempTab(0) = "DROP" And TempTab(1) = "VIEW" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Exactly three words, "SHOW VIEW name"; longer or shorter statements return False.
        ''' </summary>
        Private Function IsShowView(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length = 3 Then
                If TempTab(0) = "SHOW" And TempTab(1) = "VIEW" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Exactly three words, "SHOW TABLE name".
        ''' </summary>
        Private Function IsShowTable(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length = 3 Then
                If TempTab(0) = "SHOW" And TempTab(1) = "TABLE" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Exactly three words, "SHOW DATABASE name".
        ''' </summary>
        Private Function IsShowDataBase(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length = 3 Then
                If TempTab(0) = "SHOW" And TempTab(1) = "DATABASE" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function
        ''' <summary>
        ''' Needs "DUMP DATABASE name INTO" followed by at least one word; the target after INTO is
        ''' not inspected.
        ''' </summary>
        Private Function IsDumpDataBase(ByVal St As String) As Boolean
            Dim StTemp As String
            Dim TempTab() As String
            StTemp = St.ToUpper
            TempTab = StTemp.Split(" "c)
            If TempTab.Length > 3 Then
                If TempTab(0) = "DUMP" And TempTab(1) = "DATABASE" And TempTab(3) = "INTO" Then
                    Return True
                End If
            Else
                Return False
            End If
            Return False
        End Function

        ''' <summary>
        ''' Builds "HH:MM:SS,mmm" by taking whole hours from the span, then removing them from the
        ''' minute, second and millisecond totals in turn. For 1 h 2 min 3.045 s: hours 1, minutes
        ''' 62-60=2, seconds 3723-3600-120=3, milliseconds 3723045-3600000-120000-3000=45, giving
        ''' "01:02:03,045". Hours have no upper width, so 125 hours prints as "125".
        ''' </summary>
        Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
            Dim Heures As Int16 = CShort(Math.Floor(TSpan.TotalHours))
            Dim StHeures As String
            Dim Minutes As Int16 = CShort(Math.Floor(TSpan.TotalMinutes) - 60 * Heures)
            Dim StMilli, StMinutes As String
            Dim Milli As Int16
            ' Each unit is derived from the total for that unit minus every larger unit already
            ' counted, so the steps must run in this order: hours, then minutes, seconds and
            ' milliseconds.
            Dim Secondes As Int16 = CShort(Math.Floor(TSpan.TotalSeconds) - 3600 * Heures - 60 * Minutes)
            Milli = CShort(Math.Floor(TSpan.TotalMilliseconds) - 3600000 * Heures - 60000 * Minutes - 1000 * Secondes)
            StHeures = Heures.ToString
            StMinutes = Minutes.ToString
            Dim StSecondes As String = Secondes.ToString
            StMilli = Milli.ToString
            ' Two-digit padding applies only to single digits; values with two or more digits are
            ' left unchanged.
            If StHeures.Length = 1 Then
                StHeures = "0" & StHeures
            End If
            If StMinutes.Length = 1 Then
                StMinutes = "0" & StMinutes
            End If
            If StSecondes.Length = 1 Then
                StSecondes = "0" & StSecondes
            End If
            ' A single millisecond digit gets two zeros, after which its length is 3 and the next
            ' test is skipped; two digits get one zero.
            If StMilli.Length = 1 Then
                StMilli = "00" & StMilli
            End If
            If StMilli.Length = 2 Then
                StMilli = "0" & StMilli
            End If
            Return StHeures & ":" & StMinutes & ":" & StSecondes & "," & StMilli
        End Function

        ''' <summary>
        ''' Prefixes the message with "ATTENTION:" and a tab; nothing is raised while IsLog is
        ''' False.
        ''' </summary>
        Protected Sub onInfoLogATTENTION(ByVal Info As String)
            If IsLog Then
                RaiseEvent InfoLog("ATTENTION:" & vbTab & Info)
            End If
        End Sub
        ''' <summary>
        ''' Same as onInfoLogATTENTION but with the "NOTE:" prefix.
        ''' </summary>
        Protected Sub onInfoLogNOTE(ByVal Info As String)
            If IsLog Then
                RaiseEvent InfoLog("NOTE:" & vbTab & Info)
            End If
        End Sub
        ''' <summary>
        ''' Passes the message through unprefixed, under the same IsLog gate.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            If IsLog Then
                RaiseEvent InfoLog(Info)
            End If
        End Sub
        ''' <summary>
        ''' Unlike the log helpers, raises Compile regardless of IsLog and forwards the Silent and
        ''' Forced flags unchanged.
        ''' </summary>
        Protected Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(Code, Silent, Forced)
        End Sub
        ''' <summary>
        ''' Raises AffichePanel with the index and text as given, also without checking IsLog.
        ''' </summary>
        Protected Sub onAffichePanel(ByVal Index As Int16, ByVal Info As String)
            RaiseEvent AffichePanel(Index, Info)
        End Sub

        ''' <summary>
        ''' Handler signature for InfoLog; listeners receive the text after any ATTENTION or NOTE
        ''' prefix has been added.
        ''' </summary>
        Public Delegate Sub InfoLogEventHandler(ByVal Info As String)
        Public Delegate Sub DoEventsEventHandler()
        ''' <summary>
        ''' Compile listeners receive the code together with the two flags passed to onCompile.
        ''' </summary>
        Public Delegate Sub CompileEventHandler(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        ''' <summary>
        ''' AffichePanel listeners receive an Int16 index and the text passed to onAffichePanel.
        ''' </summary>
        Public Delegate Sub AffichePanelEventHandler(ByVal Index As Int16, ByVal Info As String)
        ''' <summary>
        ''' Handler signature taking a MyDatabase instance.
        ''' </summary>
        Public Delegate Sub UseDatabaseEventHandler(ByVal DB As MyDatabase)
    End Class
End Namespace
