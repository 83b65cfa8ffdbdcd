' Drives a code editor built on a RichTextBox (mText) and a line-number PictureBox (mNum) for a
' block language of Proc, Tab, Matrix and Classe sections plus % macros. Key and text events pass
' the caret position to the MyLignes instance, which rewrites and colours statements. LookForProc
' scans the ';'-ended statements backwards to set the shared context fields WhereAreWe,
' ProcEnCours, OptionEnCours and ArgumentEnCours. IsListe reads that context to fill the
' completion list mToolLV, and SetToolLVText writes the chosen item back into the text. The RTF
' property must be assigned before any method that touches mText runs.
#Region "Imports"

Imports Selrazo.Config.Symboles
Imports Selrazo.Config.MyEditeurFonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Configuration
Imports Selrazo.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Drawing.Printing
Imports System.Windows.Forms

#End Region

Public Class ClasseEDITEUR
#Region "Declaration"

    ''' <summary>
    ''' Win32 SendMessage import; the message constants below are the ids meant for its Msg argument
    ''' (scroll position, redraw and event mask of the rich edit control).
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal Msg As Int32, ByVal wParam As Int32, ByRef lParam As IntPtr) As IntPtr

    'Déclaration de constantes utiles pour le message d'autorisation 
    'de modification et de rafraichissement du controle RichTextBox correspondant 
    Private Const WM_USER As Int32 = &H400&
    Private Const EM_GETSCROLLPOS As Int32 = WM_USER + 221
    Private Const EM_SETSCROLLPOS As Int32 = WM_USER + 222
    Private Const WM_SETREDRAW As Int32 = &HB
    Private Const EM_GETEVENTMASK As Int32 = WM_USER + 59
    Private Const EM_SETEVENTMASK As Int32 = WM_USER + 69

    ''' <summary>
    ''' Line model of the text: InitLignes, AddLigne, ArrowMoveOnly and BackOrDelMoveOnly rewrite
    ''' and colour the text handed to them, and GetNumLigne and the indexer give the per-line text
    ''' and block context used by the hover help.
    ''' </summary>
    Private Lignes As New MyLignes
    ''' <summary>
    ''' Completion buffers refilled by IsListe: oFonc1 holds the item names and oDefFonc1 the symbol
    ''' drawn beside each. When they are filled by the RenvoiTab methods, slot 0 stays empty and the
    ''' items start at index 1.
    ''' </summary>
    Private oFonc1() As String
    Private oDefFonc1() As String
    Private oTypFonc1() As String
    Private oDescFonc1() As String
    Private oFonc2() As String
    Private oDefFonc2() As String
    Private oTypFonc2() As String
    Private oDescFonc2() As String

    'Langage Tableau 
    Private Lang() As String
    ''' <summary>
    ''' Keyword tables filled by Initialisation; each is used from index 1 upward, with slot 0 left
    ''' as Nothing.
    ''' </summary>
    Private Operateur() As String
    Private Base() As String
    Private MacroLang() As String
    Private MacroFonc() As String

    ''' <summary>
    ''' Source text that RenvoiLigne copies before it strips the comment characters.
    ''' </summary>
    Private Texte As String
    ''' <summary>
    ''' Statement terminator as it appears at a line end in the control's text (';' then LF);
    ''' IsListe and RenvoiLigne look for it to find where the current line starts.
    ''' </summary>
    Private ListeNewLine As String
    Private ContinuLine As String
    ''' <summary>
    ''' Block the caret is in, as LookForProc sets it: "INPROC", "INTAB", "INMATRIX", "INCLASSE", or
    ''' Nothing outside any block. ProcEnCours, OptionEnCours and ArgumentEnCours narrow it to the
    ''' upper-cased procedure, option and argument names.
    ''' </summary>
    Private WhereAreWe As String
    Private ProcEnCours As String
    Private OptionEnCours As String
    Private ArgumentEnCours As String
    ''' <summary>
    ''' Offsets for the first-word mode of ReplaceCase, which cuts the statement at PosPremMot -
    ''' IndiceLineStart; RenvoiLigne sets IndiceLineStart.
    ''' </summary>
    Private IndiceLineStart As Integer
    Private PosPremMot As Integer
    Private Fin As Integer
    Private DebPrev As Integer
    Private FinPrev As Integer
    ''' <summary>
    ''' Nesting counters that LookForProc rebuilds on each call while it scans statements backwards:
    ''' a closing keyword subtracts and its opening keyword adds, so a finished block nets to zero.
    ''' </summary>
    Private NiveauFor As Integer
    Private NiveauIf As Integer
    Private NiveauSelect As Integer
    Private NiveauWhile As Integer
    Private OpenP As Integer
    Private CloseP As Integer
    Private ParmFor() As String
    Private ParmIF() As String

    'Colorisation
    Private ColTabProc As Config.FontCONFIG
    Private ColProcédure As Config.FontCONFIG
    Private ColMath As Config.FontCONFIG
    Private ColCode As Config.FontCONFIG
    Private ColOp As Config.FontCONFIG
    Private ColLogique As Config.FontCONFIG
    Private ColOper As Config.FontCONFIG
    Private ColChaine As Config.FontCONFIG
    Private ColCommentaires As Config.FontCONFIG
    Private ColMacro As Config.FontCONFIG
    Private ColMacroFonc As Config.FontCONFIG
    Private ColNormale As Config.FontCONFIG
    Private ColBackGround As Drawing.Color

    'Numéros 
    Private mNumBack As Drawing.Color
    Private mNumSel As Drawing.Color
    Private mNumNormal As Drawing.Color
    Private mIsNumber As Boolean


    Private IsNewLine As Boolean
    ''' <summary>
    ''' While True, mText_TextChanged returns at once. The editor sets it around its own rewrites,
    ''' and callers can set it through Lock, so a rewrite does not start the new-line handling
    ''' again.
    ''' </summary>
    Private IsChangePGMEDIT As Boolean
    Private IsAbbr As Boolean
    Private InQ() As Boolean
    Private InCom() As Boolean
    'La ligne InCom indique si on se trouve dans un commentaire ou hors Commentaire
    'si ce n'est pas un commentaire InCom=False
    Private IsProcedure As Boolean
    ''' <summary>
    ''' Record which kind of list IsListe last opened; SetToolLVText reads them to decide what text
    ''' the chosen item replaces and what it appends.
    ''' </summary>
    Private IsProcedureOption As Boolean
    Private IsOptionArgument As Boolean
    Private IsMacroFonc As Boolean
    Private IsTabFunction As Boolean
    Private IsMatFunction As Boolean
    Private Combo() As String
    Private IndiceAbb As Integer
    Private MaxNum As Integer
    Private mFont As Font
    ''' <summary>
    ''' These two are only hidden, shown or disposed here; CacheListe and CacheAide cope with them
    ''' being Nothing.
    ''' </summary>
    Private mListe As Liste_Editeur
    Private mFonc As Liste_FoncParm

    ''' <summary>
    ''' Floating helpers: mToolLV is the completion list, mToolFonc the parameter tip of a Tab
    ''' function, and mToolDesc the hover description of procedures, options, arguments, macros and
    ''' functions.
    ''' </summary>
    Friend mToolLV As MyListBoxToolTip
    Friend mToolFonc As MyEditorFoncToolTip
    Friend mToolDesc As MyDescProcToolTip
    Public WithEvents mText As RichTextBox
    Public WithEvents mNum As PictureBox
    ''' <summary>
    ''' RTF snapshots of the whole text: mText_KeyDown, Copy, Paste and Cut push onto mUndo before a
    ''' change, and Undo and Redo move the last snapshot from one stack to the other.
    ''' </summary>
    Private mUndo As New CollectionUndoRedoRTF
    Private mRedo As New CollectionUndoRedoRTF

    Private mSelectedRTF As String
    ''' <summary>
    ''' True while the drag started in mText_MouseDown runs: EditeurControl_old takes its drop as a move
    ''' within the text, any other drop as coming from outside.
    ''' </summary>
    Friend DragInterne As Boolean

    ''' <summary>
    ''' Characters that end a word for the word scanners (FirstMot, LastWordSel, SuiteWordSel,
    ''' LastWordFonc) and that may come before a function name in ReplaceFonc.
    ''' </summary>
    Public Const ListeCharSpe As String = ControlChars.Lf & ControlChars.Cr & ";+-*/^=() "
    Public Const ListeMathChar As String = "+-*/^()=<> "

    ''' <summary>
    ''' True while the configuration is being saved, or when a caller sets it through
    ''' IsConfigAlReadySaved; ReInitOptions then does not call MyCONFIG.Save.
    ''' </summary>
    Private mIsSaved As Boolean

    ''' <summary>
    ''' The editing aids (TextChanged handling, colouring, key handling) run only while this is
    ''' True; Lignes also receives the flag on each call.
    ''' </summary>
    Public IsActive As Boolean

#End Region

#Region "Events"
    ''' <summary>
    ''' Submit is raised on F8, MyMouseUp after each mouse-up in the text, and TextChanged from
    ''' mText_TextChanged.
    ''' </summary>
    Public Event Submit()
    Public Event LigneChange()
    Public Event MyMouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
    Public Event DoDragDrop()
    Public Event TextChanged()
#End Region

#Region "Initialisations"
    ''' <summary>
    ''' mIsSaved is held True around the first ReInitOptions so that creating an editor does not
    ''' save the configuration. mText is still Nothing here, so the Font assignment inside
    ''' ReInitOptions fails, and its Catch keeps the font in mFont only; the RTF setter applies it
    ''' later.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        IsActive = False
        Initialisation()
        mIsSaved = True
        ReInitOptions()
        mIsSaved = False
        ' The completion list keeps its highlighted item visible when it loses focus, and a
        ' double-click on an item inserts it the same way Tab does.
        mToolLV = New MyListBoxToolTip()
        mToolLV.HideSelection = False
        AddHandler mToolLV.DoubleClick, AddressOf MyListBoxToolTip_DoubleClick
        mToolDesc = New MyDescProcToolTip
        mToolFonc = New MyEditorFoncToolTip
        mToolFonc.BorderStyle = BorderStyle.None

        mToolLV.Visible = False
        mToolFonc.Visible = False
        mToolDesc.Visible = False

    End Sub

    Private Sub MyListBoxToolTip_DoubleClick(sender As Object, e As System.EventArgs)
        SetToolLVText()
    End Sub

    ''' <summary>
    ''' Writes the focused item of mToolLV into the text, in the form chosen by the flags IsListe
    ''' left. A procedure gets a whole Proc ... Finproc; skeleton. An option or an argument replaces
    ''' the partial word around the caret and adds a space. A macro replaces the word back to its
    ''' '%' and adds "()".
    ''' </summary>
    Private Sub SetToolLVText()

        Dim ItemText As String = mToolLV.FocusedItem.Text
        Dim DebutMot As String
        Dim FinMot As String
        Dim DebMot As Integer

        If IsProcedure Then
            DebutMot = LastWordSel()
            FinMot = SuiteWordSel()

            ' Mid is 1-based, so this reads the five characters just before the caret. When they
            ' are "PROC ", nothing of the name has been typed yet, and the block goes in at the
            ' caret.
            If UCase(Mid(mText.Text, mText.SelectionStart - 4, 5)) = "PROC " Then
                DebMot = mText.SelectionStart - 4
                mText.SelectionLength = 0
                Dim NewText As String = ItemText & ";" & vbCrLf & "  " & vbCrLf & "Finproc;" & vbCrLf
                mText.SelectedText = NewText
                ' Steps the caret back 10 characters from the end of the inserted block, which
                ' puts it ahead of the Finproc; line, inside the new procedure body. InitLignes
                ' then reparses from where the block starts.
                mText.SelectionStart -= 10
                Lignes.InitLignes(DebMot, mText.Text, IsActive)
            Else

                ' Selects the partial name on both sides of the caret (LastWordSel before it,
                ' SuiteWordSel after it) so the inserted block replaces it whole.
                mText.SelectionStart -= Len(DebutMot)
                DebMot = mText.SelectionStart
                mText.SelectionLength = Len(DebutMot) + Len(FinMot)
                Dim NewText As String = ItemText & ";" & vbCrLf & "  " & vbCrLf & "Finproc;" & vbCrLf
                mText.SelectedText = NewText

                mText.SelectionStart -= 10
                Lignes.InitLignes(DebMot, mText.Text, IsActive)
            End If
        ElseIf IsProcedureOption Then

            DebutMot = LastWordSel()
            FinMot = SuiteWordSel()
            mText.SelectionStart -= Len(DebutMot)
            mText.SelectionLength = Len(DebutMot) + Len(FinMot)
            mText.SelectedText = ItemText & " "
        ElseIf IsOptionArgument Then
            DebutMot = LastWordSel()
            FinMot = SuiteWordSel()
            mText.SelectionStart -= Len(DebutMot)
            mText.SelectionLength = Len(DebutMot) + Len(FinMot)
            mText.SelectedText = ItemText & " "
        ElseIf IsMacroFonc Then
            ' LastWordMacro keeps the '%', so the selection reaches back over it and the item,
            ' which starts with its own '%', does not double it.
            DebutMot = LastWordMacro()
            FinMot = SuiteWordSel()
            mText.SelectionStart -= Len(DebutMot)
            mText.SelectionLength = Len(DebutMot)
            mText.SelectedText = ItemText & "()"
            FinMot = mText.Text
        End If
        mToolLV.Visible = False

    End Sub

    ''' <summary>
    ''' Copies the colours, line-number settings and font from the CONFIG.EDITEUR section into the
    ''' fields and has Lignes reread its own options. It then saves the configuration unless
    ''' mIsSaved says a save is already under way.
    ''' </summary>
    Public Sub ReInitOptions()
        ColTabProc = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.TabProc
        ColProcédure = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Procédure
        ColMath = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Math
        ColCode = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Code
        ColOp = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.OptionsProc
        ColLogique = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Logique
        ColOper = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Operateur
        ColChaine = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Chaine
        ColCommentaires = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Commentaires
        ColMacro = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Macro
        ColMacroFonc = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.MacroFonc
        ColNormale = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NORMALE
        ColBackGround = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.BackColor

        mNumBack = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberBackColor
        mNumSel = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberSelected
        mNumNormal = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.NumberNormal
        mIsNumber = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.IsNumber

        ' The Font setter needs mText; when mText is not yet set, the font is kept only in mFont.
        Try
            Font = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Font
        Catch ex As Exception
            mFont = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Font
        End Try


        Lignes.ReInitOptions()

        ' mIsSaved reads True for as long as Save runs, so a ReInitOptions reached during Save
        ' skips saving.
        If Not mIsSaved Then
            mIsSaved = True
            MyCONFIG.Save()
            mIsSaved = False
        End If

    End Sub

    ''' <summary>
    ''' Fills the keyword tables used by FormatCase and resets the block context. Each table is
    ''' sized one above its count and filled from index 1, so the loops over them run 1 To UBound.
    ''' </summary>
    Public Sub Initialisation()
        'Le langage le Tableau


        ReDim Base(21)
        Base(1) = "Proc"
        Base(2) = "Tab"
        Base(3) = "Fintab"
        Base(4) = "Finproc"
        Base(5) = "Ouvre"
        Base(6) = "Length"
        Base(7) = "Stock"
        Base(8) = "MacVar"
        Base(9) = "Keep"
        Base(10) = "Drop"
        Base(11) = "Format"
        Base(12) = "Join"
        Base(13) = "By"

        Base(14) = "Matrix"
        Base(15) = "FinMatrix"
        Base(16) = "TabInMat"
        Base(17) = "MatInTab"

        Base(18) = "Dim"
        Base(19) = "Delete"
        Base(20) = "Retain"
        Base(21) = "Label"


        'Macro Langage
        ReDim MacroLang(16)
        MacroLang(1) = "%Sub"
        MacroLang(2) = "%If"
        MacroLang(3) = "%ElseIf"
        MacroLang(4) = "%Else"
        MacroLang(5) = "%EndIf"
        MacroLang(6) = "%For"
        MacroLang(7) = "%To"
        MacroLang(8) = "%Next"
        MacroLang(9) = "%Step"
        MacroLang(10) = "%FinSub"
        MacroLang(11) = "%While"
        MacroLang(12) = "%Wend"
        MacroLang(13) = "%Let"
        MacroLang(14) = "%Inclu"
        MacroLang(15) = "%Out"
        MacroLang(16) = "%Then"

        ReDim MacroFonc(6)
        MacroFonc(1) = "%NObs"
        MacroFonc(2) = "%NVars"
        MacroFonc(3) = "%Existe"
        MacroFonc(4) = "%DirExiste"
        MacroFonc(5) = "%InputBox"
        MacroFonc(6) = "%FreeFile"

        ReDim Lang(14)
        Lang(1) = "To"
        Lang(2) = "For"
        Lang(3) = "Next"
        Lang(4) = "If"
        Lang(5) = "Then"
        Lang(6) = "Else"
        Lang(7) = "ElseIf"
        Lang(8) = "EndIf"
        Lang(9) = "While"
        Lang(10) = "Wend"
        Lang(11) = "Step"
        Lang(12) = "Select"
        Lang(13) = "Case"
        Lang(14) = "EndSelect"


        ReDim Operateur(15)
        Operateur(1) = "And"
        Operateur(2) = "Or"
        Operateur(3) = "Not"
        Operateur(4) = "eq"
        Operateur(5) = "ne"
        Operateur(6) = "lt"
        Operateur(7) = "gt"
        Operateur(8) = "le"
        Operateur(9) = "ge"
        Operateur(10) = "="
        Operateur(11) = "<>"
        Operateur(12) = "<"
        Operateur(13) = ">"
        Operateur(14) = "<="
        Operateur(15) = ">="


        ' ListeNewLine is ';' followed by LF; ContinuLine is a space, an underscore and LF.
        ListeNewLine = ";" & vbLf
        ContinuLine = " _" & vbLf
        WhereAreWe = Nothing
        ProcEnCours = Nothing
    End Sub
#End Region

#Region "Record"

    ''' <summary>
    ''' Attaching the control also hands it to Lignes and applies the configured background colour,
    ''' normal text colour and font. Assign it before calling any method that reads mText.
    ''' </summary>
    Public Property RTF() As RichTextBox
        Get
            Return mText
        End Get
        Set(ByVal value As RichTextBox)
            mText = value
            Lignes.SetRTOri(mText)
            mText.BackColor = ColBackGround
            mText.ForeColor = ColNormale.Couleur
            ' The text takes the editor font that the constructor could not give it, so coloured
            ' words and the rest share one line height (Mono draws mixed heights apart).
            mText.Font = mFont
        End Set
    End Property

    Public Property Num() As PictureBox
        Get
            Return mNum
        End Get
        Set(ByVal value As PictureBox)
            mNum = value
        End Set
    End Property

    ''' <summary>
    ''' True stops mText_TextChanged from reacting, so a caller can load or replace the text without
    ''' starting the new-line processing.
    ''' </summary>
    Public WriteOnly Property Lock() As Boolean
        Set(ByVal value As Boolean)
            IsChangePGMEDIT = value
        End Set
    End Property

    ''' <summary>
    ''' True tells ReInitOptions that the configuration is already saved, so it does not call
    ''' MyCONFIG.Save.
    ''' </summary>
    Public Property IsConfigAlReadySaved() As Boolean
        Set(ByVal value As Boolean)
            mIsSaved = value
        End Set
        Get
            Return mIsSaved
        End Get
    End Property

    ''' <summary>
    ''' The setter sets the control font and selects all the text to give every run that font. It
    ''' then collapses the selection back at the old caret and sets the font there too, so new
    ''' typing uses it. It requires mText.
    ''' </summary>
    Public Property Font As Font
        Get
            Return mFont
        End Get
        Set(value As Font)
            Dim Deb As Integer
            Deb = mText.SelectionStart
            mFont = value
            mText.Font = mFont
            mText.SelectAll()
            mText.SelectionFont = mFont
            mText.SelectionStart = Deb
            mText.SelectionLength = 0
            mText.SelectionFont = mFont
        End Set
    End Property

#End Region

#Region "Fonctions Components"

    Public Function RenvoiLigne(ByVal SelStart As Integer) As String
        Dim P1 As Integer
        Dim Longueur As Integer
        Dim Temp As New StringBuilder, Txt As New StringBuilder
        Dim XT As Integer
        Dim T1 As String
        Dim L As Integer
        Dim TempLine As String

        Txt.Append(Texte)
        InCommentTab(mText.Text, InCom, "/*", "*/")

        ' The removal walks from the high index to the low one, so each Remove leaves the lower
        ' positions still to be checked where they were. SelStart shrinks by one for each removed
        ' character.
        For L = SelStart To 0 Step -1
            If InCom(L) Then
                Txt.Remove(L, 1)
                SelStart -= 1
            End If
        Next

        P1 = SelStart - 1
        If P1 <= 0 Then Return Nothing

        T1 = Txt.ToString

        Temp.Append(Mid(T1, P1, 1))

        ' Prepends earlier characters until the two characters before P1 are ListeNewLine or P1
        ' falls to 2. The first character collected is the line-break side of that boundary, and
        ' it is dropped after the loop.
        While P1 > 2 And Not (Mid(T1, P1 - 1, 2) = ListeNewLine)
            P1 -= 1
            Temp.Insert(0, Mid(T1, P1, 1))
            TempLine = Temp.ToString
        End While

        XT = NbCharComment(mText.SelectionStart)

        Temp.Remove(0, 1)

        ' When the scan reached the start of the text, the first two characters are put back and
        ' the statement counts as starting at offset 0 plus the comment count.
        If P1 = 2 Then
            Temp.Insert(0, Mid(T1, 1, 2))
            IndiceLineStart = 0 + XT
        Else
            IndiceLineStart = P1 + XT
        End If

        Return Temp.ToString
    End Function

    ''' <summary>
    ''' Returns the statement the caret is in: the text before SelStart, with CR and LF removed,
    ''' split on ';', last piece. Just after a ';' the last piece is empty, so the statement before
    ''' it is returned. Example: "Tab A;" with SelStart 6 gives "Tab A"; "Tab A;" &amp; LF &amp;
    ''' "Keep X" with the caret at the end gives "Keep X". Returns Nothing when SelStart is 0 or
    ''' less.
    ''' </summary>
    Public Function RenvoiLigneEnCours(ByVal SelStart As Integer) As String
        Dim Temp As New StringBuilder, Vals As String
        Dim T1() As String
        Temp.Append(mText.Text)
        If SelStart <= 0 Then Return Nothing
        Vals = Mid(Temp.ToString, 1, SelStart)
        Vals = Vals.Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "")
        T1 = Vals.Split(";"c)
        If UBound(T1) = 0 Then Return T1(0)
        If UBound(T1) = -1 Then Return Nothing

        If T1(UBound(T1)) = "" Then
            Return T1(UBound(T1) - 1)
        Else
            Return T1(UBound(T1))
        End If

    End Function

    ''' <summary>
    ''' Tidies a block of lines. Each line keeps its leading indent (Pos - 1 from FirstPos) and its
    ''' rest goes through NettoyeCode, and leading empty lines are kept. Spaces just before an LF
    ''' are removed first; in the multi-line case a single space is put back before every LF at the
    ''' end. Returns Nothing for empty input.
    ''' </summary>
    Public Function FormatLigne(ByVal St As String) As String
        Dim Pos As Integer
        Dim StDeb As Integer
        Dim StEnd As Integer
        Dim StNext As Integer
        Dim Temp As New StringBuilder
        Dim StTemp As String

        St = ReplaceChaine(St, " " & ControlChars.Lf, ControlChars.Lf)

        ' ReplaceChaine runs first, so the empty check applies to its result.
        If St = Nothing Then Return Nothing

        'trouve la première ligne
        StDeb = InStr(1, St, ControlChars.Lf)

        'S'il y a une seule ligne
        If StDeb = 0 Then
            Pos = FirstPos(St)
            Temp.Append(Space(Pos - 1))
            Temp.Append(NettoyeCode(Mid(St, Pos, Len(St) - Pos + 1)))
            Return Temp.ToString
        Else
            'S'il y a plusieurs lignes
            'S'il y a des Crlf en début de ligne
            If StDeb = 1 Or StDeb = 2 Then
                ' Copies the run of LFs at the very start unchanged; StEnd ends on the last of
                ' them, so the first real line is cut from just after it.
                While InStr(StDeb, St, ControlChars.Lf) = StDeb
                    Temp.Append(ControlChars.Lf)
                    StEnd = StDeb
                    StDeb += 1
                End While
                StDeb = InStr(StDeb, St, ControlChars.Lf)
                If StDeb = 0 Then
                    Pos = FirstPos(Mid(St, StEnd + 1))
                    Temp.Append(Space(Pos - 1))
                    Temp.Append(NettoyeCode(Mid(St, StEnd + Pos)))
                    Return Temp.ToString
                End If
            End If

            ' Each pass cuts the line between the previous LF (StEnd) and the next one (StDeb),
            ' re-indents and cleans it, then moves both markers on. The text after the last LF is
            ' handled after the loop.
            While (StDeb > 0)
                If Temp.Length > 0 And Not Temp.ToString = ControlChars.Lf Then
                    Pos = FirstPos(Mid(St, StEnd + 1, StDeb - StEnd - 1))
                    StTemp = NettoyeCode(Mid(St, StEnd + Pos, StDeb - Pos - StEnd))
                Else
                    Pos = FirstPos(St)
                    StTemp = NettoyeCode(Mid(St, Pos, StDeb - Pos))
                End If
                StNext = InStr(StDeb + 1, St, ControlChars.Lf)
                Temp.Append(Space(Pos - 1))
                Temp.Append(StTemp)
                Temp.Append(ControlChars.Lf)
                StEnd = StDeb
                StDeb = StNext
            End While

            Pos = FirstPos(Mid(St, StEnd + 1))

            Temp.Append(Space(Pos - 1))
            Temp.Append(NettoyeCode(Mid(St, StEnd + Pos)))

            Temp.Replace(vbLf, " " & vbLf)

            Return Temp.ToString

        End If

    End Function

    Private Function NbCharComment(ByRef SelStart As Integer) As Integer

        Dim Temp As New StringBuilder
        Dim I As Integer
        Dim NbComment As Integer
        Dim InComs() As Boolean


        Temp.Append(mText.Text)
        InCommentTab(mText.Text, InComs, "/*", "*/")

        For I = SelStart To 0 Step -1
            If InComs(I) Then NbComment += 1
        Next

        Return NbComment

    End Function

    ''' <summary>
    ''' Finds the block, procedure, option and enumerated argument at the caret. It splits the text
    ''' before SelStart on ';' and reads statements from the last one back to the first keyword that
    ''' decides. Proc sets INPROC and takes the option and argument from the statement being typed.
    ''' Tab, Matrix and Classe set their block and clear the procedure fields, and a Fin...
    ''' statement clears everything. When no statement decides, the fields keep their previous
    ''' values. SelStart 0 clears them all.
    ''' </summary>
    Public Sub LookForProc(ByVal SelStart As Integer)

        Dim X As Integer
        Dim StworkM As String
        Dim Stwork As String
        Dim StMain() As String
        Dim Ppos As Integer
        Dim DebutLigne As String
        Dim UneProc As Config.MyProc
        Dim Opt As Config.MyOption
        Dim NumArg As Integer
        Dim Mot1 As String
        Dim Mot2 As String
        Dim Temp As StringBuilder = New StringBuilder
        Dim Vals As String

        NiveauFor = 0
        NiveauIf = 0
        NiveauWhile = 0

        Ppos = SelStart
        Temp.Append(mText.Text)
        If SelStart = 0 Then
            WhereAreWe = Nothing
            ProcEnCours = Nothing
            OptionEnCours = Nothing
            ArgumentEnCours = Nothing
            Exit Sub
        End If
        Vals = Temp.ToString.Substring(0, Ppos)
        StMain = Vals.Split(";"c)

        ' The last piece is the statement still being typed. It is dropped unless it begins with a
        ' CR LF pair, so the backward scan starts at the last completed statement.
        If UBound(StMain) > 0 Then
            If InStr(1, StMain(UBound(StMain)), ControlChars.NewLine) = 1 Then DebutLigne = Mid(StMain(UBound(StMain)), 2)
            If DebutLigne = Nothing Then ReDim Preserve StMain(UBound(StMain) - 1)
        End If

        If UBound(StMain) >= 0 Then
            For X = UBound(StMain) To 0 Step -1
                ' Line breaks and underscores are removed before the first word is read, so a
                ' statement continued over several lines is judged by its joined text.
                StworkM = StMain(X).Replace(ControlChars.Lf, "").Replace(ControlChars.Cr, "").Replace("_", Nothing)
                Stwork = FirstMot(StworkM)
                Select Case Stwork.ToUpper
                    Case "PROC"
                        WhereAreWe = "INPROC"
                        ProcEnCours = WhichProc(StworkM.Trim)
                        ' The procedure comes from the Proc statement, but the option is the first
                        ' word of the statement at the caret.
                        StworkM = RenvoiLigneEnCours(SelStart)
                        Stwork = FirstMot(StworkM)
                        If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then Exit For
                        UneProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)
                        If UneProc.OptionExist(Stwork) Then
                            OptionEnCours = Stwork.ToUpper
                            ArgumentEnCours = Nothing
                            Opt = UneProc(Stwork)
                            If Opt.IsAvecArguments Then
                                'Récupération du nom du dernier Argument saisi
                                Mot2 = LastWordSel(SelStart)
                                ' LastEgal gives the 1-based position of the last '=' before the
                                ' caret, or 0. The argument name is read before that '=' only
                                ' while the caret is within Mot2.Length + 2 characters of it.
                                ' Example, taking "TYPE = AB" as the whole text with the caret
                                ' after AB: '=' is at 6 and the caret at 9; 9 - 6 = 3 is below 2 +
                                ' 3, and LastWordSel(4) gives "TYPE".
                                NumArg = CInt(LastEgal(SelStart))
                                If (SelStart - NumArg) < (Mot2.Length + 3) Then
                                    Mot1 = LastWordSel(NumArg - 2)
                                End If
                                If Opt.Args.ArgExist(Mot1) Then
                                    With Opt.Args(Mot1)
                                        ' ArgumentEnCours is set only for an argument whose values
                                        ' come from an enumeration type or a list, since only
                                        ' those have values for IsListe to show.
                                        If .EnumType IsNot Nothing Or .EnumListe <> "" Then
                                            ArgumentEnCours = Mot1.ToUpper
                                        End If
                                    End With
                                End If
                            End If
                        Else
                            OptionEnCours = Nothing
                        End If
                        Exit For
                    Case "TAB"
                        WhereAreWe = "INTAB"
                        ProcEnCours = Nothing
                        OptionEnCours = Nothing
                        ArgumentEnCours = Nothing
                        Exit For
                    Case "MATRIX"
                        WhereAreWe = "INMATRIX"
                        ProcEnCours = Nothing
                        OptionEnCours = Nothing
                        ArgumentEnCours = Nothing
                        Exit For
                    Case "CLASSE"
                        WhereAreWe = "INCLASSE"
                        ProcEnCours = Nothing
                        OptionEnCours = Nothing
                        ArgumentEnCours = Nothing
                        Exit For
                    ' A Fin... statement clears the context only when the For and If counters,
                    ' built from the statements after it, are both zero.
                    Case "FINPROC", "FINTAB", "FINMATRIX", "FINCLASSE"
                        If (NiveauFor = 0 And NiveauIf = 0) Then
                            WhereAreWe = Nothing
                            ProcEnCours = Nothing
                            OptionEnCours = Nothing
                            ArgumentEnCours = Nothing
                        End If
                        Exit For
                    Case Else
                        ' Only statements before the last one count toward nesting; the While and
                        ' Select counters change but are not checked here.
                        If X < UBound(StMain) Then
                            Select Case Stwork.ToUpper
                                Case "WHILE"
                                    NiveauWhile += 1
                                Case "WEND"
                                    NiveauWhile -= 1
                                Case "FOR"
                                    NiveauFor += 1
                                Case "NEXT"
                                    NiveauFor -= 1
                                Case "IF"
                                    NiveauIf += 1
                                Case "ENDIF"
                                    NiveauIf -= 1
                                Case "SELECT"
                                    NiveauSelect += 1
                                Case "ENDSELECT"
                                    NiveauSelect -= 1
                            End Select
                        End If
                End Select
            Next
        Else
            WhereAreWe = Nothing
            ProcEnCours = Nothing
            OptionEnCours = Nothing
            ArgumentEnCours = Nothing
        End If
    End Sub

#End Region

#Region "Fonctions Internes Traitement des codes"

    ''' <summary>
    ''' Rewrites the keywords of a statement in their canonical casing. The % macro keywords and
    ''' functions are handled everywhere. Then comes the set for the block in WhereAreWe: table
    ''' keywords and functions, procedure and option names, matrix keywords and functions, or
    ''' Classe. Outside any block it handles the Fin... words, Lib and Journal. ReplaceCase handles
    ''' whole space-separated words and ReplaceFonc handles names followed by '('.
    ''' </summary>
    Public Function FormatCase(ByVal St As String) As String
        Dim I As Integer
        Dim TabFonc As Config.MyTabFonc



        'On met en Majuscule les fonctions 'MacroLang'
        For I = 1 To UBound(MacroLang)
            ' The lower-case form is only the search word; ReplaceCase compares ignoring case, so
            ' any casing of a keyword becomes the table's form.
            St = ReplaceCase(St, LCase(MacroLang(I)), MacroLang(I))
        Next
        For I = 1 To UBound(MacroFonc)
            St = ReplaceFonc(St, MacroFonc(I).ToLower & "(", MacroFonc(I) & "(")
        Next

        For Each Monkvp As KeyValuePair(Of String, Config.Configuration.MySubRoutine) In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
            ' The search string and the replacement are the same. ReplaceFonc matches ignoring
            ' case, so this brings any typed casing of a configured macro name to its declared
            ' form.
            St = ReplaceFonc(St, "%" & Monkvp.Value.NomDeLaSubroutine & "(", "%" & Monkvp.Value.NomDeLaSubroutine & "(")
        Next

        If WhereAreWe = "INTAB" Then
            ' The True flag limits the change to the first word of the statement (see
            ' ReplaceCase). Words passed without it, such as "to" or "then", are changed wherever
            ' they stand.
            St = ReplaceCase(St, "tab", "Tab", True)
            St = ReplaceCase(St, "where", "Where")
            St = ReplaceCase(St, "rename", "Rename")
            St = ReplaceCase(St, "keep", "Keep")
            St = ReplaceCase(St, "drop", "Drop")

            St = ReplaceCase(St, "for", "For", True)
            St = ReplaceCase(St, "next", "Next", True)
            St = ReplaceCase(St, "to", "To")
            St = ReplaceCase(St, "step", "Step")


            St = ReplaceCase(St, "if", "If", True)
            St = ReplaceCase(St, "While", "While", True)
            St = ReplaceFonc(St, "and", "And")
            St = ReplaceFonc(St, "or", "Or")
            St = ReplaceFonc(St, "in", "In")
            St = ReplaceCase(St, "then", "Then")

            St = ReplaceCase(St, "else", "Else", True)
            St = ReplaceCase(St, "elseif", "ElseIf", True)
            St = ReplaceCase(St, "endif", "EndIf", True)
            St = ReplaceCase(St, "select", "Select", True)
            St = ReplaceCase(St, " case", " Case", True)
            St = ReplaceCase(St, ControlChars.NewLine & "case", ControlChars.NewLine & "Case", True)
            St = ReplaceCase(St, "endselect", "EndSelect", True)
            St = ReplaceCase(St, "wend", "Wend", True)

            St = ReplaceCase(St, "ouvre", "Ouvre", True)
            St = ReplaceCase(St, "length", "Length", True)
            St = ReplaceCase(St, "retain", "Retain", True)
            St = ReplaceCase(St, "stock", "Stock", True)
            St = ReplaceCase(St, "delete", "Delete", True)

            St = ReplaceCase(St, "fullmerge", "FullMerge", True)
            St = ReplaceCase(St, "rightmerge", "RightMerge", True)
            St = ReplaceCase(St, "leftmerge", "LeftMerge", True)
            St = ReplaceCase(St, "innermerge", "InnerMerge", True)

            St = ReplaceCase(St, "fulljoin", "FullJoin", True)
            St = ReplaceCase(St, "rightjoin", "RightJoin", True)
            St = ReplaceCase(St, "leftjoin", "LeftJoin", True)
            St = ReplaceCase(St, "innerjoin", "InnerJoin", True)

            St = ReplaceCase(St, "by", "By", True)
            St = ReplaceCase(St, "format", "Format", True)
            St = ReplaceCase(St, "macvar", "MacVar", True)

            St = ReplaceCase(St, "keep", "Keep")
            St = ReplaceCase(St, "drop", "Drop")
            St = ReplaceCase(St, "where", "Where")
            St = ReplaceCase(St, "rename", "Rename")

            For Each de As DictionaryEntry In TabFonctions
                TabFonc = de.Value
                St = ReplaceFonc(St, TabFonc.NomDeLaFonctionAvecParenthese, TabFonc.NomDeLaFonctionAvecParenthese)
            Next

        ElseIf WhereAreWe = "INPROC" Then
            St = ReplaceCase(St, "proc", "Proc", True)

            Dim Proc As Config.MyProcs = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs
            For I = 0 To Proc.Count - 1
                St = ReplaceCase(St, Proc(I).NomProc, Proc(I).NomProc)
            Next

            If Proc.ProcExist(ProcEnCours) Then
                Dim Process As Config.MyProc = Proc(ProcEnCours)
                ' For the SQL procedure, each '*' is padded with spaces before the option names
                ' are cased.
                If ProcEnCours = "SQL" Then
                    St = Replace(St, "*", " * ")
                End If


                For I = 0 To Process.Count - 1
                    St = ReplaceCase(St, Process(I).NomAvecCasse, Process(I).NomAvecCasse, True)
                Next
            End If
        ElseIf WhereAreWe = "INMATRIX" Then
            'Par définition une matrix ne peut pas se trouver dans une Proc
            St = ReplaceCase(St, "matrix", "Matrix", True)
            St = ReplaceCase(St, "tabinmat", "TabInMat", True)
            St = ReplaceCase(St, "matintab", "MatInTab", True)
            St = ReplaceCase(St, "dim", "Dim", True)

            St = ReplaceCase(St, "for", "For", True)
            St = ReplaceCase(St, "next", "Next", True)
            St = ReplaceCase(St, "to", "To")
            St = ReplaceCase(St, "step", "Step")

            St = ReplaceCase(St, "if", "If", True)
            St = ReplaceCase(St, "else", "Else", True)
            St = ReplaceCase(St, "elseif", "ElseIf", True)
            St = ReplaceCase(St, "endif", "EndIf", True)
            St = ReplaceCase(St, "then", "Then")
            St = ReplaceFonc(St, "and", "And")
            St = ReplaceFonc(St, "or", "Or")

            St = ReplaceCase(St, "select", "Select", True)
            St = ReplaceCase(St, "case", "Case", True)
            St = ReplaceCase(St, "endselect", "EndSelect", True)

            St = ReplaceCase(St, "While", "While", True)
            St = ReplaceCase(St, "Wend", "Wend", True)

            St = ReplaceCase(St, "macvar", "MacVar", True)

            For Each MatFonc As Config.Configuration.MyDefFONC In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
                St = ReplaceFonc(St, MatFonc.NomDeLaFonction & "(", MatFonc.NomDeLaFonction & "(")
            Next
        ElseIf WhereAreWe = "INCLASSE" Then

            St = ReplaceCase(St, "classe", "Classe", True)
        Else
            St = ReplaceCase(St, "finmatrix", "FinMatrix", True)
            St = ReplaceCase(St, "finproc", "Finproc", True)
            St = ReplaceCase(St, "fintab", "Fintab", True)
            St = ReplaceCase(St, "finclasse", "FinClasse", True)
            St = ReplaceCase(St, "lib", "Lib", True)
            St = ReplaceCase(St, "journal", "Journal", True)
        End If

        Return St

    End Function

    ''' <summary>
    ''' Returns the second space-separated word in upper case, or "" when there is none. Example:
    ''' "Proc sort data" gives "SORT"; with two spaces after Proc the second word is empty, and ""
    ''' is returned.
    ''' </summary>
    Public Function WhichProc(ByVal Ligne As String) As String
        Dim Stwork As String = ""
        Dim StTemp() As String
        StTemp = Split(Ligne, " ")
        If UBound(StTemp) > 0 Then Stwork = StTemp(1).ToUpper

        Return Stwork

    End Function

    ''' <summary>
    ''' Skips the leading spaces, then reads up to the first ListeCharSpe character. Past the end,
    ''' Mid gives "" and InStr of an empty string returns its start, 1, so the scan stops at the end
    ''' of the text. Example: "  For i=1" gives "For".
    ''' </summary>
    Public Function FirstMot(ByVal St As String) As String
        Dim I As Integer
        Dim Tempo As String
        Dim PremiereLettre As Integer

        I = 1
        While Mid(St, I, 1) = " "
            I = I + 1
        End While
        PremiereLettre = I

        While InStr(1, ListeCharSpe, Mid(St, I, 1)) = 0
            I = I + 1
        End While


        Tempo = Mid(St, PremiereLettre, I - PremiereLettre)


        Return Tempo

    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first character that is not a space, CR or LF, or Len +
    ''' 1 when there is none; FormatLigne uses Pos - 1 as the indent width. Example: "  x" gives 3.
    ''' </summary>
    Public Function FirstPos(ByVal St As String) As Integer
        Dim I As Long

        I = 1
        While Mid(St, I, 1) = " " Or Mid(St, I, 1) = vbCr Or Mid(St, I, 1) = vbLf
            I += 1
        End While

        Return I

    End Function

    ''' <summary>
    ''' Same scan as FirstPos, with an Integer counter and the ControlChars constants.
    ''' </summary>
    Public Function FirstPosMot(ByVal St As String) As Integer
        Dim I As Integer

        I = 1
        While Mid(St, I, 1) = " " Or Mid(St, I, 1) = ControlChars.Cr Or Mid(St, I, 1) = ControlChars.Lf
            I = I + 1
        End While

        Return I

    End Function

    Public Function CountPar(ByVal St As String) As Integer
        Dim I As Integer
        Dim C As String
        Dim Compte As Integer
        Dim InCom(), InQ() As Boolean

        InQuoteTab(St, InQ, "'")
        InCommentTab(St, InCom, "/*", "*/")
        Compte = 0
        For I = 1 To Len(St)
            If Not InQ(I) And Not InCom(I - 1) Then
                C = Mid(St, I, 1)
                If C = "(" Then Compte += 1
                If C = ")" Then Compte -= 1
                If Compte < 0 Then Exit For
            End If
        Next

        CountPar = Compte
    End Function

    ''' <summary>
    ''' Replaces the words equal to Mot, ignoring case, with Remp. Full mode splits on spaces, so a
    ''' word glued to punctuation, such as "then;", is left alone. With FirstWordOnly, only the
    ''' first word of the text from PosPremMot - IndiceLineStart is compared, also when followed by
    ''' CR LF, and the text before it is kept. Returns Nothing for an empty statement.
    ''' </summary>
    Public Function ReplaceCase(ByVal St As String,
            ByVal Mot As String, ByVal Remp As String,
            Optional ByVal FirstWordOnly As Boolean = False) As String
        Dim I As Integer
        Dim S() As String
        Dim InCom() As Boolean
        Dim InQ() As Boolean
        Dim Resultat As New System.Text.StringBuilder()


        If St = Nothing Then
            'Si Ligne vide -> on sort
            Return Nothing
        End If

        InQuoteTab(St, InQ, "'")
        InCommentTab(St, InCom, "/*", "*/")

        'Coupure mot par mot
        S = Split(St, " ")

        'En full remplacement:
        If Not FirstWordOnly Then

            If S(0).ToUpper = Mot.ToUpper And Not InQ(1) And Not InCom(0) Then
                S(0) = Remp
            End If

            Resultat.Append(S(0))

            If S.Length > 1 Then
                ' Resultat holds the words already joined, so its length locates the current word
                ' in St for the quote and comment tables. Example: ("x = 1 then y", "then",
                ' "Then") returns "x = 1 Then y".
                For I = 1 To S.Length - 1
                    If S(I).ToUpper = Mot.ToUpper And _
                            Not InQ(Resultat.Length + 1) And _
                             Not InCom(Resultat.Length) Then
                        S(I) = Remp
                    End If
                    Resultat.Append(" ")
                    Resultat.Append(S(I))
                Next
            End If

            '----------------------
            'Avec IndiceLineStart
            '----------------------
        ElseIf FirstWordOnly = True Then
            ' Nothing is returned when the first-word position lies past the end of St.
            If Len(St) + IndiceLineStart - PosPremMot <= 0 Then Return Nothing
            S = Split(Mid(St, PosPremMot - IndiceLineStart + 1, St.Length + IndiceLineStart - PosPremMot), " ")
            If S(0).ToUpper = Mot.ToUpper Then
                S(0) = Remp
            ElseIf S(0).ToUpper = Mot.ToUpper & ControlChars.NewLine Then
                S(0) = Remp & ControlChars.NewLine
            End If

            If PosPremMot - IndiceLineStart >= 1 Then
                Resultat.Append(Mid(St, 1, PosPremMot - IndiceLineStart))
            End If

            For I = 0 To UBound(S)
                If I = 0 Then
                    Resultat.Append(S(I))
                Else
                    Resultat.Append(" ")
                    Resultat.Append(S(I))
                End If
            Next

        End If

        Return Resultat.ToString

    End Function

    ''' <summary>
    ''' Replaces each occurrence of Fonc, found ignoring case, with Casse when it opens the text or
    ''' follows a ListeCharSpe character outside quotes and comments. The search runs on the
    ''' unchanged St while the edits go to Str; both stay aligned because every caller here passes a
    ''' Casse of the same length as Fonc. Example: ("a and band", "and", "And") gives "a And band",
    ''' because the "and" inside band follows 'b'.
    ''' </summary>
    Public Function ReplaceFonc(ByVal St As String, ByVal Fonc As String, ByVal Casse As String) As String

        Dim InCom(), InQ() As Boolean
        Dim P1 As Integer
        Dim Str As New StringBuilder

        Str.Append(St)

        InQuoteTab(St, InQ, "'")
        InCommentTab(St, InCom, "/*", "*/")

        P1 = St.ToUpper.IndexOf(Fonc.ToUpper)
        While P1 >= 0
            If P1 > 0 Then
                If InStr(ListeCharSpe, Str.ToString.Substring(P1 - 1, 1)) > 0 And Not InQ(P1) And Not InCom(P1 - 1) Then
                    Str.Remove(P1, Fonc.Length)
                    Str.Insert(P1, Casse)
                End If
            Else
                Str.Remove(0, Fonc.Length)
                Str.Insert(0, Casse)
            End If
            ' The next search starts one character past the end of the match.
            P1 = St.ToUpper.IndexOf(Fonc.ToUpper, P1 + Fonc.Length + 1)
        End While

        Return Str.ToString

    End Function

    ''' <summary>
    ''' Collects characters backwards from the one just before the caret until a space or LF. On
    ''' reaching a '%' it includes it and stops. Example: "x %NO" with the caret at the end gives
    ''' "%NO". Without a '%' the whole word is returned, which is why IsListe checks its first
    ''' character.
    ''' </summary>
    Public Function LastWordMacro() As String
        Dim I As Integer
        Dim wc As String
        Dim wsel As String = ""

        If mText.SelectionStart <= 0 Then Return wsel
        For I = mText.SelectionStart To 1 Step -1
            wc = Mid(mText.Text, I, 1)
            If wc = " " Or wc = ControlChars.Lf Then Exit For
            If wc = "%" Then
                wsel = wc & wsel
                Return wsel
            End If
            wsel = wc & wsel
        Next
        Return wsel
    End Function

    ''' <summary>
    ''' Returns the word that ends at the caret. With Mid 1-based, position SelectionStart is the
    ''' character just before the caret, and the scan stops at any ListeCharSpe character. Example:
    ''' "x=abc" with the caret at the end gives "abc".
    ''' </summary>
    Public Function LastWordSel() As String

        Dim I As Integer
        Dim wc As String
        Dim wsel As String = ""

        If mText.SelectionStart <= 0 Then Return wsel
        For I = mText.SelectionStart To 1 Step -1
            wc = Mid(mText.Text, I, 1)
            If InStr(1, ListeCharSpe, wc) > 0 Then Exit For
            wsel = wc & wsel
        Next

        Return wsel
    End Function

    ''' <summary>
    ''' Same scan ending at Pos instead of the caret, as if the caret stood at Pos.
    ''' </summary>
    Public Function LastWordSel(ByVal Pos As Integer) As String

        Dim I As Integer
        Dim wc As String
        Dim wsel As String = ""

        If Pos <= 0 Then Return wsel
        For I = Pos To 1 Step -1
            wc = Mid(mText.Text, I, 1)
            If InStr(1, ListeCharSpe, wc) > 0 Then Exit For
            wsel = wc & wsel
        Next

        Return wsel
    End Function

    Public Function LastEgal(ByVal Pos As Integer) As String

        Dim I As Integer
        Dim wc As String

        If Pos <= 0 Then Return 0
        For I = Pos To 1 Step -1
            wc = Mid(mText.Text, I, 1)
            If wc = "=" Then Exit For
        Next

        Return I

    End Function

    ''' <summary>
    ''' Word before SelStart, or before the caret when SelStart is left at -1. GetWordFonc passes
    ''' the position just before an opening parenthesis to get the function name.
    ''' </summary>
    Public Function LastWordFonc(Optional ByVal SelStart As Integer = -1) As String

        Dim I As Integer
        Dim wc As String
        Dim wsel As String = ""

        If SelStart = -1 Then SelStart = mText.SelectionStart
        If SelStart <= 0 Then Return wsel
        For I = SelStart To 1 Step -1
            wc = Mid(mText.Text, I, 1)
            If InStr(1, ListeCharSpe, wc) > 0 Then Exit For
            If Not wc = "(" Then wsel = wc & wsel
        Next

        Return wsel

    End Function

    ''' <summary>
    ''' Returns the rest of the word after the caret: Mid position SelectionStart + 1 is the
    ''' character right after it, and the scan stops at a ListeCharSpe character or at the end. With
    ''' LastWordSel it gives the whole word around the caret.
    ''' </summary>
    Public Function SuiteWordSel() As String
        Dim I As Integer
        Dim wc As String
        Dim wsel As String = ""

        If mText.SelectionStart + 1 > Len(mText.Text) Then Return ""
        For I = mText.SelectionStart + 1 To Len(mText.Text)
            wc = Mid(mText.Text, I, 1)
            If InStr(1, ListeCharSpe, wc) > 0 Then Return wsel
            wsel = wsel & wc
        Next

        Return wsel
    End Function

    ''' <summary>
    ''' Same scan from Index; GetWordEntier joins LastWordSel(Index) and this to get the word under
    ''' the mouse.
    ''' </summary>
    Public Function SuiteWordSel(ByVal Index As Integer) As String
        Dim I As Integer
        Dim wc As String
        Dim wsel As String = ""

        If Index + 1 > Len(mText.Text) Then Return ""
        For I = Index + 1 To Len(mText.Text)
            wc = Mid(mText.Text, I, 1)
            If InStr(1, ListeCharSpe, wc) > 0 Then Return wsel
            wsel = wsel & wc
        Next

        Return wsel
    End Function

    ''' <summary>
    ''' Fills Temp with the option names of a procedure at indexes 1 to Count and leaves slot 0 as
    ''' Nothing. After Array.Sort that Nothing stays first, which is why IsListe reads the items
    ''' from 1 and selects row N - 1.
    ''' </summary>
    Public Sub RenvoiTabProc(ByVal Procedure As String, ByRef Temp() As String)

        Dim Proc As Config.MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        Dim I As Integer

        ReDim Temp(Proc.Count)
        For I = 1 To Temp.Length - 1
            Temp(I) = Proc(I - 1).NomAvecCasse
        Next
    End Sub

    ''' <summary>
    ''' Same layout for the arguments of one option; an argument that takes a value gets " ="
    ''' appended. Temp is left untouched when the option has no argument collection.
    ''' </summary>
    Public Sub RenvoiTabArguments(ByVal Procedure As String, ByVal Opt As String, ByRef Temp() As String)

        Dim Proc As Config.MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        Dim Option1 As Config.MyOption = Proc(Opt)
        Dim I As Integer

        If Option1.Args Is Nothing Then Exit Sub
        ReDim Temp(Option1.Args.Count)
        For I = 1 To Temp.Length - 1
            If Option1.Args(I - 1).IsAvecTexte Then
                Temp(I) = Option1.Args(I - 1).NomAvecCasse & " ="
            Else
                Temp(I) = Option1.Args(I - 1).NomAvecCasse
            End If
        Next
    End Sub

    ''' <summary>
    ''' Fills Temp(1..) with the allowed values of an argument that has an enumeration type or list;
    ''' otherwise Temp is left as it was.
    ''' </summary>
    Public Sub RenvoiTabEnumTypeArguments(ByVal Procedure As String,
                                          ByVal Opt As String,
                                          ByVal Arg As String,
                                          ByRef Temp() As String)

        Dim Proc As Config.MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        Dim Option1 As Config.MyOption = Proc(Opt)
        Dim Arg1 As Config.MyArg = Option1.Args(Arg)
        Dim I As Integer

        If Arg1 IsNot Nothing AndAlso (Not Arg1.EnumType Is Nothing Or Not Arg1.EnumListe = "") Then
            ReDim Temp(Arg1.ListeType.Count)
            For I = 1 To Arg1.ListeType.Count
                Temp(I) = Arg1.ListeType(I - 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hands back the argument's own image list when it has one, so IsListe can show those images
    ''' instead of the symbols.
    ''' </summary>
    Public Sub RenvoiTabEnumTypeArgumentsImageListe(ByVal Procedure As String,
                                                    ByVal Opt As String,
                                                    ByVal Arg As String,
                                                    ByRef IL As Generic.List(Of Bitmap))

        Dim Proc As Config.MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)
        Dim Option1 As Config.MyOption = Proc(Opt)
        Dim Arg1 As Config.MyArg = Option1.Args(Arg)

        If Arg1 IsNot Nothing AndAlso Arg1.ListeImages IsNot Nothing Then
            IL = Arg1.ListeImages
        End If

    End Sub

    ''' <summary>
    ''' Runs the new-line processing when the caret has just moved onto a new line after a line
    ''' ending in ';'. The TextChanged event is raised for any edit once the text has more than two
    ''' characters, several lines, and the caret is past the first line.
    ''' </summary>
    Private Sub mText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mText.TextChanged
        If IsChangePGMEDIT Then Exit Sub
        If Not IsActive Then Exit Sub
        If mText.Text.Length > 2 Then
            If mText.Lines.Length > 1 And mText.GetLineFromCharIndex(mText.SelectionStart) > 0 Then
                If mText.Lines(mText.GetLineFromCharIndex(mText.SelectionStart) - 1).TrimEnd.EndsWith(";") _
                    AndAlso _
                    mText.GetLineFromCharIndex(mText.SelectionStart) > _
                    mText.GetLineFromCharIndex(mText.SelectionStart - 1) Then
                    ' IsNewLine is True only for the duration of EditeurPerso.
                    IsNewLine = True
                    EditeurPerso()
                    IsNewLine = False
                End If
                RaiseEvent TextChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recolours through Lignes when the editor is active.
    ''' </summary>
    Public Sub ColorieText(Optional ByVal deb As Short = 3, Optional ByVal Fin As Short = 0)

        If Not IsActive Then Exit Sub

        Lignes.Colorie()

    End Sub

    ''' <summary>
    ''' Saves the current text to mRedo, then replaces the whole text with the last mUndo snapshot
    ''' and drops that snapshot. mUndo needs at least one entry.
    ''' </summary>
    Public Sub Undo()
        mRedo.Add(mText.Rtf)
        mText.SelectAll()
        RemplaceSelectionRtf(mText, mUndo.Item(mUndo.Count - 1))
        mUndo.Remove(mUndo.Count - 1)
    End Sub

    ''' <summary>
    ''' Mirror of Undo: the current text goes to mUndo and the last mRedo snapshot is restored.
    ''' </summary>
    Public Sub Redo()
        mUndo.Add(mText.Rtf)
        mText.SelectAll()
        RemplaceSelectionRtf(mText, mRedo.Item(mRedo.Count - 1))
        mRedo.Remove(mRedo.Count - 1)
    End Sub

    ''' <summary>
    ''' Pushes an undo snapshot only when something is selected, then copies.
    ''' </summary>
    Public Sub Copy()
        If mText.SelectionLength > 0 Then
            mUndo.Add(mText.Rtf)
            mText.Copy()
        End If
    End Sub

    ''' <summary>
    ''' Only text on the clipboard is pasted. After Lignes rewrites the text, the caret moves by the
    ''' change in length InitLignes made; for example, if InitLignes adds 4 characters, the caret
    ''' ends 4 further on.
    ''' </summary>
    Public Sub Paste()
        Dim d As IDataObject = Clipboard.GetDataObject

        If d.GetDataPresent(DataFormats.Text) Then
            mUndo.Add(mText.Rtf)
            mText.Paste()
            Dim X As Integer = mText.TextLength
            Dim Deb As Integer = mText.SelectionStart
            Lignes.InitLignes(mText.SelectionStart, mText.Text, IsActive)
            mText.SelectionStart = Deb + mText.TextLength - X
            mText.SelectionLength = 0
        End If
    End Sub

    ''' <summary>
    ''' Same bookkeeping as Paste, after cutting a non-empty selection.
    ''' </summary>
    Public Sub Cut()
        If mText.SelectedText <> "" Then
            mUndo.Add(mText.Rtf)
            mText.Cut()
            Dim X As Integer = mText.TextLength
            Dim Deb As Integer = mText.SelectionStart
            Lignes.InitLignes(mText.SelectionStart, mText.Text, IsActive)
            mText.SelectionStart = Deb + mText.TextLength - X
            mText.SelectionLength = 0
        End If
    End Sub

    ''' <summary>
    ''' True when the character at the point lies strictly inside the selection; the first selected
    ''' character and anything outside the selection do not count.
    ''' </summary>
    Friend Function IsOnSelection(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim i As Integer = mText.GetCharIndexFromPosition(New Point(x, y))
        If i > mText.SelectionStart And i < mText.SelectionStart + mText.SelectionLength Then Return True
        Return False
    End Function

    ''' <summary>
    ''' IsChangePGMEDIT stays True while NouvelleLigne rewrites the text, so the TextChanged events
    ''' this causes return at once instead of nesting.
    ''' </summary>
    Public Sub EditeurPerso()
        IsChangePGMEDIT = True
        NouvelleLigne(mText.SelectionStart)
        IsChangePGMEDIT = False
    End Sub

    ''' <summary>
    ''' Parses and colours the whole text from the start and puts the caret at 0; does nothing on
    ''' empty text.
    ''' </summary>
    Public Sub InitRT()
        If mText.TextLength = 0 Then Exit Sub
        Lignes.InitLignes(1, mText.Text, IsActive)
        mText.SelectionStart = 0
        mText.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Lignes.AddLigne may rewrite text before the caret, and moves SelStart itself by the line's
    ''' change in length. On failure a warning is shown and the caret returns to SelStart.
    ''' </summary>
    Public Sub NouvelleLigne(ByVal SelStart As Integer)
        Try
            Lignes.AddLigne(SelStart, mText.Text, IsActive)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("NouvelleLigne" & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ex.StackTrace)
            mText.SelectionStart = SelStart
            mText.SelectionLength = 0
            Exit Sub
        End Try
        mText.SelectionStart = SelStart
        mText.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Lets Lignes update the line the caret left, then shifts the caret by the change in text
    ''' length. Example: the caret is at 40 and Lignes adds 2 characters, so the caret ends at 42.
    ''' On an error a warning is shown and the caret returns to SelStart.
    ''' </summary>
    Public Sub ArrowMoveOnly(ByVal SelStart As Integer)
        Dim LenText As Integer = mText.TextLength
        Try
            Lignes.ArrowMoveOnly(SelStart, mText.Text, IsActive)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("ArrowMoveOnly" & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ex.StackTrace)
            mText.SelectionStart = SelStart
            mText.SelectionLength = 0
            Exit Sub
        End Try
        mText.SelectionStart = SelStart + mText.TextLength - LenText
        mText.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Same call as NouvelleLigne, but on an error only the warning is shown and the caret stays
    ''' where Lignes left it.
    ''' </summary>
    Public Sub InsertLigne(ByVal SelStart As Integer)
        Try
            Lignes.AddLigne(SelStart, mText.Text, IsActive)
            mText.SelectionStart = SelStart
            mText.SelectionLength = 0
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("InsertLigne" & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Like ArrowMoveOnly for Backspace and Delete, except that the caret shift also runs after an
    ''' error.
    ''' </summary>
    Public Sub BackOrDelMoveOnly(ByVal SelStart As Integer)
        Dim LenText As Integer = mText.TextLength
        Try
            Lignes.BackOrDelMoveOnly(SelStart, mText.Text, IsActive)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement("BackOrDelMoveOnly" & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ex.StackTrace)
        End Try
        mText.SelectionStart = SelStart + mText.TextLength - LenText
        mText.SelectionLength = 0
    End Sub

    ''' <summary>
    ''' Text listing of the named procedure's options, one tab-indented name per line.
    ''' </summary>
    Public Shared Function ListeDesOptions(ByVal Procedure As String) As String
        Dim I As Integer
        Dim Temp As String = ""
        Dim Proc As Config.MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(Procedure)

        For I = 0 To Proc.Count - 1
            Temp = Temp & ControlChars.Tab & Proc(I).Nom & ControlChars.NewLine
        Next
        Return Temp

    End Function

    ''' <summary>
    ''' Text listing of the table functions in five sections by type (numeric, statistical, date,
    ''' string, other), each entry as NAME(parameters) as type : definition. A function of any other
    ''' type is not listed.
    ''' </summary>
    Public Shared Function ListeFoncTab() As String
        Dim Temp As String = ""

        Temp = "Fonctions Numériques" & ControlChars.NewLine
        For Each de As DictionaryEntry In TabFonctions
            Dim T As Config.MyTabFonc = de.Value
            If T.TypeDeLaFonction = Config.MyTabFonc.TypeDeFonction.Numerique Then
                Temp = Temp & ControlChars.Tab & T.NomDeLaFonctionUpper & "(" & T.ParametresDeLaFonction & ") as " & T.ReturnTypeDeLaFonction & ControlChars.Tab & ControlChars.Tab & " : " & T.DefinitionDeLaFonction & ControlChars.NewLine
            End If
        Next

        Temp = Temp & ControlChars.NewLine
        Temp = Temp & "Fonctions Statistiques" & ControlChars.NewLine
        For Each de As DictionaryEntry In TabFonctions
            Dim T As Config.MyTabFonc = de.Value
            If T.TypeDeLaFonction = Config.MyTabFonc.TypeDeFonction.Statistique Then
                Temp = Temp & ControlChars.Tab & T.NomDeLaFonctionUpper & "(" & T.ParametresDeLaFonction & ") as " & T.ReturnTypeDeLaFonction & ControlChars.Tab & ControlChars.Tab & " : " & T.DefinitionDeLaFonction & ControlChars.NewLine
            End If
        Next
        Temp = Temp & ControlChars.NewLine
        Temp = Temp & "Fonctions Dates" & ControlChars.NewLine
        For Each de As DictionaryEntry In TabFonctions
            Dim T As Config.MyTabFonc = de.Value
            If T.TypeDeLaFonction = Config.MyTabFonc.TypeDeFonction.DateHeure Then
                Temp = Temp & ControlChars.Tab & T.NomDeLaFonctionUpper & "(" & T.ParametresDeLaFonction & ") as " & T.ReturnTypeDeLaFonction & ControlChars.Tab & ControlChars.Tab & " : " & T.DefinitionDeLaFonction & ControlChars.NewLine
            End If
        Next
        Temp = Temp & ControlChars.NewLine
        Temp = Temp & "Fonctions Chaînes de caractères" & ControlChars.NewLine
        For Each de As DictionaryEntry In TabFonctions
            Dim T As Config.MyTabFonc = de.Value
            If T.TypeDeLaFonction = Config.MyTabFonc.TypeDeFonction.ChaineDeCaracteres Then
                Temp = Temp & ControlChars.Tab & T.NomDeLaFonctionUpper & "(" & T.ParametresDeLaFonction & ") as " & T.ReturnTypeDeLaFonction & ControlChars.Tab & ControlChars.Tab & " : " & T.DefinitionDeLaFonction & ControlChars.NewLine
            End If
        Next
        Temp = Temp & ControlChars.NewLine
        Temp = Temp & "Fonctions diverses" & ControlChars.NewLine
        For Each de As DictionaryEntry In TabFonctions
            Dim T As Config.MyTabFonc = de.Value
            If T.TypeDeLaFonction = Config.MyTabFonc.TypeDeFonction.Divers Then
                Temp = Temp & ControlChars.Tab & T.NomDeLaFonctionUpper & "(" & T.ParametresDeLaFonction & ") as " & T.ReturnTypeDeLaFonction & ControlChars.Tab & ControlChars.Tab & " : " & T.DefinitionDeLaFonction & ControlChars.NewLine
            End If
        Next

        Return Temp
    End Function

    ''' <summary>
    ''' Same listing format for the configured matrix functions.
    ''' </summary>
    Public Shared Function ListeFoncMat() As String
        Dim Temp As String = ""

        Temp = "Fonctions Matricielles" & ControlChars.NewLine
        For Each MatFonc As Config.Configuration.MyDefFONC In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
            Temp = Temp & ControlChars.Tab & MatFonc.NomDeLaFonction.ToUpper & "(" & MatFonc.ParametresDeLaFonction & ") as " & MatFonc.TypeDeLaFonction & ControlChars.Tab & " : " & MatFonc.DefinitionDeLaFonction & ControlChars.NewLine
        Next

        Return Temp

    End Function

    ''' <summary>
    ''' Tab-indented list of all procedure names, one per line.
    ''' </summary>
    Public Shared Function ListeDesProc() As String
        Dim I As Short
        Dim Temp As String = ""

        For I = 0 To Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1
            Temp = Temp & ControlChars.Tab & Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(I).NomProc & ControlChars.NewLine
        Next

        Return Temp

    End Function


#End Region

#Region "GestionControlesImbriqués"


    ''' <summary>
    ''' A single left click while text is selected starts a move drag of the selection as RTF, plain
    ''' text and an HTML wrapper, wherever in the control the click lands. DragInterne is True for
    ''' the whole DoDragDrop call. The Finally clears it even if the drag throws, so a later drop
    ''' from outside is not taken for an internal move.
    ''' </summary>
    Private Sub mText_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mText.MouseDown

        If e.Clicks = 1 AndAlso (e.Button = MouseButtons.Left And mText.SelectionLength > 0) Then
            Dim DATA As New DataObject
            DATA.SetData(DataFormats.Rtf, mText.SelectedRtf)
            DATA.SetData(DataFormats.Text, mText.SelectedText)
            Dim html As String = "<HTML>" & vbCrLf
            html &= "  <HEAD>The Quick Brown Fox</HEAD>" & vbCrLf
            html &= "  <BODY>" & vbCrLf
            html &= mText.SelectedText & vbCrLf
            html &= "  </BODY>" & vbCrLf
            html &= "</HTML>"
            DATA.SetData(DataFormats.Html, html)
            DragInterne = True
            Try
                mText.DoDragDrop(DATA, DragDropEffects.Move)
            Finally
                DragInterne = False
            End Try
        End If
    End Sub

    ''' <summary>
    ''' A single click closes the completion and parameter helpers before the event is passed on.
    ''' </summary>
    Private Sub mText_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mText.MouseUp
        If e.Clicks = 1 Then
            CacheAide()
        End If
        RaiseEvent MyMouseUp(sender, e)
    End Sub

    ''' <summary>
    ''' Shows the hover description of the word under the mouse; it stays hidden while the
    ''' completion list or parameter tip is up. Words starting with '%' are looked up as macros in
    ''' any block. Other words are looked up by the block Lignes records for that line: procedures,
    ''' options and arguments in Proc, and functions in Tab and Matrix.
    ''' </summary>
    Private Sub mText_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles mText.MouseMove
        If mToolFonc.Visible Or mToolLV.Visible Then
            mToolDesc.Visible = False
            Exit Sub
        End If

        Dim IsOnProc As Boolean
        Dim txt, mot As String
        Dim NoLigne As Integer
        Dim index As Integer
        Dim Emplacement As Config.MyCodeFonctions.TypeWhereAreWe
        Dim pt As New Point(e.X, e.Y)
        index = mText.GetCharIndexFromPosition(pt)
        mot = GetWordEntier(index)
        If mot = Nothing Then
            mToolDesc.Visible = False
            Exit Sub
        End If
        NoLigne = Lignes.GetNumLigne(mText.Text, index)
        ' The hovered position can map to a line that Lignes does not hold; then no description is
        ' shown.
        If NoLigne >= Lignes.Count Then
            mToolDesc.Visible = False
            Exit Sub
        End If
        txt = Lignes(NoLigne).TexteLigne.Replace(";", "").Replace(vbLf, "").Replace(vbCr, "")
        If txt Is Nothing Then
            mToolDesc.Visible = False
            Exit Sub
        End If
        Emplacement = Lignes(NoLigne).WhereAreWe
        IsOnProc = False

        If mot.Substring(0, 1) = "%" Then
            'Macro search
            IsOnProc = onMacroSub(mot)
        Else
            'CodeFonctions search
            Select Case Emplacement
                Case Config.MyCodeFonctions.TypeWhereAreWe.inPROC
                    IsOnProc = onProcedure(txt, NoLigne, mot)
                Case Config.MyCodeFonctions.TypeWhereAreWe.inTAB
                    IsOnProc = onFonctionTab(mot)
                Case Config.MyCodeFonctions.TypeWhereAreWe.inMATRIX
                    IsOnProc = onFonctionMatrix(mot)
            End Select
        End If

        If Not IsOnProc Then mToolDesc.Visible = False

    End Sub

    Private Sub mText_MouseLeave(sender As Object, e As System.EventArgs) Handles mText.MouseLeave
        mToolDesc.Visible = False
    End Sub

    ''' <summary>
    ''' Walks up from NumLigne to the nearest Proc statement to find the procedure. On that same
    ''' line the hovered word must be the procedure name. On a later line the statement's first word
    ''' is the option, and the hovered word must be that option or one of its arguments. A True
    ''' return fills mToolDesc and opens it at the cursor if hidden, and only for an item that has a
    ''' description; otherwise the result is False.
    ''' </summary>
    Private Function onProcedure(ByVal TexteLigne As String, ByVal NumLigne As Integer, ByVal Mot As String) As Boolean
        Dim IndLigne As Integer
        Dim name, Option_ As String
        Dim aP As Config.MyProc
        Dim aOp As Config.MyOption
        Dim aA As Config.MyArg
        Dim aSplit() As String

        name = ""
        IndLigne = NumLigne
        '-Récupération du nom de la procedure---------------------------
        While name = "" And IndLigne >= 0
            If FirstMot(Lignes(IndLigne).TexteLigne.Replace(";", "").Replace(vbLf, "").Replace(vbCr, "")).ToUpper = "PROC" Then
                name = WhichProc(Lignes(IndLigne).TexteLigne.Replace(";", "").Replace(vbLf, "").Replace(vbCr, ""))
                aP = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(name)
                Exit While
            End If
            IndLigne -= 1
        End While
        If aP Is Nothing Then Return False
        '----------------------------------------------------------------
        aSplit = TexteLigne.Split(" "c)
        '-Récupération des options---------------------------------------
        If NumLigne = IndLigne Then
            'procédure
            If aSplit.Length > 1 Then
                If aSplit(1).ToUpper = Mot.ToUpper AndAlso aP.Description <> Nothing Then
                    mToolDesc.ProcArg = Nothing
                    mToolDesc.ProcOption = Nothing
                    mToolDesc.Proc = aP
                    If Not mToolDesc.Visible Then
                        mToolDesc.Left = Cursor.Position.X
                        mToolDesc.Top = Cursor.Position.Y + 20
                        mToolDesc.AffichageFlottant()
                    End If
                    Return True
                End If
            End If
        Else
            'options
            Option_ = FirstMot(TexteLigne).ToUpper
            If aP.OptionExist(Option_) Then
                aOp = aP(Option_)
                If Mot.ToUpper = Option_.ToUpper Then
                    If aOp.Description <> Nothing Then
                        mToolDesc.ProcArg = Nothing
                        mToolDesc.ProcOption = aOp
                        mToolDesc.Proc = aP
                        If Not mToolDesc.Visible Then
                            mToolDesc.Left = Cursor.Position.X
                            mToolDesc.Top = Cursor.Position.Y + 20
                            mToolDesc.AffichageFlottant()
                        End If
                        Return True
                    End If
                Else
                    'argument
                    If aOp.Args IsNot Nothing AndAlso aOp.Args.ArgExist(Mot) Then
                        aA = aOp.Args(Mot)
                        If aA.Description <> Nothing Then
                            mToolDesc.ProcArg = aA
                            mToolDesc.ProcOption = aOp
                            mToolDesc.Proc = aP
                            If Not mToolDesc.Visible Then
                                mToolDesc.Left = Cursor.Position.X
                                mToolDesc.Top = Cursor.Position.Y + 20
                                mToolDesc.AffichageFlottant()
                            End If
                            Return True
                        End If
                    End If
                End If
            End If
        End If
        '----------------------------------------------------------------

    End Function

    ''' <summary>
    ''' The macro key is the word without its '%'; the result is True only when the macro has a body
    ''' to show.
    ''' </summary>
    Private Function onMacroSub(ByVal Mot As String) As Boolean
        Dim oSub As Config.Configuration.MySubRoutine
        If Not Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros.ContainsKey(Mot.Substring(1)) Then Return False
        oSub = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros(Mot.Substring(1))
        If oSub.CorpsDeLaSubroutine <> Nothing Then
            mToolDesc.MacroSub = oSub
            If Not mToolDesc.Visible Then
                mToolDesc.Left = Cursor.Position.X
                mToolDesc.Top = Cursor.Position.Y + 20
                mToolDesc.AffichageFlottant()
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' StartsWithIndex must return more than 0 to count as a match; the function found is shown in
    ''' the tip.
    ''' </summary>
    Private Function onFonctionTab(ByVal Mot As String) As Boolean
        Dim aF As Config.MyTabFonc
        Dim index As Integer
        index = TabFonctions.StartsWithIndex(Mot)
        If index > 0 Then
            aF = TabFonctions(index)
        Else : Return False
        End If
        mToolDesc.Fonction = aF
        If Not mToolDesc.Visible Then
            mToolDesc.Left = Cursor.Position.X
            mToolDesc.Top = Cursor.Position.Y + 20
            mToolDesc.AffichageFlottant()
        End If
        Return True
    End Function

    Private Function onFonctionMatrix(ByVal Mot As String) As Boolean
        Dim aF As Config.Configuration.MyDefFONC
        If Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix.NomExist(Mot) Then
            aF = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix(Mot)
        Else : Return False
        End If

    End Function

    ''' <summary>
    ''' While the parameter tip is up, each key press re-evaluates the helper lists.
    ''' </summary>
    Private Sub mText_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles mText.KeyPress
        If mToolFonc.Visible Then IsListe()
    End Sub

    ''' <summary>
    ''' Every key press pushes an RTF snapshot, so each key is one undo step. Arrow keys with the
    ''' list open suspend layout, and mText_KeyUp resumes it.
    ''' </summary>
    Private Sub mText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mText.KeyDown
        mUndo.Add(mText.Rtf)
        Select Case e.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                If mToolLV.Visible Then
                    mText.SuspendLayout()
                    mNum.SuspendLayout()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Main key dispatcher. After each released key it asks Lignes to update the affected line and
    ''' keeps the caret in step with any length change. It also refreshes the completion list, the
    ''' abbreviation tip and the Enter clean-up. For Control combinations it only resumes the layout
    ''' suspended by KeyDown.
    ''' </summary>
    Private Sub mText_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mText.KeyUp

        Dim LTTip As Integer

        If Not IsActive Then Exit Sub
        If e.Control Then
            Select Case e.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down
                    If mToolLV.Visible Then
                        mText.ResumeLayout()
                        mText.Refresh()
                        mNum.ResumeLayout()
                        mNum.Refresh()
                    End If
            End Select
            Exit Sub
        End If
        If e.KeyCode = Keys.ControlKey Then Exit Sub

        'Fermeture Automatique mToolLV
        Select Case e.KeyCode
            Case Is = Keys.Left, Keys.Right, Keys.Up, Keys.Down
                If mToolLV.Visible Then
                    ' With the list open, Up and Down move through the list and put the caret back
                    ' at the position stored when the list was filled, undoing the caret move in
                    ' the text. Left and Right close the list.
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

            Case Is = Keys.Back
                BackOrDelMoveOnly(mText.SelectionStart)
                IsListe()
            Case Is = Keys.Delete
                BackOrDelMoveOnly(mText.SelectionStart)
            ' The ';' key otherwise arrives as OemPeriod (see the note under Case Else), so
            ' without Shift the statement ends and InsertLigne adds the line. With Shift only the
            ' caret bookkeeping runs.
            Case Is = Keys.OemPeriod
                If e.Shift Then
                    ArrowMoveOnly(mText.SelectionStart)
                Else
                    InsertLigne(mText.SelectionStart)
                End If
            ' Tab accepts the highlighted completion when the list is open.
            Case Is = Keys.Tab
                If mToolLV.Visible Then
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

        If mToolFonc.Visible Then
            If e.KeyCode = Keys.Left Or e.KeyCode = Keys.Right Then mToolFonc.Visible = False
        End If

        ' The abbreviation tooltip belongs to the parent control, so mText must sit directly in an
        ' EditeurControl_old.
        Dim ttip As ToolTip = CType(mText.Parent, EditeurControl_old).TTip
        Dim abbr As Config.Configuration.MyAbbreviations = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Abbreviations

        Select Case e.KeyCode
            Case Keys.Tab
                ' When an abbreviation tip is active, Tab replaces the key with the trimmed
                ' expansion, and GetCle finds the key from the shown expansion. The selection
                ' starts Len(Cle) + 1 characters before the caret and covers Len(Cle) plus any
                ' earlier selection. Example: caret at 10, key "SR", nothing selected: characters
                ' 7 and 8 are replaced. IsChangePGMEDIT keeps TextChanged out of this edit.
                If ttip.Active Then
                    IsChangePGMEDIT = True
                    Dim Replace As String = ttip.GetToolTip(mText)
                    Dim Cle As String = abbr.GetCle(Replace)
                    LTTip = mText.SelectionLength
                    mText.SelectionStart = mText.SelectionStart - Len(Cle) - 1
                    mText.SelectionLength = Len(Cle) + LTTip
                    mText.SelectedText = Trim(Replace)
                    IsChangePGMEDIT = False
                    IsAbbr = True
                    ttip.Active = False
                    ttip.ShowAlways = False
                End If
            ' Enter strips the spaces left before the new line break: while the two characters
            ' before the caret are a space and an LF, they become a single LF. Example: "abc  "
            ' followed by Enter loses both spaces.
            Case Keys.Enter, Keys.Separator
                If mText.SelectionStart > 2 Then
                    While Mid(mText.Text, mText.SelectionStart - 1, 2) = " " & ControlChars.Lf
                        mText.SelectionStart = mText.SelectionStart - 2
                        mText.SelectionLength = 2
                        mText.SelectedText = ControlChars.Lf
                        If mText.SelectionStart < 2 Then Exit While
                    End While
                End If
            Case Keys.F8
                RaiseEvent Submit()
        End Select

    End Sub

    ''' <summary>
    ''' Shows the expansion of the first abbreviation key, in dictionary order, that the upper-cased
    ''' text before the caret ends with, and turns the tip off when none matches. Keys therefore
    ''' match only when stored in upper case. mText_KeyUp reads the tip's active state on Tab.
    ''' </summary>
    Public Sub IsAbbreviation()
        Dim abbr As Config.Configuration.MyAbbreviations = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Abbreviations
        Dim ok As Boolean
        Dim ttip As ToolTip = CType(mText.Parent, EditeurControl_old).TTip

        If abbr.Count > 0 Then

            ok = False
            For Each Monkvp As KeyValuePair(Of String, String) In abbr
                If mText.Text.Substring(0, mText.SelectionStart).ToUpper.EndsWith(Monkvp.Key) Then
                    ttip.SetToolTip(mText, Monkvp.Value)
                    ttip.Active = True
                    ttip.ShowAlways = True
                    ok = True
                    Exit For
                End If
            Next
            If Not ok Then
                ttip.Active = False
                ttip.ShowAlways = False
            End If

        End If

    End Sub

    ''' <summary>
    ''' Decides from the statement at the caret which helper to show: procedure names after Proc,
    ''' macros after '%', options on the first word inside a Proc, arguments or values after an
    ''' option, or the parameter tip inside a Tab function call. LookForProc runs first to refresh
    ''' the context, and the matching flag is set for SetToolLVText. A list is rebuilt only when it
    ''' is hidden or its item count differs; otherwise only its position and highlight change.
    ''' </summary>
    Public Sub IsListe()

        Dim StAide As String
        Dim N As Integer
        Dim CleTab As Integer
        Dim DebMot As String
        Dim FirstMots As String
        Dim IP As Point
        Dim IP2 As Point
        Dim IP3 As Point
        Dim X As Integer
        Dim St() As String


        If Not mToolLV.Visible Then
            mToolLV.SmallImageList.Images.Clear()
            'En 16X16
            mToolLV.SmallImageList.ImageSize = New Size(16, 16)
            mToolLV.SmallImageList.ColorDepth = ColorDepth.Depth32Bit
            mToolLV.SmallImageList.Images.Add(MySymbole.GetBitmap("Add", True, New RectangleF(0, 0, 16, 16)))
        End If

        ' Places the list 20 pixels under the caret and 15 to its left. It goes above the caret
        ' when 200 pixels do not fit below but do fit above, and it is pulled left to end at the
        ' control's right edge when 150 do not fit.
        IP.X = mText.GetPositionFromCharIndex(mText.SelectionStart).X
        IP.Y = mText.GetPositionFromCharIndex(mText.SelectionStart).Y

        IP2.X = 0
        IP2.Y = 0

        'Positionnement du contrôle mToolLV
        IP3 = mText.PointToScreen(IP)
        IP3 = mText.PointToClient(IP3)
        IP3.X = IP.X + mText.Left - 15
        IP3.Y = IP.Y + 20
        If mText.Height < IP3.Y + 200 AndAlso IP.Y - 200 > 0 Then IP3.Y = IP.Y - 210
        If mText.Width < IP3.X + 150 AndAlso IP.X - 150 > 0 Then IP3.X = mText.Width - 150

        IsProcedure = False
        IsProcedureOption = False
        IsTabFunction = False
        IsMacroFonc = False
        IsOptionArgument = False
        LookForProc(mText.SelectionStart)

        CleTab = mText.SelectionStart
        If CleTab = 0 Then Exit Sub

        DebMot = RenvoiLigneEnCours(CleTab).ToUpper

        FirstMots = FirstMot(DebMot)

        ' Right after a ';' the statement is finished, so all the helpers close.
        If Mid(mText.Text, CleTab, 1) = ";" Then GoTo CacheListe

        ' Typing the name after Proc. If the two characters before the caret are ';' and LF, the
        ' list closes. Otherwise the procedure names are sorted, and N becomes the last one that
        ' starts with the typed text. Example: with SORT, SQL and SUMMARY and "S" typed, SUMMARY
        ' is highlighted. With no match the list hides.
        If FirstMots = "PROC" And Mid(mText.Text, CleTab, 1) <> ";" And DebMot <> FirstMots Then
            If Mid(mText.Text, CleTab - 1, 2) = ListeNewLine Then
                GoTo CacheListe
            Else
                ' StAide is the typed part of the name: the statement with "PROC" removed and
                ' trimmed.
                StAide = Trim(Replace(DebMot, "PROC", ""))
                N = -1
                ReDim oFonc1(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1)
                ReDim oDefFonc1(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1)

                For X = 0 To Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1
                    oFonc1(X) = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(X).NomProc
                Next X
                Array.Sort(oFonc1)

                For X = 0 To oFonc1.Length - 1
                    If Not IsNothing(StAide) Then
                        If oFonc1(X).StartsWith(StAide) Then
                            N = X
                        End If
                    Else
                        N = 0
                    End If
                Next X

                ' The list is refilled only when it is hidden or its count differs from the number
                ' of procedures; refilling also rebuilds the images from each procedure's symbol.
                If Not (mToolLV.Visible And mToolLV.Items.Count = oFonc1.Length) Then
                    mToolLV.BeginUpdate()

                    mToolLV.SmallImageList.Images.Clear()
                    'En 16X16
                    mToolLV.SmallImageList.ImageSize = New Size(16, 16)
                    mToolLV.SmallImageList.ColorDepth = ColorDepth.Depth32Bit

                    mToolLV.SetBounds(IP3.X, IP3.Y, 150, 200)
                    mToolLV.Items.Clear()
                    mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
                    mToolLV.SelectionStart = mText.SelectionStart
                    For X = 0 To oFonc1.Length - 1
                        oDefFonc1(X) = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(oFonc1(X)).Symbole
                        mToolLV.Items.Add(oFonc1(X))
                        mToolLV.SmallImageList.Images.Add(MySymbole.GetBitmap(oDefFonc1(X), True, New RectangleF(0, 0, 16, 16)))

                        mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = X
                    Next
                    mToolLV.EndUpdate()
                End If
                mToolLV.Left = IP3.X
                mToolLV.Top = IP3.Y

                If N = -1 Then
                    mToolLV.Visible = False
                Else

                    If Not (mToolLV.Visible) Then mToolLV.AffichageFlottant()
                    mToolLV.Items(N).Selected = True
                    mToolLV.Items(N).Focused = True
                    IsProcedure = True
                End If
            End If
        ElseIf Mid(LastWordMacro(), 1, 1) = "%" Then
            ' Macro list: N is the first macro, in dictionary order, whose %-name starts with the
            ' upper-cased word before the caret. Every row uses image 0 of the current image list.
            N = -1
            CleTab = 0
            Dim sName As String
            Dim Monkvp As KeyValuePair(Of String, Config.Configuration.MySubRoutine)

            For Each Monkvp In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
                sName = "%" & Monkvp.Value.NomDeLaSubroutine
                If N = -1 And sName.StartsWith(LastWordMacro.ToUpper) Then N = CleTab
                CleTab += 1
            Next

            If Not (mToolLV.Visible And mToolLV.Items.Count = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros.Count) Then
                mToolLV.BeginUpdate()

                mToolLV.SetBounds(IP3.X, IP3.Y, 150, 200)
                mToolLV.Items.Clear()
                mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
                mToolLV.SelectionStart = mText.SelectionStart

                For Each Monkvp In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
                    sName = "%" & Monkvp.Value.NomDeLaSubroutine
                    mToolLV.Items.Add(sName)
                    mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = 0
                Next
                mToolLV.EndUpdate()
            End If

            mToolLV.Left = IP3.X
            mToolLV.Top = IP3.Y

            If N = -1 Then
                mToolLV.Visible = False
            Else

                If Not (mToolLV.Visible) Then mToolLV.AffichageFlottant()
                mToolLV.Items(N).Selected = True
                mToolLV.Items(N).Focused = True
                IsMacroFonc = True
            End If

        ElseIf WhereAreWe = "INPROC" And DebMot.TrimStart = FirstMots Then
            'ouverture du menu déroulant
            If DebMot = "" Then GoTo CacheListe
            ' Option list while the caret is still on the first word of a statement inside a Proc.
            ' The names come from RenvoiTabProc with slot 0 empty, so the rows are items 1 to
            ' UBound, with image X - 1 and selected row N - 1. A procedure without options closes
            ' the list.
            ReDim oFonc1(0)
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then
                RenvoiTabProc(ProcEnCours, oFonc1)
            End If
            If UBound(oFonc1) = 0 Then GoTo CacheListe
            Array.Sort(oFonc1)
            N = -1
            ReDim oDefFonc1(oFonc1.Length - 1)

            ' N is the last option whose upper-cased name starts with the typed word.
            For X = 1 To UBound(oFonc1)
                If oFonc1(X).ToUpper.StartsWith(FirstMots) Then N = X
            Next X

            If Not (mToolLV.Visible And mToolLV.Items.Count = oFonc1.Length - 1) Then
                mToolLV.BeginUpdate()
                'En 16X16
                mToolLV.SmallImageList.Images.Clear()
                mToolLV.SmallImageList.ImageSize = New Size(16, 16)
                mToolLV.SmallImageList.ColorDepth = ColorDepth.Depth32Bit

                mToolLV.SetBounds(IP3.X, IP3.Y, 150, 200)
                mToolLV.Items.Clear()
                mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
                mToolLV.SelectionStart = mText.SelectionStart
                Dim Pp As Config.MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)
                Dim OP As Config.MyOption
                For X = 1 To UBound(oFonc1)
                    mToolLV.Items.Add(oFonc1(X))
                    OP = Pp(oFonc1(X))
                    oDefFonc1(X) = OP.Symbole
                    mToolLV.SmallImageList.Images.Add(MySymbole.GetBitmap(oDefFonc1(X), True, New RectangleF(0, 0, 16, 16)))
                    mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = X - 1
                Next
                mToolLV.EndUpdate()
            End If
            mToolLV.Left = IP3.X
            mToolLV.Top = IP3.Y

            If N = -1 Then
                mToolLV.Visible = False
            Else

                If Not (mToolLV.Visible) Then mToolLV.AffichageFlottant()
                mToolLV.Items(N - 1).Selected = True
                mToolLV.Items(N - 1).Focused = True
                IsProcedureOption = True
            End If
        ElseIf WhereAreWe = "INPROC" And OptionEnCours <> Nothing Then
            ' Argument list once an option is typed: enumerated values when LookForProc found an
            ' enumerated argument before the caret, otherwise the option's argument names.
            ReDim oFonc1(0)
            Dim Str As String
            Dim Opt As Config.MyOption
            Dim IL As New Generic.List(Of Bitmap)
            If ArgumentEnCours <> Nothing Then
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)(OptionEnCours).IsAvecArguments Then
                        RenvoiTabEnumTypeArguments(ProcEnCours, OptionEnCours, ArgumentEnCours, oFonc1)
                        RenvoiTabEnumTypeArgumentsImageListe(ProcEnCours, OptionEnCours, ArgumentEnCours, IL)
                    End If
                End If
            Else
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then
                    If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)(OptionEnCours).IsAvecArguments Then
                        RenvoiTabArguments(ProcEnCours, OptionEnCours, oFonc1)
                    End If
                End If
            End If


            ' Images supplied by the argument replace the symbols and set the row image size from
            ' the first image; without them each row gets its symbol at 16 by 16.
            mToolLV.SmallImageList.Images.Clear()
            If Not IL Is Nothing AndAlso IL.Count > 0 Then
                Dim Size As Size = IL(0).Size
                mToolLV.SmallImageList.ImageSize = Size
                mToolLV.SmallImageList.ColorDepth = ColorDepth.Depth32Bit
                For I As Integer = 0 To IL.Count - 1
                    mToolLV.SmallImageList.Images.Add(IL(I))
                Next
            End If
            '-------------------------------------------------------------------------

            If oFonc1 Is Nothing Then GoTo CacheListe
            Array.Sort(oFonc1)
            N = -1
            Opt = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)(OptionEnCours)
            ReDim oDefFonc1(oFonc1.Length - 1)

            For X = 1 To UBound(oFonc1)
                Str = oFonc1(X).Replace("=", "").Replace(" ", "")
                ' For value lists every row takes the argument's own symbol; for name lists the "
                ' =" is stripped to find each argument.
                oDefFonc1(X) = Opt.Args(If(ArgumentEnCours <> Nothing, ArgumentEnCours, Str)).Symbole
                If oFonc1(X).ToUpper.StartsWith(LastWordSel.ToUpper) Then N = X
            Next X

            If Not (mToolLV.Visible And mToolLV.Items.Count = oFonc1.Length - 1) Then
                mToolLV.BeginUpdate()

                mToolLV.SetBounds(IP3.X, IP3.Y, 150, 200)
                mToolLV.Items.Clear()
                mToolLV.Columns.Clear()
                ' An image 150 pixels wide fills the whole list, so the name column gets no width;
                ' otherwise the column takes what the image leaves of 150.
                If mToolLV.SmallImageList.ImageSize.Width = 150 Then
                    mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 0, HorizontalAlignment.Left)
                    mToolLV.Columns(0).Width = 0
                Else
                    mToolLV.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150 - mToolLV.SmallImageList.ImageSize.Width, HorizontalAlignment.Left)
                End If

                mToolLV.SelectionStart = mText.SelectionStart

                For X = 1 To UBound(oFonc1)
                    mToolLV.Items.Add(oFonc1(X))
                    If IL.Count = 0 Then
                        mToolLV.SmallImageList.Images.Add(MySymbole.GetBitmap(oDefFonc1(X), True, New RectangleF(0, 0, 16, 16)))
                    End If

                    mToolLV.Items(mToolLV.Items.Count - 1).ImageIndex = mToolLV.Items.Count - 1
                Next
                mToolLV.EndUpdate()
            End If
            mToolLV.Left = IP3.X
            mToolLV.Top = IP3.Y

            If N = -1 Then
                mToolLV.Visible = False
            Else

                If Not (mToolLV.Visible) Then mToolLV.AffichageFlottant()
                mToolLV.Items(N - 1).Selected = True
                mToolLV.Items(N - 1).Focused = True
                IsOptionArgument = True
            End If
        ElseIf WhereAreWe = "INTAB" Then
            ' Tab branch: the statement must hold an '=' followed later by '(', and a function
            ' name must stand before the open parenthesis enclosing the caret; then the parameter
            ' tip for that function opens.
            St = Split(LTrim(DebMot), "=")
            If UBound(St) <= 0 Then
                GoTo CacheListe
            End If
            If InStr(InStr(1, DebMot, "="), DebMot, "(") = 0 Then
                GoTo CacheListe
            End If
            StAide = GetWordFonc.ToUpper
            If StAide = "" Then
                GoTo CacheListe
            End If
            SetToolTipFoncTab(StAide, IP3)
            IsTabFunction = True
            If Not IsTabFunction And Not IsProcedure And Not IsMacroFonc And Not IsProcedureOption Then GoTo CacheListe
        ElseIf WhereAreWe = "INMATRIX" Then
            ' The Matrix branch applies the same '=' and '(' checks and only sets IsMatFunction;
            ' no tip opens for it here.
            St = Split(LTrim(DebMot), "=")
            If UBound(St) <= 0 Then
                GoTo CacheListe
            End If
            If InStr(InStr(1, DebMot, "="), DebMot, "(") = 0 Then
                GoTo CacheListe
            End If
            StAide = GetWordFonc.ToUpper
            If IsNothing(StAide) Then
                GoTo CacheListe
            End If
            IsMatFunction = True
            If Not IsTabFunction And Not IsMatFunction And Not IsProcedure And Not IsMacroFonc And Not IsProcedureOption Then GoTo CacheListe
        End If


        ' Reaching this point without a jump keeps the helpers as they were set; only an option
        ' list whose statement holds more than its first word falls through to be hidden.
        If IsProcedureOption And LTrim(DebMot) <> FirstMots Then
            IsProcedureOption = False
        Else
            Exit Sub
        End If

' Hides both helpers and disposes mListe and mFonc; a field that is Nothing raises inside its Try,
' and the error is ignored.
CacheListe:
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

    End Sub

    ''' <summary>
    ''' Opens the parameter tip for each table function whose upper-cased name equals Mot, passing
    ''' the 0-based index of the parameter being typed from NumParmFonc. The tip is moved to PtRes
    ''' only when it is hidden.
    ''' </summary>
    Private Sub SetToolTipFoncTab(ByVal Fs As Config.MyTabFoncs, ByVal Mot As String, ByVal PtRes As Point)
        Dim Nbr As Integer
        Dim d As DictionaryEntry
        Dim tFonc As Config.MyTabFonc
        Dim sTemp() As String

        Nbr = NumParmFonc()
        For Each d In Fs
            tFonc = d.Value
            If Mot = tFonc.NomDeLaFonction.ToUpper Then
                sTemp = Split(tFonc.ParametresDeLaFonction, ",")

                mToolFonc.WhereAreWe = WhereAreWe
                mToolFonc.IsTabFonc = True
                mToolFonc.ItemAdd(tFonc, Nbr - 1)

                If Not mToolFonc.Visible Then
                    mToolFonc.Left = PtRes.X
                    mToolFonc.Top = PtRes.Y
                    mToolFonc.AffichageFlottant()
                End If
            End If
        Next
    End Sub

    Private Sub SetToolTipFoncTab(ByVal Mot As String, ByVal PtRes As Point)
        SetToolTipFoncTab(TabFonctions, Mot, PtRes)
    End Sub

    ''' <summary>
    ''' Counts the 1-based parameter at the caret. It walks back from the character after the caret,
    ''' adds one for each ',' at depth 1, and stops at the unmatched '('. Parentheses on the way
    ''' change the depth, so the commas of nested calls are skipped. Example: "f(a, g(b, c), d" with
    ''' the caret at the end and nothing after it gives 3.
    ''' </summary>
    Public Function NumParmFonc() As Integer
        Dim Niveau, I, NbParm As Integer
        Dim T1 As String
        NbParm = 1
        Niveau = 1
        For I = mText.SelectionStart + 1 To 1 Step -1
            T1 = Mid(mText.Text, I, 1)
            If T1 = "(" Then
                Niveau -= 1
            ElseIf T1 = ")" Then
                Niveau += 1
            ElseIf T1 = "," And Niveau = 1 Then
                NbParm += 1
            End If
            If Niveau < 1 Then Exit For
        Next I

        Return NbParm

    End Function

    ''' <summary>
    ''' Finds the unmatched '(' before the caret with the same depth walk as NumParmFonc and returns
    ''' the word just before it. A stays 0 when there is none, and LastWordFonc(0) returns "".
    ''' Example: "x = sum(a, b" gives "sum".
    ''' </summary>
    Public Function GetWordFonc() As String
        Dim A As Integer
        Dim I As Integer
        Dim Niveau As Integer
        Dim T1 As String

        Niveau = 1
        For I = mText.SelectionStart + 1 To 1 Step -1
            T1 = Mid(mText.Text, I, 1)
            If T1 = "(" Then
                Niveau -= 1
            ElseIf T1 = ")" Then
                Niveau += 1
            End If

            If Niveau < 1 Then
                A = I - 1
                Exit For
            End If
        Next I

        Return LastWordFonc(A)

    End Function

    Public Function GetWordEntier(ByVal Index As Integer) As String
        Dim Before As String = LastWordSel(Index)
        Dim After As String = SuiteWordSel(Index)
        Return Before & After
    End Function

    ''' <summary>
    ''' Reads the font of the character at Pos by selecting it for a moment, then puts the caret
    ''' start back; GetColorChar and GetPointChar do the same for the colour and the screen
    ''' position.
    ''' </summary>
    Public Function GetFontChar(ByVal Pos As Integer) As Drawing.Font
        Dim temp As Integer = mText.SelectionStart
        mText.SelectionStart = Pos
        mText.SelectionLength = 1
        Dim fnt As Font = mText.SelectionFont
        mText.SelectionStart = temp
        Return fnt
    End Function
    Public Function GetColorChar(ByVal Pos As Integer) As Drawing.Color
        Dim temp As Integer = mText.SelectionStart
        mText.SelectionStart = Pos
        mText.SelectionLength = 1
        Dim cl As Color = mText.SelectionColor
        mText.SelectionStart = temp
        Return cl
    End Function
    Public Function GetPointChar(ByVal Pos As Integer) As Drawing.Point
        Dim temp As Integer = mText.SelectionStart
        mText.SelectionStart = Pos
        mText.SelectionLength = 1
        Dim pt As Point = mText.GetPositionFromCharIndex(Pos)
        mText.SelectionStart = temp
        Return pt
    End Function

    ''' <summary>
    ''' The number strip is 40 pixels wide when numbers are on and shrinks to 1 pixel when they are
    ''' off.
    ''' </summary>
    Private Sub mNum_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles mNum.Paint
        If mIsNumber Then
            mNum.Width = 40
            DrawNumber(e.Graphics)
        Else
            mNum.Width = 1
        End If
    End Sub

    ''' <summary>
    ''' Draws line numbers aligned with the visible rows. StartRow counts the whole line heights
    ''' between the top and the caret's row, so the numbering starts StartRow lines above the
    ''' caret's line. Example: caret row at y 50 with 16-pixel lines gives StartRow 3 (50, 34 and 18
    ''' are at least 5, 2 is not), so the caret's line is the fourth number. The caret's line is
    ''' drawn bold in mNumSel, and up to 100 numbers are drawn. Nothing is drawn with a selection or
    ''' a single line.
    ''' </summary>
    Public Sub DrawNumber(ByVal g As Graphics)
        If mText.Lines.Length <= 1 Or mText.SelectionLength > 0 Then Exit Sub
        Dim fnt As Font = mFont
        Dim wdth As SizeF
        Dim PP As Point
        Dim inc, StartRow As Integer
        Dim hV As Single
        wdth = g.MeasureString("Test", fnt)
        PP.X = mText.GetPositionFromCharIndex(mText.SelectionStart).X
        PP.Y = mText.GetPositionFromCharIndex(mText.SelectionStart).Y
        hV = GetHeight(g)
        StartRow = 0
        While PP.Y - StartRow * hV >= 5
            StartRow += 1
        End While
        g.Clear(mNumBack)
        inc = 0
        For i As Integer = mText.GetLineFromCharIndex(mText.SelectionStart) + 1 - StartRow To mText.GetLineFromCharIndex(mText.SelectionStart) + 100 - StartRow

            If i <= mText.Lines.Length Then
                If i = mText.GetLineFromCharIndex(mText.SelectionStart) + 1 Then
                    Using fntB As New Font(fnt, FontStyle.Bold), brS As New SolidBrush(mNumSel)
                        g.DrawString(i.ToString, fntB, brS, 5, hV * inc)
                    End Using
                Else
                    Using brN As New SolidBrush(mNumNormal)
                        g.DrawString(i.ToString, fnt, brN, 5, hV * inc)
                    End Using
                End If
                inc += 1
            End If

        Next
        ' Focus is handed back to the text after painting.
        mText.Focus()
    End Sub

    ''' <summary>
    ''' Line height as the Y distance between character 0 and the first character on a lower row;
    ''' DrawNumber calls this only when there is more than one line. Without lines, the font's
    ''' measured height is used.
    ''' </summary>
    Private Function GetHeight(ByVal g As Graphics) As Single
        Dim pt1, pt2 As Point
        Dim i As Integer
        If mText.Lines.Length > 0 Then
            pt1.Y = mText.GetPositionFromCharIndex(0).Y
            pt2.Y = pt1.Y
            i = 1
            While pt2.Y - pt1.Y = 0
                pt2.Y = mText.GetPositionFromCharIndex(i).Y
                i += 1
            End While
            Return (pt2.Y - pt1.Y)
        Else
            Return g.MeasureString("Test", mFont).Height
        End If
    End Function

    ''' <summary>
    ''' Hides every helper that exists and skips those that are Nothing.
    ''' </summary>
    Public Sub CacheAide()
        If Not mFonc Is Nothing Then
            mFonc.Visible = False
        End If
        If Not mListe Is Nothing Then
            mListe.Visible = False
        End If
        If Not mToolLV Is Nothing Then
            mToolLV.Visible = False
        End If
        If Not mToolFonc Is Nothing Then
            mToolFonc.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Shows mFonc and mListe again when they exist; the completion list and parameter tip are not
    ''' reopened here.
    ''' </summary>
    Public Sub AfficheAide()
        If Not mFonc Is Nothing Then
            mFonc.Visible = True
        End If
        If Not mListe Is Nothing Then
            mListe.Visible = True
        End If
    End Sub

#End Region

End Class
