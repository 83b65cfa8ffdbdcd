' Keeps an integer-keyed dictionary of MyMatLigne objects that mirrors an editor text split on
' ';', with one entry per segment at keys 0 to Count-1, and updates it incrementally as the user
' types. The editing handlers (AddLigne, SupprimeLigne, BackOrDelMoveOnly, ArrowMoveOnly) take the
' caret position and the full new text and resplit it. They locate the affected segment with
' GetNumLigne, then insert, delete or refresh entries and recompute the SelDeb offsets of the
' entries that follow. The public field NumLigneEnCours is shared state: FormatLigne and
' FormatEtColorieLigne pass it, not their own index, to LookWhereAreWe, so callers set it to the
' target line first. LookWhereAreWe derives each line's block context and nesting counters by
' scanning earlier lines backwards, and Colorie runs formatting, context lookup and coloring for a
' range of lines in a RichTextBox.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.MyCodeFonctions

Friend Class MyMatLignes
    Inherits DictionaryBase
    ''' <summary>
    ''' Index of the line being edited or formatted; set by the editing handlers, InitLignes and
    ''' Colorie, and read by FormatLigne, FormatEtColorieLigne and SetSeldebAfterChange.
    ''' </summary>
    Public NumLigneEnCours As Integer
    ''' <summary>
    ''' An absent key yields Nothing rather than an error, because the underlying Hashtable returns
    ''' null for missing keys; ArrowMoveOnly checks for this.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyMatLigne
        Get
            Return CType(Dictionary.Item(Index), MyMatLigne)
        End Get
        Set(ByVal Value As MyMatLigne)
            Dictionary.Item(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Shifts entries Key to Count-1 up by one and puts Lig at Key, keeping the keys contiguous.
    ''' Example with keys 0, 1, 2 and Key 1: the last entry is appended at key 3, then key 3 gets a
    ''' clone of entry 2 and key 2 a clone of entry 1, and key 1 becomes Lig. The shifted entries
    ''' are clones, so references held to the old objects no longer point into the collection.
    ''' </summary>
    Friend Sub Insert(ByVal Key As Integer, ByVal Lig As MyMatLigne)
        Me.Add(Dictionary.Count, Item(Dictionary.Count - 1))
        Dim i As Integer
        For i = Dictionary.Count - 1 To Key + 1 Step -1
            Me.Item(i) = CType(Me.Item(i - 1).Clone, MyMatLigne)
        Next
        Me.Item(Key) = Lig
    End Sub
    ''' <summary>
    ''' Mirror of Insert: each entry above Key is replaced by a clone of its successor, then the now
    ''' duplicated last key is removed. With Key equal to the last index the loop does nothing and
    ''' only the last entry goes.
    ''' </summary>
    Friend Sub Delete(ByVal Key As Integer)
        Dim i As Integer
        For i = Key + 1 To Dictionary.Count - 1
            Me.Item(i - 1) = CType(Me.Item(i).Clone, MyMatLigne)
        Next
        Dictionary.Remove(Dictionary.Count - 1)
    End Sub
    ''' <summary>
    ''' Throws if Key is already present, so new entries must use the next free index.
    ''' </summary>
    Friend Sub Add(ByVal Key As Integer, ByVal Lig As MyMatLigne)
        Dictionary.Add(Key, Lig)
    End Sub
    Public Function GetNumLigneFromEditeur(ByVal iEditeur As Integer) As Integer
        Dim i As Integer
        Dim Li As MyMatLigne
        Dim DebLig As Integer = 0
        Dim Texte As String
        Dim SelText() As String

        For i = 0 To Dictionary.Count - 1
            Li = Me.Item(i)
            Texte = Li.TexteLigne
            SelText = Texte.Split(CChar(ChrW(10)))
            If i = 0 Then
                If iEditeur > DebLig And iEditeur <= DebLig + SelText.Length Then
                    Return i
                Else
                    DebLig = DebLig + SelText.Length
                End If
            Else
                If iEditeur > DebLig And iEditeur <= DebLig + SelText.Length - 1 Then
                    Return i
                Else
                    DebLig = DebLig + (SelText.Length - 1)
                End If
            End If
        Next
        Return Dictionary.Count - 1
    End Function
    ''' <summary>
    ''' Characters that end the first word in FirstMot.
    ''' </summary>
    Public Const ListeCharSpe As String = ChrW(10) & ChrW(13) & ";+-*/^=() "
    Public Const ListeMathChar As String = "+-*/^()=<> "

    ''' <summary>
    ''' Returns the index of the segment containing offset SelStart, counting one separator after
    ''' each segment. With segments "ab" and "cde", offsets 0 to 2 give 0 (the ';' belongs to the
    ''' line before it) and offsets 3 and up give 1. Offsets past the end stay on the last segment,
    ''' and a negative offset gives -1.
    ''' </summary>
    Private Function GetNumLigne(ByVal Li() As String, ByVal SelStart As Integer) As Integer
        Dim sDeb As Integer
        Dim i As Integer
        sDeb = 0
        i = 0
        Do Until SelStart < sDeb
            sDeb = sDeb + (Li(i).Length + 1)
            i = i + 1
            If i > Li.Length - 1 Then Exit Do
        Loop
        Return i - 1
    End Function
    Public Function GetNumLigne(ByVal Texte As String, ByVal SelStart As Integer) As Integer
        Dim Li() As String
        Dim Sep() As Char = New Char(0) {";"c}
        Li = Texte.Split(Sep)
        Return GetNumLigne(Li, SelStart)
    End Function
    ''' <summary>
    ''' Offset of the first character of segment NumLigne: the sum of the lengths, plus one each, of
    ''' the segments before it. With "ab" and "cde", segment 0 starts at 0 and segment 1 at 3.
    ''' </summary>
    Private Function GetSelStartDebutLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer
        Dim sDeb As Integer
        Dim i As Integer
        sDeb = 0
        i = 0
        Do Until i >= NumLigne
            sDeb = sDeb + (Li(i).Length + 1)
            i = i + 1
            If i > Li.Length - 1 Then Exit Do
        Loop
        Return sDeb
    End Function
    ''' <summary>
    ''' Offset just past the last character of segment NumLigne, which is the following ';' or the
    ''' end of the text; with "ab" and "cde" it is 2 for segment 0 and 6 for segment 1.
    ''' </summary>
    Private Function GetSelStartFinLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer
        Dim sDeb As Integer
        Dim i As Integer
        sDeb = 0
        i = 0
        Do Until i > NumLigne
            sDeb = sDeb + (Li(i).Length + 1)
            i = i + 1
            If i > Li.Length - 1 Then Exit Do
        Loop
        Return sDeb - 1
    End Function
    ''' <summary>
    ''' Rebuilds the whole collection from the text. Each line's SelDeb is accumulated from the
    ''' length of the previous line after formatting, plus one for its ';', since FormatLigne may
    ''' change TexteLigne.
    ''' </summary>
    Friend Sub InitLignes(ByVal Texte As String)
        Dim Li() As String
        Dim Lig As MyMatLigne
        Dim Sep() As Char = New Char(0) {";"c}
        Li = Texte.Split(Sep)
        Me.Dictionary.Clear()
        Dim Deb As Integer = 0
        Dim oldSL As Integer = 0
        Dim SLLen As Integer
        Dim dif As Integer
        For i As Integer = 0 To Li.Length - 1
            If i > 0 Then Deb = Deb + oldSL + 1
            Lig = New MyMatLigne
            Lig.SelDeb = Deb
            Lig.TexteLigne = Li(i)
            SLLen = Lig.TexteLigne.Length
            Me.Add(i, Lig)
            ' FormatLigne reads NumLigneEnCours for its context lookup, so it must equal i before
            ' the call.
            NumLigneEnCours = i
            FormatLigne(Deb, i)
            oldSL = Lig.TexteLigne.Length
            If SLLen <> oldSL Then
                dif = oldSL - SLLen
            End If
            ' Repeated here because FormatLigne returns early for blank lines without setting
            ' their context.
            LookWhereAreWe(Deb, i)
        Next
    End Sub
    ''' <summary>
    ''' Joins the entries with ';', the inverse of the split used elsewhere; an empty collection
    ''' gives an empty string.
    ''' </summary>
    Public Function GetTexte() As String
        Dim s As String = ""
        For i As Integer = 0 To Me.Dictionary.Count - 1
            s = s & Me.Item(i).TexteLigne
            If i < Me.Dictionary.Count - 1 Then s = s & ";"
        Next
        Return s
    End Function
    Friend Sub AddLigne(ByRef SelStart As Integer, ByVal Texte As String)
        Dim li As MyMatLigne
        Dim prevLi As MyMatLigne
        'Trouve la ligne
        Dim SelText() As String
        Dim Sep() As Char = New Char(0) {";"c}
        SelText = Texte.Split(Sep)
        Me.NumLigneEnCours = Me.GetNumLigne(SelText, SelStart) - 1
        li = New MyMatLigne
        li.SelDeb = 0
        If Me.NumLigneEnCours > 0 Then
            prevLi = Item(Me.NumLigneEnCours - 1)
            li.SelDeb = prevLi.SelDeb + prevLi.TexteLigne.Length + 1
            li.SelDebRT2 = prevLi.SelDebRT2 + prevLi.TexteLigne.Length + 1
        End If
        li.TexteLigne = SelText(Me.NumLigneEnCours)
        Me.Insert(Me.NumLigneEnCours, li)
        li = Me.Item(Me.NumLigneEnCours)
        'colorier
        FormatLigne(SelStart, Me.NumLigneEnCours)
        li.TexteLigneTemp = li.TexteLigne
        ' Recomputes the offsets of every later entry and reformats the entry just after the new
        ' one, the line that was split off.
        Me.SetSeldebAfterChange(Me.NumLigneEnCours)
    End Sub
    Friend Sub SupprimeLigne(ByVal SelStart As Integer, ByVal Texte As String)
        'Trouve la ligne
        Dim SelText() As String
        Dim Sep() As Char = New Char(0) {";"c}
        SelText = Texte.Split(Sep)
        ' GetNumLigne never exceeds the last index of the new split, which has fewer segments than
        ' the collection when called from BackOrDelMoveOnly, so the guard holds there and each
        ' call removes one entry.
        Me.NumLigneEnCours = Me.GetNumLigne(SelText, SelStart)
        If Me.NumLigneEnCours < Me.Dictionary.Count Then Me.Delete(Me.NumLigneEnCours)
    End Sub
    ''' <summary>
    ''' After Backspace or Delete: the same segment count means only the caret's line text changed,
    ''' while fewer segments means separators were removed. In that case entries at the caret line
    ''' are dropped until the counts match, then the surviving entry takes the merged text. More
    ''' segments than entries leaves the collection unchanged.
    ''' </summary>
    Friend Sub BackOrDelMoveOnly(ByVal SelStart As Integer, ByVal Texte As String)
        Dim SelText() As String
        Dim Sep() As Char = New Char(0) {";"c}
        SelText = Texte.Split(Sep)
        If SelText.Length = Me.Dictionary.Count Then
            Me.ArrowMoveOnly(SelStart, Texte)
        ElseIf SelText.Length < Me.Dictionary.Count Then
            ' Ends because SelText stays fixed and each SupprimeLigne deletes one entry.
            Do Until SelText.Length >= Me.Dictionary.Count
                SupprimeLigne(SelStart, Texte)
            Loop
            Me.ArrowMoveOnly(SelStart, Texte)
        End If
    End Sub
    ''' <summary>
    ''' Chains offsets forward from NumLigne, each entry starting one past its predecessor's end;
    ''' only the entry right after NumLigneEnCours is reformatted, the rest just move.
    ''' </summary>
    Private Sub SetSeldebAfterChange(ByVal NumLigne As Integer)
        Dim pLi As MyMatLigne
        Dim Li As MyMatLigne
        For i As Integer = NumLigne + 1 To Me.Dictionary.Count - 1
            pLi = Me.Item(i - 1)
            Li = Me.Item(i)
            Li.SelDeb = pLi.SelDeb + pLi.TexteLigne.Length + 1
            Li.SelDebRT2 = pLi.SelDebRT2 + pLi.TexteLigne.Length + 1
            If i = Me.NumLigneEnCours + 1 Then Li.FormatLigne()
        Next
    End Sub
    ''' <summary>
    ''' Refreshes only the caret's entry from the editor text, and only while the segment count
    ''' matches the collection; an empty collection is rebuilt with InitLignes, and any other
    ''' mismatch is left as is.
    ''' </summary>
    Friend Sub ArrowMoveOnly(ByVal SelStart As Integer, ByVal Texte As String)
        Dim li As MyMatLigne
        'Trouve la ligne
        Dim SelText() As String
        Dim Sep() As Char = New Char(0) {";"c}
        SelText = Texte.Split(Sep)
        Me.NumLigneEnCours = Me.GetNumLigne(SelText, SelStart)
        If SelText.Length = Me.Dictionary.Count And Me.NumLigneEnCours >= 0 And Me.NumLigneEnCours < Me.Dictionary.Count Then
            li = Me.Item(Me.NumLigneEnCours)
            If li Is Nothing Then
                li = New MyMatLigne
                Me.Item(Me.NumLigneEnCours) = li
            End If
            li.TexteLigne = SelText(Me.NumLigneEnCours)
            Me.Item(Me.NumLigneEnCours) = li
            li.FormatLigne()
            Me.SetSeldebAfterChange(Me.NumLigneEnCours)
        ElseIf Me.Dictionary.Count = 0 Then
            InitLignes(Texte)
        End If
    End Sub
    Friend Sub Colorie(ByVal RT As RichTextBox)
        Colorie(RT, 0, Me.Dictionary.Count - 1)
    End Sub
    ''' <summary>
    ''' An out-of-range Deb restarts at 0 and Fin is capped at the last index; an empty collection
    ''' gives Fin -1 and no iteration. Line starts come from the box's current text, not from the
    ''' stored SelDeb.
    ''' </summary>
    Friend Sub Colorie(ByVal RT As RichTextBox, ByVal Deb As Integer, ByVal Fin As Integer)
        If Deb < 0 Or Deb > Me.Dictionary.Count - 1 Then Deb = 0
        If Fin > Me.Dictionary.Count - 1 Then Fin = Me.Dictionary.Count - 1
        'Trouve la ligne
        Dim SelText() As String
        Dim Sep() As Char = New Char(0) {";"c}
        SelText = RT.Text.Split(Sep)
        Dim Li As MyMatLigne
        Dim SelS As Integer
        For i As Integer = Deb To Fin
            Li = Me.Item(i)
            SelS = Me.GetSelStartDebutLigne(SelText, i)
            ' Set before FormatEtColorieLigne, which looks up the context for NumLigneEnCours
            ' rather than for Li.
            Me.NumLigneEnCours = i
            Me.FormatEtColorieLigne(RT, SelS, Li)
        Next
    End Sub
    ''' <summary>
    ''' Blank lines get neither context nor color. The flags are cleared right before being tested,
    ''' so every other line is formatted, given its context, cased and colored, in that order, and
    ''' ends with both flags True.
    ''' </summary>
    Friend Sub FormatEtColorieLigne(ByVal RT As RichTextBox, ByVal selstart As Integer, ByVal P As MyMatLigne)
        If P.TexteLigne.Trim = "" Then
            Exit Sub
        End If
        P.FormatLigne()
        P.IsWhereDefined = False
        P.IsColored = False
        If P.IsWhereDefined = False Then
            LookWhereAreWe(selstart, Me.NumLigneEnCours)
            P.FormatCase()
            P.IsWhereDefined = True
        End If
        If P.IsColored = False Then
            P.Colorier(RT)
            P.IsColored = True
        End If
    End Sub
    ''' <summary>
    ''' Same steps as FormatEtColorieLigne without coloring; Index picks the line to format, but the
    ''' context lookup uses NumLigneEnCours, so callers set it to Index first.
    ''' </summary>
    Friend Sub FormatLigne(ByVal selstart As Integer, ByVal Index As Integer)
        Dim li As MyMatLigne
        li = CType(Me.Item(Index), MyMatLigne)
        If li.TexteLigne.Trim = "" Then
            Exit Sub
        End If
        li.FormatLigne()
        li.IsWhereDefined = False
        li.IsColored = False
        If li.IsWhereDefined = False Then
            LookWhereAreWe(selstart, Me.NumLigneEnCours)
            li.FormatCase()
            li.IsWhereDefined = True
        End If
    End Sub
    Friend Sub LookWhereAreWe(ByVal SelStart As Integer, ByVal Index As Integer)
        Dim li As MyMatLigne
        Dim OldLi As MyMatLigne
        Dim Mot As String
        Dim MotMaj As String
        Dim Option1 As String
        Dim ProcDef As MyProc
        li = CType(Me.Item(Index), MyMatLigne)
        ' NiveauSelect is reset here, like the other counters.
        li.NiveauSelect = 0
        li.NiveauFor = 0
        li.NiveauIf = 0
        li.NiveauWhile = 0
        If Me.Dictionary.Count > 0 Then
            For i As Integer = Index To 0 Step -1
                OldLi = CType(Me.Item(i), MyMatLigne)
                If OldLi.TexteLigne = "" Then Continue For
                Mot = FirstMot(OldLi.TexteLigne)
                MotMaj = Mot.ToUpper
                Select Case MotMaj
                    Case "PROC"
                        li.WhereAreWe = TypeWhereAreWe.inPROC
                        ' The procedure name comes from the PROC line, and the option from the
                        ' first word of line Index, kept only if that procedure defines it. An
                        ' unknown procedure stops the scan with ProcEnCours set and OptionEnCours
                        ' unchanged.
                        li.ProcEnCours = WhichProc(OldLi.TexteLigne.Trim)
                        Option1 = FirstMot(li.TexteLigne)
                        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(li.ProcEnCours) = False Then
                            Exit For
                        End If
                        ProcDef = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(li.ProcEnCours)
                        If ProcDef.OptionExist(Option1) Then
                            li.OptionEnCours = Option1.ToUpper
                        Else
                            li.OptionEnCours = Nothing
                        End If
                        Exit For
                    Case "TAB"
                        li.WhereAreWe = TypeWhereAreWe.inTAB
                        li.ProcEnCours = Nothing
                        li.OptionEnCours = Nothing
                        Exit For
                    Case "DATABASE"
                        li.WhereAreWe = TypeWhereAreWe.inDATABASE
                        li.ProcEnCours = Nothing
                        li.OptionEnCours = Nothing
                        Exit For
                    Case "MATRIX"
                        li.WhereAreWe = TypeWhereAreWe.inMATRIX
                        li.ProcEnCours = Nothing
                        li.OptionEnCours = Nothing
                        Exit For
                    Case "CLASSE"
                        li.WhereAreWe = TypeWhereAreWe.inCLASSE
                        li.ProcEnCours = Nothing
                        li.OptionEnCours = Nothing
                        Exit For
                    ' A closing word ends the scan; it clears the context only when no FOR or IF
                    ' was counted between it and Index, otherwise the previous context stays.
                    Case "FINPROC", "FINTAB", "FINMATRIX", "FINCLASSE", "FINDATABASE"
                        If li.NiveauFor = 0 And li.NiveauIf = 0 Then
                            li.WhereAreWe = TypeWhereAreWe.NoWhere
                            li.ProcEnCours = Nothing
                            li.OptionEnCours = Nothing
                        End If
                        Exit For
                    Case Else
                        ' Line Index itself is not counted, so a FOR on that line does not raise
                        ' its own NiveauFor.
                        If i < Index Then
                            Select Case MotMaj
                                Case "WHILE"
                                    li.NiveauWhile += 1
                                Case "WEND"
                                    li.NiveauWhile -= 1
                                Case "FOR"
                                    li.NiveauFor += 1
                                Case "NEXT"
                                    li.NiveauFor -= 1
                                Case "IF"
                                    li.NiveauIf += 1
                                Case "ENDIF"
                                    li.NiveauIf -= 1
                                Case "SELECT"
                                    li.NiveauSelect += 1
                                Case "ENDSELECT"
                                    li.NiveauSelect -= 1
                            End Select
                        End If
                End Select
            Next
        Else
            li.WhereAreWe = TypeWhereAreWe.NoWhere
            li.ProcEnCours = Nothing
            li.OptionEnCours = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Returns the first word after removing line breaks and underscores and skipping leading
    ''' spaces; the word ends at the first character found in ListeCharSpe. Example: "  For i=1"
    ''' gives "For". Mid past the end returns an empty string, and InStr finds an empty string at
    ''' position 1, so both loops stop at the end of the text.
    ''' </summary>
    Public Function FirstMot(ByVal St As String) As String
        Dim f As Integer
        Dim t As Integer
        St = St.Replace(ChrW(10), "").Replace(ChrW(13), "").Replace("_", "")
        f = 1
        Do While Mid(St, f, 1) = " "
            f = f + 1
        Loop
        t = f
        Do While InStr(1, ListeCharSpe, Mid(St, t, 1)) = 0
            t = t + 1
        Loop
        Return Mid(St, f, t - f)
    End Function
    ''' <summary>
    ''' Returns the second token split on single spaces, in upper case, or an empty string when
    ''' there is only one token. "PROC calcul a" gives "CALCUL", while two spaces after PROC give an
    ''' empty token.
    ''' </summary>
    Public Function WhichProc(ByVal Ligne As String) As String
        Dim ret As String = ""
        Dim SelText() As String
        SelText = Split(Ligne, " ")
        If UBound(SelText) > 0 Then
            ret = SelText(1).ToUpper
        End If
        Return ret
    End Function
End Class
