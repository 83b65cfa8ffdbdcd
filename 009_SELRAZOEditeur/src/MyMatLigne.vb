' Keeps the state of one line of the script editor and uses it to colour that line inside a
' RichTextBox and to rewrite its spacing and keyword casing. Colorier is the entry point for
' colouring. It resets the line's span to the normal style and flags which characters lie inside
' single quotes. It then runs the comment and macro passes and dispatches on WhereAreWe to the
' Proc, Tab, Database, Matrix or outside-block handlers, which end in HighligthExpression,
' HighligthChaine or a direct selection followed by Change. FormatLigne and FormatCase rewrite
' TexteLigne instead. WhereAreWe, ProcEnCours and the nesting counters are only read here, reset
' by Initialisation and copied by Clone, so they must be set from outside before each call.
Imports Selrazo.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Configuration


''' <summary>
''' One editor line plus the context needed to colour and recase it. The Friend fields are read and
''' written directly by other code; the Private fields hold keyword tables and styles filled by New.
''' </summary>
Friend Class MyMatLigne
    Implements ICloneable

    ''' <summary>
    ''' Text that FormatLigne and FormatCase read and overwrite in place; ReplaceCase also reads it
    ''' to find the indentation of the line.
    ''' </summary>
    Friend TexteLigne As String             'Live
    ''' <summary>
    ''' Text that Colorier colours; its length sets the span that is reset to the normal style
    ''' before any colouring.
    ''' </summary>
    Friend TexteLigneTemp As String         'Live
    Friend SelDeb As Int32
    ''' <summary>
    ''' Offset in the RichTextBox where the coloured text starts; every 1-based InStr position p
    ''' found in the line is mapped to the control as SelDebRT2 + p - 1.
    ''' </summary>
    Friend SelDebRT2 As Int32
    Friend SelFin As Int32
    ''' <summary>
    ''' The two comment flags and SelDeb and SelFin are not used by the colouring or formatting code
    ''' here; Clone copies them.
    ''' </summary>
    Friend CommentLignePrecedente As Boolean
    Friend CommentLigneSuivante As Boolean
    ''' <summary>
    ''' Chooses which handler Colorier dispatches to and which keyword set FormatCase rewrites.
    ''' </summary>
    Friend WhereAreWe As MyCodeFonctions.TypeWhereAreWe = 0
    ''' <summary>
    ''' Name of the proc whose options GestionOPTIONPROC colours and FormatCase recases; it is
    ''' looked up in the configured proc list.
    ''' </summary>
    Friend ProcEnCours As String            'clonage
    Friend OptionEnCours As String          'clonage
    ''' <summary>
    ''' The four nesting counters gate the colouring of closing and middle keywords: Next needs
    ''' NiveauFor &gt; 0, Wend needs NiveauWhile &gt; 0, EndIf and ElseIf need NiveauIf &gt; 0, Case
    ''' and EndSelect need NiveauSelect &gt; 0. Tab and database keywords are coloured only while
    ''' If, For and While are all at zero. Nothing in this class changes the counters apart from
    ''' Clone.
    ''' </summary>
    Friend NiveauFor As Int32               'clonage
    Friend NiveauIf As Int32                'clonage
    Friend NiveauSelect As Int32            'clonage
    Friend NiveauWhile As Int32             'clonage
    Friend IsColored As Boolean = False     'clonage
    Friend IsWhereDefined As Boolean = False     'clonage


    ''' <summary>
    ''' Base font; Change and AnnuleSpecial build a new Font from it with only the style of the
    ''' chosen category changed, so family and size always come from here.
    ''' </summary>
    Private mFont As System.Drawing.Font
    ''' <summary>
    ''' One style and colour per colouring category, filled by ReInitOptions from the editor
    ''' settings and selected by index in Change.
    ''' </summary>
    Private ColTabProc As FontCONFIG
    Private ColProcédure As FontCONFIG
    Private ColMath As FontCONFIG
    Private ColCode As FontCONFIG
    Private ColOp As FontCONFIG
    Private ColLogique As FontCONFIG
    Private ColOper As FontCONFIG
    Private ColChaine As FontCONFIG
    Private ColCommentaires As FontCONFIG
    Private ColMacro As FontCONFIG
    Private ColMacroFonc As FontCONFIG
    Private ColNormale As FontCONFIG
    Private ColBackGround As Color

    Private Lang() As String
    Private Base() As String
    ''' <summary>
    ''' Tab keywords, compared without regard to case by IsMotCleTab and coloured with their exact
    ''' spelling by GestionMOTCLETAB.
    ''' </summary>
    Private MotCleTab() As String
    ''' <summary>
    ''' Database keywords; entries holding a space are matched as sequences of whole words by
    ''' IsMotCleDatabase.
    ''' </summary>
    Private MotCleDatabase() As String

    'NOUVELLE VERSION DES PROCS 
    Private MacroLang() As String
    ''' <summary>
    ''' MacroLang words are matched as whole space-separated words, while MacroFonc names are
    ''' matched only when followed by an opening parenthesis.
    ''' </summary>
    Private MacroFonc() As String

    ''' <summary>
    ''' Characters that may stand right before a name for ReplaceFonc to recase it; a name at the
    ''' very start of the text is always recased.
    ''' </summary>
    Private Const ListeCharSpe As String = vbLf & vbCr & ";+-*/^=() "   ' <--- pourquoi vbLf en premier -> c'est plus rapide (voir solution trouvée ds aide SE VB
    Private Const ListeMathChar As String = "+-*/^()=<> "

    ''' <summary>
    ''' The keyword tables are filled first, then the styles are read, so a new instance can colour
    ''' at once.
    ''' </summary>
    Public Sub New()

        Call Initialisation()

        Call ReInitOptions()

    End Sub

    ''' <summary>
    ''' Copies the current editor styles, colours and font from the global configuration; calling it
    ''' again makes later colouring use changed settings without rebuilding the keyword tables.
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
        mFont = Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.Font

    End Sub

    ''' <summary>
    ''' Fills the keyword tables and resets WhereAreWe to 0 and ProcEnCours to an empty string; the
    ''' nesting counters are left untouched.
    ''' </summary>
    Public Sub Initialisation()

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

        ' Where and Delete also appear in MotCleDatabase, so the same words take the keyword style
        ' in both tab and database blocks.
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

        ' Multi-word entries such as Insert Into are split on the space when matched, so the words
        ' must be separated by exactly one space in the text to be recognised.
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

        'NOUVELLE VERSION DES PROCS 
        ReDim MacroLang(15)
        ' Every macro word carries its leading %, so a plain If never matches this table.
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

        ' Built-in macro functions; GestionMACROFONCTIONSINTERNES colours them and FormatCase
        ' restores this exact casing before an opening parenthesis.
        ReDim MacroFonc(5)
        MacroFonc(0) = "%InputBox"
        MacroFonc(1) = "%NObs"
        MacroFonc(2) = "%NVars"
        MacroFonc(3) = "%Existe"
        MacroFonc(4) = "%DirExiste"
        MacroFonc(5) = "%FreeFile"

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

        ' Only WhereAreWe and ProcEnCours are reset here; an instance that is reused keeps its
        ' counters.
        WhereAreWe = 0
        ProcEnCours = ""

    End Sub

    ''' <summary>
    ''' Linear scan of MotCleTab ignoring case. In Visual Basic, comparing a String to Nothing with
    ''' = treats Nothing as an empty string, so both Nothing and "" return False.
    ''' </summary>
    Private Function IsMotCleTab(ByVal Mot As String) As Boolean

        If Mot = Nothing Then Return False

        Dim i As Int32
        For i = 0 To MotCleTab.Length - 1
            If Mot.ToUpper = MotCleTab(i).ToUpper Then
                Return True
            End If
        Next i
        Return False

    End Function

    ''' <summary>
    ''' True for Ouvre and the eight merge and join words, compared in upper case; GestionMOTCLETAB
    ''' uses it to also colour the option names and operators that follow these words.
    ''' </summary>
    Private Function IsOuvreOrJoin(ByVal Mot As String) As Boolean

        If Mot.ToUpper = "OUVRE" Or Mot.ToUpper = "FULLMERGE" Or Mot.ToUpper = "LEFTMERGE" Or Mot.ToUpper = "RIGHTMERGE" Or Mot.ToUpper = "INNERMERGE" Or Mot.ToUpper = "FULLJOIN" Or Mot.ToUpper = "LEFTJOIN" Or Mot.ToUpper = "RIGHTJOIN" Or Mot.ToUpper = "INNERJOIN" Then
            Return True
        End If
        Return False

    End Function

    ''' <summary>
    ''' Returns True as soon as any MotCleDatabase entry appears as consecutive words of Mots,
    ''' ignoring case. Each entry is split into words and tried at every start j; the length test
    ''' keeps p + j inside Mots. Example: Mots = {"x", "INSERT", "into"} matches "Insert Into" at j
    ''' = 1. The one-letter entry C matches any word c, and an empty array returns False.
    ''' </summary>
    Private Function IsMotCleDatabase(ByVal Mots() As String) As Boolean

        If Mots Is Nothing Then Return False

        Dim MotsCOMBINE() As String
        Dim i, j As Int32
        Dim y As Boolean

        For i = 0 To MotCleDatabase.Length - 1
            MotsCOMBINE = MotCleDatabase(i).Split(" ")
            For j = 0 To Mots.Length - 1
                If MotsCOMBINE.Length + j <= Mots.Length Then
                    y = True
                    For p As Integer = 0 To MotsCOMBINE.Length - 1
                        If MotsCOMBINE(p).ToUpper <> Mots(p + j).ToUpper Then y = False
                    Next p
                    If y = True Then
                        Return True
                    End If
                End If
            Next j
        Next i
        Return False

    End Function

    ''' <summary>
    ''' A line whose first non-blank character is $ is coloured in full with the comment style. The
    ''' selection starts at SelDebRT2 and uses the untrimmed length, so leading blanks are included.
    ''' Colorier still runs its other passes afterwards, and they can recolour parts of the line.
    ''' </summary>
    Private Sub GestionCOMMENTAIRE(ByVal RT As RichTextBox, ByVal Ligne As String)

        If Ligne.Trim.StartsWith("$") Then

            RT.SelectionStart = SelDebRT2
            RT.SelectionLength = Ligne.Length

            Call Change(RT, 10)

        End If

    End Sub

    Private Sub GestionMACROLANGAGE(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        ' LF is removed before splitting, so a keyword at the end of the line still compares
        ' equal. Each word that matches a MacroLang entry, ignoring case, is passed on with its
        ' own spelling, because HighligthExpression searches with the case-sensitive InStr.
        Dim LigTemp As String = Ligne.Replace(vbLf, "").Trim
        Dim Mots() As String = LigTemp.Split(" ")
        Dim i, j As Int32
        For i = 0 To Mots.Length - 1
            For j = 0 To MacroLang.Length - 1
                If MacroLang(j).ToUpper = Mots(i).ToUpper Then
                    Call HighligthExpression(RT, Ligne, Mots(i), InQ, 11, 0, 0, True)
                End If
            Next j
        Next i

    End Sub

    Private Sub GestionMACROFONCTIONSINTERNES(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        Dim Fin, Deb, i As Int32
        For i = 0 To MacroFonc.Length - 1
            Deb = 1
            ' Fin only decides whether the loop is entered; Deb then walks each occurrence of the
            ' name followed by ( from left to right, and the next search starts one character
            ' later. Only the name is selected, not the parenthesis, and an occurrence whose first
            ' character is quoted is skipped. Example: Ligne "%NObs(t)" with SelDebRT2 = 40 gives
            ' Deb = 1, so offsets 40 to 44 take style 12.
            Fin = InStr(1, Ligne, MacroFonc(i) & "(")
            Do While Fin > 0
                Deb = InStr(Deb, Ligne, MacroFonc(i) & "(")
                If InQ(Deb) = False Then
                    RT.SelectionStart = SelDebRT2 + Deb - 1
                    RT.SelectionLength = MacroFonc(i).Length
                    Call Change(RT, 12)
                End If
                Deb = InStr(Deb + 1, Ligne, MacroFonc(i) & "(")
                Fin = Deb
            Loop
        Next

    End Sub

    Private Sub GestionMACROFONCTIONS(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        Dim Fin, Deb As Int32

        ' User macro subroutines from the configuration are stored without %, so % is added for
        ' the search and the selection is one character longer than the name to include it.
        For Each kvp As KeyValuePair(Of String, MySubRoutine) In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros

            Deb = 1
            Fin = InStr(1, Ligne, "%" & kvp.Value.NomDeLaSubroutine & "(")
            Do While Fin > 0
                Deb = InStr(Deb, Ligne, "%" & kvp.Value.NomDeLaSubroutine & "(")
                If InQ(Deb) = False Then
                    RT.SelectionStart = SelDebRT2 + Deb - 1
                    RT.SelectionLength = kvp.Value.NomDeLaSubroutine.Length + 1
                    Call Change(RT, 12)
                End If
                Deb = InStr(Deb + 1, Ligne, "%" & kvp.Value.NomDeLaSubroutine & "(")
                Fin = Deb
            Loop

        Next

    End Sub

#Region "TAB/PROC/DATABASE"

    '***************************** PROC TAB DATABASE *****************************

    Private Sub GestionPROCGLOBAL(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        ' Compared without regard to case: a line starting with Proc is a declaration, and any
        ' other line inside a proc block is read as an option line of ProcEnCours.
        If Temp(0).ToUpper = "PROC" Then
            Call GestionNOMPROC(RT, Ligne, Temp, InQ)
        Else
            Call GestionOPTIONPROC(RT, Ligne, Temp, InQ)
        End If

    End Sub

    Private Sub GestionNOMPROC(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        Dim i As Int32

        'On lui donne la couleur des noms de proces et non de tab
        Call HighligthExpression(RT, Ligne, Temp(0), InQ, 1, 0, 0, True)
        ' Only the word after Proc is checked. It is upper-cased and compared with each NomProc as
        ' stored; the first equal entry colours that word with style 2 and ends the search, and an
        ' unknown name keeps the normal style.
        If Temp.Length > 1 Then
            For i = 0 To Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.Count - 1
                If Temp(1).ToUpper = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(i).NomProc Then
                    Call HighligthExpression(RT, Ligne, Temp(1), InQ, 2, 0, 0, True)
                    Exit For
                End If
            Next
        End If

    End Sub

    'Gestion des chaines de caractères de la proc et des noms des macros variables
    Private Sub GestionOPTIONPROC(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        'Gestion des noms d'option et de variables des option 
        Dim i As Int32
        Dim Fin As Int32
        Dim Op As MyOption
        Dim Arg As MyArg

        ' Without a current proc, or with one that is not in the configured list, the line keeps
        ' only the colours from the comment and macro passes.
        If ProcEnCours = Nothing Then Exit Sub
        If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs.ProcExist(ProcEnCours) = False Then Exit Sub

        Dim PR As MyProc = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs(ProcEnCours)
        For i = 0 To PR.Count - 1
            ' Each option of the current proc whose name equals the first word, ignoring case,
            ' takes style 6. Its arguments, its = operators and its quoted strings are then
            ' coloured only when the option declares arguments.
            If PR(i).Nom.ToUpper = Temp(0).ToUpper Then
                'On lui donne la couleur des options de proc 
                Call HighligthExpression(RT, Ligne, Temp(0), InQ, 6, 0, 0, True)
                Op = PR(i)
                If Op.Args Is Nothing = False Then
                    For j As Integer = 0 To Op.Args.Count - 1
                        Arg = Op.Args(j)

                        ' The search runs in the upper-cased line, starting at position
                        ' Temp(0).Length + 2, for a blank followed by Arg.Nom as stored. Fin is
                        ' the position of that blank, so SelDebRT2 + Fin, without the usual - 1,
                        ' puts the selection on the first letter of the name. Only the first match
                        ' of each argument is considered.
                        Fin = InStr(Temp(0).Length + 2, Ligne.ToUpper, " " & Arg.Nom)
                        If Fin > 0 Then
                            If InQ(Fin) = False Then
                                RT.SelectionStart = SelDebRT2 + Fin
                                RT.SelectionLength = Arg.Nom.Length
                                Call Change(RT, 3)
                            End If
                        End If

                    Next j

                    'On lui donne la couleur des opérateurs
                    Call HighligthExpression(RT, Ligne, " = ", InQ, 8)

                    'On lui donne la couleur de la chaine de caractère suivant la position
                    Call HighligthChaine(RT, Ligne, 9, InQ)
                End If
            End If
        Next i

    End Sub

    Private Sub GestionTAB(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)

        ' Tab options are recognised only in the form name = (, and only the name is selected.
        ' This loop colours each occurrence without consulting InQ.
        Dim ListeOption As String = "Where Rename Keep Drop"
        Dim Options() As String = ListeOption.Split(" ")
        Dim M, P, Q As Int32

        Call HighligthExpression(RT, Ligne, Mot, InQ, 1, 0, 0, True)
        For M = 0 To UBound(Options)

            ' GESTION DES COULEURS DES OPTIONS TAB (where rename keep drop)
            P = InStr(1, Ligne, Options(M) & " = (")
            Do While P > 0
                Q = P
                'IF TROUVE
                RT.SelectionStart = SelDebRT2 + Q - 1
                RT.SelectionLength = Options(M).Length
                Call Change(RT, 4)
                ' The next search starts after the option name just found, so the same match is
                ' not returned again and the loop ends when InStr returns 0.
                P = InStr(P + Len(Options(M)), Ligne, Options(M) & " = (")
            Loop

        Next

        'on fait les operateurs logiques 
        Call GestionOPERATEURSLOGIQUES(RT, Ligne, InQ)

    End Sub

#Region "DATABASE"

    Private Sub GestionDATABASE(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)

        ' Only the first unquoted occurrence of the word, spelled exactly as in the line, is
        ' coloured.
        Call HighligthExpression(RT, Ligne, Mot, InQ, 1, 0, 0, True)

    End Sub

    Private Sub GestionDATABASEGLOBAL(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        'Gestion des mots clés reservés par les tabs 

        If Temp(0).ToUpper = "DATABASE" Then
            ' IsMotCleDatabase scans every word of the line, so a keyword pair such as Insert Into
            ' anywhere in the line, not only at its start, leads to keyword colouring.
            ' GestionCODETAB runs in every case for strings, operators and control words.
            Call GestionDATABASE(RT, Ligne, Temp(0), InQ)
        ElseIf IsMotCleDatabase(Temp) Then
            Call GestionMOTCLEDATABASE(RT, Ligne, Temp, InQ)
        End If
        Call GestionCODETAB(RT, Ligne, Temp, InQ)

    End Sub

#End Region

#Region "TAB"

    ''' <summary>
    ''' The keyword is matched with its exact casing and must be followed by a blank or an LF, so a
    ''' word that merely begins with the keyword is not coloured. The blank form includes the blank
    ''' in the selection, while LonSpe = -1 drops the LF in the other. Every unquoted occurrence is
    ''' coloured.
    ''' </summary>
    Private Sub GestionMOTCLEDATABASE(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)

        Call HighligthExpression(RT, Ligne, Mot & " ", InQ, 1, 0, 0, False)
        Call HighligthExpression(RT, Ligne, Mot & vbLf, InQ, 1, -1, 0, False)

    End Sub

    ''' <summary>
    ''' Tries every database keyword on the line, but only while no If, For or While is open;
    ''' NiveauSelect is not considered here.
    ''' </summary>
    Private Sub GestionMOTCLEDATABASE(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        'Gestion des mots clés reservés par les tabs 
        Dim i As Int32

        'dans le cadre d'un if d'une boucle 
        If NiveauIf = 0 And NiveauFor = 0 And NiveauWhile = 0 Then
            For i = 0 To MotCleDatabase.Length - 1
                Call GestionMOTCLEDATABASE(RT, Ligne, MotCleDatabase(i), InQ)
            Next
        End If

    End Sub

    ''' <summary>
    ''' A first word equal to TAB, ignoring case, is the block header; any other tab keyword as
    ''' first word colours the keywords of the line. GestionCODETAB then runs in every case.
    ''' </summary>
    Private Sub GestionTABGLOBAL(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        'Gestion des mots clés reservés par les tabs 
        If Temp(0).ToUpper = "TAB" Then
            Call GestionTAB(RT, Ligne, Temp(0), InQ)
        ElseIf IsMotCleTab(Temp(0)) Then
            Call GestionMOTCLETAB(RT, Ligne, Temp, InQ)
        End If
        Call GestionCODETAB(RT, Ligne, Temp, InQ)

    End Sub

    ''' <summary>
    ''' Each operator is searched with a blank on each side, so it is coloured only as a separate
    ''' word: " Or " does not match inside "Order". The coloured span includes both blanks. Word
    ''' operators take style 7 and comparison operators style 8, and every unquoted occurrence is
    ''' coloured.
    ''' </summary>
    Private Sub GestionOPERATEURSLOGIQUES(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        ' LES OPERATEURS LOGIQUES 
        Call HighligthExpression(RT, Ligne, " Not ", InQ, 7)
        Call HighligthExpression(RT, Ligne, " And ", InQ, 7)
        Call HighligthExpression(RT, Ligne, " Or ", InQ, 7)
        Call HighligthExpression(RT, Ligne, " In ", InQ, 7)
        Call HighligthExpression(RT, Ligne, " eq ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " ne ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " le ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " ge ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " lt ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " gt ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " = ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " <= ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " >= ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " <> ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " > ", InQ, 8)
        Call HighligthExpression(RT, Ligne, " < ", InQ, 8)

    End Sub

    ''' <summary>
    ''' As for database keywords, the keyword must be followed by a blank or an LF and match case
    ''' exactly, but here only its first unquoted occurrence is coloured.
    ''' </summary>
    Private Sub GestionMOTCLETAB(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)

        Call HighligthExpression(RT, Ligne, Mot & " ", InQ, 1, 0, 0, True)
        Call HighligthExpression(RT, Ligne, Mot & vbLf, InQ, 1, -1, 0, True)

    End Sub

    ''' <summary>
    ''' At top level every tab keyword is coloured where it first appears. Inside an If, For or
    ''' While body only Delete, Stock and Where are, matched with a trailing blank.
    ''' </summary>
    Private Sub GestionMOTCLETAB(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        'Gestion des mots clés reservés par les tabs 
        Dim i As Int32

        'dans le cadre d'un if d'une boucle 
        If NiveauIf = 0 And NiveauFor = 0 And NiveauWhile = 0 Then
            For i = 0 To MotCleTab.Length - 1
                Call GestionMOTCLETAB(RT, Ligne, MotCleTab(i), InQ)
            Next
        Else
            Call HighligthExpression(RT, Ligne, "Delete ", InQ, 1, 0, 0, True)
            Call HighligthExpression(RT, Ligne, "Stock ", InQ, 1, 0, 0, True)
            Call HighligthExpression(RT, Ligne, "Where ", InQ, 1, 0, 0, True)
        End If

        ' For Ouvre and the merge or join words, the option names and logical operators in the
        ' rest of the line are coloured as well.
        If IsOuvreOrJoin(Temp(0)) Then Call GestionOUVREJOINTAB(RT, Ligne, InQ) : Exit Sub

    End Sub

    ''' <summary>
    ''' Same option loop as GestionTAB, searching for name = ( and selecting only the name, followed
    ''' by the logical operators.
    ''' </summary>
    Private Sub GestionOUVREJOINTAB(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        Dim ListeOption As String = "Where Rename Keep Drop"
        Dim Options() As String = ListeOption.Split(" ")
        Dim M, P As Int32

        For M = 0 To UBound(Options)

            ' GESTION DES COULEURS DES OPTIONS (where rename keep drop) DE  LA PARTIE OUVRE
            P = InStr(1, Ligne, Options(M) & " = (")
            Do While P > 0
                'IF TROUVE
                RT.SelectionStart = SelDebRT2 + P - 1
                RT.SelectionLength = Options(M).Length
                Call Change(RT, 4)
                P = InStr(P + Options(M).Length, Ligne, Options(M) & " = (")
            Loop

        Next

        'on fait les operateurs logiques 
        Call GestionOPERATEURSLOGIQUES(RT, Ligne, InQ)

    End Sub

#End Region

    ''' <summary>
    ''' Colours with style 3 the names of the functions held in TabFonctions that are followed by (
    ''' in the part of the line after ToSplit. Here k is the length of ToSplit.
    ''' </summary>
    Private Sub GestionFONCTIONSTAB(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal ToSplit As String, ByVal k As Int32, ByVal InQ() As Boolean)

        Dim Li As String = Ligne
        Dim LChaine As String()
        Dim Fin As Int32
        Dim Deb As Int32

        ' The line is cut once, at the first occurrence of the whole ToSplit string. A line
        ' without it ("x =" with nothing after) colours nothing.
        LChaine = Li.Split(New String() {ToSplit}, 2, StringSplitOptions.None)
        If LChaine.Length < 2 Then Exit Sub

        'Gestion  DES FONCTIONS 
        Dim ITab As IDictionaryEnumerator = TabFonctions.GetEnumerator
        Dim DETab As DictionaryEntry
        Dim Tab As MyTabFonc

        '               'Coloration SYNTAXIQUE de la ligne
        While ITab.MoveNext
            DETab = CType(ITab.Current, DictionaryEntry)
            Tab = CType(DETab.Value, MyTabFonc)

            Fin = InStr(1, LChaine(1), Tab.NomDeLaFonction & "(")
            ' Example: for "If a = f(b)" split on "If ", LChaine(0) is "" and k = 3, so the
            ' search starts at p = 3, after "If ".
            Deb = LChaine(0).Length + k     ' + 3

            Do While Fin > 0
                ' Fin only tells whether the name occurs after ToSplit. Deb searches the full
                ' Ligne, so positions stay relative to SelDebRT2. Example with ToSplit = " = " and
                ' k = 3: in "a = f(x)", LChaine(0) is "a", so Deb starts at 4, the blank before f.
                ' f( is found at 5, which selects SelDebRT2 + 4 for one character.
                Deb = InStr(Deb, Ligne, Tab.NomDeLaFonction & "(")
                If InQ(Deb) = False Then

                    RT.SelectionStart = SelDebRT2 + Deb - 1
                    RT.SelectionLength = Len(Tab.NomDeLaFonction)
                    Call Change(RT, 3)

                End If
                Deb = InStr(Deb + 1, Ligne, Tab.NomDeLaFonction & "(")
                Fin = Deb
            Loop
        End While

    End Sub

    ''' <summary>
    ''' Counterpart of GestionFONCTIONSTAB for the functions listed in the FonctionsMatrix setting,
    ''' with the same Fin and Deb walk and style 3.
    ''' </summary>
    Private Sub GestionFONCTIONSMATRIX(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal ToSplit As String, ByVal k As Int32, ByVal InQ() As Boolean)

        Dim Li As String = Ligne
        Dim LChaine As String()
        Dim Fin As Int32
        Dim Deb As Int32

        ' Unlike GestionFONCTIONSTAB, the split uses a single character, CChar(ToSplit), which is
        ' the first character of ToSplit, and the line is cut at every occurrence of that
        ' character.
        LChaine = Li.Split(CChar(ToSplit))

        'Gestion  DES FONCTIONS 
        Dim defF As Configuration.MyDefFONC

        '               'Coloration SYNTAXIQUE de la ligne
        For Each defF In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
            Fin = InStr(1, LChaine(1), defF.NomDeLaFonction & "(")
            Deb = LChaine(0).Length + k     ' + 3

            Do While Fin > 0
                Deb = InStr(Deb, Ligne, defF.NomDeLaFonction & "(")
                If InQ(Deb) = False Then

                    RT.SelectionStart = SelDebRT2 + Deb - 1
                    RT.SelectionLength = Len(defF.NomDeLaFonction)
                    Call Change(RT, 3)

                End If
                Deb = InStr(Deb + 1, Ligne, defF.NomDeLaFonction & "(")
                Fin = Deb
            Loop
        Next

    End Sub


#End Region

    ''' <summary>
    ''' Colours the control words of an If, While or Select line, then the table functions in its
    ''' condition.
    ''' </summary>
    Private Sub GestionIFWHILESELECT(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        Dim Mot As String
        Dim k As Int32

        'on met les then et les if et les while de la couleur souhaitée
        Call HighligthExpression(RT, Ligne, " While ", InQ, 4, 0, 0, True)
        Call HighligthExpression(RT, Ligne, " Select ", InQ, 4, 0, 0, True)
        Call HighligthExpression(RT, Ligne, " If ", InQ, 4, 0, 0, True)
        ' LonSpe = -1 leaves the semicolon after Then out of the selection, while " Then " is
        ' coloured with both blanks.
        Call HighligthExpression(RT, Ligne, " Then;", InQ, 4, -1)
        Call HighligthExpression(RT, Ligne, " Then ", InQ, 4)

        ' Mot and k must stay in step, because k is the length of Mot including its trailing blank
        ' and marks where the condition starts. The tests are case-sensitive, and the caller
        ' passes only lines whose first word is If, While or Select.
        If Temp(0) = "If" Then
            Mot = "If "
            k = 3
        ElseIf Temp(0) = "While" Then
            Mot = "While "
            k = 6
        ElseIf Temp(0) = "Select" Then
            Mot = "Select "
            k = 7
        End If

        Call GestionFONCTIONSTAB(RT, Ligne, Mot, k, InQ)

    End Sub

    ''' <summary>
    ''' Same keyword colouring as GestionIFWHILESELECT, followed by the matrix function pass instead
    ''' of the table one.
    ''' </summary>
    Private Sub GestionIFWHILESELECTMATRIX(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        Dim Mot As String
        Dim k As Int32

        'on met les then et les if et les while de la couleur souhaitée
        Call HighligthExpression(RT, Ligne, " While ", InQ, 4, 0, 0, True)
        Call HighligthExpression(RT, Ligne, " Select ", InQ, 4, 0, 0, True)
        Call HighligthExpression(RT, Ligne, " If ", InQ, 4, 0, 0, True)
        Call HighligthExpression(RT, Ligne, " Then;", InQ, 4, -1)
        Call HighligthExpression(RT, Ligne, " Then ", InQ, 4)

        If Temp(0) = "If" Then
            Mot = "If "
            k = 3
        ElseIf Temp(0) = "While" Then
            Mot = "While "
            k = 6
        ElseIf Temp(0) = "Select" Then
            Mot = "Select "
            k = 7
        End If

        Call GestionFONCTIONSMATRIX(RT, Ligne, Mot, k, InQ)

    End Sub

    Private Sub GestionELSEIF(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        Dim Mot As String
        Dim k As Int32

        Call HighligthExpression(RT, Ligne, "ElseIf ", InQ, 4, 0, 0, True)
        Call HighligthExpression(RT, Ligne, " Then ", InQ, 4)
        Call HighligthExpression(RT, Ligne, " Then;", InQ, 4, -1)
        ' k = 7 is the length of "ElseIf " with its trailing blank.
        Mot = "ElseIf "
        k = 7

        Call GestionFONCTIONSTAB(RT, Ligne, Mot, k, InQ)


    End Sub

    Private Sub GestionELSEIFMATRIX(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        Dim Mot As String
        Dim k As Int32

        Call HighligthExpression(RT, Ligne, "ElseIf ", InQ, 4, 0, 0, True)
        Call HighligthExpression(RT, Ligne, " Then ", InQ, 4)
        Call HighligthExpression(RT, Ligne, " Then;", InQ, 4, -1)
        Mot = "ElseIf "
        k = 7

        Call GestionFONCTIONSMATRIX(RT, Ligne, Mot, k, InQ)


    End Sub

    Private Sub GestionCASE(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        Dim Mot As String
        Dim k As Int32

        Call HighligthExpression(RT, Ligne, "Case ", InQ, 4, 0, 0, True)
        ' k = 5 is the length of "Case " with its trailing blank.
        Mot = "Case "
        k = 5

        Call GestionFONCTIONSTAB(RT, Ligne, Mot, k, InQ)

    End Sub

    Private Sub GestionCASEMATRIX(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal InQ() As Boolean)

        Dim Mot As String
        Dim k As Int32

        ' Case is matched here without a trailing blank and at every unquoted occurrence, not just
        ' the first.
        Call HighligthExpression(RT, Ligne, "Case", InQ, 4, 0, 0, False)
        Mot = "Case "
        k = 5

        Call GestionFONCTIONSMATRIX(RT, Ligne, Mot, k, InQ)

    End Sub

    Private Sub GestionFOR(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        ' Example: "For i = 1 To 10" splits into {"For", "i", "=", "1", "To", "10"}. The third
        ' word is "=", so For is coloured once, and To and Step with their blanks wherever they
        ' appear unquoted.
        If Temp(2) = "=" Then
            Call HighligthExpression(RT, Ligne, "For", InQ, 4, 0, 0, True)
            Call HighligthExpression(RT, Ligne, " To ", InQ, 4)
            Call HighligthExpression(RT, Ligne, " Step ", InQ, 4)
        End If

    End Sub

    ''' <summary>
    ''' Shared colouring for tab and database lines: strings, logical and comparison operators,
    ''' functions on the right of an assignment, then at most one control-word branch.
    ''' </summary>
    Private Sub GestionCODETAB(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        Call HighligthChaine(RT, Ligne, 9, InQ)

        'Gestion des opérateurs logiques
        Call GestionOPERATEURSLOGIQUES(RT, Ligne, InQ)

        'Gestion des appels de fonction de la deuxieme ligne et transformation en good stockage 
        If UBound(Temp) > 0 AndAlso Temp(1) = "=" Then Call GestionFONCTIONSTAB(RT, Ligne, " = ", 3, InQ)

        'if while select
        If Temp(0) = "For" And Temp.Length > 3 Then
            Call GestionFOR(RT, Ligne, Temp, InQ)
        ElseIf (Temp(0) = "If" Or Temp(0) = "While" Or Temp(0) = "Select") And UBound(Temp) > 1 Then
            Call GestionIFWHILESELECT(RT, Ligne, Temp, InQ)
        ElseIf Temp(0) = "Next" And NiveauFor > 0 Then
            Call HighligthExpression(RT, Ligne, "Next", InQ, 4)
        ElseIf Temp(0) = "Wend" And NiveauWhile > 0 Then
            Call HighligthExpression(RT, Ligne, "Wend", InQ, 4)
        ElseIf Temp(0) = "Else" And (NiveauIf > 0 Or NiveauSelect > 0) Then
            Call HighligthExpression(RT, Ligne, "Else", InQ, 4)
        ElseIf Temp(0) = "EndIf" And NiveauIf > 0 Then
            Call HighligthExpression(RT, Ligne, "EndIf", InQ, 4)
        ElseIf Temp(0) = "Case" And UBound(Temp) <= 1 And NiveauSelect > 0 Then
            Call HighligthExpression(RT, Ligne, "Case", InQ, 4)
        ElseIf Temp(0) = "EndSelect" And NiveauSelect > 0 Then
            Call HighligthExpression(RT, Ligne, "EndSelect", InQ, 4)
        ElseIf Temp(0) = "ElseIf" And UBound(Temp) > 1 And NiveauIf > 0 Then
            Call GestionELSEIF(RT, Ligne, InQ)
        ElseIf Temp(0) = "Case" And UBound(Temp) > 1 And NiveauSelect > 0 Then
            Call GestionCASE(RT, Ligne, InQ)
        End If

    End Sub

    ''' <summary>
    ''' Matrix lines: the header word, the statements MatInTab, TabInMat and Dim, and control flow
    ''' handled as in GestionCODETAB but with matrix functions.
    ''' </summary>
    Private Sub GestionMATRIXGLOBAL(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        If Temp(0) = "Matrix" Then
            Call HighligthExpression(RT, Ligne, Temp(0), InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "MatInTab" Or Temp(0) = "TabInMat" Or Temp(0) = "Dim" Then
            ' FinMatrix is coloured on these statement lines only when no If, For, While or Select
            ' is open.
            If NiveauIf = 0 AndAlso NiveauFor = 0 AndAlso NiveauWhile = 0 AndAlso NiveauSelect = 0 Then
                Call HighligthExpression(RT, Ligne, "FinMatrix", InQ, 1, 0, 0, True)
            End If
            Call HighligthExpression(RT, Ligne, "TabInMat", InQ, 1, 0, 0, True)
            Call HighligthExpression(RT, Ligne, "MatInTab", InQ, 1, 0, 0, True)
            Call HighligthExpression(RT, Ligne, "Dim", InQ, 1, 0, 0, True)
        End If

        'Gestion des appels de fonction de la deuxieme ligne et transformation en good stockage 
        If Temp.Length > 1 AndAlso Temp(1) = "=" Then
            Call GestionFONCTIONSMATRIX(RT, Ligne, " = ", 3, InQ)
        End If

        'if while select 
        If Temp(0) = "For" And Temp.Length > 3 Then
            Call GestionFOR(RT, Ligne, Temp, InQ)
        ElseIf (Temp(0) = "If" Or Temp(0) = "While" Or Temp(0) = "Select") And UBound(Temp) > 1 Then
            Call GestionIFWHILESELECTMATRIX(RT, Ligne, Temp, InQ)
        ElseIf Temp(0) = "Next" And NiveauFor > 0 Then
            Call HighligthExpression(RT, Ligne, "Next", InQ, 4)
        ElseIf Temp(0) = "Wend" And NiveauWhile > 0 Then
            Call HighligthExpression(RT, Ligne, "Wend", InQ, 4)
        ElseIf Temp(0) = "Case" And NiveauSelect > 0 Then
            Call GestionCASEMATRIX(RT, Ligne, InQ)
        ElseIf Temp(0) = "Else" And (NiveauIf > 0 Or NiveauSelect > 0) Then
            Call HighligthExpression(RT, Ligne, "Else", InQ, 4)
        ElseIf Temp(0) = "EndIf" And NiveauIf > 0 Then
            Call HighligthExpression(RT, Ligne, "EndIf", InQ, 4)
        ElseIf Temp(0) = "EndSelect" And NiveauSelect > 0 Then
            Call HighligthExpression(RT, Ligne, "EndSelect", InQ, 4)
        ElseIf Temp(0) = "ElseIf" And UBound(Temp) > 1 And NiveauIf > 0 Then
            Call GestionELSEIFMATRIX(RT, Ligne, InQ)
        End If

    End Sub

    ''' <summary>
    ''' Outside any block only end markers and the Lib and Journal words are coloured, each at its
    ''' first occurrence. FinMatrix and Fintab are coloured only when no If, For or While is open.
    ''' The comparisons are case-sensitive and match the spellings written by the last branch of
    ''' FormatCase.
    ''' </summary>
    Private Sub GestionNOWHERE(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)

        If Temp(0) = "FinMatrix" Then
            If NiveauIf = 0 AndAlso NiveauFor = 0 AndAlso NiveauWhile = 0 Then _
            Call HighligthExpression(RT, Ligne, "FinMatrix", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "Finproc" Then
            Call HighligthExpression(RT, Ligne, "Finproc", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "Fintab" Then
            If NiveauIf = 0 AndAlso NiveauFor = 0 AndAlso NiveauWhile = 0 Then _
            Call HighligthExpression(RT, Ligne, "Fintab", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "FinDatabase" Then
            Call HighligthExpression(RT, Ligne, "FinDatabase", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "Lib" Then
            Call HighligthExpression(RT, Ligne, "Lib", InQ, 1, 0, 0, True)
        ElseIf Temp(0) = "Journal" Then
            Call HighligthExpression(RT, Ligne, "Journal", InQ, 1, 0, 0, True)
        End If

    End Sub

    Friend Sub Colorier(ByVal RT As RichTextBox)

        Dim InQ() As Boolean
        Dim Temp() As String
        Dim Ligne As String

        ' The whole span of the line is selected first, so that AnnuleSpecial clears colours left
        ' by an earlier pass before the handlers recolour parts of it.
        RT.Select(SelDebRT2, TexteLigneTemp.Length)

        'On remet la couleur et le style de notmal 
        Call AnnuleSpecial(RT)

        If Me.TexteLigneTemp = Nothing Or Me.TexteLigneTemp = "" Then Exit Sub
        ' InQ, built just below from this text with the single quote as delimiter, is indexed from
        ' 1 like InStr. Each handler tests InQ(position) on an InStr result to skip matches inside
        ' quoted strings.
        Ligne = TexteLigneTemp

        'On met tout ultra normal 
        Call MyEditeurFonctions.InQuoteTab(Ligne, InQ, "'")

        '************** MACROS INSTRUCTIONS ****************
        Call GestionCOMMENTAIRE(RT, Ligne)
        ' The macro passes run in every context, before the context dispatch. When two passes
        ' select the same characters, the later Change call decides the final colour.
        Call GestionMACROLANGAGE(RT, Ligne, InQ)
        Call GestionMACROFONCTIONSINTERNES(RT, Ligne, InQ)
        Call GestionMACROFONCTIONS(RT, Ligne, InQ)

        'On rentre dans les trucs pas rigolos mais qui marchent 

        Temp = Ligne.Replace(vbNewLine, "").Trim.Split(" ")
        ' A WhereAreWe value other than the five listed gets only the comment and macro passes
        ' above.
        Select Case WhereAreWe

            Case (MyCodeFonctions.TypeWhereAreWe.inPROC)

                'on gère la ligne de déclaration de proc
                Call GestionPROCGLOBAL(RT, Ligne, Temp, InQ)

            Case (MyCodeFonctions.TypeWhereAreWe.inTAB)

                Call GestionTABGLOBAL(RT, Ligne, Temp, InQ)

                ' *** DATABASE *** DATABASE *** DATABASE *** 
            Case (MyCodeFonctions.TypeWhereAreWe.inDATABASE)

                Call GestionDATABASEGLOBAL(RT, Ligne, Temp, InQ)

                '*** *** *** *** *** *** *** *** *** *** *** *** 
            Case (MyCodeFonctions.TypeWhereAreWe.inMATRIX)

                Call GestionMATRIXGLOBAL(RT, Ligne, Temp, InQ)

            Case (MyCodeFonctions.TypeWhereAreWe.NoWhere)

                'ou si on est en dehors de toute proc 
                Call GestionNOWHERE(RT, Ligne, Temp, InQ)

        End Select

    End Sub

    ''' <summary>
    ''' Sets font style and colour of the current selection for one category: 1 block and tab
    ''' keywords, 2 proc names, 3 functions and arguments, 4 control words, 6 proc options, 7
    ''' logical words, 8 comparison operators, 9 strings, 10 comments, 11 macro words, 12 macro
    ''' functions. Index 5 reuses the proc style with a fixed red. Any index outside 1 to 12 leaves
    ''' the selection as it is.
    ''' </summary>
    Private Sub Change(ByVal RT As RichTextBox, ByVal Index As Int32)

        Select Case Index
            Case 1
                RT.SelectionFont = New Font(mFont, ColTabProc.Style)
                RT.SelectionColor = ColTabProc.Couleur
            Case 2
                RT.SelectionFont = New Font(mFont, ColProcédure.Style)
                RT.SelectionColor = ColProcédure.Couleur
            Case 3
                RT.SelectionFont = New Font(mFont, ColMath.Style)
                RT.SelectionColor = ColMath.Couleur
            Case 4
                RT.SelectionFont = New Font(mFont, ColCode.Style)
                RT.SelectionColor = ColCode.Couleur
            Case 5
                RT.SelectionFont = New Font(mFont, ColProcédure.Style)
                RT.SelectionColor = ColorTranslator.FromOle(RGB(255, 0, 0))
            Case 6
                RT.SelectionFont = New Font(mFont, ColOp.Style)
                RT.SelectionColor = ColOp.Couleur
            Case 7
                RT.SelectionFont = New Font(mFont, ColLogique.Style)
                RT.SelectionColor = ColLogique.Couleur
            Case 8
                RT.SelectionFont = New Font(mFont, ColOper.Style)
                RT.SelectionColor = ColOper.Couleur
            Case 9
                RT.SelectionFont = New Font(mFont, ColChaine.Style)
                RT.SelectionColor = ColChaine.Couleur
            Case 10
                RT.SelectionFont = New Font(mFont, ColCommentaires.Style)
                RT.SelectionColor = ColCommentaires.Couleur
            Case 11
                RT.SelectionFont = New Font(mFont, ColMacro.Style)
                RT.SelectionColor = ColMacro.Couleur
            Case 12
                RT.SelectionFont = New Font(mFont, ColMacroFonc.Style)
                RT.SelectionColor = ColMacroFonc.Couleur
        End Select

    End Sub

    ''' <summary>
    ''' Restores the normal style on whatever is selected; Colorier calls it on the whole line
    ''' before colouring.
    ''' </summary>
    Friend Sub AnnuleSpecial(ByVal RT As RichTextBox)

        RT.SelectionFont = New Font(mFont, ColNormale.Style)
        RT.SelectionColor = ColNormale.Couleur

    End Sub

    ''' <summary>
    ''' Colours occurrences of Mot in Ligne with style ColIndex, skipping those that start inside
    ''' quotes. LonSpe changes the selected length, for example -1 to leave out a trailing ; or LF.
    ''' With FirstWordOnly, the first coloured occurrence ends the call, while quoted ones before it
    ''' are passed over.
    ''' </summary>
    Private Sub HighligthExpression(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean, ByVal ColIndex As Int32, Optional ByVal LonSpe As Int32 = 0, Optional ByVal Start As Int32 = 0, Optional ByVal FirstWordOnly As Boolean = False)

        Dim Fin As Int32

        ' InStr is case-sensitive, so Mot must be spelled as it appears in the line.
        Fin = InStr(1, Ligne, Mot)

        Do While Fin > 0

            If InQ(Fin) = False Then

                If Fin > 0 Then
                    RT.SelectionStart = SelDebRT2 + Fin - 1
                Else
                    RT.SelectionStart = SelDebRT2 + Fin
                End If

                ' Example: " = " found at Fin = 2 with SelDebRT2 = 100 selects offsets 101 to 103,
                ' both blanks included.
                RT.SelectionLength = Mot.Length + LonSpe
                Call Change(RT, ColIndex)

                'Arrete de tout traiter
                If FirstWordOnly Then Return

            End If

            ' The next search starts Mot.Trim.Length characters on, so a blank shared by two
            ' matches is found again. Example: in "a = b = c", " = " is found at 2, the search
            ' resumes at 3, and the second " = " is found at 6.
            Fin = InStr(Fin + Mot.Trim.Length, Ligne, Mot)

        Loop

    End Sub

    ''' <summary>
    ''' Walks every character of the line. Each quoted character gets style ColIndex, and so does
    ''' the first unquoted character after each quoted run.
    ''' </summary>
    Private Sub HighligthChaine(ByVal RT As RichTextBox, ByVal Ligne As String, ByVal ColIndex As Int32, ByVal InQ() As Boolean)

        Dim i As Int32

        For i = 1 To Len(Ligne)
            If InQ(i) = True Then
                RT.Select((SelDebRT2 + i) - 1, 1)
                ' Change then assigns its own font and colour to the same one-character selection.
                RT.SelectionFont = New System.Drawing.Font(mFont, FontStyle.Underline)
                Call Me.Change(RT, ColIndex)
                If i < Len(Ligne) Then
                    If InQ(i + 1) = False Then
                        RT.Select(SelDebRT2 + i, 1)
                        RT.SelectionFont = New System.Drawing.Font(mFont, FontStyle.Underline)
                        Call Me.Change(RT, ColIndex)
                    End If
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Returns the 1-based position of the first character that is not a blank, CR or LF. Example:
    ''' "  ab" gives 3. A text of n such characters gives n + 1, because Mid$ past the end returns
    ''' an empty string and stops the loop.
    ''' </summary>
    Friend Function FirstPos(ByVal St As String) As Integer

        Dim i As Int64 = 1
        Do While Mid$(St, i, 1) = " " Or Mid$(St, i, 1) = vbCr Or Mid$(St, i, 1) = vbLf
            i += 1
        Loop
        Return CType(i, Integer)

    End Function

    '***************************MACRO VARIABLE 
    '******************************** FORMAT 
    '******** ********** ********* FORMAT 

    'Quelques autres maj
    Friend Sub FormatLigne()

        ' Rebuilds TexteLigne piece by piece. The text is split on LF, each non-empty piece keeps
        ' its leading and trailing blanks while its core goes through NettoyeSyntaxe, and the
        ' pieces are joined again with LF.
        Dim SB As New System.Text.StringBuilder
        Dim Tab() As String = Me.TexteLigne.Split(vbLf)
        Dim NLi As String
        Dim i As Int32
        Dim NbCharTOT As Int32
        Dim NbCharDEBUT As Int32
        Dim NbCharFIN As Int32

        'Supprime espace avant retour à la ligne 
        If MyEditeurFonctions.ReplaceChaine(Me.TexteLigne, " " & vbLf, vbLf) = Nothing Then Me.TexteLigne = ""

        'Maj de Mot Clé 
        For i = 0 To Tab.Length - 1
            'chercher le premier car qui n'est pas un espace 
            If Tab(i) <> Nothing Then

                ' Nombre total de caractère 
                NbCharDEBUT = Tab(i).TrimStart.Length
                ' Example: for "  a=b ", TrimStart gives length 4, TrimEnd 5 and the total is 6,
                ' so 2 blanks are written before the cleaned core and 1 after it.
                NbCharFIN = Tab(i).TrimEnd.Length
                NbCharTOT = Tab(i).Length

                'on met les espaces 
                If NbCharDEBUT < NbCharTOT Then
                    SB.Append(Space(NbCharTOT - NbCharDEBUT))
                End If

                'on met les caractères apres avoir changer les String 
                NLi = MyEditeurFonctions.NettoyeSyntaxe(Tab(i).Trim, True)
                ' A trailing "= " added by the cleaner is trimmed away again when the original
                ' piece did not end that way.
                If NLi.EndsWith("= ") And Not Tab(i).EndsWith("= ") Then
                    NLi = NLi.Trim
                End If
                SB.Append(NLi)

                'on met les espaces 
                If NbCharFIN < NbCharTOT And NbCharFIN > 0 Then
                    ' The NbCharFIN > 0 test keeps an all-blank piece from getting its blanks
                    ' twice, since its leading blanks were already written.
                    SB.Append(Space(NbCharTOT - NbCharFIN))
                End If

            End If

            ' The separator goes only between pieces, so the result has as many LF as the input
            ' and no extra one at the end.
            If i < Tab.Length - 1 Then
                SB.Append(Chr(10))
            End If

        Next i

        Me.TexteLigne = SB.ToString

    End Sub


    'Quelques autres maj
    Public Shared Function FormatLigneShared(ByVal Ligne As String) As String

        ' Same algorithm as FormatLigne, applied to the given text and returned, without reading
        ' or changing any instance field.
        Dim SB As New System.Text.StringBuilder
        Dim Tab() As String = Ligne.Split(vbLf)
        Dim NLi As String
        Dim i As Int32
        Dim NbCharTOT As Int32
        Dim NbCharDEBUT As Int32
        Dim NbCharFIN As Int32

        'Supprime espace avant retour à la ligne 
        If MyEditeurFonctions.ReplaceChaine(Ligne, " " & vbLf, vbLf) = Nothing Then Ligne = ""

        'Maj de Mot Clé 
        For i = 0 To Tab.Length - 1
            'chercher le premier car qui n'est pas un espace 
            If Tab(i) <> Nothing Then

                ' Nombre total de caractère 
                NbCharDEBUT = Tab(i).TrimStart.Length
                NbCharFIN = Tab(i).TrimEnd.Length
                NbCharTOT = Tab(i).Length

                'on met les espaces 
                If NbCharDEBUT < NbCharTOT Then
                    SB.Append(Space(NbCharTOT - NbCharDEBUT))
                End If

                'on met les caractères apres avoir changer les String 
                NLi = MyEditeurFonctions.NettoyeSyntaxe(Tab(i).Trim, True)
                If NLi.EndsWith("= ") And Not Tab(i).EndsWith("= ") Then
                    NLi = NLi.Trim
                End If
                SB.Append(NLi)

                'on met les espaces 
                If NbCharFIN < NbCharTOT And NbCharFIN > 0 Then
                    SB.Append(Space(NbCharTOT - NbCharFIN))
                End If

            End If

            If i < Tab.Length - 1 Then
                SB.Append(Chr(10))
            End If

        Next i

        Ligne = SB.ToString

        Return Ligne
    End Function

    '******************************** FORMAT CASSE
    '******** ********** ********* TOME 1 
    Private Function ReplaceCase(ByVal St As String, ByVal Mot As String, ByVal Remp As String, Optional ByVal FirstWordOnly As Boolean = False) As String

        ' Two modes. By default, every run of space-separated words equal to the words of Remp,
        ' ignoring case, is rewritten with Remp's casing. With FirstWordOnly, only the first word
        ' after the indentation is compared with Mot and replaced by Remp. Each caller in
        ' FormatCase passes Mot and Remp that differ only in case.
        Const VRAI As Boolean = True

        Dim InQ() As Boolean
        Dim MatTab() As String
        Dim MatRemp() As String

        Dim b As Boolean

        Dim Strbuilder As New System.Text.StringBuilder
        Dim i, j, k, IFirstPos As Int32

        If St = Nothing Then Return Nothing
        'on met tout ultra normal 
        Call MyEditeurFonctions.InQuoteTab(St, InQ, "'")

        ' The indentation is measured on TexteLigne rather than on St; every caller passes
        ' TexteLigne as St, so both agree. Example: "  tab x" gives FirstPosMot 3 and IFirstPos 2.
        IFirstPos = FirstPosMot(TexteLigne) - 1

        MatTab = Split(St, " ")

        ' Split on single blanks keeps empty pieces for runs of blanks, so rejoining with single
        ' blanks reproduces the original spacing. Example: "x  full join" gives {"x", "", "full",
        ' "join"}, and Remp "Full Join" yields "x  Full Join".
        If FirstWordOnly = False Then

            MatRemp = Remp.Split(" ")
            MatTab = St.Split(" ")

            For i = 0 To MatTab.Length - 1
                b = True
                If i + MatRemp.Length <= MatTab.Length Then
                    For j = 0 To MatRemp.Length - 1
                        If MatRemp(j).ToUpper <> MatTab(i + j).ToUpper Then b = False
                    Next j
                Else
                    b = False
                End If

                If b = True Then
                    For k = 0 To MatRemp.Length - 1
                        MatTab(i + k) = MatRemp(k)
                        If i + k > 0 Then Strbuilder.Append(" ")
                        Strbuilder.Append(MatTab(i + k))
                    Next k
                    ' Skips the words just rewritten, so a matched run is not compared again from
                    ' its second word.
                    i += (MatRemp.Length - 1)
                Else
                    If i > 0 Then Strbuilder.Append(" ")
                    Strbuilder.Append(MatTab(i))
                End If
            Next i

        ElseIf FirstWordOnly = VRAI Then

            ' A text made only of indentation returns Nothing.
            If St.Length - IFirstPos <= 0 Then Return Nothing
            MatTab = St.Substring(IFirstPos).Split(" ")

            ' A first piece that ends in CR LF is also recognised, and the line break is kept
            ' after the new casing.
            If MatTab(0).ToUpper = Mot.ToUpper Then
                MatTab(0) = Remp
            ElseIf MatTab(0).ToUpper = Mot.ToUpper & vbCrLf Then
                MatTab(0) = Remp & vbCrLf
            End If

            ' The indentation cut off above is written back first, so "  tab x" becomes "  Tab x".
            If IFirstPos >= 1 Then
                Strbuilder.Append(St.Substring(0, IFirstPos))
            End If

            For i = 0 To UBound(MatTab)
                If i = 0 Then
                    Strbuilder.Append(MatTab(i))
                Else
                    Strbuilder.Append(" ")
                    Strbuilder.Append(MatTab(i))
                End If
            Next

        End If

        Return Strbuilder.ToString

    End Function

    ''' <summary>
    ''' Same as FirstPos with a 32-bit counter: the 1-based position of the first character that is
    ''' not a blank, CR or LF.
    ''' </summary>
    Private Function FirstPosMot(ByVal St As String) As Int32

        Dim i As Int32 = 1
        Do While Mid$(St, i, 1) = " " Or Mid$(St, i, 1) = vbCr Or Mid$(St, i, 1) = vbLf
            i += 1
        Loop
        Return i

    End Function

    ''' <summary>
    ''' Replaces each occurrence of Fonc, found without regard to case, by Casse. An occurrence is
    ''' replaced only at the start of the text, or when it follows a character of ListeCharSpe
    ''' outside quotes. Positions in St are reused in the builder, so Casse must have the same
    ''' length as Fonc.
    ''' </summary>
    Private Function ReplaceFonc(ByVal St As String, ByVal Fonc As String, ByVal Casse As String) As String

        Dim i As Int32
        Dim InQ() As Boolean

        Dim Strbuilder As New System.Text.StringBuilder

        'initialise le StringBuilder 
        Strbuilder.Append(St)
        'on met tout ultra normal 
        Call MyEditeurFonctions.InQuoteTab(St, InQ, "'")

        ' The index i is 0-based while InQ is 1-based, so InQ(i) is the flag of the character just
        ' before the match.
        i = StringIndexOfUp(St, Fonc)
        Do While i >= 0
            If i > 0 Then
                ' Example: in "(a=1)or(b=2)", or follows ), which is in ListeCharSpe, so it
                ' becomes Or. In "band", and follows b and is left as is.
                If ListeCharSpe.IndexOf(Strbuilder.ToString.Substring(i - 1, 1)) > -1 And InQ(i) = False Then
                    Strbuilder.Remove(i, Fonc.Length)
                    Strbuilder.Insert(i, Casse)
                End If
            Else
                ' An occurrence at index 0 is replaced without the quote test.
                Strbuilder.Remove(0, Fonc.Length)
                Strbuilder.Insert(0, Casse)
            End If
            If i + Fonc.Length + 1 > St.Length Then Exit Do
            ' The next search starts one character past the end of the match.
            i = StringIndexOfUp(St, Fonc, i + Fonc.Length + 1)
        Loop

        Return Strbuilder.ToString

    End Function

    ''' <summary>
    ''' Position of Fonc in St from Debut on, without regard to case; -1 when absent.
    ''' </summary>
    Private Function StringIndexOfUp(ByVal St As String, ByVal Fonc As String, Optional ByVal Debut As Integer = 0) As Integer
        Return St.ToUpper.IndexOf(Fonc.ToUpper, Debut)
    End Function

    ''' <summary>
    ''' Rewrites the casing of TexteLigne. Macro words and macro function names are recased in every
    ''' context, then the keywords of the block given by WhereAreWe. The colouring code compares
    ''' words case-sensitively against these same spellings. An empty line is left unchanged.
    ''' </summary>
    Friend Sub FormatCase()

        Dim i As Int32

        If Me.TexteLigne = "" Then Exit Sub

        '******************** MACROS **************************

        '*********POUR MACROS LANGAGE ON PEUT MODIFIER 
        'Si si if do then 
        For i = 0 To MacroLang.Length - 1
            ' MacroLang words are replaced as whole space-separated words anywhere in the line.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, LCase(MacroLang(i)), MacroLang(i))
        Next

        'On tape tout en minuscule car ça va beaucoup plus vite que StingIndexOf 
        For i = 0 To MacroFonc.Length - 1
            ' ReplaceFonc searches without regard to case, so passing the lower-case name only
            ' gives the search text. Any casing followed by ( ends up as in MacroFonc.
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, MacroFonc(i).ToLower & "(", MacroFonc(i) & "(")
        Next

        For Each kvp As KeyValuePair(Of String, MySubRoutine) In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FoncMacros
            ' Search text and replacement are the same string. Because the search ignores case,
            ' any spelling of a user macro name is rewritten to the configured one.
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "%" & kvp.Value.NomDeLaSubroutine & "(", "%" & kvp.Value.NomDeLaSubroutine & "(")
        Next

        '***************** POUR TAB 
        '*************** rename klkj (mettre la premiere lettre en majuscule puis tout le reste suit 
        If Me.WhereAreWe = MyCodeFonctions.TypeWhereAreWe.inTAB Then

            ' First-word mode changes only the first word of the line, so the same word used
            ' elsewhere, such as a variable named tab, keeps its casing.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "tab", "Tab", True)

            'transformation des options 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "where", "Where")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "rename", "Rename")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "keep", "Keep")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "drop", "Drop")

            ' For and Next are recased only as first word, while To and Step below are recased
            ' wherever they stand as separate words.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "for", "For", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "next", "Next", True)

            'For et database 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "to", "To")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "step", "Step")

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "if", "If", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "While", "While", True)

            'les fonctions et les operateurs 
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "and", "And")
            ' ReplaceFonc is used for the logical words, so they are also recased right after a
            ' parenthesis or an operator, not only between blanks.
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "or", "Or")
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "in", "In")

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "then", "Then")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "else", "Else", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "elseif", "ElseIf", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "endif", "EndIf", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "select", "Select", True)

            '\r\n pour ne pas avoir de confusion bizzare avec les tables ou les variables qui ont déjà ce nom docn pas de confusion possible 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, " case", " Case", True)
            ' With vbCrLf in front, case is recased after a line break inside the text.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, vbCrLf & "case", vbCrLf & "Case", True)

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "endselect", "EndSelect", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "wend", "Wend", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "ouvre", "Ouvre", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "length", "Length", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "retain", "Retain", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "stock", "Stock", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "delete", "Delete", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "fullmerge", "FullMerge", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "rightmerge", "RightMerge", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "leftmerge", "LeftMerge", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "innermerge", "InnerMerge", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "fulljoin", "FullJoin", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "rightjoin", "RightJoin", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "leftjoin", "LeftJoin", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "innerjoin", "InnerJoin", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "by", "By", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "format", "Format", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "macvar", "MacVar", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "listemacvar", "ListeMacVar", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "label", "Label", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "declare", "Declare", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "primarykey", "PrimaryKey", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "foreignkey", "ForeignKey", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "defaultvalue", "DefaultValue", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "checkvalue", "CheckValue", True)

            ' a mettre toujours apres sinon ils sont pas bien majoré avec ceux du dessus 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "keep", "Keep")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "drop", "Drop")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "where", "Where")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "rename", "Rename")

            'on gère les maj de fonction    
            Dim ITab As IDictionaryEnumerator = TabFonctions.GetEnumerator
            ' Each table function name followed by ( is rewritten to its configured casing,
            ' whatever casing was typed.
            Dim DETab As DictionaryEntry
            Dim Tab As MyTabFonc
            While ITab.MoveNext
                DETab = CType(ITab.Current, DictionaryEntry)
                Tab = CType(DETab.Value, MyTabFonc)
                Me.TexteLigne = ReplaceFonc(Me.TexteLigne, Tab.NomDeLaFonction & "(", Tab.NomDeLaFonction & "(")
            End While

            ' MODS DATABASE 
        ElseIf Me.WhereAreWe = MyCodeFonctions.TypeWhereAreWe.inDATABASE Then

            ' Database lines: the header word first, then options, logical words, multi-word
            ' statements and type names.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "database", "Database", True)

            'transformation des options 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "where", "Where")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "rename", "Rename")

            'les fonctions et les operateurs 
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "and", "And")
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "or", "Or")
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "in", "In")

            'les mots clés de database 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "select", "Select")
            ' Multi-word keywords are matched word by word, so "full   join" with several blanks
            ' does not match, because it splits into more pieces.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "full join", "Full Join")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "right join", "Right Join")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "left join", "Left Join")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "inner join", "Inner Join")

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "primarykey", "PrimaryKey")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "foreignkey", "ForeignKey")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "defaultvalue", "DefaultValue")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "checkvalue", "CheckValue")

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "insert into", "Insert Into")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "alter table", "Alter Table")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "drop table", "Drop Table")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "create table", "Create Table")

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "values", "Values")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "add primarykey", "Add PrimaryKey")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "drop primarykey", "Drop PrimaryKey")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "add foreignkey", "Add ForeignKey")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "drop foreignkey", "Drop ForeignKey")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "add column", "Add Column")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "drop column", "Drop Column")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "use", "Use", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "reference", "Reference")

            ' a mettre en fin 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "c", "C")
            ' Type names are replaced only as whole words; C matches a lone c word, not a c inside
            ' a longer word.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "bool", "Bool")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "int16", "Int16")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "int32", "Int32")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "int64", "Int64")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "tinyint", "TinyInt")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "float", "Float")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "numeric", "Numeric")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "simple", "Simple")

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "datetime", "DateTime")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "smalldatetime", "SmallDatetime")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "time", "Time")

            ' Each * gets a blank on each side.
            Me.TexteLigne = Replace(Me.TexteLigne, "*", " * ")

            'on gère les maj de fonction    
            Dim ITab As IDictionaryEnumerator = TabFonctions.GetEnumerator
            Dim DETab As DictionaryEntry
            Dim Tab As MyTabFonc
            While ITab.MoveNext
                DETab = CType(ITab.Current, DictionaryEntry)
                Tab = CType(DETab.Value, MyTabFonc)
                Me.TexteLigne = ReplaceFonc(Me.TexteLigne, Tab.NomDeLaFonction & "(", Tab.NomDeLaFonction & "(")
            End While

        ElseIf Me.WhereAreWe = MyCodeFonctions.TypeWhereAreWe.inPROC Then

            ' Proc lines: the Proc word, every configured proc name wherever it appears as a word,
            ' and then the options of the current proc as first word.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "proc", "Proc", True)

            Dim ProcS As MyProcs = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mProcs
            For i = 0 To ProcS.Count - 1
                ' ReplaceCase in all-words mode compares the words of NomProc with the line
                ' ignoring case, so any typed casing is rewritten to the stored name.
                Me.TexteLigne = ReplaceCase(Me.TexteLigne, ProcS(i).NomProc, ProcS(i).NomProc, False)
            Next

            ' Options are recased only when ProcEnCours names a configured proc.
            If ProcS.ProcExist(Me.ProcEnCours) = True Then

                Dim PR As MyProc = ProcS(Me.ProcEnCours)

                'on gère les mots clé sql
                If ProcEnCours = "SQL" Then
                    ' Applies only when the current proc name is exactly SQL, in upper case.
                    Me.TexteLigne = Replace(Me.TexteLigne, "*", " * ")
                End If

                'on construit les mcv
                For i = 0 To PR.Count - 1
                    ' NomAvecCasse serves as both search and replacement, and first-word mode
                    ' rewrites only the line's first word to the option's stored casing.
                    Me.TexteLigne = ReplaceCase(Me.TexteLigne, PR.Item(i).NomAvecCasse, PR.Item(i).NomAvecCasse, True)
                Next

            End If

        ElseIf Me.WhereAreWe = MyCodeFonctions.TypeWhereAreWe.inMATRIX Then

            ' Matrix lines: statement words and control words, mostly as first word, with To, Step
            ' and Then anywhere, followed by the matrix functions before an opening parenthesis.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "matrix", "Matrix", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "tabinmat", "TabInMat", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "matintab", "MatInTab", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "dim", "Dim", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "for", "For", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "next", "Next", True)

            '                        'For et database 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "to", "To")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "step", "Step")
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "if", "If", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "else", "Else", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "elseif", "ElseIf", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "endif", "EndIf", True)

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "then", "Then")
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "and", "And")
            Me.TexteLigne = ReplaceFonc(Me.TexteLigne, "or", "Or")

            ' a mettre en fin 
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "select", "Select", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "case", "Case", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "endselect", "EndSelect", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "While", "While", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "Wend", "Wend", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "macvar", "MacVar", True)

            'on gère les maj de fonction avec les fonctions de matrix 
            Dim defF As Configuration.MyDefFONC
            ' Matrix functions come from the FonctionsMatrix setting, not from TabFonctions.
            For Each defF In Global.SELRAZO.Config.Déclarations.CONFIG.EDITEUR.FonctionsMatrix
                Me.TexteLigne = ReplaceFonc(Me.TexteLigne, defF.NomDeLaFonction & "(", defF.NomDeLaFonction & "(")
            Next

        Else

            'ou ne gère pas les autres non tab non proc
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "finmatrix", "FinMatrix", True)
            ' Outside any block only end markers and the Lib and Journal words are recased, and
            ' only as the first word of the line.
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "finproc", "Finproc", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "fintab", "Fintab", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "findatabase", "FinDatabase", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "finclasse", "FinClasse", True)

            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "lib", "Lib", True)
            Me.TexteLigne = ReplaceCase(Me.TexteLigne, "journal", "Journal", True)

        End If

    End Sub

    '*****V2 
    Friend Sub RemplaceLigne(ByRef RT As RichTextBox, ByVal SelStart As Int32, ByVal IsAlreadyLocked As Boolean)

    End Sub

    ''' <summary>
    ''' Li holds the lines without their separators, and each separator counts as one character.
    ''' Returns the 0-based line holding offset SelStart, or the last line for an offset past the
    ''' end. Example: {"ab", "cde"} gives 0 for offsets 0 to 2 and 1 from offset 3 on.
    ''' </summary>
    Private Function GetNumLigne(ByVal Li() As String, ByVal SelStart As Int32) As Int32

        Dim Num As Int32
        Dim NumLigne As Int32

        'Déterminer Quel numeros de ligne a été cliqué  (en premiere ligne est la numero 0 etc..)
        NumLigne = 0
        Num = 0
        Do While SelStart >= Num  'pour un temps de recherche minimum
            Num = Num + (Li(NumLigne).Length + 1)
            NumLigne = NumLigne + 1
            If NumLigne > Li.Length - 1 Then Exit Do
        Loop
        Return NumLigne - 1

    End Function

    Private Function GetSelStartDebutLigne(ByVal Li() As String, ByVal NumLigne As Int32) As Int32

        Dim Num As Int32
        Dim NLi As Int32

        NLi = 0
        Num = 0
        Do While NLi < NumLigne  'pour un temps de recherche minimum
            Num = Num + (Li(NLi).Length + 1)
            NLi = NLi + 1
            If NLi > Li.Length - 1 Then Exit Do
        Loop
        Return Num

    End Function

    Private Function GetSelStartFinLigne(ByVal Li() As String, ByVal NumLigne As Int32) As Int32

        Dim Num As Int32
        Dim NLi As Int32

        NLi = 0
        Num = 0
        Do While NLi <= NumLigne  'pour un temps de recherche minimum
            Num = Num + (Li(NLi).Length + 1)
            NLi = NLi + 1
            If NLi > Li.Length - 1 Then Exit Do
        Loop
        Return Num - 1

    End Function

    ''' <summary>
    ''' The copy is built with New, so it gets fresh keyword tables and the current editor styles.
    ''' The line text, the selection bounds and the whole context are copied, but not SelDebRT2 or
    ''' TexteLigneTemp, which must be set before Colorier is called on the clone.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone

        Dim CherBG As New MyMatLigne

        CherBG.WhereAreWe = Me.WhereAreWe
        CherBG.TexteLigne = Me.TexteLigne
        CherBG.SelDeb = Me.SelDeb
        CherBG.SelFin = Me.SelFin
        CherBG.CommentLignePrecedente = Me.CommentLignePrecedente
        CherBG.CommentLigneSuivante = Me.CommentLigneSuivante
        CherBG.WhereAreWe = Me.WhereAreWe
        CherBG.ProcEnCours = Me.ProcEnCours
        CherBG.OptionEnCours = Me.OptionEnCours
        CherBG.NiveauFor = Me.NiveauFor
        CherBG.NiveauIf = Me.NiveauIf
        CherBG.NiveauSelect = Me.NiveauSelect
        CherBG.NiveauWhile = Me.NiveauWhile
        CherBG.IsColored = Me.IsColored
        CherBG.IsWhereDefined = Me.IsWhereDefined

        Return CherBG

    End Function

    ''' <summary>
    ''' Sequential layout keeps x and y in declaration order as two 32-bit integers, the memory
    ''' layout of a two-integer point.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential)> _
    Private Structure POINT
        Friend x As Int32
        Friend y As Int32
    End Structure

End Class
