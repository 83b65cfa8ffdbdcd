' Colours and recases one statement of the editor's script language. The text sits in TexteLigne
' and also in a private RichTextBox RT; every match position found in TexteLigne is applied to RT
' as a selection, so both must hold the same text. Colorier resets RT to the normal style and
' works out which characters lie inside quotes. It then dispatches on WhereAreWe (proc, tab,
' database, matrix or none) to handlers that select spans and call Change with a colour index.
' FormatLigne and FormatCase rewrite TexteLigne itself (spacing and keyword casing), and
' RemplaceLigne copies RT over the ';'-delimited part of the editor box that holds a given
' position, keeping the view where it was.
Option Strict On
Imports Selrazo.Config.Configuration
Imports Selrazo.Config

Friend Class MyLigne
    Implements ICloneable

#Region "Scroll & Refresh"
    ''' <summary>
    ''' Win32 rich edit message numbers, defined as offsets from WM_USER as in the Windows headers;
    ''' they go with the two SendMessage declarations below.
    ''' </summary>
    Private Const WM_USER As Integer = 1024
    Private Const EM_GETSCROLLPOS As Integer = (WM_USER + 221)
    Private Const EM_SETSCROLLPOS As Integer = (WM_USER + 222)
    Private Const WM_SETREDRAW As Integer = 11
    Private Const EM_GETEVENTMASK As Integer = (WM_USER + 59)
    Private Const EM_SETEVENTMASK As Integer = (WM_USER + 69)

    ''' <summary>
    ''' Declared from the same user32 SendMessage entry point as the next declaration, so that
    ''' lParam can be marshalled either as a POINT by reference (scroll position messages) or as an
    ''' IntPtr.
    ''' </summary>
    Private Declare Auto Function SendScrollPosMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, _
                                                                             ByVal Msg As Integer, _
                                                                             ByVal wParam As IntPtr, _
                                                                             ByRef lParam As POINT) As Integer

    Private Declare Auto Function SendMessage Lib "user32.dll" (ByVal hWnd As IntPtr, _
                                             ByVal Msg As Integer, _
                                             ByVal wParam As Integer, _
                                             ByRef lParam As IntPtr) As IntPtr

    ''' <summary>
    ''' Same layout as the Win32 POINT, two 32-bit integers, so it can be passed by reference with
    ''' EM_GETSCROLLPOS and EM_SETSCROLLPOS.
    ''' </summary>
    Private Structure POINT
        Public x As Integer
        Public y As Integer
    End Structure
#End Region

    ''' <summary>
    ''' The statement being formatted and coloured; it may span several line feeds, since
    ''' FormatLigne splits it on Lf. FormatLigne and FormatCase replace it, and Colorier reads it.
    ''' </summary>
    Friend TexteLigne As String
    ''' <summary>
    ''' Scratch box that receives the colours. Colorier only changes its formatting, never its text,
    ''' so its text must already equal TexteLigne; RemplaceLigne copies its whole content into the
    ''' editor.
    ''' </summary>
    Friend RT As New RichTextBox
    Friend SelDeb As Integer
    Friend SelFin As Integer
    Friend CommentLignePrecedente As Boolean
    Friend CommentLigneSuivante As Boolean
    ''' <summary>
    ''' Block the line belongs to; it picks the handler in Colorier and the keyword set in
    ''' FormatCase.
    ''' </summary>
    Friend WhereAreWe As Selrazo.Config.MyCodeFonctions.TypeWhereAreWe = Selrazo.Config.MyCodeFonctions.TypeWhereAreWe.NoWhere
    ''' <summary>
    ''' Name of the enclosing proc. GestionOPTIONPROC and FormatCase look its options up by this
    ''' name and skip options when it is empty or unknown.
    ''' </summary>
    Friend ProcEnCours As String
    Friend OptionEnCours As String
    ''' <summary>
    ''' Depths of the For, If, Select and While blocks around the line. A depth above zero lets
    ''' closing words such as Next, EndIf or Wend be coloured, and a nonzero For, If or While depth
    ''' narrows which tab and database keywords are coloured.
    ''' </summary>
    Friend NiveauFor As Integer
    Friend NiveauIf As Integer
    Friend NiveauSelect As Integer
    Friend NiveauWhile As Integer
    Friend IsColored As Boolean = False
    Friend IsWhereDefined As Boolean = False
    ''' <summary>
    ''' Base font. Every colour change builds a new Font from it with the style of the chosen
    ''' category, so family and size stay the same across categories.
    ''' </summary>
    Private mFont As New Font("Arial", 8, FontStyle.Regular)

    ''' <summary>
    ''' Style and colour for each highlight category, copied from the editor settings by
    ''' ReInitOptions and applied by Change.
    ''' </summary>
    Private ColTabProc As Selrazo.Config.FontCONFIG
    Private ColProcédure As Selrazo.Config.FontCONFIG
    Private ColMath As Selrazo.Config.FontCONFIG
    Private ColCode As Selrazo.Config.FontCONFIG
    Private ColOp As Selrazo.Config.FontCONFIG
    Private ColLogique As Selrazo.Config.FontCONFIG
    Private ColOper As Selrazo.Config.FontCONFIG
    Private ColChaine As Selrazo.Config.FontCONFIG
    Private ColCommentaires As Selrazo.Config.FontCONFIG
    Private ColMacro As Selrazo.Config.FontCONFIG
    Private ColMacroFonc As Selrazo.Config.FontCONFIG
    Private ColNormale As Selrazo.Config.FontCONFIG
    Private ColBackGround As Color
    Private Lang() As String
    Private Base() As String
    ''' <summary>
    ''' Keyword tables filled by Initialisation. Lookups against them ignore case; the casing
    ''' written there is the one FormatCase restores.
    ''' </summary>
    Private MotCleTab() As String
    Private MotCleDatabase() As String
    Private MacroLang() As String
    Private MacroFonc() As String

    ''' <summary>
    ''' Characters that may stand next to a word for ReplaceFonc to treat it as a whole word: line
    ''' feed, carriage return, ';', arithmetic operators, '=', brackets and space.
    ''' </summary>
    Const ListeCharSpe As String = ControlChars.Lf & ControlChars.Cr & ";+-*/^=() "
    Const ListeMathChar As String = "+-*/^()=<> "


    ''' <summary>
    ''' The keyword tables are filled before the settings are read. Both steps run for every new
    ''' instance, including the one built by Clone.
    ''' </summary>
    Sub New()
        Initialisation()
        ReInitOptions()
    End Sub

    ''' <summary>
    ''' Copies the current editor settings into the fields. Change and AnnuleSpecial read only these
    ''' copies, so settings changed after the last call take effect only when this runs again. It
    ''' also gives RT the configured font, both as its default font and as its selection font.
    ''' </summary>
    Sub ReInitOptions()
        ColTabProc = Config.Déclarations.CONFIG.EDITEUR.TabProc
        ColProcédure = Config.Déclarations.CONFIG.EDITEUR.Procédure
        ColMath = Config.Déclarations.CONFIG.EDITEUR.Math
        ColCode = Config.Déclarations.CONFIG.EDITEUR.Code
        ColOp = Config.Déclarations.CONFIG.EDITEUR.OptionsProc
        ColLogique = Config.Déclarations.CONFIG.EDITEUR.Logique
        ColOper = Config.Déclarations.CONFIG.EDITEUR.Operateur
        ColChaine = Config.Déclarations.CONFIG.EDITEUR.Chaine
        ColCommentaires = Config.Déclarations.CONFIG.EDITEUR.Commentaires
        ColMacro = Config.Déclarations.CONFIG.EDITEUR.Macro
        ColMacroFonc = Config.Déclarations.CONFIG.EDITEUR.MacroFonc
        ColNormale = Config.Déclarations.CONFIG.EDITEUR.NORMALE
        ColBackGround = Config.Déclarations.CONFIG.EDITEUR.BackColor
        mFont = Config.Déclarations.CONFIG.EDITEUR.Font
        RT.Font = mFont
        RT.SelectionFont = mFont
    End Sub

#Region "Initialisation"
    Sub Initialisation()
        ReDim Base(12)
        Base(0) = "Proc"
        Base(1) = "Tab"
        Base(2) = "Finproc"
        Base(3) = "Matrix"
        Base(4) = "FinMatrix"
        Base(5) = "TabInMat"
        Base(6) = "MatInTab"
        Base(7) = "Dim"
        Base(8) = "Fintab"
        Base(9) = "Carte"
        Base(10) = "FinCarte"
        Base(11) = "Database"
        Base(12) = "Findatabase"
        ReDim MotCleTab(26)
        MotCleTab(0) = "Retain"
        MotCleTab(1) = "Ouvre"
        MotCleTab(2) = "Stock"
        MotCleTab(3) = "MacVar"
        MotCleTab(4) = "Keep"
        MotCleTab(5) = "Drop"
        MotCleTab(6) = "Format"
        MotCleTab(7) = "By"
        MotCleTab(8) = "FullMerge"
        MotCleTab(9) = "LeftMerge"
        MotCleTab(10) = "RightMerge"
        MotCleTab(11) = "InnerMerge"
        MotCleTab(12) = "FullJoin"
        MotCleTab(13) = "LeftJoin"
        MotCleTab(14) = "RightJoin"
        MotCleTab(15) = "InnerJoin"
        MotCleTab(16) = "Delete"
        MotCleTab(17) = "Where"
        MotCleTab(18) = "Rename"
        MotCleTab(19) = "Label"
        MotCleTab(20) = "ListeMacVar"
        MotCleTab(21) = "Length"
        MotCleTab(22) = "Declare"
        MotCleTab(23) = "PrimaryKey"
        MotCleTab(24) = "ForeignKey"
        MotCleTab(25) = "DefaultValue"
        MotCleTab(26) = "CheckValue"
        ' Entries that contain a space are phrases. IsMotCleDatabase splits them on the space and
        ' compares them word by word. GestionMOTCLEDATABASE searches them exactly as written here,
        ' so only this casing is coloured.
        ReDim MotCleDatabase(34)
        MotCleDatabase(0) = "Insert Into"
        MotCleDatabase(1) = "Alter Table"
        MotCleDatabase(2) = "Drop Table"
        MotCleDatabase(3) = "Create Table"
        MotCleDatabase(4) = "Select"
        MotCleDatabase(5) = "Inner Join"
        MotCleDatabase(6) = "Left Join"
        MotCleDatabase(7) = "Right Join"
        MotCleDatabase(8) = "Full Join"
        MotCleDatabase(9) = "C"
        MotCleDatabase(10) = "Bool"
        MotCleDatabase(11) = "Int16"
        MotCleDatabase(12) = "Int32"
        MotCleDatabase(13) = "Int64"
        MotCleDatabase(14) = "Numeric"
        MotCleDatabase(15) = "Float"
        MotCleDatabase(16) = "Simple"
        MotCleDatabase(17) = "TinyInt"
        MotCleDatabase(18) = "DateTime"
        MotCleDatabase(19) = "Time"
        MotCleDatabase(20) = "SmallDatetime"
        MotCleDatabase(21) = "Where"
        MotCleDatabase(22) = "Update"
        MotCleDatabase(23) = "Delete From"
        MotCleDatabase(24) = "Set"
        MotCleDatabase(25) = "From"
        MotCleDatabase(26) = "Add PrimaryKey"
        MotCleDatabase(27) = "Add ForeignKey"
        MotCleDatabase(28) = "Add Column"
        MotCleDatabase(29) = "Drop ForeignKey"
        MotCleDatabase(30) = "Drop Column"
        MotCleDatabase(31) = "Reference"
        MotCleDatabase(32) = "Values"
        MotCleDatabase(33) = "Use"
        MotCleDatabase(34) = "Drop PrimaryKey"

        ' Language keywords start with '%'. GestionMACROLANGAGE compares them with whole words of
        ' the line, ignoring case, and FormatCase rewrites them in this casing.
        ReDim MacroLang(16)
        MacroLang(0) = "%Then"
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
        MacroLang(16) = "%Break"

        ' Built-in macro functions. They are coloured and recased only when the name is directly
        ' followed by '('.
        ReDim MacroFonc(6)
        MacroFonc(0) = "%InputBox"
        MacroFonc(1) = "%NObs"
        MacroFonc(2) = "%NVars"
        MacroFonc(3) = "%Existe"
        MacroFonc(4) = "%DirExiste"
        MacroFonc(5) = "%FreeFile"
        MacroFonc(6) = "%Sleep"

        ReDim Lang(14)
        Lang(0) = "EndSelect"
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
        Lang(14) = "Reference"
        WhereAreWe = Config.MyCodeFonctions.TypeWhereAreWe.NoWhere
        ProcEnCours = ""

    End Sub
#End Region

#Region "Gestion MOTCLETAB"
    ''' <summary>
    ''' Looks up one word in MotCleTab, ignoring case. In VB, comparing a String with Nothing using
    ''' = treats Nothing as an empty string, so an empty word also returns False.
    ''' </summary>
    Private Function IsMotCleTab(ByVal Mot As String) As Boolean
        If Mot = Nothing Then Return False
        For k As Integer = 0 To MotCleTab.Length - 1
            If Mot.ToUpper = MotCleTab(k).ToUpper Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' True for Ouvre and the four Merge and four Join words. Lines that start with one of these
    ''' may carry Where, Rename, Keep or Drop = ( lists. The caller passes the first word of the
    ''' line.
    ''' </summary>
    Private Function IsOuvreOrJoin(ByVal Mot As String) As Boolean
        If Mot.ToUpper = "OUVRE" Or Mot.ToUpper = "FULLMERGE" Or Mot.ToUpper = "LEFTMERGE" Or Mot.ToUpper = "RIGHTMERGE" Or Mot.ToUpper = "INNERMERGE" Or Mot.ToUpper = "FULLJOIN" Or Mot.ToUpper = "LEFTJOIN" Or Mot.ToUpper = "RIGHTJOIN" Or Mot.ToUpper = "INNERJOIN" Then Return True
        Return False
    End Function
#End Region

#Region "Gestion MOTCLEDATABASE"
    ''' <summary>
    ''' True when any keyword phrase appears as consecutive words anywhere in Mots, ignoring case.
    ''' Each phrase is split on spaces and slid over Mots, and positions where it would run past the
    ''' end are skipped. Example: {"create","table","t1"} matches "Create Table" at k = 0.
    ''' Single-word entries such as "Set" or "C" match any word of the line, not only the first.
    ''' </summary>
    Private Function IsMotCleDatabase(ByVal Mots As String()) As Boolean
        If Mots Is Nothing Then Return False
        For t As Integer = 0 To MotCleDatabase.Length - 1
            Dim tmpW As String() = MotCleDatabase(t).Split(" "c)

            For k As Integer = 0 To Mots.Length - 1
                If tmpW.Length + k <= Mots.Length Then
                    Dim IsMotCle As Boolean = True
                    For n As Integer = 0 To tmpW.Length - 1
                        ' A single mismatch clears IsMotCle; the inner loop still runs to the end
                        ' of the phrase.
                        If tmpW(n).ToUpper <> Mots(n + k).ToUpper Then IsMotCle = False
                    Next
                    If IsMotCle Then Return True
                End If
            Next
        Next
        Return False
    End Function
#End Region

#Region "Gestion COMMENTAIRES"
    ''' <summary>
    ''' A line whose first non-blank character is '$' is coloured whole as a comment. Colorier keeps
    ''' going after this, so handlers called later can recolour parts of such a line.
    ''' </summary>
    Private Sub GestionCOMMENTAIRE(ByVal Ligne As String) '10

        If Ligne.Trim.StartsWith("$") Then
            ' The selection starts at offset 0 and covers the untrimmed line, leading blanks
            ' included.
            RT.SelectionStart = 0
            RT.SelectionLength = Ligne.Length
            Change(10)
        End If
    End Sub
#End Region

#Region "Gestion MACROLANGAGE"
    ''' <summary>
    ''' Splits the trimmed line on single spaces and compares each word with the '%' keywords,
    ''' ignoring case. The word as typed is then passed to HighligthExpression, which searches it
    ''' with case and colours only its first unquoted occurrence. A keyword written twice is looked
    ''' up twice, but only its first occurrence gets coloured.
    ''' </summary>
    Private Sub GestionMACROLANGAGE(ByVal Ligne As String, ByVal InQ() As Boolean)
        Dim tmp As String = Ligne.Replace(ControlChars.Lf, "").Trim
        Dim Temp As String() = tmp.Split(" "c)
        Dim i, j As Integer
        For i = 0 To Temp.Length - 1
            For j = 0 To MacroLang.Length - 1
                If MacroLang(j).ToUpper = Temp(i).ToUpper Then '11
                    HighligthExpression(Ligne, Temp(i), InQ, 11, 0, 0, True)
                End If
            Next
        Next
    End Sub
#End Region

#Region "Gestion MACROFONCTIONSINTERNES"
    ''' <summary>
    ''' For each built-in macro function, finds every "name(" in the line with a case-sensitive
    ''' InStr. It colours the name without its bracket, unless the name's first character is inside
    ''' quotes. InStr is 1-based, so SelectionStart is l - 1, and InQ(l) is the flag of that same
    ''' character.
    ''' </summary>
    Private Sub GestionMACROFONCTIONSINTERNES(ByVal Ligne As String, ByVal InQ() As Boolean)
        Dim i, l As Integer
        For j As Integer = 0 To MacroFonc.Length - 1
            l = 1 : i = InStr(1, Ligne, MacroFonc(j) & "(")
            Do While i > 0
                ' On the first pass l is 1, so this finds the same position i already holds. Each
                ' later search starts one past the previous match, and the loop ends when InStr
                ' returns 0.
                l = InStr(l, Ligne, MacroFonc(j) & "(")
                If Not InQ(l) Then RT.SelectionStart = l - 1 : RT.SelectionLength = MacroFonc(j).Length : Change(12)
                l = InStr(l + 1, Ligne, MacroFonc(j) & "(")
                i = l
            Loop
        Next
    End Sub
#End Region

#Region "Gestion MACROFONCTIONS"
    ''' <summary>
    ''' Same scan as GestionMACROFONCTIONSINTERNES, applied to the user macro subroutines held in
    ''' the editor settings. Their names are stored without '%', so the pattern adds it and the
    ''' coloured length is the name plus one.
    ''' </summary>
    Private Sub GestionMACROFONCTIONS(ByVal Ligne As String, ByVal InQ() As Boolean)
        Dim i, l As Integer
        For Each p As KeyValuePair(Of String, MySubRoutine) In Config.Déclarations.CONFIG.EDITEUR.FoncMacros
            l = 1 : i = InStr(1, Ligne, "%" & p.Value.NomDeLaSubroutine & "(")
            Do While i > 0
                l = InStr(l, Ligne, "%" & p.Value.NomDeLaSubroutine & "(")
                If Not InQ(l) Then RT.SelectionStart = l - 1 : RT.SelectionLength = p.Value.NomDeLaSubroutine.Length + 1 : Change(12)
                l = InStr(l + 1, Ligne, "%" & p.Value.NomDeLaSubroutine & "(")
                i = l
            Loop
        Next
    End Sub
#End Region

#Region "Gestion PROC"

    ''' <summary>
    ''' The first word, compared with "PROC" ignoring case, tells a proc header from an option line
    ''' inside the proc.
    ''' </summary>
    Private Sub GestionPROCGLOBAL(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If Temp(0).ToUpper = "PROC" Then
            GestionNOMPROC(Ligne, Temp, InQ)
        Else
            GestionOPTIONPROC(Ligne, Temp, InQ)
        End If
    End Sub

    ''' <summary>
    ''' Colours the opening word, then the second word when it names a known proc. The second word
    ''' is upper-cased before it is compared with NomProc, so a stored name matches only if it has
    ''' no lower-case letters.
    ''' </summary>
    Private Sub GestionNOMPROC(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean) '1, 2
        Dim i As Integer
        HighligthExpression(Ligne, Temp(0), InQ, 1, 0, 0, True)
        If Temp.Length > 1 Then
            For i = 0 To Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1
                If Temp(1).ToUpper = Config.Déclarations.CONFIG.GENERAL.mProcs(i).NomProc Then
                    HighligthExpression(Ligne, Temp(1), InQ, 2, 0, 0, True)
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Runs only when ProcEnCours names a proc known to the settings; an empty name exits too,
    ''' since = Nothing is also true for "". The first word is compared with each option name,
    ''' ignoring case. A match colours the option word, each argument name found in the line, the
    ''' operators " = " and the quoted text.
    ''' </summary>
    Private Sub GestionOPTIONPROC(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean) '6 Args, 8 SubArgs, 9 Chaine
        Dim i, j As Integer
        If ProcEnCours = Nothing Then Exit Sub
        If Not Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) Then Exit Sub
        Dim P As MyProc = Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)
        For i = 0 To P.Count - 1
            If P(i).Nom.ToUpper = Temp(0).ToUpper Then
                '6 Options
                HighligthExpression(Ligne, Temp(0), InQ, 6, 0, 0, True)
                Dim O As MyOption = P(i)
                If O.Args IsNot Nothing Then
                    'Colorier les arguments
                    Dim Arg As MyArg, l As Integer
                    For j = 0 To O.Args.Count - 1
                        Arg = O.Args(j)
                        ' Searches the upper-cased line, starting at position Temp(0).Length + 2,
                        ' for a space followed by the argument name as stored. Only the first
                        ' occurrence of each argument is coloured.
                        l = InStr(Temp(0).Length + 2, Ligne.ToUpper, " " & Arg.Nom)
                        If l > 0 AndAlso Not InQ(l) Then
                            ' l is the 1-based position of the space before the name, which is
                            ' also the 0-based index of the name's first character, so no minus
                            ' one is needed here. Example: "OPT X A=1" gives l = 6 for " A", and
                            ' index 6 is the 'A'.
                            RT.SelectionStart = l : RT.SelectionLength = Arg.Nom.Length : Change(3)
                        End If
                    Next
                    'Colorer la valeur par defaut des arguments
                    HighligthExpression(Ligne, " = ", InQ, 8)
                    HighligthChaine(Ligne, 9, InQ)
                End If
            End If
        Next
    End Sub

#End Region

#Region "Gestion TAB"
    ''' <summary>
    ''' Colours the first unquoted Tab word. It then colours the word of each "Where = (", "Rename =
    ''' (", "Keep = (" or "Drop = (" list as a keyword, followed by the operators. The list words
    ''' are found with case and exact spacing, and their quote flags are not read.
    ''' </summary>
    Private Sub GestionTAB(ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean) 'cas spécial a cause du where = (
        HighligthExpression(Ligne, Mot, InQ, 1, 0, 0, True)
        Dim Temp As String = "Where Rename Keep Drop"
        Dim Li As String() = Temp.Split(" "c)
        Dim j, i As Integer
        For j = 0 To UBound(Li)
            i = InStr(1, Ligne, Li(j) & " = (")
            While i > 0
                Dim SelBegin As Integer = i
                RT.SelectionStart = SelBegin - 1
                RT.SelectionLength = Li(j).Length
                Change(4)
                ' Resumes the search just past the word, so every list of that kind in the line is
                ' coloured.
                i = InStr(i + Len(Li(j)), Ligne, Li(j) & " = (")
            End While
        Next
        GestionOPERATEURSLOGIQUES(Ligne, InQ)
    End Sub
#End Region

#Region "Gestion DATABASE"
    ''' <summary>
    ''' Colours the first unquoted occurrence of the opening word as a table name.
    ''' </summary>
    Private Sub GestionDATABASE(ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean) '1
        HighligthExpression(Ligne, Mot, InQ, 1, 0, 0, True)
    End Sub

    ''' <summary>
    ''' The opening word takes priority over keyword phrases. In either case strings, operators and
    ''' control flow are then coloured as in a tab block.
    ''' </summary>
    Private Sub GestionDATABASEGLOBAL(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If Temp(0).ToUpper = "DATABASE" Then
            GestionDATABASE(Ligne, Temp(0), InQ)
        ElseIf IsMotCleDatabase(Temp) Then
            GestionMOTCLEDATABASE(Ligne, Temp, InQ)
        End If
        GestionCODETAB(Ligne, Temp, InQ)
    End Sub

    ''' <summary>
    ''' Colours every unquoted occurrence of the phrase followed by a space. It also colours every
    ''' occurrence followed by a line feed, with the length cut by one so the line feed keeps its
    ''' style. The search keeps case, so only the casing FormatCase writes is coloured.
    ''' </summary>
    Private Sub GestionMOTCLEDATABASE(ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)
        HighligthExpression(Ligne, Mot & " ", InQ, 1)
        HighligthExpression(Ligne, Mot & ControlChars.Lf, InQ, 1, -1)
    End Sub

    ''' <summary>
    ''' Tries every phrase of the table, but only when no If, For or While block is open.
    ''' </summary>
    Private Sub GestionMOTCLEDATABASE(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If NiveauIf = 0 And NiveauFor = 0 And NiveauWhile = 0 Then 'Sinon trop complexe
            For k As Integer = 0 To MotCleDatabase.Length - 1
                GestionMOTCLEDATABASE(Ligne, MotCleDatabase(k), InQ)
            Next
        End If
    End Sub

#End Region

#Region "Gestion TAB"
    ''' <summary>
    ''' Handles a line of a tab block: the Tab opener, or the tab keywords when the first word is
    ''' one of them. Every line then gets strings, operators and control flow through
    ''' GestionCODETAB.
    ''' </summary>
    Private Sub GestionTABGLOBAL(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If Temp(0).ToUpper = "TAB" Then
            GestionTAB(Ligne, Temp(0), InQ)
        ElseIf IsMotCleTab(Temp(0)) Then
            GestionMOTCLETAB(Ligne, Temp, InQ)
        End If
        GestionCODETAB(Ligne, Temp, InQ)
    End Sub

    ''' <summary>
    ''' Operators are searched with a space on each side, so "Or" inside "Order" and "&lt;" inside
    ''' "&lt;=" are never taken. Words get colour 7 and comparisons colour 8. Searches keep case:
    ''' lower-case "and", "or" and "in" are coloured only after FormatCase has recased them, while
    ''' eq, ne, le, ge, lt and gt are matched in lower case.
    ''' </summary>
    Private Sub GestionOPERATEURSLOGIQUES(ByVal Ligne As String, ByVal InQ() As Boolean)
        HighligthExpression(Ligne, " Not ", InQ, 7)
        HighligthExpression(Ligne, " And ", InQ, 7)
        HighligthExpression(Ligne, " Or ", InQ, 7)
        HighligthExpression(Ligne, " In ", InQ, 7)
        HighligthExpression(Ligne, " eq ", InQ, 8)
        HighligthExpression(Ligne, " ne ", InQ, 8)
        HighligthExpression(Ligne, " le ", InQ, 8)
        HighligthExpression(Ligne, " ge ", InQ, 8)
        HighligthExpression(Ligne, " lt ", InQ, 8)
        HighligthExpression(Ligne, " gt ", InQ, 8)
        HighligthExpression(Ligne, " = ", InQ, 8)
        HighligthExpression(Ligne, " <= ", InQ, 8)
        HighligthExpression(Ligne, " >= ", InQ, 8)
        HighligthExpression(Ligne, " <> ", InQ, 8)
        HighligthExpression(Ligne, " > ", InQ, 8)
        HighligthExpression(Ligne, " < ", InQ, 8)
    End Sub

    ''' <summary>
    ''' Colours the first unquoted "Mot " and the first unquoted "Mot" followed by a line feed. The
    ''' second selection is one character shorter, so the line feed keeps its style.
    ''' </summary>
    Private Sub GestionMOTCLETAB(ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean) '4
        HighligthExpression(Ligne, Mot & " ", InQ, 1, 0, 0, True)
        HighligthExpression(Ligne, Mot & ControlChars.Lf, InQ, 1, -1, 0, True)
    End Sub

    ''' <summary>
    ''' Inside a block, only Delete, Stock and Where can be coloured, and only their first unquoted
    ''' occurrence followed by a space. Lines opened by Ouvre or by a join or merge word then get
    ''' their option lists and operators coloured.
    ''' </summary>
    Private Sub GestionMOTCLETAB(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If NiveauIf = 0 And NiveauFor = 0 And NiveauWhile = 0 Then 'Sinon trop complexe
            For k As Integer = 0 To MotCleTab.Length - 1
                GestionMOTCLETAB(Ligne, MotCleTab(k), InQ)
            Next
        Else 'Cas spécial où on a ((Mot Condition ) Mot)
            HighligthExpression(Ligne, "Delete ", InQ, 1, 0, 0, True)
            HighligthExpression(Ligne, "Stock ", InQ, 1, 0, 0, True)
            HighligthExpression(Ligne, "Where ", InQ, 1, 0, 0, True)
        End If
        If IsOuvreOrJoin(Temp(0)) Then
            GestionOUVREJOINTAB(Ligne, InQ) 'GestionOuvre/Join 2, 3, 4,7 ([])
        End If
    End Sub

    ''' <summary>
    ''' Same list colouring as the second part of GestionTAB: the word of each "Where = (", "Rename
    ''' = (", "Keep = (" and "Drop = (" is coloured as a keyword, then the operators are coloured.
    ''' </summary>
    Private Sub GestionOUVREJOINTAB(ByVal Ligne As String, ByVal InQ() As Boolean)
        'GestionOuvre/Join 2, 3, 4 ([])
        Dim Temp As String = "Where Rename Keep Drop"
        Dim Li As String() = Temp.Split(" "c)
        Dim j, i As Integer
        For j = 0 To UBound(Li)
            i = InStr(1, Ligne, Li(j) & " = (")
            While i > 0
                RT.SelectionStart = i - 1
                RT.SelectionLength = Li(j).Length
                Change(4)
                i = InStr(i + Li(j).Length, Ligne, Li(j) & " = (")
            End While
        Next
        GestionOPERATEURSLOGIQUES(Ligne, InQ)
    End Sub

    ''' <summary>
    ''' Colours tab functions written as calls (a name followed by '(') outside quotes, in the part
    ''' of the line after the keyword. The line is split on the whole ToSplit string; a line without it
    ''' ("x =" with nothing after) colours nothing. Temp(1) only decides whether the loop is entered; the
    ''' loop then scans Ligne from Temp(0).Length + k. For "x = F(y)" with " = " and k = 3, the scan
    ''' starts at position 4.
    ''' </summary>
    Private Sub GestionFONCTIONSTAB(ByVal Ligne As String, ByVal ToSplit As String, ByVal k As Integer, ByVal InQ() As Boolean)
        Dim Temp As String() = Ligne.Split(New String() {ToSplit}, StringSplitOptions.None)
        If Temp.Length < 2 Then Exit Sub
        Dim Pos, Pos2 As Integer
        For Each de As DictionaryEntry In TabFonctions
            Dim tf As MyTabFonc = CType(de.Value, MyTabFonc)
            Pos = InStr(1, Temp(1), tf.NomDeLaFonction & "(")
            ' Pos2 restarts for each function, so every name is searched over the same part of the
            ' line.
            Pos2 = Temp(0).Length + k
            Do While Pos > 0
                'Faire un split de la ligne et vérifier si la fonction est en dehors des quotes, car des quotes ne peuvent pas enclore une fonction
                Pos2 = InStr(Pos2, Ligne, tf.NomDeLaFonction & "(")
                ' InQ(Pos2) is the quote flag of the name's first character. SelectionStart turns
                ' the 1-based position into a 0-based offset, and the bracket is left out of the
                ' selection.
                If Not InQ(Pos2) Then RT.SelectionStart = Pos2 - 1 : RT.SelectionLength = Len(tf.NomDeLaFonction) : Change(3)
                Pos2 = InStr(Pos2 + 1, Ligne, tf.NomDeLaFonction & "(")
                Pos = Pos2
            Loop
        Next
    End Sub

    ''' <summary>
    ''' Works like GestionFONCTIONSTAB, but takes names from the editor's matrix function list.
    ''' CChar keeps only the first character of ToSplit, so the line is split on that one character,
    ''' and Temp(1) is the text between its first and second occurrence.
    ''' </summary>
    Private Sub GestionFONCTIONSMATRIX(ByVal Ligne As String, ByVal ToSplit As String, ByVal k As Integer, ByVal InQ() As Boolean)
        Dim Temp As String() = Ligne.Split(CChar(ToSplit))
        Dim Pos, Pos2 As Integer
        For Each def As MyDefFONC In Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
            Pos = InStr(1, Temp(1), def.NomDeLaFonction & "(")
            Pos2 = Temp(0).Length + k
            Do While Pos > 0
                'Faire un split de la ligne et vérifier si la fonction est en dehors des quotes, car des quotes ne peuvent pas enclore une fonction
                Pos2 = InStr(Pos2, Ligne, def.NomDeLaFonction & "(")
                If Not InQ(Pos2) Then RT.SelectionStart = Pos2 - 1 : RT.SelectionLength = Len(def.NomDeLaFonction) : Change(3)
                Pos2 = InStr(Pos2 + 1, Ligne, def.NomDeLaFonction & "(")
                Pos = Pos2
            Loop
        Next
    End Sub
#End Region

#Region "Gestion Défaut"
    ''' <summary>
    ''' Colours the first unquoted " While ", " Select " and " If " (each needs a space before it),
    ''' every " Then ", and every " Then;" without its semicolon. It then colours function calls
    ''' after the opening word. k is the length of the opening word plus its space, which is the
    ''' offset GestionFONCTIONSTAB adds to Temp(0).Length.
    ''' </summary>
    Private Sub GestionIFWHILESELECT(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        Dim tmp As String
        Dim k As Integer
        HighligthExpression(Ligne, " While ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " Select ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " If ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " Then;", InQ, 4, -1)
        HighligthExpression(Ligne, " Then ", InQ, 4)
        ' Compared with case, like the test in GestionCODETAB, which calls this only for exactly
        ' If, While or Select, so tmp and k are always set.
        If Temp(0) = "If" Then
            tmp = "If "
            k = 3
        ElseIf Temp(0) = "While" Then
            tmp = "While "
            k = 6
        ElseIf Temp(0) = "Select" Then
            tmp = "Select "
            k = 7
        End If
        GestionFONCTIONSTAB(Ligne, tmp, k, InQ)
    End Sub

    ''' <summary>
    ''' Matrix counterpart of GestionIFWHILESELECT; the only difference is that function names come
    ''' from the matrix function list.
    ''' </summary>
    Private Sub GestionIFWHILESELECTMATRIX(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        Dim tmp As String
        Dim k As Integer
        HighligthExpression(Ligne, " While ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " Select ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " If ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " Then;", InQ, 4, -1)
        HighligthExpression(Ligne, " Then ", InQ, 4)
        If Temp(0) = "If" Then
            tmp = "If "
            k = 3
        ElseIf Temp(0) = "While" Then
            tmp = "While "
            k = 6
        ElseIf Temp(0) = "Select" Then
            tmp = "Select "
            k = 7
        End If
        GestionFONCTIONSMATRIX(Ligne, tmp, k, InQ)
    End Sub
#End Region

#Region "Gestion ElseIf (Then...)"
    ''' <summary>
    ''' "ElseIf " is seven characters long, hence k = 7 for the function scan.
    ''' </summary>
    Private Sub GestionELSEIF(ByVal Ligne As String, ByVal InQ() As Boolean)  'Suite au découpage, colorier chaque sous partie :
        HighligthExpression(Ligne, "ElseIf ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " Then ", InQ, 4)
        HighligthExpression(Ligne, " Then;", InQ, 4, -1)
        Dim tmp As String = "ElseIf "
        GestionFONCTIONSTAB(Ligne, tmp, 7, InQ)
    End Sub

    Private Sub GestionELSEIFMATRIX(ByVal Ligne As String, ByVal InQ() As Boolean)  'Suite au découpage, colorier chaque sous partie :
        HighligthExpression(Ligne, "ElseIf ", InQ, 4, 0, 0, True)
        HighligthExpression(Ligne, " Then ", InQ, 4)
        HighligthExpression(Ligne, " Then;", InQ, 4, -1)
        Dim tmp As String = "ElseIf "
        GestionFONCTIONSMATRIX(Ligne, tmp, 7, InQ)
    End Sub

    ''' <summary>
    ''' The word must be followed by a space, and only its first unquoted occurrence is coloured. k
    ''' = 5 is the length of "Case ".
    ''' </summary>
    Private Sub GestionCASE(ByVal Ligne As String, ByVal InQ() As Boolean)  'Suite au découpage, colorier chaque sous partie :
        HighligthExpression(Ligne, "Case ", InQ, 4, 0, 0, True)
        Dim tmp As String = "Case "
        GestionFONCTIONSTAB(Ligne, tmp, 5, InQ)
    End Sub

    ''' <summary>
    ''' Unlike GestionCASE, this colours every unquoted occurrence of "Case", with or without a
    ''' following space.
    ''' </summary>
    Private Sub GestionCASEMATRIX(ByVal Ligne As String, ByVal InQ() As Boolean)  'Suite au découpage, colorier chaque sous partie :
        HighligthExpression(Ligne, "Case", InQ, 4)
        Dim tmp As String = "Case "
        GestionFONCTIONSMATRIX(Ligne, tmp, 5, InQ)
    End Sub

    ''' <summary>
    ''' Only the form "For var = ..." (third word "=") is coloured: the first unquoted "For", then
    ''' every " To " and " Step ". The caller ensures at least four words, so Temp(2) exists.
    ''' </summary>
    Private Sub GestionFOR(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If Temp(2) = "=" Then
            HighligthExpression(Ligne, "For", InQ, 4, 0, 0, True)
            HighligthExpression(Ligne, " To ", InQ, 4)
            HighligthExpression(Ligne, " Step ", InQ, 4)
        End If
    End Sub
#End Region

#Region "Gestion CODETAB"
    ''' <summary>
    ''' Shared colouring for tab and database lines: quoted text, operators, function calls after an
    ''' assignment "x = ...", then the control-flow word the line starts with. Closing and middle
    ''' words (Next, Wend, Else, EndIf, Case, EndSelect, ElseIf) are coloured only while the
    ''' matching depth is above zero. All first-word tests keep case.
    ''' </summary>
    Private Sub GestionCODETAB(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        HighligthChaine(Ligne, 9, InQ)
        GestionOPERATEURSLOGIQUES(Ligne, InQ)
        ' UBound(Temp) > 0 means at least two words; k = 3 is the length of " = ".
        If UBound(Temp) > 0 AndAlso Temp(1) = "=" Then '3...
            GestionFONCTIONSTAB(Ligne, " = ", 3, InQ)
        End If
        If Temp(0) = "For" And Temp.Length > 3 Then
            GestionFOR(Ligne, Temp, InQ)
        ElseIf (Temp(0) = "If" Or Temp(0) = "While" Or Temp(0) = "Select") And UBound(Temp) > 1 Then '5 
            GestionIFWHILESELECT(Ligne, Temp, InQ)
        ElseIf Temp(0) = "Next" And NiveauFor > 0 Then
            HighligthExpression(Ligne, "Next", InQ, 4)
        ElseIf Temp(0) = "Wend" And NiveauWhile > 0 Then
            HighligthExpression(Ligne, "Wend", InQ, 4)
        ElseIf Temp(0) = "Else" And (NiveauIf > 0 Or NiveauSelect > 0) Then
            HighligthExpression(Ligne, "Else", InQ, 4)
        ElseIf Temp(0) = "EndIf" And NiveauIf > 0 Then
            HighligthExpression(Ligne, "EndIf", InQ, 4)
        ElseIf Temp(0) = "Case" And UBound(Temp) <= 1 And NiveauSelect > 0 Then
            HighligthExpression(Ligne, "Case", InQ, 4)
        ElseIf Temp(0) = "EndSelect" And NiveauSelect > 0 Then
            HighligthExpression(Ligne, "EndSelect", InQ, 4)
        ElseIf Temp(0) = "ElseIf" And UBound(Temp) > 1 And NiveauIf > 0 Then '5 
            GestionELSEIF(Ligne, InQ)
        ElseIf Temp(0) = "Case" And UBound(Temp) > 1 And NiveauSelect > 0 Then '5 
            GestionCASE(Ligne, InQ)
        End If
    End Sub
#End Region

#Region "Gestion MATRIXGLOBAL"
    ''' <summary>
    ''' Matrix counterpart of GestionCODETAB. It colours the words Matrix, MatInTab, TabInMat and
    ''' Dim, function calls after " = " from the matrix function list, and control flow; it does not
    ''' colour quoted text or operators. FinMatrix is coloured on MatInTab, TabInMat and Dim lines
    ''' only when no block is open, Select included.
    ''' </summary>
    Private Sub GestionMATRIXGLOBAL(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If Temp(0) = "Matrix" Then
            HighligthExpression(Ligne, Temp(0), InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "MatInTab" Or Temp(0) = "TabInMat" Or Temp(0) = "Dim" Then
            If NiveauIf = 0 And NiveauFor = 0 And NiveauWhile = 0 And NiveauSelect = 0 Then
                HighligthExpression(Ligne, "FinMatrix", InQ, 1, 0, 0, True)
            End If
            HighligthExpression(Ligne, "TabInMat", InQ, 1, 0, 0, True)
            HighligthExpression(Ligne, "MatInTab", InQ, 1, 0, 0, True)
            HighligthExpression(Ligne, "Dim", InQ, 1, 0, 0, True)
        End If
        If Temp.Length > 1 AndAlso Temp(1) = "=" Then '3...
            GestionFONCTIONSMATRIX(Ligne, " = ", 3, InQ)
        End If
        If Temp(0) = "For" And Temp.Length > 3 Then
            GestionFOR(Ligne, Temp, InQ)
        ElseIf (Temp(0) = "If" Or Temp(0) = "While" Or Temp(0) = "Select") And UBound(Temp) > 1 Then '5 
            GestionIFWHILESELECTMATRIX(Ligne, Temp, InQ)
        ElseIf Temp(0) = "Next" And NiveauFor > 0 Then
            HighligthExpression(Ligne, "Next", InQ, 4)
        ElseIf Temp(0) = "Wend" And NiveauWhile > 0 Then
            HighligthExpression(Ligne, "Wend", InQ, 4)
        ElseIf Temp(0) = "Case" And NiveauSelect > 0 Then
            GestionCASEMATRIX(Ligne, InQ)
        ElseIf Temp(0) = "Else" And (NiveauIf > 0 Or NiveauSelect > 0) Then
            HighligthExpression(Ligne, "Else", InQ, 4)
        ElseIf Temp(0) = "EndIf" And NiveauIf > 0 Then
            HighligthExpression(Ligne, "EndIf", InQ, 4)
        ElseIf Temp(0) = "EndSelect" And NiveauSelect > 0 Then
            HighligthExpression(Ligne, "EndSelect", InQ, 4)
        ElseIf Temp(0) = "ElseIf" And UBound(Temp) > 1 And NiveauIf > 0 Then '5 
            GestionELSEIFMATRIX(Ligne, InQ)
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Outside any block, only the closing words and the Lib and Journal words are coloured, and
    ''' FinMatrix and Fintab only when no If, For or While block is open. The tests keep case and
    ''' match the casing that FormatCase writes in its last branch.
    ''' </summary>
    Private Sub GestionNOWHERE(ByVal Ligne As String, ByVal Temp As String(), ByVal InQ() As Boolean)
        If Temp(0) = "FinMatrix" Then
            If NiveauIf = 0 And NiveauFor = 0 And NiveauWhile = 0 Then
                HighligthExpression(Ligne, "FinMatrix", InQ, 1, 0, 0, True)
            End If
        ElseIf Temp(0) = "Finproc" Then '2
            HighligthExpression(Ligne, "Finproc", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "Fintab" Then   '4
            If NiveauIf = 0 And NiveauFor = 0 And NiveauWhile = 0 Then
                HighligthExpression(Ligne, "Fintab", InQ, 1, 0, 0, True)
            End If
        ElseIf Temp(0) = "FinDatabase" Then '11
            HighligthExpression(Ligne, "FinDatabase", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "Lib" Then
            HighligthExpression(Ligne, "Lib", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "Journal" Then '14
            HighligthExpression(Ligne, "Journal", InQ, 1, 0, 0, True)
        End If
    End Sub

    ''' <summary>
    ''' Recolours RT in full from TexteLigne. Everything is first reset to the normal style, so no
    ''' colour survives from an earlier pass, and an empty line stops there. Later steps overwrite
    ''' earlier ones where they touch the same characters, so the order matters: comments first,
    ''' then macros, then the block-specific handler.
    ''' </summary>
    Friend Sub Colorier()
        RT.SelectAll()
        AnnuleSpecial()
        If TexteLigne = Nothing Or TexteLigne = "" Then Exit Sub
        'On créé inquote et select ligne
        Dim InQ() As Boolean
        Dim Ligne As String = TexteLigne
        ' InQuoteTab fills InQ, with the double quote as delimiter. The handlers read InQ by
        ' 1-based InStr position.
        MyEditeurFonctions.InQuoteTab(Ligne, InQ, CStr(ControlChars.Quote))

        'Gestion des Commentaires
        GestionCOMMENTAIRE(Ligne)

        'Gestion d'autres cas (macro langage, Macrofonction internes, macrofonctions,..)

        GestionMACROLANGAGE(Ligne, InQ)
        GestionMACROFONCTIONSINTERNES(Ligne, InQ)
        GestionMACROFONCTIONS(Ligne, InQ)

        'On peut réaliser le découpage de la ligne

        Dim tmp As String = Ligne.Replace(ControlChars.Lf, "").Trim
        ' Temp comes from the line with line feeds removed and ends trimmed, so Temp(0) is the
        ' first word even on an indented line, and consecutive spaces yield empty words. Handlers
        ' still search positions in the untrimmed Ligne.
        Dim Temp As String() = tmp.Split(" "c)

        Select Case WhereAreWe
            Case Config.MyCodeFonctions.TypeWhereAreWe.inPROC : GestionPROCGLOBAL(Ligne, Temp, InQ)
            Case Config.MyCodeFonctions.TypeWhereAreWe.inTAB : GestionTABGLOBAL(Ligne, Temp, InQ)
            Case Config.MyCodeFonctions.TypeWhereAreWe.inDATABASE : GestionDATABASEGLOBAL(Ligne, Temp, InQ)
            Case Config.MyCodeFonctions.TypeWhereAreWe.inMATRIX : GestionMATRIXGLOBAL(Ligne, Temp, InQ)
            Case Config.MyCodeFonctions.TypeWhereAreWe.NoWhere : GestionNOWHERE(Ligne, Temp, InQ)
        End Select

    End Sub

    ''' <summary>
    ''' Applies the style and colour of one category to RT's current selection. The font is rebuilt
    ''' from mFont each time, so only the style changes. An index outside 1 to 12 leaves the
    ''' selection unchanged, and category 5 uses a fixed red instead of a configured colour.
    ''' </summary>
    Private Sub Change(ByVal Index As Integer)
        Select Case Index
            Case 1 'Nom de table
                RT.SelectionFont = New Font(mFont, ColTabProc.Style)
                RT.SelectionColor = ColTabProc.Couleur
            Case 2 'Nom Proc
                RT.SelectionFont = New Font(mFont, ColProcédure.Style)
                RT.SelectionColor = ColProcédure.Couleur
            Case 3 'Fonctions d'arguments
                RT.SelectionFont = New Font(mFont, ColMath.Style)
                RT.SelectionColor = ColMath.Couleur
            Case 4 'Mots clés
                RT.SelectionFont = New Font(mFont, ColCode.Style)
                RT.SelectionColor = ColCode.Couleur
            Case 5 'Case et arguments
                RT.SelectionFont = New Font(mFont, ColProcédure.Style)
                RT.SelectionColor = ColorTranslator.FromOle(RGB(255, 0, 0))
            Case 6 'Options Proc
                RT.SelectionFont = New Font(mFont, ColOp.Style)
                RT.SelectionColor = ColOp.Couleur
            Case 7 'Opérateurs Logiques
                RT.SelectionFont = New Font(mFont, ColLogique.Style)
                RT.SelectionColor = ColLogique.Couleur
            Case 8 'Opérateurs 
                RT.SelectionFont = New Font(mFont, ColOper.Style)
                RT.SelectionColor = ColOper.Couleur
            Case 9 'Chaines
                RT.SelectionFont = New Font(mFont, ColChaine.Style)
                RT.SelectionColor = ColChaine.Couleur
            Case 10 'Commentaires
                RT.SelectionFont = New Font(mFont, ColCommentaires.Style)
                RT.SelectionColor = ColCommentaires.Couleur
            Case 11 'Macros Langage
                RT.SelectionFont = New Font(mFont, ColMacro.Style)
                RT.SelectionColor = ColMacro.Couleur
            Case 12 'Macros Fonctions
                RT.SelectionFont = New Font(mFont, ColMacroFonc.Style)
                RT.SelectionColor = ColMacroFonc.Couleur
        End Select
    End Sub

    ''' <summary>
    ''' Resets both the control's default font and colour and those of the current selection.
    ''' Colorier selects everything first, so this clears every earlier colour.
    ''' </summary>
    Friend Sub AnnuleSpecial()
        RT.Font = New Font(mFont, ColNormale.Style)
        RT.ForeColor = ColNormale.Couleur
        RT.SelectionFont = New Font(mFont, ColNormale.Style)
        RT.SelectionColor = ColNormale.Couleur
    End Sub

    ''' <summary>
    ''' Colours occurrences of Mot in St with category ColIndex, skipping those whose first
    ''' character is inside quotes. The search keeps case. LonSpe adjusts the selected length (-1
    ''' leaves out a final line feed or ';'). FirstWordOnly stops after the first occurrence
    ''' actually coloured; quoted ones do not count. Start is not read.
    ''' </summary>
    Private Sub HighligthExpression(ByVal St As String, ByVal Mot As String, ByVal InQ() As Boolean, ByVal ColIndex As Integer, _
                                    Optional ByVal LonSpe As Integer = 0, Optional ByVal Start As Integer = 0, _
                                    Optional ByVal FirstWordOnly As Boolean = False)
        Dim tmp As Integer
        Dim i As Integer = InStr(1, St, Mot)
        While i > 0
            ' The next search starts Mot.Trim.Length after this match, inside it, so a match that
            ' shares a space with the previous one is still found. Example: in "a Not Not b", "
            ' Not " is found at 2; the next search from 5 finds " Not " at 6, which a restart at 2
            ' + 5 = 7 would miss.
            tmp = InStr(i + Mot.Trim.Length, St, Mot)
            If Not InQ(i) Then
                If i > 0 Then
                    ' InStr positions are 1-based, while RichTextBox offsets are 0-based.
                    RT.SelectionStart = i - 1
                Else
                    RT.SelectionStart = i
                End If
                RT.SelectionLength = Mot.Length + LonSpe
                Change(ColIndex)
                If FirstWordOnly Then Exit While
            End If
            i = tmp

        End While
    End Sub

    ''' <summary>
    ''' Gives every quoted character the string colour, together with the first unquoted character
    ''' after each quoted run. Each character is underlined first, but Change then sets the font
    ''' again from the configured style of ColIndex, and that style is what remains.
    ''' </summary>
    Private Sub HighligthChaine(ByVal St As String, ByVal ColIndex As Integer, ByVal InQ() As Boolean)
        For k As Integer = 1 To Len(St)
            If InQ(k) Then
                RT.Select(k - 1, 1)
                RT.SelectionFont = New Font(mFont, FontStyle.Underline)
                Change(ColIndex)
                ' The k < Len(St) check keeps k + 1 within the line.
                If k < Len(St) AndAlso Not InQ(k + 1) Then
                    RT.Select(k, 1)
                    RT.SelectionFont = New Font(mFont, FontStyle.Underline)
                    Change(ColIndex)
                End If
            End If
        Next
    End Sub

#Region "FormatLigne"
    Private Function FirstPos(ByVal St As String) As Integer
        Dim k As Long = 1
        While Mid(St, CInt(k), 1) = " " Or Mid(St, CInt(k), 1) = ControlChars.Cr Or Mid(St, CInt(k), 1) = ControlChars.Lf
            k += 1
        End While
        Return CInt(k)
    End Function

    ''' <summary>
    ''' Passes the trimmed text of each line-feed part of TexteLigne through NettoyeSyntaxe, keeping
    ''' the part's leading and trailing blanks as spaces. Example: the part "  x=1 " keeps 2 leading
    ''' spaces (6 - 4) and 1 trailing space (6 - 5) around the cleaned text. Parts are joined again
    ''' with line feeds. Trim counts tabs as blanks, and they come back as spaces.
    ''' </summary>
    Friend Sub FormatLigne()
        Dim ToRemp As String, i As Integer, Start As Integer, Fini As Integer 'Fini = Finpoint
        Dim sb As New Text.StringBuilder
        Dim Li As String()
        Dim mTmp As String = TexteLigne
        Dim t As String = MyEditeurFonctions.ReplaceChaine(mTmp, " " & ControlChars.Lf, ControlChars.Lf)

        If t = Nothing Then ' Se produit lorsqu'on a seulement un espace sur une ligne. Ex " "
            TexteLigne = ""
        End If

        Li = mTmp.Split(ControlChars.Lf)
        For i = 0 To Li.Length - 1
            ' <> Nothing is False for an empty part, so an empty part only keeps its line feed.
            If Li(i) <> Nothing Then
                Start = Li(i).TrimStart.Length
                Fini = Li(i).TrimEnd.Length
                ToRemp = Li(i)
                If Start < ToRemp.Length Then sb.Append(Space(ToRemp.Length - Start))
                t = MyEditeurFonctions.NettoyeSyntaxe(Li(i).Trim, True)
                ' If cleaning added a trailing "= " that the part did not end with, the trailing
                ' blank is removed again.
                If t.EndsWith("= ") And Not Li(i).EndsWith("= ") Then t = t.Trim
                sb.Append(t)
                ' Fini > 0 skips a part made only of blanks, whose width has already been restored
                ' as leading spaces.
                If Fini < ToRemp.Length And Fini > 0 Then sb.Append(Space(ToRemp.Length - Fini))
            End If
            If i < Li.Length - 1 Then sb.Append(ControlChars.Lf)
        Next
        TexteLigne = sb.ToString
    End Sub

    ''' <summary>
    ''' Recases words of St. By default, every run of space-separated words equal to Mot (ignoring
    ''' case) is replaced word for word by the words of Remp, so Remp needs at least as many words
    ''' as Mot. A word that merely contains Mot, such as "total" for "to", is left alone. With
    ''' FirstWordOnly, only the first word after the leading blanks is checked. Words are rejoined
    ''' with single spaces, so the empty words produced by double spaces keep the original spacing.
    ''' </summary>
    Private Function ReplaceCase(ByVal St As String, ByVal Mot As String, ByVal Remp As String, Optional ByVal FirstWordOnly As Boolean = False) As String
        'Inutile de tester inQ car appliqué à lMot clé
        Dim retour As String
        Dim ok As Boolean = True
        Dim Li As String()
        Dim Li2 As String()
        Dim i, j, k As Integer
        Dim sb As New Text.StringBuilder
        ' = Nothing is also true for "", so an empty string returns Nothing, and every later
        ' ReplaceCase call on that result returns Nothing as well.
        If St = Nothing Then Return Nothing
        Dim InQ() As Boolean
        MyEditeurFonctions.InQuoteTab(St, InQ, "'")
        ' Counts the leading spaces, carriage returns and line feeds of TexteLigne, not of St. In
        ' FirstWordOnly mode, the first word is read from that offset and the blanks before it are
        ' copied unchanged. Example: "  for i" gives FirstPosMot = 3 and Start = 2, and the result
        ' is "  For i".
        Dim Start As Integer = FirstPosMot(TexteLigne) - 1

        Li = Split(St, " ")
        If Not FirstWordOnly Then
            Li2 = Mot.Split(" "c)
            Dim Li3 As String() = Remp.Split(" "c)
            For i = 0 To Li.Length - 1
                ok = True
                If i + Li2.Length <= Li.Length Then
                    For j = 0 To Li2.Length - 1
                        If Li2(j).ToUpper <> Li(i + j).ToUpper Then ok = False
                    Next
                Else
                    ok = False
                End If
                If ok Then
                    For k = 0 To Li2.Length - 1
                        Li(i + k) = Li3(k)
                        If (i + k) > 0 Then sb.Append(" ")
                        sb.Append(Li(i + k))
                    Next
                    ' Skips the words just replaced; VB lets the loop body change the For
                    ' variable.
                    i = i + Li2.Length - 1
                Else
                    If i > 0 Then sb.Append(" ")
                    sb.Append(Li(i))
                End If
            Next
        ElseIf FirstWordOnly Then
            ' A string with nothing after its blanks, such as "  " with Start = 2, returns
            ' Nothing.
            If St.Length - Start <= 0 Then Return Nothing
            Li = St.Substring(Start).Split(" "c)
            If Li(0).ToUpper = Mot.ToUpper Then
                Li(0) = Remp
            ElseIf Li(0).ToUpper = Mot.ToUpper & ControlChars.CrLf Then
                Li(0) = Remp & ControlChars.CrLf
            End If
            If Start >= 1 Then
                sb.Append(St.Substring(0, Start))
            End If
            For i = 0 To UBound(Li)
                If i = 0 Then
                    sb.Append(Li(i))
                Else
                    sb.Append(" ")
                    sb.Append(Li(i))
                End If
            Next
        End If
        retour = sb.ToString
        Return retour
    End Function

    ''' <summary>
    ''' Returns the 1-based position of the first character that is not a space, carriage return or
    ''' line feed, or Len + 1 when the string holds only those. Example: "  x" gives 3.
    ''' </summary>
    Private Function FirstPosMot(ByVal St As String) As Integer
        Dim k As Integer = 1
        While Mid(St, k, 1) = " " Or Mid(St, k, 1) = ControlChars.Cr Or Mid(St, k, 1) = ControlChars.Lf
            k += 1
        End While
        Return k
    End Function

    ''' <summary>
    ''' Recases every occurrence of Fonc that stands as a whole word, ignoring case. Positions found
    ''' in St are applied to the copy in sb, so Casse must be the same length as Fonc; every call in
    ''' FormatCase only changes case. Unlike ReplaceCase, the word may touch brackets or operators:
    ''' in "(a=1)and(b=2)", "and" is recased because ')' precedes it and '(' follows. InQuoteTab is
    ''' called with a single quote here, where Colorier uses a double quote.
    ''' </summary>
    Private Function ReplaceFonc(ByVal St As String, ByVal Fonc As String, ByVal Casse As String) As String
        'inQ
        Dim InQ() As Boolean
        Dim k As Integer
        Dim sb As New Text.StringBuilder
        sb.Append(St)
        MyEditeurFonctions.InQuoteTab(St, InQ, "'")
        k = St.ToUpper.IndexOf(Fonc.ToUpper)
        While k >= 0
            ' A match is a whole word: followed by a character in ListeCharSpe, unless it ends with
            ' its "(". A match at the end of the line may be the first letters of a name being typed
            ' ("in" of "INDICE") and is left alone.
            Dim FinDeMot As Boolean = Fonc.EndsWith("(") OrElse (k + Fonc.Length < St.Length AndAlso ListeCharSpe.IndexOf(St.Chars(k + Fonc.Length)) > -1)
            If k > 0 And FinDeMot Then
                ' A match is recased only when the character before it is a line break, ';', an
                ' operator, a bracket or a space, so 'and' inside 'band' is left alone. InQ is
                ' indexed by 1-based position as elsewhere in this class, so InQ(k) is the flag of
                ' that preceding character.
                If ListeCharSpe.IndexOf(sb.ToString.Substring(k - 1, 1)) > -1 And InQ(k) = False Then
                    sb.Remove(k, Fonc.Length)
                    sb.Insert(k, Casse)
                End If
            ElseIf FinDeMot Then
                ' A match at offset 0 is recased without checking for a preceding separator or a quote.
                sb.Remove(0, Fonc.Length)
                sb.Insert(0, Casse)
            End If
            'SecuritÈ Ìinite
            If k + Fonc.Length + 1 > St.Length Then Exit While
            ' The next search starts one character past the end of the match; the guard above
            ' exits before a start beyond the string.
            k = St.ToUpper.IndexOf(Fonc.ToUpper, k + Fonc.Length + 1)
        End While
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Restores the standard casing of keywords in TexteLigne, choosing the keyword set by
    ''' WhereAreWe. '%' keywords and macro function calls are recased in every block, then each
    ''' branch recases its own words. ReplaceCase calls without True recase every whole-word
    ''' occurrence, calls with True recase only the first word of the line, and ReplaceFonc calls
    ''' also catch words that touch brackets or operators.
    ''' </summary>
    Friend Sub FormatCase()


        '%MacroLangage

        If TexteLigne = "" Then Exit Sub
        Dim i As Integer
        Dim St As String = TexteLigne

        For i = 0 To MacroLang.Length - 1
            ' LCase of the keyword is only the search text; ReplaceCase ignores case, so any
            ' casing is rewritten to the table's form.
            St = ReplaceCase(St, LCase(MacroLang(i)), MacroLang(i))
        Next

        For i = 0 To MacroFonc.Length - 1
            St = ReplaceFonc(St, MacroFonc(i).ToLower & "(", MacroFonc(i) & "(")
        Next
        For Each p As KeyValuePair(Of String, MySubRoutine) In Config.Déclarations.CONFIG.EDITEUR.FoncMacros
            ' Pattern and replacement are the same string. The match ignores case, so any casing
            ' is rewritten to the stored name.
            St = ReplaceFonc(St, "%" & p.Value.NomDeLaSubroutine & "(", "%" & p.Value.NomDeLaSubroutine & "(")
        Next

        'On casse la seconde partie (On doit notamment choisir entre Tab et Rename, Keep, Drop,...), = et le nom de la Tab
        'à chaque ouverture de table
        If WhereAreWe = Config.MyCodeFonctions.TypeWhereAreWe.inTAB Then
            ' In a tab block, the opener and the control-flow words are recased only as the first
            ' word, while Where, Rename, Keep, Drop, To, Step and Then are recased anywhere in the
            ' line.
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
            ' and, or and in go through ReplaceFonc, so they are also found next to brackets and
            ' operators.
            St = ReplaceFonc(St, "and", "And")
            St = ReplaceFonc(St, "or", "Or")
            St = ReplaceFonc(St, "in", "In")
            St = ReplaceCase(St, "then", "Then")
            St = ReplaceCase(St, "else", "Else", True)
            St = ReplaceCase(St, "elseif", "ElseIf", True)
            St = ReplaceCase(St, "endif", "EndIf", True)
            St = ReplaceCase(St, "select", "Select", True)
            St = ReplaceCase(St, " case", " Case", True)
            St = ReplaceCase(St, ControlChars.CrLf & "case", ControlChars.CrLf & "Case", True)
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
            St = ReplaceCase(St, "listemacvar", "ListeMacVar", True)
            St = ReplaceCase(St, "label", "Label", True)
            St = ReplaceCase(St, "declare", "Declare", True)
            St = ReplaceCase(St, "primarykey", "PrimaryKey", True)
            St = ReplaceCase(St, "foreignkey", "ForeignKey", True)
            St = ReplaceCase(St, "defaultvalue", "DefaultValue", True)
            St = ReplaceCase(St, "checkvalue", "CheckValue", True)

            'Ajout ListeMacVar, Declare,... Label, FormatPrimaryKey, ForeignKey, DefaultValue, CheckValue
            St = ReplaceCase(St, "keep", "Keep")
            St = ReplaceCase(St, "drop", "Drop")
            St = ReplaceCase(St, "where", "Where")
            St = ReplaceCase(St, "rename", "Rename")

            Dim de As DictionaryEntry
            Dim tf As MyTabFonc
            For Each de In TabFonctions
                tf = CType(de.Value, MyTabFonc)

                St = ReplaceFonc(St, tf.NomDeLaFonction & "(", tf.NomDeLaFonction & "(")
            Next
            'Database
        ElseIf WhereAreWe = Config.MyCodeFonctions.TypeWhereAreWe.inDATABASE Then
            ' Database lines recase the statement phrases anywhere in the line, word by word, and
            ' Use only as the first word. Every standalone word "c" becomes "C".
            St = ReplaceCase(St, "database", "Database", True)
            St = ReplaceCase(St, "where", "Where")
            St = ReplaceCase(St, "rename", "Rename")
            St = ReplaceFonc(St, "and", "And")
            St = ReplaceFonc(St, "or", "Or")
            St = ReplaceFonc(St, "in", "In")
            St = ReplaceCase(St, "select", "Select")
            St = ReplaceCase(St, "full join", "Full Join")
            St = ReplaceCase(St, "right join", "Right Join")
            St = ReplaceCase(St, "left join", "Left Join")
            St = ReplaceCase(St, "inner join", "Inner Join")
            St = ReplaceCase(St, "primarykey", "PrimaryKey")
            St = ReplaceCase(St, "foreignkey", "ForeignKey")
            St = ReplaceCase(St, "defaultvalue", "DefaultValue")
            St = ReplaceCase(St, "checkvalue", "CheckValue")
            'Nouveaux 
            St = ReplaceCase(St, "insert into", "Insert Into")
            St = ReplaceCase(St, "alter table", "Alter Table")
            St = ReplaceCase(St, "drop table", "Drop Table")
            St = ReplaceCase(St, "create table", "Create Table")
            St = ReplaceCase(St, "values", "Values")
            St = ReplaceCase(St, "add primarykey", "Add PrimaryKey")
            St = ReplaceCase(St, "drop primarykey", "Drop PrimaryKey")
            St = ReplaceCase(St, "add foreignkey", "Add ForeignKey")
            St = ReplaceCase(St, "drop foreignkey", "Drop ForeignKey")
            St = ReplaceCase(St, "add column", "Add Column")
            St = ReplaceCase(St, "drop column", "Drop Column")
            St = ReplaceCase(St, "use", "Use", True)
            St = ReplaceCase(St, "reference", "Reference")

            St = ReplaceCase(St, "c", "C")
            St = ReplaceCase(St, "bool", "Bool")
            St = ReplaceCase(St, "int16", "Int16")
            St = ReplaceCase(St, "int32", "Int32")
            St = ReplaceCase(St, "int64", "Int64")
            St = ReplaceCase(St, "tinyint", "TinyInt")
            St = ReplaceCase(St, "float", "Float")
            St = ReplaceCase(St, "numeric", "Numeric")
            St = ReplaceCase(St, "simple", "Simple")
            St = ReplaceCase(St, "datetime", "DateTime")
            St = ReplaceCase(St, "smalldatetime", "SmallDatetime")
            St = ReplaceCase(St, "time", "Time")

            ' Puts a space on each side of every '*'.
            St = Replace(St, "*", " * ")
            'Fin 
            Dim de As DictionaryEntry
            Dim tf As MyTabFonc
            For Each de In TabFonctions
                tf = CType(de.Value, MyTabFonc)

                St = ReplaceFonc(St, tf.NomDeLaFonction & "(", tf.NomDeLaFonction & "(")
            Next

            'PROC
        ElseIf WhereAreWe = Config.MyCodeFonctions.TypeWhereAreWe.inPROC Then
            ' Each known proc name is rewritten to its stored form wherever it stands as a whole
            ' word; the options of the current proc are rewritten only as the first word.
            St = ReplaceCase(St, "proc", "Proc", True)

            Dim P As MyProcs = Config.Déclarations.CONFIG.GENERAL.mProcs
            For i = 0 To P.Count - 1
                St = ReplaceCase(St, P(i).NomProc, P(i).NomProc)
            Next

            'PROC et OPTION
            If P.ProcExist(Me.ProcEnCours) Then
                Dim Proc As MyProc = P(Me.ProcEnCours)
                ' Only when the current proc is named "SQL" does '*' get a space on each side.
                If Me.ProcEnCours = "SQL" Then St = Replace(St, "*", " * ")

                For i = 0 To Proc.Count - 1
                    'OPTION Args et SubArgs
                    St = ReplaceCase(St, Proc(i).NomAvecCasse, Proc(i).NomAvecCasse, True)
                Next
            End If
            'Matrix
        ElseIf WhereAreWe = Config.MyCodeFonctions.TypeWhereAreWe.inMATRIX Then

            ' Matrix blocks recase Then anywhere in the line and And and Or through ReplaceFonc;
            ' In is not recased here.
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

            'Eviter les mots clés Tab, Proc
            St = ReplaceCase(St, "macvar", "MacVar", True)

            'EditeurFonctions => Colorier aussi.
            For Each Def As MyDefFONC In Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
                St = ReplaceFonc(St, Def.NomDeLaFonction & "(", Def.NomDeLaFonction & "(")

            Next
            'No where
        Else
            ' Outside any block, only the closing words and Lib, Journal and FinClasse are
            ' recased, each only as the first word. This casing is what GestionNOWHERE looks for.
            St = ReplaceCase(St, "finmatrix", "FinMatrix", True)
            St = ReplaceCase(St, "finproc", "Finproc", True)
            St = ReplaceCase(St, "fintab", "Fintab", True)
            St = ReplaceCase(St, "findatabase", "FinDatabase", True)
            St = ReplaceCase(St, "finclasse", "FinClasse", True)
            St = ReplaceCase(St, "lib", "Lib", True)
            St = ReplaceCase(St, "journal", "Journal", True)
        End If

        TexteLigne = St
    End Sub
#End Region

    ''' <summary>
    ''' Copies the coloured line from RT over the part of RTOri that holds position SelStart. It
    ''' then puts the caret at the selection start left by the replacement and scrolls back so the
    ''' first visible character is the same as before. When IsAlreadyLocked is True, layout is
    ''' neither suspended nor resumed here.
    ''' </summary>
    Friend Sub RemplaceLigne(ByRef RTOri As RichTextBox, ByVal SelStart As Integer, ByVal IsAlreadyLocked As Boolean)
        Dim SelStartDebutLigne As Integer, SelStartFinLigne As Integer
        ' rtTemp is the same control as RTOri, not a copy, so selecting in rtTemp also moves
        ' RTOri's selection.
        Dim rtTemp As RichTextBox = RTOri
        Dim Li As String()
        Dim NumLigne As Integer
        Dim Point As New POINT

#Region "Test 1"
        ' The first visible character must be read before the content is replaced, because
        ' replacing it below moves the view.
        Dim PremierVisible As Integer = RTOri.GetCharIndexFromPosition(New Drawing.Point(0, 0))
        'même avec lock le code s'affiche
        If Not IsAlreadyLocked Then
            ' Layout is suspended while the content is rebuilt, so the
            ' intermediate states never show.
            RTOri.SuspendLayout()
        End If

        ' The edit is done in place by MyRtfMono, which Mono's RTF reading requires.
        ' Statements end with ';', so a line here is the text between two semicolons and may span
        ' several line breaks. The semicolons belong to no segment, which is why the helpers below
        ' count each one as one extra character.
        Li = rtTemp.Text.Split(";"c)

        ' Offsets count one character for each ';'. Example: with the text "ab;cde;f" and SelStart
        ' 4, the part is 1, its start is 3 and its end is 6, so the 3 characters "cde" are
        ' selected and the semicolons stay in place.
        NumLigne = GetNumLigne(Li, SelStart)
        SelStartDebutLigne = GetSelStartDebutLigne(Li, NumLigne)
        SelStartFinLigne = GetSelStartFinLigne(Li, NumLigne)

        RT.Select(0, RT.TextLength)   'On prend la ligne dans sa version temporaire colorisée
        rtTemp.Select(SelStartDebutLigne, SelStartFinLigne - SelStartDebutLigne)  'Et on remplace dans le rtb temporaire...
        RemplaceSelection(rtTemp, RT, RT.Text.Length)
        Dim Curseur As Integer = rtTemp.SelectionStart
        RTOri.SelectionStart = rtTemp.SelectionStart
        RTOri.SelectionLength = 0

        ' Restored only after the replacement, which would otherwise undo it.
        RTOri.Select(PremierVisible, 0)
        ' ScrollToCaret brings the earlier first visible character back into view before the caret
        ' moves to its final place.
        RTOri.ScrollToCaret()
        RTOri.Select(Curseur, 0)

        If Not IsAlreadyLocked Then
            ' ResumeLayout does not repaint. Refresh forces the repaint of everything that
            ' changed while drawing was off.
            RTOri.ResumeLayout()
            RTOri.Refresh()
        End If
#End Region

    End Sub

    ''' <summary>
    ''' Returns the index of the ';'-separated part that holds SelStart; each part plus its
    ''' semicolon spans Length + 1 characters. A position just after a ';' belongs to the next part,
    ''' and a position at a ';' belongs to the part before it. Positions past the text give the last
    ''' part. Example: for "ab;cde;f", SelStart 3 gives 1 and SelStart 2 gives 0.
    ''' </summary>
    Private Function GetNumLigne(ByVal Li As String(), ByVal SelStart As Integer) As Integer
        Dim i As Integer, j As Integer
        While SelStart >= j
            j += Li(i).Length + 1
            i += 1
            If i > Li.Length - 1 Then Exit While
        End While
        Return i - 1
    End Function

    ''' <summary>
    ''' Returns the offset of the first character of part NumLigne, the sum of Length + 1 over the
    ''' parts before it. For "ab;cde;f", part 1 gives 3 and part 0 gives 0.
    ''' </summary>
    Private Function GetSelStartDebutLigne(ByVal Li As String(), ByVal NumLigne As Integer) As Integer
        Dim i As Integer, j As Integer
        While i < NumLigne
            j += Li(i).Length + 1
            i += 1
            If i > Li.Length - 1 Then Exit While
        End While
        Return j
    End Function

    ''' <summary>
    ''' Returns the offset just past the last character of part NumLigne, where its ';' or the end
    ''' of the text stands. For "ab;cde;f", part 1 gives 6 and part 2 gives 8, the text length.
    ''' </summary>
    Private Function GetSelStartFinLigne(ByVal Li As String(), ByVal NumLigne As Integer) As Integer
        Dim i As Integer, j As Integer
        While i <= NumLigne
            j += Li(i).Length + 1
            i += 1
            If i > Li.Length - 1 Then Exit While
        End While
        Return j - 1
    End Function

    ''' <summary>
    ''' Builds a new line, whose constructor loads the keyword tables and the current settings. It
    ''' then copies RT's RTF (text and colours) and every state field.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Dim mC As New MyLigne()
        mC.RT.Rtf = RT.Rtf
        mC.WhereAreWe = WhereAreWe
        mC.TexteLigne = TexteLigne

        mC.SelDeb = SelDeb
        mC.SelFin = SelFin
        mC.CommentLignePrecedente = CommentLignePrecedente
        mC.CommentLigneSuivante = CommentLigneSuivante
        mC.WhereAreWe = WhereAreWe
        mC.ProcEnCours = ProcEnCours
        mC.OptionEnCours = OptionEnCours

        mC.NiveauFor = NiveauFor
        mC.NiveauIf = NiveauIf
        mC.NiveauSelect = NiveauSelect
        mC.NiveauWhile = NiveauWhile
        mC.IsColored = IsColored
        mC.IsWhereDefined = IsWhereDefined
        Return mC
    End Function

End Class
