' Keeps one MyLigne per ';'-separated statement of the editor's text, keyed by position 0 to
' Count-1, and reformats and colours statements inside the RichTextBox passed to SetRTOri. Each
' entry point re-splits the current text on ';' and turns a caret offset into a statement index
' with GetNumLigne. It then grows or shrinks the collection to match and sends the affected
' statement through FormatEtColorieLigne or ValideLigne. Those paths need NumLigneEnCours set to
' the statement's index first, because LookWhereAreWe scans backward from it to find the enclosing
' block. GetTexte and GetRTF rebuild the whole text from the stored lines.
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config
Imports Selrazo.Config.MyCodeFonctions
Imports System
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Friend Class MyLignes
    Inherits System.Collections.DictionaryBase
    Implements ICloneable

    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Int32, ByVal wParam As Integer, ByRef lParam As IntPtr) As IntPtr
    Private Const WM_USER = 1024
    Private Const EM_GETSCROLLPOS As Integer = WM_USER + 109
    Private Const EM_SETSCROLLPOS As Integer = WM_USER + 110
    Private Const WM_SETREDRAW As Integer = &HB&
    Private Const EM_GETEVENTMASK As Integer = WM_USER + 59
    Private Const EM_SETEVENTMASK As Integer = WM_USER + 69


    ''' <summary>
    ''' Scratch box used only by GetRTF to join the per-line RTF fragments.
    ''' </summary>
    Dim RT As New RichTextBox
    ''' <summary>
    ''' Editor box that formatted lines are written back into; InitLignes, AddLigne, ArrowMoveOnly
    ''' and Colorie use it, so SetRTOri must run before any of them.
    ''' </summary>
    Friend RTOri As RichTextBox
    ''' <summary>
    ''' Keys are statement positions, kept contiguous from 0 by Insert and Delete; a key that is not
    ''' present reads as Nothing and, when assigned, is added.
    ''' </summary>
    Default Public Property Item(ByVal Index As Integer) As MyLigne
        Get
            Return Dictionary.Item(Index)
        End Get
        Set(ByVal value As MyLigne)
            Dictionary.Item(Index) = value
        End Set
    End Property
    Public Sub SetRTOri(ByRef RTo As RichTextBox)
        RTOri = RTo
    End Sub

    ''' <summary>
    ''' Grows the collection by re-adding the last entry under key Count, then shifts clones up one
    ''' slot from the end down to Key+1. Example: keys 0..2, Insert(1, P) gives 3=clone of 2,
    ''' 2=clone of 1, 1=P.
    ''' </summary>
    Friend Sub Insert(ByVal Key As Integer, ByVal Lig As MyLigne)
        Add(Dictionary.Count, Item(Dictionary.Count - 1))
        For i As Integer = Dictionary.Count - 1 To Key + 1 Step -1
            Item(i) = Item(i - 1).Clone
        Next
        Item(Key) = Lig
    End Sub
    ''' <summary>
    ''' Shifts clones down over Key, then drops the highest key, so positions stay 0..Count-1.
    ''' </summary>
    Friend Sub Delete(ByVal Key As Integer)
        For i As Integer = Key + 1 To Dictionary.Count - 1
            Item(i - 1) = Item(i).Clone
        Next
        Dictionary.Remove(Dictionary.Count - 1)
    End Sub
    Friend Sub Add(ByVal Key As Integer, ByVal Lig As MyLigne)
        Dictionary.Add(Key, Lig)
    End Sub
    Friend Sub ReInitOptions()
        For t As Integer = 0 To Dictionary.Count - 1
            Item(t).ReInitOptions()
        Next
    End Sub
    ''' <summary>
    ''' Each segment counts its length plus one for the ';' that followed it; a ';' belongs to the
    ''' statement before it. Example: "ab;cde;f" with SelStart 4 passes totals 3 then 7 and returns
    ''' 1. Offsets past the end stop at the last index instead of running off the array.
    ''' </summary>
    Private Function GetNumLigne(ByVal Li() As String, ByVal SelStart As Integer) As Integer
        Dim i As Integer = 0, TotalLen As Integer = 0
        Do Until SelStart < TotalLen
            TotalLen += Li(i).Length + 1
            i += 1
            If i > Li.Length - 1 Then Exit Do
        Loop
        Return i - 1
    End Function
    ''' <summary>
    ''' Same walk as the private overload, but splits the raw text itself.
    ''' </summary>
    Public Function GetNumLigne(ByVal Texte As String, ByVal SelStart As Integer) As Integer
        Dim i As Integer = 0, TotalLen As Integer = 0
        Dim Li() As String = Texte.Split(";")
        Do Until SelStart < TotalLen
            TotalLen += Li(i).Length + 1
            i += 1
            If i > Li.Length - 1 Then Exit Do
        Loop
        Return i - 1
    End Function
    ''' <summary>
    ''' Offset of the first character of statement NumLigne: "ab;cde;f" with NumLigne 1 gives 3.
    ''' </summary>
    Private Function GetSelStartDebutLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer
        Dim i As Integer = 0, SelStart As Integer = 0
        Do Until i >= NumLigne
            SelStart += Li(i).Length + 1
            i += 1
            If i > Li.Length - 1 Then Exit Do
        Loop
        Return SelStart
    End Function
    ''' <summary>
    ''' Offset just after the last character of statement NumLigne, which is where its ';' sits:
    ''' "ab;cde;f" with NumLigne 1 gives 6.
    ''' </summary>
    Private Function GetSelStartFinLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer
        Dim i As Integer = 0, SelStart As Integer = 0
        Do Until i > NumLigne
            SelStart += Li(i).Length + 1
            i += 1
            If i > Li.Length - 1 Then Exit Do
        Loop
        Return SelStart - 1
    End Function

    ''' <summary>
    ''' Index of the statement being formatted; LookWhereAreWe starts its backward scan here, so
    ''' callers set it before each format call.
    ''' </summary>
    Public NumLigneEnCours As Integer

    ''' <summary>
    ''' Characters that end the first word in FirstMot.
    ''' </summary>
    Public Const ListeCharSpe = Chr(10) & Chr(13) & ";+-*/^=() "
    Public Const ListeMathChar = "+-*/^()=<> "

    ''' <summary>
    ''' Rebuilds every entry from scratch and, when IsActive, formats and colours each statement in
    ''' order.
    ''' </summary>
    Friend Sub InitLignes(ByVal SelStart As Integer, ByVal Texte As String, ByVal IsActive As Boolean)
        Dim Li() As String = Texte.Split(";")
        Dim P As MyLigne, SelDeb As Integer, LastSelDeb As Integer = -2
        Dictionary.Clear()
        '----
        '   On bloque le Redraw
        '----
        RTOri.SuspendLayout()
        ' The Finally turns painting back on even if formatting throws. ResumeLayout
        ' does not repaint, so Refresh follows.
        Try
            For i As Integer = 0 To Li.Length - 1
                SelDeb = LastSelDeb + 2
                P = New MyLigne
                P.SelDeb = SelDeb
                P.TexteLigne = Li(i)
                P.RT.Text = P.TexteLigne
                Add(i, P)
                NumLigneEnCours = i
                If IsActive Then FormatEtColorieLigne(GetSelStartFinLigne(Li, i), P, True)
                ' Storing the reformatted text back into Li makes GetSelStartFinLigne for later
                ' statements account for length changes already written into the editor.
                Li(i) = P.RT.Text
            Next
        Catch ex As Exception
            Throw ex
        Finally
            RTOri.ResumeLayout()
            RTOri.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Handles a finished statement: the one before the caret's statement is stored or inserted,
    ''' validated, and then the statement after it is refreshed.
    ''' </summary>
    Friend Sub AddLigne(ByRef SelStart As Integer, ByVal Texte As String, ByVal IsActive As Boolean)
        Dim Li() As String = Texte.Split(";")
        ' The caret now stands in the new statement, so the finished one is the previous index.
        NumLigneEnCours = GetNumLigne(Li, SelStart) - 1
        Dim P As New MyLigne
        Dim Len As Integer, SelDeb As Integer, L As Integer
        P.SelDeb = SelDeb
        P.TexteLigne = Li(NumLigneEnCours)
        Len = P.TexteLigne.Length
        P.RT.Text = P.TexteLigne
        ' Enter after a ';' that InsertLigne already took adds no statement: the line is validated again.
        If Dictionary.Count < Li.Length Then Insert(NumLigneEnCours, P) Else Item(NumLigneEnCours) = P
        P = Item(NumLigneEnCours)
        RTOri.SuspendLayout()
        ' ValideLigne expects the offset just after the line's ';', where the caret stands when
        ' ';' was typed but not after Enter.
        ValideLigne(GetSelStartFinLigne(Li, NumLigneEnCours) + 1, P, True)
        L = P.TexteLigne.Length
        ' Shifts the caller's caret by the length change from formatting. Example: "x=1" (3 chars)
        ' rewritten to 5 chars moves SelStart forward by 2.
        SelStart += (L - Len)
        ' The following statement is re-read from the split text because the stored entry may hold
        ' a shifted clone from Insert.
        If NumLigneEnCours < Dictionary.Count - 1 Then
            Dim P1 As MyLigne = Item(NumLigneEnCours + 1)
            P1.TexteLigne = Li(NumLigneEnCours + 1)
            P1.RT.Text = P1.TexteLigne
            NumLigneEnCours += 1
            If IsActive Then
                FormatEtColorieLigne(SelStart, P1, True)
            End If
        End If
        RTOri.ResumeLayout()
        RTOri.Refresh()
    End Sub
    ''' <summary>
    ''' Removes the entry for the statement under the caret when that index exists.
    ''' </summary>
    Friend Sub SupprimeLigne(ByVal SelStart As Integer, ByVal Texte As String)
        Dim Li() As String = Texte.Split(";")
        NumLigneEnCours = GetNumLigne(Li, SelStart)
        If NumLigneEnCours < Dictionary.Count Then Delete(NumLigneEnCours)
    End Sub
    ''' <summary>
    ''' When the text now has fewer statements than entries, entries at the caret's statement are
    ''' removed until the counts match, then that statement is refreshed. Example: "a;b;c" edited to
    ''' "a;bc" with the caret at 3 deletes entry 1, and the "c" entry slides into slot 1 before
    ''' being refreshed with "bc". More statements than entries changes nothing here.
    ''' </summary>
    Friend Sub BackOrDelMoveOnly(ByVal SelStart As Integer, ByVal Texte As String, ByVal IsActive As Boolean)
        Dim Li() As String = Texte.Split(";")
        If Li.Length = Dictionary.Count Then
            ArrowMoveOnly(SelStart, Texte, IsActive)
        ElseIf Li.Length < Dictionary.Count Then
            Do Until Li.Length >= Dictionary.Count
                SupprimeLigne(SelStart, Texte)
            Loop
            ArrowMoveOnly(SelStart, Texte, IsActive)
        End If
    End Sub
    ''' <summary>
    ''' Refreshes only the statement under the caret.
    ''' </summary>
    Friend Sub ArrowMoveOnly(ByVal SelStart As Integer, ByVal Texte As String, ByVal IsActive As Boolean)
        Dim Li() As String = Texte.Split(";")
        Dim P As MyLigne
        NumLigneEnCours = GetNumLigne(Li, SelStart)
        RTOri.SuspendLayout()
        Try


            ' A count mismatch on a non-empty collection leaves everything untouched; only an
            ' empty collection triggers a full InitLignes.
            If Li.Length = Dictionary.Count And NumLigneEnCours >= 0 And NumLigneEnCours < Dictionary.Count Then
                P = Item(NumLigneEnCours)
                If P Is Nothing Then
                    P = New MyLigne
                    Item(NumLigneEnCours) = P
                End If
                P.TexteLigne = Li(NumLigneEnCours)
                P.RT.Text = P.TexteLigne
                If IsActive Then FormatEtColorieLigne(SelStart, P, True)
                Item(NumLigneEnCours) = P
            Else
                If Dictionary.Count = 0 Then InitLignes(SelStart, Texte, IsActive)
            End If
        Catch ex As Exception
            Throw ex
        Finally
            RTOri.ResumeLayout()
            RTOri.Refresh()
        End Try
    End Sub

    Friend Sub Colorie()
        Colorie(0, Dictionary.Count - 1)
    End Sub
    ''' <summary>
    ''' Out-of-range bounds are clamped; an empty collection gives Fin -1, so nothing is formatted.
    ''' </summary>
    Friend Sub Colorie(ByVal Deb As Integer, ByVal Fin As Integer)
        If Deb < 0 Or Deb > Dictionary.Count - 1 Then Deb = 0

        If Fin > Dictionary.Count - 1 Then Fin = Dictionary.Count - 1
        RTOri.SuspendLayout()
        Dim Li() As String = RTOri.Text.Split(";")
        Dim P As MyLigne, selstart As Integer

        For i As Integer = Deb To Fin
            P = Item(i)
            ' Split again on each pass because the previous statement's rewrite can change its
            ' length and shift the next start offset.
            Li = RTOri.Text.Split(";")
            selstart = GetSelStartDebutLigne(Li, i)
            NumLigneEnCours = i
            FormatEtColorieLigne(selstart, P, True)
        Next
        RTOri.ResumeLayout()
        RTOri.Refresh()
    End Sub
    ''' <summary>
    ''' Blank or whitespace-only statements are skipped and nothing is written to the editor.
    ''' </summary>
    Friend Sub FormatEtColorieLigne(ByVal selstart As Integer, ByRef P As MyLigne, ByVal IsAlreadyLocked As Boolean)

        If P.TexteLigne.Trim <> "" Then


            P.FormatLigne()
            ' The flags are cleared just before being tested, so context lookup, case formatting
            ' and colouring all run on every call and leave both flags True.
            P.IsWhereDefined = False
            P.IsColored = False

            If Not P.IsWhereDefined Then
                LookWhereAreWe(selstart, NumLigneEnCours, P)
                P.FormatCase()
                ' Keeps the line's own box in step with the text produced by FormatCase before
                ' colouring.
                P.RT.Text = P.TexteLigne
                P.IsWhereDefined = True
            End If
            If Not P.IsColored Then
                P.Colorier()
                P.IsColored = True
            End If
            ' Writes the coloured line into the editor starting at selstart.
            P.RemplaceLigne(RTOri, selstart, IsAlreadyLocked)
        End If
    End Sub
    ''' <summary>
    ''' Same steps as FormatEtColorieLigne, but the write position is one less than the offset
    ''' received.
    ''' </summary>
    Friend Sub ValideLigne(ByVal selstart As Integer, ByRef P As MyLigne, ByVal IsAlreadyLocked As Boolean)

        If P.TexteLigne.Trim <> "" Then


            P.FormatLigne()
            P.IsWhereDefined = False
            P.IsColored = False
            If Not P.IsWhereDefined Then
                LookWhereAreWe(selstart, NumLigneEnCours, P)
                P.FormatCase()
                P.RT.Text = P.TexteLigne
                P.IsWhereDefined = True
            End If
            If Not P.IsColored Then
                P.Colorier()
                P.IsColored = True
            End If

            P.RemplaceLigne(RTOri, selstart - 1, IsAlreadyLocked)
        End If
    End Sub
    ''' <summary>
    ''' Resets the nesting counters, then walks backward from Index, the statement itself included,
    ''' until the first line that opens or closes a block. If none is found, WhereAreWe, ProcEnCours
    ''' and OptionEnCours keep their earlier values; an empty collection sets NoWhere.
    ''' </summary>
    Friend Sub LookWhereAreWe(ByVal SelStart As Integer, ByVal Index As Integer, ByRef P As MyLigne)
        Dim P1 As MyProc, St As String, FirstMot As String
        P.NiveauFor = 0 : P.NiveauIf = 0 : P.NiveauWhile = 0 : P.NiveauSelect = 0
        If Dictionary.Count > 0 Then
            For i As Integer = Index To 0 Step -1
                Dim Pr As MyLigne = Item(i)
                If Pr.TexteLigne = "" Then Continue For

                FirstMot = Me.FirstMot(Pr.TexteLigne)

                Select Case FirstMot.ToUpper
                    Case "PROC"
                        P.WhereAreWe = TypeWhereAreWe.inPROC
                        P.ProcEnCours = WhichProc(Pr.TexteLigne.Trim)
                        ' The option is taken from the first word of the statement being
                        ' formatted, not from the PROC line.
                        St = Me.FirstMot(P.TexteLigne)
                        ' A procedure missing from the configuration leaves OptionEnCours as it
                        ' was.
                        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(P.ProcEnCours) = False Then Exit Sub
                        P1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Item(P.ProcEnCours)
                        If P1.OptionExist(St) Then P.OptionEnCours = St.ToUpper Else P.OptionEnCours = Nothing
                        Exit Sub
                    Case "TAB"
                        P.WhereAreWe = TypeWhereAreWe.inTAB
                        P.ProcEnCours = Nothing
                        P.OptionEnCours = Nothing
                        Exit Sub
                    Case "DATABASE"
                        P.WhereAreWe = TypeWhereAreWe.inDATABASE
                        P.ProcEnCours = Nothing
                        P.OptionEnCours = Nothing
                        Exit Sub
                    Case "MATRIX"
                        P.WhereAreWe = TypeWhereAreWe.inMATRIX
                        P.ProcEnCours = Nothing
                        P.OptionEnCours = Nothing
                        Exit Sub
                    Case "CLASSE"
                        P.WhereAreWe = TypeWhereAreWe.inCLASSE
                        P.ProcEnCours = Nothing
                        P.OptionEnCours = Nothing
                        Exit Sub
                    ' A closing keyword on the statement itself always gives NoWhere, since the
                    ' counters are still 0 at i = Index.
                    Case "FINPROC", "FINTAB", "FINMATRIX", "FINCLASSE", "FINDATABASE"
                        If P.NiveauFor = 0 And P.NiveauIf = 0 Then
                            P.WhereAreWe = TypeWhereAreWe.NoWhere : P.ProcEnCours = Nothing : P.OptionEnCours = Nothing
                        End If
                        Exit Sub
                    Case Else
                        ' Only statements above Index change the counters; because the walk goes
                        ' upward, an opener adds and a closer subtracts, giving the depth at
                        ' Index. Example: FOR, IF, ENDIF above gives NiveauFor 1, NiveauIf 0.
                        If i < Index Then
                            Select Case FirstMot.ToUpper
                                Case "WHILE"
                                    P.NiveauWhile += 1
                                Case "WEND"
                                    P.NiveauWhile -= 1
                                Case "FOR"
                                    P.NiveauFor += 1
                                Case "NEXT"
                                    P.NiveauFor -= 1
                                Case "IF"
                                    P.NiveauIf += 1
                                Case "ENDIF"
                                    P.NiveauIf -= 1
                                Case "SELECT"
                                    P.NiveauSelect += 1
                                Case "ENDSELECT"
                                    P.NiveauSelect -= 1
                            End Select
                        End If
                End Select
            Next
        Else
            P.WhereAreWe = TypeWhereAreWe.NoWhere : P.ProcEnCours = Nothing : P.OptionEnCours = Nothing
        End If
    End Sub
    Public Function FirstMot(ByVal St As String) As String
        ' Removing underscores makes "FIN_PROC" compare as "FINPROC".
        St = St.Replace(Chr(10), "").Replace(Chr(13), "").Replace("_", "")
        Dim i As Integer = 1
        Do While Mid(St, i, 1) = " "
            i += 1
        Loop

        Dim j As Integer = i
        ' Past the end Mid returns an empty string, for which InStr returns 1, so the scan also
        ' stops at the end of the text. Example: "  for i=1" gives "for".
        Do While InStr(1, ListeCharSpe, Mid(St, j, 1)) = 0
            j += 1
        Loop
        Return Mid(St, i, j - i)
    End Function

    ''' <summary>
    ''' Second token of a split on single spaces, upper-cased: "PROC calc x" gives "CALC"; a line
    ''' with no space gives "".
    ''' </summary>
    Public Function WhichProc(ByVal Ligne As String) As String
        Dim St() As String = Split(Ligne, " ")
        WhichProc = ""
        If UBound(St) > 0 Then WhichProc = St(1).ToUpper
    End Function

    ''' <summary>
    ''' Joins each line's box text with " ;" and drops the final ';', so "A","B" gives "A ;B ".
    ''' </summary>
    Public Function GetTexte() As String
        Dim P As MyLigne
        If Dictionary.Count = 0 Then Return ""
        For i As Integer = 0 To Dictionary.Count - 1
            P = Item(i)
            GetTexte &= P.RT.Text & " ;"
        Next
        Return GetTexte.Remove(GetTexte.Length - 1, 1)
    End Function
    ''' <summary>
    ''' Appends each line's RTF fragment to the scratch box, with a plain ';' between statements and
    ''' none after the last, so colouring survives; an empty line adds only its separator.
    ''' </summary>
    Public Function GetRTF() As String
        RT.Text = ""
        RT.SelectionStart = 0 : RT.SelectionLength = 0
        For i As Integer = 0 To Dictionary.Count - 1
            Dim Pav As MyLigne = Item(i)
            If Pav.TexteLigne <> "" Then
                Pav.RT.SelectAll()
                RT.SelectionStart = RT.TextLength : RT.SelectionLength = Pav.RT.SelectionLength
                RT.SelectedRtf = Pav.RT.SelectedRtf
                If i < Dictionary.Count - 1 Then
                    RT.SelectionStart = RT.TextLength : RT.SelectionLength = 2
                    RT.SelectedText = ";"
                End If
                RT.SelectionStart = RT.TextLength : RT.SelectionLength = 0
            ElseIf i < Dictionary.Count - 1 Then
                RT.SelectionStart = RT.TextLength : RT.SelectionLength = 2
                RT.SelectedText = ";"
                RT.SelectionStart = RT.TextLength : RT.SelectionLength = 0
            Else
                RT.SelectionStart = RT.TextLength : RT.SelectionLength = 0
            End If
        Next
        Return RT.Rtf
    End Function
    ''' <summary>
    ''' The copy holds the same MyLigne objects under the same keys, not clones of them, and its
    ''' RTOri is not set.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim T As New MyLignes
        For i As Integer = 0 To Dictionary.Count - 1
            T.Add(i, Item(i))
        Next
        Return T
    End Function
End Class
