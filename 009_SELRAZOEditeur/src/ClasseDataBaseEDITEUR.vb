' Drives a code-editing RichTextBox and a line-number PictureBox. Key, mouse and text events of
' the box become calls on a MyDatabaseLignes line model, which reformats and colours the statement
' around the caret; each edit path then shifts the caret by the change in text length. The same
' events raise helper popups: a completion list for %macros, a parameter tooltip for functions
' after '=' in a statement, a hover description, and an abbreviation tooltip owned by the parent
' DatabaseEditeurControl. Undo and redo keep whole-RTF snapshots, and one is taken on every key
' down. The RTF property must be assigned before anything touches the text box, and
' IsChangePGMEDIT is held True while the class edits the text itself so that mText_TextChanged
' does not analyse those edits again.
Imports Selrazo.Windows.Forms
Imports System.Runtime.InteropServices
Imports Selrazo.Config

Public Class ClasseDatabaseEDITEUR

#Region "ZONES PRIVEES"
    Private Const WM_USER As Integer = &H400 'Windows control messages for higher level
    Private Const EM_GETSCROLLPOS As Integer = WM_USER + 221 'Get the Scroll position
    Private Const EM_SETSCROLLPOS As Integer = WM_USER + 222 'Set the Scroll position
    Private Const WM_SETREDRAW As Integer = &HB

    Private Const EM_GETEVENTMASK As Integer = WM_USER + 59
    Private Const EM_SETEVENTMASK As Integer = WM_USER + 69


    ''' <summary>
    ''' Win32 SendMessage from user32; lParam is ByRef, so the window procedure receives the address
    ''' of the IntPtr rather than its value.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' Line model that SetRTOri ties to the text box; every editing path below hands it the caret
    ''' position and the whole text and lets it rewrite the statement in place.
    ''' </summary>
    Private Lignes As New MyDatabaseLignes
    Private Texte As String
    Private ListeNewLine As String
    Private ContinuLine As String
    ''' <summary>
    ''' Gutter colours read by ReInitOptions: the background, the current line's number and every
    ''' other number, all used by DrawNumber.
    ''' </summary>
    Private mNumBack As Color
    Private mNumSel As Color
    Private mNumNormal As Color

    ''' <summary>
    ''' When False, mNum_Paint shrinks the gutter to 1 pixel and draws nothing.
    ''' </summary>
    Private mIsNumber As Boolean
    Private IsNewLine As Boolean
    ''' <summary>
    ''' Re-entrancy guard: while True, mText_TextChanged returns at once. Text the class writes
    ''' itself (EditeurPerso, abbreviation expansion), or text written while Lock is set, is
    ''' therefore not analysed again.
    ''' </summary>
    Private IsChangePGMEDIT As Boolean
    Private IsAbbr As Boolean
    ''' <summary>
    ''' Set by IsListe on each call; either one being True makes IsListe skip its hiding step, and
    ''' IsMacroFonc also tells SetToolLVText to replace the typed %word.
    ''' </summary>
    Private IsTabFunction As Boolean
    Private IsMacroFonc As Boolean
    Private Combo() As String
    Private IndiceAbb As Integer
    Private MaxNum As Integer
    Private mFont As Font
    Private mListe As Liste_Editeur
    Private mFonc As Liste_FoncParm
    Friend mToolLV As MyListBoxToolTip
    Friend mToolFonc As MyEditorFoncToolTip
    Friend mToolDesc As MyDescProcToolTip

    Public WithEvents mText As RichTextBox
    Public WithEvents mNum As PictureBox
    ''' <summary>
    ''' Stacks of whole-document RTF snapshots whose last item is the top; Undo moves the current
    ''' RTF to mRedo, and Redo does the reverse.
    ''' </summary>
    Private mUndo As New CollectionUndoRedoRTF
    Private mRedo As New CollectionUndoRedoRTF
    Private mSelectedRTF As String
    ''' <summary>
    ''' True while the drag started in mText_MouseDown runs: DatabaseEditeurControl takes its drop as a
    ''' move within the text, any other drop as coming from outside.
    ''' </summary>
    Friend DragInterne As Boolean

#End Region

#Region "VARIABLES STATIQUES"
    ''' <summary>
    ''' Delimiters for every word scan here (FirstMot, LastWordSel, SuiteWordSel, LastWordFonc). The
    ''' comma is not among them, so 'a,b' scans as one word.
    ''' </summary>
    Public Const ListeCharSpe As String = vbLf & vbCr & ";+-*/^=() " ' Mots réservés de la syntaxe
    Public Const ListeMathChar As String = "+-*/^()=<> " ' Opérateurs mathématiques
#End Region

#Region "PROPRIETES"
    ''' <summary>
    ''' Also serves as a guard: while True, ReInitOptions does not save the configuration.
    ''' </summary>
    Private mIsSaved As Boolean
#End Region

#Region "EVENEMENTS"
    Public Event Submit()
    Public Event MyMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
    Public Event DoDragDrop()
    Public Event TextChanged()
#End Region

#Region "CONSTRUCTEUR"
    ''' <summary>
    ''' Order matters: ReInitOptions runs with mIsSaved True, so construction never saves the
    ''' configuration. mText is still Nothing at this point, so the font assignment inside
    ''' ReInitOptions throws; its Catch keeps the font in mFont, and the RTF setter applies it
    ''' later.
    ''' </summary>
    Public Sub New()
        Initialisation()
        mIsSaved = True                         'Pour ne pas sauvegarder la config
        ReInitOptions()                         'en relisant les options.
        mIsSaved = False                        'Et voila le travail!

        ' The popups start hidden; a double click on the completion list inserts its focused item,
        ' as Tab does.
        mToolLV = New MyListBoxToolTip
        mToolLV.HideSelection = False
        AddHandler mToolLV.DoubleClick, AddressOf MyListBoxToolTip_DoubleClick
        mToolDesc = New MyDescProcToolTip
        mToolFonc = New MyEditorFoncToolTip
        mToolFonc.BorderStyle = BorderStyle.None
        mToolLV.Visible = False
        mToolFonc.Visible = False
        mToolDesc.Visible = False
    End Sub
    Private Sub MyListBoxToolTip_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        SetToolLVText()
    End Sub

    ''' <summary>
    ''' In macro mode, the typed word from its '%' to the caret is selected and replaced by the
    ''' chosen item plus '()'. With 'x=%AB' and the caret at 5, LastWordMacro gives '%AB', the
    ''' selection becomes 2..5, and the item text, which itself starts with '%', takes its place.
    ''' Outside macro mode the list is only hidden. Needs a focused item.
    ''' </summary>
    Private Sub SetToolLVText()
        Dim mot As String = mToolLV.FocusedItem.Text
        If IsMacroFonc Then
            Dim lm As String = LastWordMacro()
            Dim sf As String = SuiteWordSel()
            mText.SelectionStart -= Len(lm)
            mText.SelectionLength = Len(lm)
            mText.SelectedText = mot & "()"
            sf = mText.Text
        End If
        mToolLV.Visible = False
    End Sub
        Public Sub ReInitOptions()           'sert principalement lorsque les options sont modifiées et que le texte doit être reintégré avec le nouveau style
        mNumBack = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberBackColor
        mNumSel = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberSelected
        mNumNormal = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberNormal
        mIsNumber = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.IsNumber
        ' Throws while mText is Nothing, because the Font setter reads mText.SelectionStart; the
        ' Catch then just stores the font for the RTF setter.
        Try
            Me.Font = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Font
        Catch ex As Exception
            mFont = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Font
        End Try


        Lignes.ReInitOptions()
        ' The save is skipped when mIsSaved is already True. mIsSaved is held True during the
        ' save, so a ReInitOptions reached again while saving does not save a second time.
        If mIsSaved = False Then
            mIsSaved = True                         'Pour ne pas sauvegarder la config
            Configuration.MyCONFIG.Save()   'avant que le texte ne soit modifié
            mIsSaved = False                        'Et voila le travail!
        End If
    End Sub

    ''' <summary>
    ''' Sets the statement terminator ';'+LF and the continuation string ' _'+LF.
    ''' </summary>
    Public Sub Initialisation()

        ListeNewLine = ";" & vbLf
        ContinuLine = " _" & vbLf
    End Sub

#End Region


#Region "MANIPULATION DE LA RICHTEXTBOX"
    ''' <summary>
    ''' mText is declared WithEvents, so this assignment also hooks every Handles mText.* handler
    ''' below; it must happen before any other member that reads mText.
    ''' </summary>
    Public Property RTF() As RichTextBox
        Set(ByVal value As RichTextBox)
            mText = value
            Lignes.SetRTOri(mText)
            mText.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.BackColor
            mText.ForeColor = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NORMALE.Couleur
            ' The text takes the editor font, so coloured words and the rest share one line
            ' height (Mono draws mixed heights apart).
            mText.Font = mFont
        End Set

        Get
            Return mText
        End Get
    End Property
    Public Property Num() As PictureBox
        Set(ByVal value As PictureBox)
            mNum = value
        End Set

        Get
            Return mNum
        End Get
    End Property
    ''' <summary>
    ''' True suspends the analysis in mText_TextChanged until it is set back to False.
    ''' </summary>
    Public WriteOnly Property Lock() As Boolean
        'Sert à bloquer l'exécution de toute analyse
        Set(ByVal value As Boolean)
            IsChangePGMEDIT = value
        End Set

    End Property

    ''' <summary>
    ''' Setting this True before calling ReInitOptions stops it from saving the configuration.
    ''' </summary>
    Public Property IsConfigAlReadySaved() As Boolean
        Get
            Return mIsSaved
        End Get
        Set(ByVal value As Boolean)
            mIsSaved = value
        End Set
    End Property
    Public Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal value As Font)
            ' Keeps the caret and applies the font to every existing character by selecting all.
            ' It then collapses to the old caret and sets the insertion font so new typing uses it
            ' too. Colours are untouched because only SelectionFont is set; any earlier selection
            ' length is dropped.
            Dim DebutSelStart As Integer
            DebutSelStart = mText.SelectionStart
            mFont = value

            mText.Font = mFont
            mText.SelectAll()
            mText.SelectionFont = mFont
            mText.SelectionStart = DebutSelStart
            mText.SelectionLength = 0
            mText.SelectionFont = mFont
        End Set
    End Property

    ''' <summary>
    ''' Returns the statement being typed: the text before SelStart with line breaks removed, split
    ''' on ';', last piece. With 'a=1;' LF 'b=f(' and the caret at the end, it gives 'b=f('. With
    ''' the caret just after 'a=1;', the last piece is empty and the one before it, 'a=1', is
    ''' returned. A SelStart of 0 or less gives Nothing.
    ''' </summary>
    Public Function RenvoiLigneEnCours(ByVal SelStart As Integer) As String
        Dim sb As New System.Text.StringBuilder
        Dim St() As String
        Dim StTexte As String
        sb.Append(mText.Text)
        If SelStart <= 0 Then Return Nothing
        StTexte = Mid(sb.ToString, 1, SelStart).Replace(vbLf, "").Replace(vbCr, "")
        St = StTexte.Split(";"c)
        If UBound(St) = 0 Then Return St(0)
        If UBound(St) = -1 Then Return Nothing
        If St(UBound(St)) = "" Then
            Return St(UBound(St) - 1)
        Else
            Return St(UBound(St))
        End If

    End Function

    ''' <summary>
    ''' Skips leading spaces, then reads up to the first ListeCharSpe character, so '  X=1' gives
    ''' 'X'. Past the end, Mid returns '' and InStr with an empty search string returns its start. A
    ''' word with no delimiter after it is therefore returned whole, and an empty string gives ''.
    ''' </summary>
    Public Function FirstMot(ByVal St As String) As String
        Dim i As Integer
        Dim Fin As Integer
        i = 1
        Do While Mid(St, i, 1) = " "
            i = i + 1
        Loop
        Fin = i
        Do While InStr(1, ListeCharSpe, Mid(St, Fin, 1), CompareMethod.Binary) = 0
            Fin = Fin + 1
        Loop

        Return Mid(St, i, Fin - i)
    End Function
    ''' <summary>
    ''' Returns the 1-based index of the first character that is not a space, CR or LF, or Len+1
    ''' when there is none; ' ' LF 'ab' gives 3. FirstPosMot below works the same way.
    ''' </summary>
    Public Function FirstPos(ByVal St As String) As Integer
        Dim i As Long
        i = 1
        Do While Mid(St, i, 1) = " " Or Mid(St, i, 1) = vbCr Or Mid(St, i, 1) = vbLf
            i = i + 1
        Loop

        Return i
    End Function
    Public Function FirstPosMot(ByVal St As String) As Integer
        Dim i As Integer
        i = 1
        Do While Mid(St, i, 1) = " " Or Mid(St, i, 1) = vbCr Or Mid(St, i, 1) = vbLf
            i = i + 1
        Loop

        Return i
    End Function


    Public Function CountPar(ByVal St As String) As Integer
        Dim Quot() As Boolean
        Dim Comment() As Boolean
        Dim Cp As Integer
        Dim j As Integer
        Dim C As String
        MyEditeurFonctions.InQuoteTab(St, Quot, "'")
        MyEditeurFonctions.InCommentTab(St, Comment, "/*", "*/")
        Cp = 0
        For j = 1 To Len(St)
            If Quot(j) = False And Comment(j - 1) = False Then
                C = Mid(St, j, 1)
                If C = "(" Then
                    Cp = Cp + 1
                ElseIf C = ")" Then
                    Cp = Cp - 1
                End If
                If Cp < 0 Then Exit For
            End If
        Next j
        Return Cp
    End Function

    ''' <summary>
    ''' Reads backwards from the character left of the caret (Mid is 1-based, so index
    ''' SelectionStart is that character) until a space or LF. A '%' is kept and stops the scan, so
    ''' 'y = %ab' gives '%ab'. Other delimiters do not stop it, so 'x=ab' gives 'x=ab', which
    ''' IsListe rejects because it does not start with '%'.
    ''' </summary>
    Public Function LastWordMacro() As String
        Dim i As Integer
        Dim c As String
        Dim t As String
        t = ""
        If mText.SelectionStart > 0 Then
            For i = mText.SelectionStart To 1 Step -1
                c = Mid(mText.Text, i, 1)
                If c = " " Or c = vbLf Then Exit For
                If c = "%" Then
                    t = c & t
                    Exit For
                End If
                t = c & t
            Next
        End If
        Return t
    End Function
    ''' <summary>
    ''' Part of the word left of the caret, stopping at a ListeCharSpe character: 'a+bc' with the
    ''' caret at the end gives 'bc'.
    ''' </summary>
    Public Function LastWordSel() As String
        Dim i As Integer
        Dim c As String
        Dim t As String
        t = ""
        If mText.SelectionStart > 0 Then
            For i = mText.SelectionStart To 1 Step -1
                c = Mid(mText.Text, i, 1)
                If InStr(1, ListeCharSpe, c, CompareMethod.Binary) > 0 Then Return t
                t = c & t
            Next
        End If
        Return t
    End Function
    ''' <summary>
    ''' Same scan from a 1-based Pos. GetWordEntier passes the 0-based index of a character, so this
    ''' reads the characters before that one.
    ''' </summary>
    Public Function LastWordSel(ByVal Pos As Integer) As String
        Dim i As Integer
        Dim c As String
        Dim t As String
        t = ""
        If Pos > 0 Then
            For i = Pos To 1 Step -1
                c = Mid(mText.Text, i, 1)
                If InStr(1, ListeCharSpe, c, CompareMethod.Binary) > 0 Then Return t
                t = c & t
            Next
        End If
        Return t
    End Function
    ''' <summary>
    ''' Returns, as a string, the 1-based position of the nearest '=' at or before Pos, or '0' when
    ''' there is none or Pos is 0 or less.
    ''' </summary>
    Public Function LastEgal(ByVal Pos As Integer) As String
        Dim i As Integer
        Dim c As String
        If Pos > 0 Then
            For i = Pos To 1 Step -1
                c = Mid(mText.Text, i, 1)
                If c = "=" Then Return CStr(i)
            Next
        End If
        Return CStr(0)
    End Function


    ''' <summary>
    ''' Word ending at 1-based SelStart, read backwards to a delimiter. GetWordFonc passes the
    ''' position just left of an unmatched '(', so this yields the function name.
    ''' </summary>
    Public Function LastWordFonc(Optional ByVal SelStart As Integer = -1) As String
        Dim i As Integer
        Dim c As String
        Dim t As String
        If SelStart = -1 Then SelStart = mText.SelectionStart
        t = ""
        If SelStart > 0 Then
            For i = SelStart To 1 Step -1
                c = Mid(mText.Text, i, 1)
                If InStr(1, ListeCharSpe, c, CompareMethod.Binary) > 0 Then Exit For
                If c <> "(" Then t = c & t
            Next
        End If
        Return t
    End Function

    ''' <summary>
    ''' Part of the word right of the caret, up to a delimiter. Unlike the indexed overload, running
    ''' to the end of the text without a delimiter returns an empty string.
    ''' </summary>
    Public Function SuiteWordSel() As String
        Dim i As Integer
        Dim c As String
        Dim t As String
        t = ""
        If mText.SelectionStart + 1 <= Len(mText.Text) Then
            For i = mText.SelectionStart + 1 To Len(mText.Text)
                c = Mid(mText.Text, i, 1)
                If InStr(1, ListeCharSpe, c, CompareMethod.Binary) > 0 Then Return t
                t = t & c
            Next
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Reads from 0-based Index onwards; together with LastWordSel(Index) this makes up
    ''' GetWordEntier.
    ''' </summary>
    Public Function SuiteWordSel(ByVal Index As Integer) As String
        Dim i As Integer
        Dim c As String
        Dim t As String
        t = ""
        If Index + 1 <= Len(mText.Text) Then
            For i = Index + 1 To Len(mText.Text)
                c = Mid(mText.Text, i, 1)
                If InStr(1, ListeCharSpe, c, CompareMethod.Binary) > 0 Then Return t
                t = t & c
            Next
        End If
        Return t
    End Function
#End Region

#Region "SYSTEME D'EVENEMENTS"


    ''' <summary>
    ''' Analysis only runs with more than two characters, several lines and the caret past the first
    ''' line; the TextChanged event is raised only in that case too.
    ''' </summary>
    Private Sub mText_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mText.TextChanged
        If IsChangePGMEDIT = True Then Exit Sub
        If mText.Text.Length > 2 AndAlso (mText.Lines.Length > 1 And mText.GetLineFromCharIndex(mText.SelectionStart) > 0) Then
            ' A new statement line has just been started when the previous line ends with ';'
            ' (trailing spaces ignored) and the character before the caret is on an earlier line,
            ' that is, the caret sits right after a line break.
            If mText.Lines(mText.GetLineFromCharIndex(mText.SelectionStart) - 1).TrimEnd.EndsWith(";") AndAlso mText.GetLineFromCharIndex(mText.SelectionStart) > mText.GetLineFromCharIndex(mText.SelectionStart - 1) Then
                IsNewLine = True
                EditeurPerso()
                IsNewLine = False
            End If
            RaiseEvent TextChanged()
        End If
    End Sub
    ''' <summary>
    ''' All the colouring is done by Lignes.Colorie; deb and Fin are not passed on.
    ''' </summary>
    Public Sub ColorieText(Optional ByVal deb As Short = 3, Optional ByVal Fin As Short = 0)
        Lignes.Colorie()
    End Sub

    ''' <summary>
    ''' Precondition: mUndo holds a snapshot. Because mText_KeyDown takes a snapshot on every key
    ''' down, each keystroke, arrows included, is one undo step.
    ''' </summary>
    Public Sub Undo()
        mRedo.Add(mText.Rtf)
        mText.SelectAll()
        RemplaceSelectionRtf(mText, mUndo.Item(mUndo.Count - 1))
        mUndo.Remove(mUndo.Count - 1)
    End Sub

    ''' <summary>
    ''' Precondition: mRedo holds a snapshot; the current RTF goes back onto mUndo first.
    ''' </summary>
    Public Sub Redo()
        mUndo.Add(mText.Rtf)
        mText.SelectAll()
        RemplaceSelectionRtf(mText, mRedo.Item(mRedo.Count - 1))
        mRedo.Remove(mRedo.Count - 1)
    End Sub
    Public Sub Copy()
        If mText.SelectionLength > 0 Then
            mUndo.Add(mText.Rtf)
            mText.Copy()
        End If
    End Sub

    Public Sub Paste()
        If Clipboard.GetDataObject.GetDataPresent(DataFormats.Text) Then
            mUndo.Add(mText.Rtf)
            Dim NLength As Integer
            Dim SelStartDeb As Integer
            mText.Paste()
            ' Length and caret are read after the paste, so the final shift counts only what the
            ' InitLignes reformatting added or removed. With the caret at 50 and the length
            ' growing from 200 to 206, the caret ends at 56. Cut below does the same.
            NLength = mText.TextLength
            SelStartDeb = mText.SelectionStart
            Lignes.InitLignes(mText.SelectionStart, mText.Text)
            mText.SelectionStart = SelStartDeb + mText.TextLength - NLength
            mText.SelectionLength = 0
        End If
    End Sub

    Public Sub Cut()
        If mText.SelectedText <> "" Then
            Dim NLength As Integer
            Dim SelStartDeb As Integer
            mUndo.Add(mText.Rtf)
            mText.Cut()
            NLength = mText.TextLength
            SelStartDeb = mText.SelectionStart
            Lignes.InitLignes(mText.SelectionStart, mText.Text)
            mText.SelectionStart = SelStartDeb + mText.TextLength - NLength
            mText.SelectionLength = 0
        End If

    End Sub

    ''' <summary>
    ''' True only strictly inside the selection: with start 10 and length 5, indices 11 to 14 count
    ''' and 10 does not.
    ''' </summary>
    Friend Function IsOnSelection(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim rPt As Integer
        Dim pt As New Point(x, y)
        rPt = mText.GetCharIndexFromPosition(pt)
        If rPt > mText.SelectionStart And rPt < mText.SelectionStart + mText.SelectionLength Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Holds IsChangePGMEDIT True so the edits Lignes makes while formatting the new line do not
    ''' re-enter mText_TextChanged.
    ''' </summary>
    Public Sub EditeurPerso()
        IsChangePGMEDIT = True
        NouvelleLigne(mText.SelectionStart)
        IsChangePGMEDIT = False
    End Sub


    ''' <summary>
    ''' Formats the whole text from position 1 and puts the caret at the start; an empty box is left
    ''' as it is.
    ''' </summary>
    Public Sub InitRT()
        If mText.TextLength = 0 Then Exit Sub
        Lignes.InitLignes(1, mText.Text)
        mText.SelectionStart = 0
        mText.SelectionLength = 0
    End Sub

    Public Sub NouvelleLigne(ByVal SelStart As Integer)
        Try
            Lignes.AddLigne(SelStart, mText.Text)
        Catch ex As Exception
            ' A failure only shows a warning through LANGMESSAGES; the caret is still set below.
            LANGMESSAGES.GetAvertissement("NouvelleLigne" & vbCrLf & ex.Message)
        End Try
        ' AddLigne has already moved SelStart by the change in length of the line it formatted
        ' before the caret: with SelStart 40 and that line going from 30 to 33 characters, the
        ' caret ends at 43. This runs even when AddLigne failed, whereas InsertLigne skips it in
        ' that case.
        mText.SelectionStart = SelStart
        mText.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' The caret moves by the change in length of the whole text.
    ''' </summary>
    Public Sub ArrowMoveOnly(ByVal SelStart As Integer)
        Dim DebLenText As Integer
        DebLenText = mText.TextLength
        Try
            Lignes.ArrowMoveOnly(SelStart, mText.Text)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("ArrowMoveOnly" & vbCrLf & ex.Message)
        End Try
        ' A caret at 20 with the text growing from 100 to 103 characters ends at 23. A failure
        ' leaves the length unchanged, so the caret stays at 20.
        mText.SelectionStart = SelStart + mText.TextLength - DebLenText
        mText.SelectionLength = 0
    End Sub


    ''' <summary>
    ''' Called from mText_KeyUp when a ';' has just been typed; on failure the caret is not touched.
    ''' </summary>
    Public Sub InsertLigne(ByVal SelStart As Integer)
        Try
            Lignes.AddLigne(SelStart, mText.Text)
            mText.SelectionStart = SelStart
            mText.SelectionLength = 0
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("InsertLigne" & vbCrLf & ex.Message)
        End Try
    End Sub
    Public Sub BackOrDelMoveOnly(ByVal SelStart As Integer)
        Dim DebLenText As Integer
        DebLenText = mText.TextLength
        Try
            Lignes.BackOrDelMoveOnly(SelStart, mText.Text)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("BackOrDelMoveOnly" & vbCrLf & ex.Message)
        End Try
        ' Same arithmetic as ArrowMoveOnly: the caret shifts by the change in total length.
        mText.SelectionStart = SelStart + mText.TextLength - DebLenText
        mText.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' One tab-indented line per entry of the named procedure's option list. st starts as Nothing,
    ''' so an empty list returns Nothing rather than ''.
    ''' </summary>
    Public Function ListeDesOptions(ByVal Procedure As String) As String
        Dim glist As MyProc
        Dim j As Integer
        Dim st As String
        glist = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        For j = 0 To glist.Count - 1
            st &= vbTab & glist(j).Nom & vbCrLf
        Next j
        ListeDesOptions = st
    End Function

    ''' <summary>
    ''' Makes five passes over TabFonctions, one per category, writing each line as tab,
    ''' NAME(params) as type, two tabs, ' : ' and the definition. Functions of any other category
    ''' are not listed.
    ''' </summary>
    Public Function ListeFoncTab() As String
        Dim st As String
        Dim dvNum As DictionaryEntry
        Dim fNum As MyTabFonc
        Dim dvStat As DictionaryEntry
        Dim fStat As MyTabFonc
        Dim dvTime As DictionaryEntry
        Dim fTime As MyTabFonc
        Dim dvChar As DictionaryEntry
        Dim fChar As MyTabFonc
        Dim dvDiv As DictionaryEntry
        Dim fDiv As MyTabFonc

        st = "Fonctions Numériques" & vbCrLf

        For Each dvNum In CType(TabFonctions, IDictionary)
            fNum = CType(dvNum.Value, MyTabFonc)
            If fNum.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Numerique Then st = st & vbTab & fNum.NomDeLaFonctionUpper & "(" & fNum.ParametresDeLaFonction & ")" & " as " & fNum.ReturnTypeDeLaFonction & vbTab & vbTab & " : " & fNum.DefinitionDeLaFonction & vbCrLf
        Next

        st = st & vbCrLf
        st = st & "Fonctions Statistiques" & vbCrLf

        For Each dvStat In CType(TabFonctions, IDictionary)
            fStat = CType(dvStat.Value, MyTabFonc)
            If fStat.TypeDeLaFonction = MyTabFonc.TypeDeFonction.STATISTIQUE Then st = st & vbTab & fStat.NomDeLaFonctionUpper & "(" & fStat.ParametresDeLaFonction & ")" & " as " & fStat.ReturnTypeDeLaFonction & vbTab & vbTab & " : " & fStat.DefinitionDeLaFonction & vbCrLf
        Next

        st = st & vbCrLf

        st = st & "Fonctions Dates" & vbCrLf
        For Each dvTime In CType(TabFonctions, IDictionary)
            fTime = CType(dvTime.Value, MyTabFonc)
            If fTime.TypeDeLaFonction = MyTabFonc.TypeDeFonction.DateHeure Then st = st & vbTab & fTime.NomDeLaFonctionUpper & "(" & fTime.ParametresDeLaFonction & ")" & " as " & fTime.ReturnTypeDeLaFonction & vbTab & vbTab & " : " & fTime.DefinitionDeLaFonction & vbCrLf
        Next

        st = st & vbCrLf

        st = st & "Fonctions Chaînes de caractères" & vbCrLf
        For Each dvChar In CType(TabFonctions, IDictionary)
            fChar = CType(dvChar.Value, MyTabFonc)
            If fChar.TypeDeLaFonction = MyTabFonc.TypeDeFonction.ChaineDeCaracteres Then st = st & vbTab & fChar.NomDeLaFonctionUpper & "(" & fChar.ParametresDeLaFonction & ")" & " as " & fChar.ReturnTypeDeLaFonction & vbTab & vbTab & " : " & fChar.DefinitionDeLaFonction & vbCrLf
        Next

        st = st & vbCrLf

        st = st & "Fonctions diverses" & vbCrLf
        For Each dvDiv In CType(TabFonctions, IDictionary)
            fDiv = CType(dvDiv.Value, MyTabFonc)
            If fDiv.TypeDeLaFonction = MyTabFonc.TypeDeFonction.Divers Then st = st & vbTab & fDiv.NomDeLaFonctionUpper & "(" & fDiv.ParametresDeLaFonction & ")" & " as " & fDiv.ReturnTypeDeLaFonction & vbTab & vbTab & " : " & fDiv.DefinitionDeLaFonction & vbCrLf
        Next

        Return st
    End Function
    ''' <summary>
    ''' Same layout for the configured matrix functions, under a single heading.
    ''' </summary>
    Public Function ListeFoncMat() As String
        Dim st As String
        Dim gfunc As Configuration.MyDefFONC
        st = st & "Fonctions Matricielles" & vbCrLf
        For Each gfunc In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
            st = st & vbTab & gfunc.NomDeLaFonction.ToUpper & "(" & gfunc.ParametresDeLaFonction & ") as " & gfunc.TypeDeLaFonction & vbTab & " : " & gfunc.DefinitionDeLaFonction & vbCrLf
        Next
        Return st
    End Function

    ''' <summary>
    ''' Tab-indented procedure names, one per line; an empty list gives Nothing.
    ''' </summary>
    Public Function ListeDesProc() As String
        Dim lp As Short
        Dim St As String
        For lp = 0 To Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1
            St = St & vbTab & Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(lp).NomProc & vbCrLf
        Next
        Return St
    End Function

    ''' <summary>
    ''' A single left press while a selection exists starts a move drag of that selection as RTF,
    ''' plain text and HTML. DoDragDrop returns only when the drag ends, and the Finally clears
    ''' DragInterne even if it throws.
    ''' </summary>
    Private Sub mText_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mText.MouseDown
        If e.Clicks = 1 Then
            If e.Button = MouseButtons.Left And mText.SelectionLength > 0 Then
                Dim dtao As New DataObject()
                dtao.SetData(DataFormats.Rtf, mText.SelectedRtf)
                dtao.SetData(DataFormats.Text, mText.SelectedText)
                Dim Html As String
                Html = "<HTML>" & vbCrLf
                Html = Html & "  <HEAD>The Quick Brown Fox</HEAD>" & vbCrLf
                Html = Html & "  <BODY>" & vbCrLf
                Html = Html & mText.SelectedText & vbCrLf
                Html = Html & "  </BODY>" & vbCrLf & "</HTML>"
                dtao.SetData(DataFormats.Html, Html)
                DragInterne = True
                Try
                    mText.DoDragDrop(dtao, DragDropEffects.Move)
                Finally
                    DragInterne = False
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Only single clicks close the helpers; MyMouseUp is raised for every release.
    ''' </summary>
    Private Sub mText_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mText.MouseUp
        'Je ferme tous les cadres d'aides resté ouverts
        If e.Clicks = 1 Then
            CacheAide()
        End If
        RaiseEvent MyMouseUp(sender, e)
    End Sub
    ''' <summary>
    ''' Hover help, hidden while the completion list or parameter tooltip shows. GetWordEntier finds
    ''' the word under the pointer. A word starting with '%' shows its macro description; any other
    ''' word shows a function description only inside a tabular context (WhereAreWe inTAB).
    ''' Otherwise the tip is hidden.
    ''' </summary>
    Private Sub mText_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mText.MouseMove
        Dim FonctionTest As Boolean
        Dim Mot, Phrase As String
        Dim NumLig As Integer
        Dim TypePos As MyCodeFonctions.TypeWhereAreWe
        If mToolFonc.Visible Or mToolLV.Visible Then
            mToolDesc.Visible = False
            Exit Sub
        End If
        Dim rPt As Integer
        Dim pt As New Point(e.X, e.Y)
        rPt = mText.GetCharIndexFromPosition(pt)
        Mot = GetWordEntier(rPt)
        ' String comparison with Nothing is also True for '', so hovering a delimiter hides the
        ' tip, and the Substring below always has a character to read.
        If Mot = Nothing Then
            mToolDesc.Visible = False
            Exit Sub
        End If
        NumLig = Lignes.GetNumLigne(mText.Text, rPt)
        ' Lines beyond the line model's count have no WhereAreWe to test.
        If NumLig >= Lignes.Count Then
            mToolDesc.Visible = False
            Exit Sub
        End If

        Phrase = Lignes.Item(NumLig).TexteLigne.Replace(";", "").Replace(vbLf, "").Replace(vbCr, "")
        If Phrase Is Nothing Then
            mToolDesc.Visible = False
            Exit Sub
        End If


        TypePos = Lignes.Item(NumLig).WhereAreWe
        FonctionTest = False
        If Mot.Substring(0, 1) = "%" Then
            FonctionTest = onMacroSub(Mot)
        Else
            If TypePos = MyCodeFonctions.TypeWhereAreWe.inTAB Then
                FonctionTest = onFonctionTab(Mot)
            End If
        End If
        If FonctionTest = False Then mToolDesc.Visible = False

    End Sub

    Private Sub mText_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.MouseLeave
        mToolDesc.Visible = False
    End Sub


    ''' <summary>
    ''' Looks the macro up without its '%'; an entry with an empty body falls off the end and
    ''' returns False. The tip is placed 20 pixels under the cursor only when it first appears, so
    ''' moving along the word does not move it.
    ''' </summary>
    Private Function onMacroSub(ByVal Mot As String) As Boolean
        If Not Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros.ContainsKey(Mot.Substring(1)) Then Return False
        Dim Fonc As Configuration.MySubRoutine = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros(Mot.Substring(1))
        If Fonc.CorpsDeLaSubroutine <> Nothing Then
            mToolDesc.MacroSub = Fonc
            If mToolDesc.Visible = False Then
                mToolDesc.Left = Cursor.Position.X
                mToolDesc.Top = Cursor.Position.Y + 20
                mToolDesc.AffichageFlottant()
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shows the description of the TabFonctions entry that StartsWithIndex finds for the word,
    ''' placed as in onMacroSub.
    ''' </summary>
    Private Function onFonctionTab(ByVal Mot As String) As Boolean
        Dim sdf As Integer
        Dim Fi As MyTabFonc
        sdf = TabFonctions.StartsWithIndex(Mot)
        If sdf > 0 Then
            Fi = TabFonctions(sdf)
        Else
            Return False
        End If
        mToolDesc.Fonction = Fi

        If mToolDesc.Visible = False Then
            mToolDesc.Left = Cursor.Position.X
            mToolDesc.Top = Cursor.Position.Y + 20
            mToolDesc.AffichageFlottant()
        End If
        Return True
    End Function

    ''' <summary>
    ''' While the parameter tooltip shows, every typed character refreshes it through IsListe.
    ''' </summary>
    Private Sub mText_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles mText.KeyPress
        If mToolFonc.Visible = True Then IsListe()

    End Sub
    Private Sub mText_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mText.KeyDown
        ' A snapshot is pushed on every key down, before the key acts.
        mUndo.Add(mText.Rtf)
        Select Case e.KeyCode
            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                ' Arrows with the completion list open suspend layout of both controls;
                ' mText_KeyUp resumes and refreshes them.
                If mToolLV.Visible = True Then
                    mText.SuspendLayout()
                    mNum.SuspendLayout()
                End If
        End Select

    End Sub
    Private Sub mText_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles mText.KeyUp
        Dim TT As ToolTip
        Dim Abbr As Configuration.MyAbbreviations
        Dim StelS As Integer
        ' Any key released with Ctrl down skips all the analysis below; an arrow first resumes the
        ' painting that mText_KeyDown suspended.
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.Left, Keys.Up, Keys.Right, Keys.Down
                    If mToolLV.Visible = True Then
                        mText.ResumeLayout()
                        mText.Refresh()
                        mNum.ResumeLayout()
                        mNum.Refresh()
                    End If
            End Select
            Exit Sub
        End If
        If e.KeyCode = Keys.ControlKey Then Exit Sub

        Select Case e.KeyCode
            Case Keys.Left, Keys.Up, Keys.Right, Keys.Down

                ' Up and Down move the list selection instead. They put the caret back at the
                ' position stored in mToolLV when the list was last filled, cancelling the arrow's
                ' move in the text. Left and Right close the helpers and reformat.
                If mToolLV.Visible = True Then
                    If e.KeyCode = Keys.Up Then
                        mToolLV.SelectPreviousItem()
                        mText.SelectionStart = mToolLV.SelectionStart
                    ElseIf e.KeyCode = Keys.Down Then
                        mToolLV.SelectNextItem()
                        mText.SelectionStart = mToolLV.SelectionStart
                    Else
                        CacheAide()
                        ArrowMoveOnly(mText.SelectionStart)
                    End If
                    mText.ResumeLayout()
                    mText.Refresh()
                    mNum.ResumeLayout()
                    mNum.Refresh()

                Else
                    CacheAide()
                    ArrowMoveOnly(mText.SelectionStart)
                End If
            ' Backspace reformats, then lets IsListe update or close the popups for the shorter
            ' word.
            Case Keys.Back
                BackOrDelMoveOnly(mText.SelectionStart)
                IsListe()
            Case Keys.Delete
                BackOrDelMoveOnly(mText.SelectionStart)
            Case Keys.OemPeriod
                ' The key types ';' on the French keyboard; on others '.' or '>', which end no statement.
                If e.Shift = True Or Not mText.Text.Substring(0, mText.SelectionStart).EndsWith(";") Then
                    ArrowMoveOnly(mText.SelectionStart)
                Else
                    InsertLigne(mText.SelectionStart)
                End If
            Case Keys.Tab
                If mToolLV.Visible = True Then
                    SetToolLVText()
                Else
                    ArrowMoveOnly(mText.SelectionStart)
                End If
            Case Else
                ' Under Mono the ';' of the French layout comes as Oem1 or Oemcomma (by the layout read at
                ' the start), not as OemPeriod: a ';' typed ends the statement there too.
                If (e.KeyCode = Keys.Oem1 Or e.KeyCode = Keys.Oemcomma) AndAlso mText.Text.Substring(0, mText.SelectionStart).EndsWith(";") Then
                    InsertLigne(mText.SelectionStart)
                Else
                    ArrowMoveOnly(mText.SelectionStart)
                End If
                IsAbbreviation()
                IsListe()

        End Select
        If mToolFonc.Visible = True Then
            If e.KeyCode = Keys.Left = True Or e.KeyCode = Keys.Right = True Then
                mToolFonc.Visible = False
            End If
        End If

        ' Precondition: mText's parent is a DatabaseEditeurControl; its TTip carries the pending
        ' abbreviation expansion.
        TT = CType(mText.Parent, DatabaseEditeurControl).TTip
        Abbr = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Abbreviations
        Select Case e.KeyCode
            Case Keys.Tab
                ' Abbreviation expansion: the tooltip text is the expansion, and GetCle gives back
                ' its key. The selection moves back by the key's length and widens over the key
                ' plus any earlier selection, then the trimmed expansion replaces it. For key 'FR'
                ' with the caret at 10, indices 8 and 9 are replaced. IsChangePGMEDIT keeps
                ' mText_TextChanged out of it.
                If TT.Active = True Then
                    IsChangePGMEDIT = True
                    StelS = mText.SelectionLength
                    mText.SelectionStart = mText.SelectionStart - Len(Abbr.GetCle(TT.GetToolTip(mText)))
                    mText.SelectionLength = Len(Abbr.GetCle(TT.GetToolTip(mText))) + StelS
                    mText.SelectedText = Trim(TT.GetToolTip(mText))
                    ColorieText(CShort(mText.SelectionStart - Len(TT.GetToolTip(mText)) - StelS), CShort(mText.SelectionStart))
                    IsChangePGMEDIT = False
                    IsAbbr = True
                    TT.Active = False
                    TT.ShowAlways = False
                End If

            ' Enter removes trailing spaces before the new break: while the two characters left of
            ' the caret are a space and LF, they become LF alone. So 'abc  ' followed by Enter
            ' ends as 'abc' LF. The loop stops once the caret is below 2.
            Case Keys.Enter, Keys.Separator
                If mText.SelectionStart > 2 Then
                    'Contiuer à effacer
                    Do While Mid(mText.Text, mText.SelectionStart - 1, 2) = " " & vbLf
                        mText.SelectionStart = mText.SelectionStart - 2
                        mText.SelectionLength = 2
                        mText.SelectedText = vbLf
                        If mText.SelectionStart < 2 Then Exit Do
                    Loop
                End If

            Case Keys.F8
                RaiseEvent Submit()
        End Select
    End Sub

    ''' <summary>
    ''' The text before the caret is upper-cased and tested against each key as stored, in sorted
    ''' order. The first key it ends with puts its expansion in the tooltip and activates it for the
    ''' Tab in mText_KeyUp. No match deactivates the tooltip; an empty table leaves it as it was.
    ''' </summary>
    Public Sub IsAbbreviation()
        Dim Abbr As Configuration.MyAbbreviations
        Dim Abb As SortedDictionary(Of String, String)
        Dim CleAbb As KeyValuePair(Of String, String)
        Dim bl As Boolean
        Dim TT As ToolTip
        Abbr = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Abbreviations
        TT = CType(mText.Parent, DatabaseEditeurControl).TTip

        Abb = Abbr

        If Abb.Count > 0 Then
            bl = False
            For Each CleAbb In Abb
                If mText.Text.Substring(0, mText.SelectionStart).ToUpper().EndsWith(CleAbb.Key) Then
                    TT.SetToolTip(mText, CleAbb.Value)
                    TT.Active = True
                    TT.ShowAlways = True
                    bl = True
                    Exit For
                End If
            Next
            If bl = False Then
                TT.Active = False
                TT.ShowAlways = False
            End If
        End If
    End Sub


    ''' <summary>
    ''' Decides which popup follows the caret: none right after ';', the macro list when the word
    ''' before the caret starts with '%', or the parameter tooltip when the statement has '='
    ''' followed later by '('. In every other case it reaches Fin, which hides both and disposes
    ''' mListe and mFonc, each in a Try so failures there are ignored.
    ''' </summary>
    Public Sub IsListe()
        Dim pt As Point
        Dim intSelStart As Integer
        Dim Zero As Point
        Dim Phrase As String
        Dim Mot As String
        pt.X = mText.GetPositionFromCharIndex(mText.SelectionStart).X
        pt.Y = mText.GetPositionFromCharIndex(mText.SelectionStart).Y
        Zero.X = 0
        Zero.Y = 0
        Dim sPt As Point = mText.PointToScreen(pt) 'Global form coordinates.
        Dim RefPoint As Point = mText.PointToClient(sPt) ' Local textbox coordinates.
        ' Popups are placed at the caret, shifted 15 pixels left and 20 down, in text box
        ' coordinates.
        RefPoint.X = pt.X - 15
        RefPoint.Y = pt.Y + 20

        intSelStart = mText.SelectionStart
        If intSelStart = 0 Then Exit Sub
        ' Needs intSelStart above 0, checked just before, since RenvoiLigneEnCours returns Nothing
        ' at 0.
        Phrase = RenvoiLigneEnCours(intSelStart).ToUpper
        Mot = FirstMot(Phrase)
        IsTabFunction = False
        IsMacroFonc = False

        If intSelStart <> 0 Then
            If Mid(mText.Text, intSelStart, 1) = ";" Then GoTo Fin
            'Maintenant la boite liste:
            If Mid(LastWordMacro, 1, 1) = "%" Then
                Dim j As Integer
                Dim ind As Integer = -1
                ' ind is the index of the first macro whose '%name' starts with the upper-cased
                ' typed word. It matches the list rows because the list is filled from the same
                ' dictionary in the same order.
                j = 0
                Dim GK As String
                Dim MyF As KeyValuePair(Of String, Configuration.MySubRoutine)
                For Each MyF In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
                    GK = "%" & MyF.Value.NomDeLaSubroutine
                    If ind = -1 And GK.StartsWith(LastWordMacro.ToUpper) Then ind = j
                    j = j + 1
                Next
                ' The list is rebuilt only when it is hidden or the macro count has changed;
                ' otherwise a keystroke just moves the selection.
                If mToolLV.Visible = False Or mToolLV.Items.Count <> Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros.Count Then
                    mToolLV.BeginUpdate()
                    mToolLV.SetBounds(RefPoint.X, RefPoint.Y, 150, 200)
                    mToolLV.Items.Clear()
                    If mToolLV.Columns.Count = 0 Then mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
                    mToolLV.SelectionStart = mText.SelectionStart
                    Dim MyF2 As KeyValuePair(Of String, Configuration.MySubRoutine)
                    For Each MyF2 In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
                        GK = "%" & MyF2.Value.NomDeLaSubroutine
                        mToolLV.Items.Add(GK)
                        mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = 0
                    Next
                    mToolLV.EndUpdate()
                End If
                mToolLV.Left = RefPoint.X
                mToolLV.Top = RefPoint.Y
                If ind = -1 Then
                    mToolLV.Visible = False
                Else
                    If mToolLV.Visible = False Then
                        mToolLV.affichageFlottant()
                    End If
                    mToolLV.Items(ind).Selected = True
                    mToolLV.Items(ind).Focused = True
                    IsMacroFonc = True
                End If

            Else
                '%***********************************
                '%*  ANALYSE DES FONCTIONS TABULAIRES*
                '%***********************************
                'On repère AVANT tout les FONCTIONS TABULAIRES
                'car elles doivent être traitées spécifiquement
                'Une fonction apparait sous la forme nom=nomFonc(
                Dim tabMotEgal() As String = Split(LTrim(Phrase), "=")
                ' UBound above 0 means at least one '='. The '(' is searched from the first '=',
                ' so 'X=SUM(A' qualifies and 'F(A)' does not.
                If UBound(tabMotEgal) > 0 Then
                    If InStr(InStr(1, Phrase, "="), Phrase, "(") <> 0 Then
                        Dim MotF As String = GetWordFonc.ToUpper
                        If MotF <> "" Then
                            SetToolTipFoncTab(MotF, RefPoint)
                            IsTabFunction = True
                        End If

                    End If

                End If
            End If
            ' Either flag skips Fin, so the popup just shown stays open.
            If IsTabFunction = True Or IsMacroFonc = True Then GoTo Suite
        End If
Fin:
        mToolLV.Visible = False
        mToolFonc.Visible = False
        Try
            mListe.Dispose()
        Catch ex As Exception

        End Try
        Try
            mFonc.Dispose()
        Catch ex As Exception

        End Try
Suite:
    End Sub
    ''' <summary>
    ''' Every function of Fs whose upper-cased name equals Mot is given to the tooltip with the
    ''' zero-based index of the argument being typed, which is NumParmFonc minus 1. The tooltip is
    ''' positioned only when it first appears.
    ''' </summary>
    Private Sub SetToolTipFoncTab(ByVal Fs As MyTabFoncs, ByVal Mot As String, ByVal PtRes As Point)
        Dim tabParam() As String
        Dim Munition As Integer
        Dim Fi As MyTabFonc
        Dim dvFi As DictionaryEntry
        Munition = NumParmFonc() - 1
        For Each dvFi In CType(Fs, IDictionary)
            Fi = CType(dvFi.Value, MyTabFonc)
            If Mot = Fi.NomDeLaFonction.ToUpper Then
                tabParam = Split(Fi.ParametresDeLaFonction, ",")
                mToolFonc.WhereAreWe = "INTAB"
                mToolFonc.IsTabFonc = True
                mToolFonc.ItemAdd(Fi, Munition)
                If mToolFonc.Visible = False Then
                    mToolFonc.Left = PtRes.X
                    mToolFonc.Top = PtRes.Y
                    mToolFonc.affichageFlottant()
                End If
            End If
        Next
    End Sub
    Private Sub SetToolTipFoncTab(ByVal Mot As String, ByVal PtRes As Point)
        SetToolTipFoncTab(TabFonctions, Mot, PtRes)
    End Sub
    ''' <summary>
    ''' Walks back from the character right of the caret until it passes the unmatched '('. Each ')'
    ''' adds a level and each '(' removes one; commas count only at the caret's own level. 'SUM(a,b'
    ''' with the caret at the end gives 2. With no open '(', the walk ends at the start of the text.
    ''' </summary>
    Public Function NumParmFonc() As Integer
        Dim i As Integer
        Dim Par1, Par2 As Integer
        Par1 = 1
        Par2 = 1
        i = mText.SelectionStart + 1
        Do While Par2 >= 1 And i >= 1
            If Mid(mText.Text, i, 1) = "(" Then
                Par2 = Par2 - 1
            ElseIf Mid(mText.Text, i, 1) = ")" Then
                Par2 = Par2 + 1
            ElseIf Mid(mText.Text, i, 1) = "," And Par2 = 1 Then
                Par1 = Par1 + 1
            End If
            i = i - 1
        Loop
        Return Par1
    End Function
    ''' <summary>
    ''' Same walk; on the unmatched '(' the loop leaves i one left of it, on the last character of
    ''' the name. For 'x=SUM(a,b', the '(' is at 6, i ends at 5 and LastWordFonc(5) reads 'SUM'.
    ''' With no open '(', i ends at 0 and the result is ''.
    ''' </summary>
    Public Function GetWordFonc() As String
        Dim i As Integer
        Dim Par2 As Integer
        Dim StrFon As String
        Par2 = 1
        i = mText.SelectionStart + 1
        Do While Par2 >= 1 And i >= 1
            If Mid(mText.Text, i, 1) = "(" Then
                Par2 = Par2 - 1
            ElseIf Mid(mText.Text, i, 1) = ")" Then
                Par2 = Par2 + 1
            End If
            i = i - 1
        Loop
        StrFon = LastWordFonc(i)
        Return StrFon
    End Function

    ''' <summary>
    ''' Word around a 0-based index: in 'ab+cde', index 4 gives 'c' from LastWordSel and 'de' from
    ''' SuiteWordSel, so 'cde'.
    ''' </summary>
    Public Function GetWordEntier(ByVal Index As Integer) As String
        Dim Mot1, Mot2 As String
        Mot1 = LastWordSel(Index)
        Mot2 = SuiteWordSel(Index)
        Return Mot1 & Mot2
    End Function

    ''' <summary>
    ''' Reads the format by selecting the one character at Pos, then puts the caret back at the
    ''' previous start; GetColorChar and GetPointChar do the same.
    ''' </summary>
    Public Function GetFontChar(ByVal Pos As Integer) As System.Drawing.Font
        Dim Start As Integer
        Start = mText.SelectionStart
        mText.SelectionStart = Pos
        mText.SelectionLength = 1
        GetFontChar = mText.SelectionFont
        mText.SelectionStart = Start
    End Function
    Public Function GetColorChar(ByVal Pos As Integer) As System.Drawing.Color
        Dim Start As Integer
        Start = mText.SelectionStart
        mText.SelectionStart = Pos
        mText.SelectionLength = 1
        GetColorChar = mText.SelectionColor
        mText.SelectionStart = Start
    End Function
    Public Function GetPointChar(ByVal Pos As Integer) As System.Drawing.Point
        Dim Start As Integer
        Start = mText.SelectionStart
        mText.SelectionStart = Pos
        mText.SelectionLength = 1
        GetPointChar = mText.GetPositionFromCharIndex(Pos)
        mText.SelectionStart = Start
    End Function

    ''' <summary>
    ''' The gutter is 40 pixels wide with numbers and 1 pixel wide without.
    ''' </summary>
    Private Sub mNum_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles mNum.Paint
        If mIsNumber Then
            mNum.Width = 40
            DrawNumber(e.Graphics)
        Else
            mNum.Width = 1
        End If
    End Sub

    Public Sub DrawNumber(ByVal g As System.Drawing.Graphics)
        Dim i As Integer
        ' Nothing is drawn for a single line or while text is selected, so the gutter keeps its
        ' last image in those cases.
        If mText.Lines.Length <= 1 Or mText.SelectionLength > 0 Then Exit Sub
        Dim fnt As Font
        fnt = mFont

        Dim p As Point
        Dim sz As SizeF
        Dim ChF As Single
        sz = g.MeasureString("Test", fnt)
        p.X = mText.GetPositionFromCharIndex(mText.SelectionStart).X
        p.Y = mText.GetPositionFromCharIndex(mText.SelectionStart).Y
        ChF = GetHeight(g)
        ' IndDif is the smallest n for which the caret's Y minus n line heights drops under 5
        ' pixels; a Y of 47 with 15-pixel lines gives 3.
        Dim IndDif As Integer 'Nombre de lignes vers le haut
        Do While p.Y - (IndDif * ChF) >= 5
            IndDif = IndDif + 1
        Loop

        g.Clear(mNumBack)
        Dim Ind As Integer
        'ind est la ligne
        For i = mText.GetLineFromCharIndex(mText.SelectionStart) + 1 - IndDif To mText.GetLineFromCharIndex(mText.SelectionStart) + 100 - IndDif
            If i <= mText.Lines.Length Then
                If i = mText.GetLineFromCharIndex(mText.SelectionStart) + 1 Then
                    Using fntGras As New Font(fnt, FontStyle.Bold), brSel As New SolidBrush(mNumSel)
                        g.DrawString(i.ToString, fntGras, brSel, 5, ChF * Ind)
                    End Using
                Else
                    Using brNormal As New SolidBrush(mNumNormal)
                        g.DrawString(i.ToString, fnt, brNormal, 5, ChF * Ind)
                    End Using
                End If
                Ind = Ind + 1
            End If
        Next
        mText.Focus()
    End Sub


    ''' <summary>
    ''' Line height is the Y step between character 0 and the first character found on another line:
    ''' a first line at 1 and a second at 16 give 15. With no lines, it falls back to the font's
    ''' measured height.
    ''' </summary>
    Private Function GetHeight(ByVal g As System.Drawing.Graphics) As Single
        Dim ptO As Point
        Dim pt As Point
        If mText.Lines.Length > 0 Then
            ptO.Y = mText.GetPositionFromCharIndex(0).Y
            pt.Y = ptO.Y
            Dim i As Integer = 1
            Do While pt.Y - ptO.Y = 0
                pt.Y = mText.GetPositionFromCharIndex(i).Y
                i = i + 1
            Loop
            Return pt.Y - ptO.Y
        Else
            Dim sz As SizeF
            sz = g.MeasureString("Test", mFont)
            Return sz.Height
        End If

    End Function
    ''' <summary>
    ''' Each of mFonc and mListe is hidden in its own Try, so a failure on one, as while it is
    ''' Nothing, does not stop the rest.
    ''' </summary>
    Public Sub CacheAide()
        Try
            mFonc.Visible = False
        Catch ex As Exception

        End Try
        Try
            mListe.Visible = False
        Catch ex As Exception

        End Try

        mToolLV.Visible = False
        mToolFonc.Visible = False
    End Sub
    ''' <summary>
    ''' Shows only mFonc and mListe; the completion list and the tooltips are left as they are.
    ''' </summary>
    Public Sub AfficheAide()

        Try
            mFonc.Visible = True
        Catch ex As Exception

        End Try
        Try
            mListe.Visible = True
        Catch ex As Exception

        End Try

    End Sub
#End Region
End Class
