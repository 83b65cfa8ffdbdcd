' Keeps one MyDatabaseLigne per ';'-separated statement of the editor text, stored under
' contiguous integer keys starting at 0, and keeps these entries in step with a visible
' RichTextBox as the user edits. Edit handlers split the current text on ';', map the caret offset
' to a line index with GetNumLigne, add or remove entries, and then reformat the affected line.
' Formatting goes through FormatEtColorieLigne or ValideLigne, which compute block nesting from
' earlier lines with LookWhereAreWe and have the line write its colored text back into RTOri at a
' character offset. RTOri must be set with SetRTOri before any method that touches it.
' NumLigneEnCours must hold the line's index before a line is formatted. GetTexte and GetRTF
' rebuild the whole text from the stored lines.
Imports system.Collections
Imports System.Runtime.InteropServices
Imports Selrazo.Config

Friend Class MyDatabaseLignes
        Inherits DictionaryBase
        Implements System.ICloneable

    Private Const WM_USER As Integer = &H400S
    Private Const EM_GETSCROLLPOS As Integer = (WM_USER + 221)
    Private Const EM_SETSCROLLPOS As Integer = (WM_USER + 222)
    Const WM_SETREDRAW As Integer = &HBS
    Const EM_GETEVENTMASK As Integer = (WM_USER + 59)
    Const EM_SETEVENTMASK As Integer = (WM_USER + 69)
    ''' <summary>
    ''' Characters that end the first word in FirstMot; the space is included so a keyword stops at
    ''' the first blank.
    ''' </summary>
    Public Const ListeCharSpe As String = vbLf & vbCr & ";+-*/^=() "
    Public Const ListeMathChar As String = "+-*/^()=<> "
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
     Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Int32, ByVal wParam As Int32, ByRef lParam As IntPtr) As IntPtr
    End Function


    ''' <summary>
    ''' Scratch box used only by GetRTF to assemble the combined RTF of all lines.
    ''' </summary>
    Private RT As New RichTextBox
    ''' <summary>
    ''' The editor's visible box; each line writes its formatted text into it through RemplaceLigne.
    ''' </summary>
    Friend RTOri As RichTextBox

    ''' <summary>
    ''' Keys are line indexes; Insert and Delete keep them contiguous from 0 to Count-1.
    ''' </summary>
    Public Default Property Item(ByVal Index As Integer) As MyDatabaseLigne
        Get
            Return CType(Dictionary.Item(Index), MyDatabaseLigne)
        End Get
        Set(ByVal Value As MyDatabaseLigne)
            Dictionary.Item(Index) = Value
        End Set
    End Property

    Public Sub SetRTOri(ByRef RTo As RichTextBox)
        RTOri = RTo
    End Sub


    Friend Sub Insert(ByVal Key As Integer, ByVal Lig As MyDatabaseLigne)

        'inserer une ligne entre deux autres
        Me.Add(Me.Dictionary.Count, Me.Item(Me.Dictionary.Count - 1))
        For i As Integer = Me.Dictionary.Count - 1 To Key + 1 Step -1
            Me.Item(i) = DirectCast(Me.Item(i - 1).Clone, MyDatabaseLigne)
        Next
        Me.Item(Key) = Lig

    End Sub

    Friend Sub Delete(ByVal Key As Integer)

        'supprimer une ligne
        For i As Integer = Key + 1 To Me.Dictionary.Count - 1
            Me.Item(i - 1) = DirectCast(Me.Item(i).Clone, MyDatabaseLigne)
        Next
        Me.Dictionary.Remove(Me.Dictionary.Count - 1)

    End Sub
    Friend Sub Add(ByVal Key As Integer, ByVal Lig As MyDatabaseLigne)
        Me.Dictionary.Add(Key, Lig)
    End Sub

    Friend Sub ReInitOptions()

        'réinitaliser les options pour que elle soit ensuite évaluée à nouveau
        'on réinitialise tout 
        For i As Integer = 0 To Me.Dictionary.Count - 1
            Me.Item(i).ReInitOptions()
        Next

    End Sub
    ''' <summary>
    ''' Each segment counts its length plus one for its ';', so a ';' belongs to the line before it.
    ''' For "ab;cde;f", offset 2 gives 0, offsets 3 to 6 give 1, and offset 7 or beyond gives 2,
    ''' because the loop stops at the last segment.
    ''' </summary>
    Private Function GetNumLigne(ByVal Li() As String, ByVal SelStart As Integer) As Integer

        Dim j As Integer = 0
        Dim Long1 As Integer = 0
        While SelStart >= Long1
            Long1 += Li(j).Length + 1
            j += 1
            If j > Li.Length - 1 Then Exit While

        End While
        Return j - 1
    End Function

    ''' <summary>
    ''' Same walk as the private overload, but it splits the text itself.
    ''' </summary>
    Public Function GetNumLigne(ByVal Texte As String, ByVal SelStart As Integer) As Integer

        Dim li() As String
        Dim j As Integer = 0
        Dim Long1 As Integer = 0
        li = Texte.Split(";"c)
        While SelStart >= Long1
            Long1 += li(j).Length + 1
            j += 1
            If j > li.Length - 1 Then Exit While

        End While
        Return j - 1

    End Function

    ''' <summary>
    ''' Returns the offset of the line's first character. For "ab;cde;f" and NumLigne=2 the result
    ''' is 3+4=7.
    ''' </summary>
    Private Function GetSelStartDebutLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer

        Dim j As Integer = 0
        Dim Long1 As Integer = 0
        While j < NumLigne
            Long1 += Li(j).Length + 1
            j += 1
            If j > Li.Length - 1 Then Exit While
        End While
        Return Long1

    End Function

    ''' <summary>
    ''' Returns the offset of the ';' that ends the line, or the text length for the last line. For
    ''' "ab;cde;f", NumLigne=1 gives 6 and NumLigne=2 gives 8.
    ''' </summary>
    Private Function GetSelStartFinLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer

        Dim j As Integer = 0
        Dim Long1 As Integer = 0
        While j <= NumLigne
            Long1 += Li(j).Length + 1
            j += 1
            If j > Li.Length - 1 Then Exit While
        End While
        Return Long1 - 1

    End Function

    ''' <summary>
    ''' Rebuilds every entry from scratch, formatting each line as it is added.
    ''' </summary>
    Friend Sub InitLignes(ByVal SelStart As Integer, ByVal Texte As String)

        Dim Li() As String
        Dim LastPos As Integer
        Dim i As Integer
        Dim j As Integer
        Dim P As MyDatabaseLigne
        Me.Dictionary.Clear()
        LastPos = -2
        Li = Texte.Split(";"c)
        RTOri.SuspendLayout()

        For i = 0 To Li.Length - 1
            j = LastPos + 2
            P = New MyDatabaseLigne
            P.SelDeb = j
            P.TexteLigne = Li(i)
            P.RT.Text = P.TexteLigne
            Me.Add(i, P)
            Me.NumLigneEnCours = i
            ' Li(i) is replaced by the formatted text so that later end offsets account for any
            ' change in length made by formatting.
            Me.FormatEtColorieLigne(GetSelStartFinLigne(Li, i), P, True)
            Li(i) = P.RT.Text
        Next
        RTOri.ResumeLayout()
        RTOri.Refresh()
    End Sub

    ''' <summary>
    ''' Index of the line being formatted; LookWhereAreWe reads it through FormatEtColorieLigne and
    ''' ValideLigne.
    ''' </summary>
    Public NumLigneEnCours As Integer

    ''' <summary>
    ''' Called after a line is ended. The caret now stands on the following line, so the finished
    ''' line is the one before it.
    ''' </summary>
    Friend Sub AddLigne(ByRef SelStart As Integer, ByVal Texte As String)

        Dim Li() As String
        Dim Long1 As Integer
        Dim P As MyDatabaseLigne
        Dim Deb As Integer
        Dim Long2 As Integer
        Dim P2 As MyDatabaseLigne
        Li = Texte.Split(";"c)
        Me.NumLigneEnCours = GetNumLigne(Li, SelStart) - 1
        P = New MyDatabaseLigne
        P.SelDeb = Deb
        P.TexteLigne = Li(Me.NumLigneEnCours)
        Long1 = P.TexteLigne.Length
        P.RT.Text = P.TexteLigne
        ' Enter after a ';' that InsertLigne already took adds no statement: the line is validated again.
        If Me.Dictionary.Count < Li.Length Then Me.Insert(Me.NumLigneEnCours, P) Else Me.Item(Me.NumLigneEnCours) = P
        P = Me.Item(Me.NumLigneEnCours)
        RTOri.SuspendLayout()
        ' ValideLigne expects the offset just after the line's ';', where the caret stands when
        ' ';' was typed but not after Enter.
        ValideLigne(GetSelStartFinLigne(Li, Me.NumLigneEnCours) + 1, P, True)
        Long2 = P.TexteLigne.Length
        ' Formatting can change the finished line's length. Shifting the ByRef caret by the
        ' difference keeps it on the same character for the caller.
        SelStart += Long2 - Long1
        ' The caret's new line, if one exists, is reloaded from the split text and colored too.
        If Me.NumLigneEnCours < Me.Dictionary.Count - 1 Then
            P2 = Me.Item(Me.NumLigneEnCours + 1)
            P2.TexteLigne = Li(Me.NumLigneEnCours + 1)
            P2.RT.Text = P2.TexteLigne
            Me.NumLigneEnCours += 1
            Me.FormatEtColorieLigne(SelStart, P2, True)
        End If
        RTOri.ResumeLayout()
        RTOri.Refresh()

    End Sub

    Friend Sub SupprimeLigne(ByVal SelStart As Integer, ByVal Texte As String)

        Dim Li() As String
        Li = Texte.Split(";"c)
        Me.NumLigneEnCours = Me.GetNumLigne(Li, SelStart)
        ' Only an index that exists is deleted; an offset past the last line maps to the last
        ' index anyway.
        If Me.NumLigneEnCours < Me.Dictionary.Count Then Me.Delete(Me.NumLigneEnCours)

    End Sub

    Friend Sub BackOrDelMoveOnly(ByVal SelStart As Integer, ByVal Texte As String)

        Dim Li() As String
        Li = Texte.Split(";"c)
        ' When the counts match, no ';' was removed, so only the caret's line needs coloring
        ' again.
        If Li.Length = Me.Dictionary.Count Then
            ArrowMoveOnly(SelStart, Texte)
            Return
        Else
            If Li.Length < Me.Dictionary.Count Then
                ' Each pass removes the entry at the caret until there are as many entries as
                ' segments. When segments outnumber entries, nothing is done.
                Do While Li.Length < Me.Dictionary.Count
                    SupprimeLigne(SelStart, Texte)
                Loop
                ArrowMoveOnly(SelStart, Texte)
            End If
        End If

    End Sub

    Friend Sub ArrowMoveOnly(ByVal SelStart As Integer, ByVal Texte As String)

        Dim Li() As String
        Dim P As MyDatabaseLigne
        Li = Texte.Split(";"c)
        Me.NumLigneEnCours = Me.GetNumLigne(Li, SelStart)
        RTOri.SuspendLayout()
        ' The current line is reformatted only while entries and segments correspond one to one.
        ' Otherwise an empty collection is built in full.
        If CBool(Li.Length = Me.Dictionary.Count And Me.NumLigneEnCours >= 0 And Me.NumLigneEnCours < Me.Dictionary.Count) Then
            P = (Me.Item(Me.NumLigneEnCours))
            ' An entry can be Nothing, so a fresh line is created in its place.
            If P Is Nothing Then
                P = New MyDatabaseLigne
                Me.Item(Me.NumLigneEnCours) = P
            End If
            P.TexteLigne = Li(Me.NumLigneEnCours)
            P.RT.Text = P.TexteLigne
            FormatEtColorieLigne(SelStart, P, True)
            Me.Item(Me.NumLigneEnCours) = P
        Else
            If Me.Dictionary.Count = 0 Then
                Me.InitLignes(SelStart, Texte)
            End If
        End If
        RTOri.ResumeLayout()
        RTOri.Refresh()

    End Sub

    Friend Sub Colorie()
        Colorie(0, Me.Dictionary.Count - 1)
    End Sub

    Friend Sub Colorie(ByVal Deb As Integer, ByVal Fin As Integer)
        Dim Li() As String
        Dim i As Integer
        Dim P As MyDatabaseLigne
        Dim selstart As Integer
        ' A start outside the range falls back to 0 and the end is clamped. On an empty collection
        ' Fin becomes -1 and the loop does not run.
        If Deb < 0 Or Deb > Me.Dictionary.Count - 1 Then Deb = 0
        If Fin > Me.Dictionary.Count - 1 Then Fin = Me.Dictionary.Count - 1
        RTOri.SuspendLayout()
        Li = RTOri.Text.Split(";"c)
        For i = Deb To Fin
            P = Me.Item(i)
            ' The text is split again on each pass because formatting the previous line rewrote
            ' RTOri and may have shifted the offsets of later lines.
            Li = RTOri.Text.Split(";"c)
            selstart = GetSelStartDebutLigne(Li, i)
            Me.NumLigneEnCours = i
            Me.FormatEtColorieLigne(selstart, P, True)
        Next
        RTOri.ResumeLayout()
        RTOri.Refresh()
    End Sub


    ''' <summary>
    ''' Blank lines are left untouched. Both flags are cleared first, so nesting lookup, case
    ''' formatting and coloring run on every call, in that order, before the line is written to
    ''' RTOri at selstart.
    ''' </summary>
    Friend Sub FormatEtColorieLigne(ByVal selstart As Integer, ByRef P As MyDatabaseLigne, ByVal IsAlreadyLocked As Boolean)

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
            P.RemplaceLigne(RTOri, selstart, IsAlreadyLocked)
        End If

    End Sub

    ''' <summary>
    ''' Follows the same steps as FormatEtColorieLigne, except that RemplaceLigne gets selstart-1.
    ''' </summary>
    Friend Sub ValideLigne(ByVal selstart As Integer, ByRef P As MyDatabaseLigne, ByVal IsAlreadyLocked As Boolean)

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
    ''' Counts opening and closing keywords on non-empty lines before Index; the line at Index
    ''' itself is not counted. For example, with "FOR i=1", "IF x" and "y=1" at Index 2, NiveauFor
    ''' and NiveauIf are both 1. A "NEXT" line before the current one brings the FOR level back
    ''' down.
    ''' </summary>
    Friend Sub LookWhereAreWe(ByVal SelStart As Integer, ByVal Index As Integer, ByRef P As MyDatabaseLigne)

        P.NiveauFor = 0
        P.NiveauIf = 0
        P.NiveauWhile = 0
        P.NiveauSelect = 0
        If Me.Dictionary.Count > 0 Then
            For i As Integer = Index To 0 Step -1
                Dim P1 As MyDatabaseLigne = Me.Item(i)
                If P1.TexteLigne = "" Then
                    Continue For
                End If
                Dim St As String = FirstMot(P1.TexteLigne)
                If i < Index Then

                    Select Case St.ToUpper
                        Case "WHILE" : P.NiveauWhile += 1
                        Case "WEND" : P.NiveauWhile -= 1
                        Case "FOR" : P.NiveauFor += 1
                        Case "NEXT" : P.NiveauFor -= 1
                        Case "IF" : P.NiveauIf += 1
                        ' FirstMot strips underscores, so "END_IF" is counted here as well. "End
                        ' If" with a space yields "END" and matches nothing.
                        Case "ENDIF" : P.NiveauIf -= 1
                        Case "SELECT" : P.NiveauSelect += 1
                        Case "ENDSELECT" : P.NiveauSelect -= 1
                    End Select
                End If
            Next
            ' Any non-empty collection places the line inDATABASE. Only an empty one resets the
            ' procedure and option to Nothing.
            P.WhereAreWe = MyCodeFonctions.TypeWhereAreWe.inDATABASE
        Else
            P.WhereAreWe = MyCodeFonctions.TypeWhereAreWe.NoWhere
            P.ProcEnCours = Nothing
            P.OptionEnCours = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Mid$ is 1-based and returns "" past the end. InStr finds an empty string at position 1, so
    ''' the scan stops at the end of the text. For "  FOR i=1" the result is "FOR"; for "IF(a)" it
    ''' is "IF".
    ''' </summary>
    Public Function FirstMot(ByVal St As String) As String

        St = St.Replace(vbLf, "").Replace(vbCr, "").Replace("_", "")
        Dim i As Integer = 1
        While Mid$(St, i, 1) = " "
            i += 1
        End While
        Dim j As Integer = i
        While InStr(1, ListeCharSpe, (Mid$(St, i, 1))) = 0
            i += 1
        End While
        Return Mid$(St, j, i - j)

    End Function

    ''' <summary>
    ''' Each line is followed by " ;", and the final ';' is removed. Lines "a" and "b" give "a ;b ".
    ''' </summary>
    Public Function GetTexte() As String

        Dim St As String
        Dim i As Integer
        Dim P As MyDatabaseLigne
        For i = 0 To Me.Dictionary.Count - 1
            P = Me.Item(i)
            St += P.RT.Text + " ;"

        Next
        Return St.Remove(St.Length - 1, 1)

    End Function

    ''' <summary>
    ''' Pastes each line's RTF at the end of the scratch box and puts a ";" between lines but not
    ''' after the last. An empty line contributes only its separator.
    ''' </summary>
    Public Function GetRTF() As String

        Dim i As Integer
        Dim P As MyDatabaseLigne

        RT.Text = ""
        RT.SelectionStart = 0
        RT.SelectionLength = 0

        For i = 0 To Me.Dictionary.Count - 1
            P = Me.Item(i)
            If P.TexteLigne <> "" Then
                P.RT.SelectAll()
                RT.SelectionStart = RT.TextLength
                RT.SelectionLength = P.RT.SelectionLength 'doit être égal au Null Text Length de notre bordel
                RT.SelectedRtf = P.RT.SelectedRtf
                If i < Me.Dictionary.Count - 1 Then
                    RT.SelectionStart = RT.TextLength
                    RT.SelectionLength = 2
                    RT.SelectedText = ";"
                End If
                RT.SelectionStart = RT.TextLength
                RT.SelectionLength = 0
            Else
                If i < Me.Dictionary.Count - 1 Then
                    RT.SelectionStart = RT.TextLength
                    RT.SelectionLength = 2
                    RT.SelectedText = ";"
                    RT.SelectionStart = RT.TextLength
                    RT.SelectionLength = 0
                Else
                    RT.SelectionStart = RT.TextLength
                    RT.SelectionLength = 0
                End If
            End If
        Next

        Return RT.Rtf
    End Function

    ''' <summary>
    ''' The new collection shares the same line objects rather than copies. Its RTOri is not set, so
    ''' SetRTOri is needed before any method that uses it.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim Li As New MyDatabaseLignes
        Dim i As Integer
        For i = 0 To Me.Dictionary.Count - 1
            Li.Add(i, Me.Item(i))
        Next
        Return Li
    End Function


End Class
