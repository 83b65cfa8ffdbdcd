#Region "Imports"
Imports System.Text
Imports System.Xml.XPath
#End Region

Public Class MyEditeurFonctions

#Region "Méthodes de recherche de chaîne dans le code"
    ''' <summary>
    ''' Quote character passed to the quote scans by the replacement and cleanup methods, so text
    ''' from an unescaped opening quote up to its closing quote is not rewritten.
    ''' </summary>
    Public Const CharQuote As String = "'"
    ''' <summary>
    ''' A backslash directly before a quote stops that quote from opening or closing a string.
    ''' </summary>
    Public Const CaractereEchappement As String = "\"

    ''' <summary>
    ''' Replaces each CharIn with CharOut outside quotes and comments, editing StBD in place and
    ''' returning it. The flags are computed once from the starting text and then kept aligned by
    ''' hand, so index i always refers to the same character in the text and in both lists. This
    ''' avoids rescanning after every edit.
    ''' </summary>
    Public Shared Function ReplaceChaine(ByVal StBD As StringBuilder, ByVal CharIn As String, ByVal CharOut As String) As StringBuilder
        Dim InQuoteBool As ArrayList = InQuoteArray(StBD.ToString, MyEditeurFonctions.CharQuote)
        Dim InCommBool As ArrayList = InCommentArray(StBD.ToString, "/*", "*/")
        Dim NetChange, i, j As Integer
        NetChange = CharOut.Length - CharIn.Length
        i = StBD.ToString.IndexOf(CharIn)
        ' The loop ends when IndexOf returns -1 or when i is too close to the end for a whole
        ' match. The upper bound also keeps the flag lookups inside the lists.
        While i >= 0 And i <= StBD.Length - CharIn.Length
            ' The IndexOf test confirms a real match at i. It is needed because the stepping
            ' branch below can leave i on a position that no search found.
            If Not InQuoteBool.Item(i) And Not InCommBool.Item(i) And StBD.ToString.IndexOf(CharIn, i) = i Then
                StBD.Remove(i, CharIn.Length)
                StBD.Insert(i, CharOut)
                '------------- Calcul de la net modification ----------------
                If NetChange > 0 Then
                    ' Growth: NetChange False entries are inserted at i, marking the new
                    ' characters as outside quotes and comments. For example, replacing '<' with '
                    ' < ' inserts two entries.
                    For j = 1 To NetChange
                        InQuoteBool.Insert(i, False)
                        InCommBool.Insert(i, False)
                    Next
                ElseIf NetChange < 0 Then
                    ' Shrink: the entries of the removed characters are dropped, so later flags
                    ' move left with their text. For example, replacing '; ' with ';' removes one
                    ' entry at i.
                    For j = 1 To -NetChange
                        InQuoteBool.RemoveAt(i)
                        InCommBool.RemoveAt(i)
                    Next
                End If
                '------------- Fin Calcul de la net modification ----------------
                i = StBD.ToString.IndexOf(CharIn, i + CharOut.Length)
            Else
                ' Stepping by one walks through quoted or commented text. Once i is outside both,
                ' the search resumes from there.
                i += 1
                ' The count checks keep the flag lookups in range, and the search is skipped when
                ' no full match fits after i. The loop condition and the match test above then
                ' decide whether to stop.
                If i < InQuoteBool.Count And i < InCommBool.Count AndAlso _
                    (Not InQuoteBool.Item(i) And Not InCommBool.Item(i)) AndAlso _
                    i + CharIn.Length < StBD.Length Then
                    i = StBD.ToString.IndexOf(CharIn, i)
                End If
            End If
        End While
        Return StBD
    End Function

    Public Shared Function ReplaceChaine(ByVal St As String, ByVal CharIn As String, ByVal CharOut As String) As String
        Dim StBD As New StringBuilder(St)
        Return ReplaceChaine(StBD, CharIn, CharOut).ToString
    End Function

    Public Shared Function ReplaceChaineCase(ByVal St As String, ByVal CharIn As String, ByVal CharOut As String) As String
        Dim StBD As New StringBuilder(St)
        Return ReplaceChaineCase(StBD, CharIn, CharOut).ToString
    End Function

    ''' <summary>
    ''' Case-insensitive variant: the text and CharIn are upper-cased for searching only, and each
    ''' match is replaced by CharOut exactly as given. So ReplaceChaineCase(s, "where(", "Where (")
    ''' turns WHERE(, where( and Where( alike into 'Where ('.
    ''' </summary>
    Public Shared Function ReplaceChaineCase(ByVal StBD As StringBuilder, ByVal CharIn As String, ByVal CharOut As String) As StringBuilder
        Dim InQuoteBool As ArrayList = InQuoteArray(StBD.ToString, MyEditeurFonctions.CharQuote)
        Dim InCommBool As ArrayList = InCommentArray(StBD.ToString, "/*", "*/")
        Dim NetChange, i, j As Integer
        ' If CharOut is Nothing, matches are deleted. If CharIn is Nothing, the builder comes back
        ' unchanged before any search, which also avoids calling ToUpper on it.
        If CharOut = Nothing Then CharOut = ""
        If CharIn = Nothing Then Return StBD
        NetChange = CharOut.Length - CharIn.Length
        i = StBD.ToString.ToUpper.IndexOf(CharIn.ToUpper)
        While i >= 0 And i <= StBD.Length - CharIn.Length
            ' Unlike ReplaceChaine, the flags are checked only at positions returned by IndexOf,
            ' so no extra match test is needed.
            If Not InQuoteBool.Item(i) And Not InCommBool.Item(i) Then
                StBD.Remove(i, CharIn.Length)
                StBD.Insert(i, CharOut)
                '------------- Calcul de la net modification ----------------
                If NetChange > 0 Then
                    For j = 1 To NetChange
                        InQuoteBool.Insert(i, False)
                        InCommBool.Insert(i, False)
                    Next
                ElseIf NetChange < 0 Then
                    For j = 1 To -NetChange
                        InQuoteBool.RemoveAt(i)
                        InCommBool.RemoveAt(i)
                    Next
                End If
                '------------- Fin Calcul de la net modification ----------------
                i = StBD.ToString.ToUpper.IndexOf(CharIn.ToUpper, i + CharOut.Length)
            Else
                ' A match inside quotes or a comment is skipped whole, and the search resumes
                ' after it.
                i = StBD.ToString.ToUpper.IndexOf(CharIn.ToUpper, i + CharIn.Length)
            End If
        End While
        Return StBD
    End Function

#End Region

#Region "Méthodes de test InQuote"

    ''' <summary>
    ''' Array form of the quote scan. InQuote is resized to Len(St)+1 and filled 1-based, so
    ''' InQuote(k) describes the k-th character and InQuote(0) stays False. Unlike InQuoteArray, two
    ''' backslashes in a row get no special treatment, so a quote right after them still counts as
    ''' escaped.
    ''' </summary>
    Public Shared Sub InQuoteTab(ByVal St As String, ByRef InQuote() As Boolean, ByVal Quote As String)
        Dim i As Integer
        Dim TestCar, NewTest As Boolean
        ReDim InQuote(Len(St))
        NewTest = False
        TestCar = False
        For i = 1 To Len(St)
            If Mid(St, i, 1) = MyEditeurFonctions.CaractereEchappement Then
                TestCar = True
            ElseIf Mid(St, i, 1) = Quote And TestCar = False Then
                NewTest = Not NewTest
            Else
                TestCar = False
            End If
            InQuote(i) = NewTest
        Next i
    End Sub

    ''' <summary>
    ''' Returns one Boolean per character of St, 0-based, True inside a quoted string. The opening
    ''' quote itself reads True and the closing quote False, so for a='x'b the flags are F F T T F
    ''' F.
    ''' </summary>
    Public Shared Function InQuoteArray(ByVal St As String, ByVal Quote As String) As ArrayList
        Dim i As Integer
        Dim TestCar, NewTest As Boolean
        Dim ToReturn As New ArrayList
        NewTest = False
        TestCar = False
        For i = 1 To Len(St)
            ' The second backslash of a pair clears the pending escape, so a quote following two
            ' backslashes does toggle the string state.
            If Mid(St, i, 1) = MyEditeurFonctions.CaractereEchappement And TestCar = True Then
                TestCar = False
            ElseIf Mid(St, i, 1) = MyEditeurFonctions.CaractereEchappement Then
                TestCar = True
            ElseIf Mid(St, i, 1) = Quote And TestCar = False Then
                NewTest = Not NewTest
            Else
                ' Any other character ends a pending escape, so a backslash only escapes a quote
                ' that directly follows it.
                TestCar = False
            End If
            ToReturn.Add(NewTest)
        Next i
        Return ToReturn
    End Function

#End Region

#Region "Méthodes de test InComment"

    ''' <summary>
    ''' Array form of the comment scan. InComment is resized to St.Length+1 and filled 0-based, True
    ''' from the first character of the opening marker through the closing marker. The body advances
    ''' i past each marker and writes the character after it, so the following Next i moves beyond
    ''' that character.
    ''' </summary>
    Public Shared Sub InCommentTab(ByVal St As String, ByRef InComment() As Boolean, Optional ByVal CharCommentDeb As String = "/*", Optional ByVal CharCommentFin As String = "*/")
        Dim i, j, k As Integer
        Dim NewTest As Boolean
        ReDim InComment(St.Length())
        NewTest = False
        For i = 0 To St.Length() - 1
            '------------------------------------------------------------------ Recherche Fin commentaire /*
            If NewTest Then
                If i < St.Length - CharCommentFin.Length Then
                    If St.Substring(i, CharCommentFin.Length) = CharCommentFin Then
                        For j = i To i + CharCommentFin.Length - 1
                            If i < InComment.Length Then
                                InComment(i) = NewTest
                                i += 1
                            End If
                        Next
                        NewTest = False
                        InComment(i) = NewTest
                    Else
                        InComment(i) = NewTest
                    End If
                End If
                '------------------------------------------------------------------ Recherche Début commentaire /*
            ElseIf Not NewTest AndAlso i < St.Length - CharCommentDeb.Length Then
                If St.Substring(i, CharCommentDeb.Length) = CharCommentDeb Then
                    NewTest = True
                    For k = i To i + CharCommentDeb.Length - 1
                        InComment(k) = NewTest
                    Next
                    i += CharCommentDeb.Length
                    InComment(i) = NewTest
                Else
                    InComment(i) = NewTest
                End If
            End If
        Next i
    End Sub

    Public Shared Function InCommentArray(ByVal St As String, Optional ByVal CharCommentDeb As String = "/*", Optional ByVal CharCommentFin As String = "*/") As ArrayList
        Dim i, j, k As Integer
        Dim NewTest As Boolean
        Dim ToReturn As New ArrayList
        NewTest = False
        For i = 0 To St.Length() - 1
            '------------------------------------------------------------------ Recherche Fin commentaire /*
            If NewTest Then
                If i < St.Length - CharCommentFin.Length Then
                    If St.Substring(i, CharCommentFin.Length) = CharCommentFin Then
                        For j = i To i + CharCommentFin.Length - 1
                            ToReturn.Add(NewTest)
                            i += 1
                        Next
                        NewTest = False
                    End If
                End If
                '------------------------------------------------------------------ Recherche Début commentaire /*
            ElseIf Not NewTest AndAlso i < St.Length - CharCommentDeb.Length Then
                If St.Substring(i, CharCommentDeb.Length) = CharCommentDeb Then
                    NewTest = True
                    For k = i To i + CharCommentDeb.Length - 1
                        ToReturn.Add(NewTest)
                    Next
                    i += CharCommentDeb.Length
                End If
            End If
            ToReturn.Add(NewTest)
        Next i
        Return ToReturn
    End Function

#End Region

#Region "Méthodes de mise en forme"
    Public Shared Function NettoyeCode(ByVal St As String) As String
        Dim StBD As New StringBuilder(St)
        Return NettoyeCode(StBD).ToString
    End Function

    ''' <summary>
    ''' Turns the text into one line. LF is removed before CR becomes a space, so a CRLF break
    ''' yields exactly one space, and a; CRLF b ends as a;b once spaces around ';' are stripped.
    ''' Line breaks inside quotes or comments stay, because every step goes through ReplaceChaine.
    ''' </summary>
    Public Shared Function NettoyeCode(ByVal StBD As StringBuilder) As StringBuilder
        '-------------------------------------------------------------------- Remplace les mauvais caractères
        StBD = ReplaceChaine(StBD, vbLf, "")
        StBD = ReplaceChaine(StBD, vbCr, " ")
        '-------------------------------------------------------------------- Supprime espaces inutiles
        StBD = ReplaceChaine(StBD, "; ", ";")
        StBD = ReplaceChaine(StBD, " ;", ";")
        StBD = ReplaceChaine(StBD, "  ", " ")
        Return StBD
    End Function

    ''' <summary>
    ''' Normalises spacing in stages whose order matters. Spaces around operators and brackets are
    ''' stripped first and sign pairs are collapsed. Then comparison operators, keywords next to
    ''' brackets and finally '=' are padded again with single spaces. For example, a - -b is
    ''' tightened to a--b and then becomes a+b.
    ''' </summary>
    Public Shared Function NettoyeSyntaxe(ByVal Str As String, ByVal IsComment As Boolean) As String
        Dim StBDNetSyntaxe As StringBuilder = New StringBuilder(Str)
        Dim InQuoteBool As ArrayList

        Dim i As Integer

        '-------------------------------------------------------------------- Remplace les mauvais caractères
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "; ", ";")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " ;", ";")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "( ", "(")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " (", "(")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " )", ")")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "= ", "=")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " =", "=")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "< ", "<")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " <", "<")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "> ", ">")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " >", ">")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "+ ", "+")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " +", "+")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "- ", "-")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " -", "-")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "* ", "*")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " *", "*")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "/ ", "/")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " /", "/")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "^ ", "^")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " ^", "^")
        '------------------------------------------------------------------ Remplacement des caractères dans le cas de Format
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "++", "+")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "--", "+")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "+-", "-")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "-+", "-")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "(+", "(")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "/+", "/")
        '------------------------------------------------------------------ Suppression des espaces multiples
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "  ", " ")
        ' No space is left before a carriage return; the double spaces were collapsed in the step
        ' just before.
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, " " & vbCr, vbCr)
        ' Semicolons get back the single leading space removed earlier.
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, ";", " ;")
        ' These steps repair the splits they cause. a<=b becomes a < =b, then a <=b, then a  <= b,
        ' and the double-space fix leaves a <= b. Likewise a<>b passes through a <  > b and ends
        ' as a <> b.
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "<", " < ")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, ">", " > ")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "< >", "<>")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "<  >", "<>")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "< =", "<=")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "> =", ">=")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "<=", " <= ")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, ">=", " >= ")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "  >= ", " >= ")
        StBDNetSyntaxe = ReplaceChaine(StBDNetSyntaxe, "  <= ", " <= ")
        '------------------------------------------------------------------ Remplacement des caractères dans le cas d'expressions
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " AND(", " And (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "WHILE(", "While (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "ELSEIF(", "ElseIf (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "IF(", "If (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "SELECT(", "Select (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " CASE(", " Case (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, vbCrLf & "CASE(", vbCrLf & "Case (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "WHERE(", "Where (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "(WHERE", "( Where")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "(KEEP", "( Keep")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "(DROP", "( Drop")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "(RENAME", "( Rename")

        '------------------------------------------------------------------ Remplacement des caractères dans le cas d'affectations
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")AND", ") And")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")OR", ") Or")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")IN", ") In")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")INNER", ") Inner")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")LEFT", ") Left")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")RIGHT", ") Right")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")FULL", ") Full")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")WHERE", ") Where")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")ON", ") On")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")THEN", ") Then")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")NOTIN", ") NotIn")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")NOT", ") Not")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")FROM", ") From")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")VALUES", ") Values")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, ")JOIN", ") Join")
        ' Keywords after a space get a space before their bracket as well. For example, x or (y)
        ' was tightened earlier to x or(y) and ends as x Or (y).
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " OR(", " Or (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " IN(", " In (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " ON(", " On (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " NOT(", " Not (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " FROM(", " From (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " VALUES(", " Values (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " CHECK(", " Check (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " DEFAULT(", " Default (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " JOIN(", " Join (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " NOTIN(", " NotIn (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "=NOT(", "=Not (")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, " NOT ", " Not ")
        StBDNetSyntaxe = ReplaceChaineCase(StBDNetSyntaxe, "=NOT ", "=Not ")
        '------------------------------------------------------------------ Repère les quotes
        InQuoteBool = MyEditeurFonctions.InQuoteArray(StBDNetSyntaxe.ToString, MyEditeurFonctions.CharQuote)
        '------------------------------------------------------------------ Remplacement des caractères '=' par ' = '
        If IsComment Then
            Dim InCommentBool As ArrayList = MyEditeurFonctions.InCommentArray(StBDNetSyntaxe.ToString, "/*", "*/")
            ' The scan starts at 1 so the character before '=' can be read. An '=' after < or >
            ' belongs to <= or >= and is not padded.
            i = 1
            While i < StBDNetSyntaxe.Length
                If (Not InQuoteBool.Item(i) And Not InCommentBool.Item(i)) AndAlso _
                    (StBDNetSyntaxe.ToString.Substring(i, 1) = "=" And _
                    Not StBDNetSyntaxe.ToString.Substring(i - 1, 1) = "<" And _
                    Not StBDNetSyntaxe.ToString.Substring(i - 1, 1) = ">") Then
                    ' The space after is inserted first, so position i still holds '=' when the
                    ' space before goes in. Two False entries per list keep each list as long as
                    ' the text, and i += 2 plus the step below moves past the padded '='. Because
                    ' spaces around '=' were stripped earlier, a=b and a = b both end as a = b.
                    StBDNetSyntaxe.Insert(i + 1, " ")
                    StBDNetSyntaxe.Insert(i, " ")
                    InQuoteBool.Insert(i, False)
                    InQuoteBool.Insert(i, False)
                    InCommentBool.Insert(i, False)
                    InCommentBool.Insert(i, False)
                    i += 2
                End If
                i += 1
            End While
        Else
            i = 1
            While i < StBDNetSyntaxe.Length
                If Not InQuoteBool.Item(i) AndAlso _
                    (StBDNetSyntaxe.ToString.Substring(i, 1) = "=" And _
                    Not StBDNetSyntaxe.ToString.Substring(i - 1, 1) = "<" And _
                    Not StBDNetSyntaxe.ToString.Substring(i - 1, 1) = ">") Then
                    StBDNetSyntaxe.Insert(i + 1, " ")
                    StBDNetSyntaxe.Insert(i, " ")
                    InQuoteBool.Insert(i, False)
                    InQuoteBool.Insert(i, False)
                    i += 2
                End If
                i += 1
            End While
        End If
        Return StBDNetSyntaxe.ToString
    End Function
#End Region

End Class
