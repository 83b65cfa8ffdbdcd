' Colours and reformats one statement of the database script language for the editor. Colorier
' resets the private RichTextBox RT to the normal style, then applies configured styles in turn:
' comments, macro keywords, macro functions, then keywords, types, strings, operators, control
' words and functions in the database context; a later step overwrites an earlier one on shared
' characters. FormatLigne and FormatCase rewrite TexteLigne itself (spacing, then letter case),
' and RemplaceLigne passes RT's content over the ';'-separated statement under the caret in the
' editor's RichTextBox. The Niveau counters, only read here, decide which control words get
' coloured.
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Drawing

Friend Class MyDatabaseLigne
  Implements ICloneable
  '============================================================================================
  ' Contient les informations nécessaires au coloriage des lignes 
  '============================================================================================
  <StructLayout(LayoutKind.Sequential)> Private Structure POINT
    Public x As Integer
    Public y As Integer
  End Structure
  Private Const WM_USER As Integer = 1024

  Private Const EM_GETSCROLLPOS As Integer = (WM_USER + 221)
  Private Const EM_SETSCROLLPOS As Integer = (WM_USER + 222)
  Private Const WM_SETREDRAW As Integer = 11
  Private Const EM_GETEVENTMASK As Integer = (WM_USER + 59)
  Private Const EM_SETEVENTMASK As Integer = (WM_USER + 69)

  ''' <summary>
  ''' Two declarations of the same user32 SendMessage export: this one takes a POINT by reference as
  ''' lParam, for the scroll-position messages; the next takes an IntPtr by reference.
  ''' </summary>
  <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)> _
  Private Shared Function SendScrollPosMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As IntPtr, ByRef lParam As POINT) As Integer
  End Function

  <DllImport("user32.dll", EntryPoint:="SendMessage", CharSet:=CharSet.Auto, SetLastError:=True)> _
  Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal Msg As Integer, ByVal wParam As Integer, ByRef lParam As IntPtr) As IntPtr
  End Function

  ''' <summary>
  ''' Selects the style pair that Change applies; Normale leaves the selection as it is.
  ''' </summary>
  Private Enum ColorType
    MotCle = 1
    Type = 2
    Math = 3
    Code = 4
    Logique = 5
    Operateur = 6
    Chaine = 7
    Commentaires = 8
    Macro = 9
    MacroFonc = 10
    Normale = 11
    BackColor = 12
  End Enum
  ''' <summary>
  ''' Text of the statement being coloured or formatted. Every position the Gestion routines find in
  ''' it is applied unchanged to RT, so RT must hold the same characters at the same offsets when
  ''' Colorier runs.
  ''' </summary>
  Friend TexteLigne As String
  ''' <summary>
  ''' Private work control where the colouring is done; RemplaceLigne selects its whole content to
  ''' hand it to RemplaceSelection, and Clone carries it as RTF.
  ''' </summary>
  Friend RT As New System.Windows.Forms.RichTextBox
  Friend SelDeb As Integer
  Friend SelFin As Integer
  Friend CommentLignePrecedente As Boolean
  Friend CommentLigneSuivante As Boolean
  Friend WhereAreWe As Selrazo.Config.MyCodeFonctions.TypeWhereAreWe = Selrazo.Config.MyCodeFonctions.TypeWhereAreWe.inDATABASE
  Friend ProcEnCours As String
  Friend OptionEnCours As String
  ''' <summary>
  ''' The nesting counters are only read and copied in this class. If, For and While must all be
  ''' zero before keywords and types are coloured, and a positive counter is needed before Next,
  ''' Wend, Else, EndIf, Case, EndSelect or ElseIf is coloured.
  ''' </summary>
  Friend NiveauFor As Integer
  Friend NiveauIf As Integer
  Friend NiveauSelect As Integer
  Friend NiveauWhile As Integer
  Friend IsColored As Boolean = False
  Friend IsWhereDefined As Boolean = False

  ''' <summary>
  ''' Base font from the configuration; every style is a new Font built from it with a configured
  ''' FontStyle, so family and size stay the same across styles.
  ''' </summary>
  Private mFont As System.Drawing.Font
  '
  Private ColTabProc As Config.FontCONFIG
  Private ColType As Config.FontCONFIG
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

  Private ColBackGround As Color
  '
  Private Lang() As String
  Private MotCleTypes() As String
  Private MotCleDatabase() As String
  Private MacroLang() As String
  Private MacroFonc() As String

  ''' <summary>
  ''' Characters that may border a word for ReplaceFonc: line feed, carriage return, ';', the
  ''' arithmetic operators, '=', the parentheses and the space.
  ''' </summary>
  Private Const ListeCharSpe As String = Chr(10) & Chr(13) & ";+-*/^=() "
  '
  Private Const ListeMathChar As String = "+-*/^()=<> "

  ''' <summary>
  ''' Fills the keyword lists and reads the configured styles, so a new instance can colour without
  ''' further calls.
  ''' </summary>
  Public Sub New()
    Initialisation()
    ReInitOptions()
  End Sub

  ''' <summary>
  ''' Copies every style, the background colour and the font from the editor configuration. Change
  ''' reads only these fields, so call this again after the configuration changes.
  ''' </summary>
  Public Sub ReInitOptions()
    ColTabProc = Config.CONFIG.EDITEUR.TabProc
    ColType = Config.CONFIG.EDITEUR.Procédure
    ColMath = Config.CONFIG.EDITEUR.Math
    ColCode = Config.CONFIG.EDITEUR.Code
    ColOp = Config.CONFIG.EDITEUR.OptionsProc
    ColLogique = Config.CONFIG.EDITEUR.Logique
    ColOper = Config.CONFIG.EDITEUR.Operateur
    ColChaine = Config.CONFIG.EDITEUR.Chaine
    ColCommentaires = Config.CONFIG.EDITEUR.Commentaires
    ColMacro = Config.CONFIG.EDITEUR.Macro
    ColMacroFonc = Config.CONFIG.EDITEUR.MacroFonc
    ColNormale = Config.CONFIG.EDITEUR.NORMALE
    ColBackGround = Config.CONFIG.EDITEUR.BackColor
    mFont = Config.CONFIG.EDITEUR.Font
    RT.Font = mFont
    RT.SelectionFont = mFont
  End Sub
  ''' <summary>
  ''' Fills the fixed keyword lists and puts the context back to inDATABASE. Multi-word entries hold
  ''' exactly one space: IsMotCleDatabase matches them word by word, while ReplaceFonc and
  ''' HighligthExpression look for the whole string, space included.
  ''' </summary>
  Public Sub Initialisation()
    ReDim MotCleTypes(12)
    MotCleTypes(0) = "Bool"
    MotCleTypes(1) = "Int16"
    MotCleTypes(2) = "Int32"
    MotCleTypes(3) = "Int64"
    MotCleTypes(4) = "Numeric"
    MotCleTypes(5) = "Float"
    MotCleTypes(6) = "Simple"
    MotCleTypes(7) = "TinyInt"
    MotCleTypes(8) = "DateTime"
    MotCleTypes(9) = "Time"
    MotCleTypes(10) = "SmallDatetime"
    MotCleTypes(11) = "Varchar"
    MotCleTypes(12) = "C"
    ReDim MotCleDatabase(85)
    MotCleDatabase(0) = "Insert Into"
    MotCleDatabase(1) = "Alter Table"
    MotCleDatabase(2) = "Drop Table"
    MotCleDatabase(3) = "Create Table"
    MotCleDatabase(4) = "Select"
    MotCleDatabase(5) = "Inner Join"
    MotCleDatabase(6) = "Left Join"
    MotCleDatabase(7) = "Right Join"
    MotCleDatabase(8) = "Full Join"
    MotCleDatabase(9) = "Where"
    MotCleDatabase(10) = "Update"
    MotCleDatabase(11) = "Delete From"
    MotCleDatabase(12) = "Set"
    MotCleDatabase(13) = "From"
    MotCleDatabase(14) = "Add PrimaryKey"
    MotCleDatabase(15) = "Add ForeignKey"
    MotCleDatabase(16) = "Add Column"
    MotCleDatabase(17) = "Drop ForeignKey"
    MotCleDatabase(18) = "Drop Column"
    MotCleDatabase(19) = "Reference"
    MotCleDatabase(20) = "Values"
    MotCleDatabase(21) = "Use"
    MotCleDatabase(22) = "Drop PrimaryKey"
    MotCleDatabase(23) = "Add Constraint"
    MotCleDatabase(24) = "Check"
    MotCleDatabase(25) = "Default"
    MotCleDatabase(26) = "For"
    MotCleDatabase(27) = "Drop Constraint"
    MotCleDatabase(28) = "On"
    MotCleDatabase(29) = "Alter Column"
    MotCleDatabase(30) = "As"
    MotCleDatabase(31) = "Add Index"
    MotCleDatabase(32) = "Drop Index"
    MotCleDatabase(33) = "Create Database"
    MotCleDatabase(34) = "Drop Database"
    MotCleDatabase(35) = "After"
    MotCleDatabase(36) = "First"
    MotCleDatabase(37) = "Truncate Table"
    MotCleDatabase(38) = "Group By"
    MotCleDatabase(39) = "Order By"
    MotCleDatabase(40) = "Left Merge"
    MotCleDatabase(41) = "Right Merge"
    MotCleDatabase(42) = "Full Merge"
    MotCleDatabase(43) = "Inner Merge"
    MotCleDatabase(44) = "Add Non Unique Index"
    MotCleDatabase(45) = "MAT"
    MotCleDatabase(46) = "FINMAT"
    MotCleDatabase(47) = "Into"
    MotCleDatabase(48) = "Dual"
    MotCleDatabase(49) = "Import Table"
    MotCleDatabase(50) = "Exclude Table"
    MotCleDatabase(51) = "Create View"
    MotCleDatabase(52) = "Alter View"
    MotCleDatabase(53) = "Drop View"
    MotCleDatabase(54) = "Feuille"
    MotCleDatabase(55) = "Show View"
    MotCleDatabase(56) = "Show Table"
    MotCleDatabase(57) = "Show DataBase"
    MotCleDatabase(58) = "Create Requete"
    MotCleDatabase(59) = "Drop Requete"
    MotCleDatabase(60) = "Open Cursor"
    MotCleDatabase(61) = "Close Cursor"
    MotCleDatabase(62) = "Fetch Cursor"
    MotCleDatabase(63) = "While Cursor"
    MotCleDatabase(64) = "Wend Cursor"
    MotCleDatabase(65) = "Dump Database"
    MotCleDatabase(66) = "NoData"
    MotCleDatabase(67) = "NoDrop"
    MotCleDatabase(68) = "NoDatabase"
    MotCleDatabase(69) = "Dump"
    MotCleDatabase(70) = "Path"
    MotCleDatabase(71) = "Format"
    MotCleDatabase(72) = "Label"
    MotCleDatabase(73) = "Bulk Values"
    MotCleDatabase(74) = "Exclude Database"
    MotCleDatabase(75) = "Type"
    MotCleDatabase(76) = "Name"
    MotCleDatabase(77) = "Restore Database"
    MotCleDatabase(78) = "SQL"
    MotCleDatabase(79) = "CodePage"
    MotCleDatabase(80) = "Buffer"
    MotCleDatabase(81) = "Driver"
    MotCleDatabase(82) = "Server"
    MotCleDatabase(83) = "Base"
    MotCleDatabase(84) = "User"
    MotCleDatabase(85) = "Password"

    ReDim MacroLang(15)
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
    '
    ReDim MacroFonc(5)
    MacroFonc(0) = "%InputBox"
    MacroFonc(1) = "%NObs"
    MacroFonc(2) = "%NVars"
    MacroFonc(3) = "%Existe"
    MacroFonc(4) = "%DirExiste"
    MacroFonc(5) = "%FreeFile"
    '
    ReDim Lang(17)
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
    Lang(15) = "In"
    Lang(16) = "NotIn"
    Lang(17) = "Not"
    '
    WhereAreWe = Selrazo.Config.MyCodeFonctions.TypeWhereAreWe.inDATABASE
    ProcEnCours = ""
  End Sub

  ''' <summary>
  ''' True when the word list contains any MotCleDatabase entry as a run of consecutive words
  ''' anywhere, ignoring case. Example: {"insert","into","t"} matches "Insert Into" at j = 0, since
  ''' 2 + 0 &lt;= 3 and both words agree.
  ''' </summary>
  Private Function IsMotCleDatabase( _
            ByVal Mots() As String) As Boolean
    If Mots Is Nothing Then Return False
    Dim i As Integer
    Dim MT() As String
    Dim j As Integer
    Dim Reste As Boolean
    Dim k As Integer
    For i = 0 To MotCleDatabase.Length - 1
      MT = MotCleDatabase(i).Split(" "c)
      For j = 0 To Mots.Length - 1
        ' Keeps the compared run inside Mots; a keyword with more words than remain from j cannot
        ' match there.
        If MT.Length + j <= Mots.Length Then
          Reste = True
          For k = 0 To MT.Length - 1
            If MT(k).ToUpper <> Mots(k + j).ToUpper Then
              Reste = False
            End If
          Next
          If Reste Then
            Return True
          End If
        End If
      Next
    Next
    Return False
  End Function

  ''' <summary>
  ''' Same search as IsMotCleDatabase over MotCleTypes; every type is one word, so a match means
  ''' some word equals a type name ignoring case, e.g. "varchar" matches "Varchar".
  ''' </summary>
  Private Function IsMotCleType(ByVal Mots() As String) As Boolean
    If Mots Is Nothing Then Return False
    Dim i As Integer
    Dim MT() As String
    Dim j As Integer
    Dim Reste As Boolean
    Dim k As Integer
    For i = 0 To MotCleTypes.Length - 1
      MT = MotCleTypes(i).Split(" "c)
      For j = 0 To Mots.Length - 1
        If MT.Length + j <= Mots.Length Then
          Reste = True
          For k = 0 To MT.Length - 1
            If MT(k).ToUpper <> Mots(k + j).ToUpper Then
              Reste = False
            End If
          Next
          If Reste Then
            Return True
          End If
        End If
      Next
    Next
    Return False
  End Function

  ''' <summary>
  ''' A line whose first non-blank character is '$' is coloured as a comment over its full length,
  ''' leading blanks included; later steps of Colorier may recolour parts of it.
  ''' </summary>
  Private Sub GestionCOMMENTAIRE(ByVal Ligne As String)
    If Ligne.Trim.StartsWith("$") Then
      RT.SelectionStart = 0
      RT.SelectionLength = Ligne.Length
      Change(ColorType.Commentaires)
    End If
  End Sub

  ''' <summary>
  ''' Each space-separated word equal, ignoring case, to a macro keyword is coloured. The search
  ''' uses the word as typed, Mots(i), so its own spelling is found; FirstWordOnly limits each
  ''' search to the first unquoted occurrence.
  ''' </summary>
  Private Sub GestionMACROLANGAGE(ByVal Ligne As String, ByVal InQ() As Boolean)
    Dim Mots() As String
    Dim i As Integer
    Dim j As Integer
    Mots = Ligne.Replace(Chr(10), "").Trim.Split(" "c)
    For i = 0 To Mots.Length - 1
      For j = 0 To MacroLang.Length - 1
        If MacroLang(j).ToUpper = Mots(i).ToUpper Then
          HighligthExpression(Ligne, Mots(i), InQ, ColorType.Macro, 0, 0, True)
        End If
      Next
    Next
  End Sub

  ''' <summary>
  ''' Colours each occurrence of an internal macro function written with its "(", skipping quoted
  ''' ones; only the name is selected, so the "(" keeps its colour.
  ''' </summary>
  Private Sub GestionMACROFONCTIONSINTERNES(ByVal Ligne As String, ByVal InQ() As Boolean)
    Dim PosD As Integer
    Dim i As Integer
    For i = 0 To MacroFonc.Length - 1
      PosD = 1
      Dim j As Integer = InStr(1, Ligne, MacroFonc(i) & "(")
      Do While j > 0
        PosD = InStr(PosD, Ligne, MacroFonc(i) & "(")
        ' InQ is indexed by the 1-based positions InStr returns, hence PosD - 1 as the 0-based
        ' selection start.
        If Not InQ(PosD) Then
          Me.RT.SelectionStart = PosD - 1
          Me.RT.SelectionLength = Me.MacroFonc(i).Length
          Change(ColorType.MacroFonc)
        End If
        ' Continues one character after the current match; the loop ends when InStr returns 0.
        PosD = InStr(PosD + 1, Ligne, MacroFonc(i) & "(")
        j = PosD
      Loop
    Next
  End Sub
  ''' <summary>
  ''' Same scan for the user subroutines of the configuration, written '%' + name + '('. The
  ''' selection length adds 1 for the '%', so '%' and name are selected together, without the '('.
  ''' </summary>
  Private Sub GestionMACROFONCTIONS(ByVal Ligne As String, ByVal InQ() As Boolean)
    Dim PosD As Integer
    For Each _SubR As KeyValuePair(Of String, Config.Configuration.MySubRoutine) In Config.CONFIG.EDITEUR.FoncMacros
      PosD = 1
      Dim j As Integer = InStr(1, Ligne, "%" & _SubR.Value.NomDeLaSubroutine & "(")
      Do While j > 0
        PosD = InStr(PosD, Ligne, "%" & _SubR.Value.NomDeLaSubroutine & "(")
        If Not InQ(PosD) Then
          Me.RT.SelectionStart = PosD - 1
          Me.RT.SelectionLength = _SubR.Value.NomDeLaSubroutine.Length + 1
          Change(ColorType.BackColor)
        End If
        PosD = InStr(PosD + 1, Ligne, "%" & _SubR.Value.NomDeLaSubroutine & "(")
        j = PosD
      Loop
    Next
  End Sub
  Private Sub GestionDATABASE(ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)
    HighligthExpression(Ligne, Mot, InQ, ColorType.MotCle, 0, 0, True)
  End Sub
  ''' <summary>
  ''' Temp holds the words after line feeds are removed and the ends trimmed; Split always returns
  ''' at least one element, so Temp(0) exists even for a blank line. DATABASE, MAT or FINMAT as
  ''' first word gets only its own word coloured; otherwise any database keyword in the line colours
  ''' the keyword list, else any type colours the type list.
  ''' </summary>
  Private Sub GestionDATABASEGLOBAL(ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)
    If Temp(0).ToUpper = "DATABASE" Then
      GestionDATABASE(Ligne, Temp(0), InQ)
    Else
      If Temp(0).ToUpper = "MAT" Or Temp(0).ToUpper = "FINMAT" Then
        GestionDATABASE(Ligne, Temp(0), InQ)
      Else
        If IsMotCleDatabase(Temp) Then
          GestionMOTCLEDATABASE(Ligne, Temp, InQ)
        Else
          If IsMotCleType(Temp) Then
            GestionMOTCLETYPE(Ligne, Temp, InQ)
          End If
        End If
      End If
    End If
    ' Strings, operators and control words are coloured whichever branch ran above.
    GestionCODETAB(Ligne, Temp, InQ)
  End Sub


  ''' <summary>
  ''' Colours each unquoted Mot followed by a space (selected too) or by a line feed (LonSpe -1
  ''' leaves it out); a keyword ending the text with neither stays uncoloured. Example: in "Select a
  ''' From t", "From " is found at 10, giving start 9 and length 5.
  ''' </summary>
  Private Sub GestionMOTCLEDATABASE(ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)
    HighligthExpression(Ligne, Mot & " ", InQ, ColorType.MotCle, 0, 0, False)
    HighligthExpression(Ligne, Mot & Chr(10), InQ, ColorType.MotCle, -1, 0, False)
  End Sub
  Private Sub GestionMOTCLETYPE(ByVal Ligne As String, ByVal Mot As String, ByVal InQ() As Boolean)
    HighligthExpression(Ligne, Mot & " ", InQ, ColorType.Type, 0, 0, False)
    HighligthExpression(Ligne, Mot & Chr(10), InQ, ColorType.Type, -1, 0, False)
  End Sub

  ''' <summary>
  ''' Once any keyword is present, every keyword of the list is looked for, not only the one that
  ''' matched; Temp is not read. Nothing is coloured inside an open If, For or While, whatever
  ''' NiveauSelect is.
  ''' </summary>
  Private Sub GestionMOTCLEDATABASE(ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)
    If Me.NiveauIf = 0 And Me.NiveauFor = 0 And Me.NiveauWhile = 0 Then
      For i As Integer = 0 To MotCleDatabase.Length - 1
        GestionMOTCLEDATABASE(Ligne, MotCleDatabase(i), InQ)
      Next
    End If
  End Sub

  Private Sub GestionMOTCLETYPE(ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)
    If Me.NiveauIf = 0 And Me.NiveauFor = 0 And Me.NiveauWhile = 0 Then
      For i As Integer = 0 To MotCleTypes.Length - 1
        GestionMOTCLETYPE(Ligne, MotCleTypes(i), InQ)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Each operator is looked for with a space on both sides, and those spaces are coloured with it,
  ''' so "a=b" or an operator at the very start of the line is not matched.
  ''' </summary>
  Private Sub GestionOPERATEURSLOGIQUES(ByVal Ligne As String, ByVal InQ() As Boolean)
    HighligthExpression(Ligne, " Not ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " And ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " Or ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " In ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " As ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " NotIn ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " eq ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " ne ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " le ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " ge ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " lt ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " gt ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " = ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " <= ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " >= ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " <> ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " > ", InQ, ColorType.Operateur, 0, 0, False)
    HighligthExpression(Ligne, " < ", InQ, ColorType.Operateur, 0, 0, False)
  End Sub

  ''' <summary>
  ''' Ligne is split on the whole ToSplit string (" = ", not its first space); a line without it colours nothing.
  ''' Only names followed by "(" and outside quotes are coloured, and the "(" itself is not.
  ''' </summary>
  Private Sub GestionFONCTIONSTAB(ByVal Ligne As String, ByVal ToSplit As String, ByVal k As Integer, ByVal InQ() As Boolean)
    ' The separator is the whole ToSplit string, so with " = " the text is cut at each " = " and
    ' strTemp(1) runs up to the second one, if any.
    Dim strtempo As String = Ligne
    Dim strTemp() As String = strtempo.Split(New String() {ToSplit}, StringSplitOptions.None)
    If strTemp.Length < 2 Then Exit Sub
    Dim ent_fonc As DictionaryEntry
    Dim TempFonction As Selrazo.Config.MyTabFonc
    Dim PosD As Integer
    For Each ent_fonc In Selrazo.Config.TabFonctions
      TempFonction = ent_fonc.Value
      ' PosD only tells whether the function occurs after the first separator; the loop then
      ' colours every later occurrence in the whole line.
      PosD = InStr(1, strTemp(1), TempFonction.NomDeLaFonction & "(")
      ' k is the separator length, so j is the 1-based position of the separator's last character.
      ' Example: "x = abs(y)" with " = " gives j = 1 + 3 = 4, and the search from 4 finds "abs("
      ' at 5, coloured from offset 4 for 3 characters.
      Dim j As Integer = strTemp(0).Length + k
      Do While PosD > 0
        j = InStr(j, Ligne, TempFonction.NomDeLaFonction & "(")
        If Not InQ(j) Then
          RT.SelectionStart = j - 1
          RT.SelectionLength = Len(TempFonction.NomDeLaFonction)
          Change(ColorType.Math)
        End If
        j = InStr(j + 1, Ligne, TempFonction.NomDeLaFonction & "(")
        PosD = j
      Loop
    Next
  End Sub

  ''' <summary>
  ''' The leading-space forms of While, Select and If are coloured once each; " Then;" loses its ';'
  ''' through LonSpe -1, and " Then " keeps both spaces.
  ''' </summary>
  Private Sub GestionIFWHILESELECT(ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)
    HighligthExpression(Ligne, " While ", InQ, ColorType.Code, 0, 0, True)
    HighligthExpression(Ligne, " Select ", InQ, ColorType.Code, 0, 0, True)
    HighligthExpression(Ligne, " If ", InQ, ColorType.Code, 0, 0, True)
    HighligthExpression(Ligne, " Then;", InQ, ColorType.Code, -1, 0, False)
    HighligthExpression(Ligne, " Then ", InQ, ColorType.Code, 0, 0, False)
    Dim Long1 As Integer
    Dim Fonction As String
    ' Reached only when Temp(0) is If, While or Select, so Fonction is always set; Long1 is its
    ' length, which GestionFONCTIONSTAB uses to start just after the keyword.
    If Temp(0) = "If" Then
      Fonction = "If "
      Long1 = 3
    ElseIf Temp(0) = "While" Then
      Fonction = "While "
      Long1 = 6
    ElseIf Temp(0) = "Select" Then
      Fonction = "Select "
      Long1 = 7
    End If
    GestionFONCTIONSTAB(Ligne, Fonction, Long1, InQ)
  End Sub
  ''' <summary>
  ''' ElseIf is coloured once, Then in both forms, and functions after "ElseIf " are coloured, 7
  ''' being that separator's length.
  ''' </summary>
  Private Sub GestionELSEIF(ByVal Ligne As String, ByVal InQ() As Boolean)
    HighligthExpression(Ligne, "ElseIf ", InQ, ColorType.Code, 0, 0, True)
    HighligthExpression(Ligne, " Then ", InQ, ColorType.Code, 0, 0, False)
    HighligthExpression(Ligne, " Then;", InQ, ColorType.Code, -1, 0, False)
    Dim Fonction As String = "ElseIf "
    GestionFONCTIONSTAB(Ligne, Fonction, 7, InQ)
  End Sub
  ''' <summary>
  ''' Colours the first "Case " and the functions after it; 5 is the length of "Case ".
  ''' </summary>
  Private Sub GestionCASE(ByVal Ligne As String, ByVal InQ() As Boolean)
    HighligthExpression(Ligne, "Case ", InQ, ColorType.Code, 0, 0, True)
    Dim Fonction As String = "Case "
    GestionFONCTIONSTAB(Ligne, Fonction, 5, InQ)
  End Sub

  ''' <summary>
  ''' Only a header whose third word is "=", as in "For i = 1 To 10", is coloured; the caller
  ''' requires at least four words, so Temp(2) exists.
  ''' </summary>
  Private Sub GestionFOR(ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)
    If Temp(2) = "=" Then
      HighligthExpression(Ligne, "For", InQ, ColorType.Code, 0, 0, True)
      HighligthExpression(Ligne, " To ", InQ, ColorType.Code, 0, 0, False)
      HighligthExpression(Ligne, " Step ", InQ, ColorType.Code, 0, 0, False)
    End If
  End Sub
  ''' <summary>
  ''' Colours strings, then operators, then functions right of an assignment, then at most one
  ''' control word chosen by the first word.
  ''' </summary>
  Private Sub GestionCODETAB(ByVal Ligne As String, ByVal Temp() As String, ByVal InQ() As Boolean)
    HighligthChaine(Ligne, ColorType.Chaine, InQ)
    GestionOPERATEURSLOGIQUES(Ligne, InQ)
    ' An assignment is recognised by "=" as second word, e.g. "x = abs(y)"; UBound > 0 guards
    ' Temp(1).
    If UBound(Temp) > 0 Then
      If Temp(1) = "=" Then
        GestionFONCTIONSTAB(Ligne, " = ", 3, InQ)
      End If
    End If
    ' The first matching branch wins. A closing or middle word is coloured only when its counter
    ' shows an open block; Else accepts an open If or Select.
    If Temp(0) = "For" And Temp.Length > 3 Then
      GestionFOR(Ligne, Temp, InQ)
    ElseIf (Temp(0) = "If" Or Temp(0) = "While" Or Temp(0) = "Select") And UBound(Temp) > 1 Then
      GestionIFWHILESELECT(Ligne, Temp, InQ)
    ElseIf Temp(0) = "Next" And Me.NiveauFor > 0 Then
      HighligthExpression(Ligne, "Next", InQ, ColorType.Code, 0, 0, False)
    ElseIf Temp(0) = "Wend" And Me.NiveauWhile > 0 Then
      HighligthExpression(Ligne, "Wend", InQ, ColorType.Code, 0, 0, False)
    ElseIf Temp(0) = "Else" And (Me.NiveauIf > 0 Or Me.NiveauSelect > 0) Then
      HighligthExpression(Ligne, "Else", InQ, ColorType.Code, 0, 0, False)
    ElseIf Temp(0) = "EndIf" And Me.NiveauIf > 0 Then
      HighligthExpression(Ligne, "EndIf", InQ, ColorType.Code, 0, 0, False)
    ElseIf Temp(0) = "Case" And UBound(Temp) <= 1 And Me.NiveauSelect > 0 Then
      HighligthExpression(Ligne, "Case", InQ, ColorType.Code, 0, 0, False)
    ElseIf Temp(0) = "EndSelect" And Me.NiveauSelect > 0 Then
      HighligthExpression(Ligne, "EndSelect", InQ, ColorType.Code, 0, 0, False)
    ElseIf Temp(0) = "ElseIf" And UBound(Temp) > 1 And Me.NiveauIf > 0 Then
      GestionELSEIF(Ligne, InQ)
    ElseIf Temp(0) = "Case" And UBound(Temp) > 1 And Me.NiveauSelect > 0 Then
      GestionCASE(Ligne, InQ)
    End If
  End Sub

  ''' <summary>
  ''' Colours RT from scratch: earlier styling is reset, then each step selects ranges and sets
  ''' their style, a later step overwriting an earlier one on shared characters.
  ''' </summary>
  Friend Sub Colorier()
    ' Selecting everything first makes AnnuleSpecial's selection font and colour apply to the
    ' whole text.
    Me.RT.SelectAll()
    AnnuleSpecial()

    ' In Visual Basic an empty string equals Nothing, so both tests catch the same lines, which
    ' stay reset and uncoloured.
    If Me.TexteLigne = Nothing Or Me.TexteLigne = "" Then Exit Sub
    Dim InQ() As Boolean
    Dim Ligne As String = Me.TexteLigne
    ' InQ is built for the "'" quote character and read with 1-based positions by every Gestion
    ' routine.
    Selrazo.Config.MyEditeurFonctions.InQuoteTab(Ligne, InQ, "'")
    '
    GestionCOMMENTAIRE(Ligne)
    '
    GestionMACROLANGAGE(Ligne, InQ)
    GestionMACROFONCTIONSINTERNES(Ligne, InQ)
    GestionMACROFONCTIONS(Ligne, InQ)
    '
    Dim Temp() As String = Ligne.Replace(Chr(10), "").Trim.Split(" "c)
    ' Only the database context has rules; in any other WhereAreWe a line gets comment and macro
    ' colouring only.
    Select Case WhereAreWe
      Case Selrazo.Config.MyCodeFonctions.TypeWhereAreWe.inDATABASE
        GestionDATABASEGLOBAL(Ligne, Temp, InQ)
    End Select
  End Sub

  ''' <summary>
  ''' Applies the style and colour configured for T to RT's current selection, rebuilding the font
  ''' from mFont; MotCle uses the TabProc entry of the configuration.
  ''' </summary>
  Private Sub Change(ByVal T As ColorType)
    Select Case T
      Case ColorType.MotCle
        RT.SelectionFont = New Font(mFont, Me.ColTabProc.Style)
        RT.SelectionColor = Me.ColTabProc.Couleur
      Case ColorType.Type
        RT.SelectionFont = New Font(mFont, Me.ColType.Style)
        RT.SelectionColor = Me.ColType.Couleur
      Case ColorType.Math
        RT.SelectionFont = New Font(mFont, Me.ColMath.Style)
        RT.SelectionColor = Me.ColMath.Couleur
      Case ColorType.Code
        RT.SelectionFont = New Font(mFont, Me.ColCode.Style)
        RT.SelectionColor = Me.ColCode.Couleur
      Case ColorType.Logique
        RT.SelectionFont = New Font(mFont, Me.ColLogique.Style)
        RT.SelectionColor = Me.ColLogique.Couleur
      Case ColorType.Operateur
        RT.SelectionFont = New Font(mFont, Me.ColOper.Style)
        RT.SelectionColor = Me.ColOper.Couleur
      Case ColorType.Chaine
        RT.SelectionFont = New Font(mFont, Me.ColChaine.Style)
        RT.SelectionColor = Me.ColChaine.Couleur
      Case ColorType.Commentaires
        RT.SelectionFont = New Font(mFont, Me.ColCommentaires.Style)
        RT.SelectionColor = Me.ColCommentaires.Couleur
      Case ColorType.Macro
        RT.SelectionFont = New Font(mFont, Me.ColMacro.Style)
        RT.SelectionColor = Me.ColMacro.Couleur
      Case ColorType.MacroFonc
        RT.SelectionFont = New Font(mFont, Me.ColMacroFonc.Style)
        RT.SelectionColor = Me.ColMacroFonc.Couleur
      Case ColorType.Normale
        Exit Sub
    End Select
  End Sub
  ''' <summary>
  ''' Efface les attributs spéciaux du Flux RTF qui gênent pour Remplacer des lignes complètes
  ''' </summary>
  ''' <remarks></remarks>
  Friend Sub AnnuleSpecial()
    ' Both the control defaults and the selection style are set, the latter so the current
    ' selection (all text when called from Colorier) loses earlier colouring.
    Me.RT.Font = New System.Drawing.Font(Me.mFont, Me.ColNormale.Style)
    Me.RT.ForeColor = Me.ColNormale.Couleur
    Me.RT.SelectionFont = New System.Drawing.Font(Me.mFont, Me.ColNormale.Style)
    Me.RT.SelectionColor = Me.ColNormale.Couleur
  End Sub

  ''' <summary>
  ''' Sélectionne dans une mise en valeur par couleur(T) la première sous-chaîne trouvée
  ''' </summary>
  ''' <param name="St">Chaîne de caractères pour laquelle la recherche se fait</param>
  ''' <param name="Mot">Sous chaîne de caractères à rechercher</param>
  ''' <param name="InQ">Tableau de booléens où seuls ceux qui valent false signifient que l'on est hors d'une chaîne entre quotes</param>
  ''' <param name="T">Type de mise en valeur par couleur à laquelle la sélection doit avoir</param>
  ''' <param name="LonSpe">Longueur spéciale éventuelle (variable) à rajouter aprés le nombre de caractères de la longueur de Mot</param>
  ''' <remarks></remarks>
  Private Sub HighligthExpression(ByVal St As String, ByVal Mot As String, ByVal InQ() As Boolean, ByVal T As ColorType, Optional ByVal LonSpe As Integer = 0, Optional ByVal Start As Integer = 0, Optional ByVal FirstWordOnly As Boolean = False)
    ' InStr gives a 1-based position or 0, so i - 1 is the 0-based selection start.
    Dim i As Integer = InStr(1, St, Mot)
    Do While i > 0
      If Not InQ(i) Then
        If i > 0 Then
          RT.SelectionStart = i - 1
        Else
          RT.SelectionStart = i
        End If
        ' LonSpe lengthens or shortens the selection; -1 leaves out a trailing line feed or ';'.
        RT.SelectionLength = Mot.Length + LonSpe
        Change(T)
        ' Only unquoted matches count for FirstWordOnly; quoted ones are passed over and do not
        ' stop the search.
        If FirstWordOnly Then Exit Sub
      End If
      ' The search resumes Mot.Trim.Length characters after the match start, so a space ending one
      ' match can start the next. Example: in "a And Or b", " And " is at 2, the search resumes at
      ' 5 and " Or " at 6 is still found.
      i = InStr(i + Mot.Trim.Length, St, Mot)
    Loop
  End Sub

  ''' <summary>
  ''' Colorise en T toutes les chaînes entre quotes
  ''' </summary>
  ''' <param name="St">Chaîne de caractères</param>
  ''' <param name="T">Type de mise en valeur par couleur à laquelle la sélection doit avoir</param>
  ''' <param name="InQ">Tableau de valeurs Vrai/Faux déterminant l'état du balayage "dans une quote" ou "dans quoi que ce soit d'autre"</param>
  ''' <remarks></remarks>
  Private Sub HighligthChaine(ByVal St As String _
                              , ByVal T As ColorType _
                              , ByVal InQ() As Boolean)
    Dim i As Integer

    ' Each character whose InQ entry is True gets the T style, then the first character after each
    ' such run too. Example: if positions 3 to 5 are quoted, offsets 2 to 5 are coloured.
    For i = 1 To Len(St)
      If InQ(i) Then
        RT.Select(i - 1, 1)
        ' Change(T) then sets the selection font again, so the final style is the one configured
        ' for T.
        RT.SelectionFont = New Font(mFont, FontStyle.Underline)
        Change(T)
        ' The i < Len(St) guard keeps InQ(i + 1) within the string's positions.
        If i < Len(St) AndAlso Not InQ(i + 1) Then
          RT.Select(i, 1)
          RT.SelectionFont = New Font(mFont, FontStyle.Underline)
          Change(T)
        End If
      End If
    Next
  End Sub

  ''' <summary>
  ''' Returns the 1-based position of the first character that is not a space, carriage return or
  ''' line feed; for a string made only of those it returns Len + 1, since Mid past the end gives
  ''' "". Example: "  " &amp; vbLf &amp; "X" gives 4.
  ''' </summary>
  Private Function FirstPos(ByVal St As String) As Integer
    Dim i As Long = 1
    Do While Mid(St, i, 1) = " " Or Mid(St, i, 1) = Chr(13) Or Mid(St, i, 1) = Chr(10)
      i = i + 1
    Loop
    Return i
  End Function

  ''' <summary>
  ''' Rebuilds TexteLigne one line-feed-separated line at a time: the inner text goes through
  ''' NettoyeSyntaxe, and the lengths of leading and trailing whitespace are kept as spaces.
  ''' </summary>
  Friend Sub FormatLigne()
    Dim sb As New StringBuilder
    Dim Vals() As String
    Dim ValTemp As String
    Dim St As String = Me.TexteLigne
    Dim Tempostr As String
    Dim i As Integer
    Dim Long1 As Integer
    Dim Long2 As Integer
    ' Attention : on perd les sauts de ligne de fonction trop longues
    Tempostr = Selrazo.Config.MyEditeurFonctions.ReplaceChaine(St, Chr(32) & vbLf, vbLf)
    If Tempostr = Nothing Then
      Me.TexteLigne = ""
    End If
    ' Lines are cut on line feeds only, so a carriage return stays in its line and counts as
    ' trailing whitespace below.
    Vals = St.Split(Chr(10))
    For k As Integer = 0 To Vals.Length - 1
      ' Empty parts are skipped, but the line feed after them is still written, so the line count
      ' is kept.
      If Vals(k) <> Nothing Then
        Long1 = Vals(k).TrimStart().Length
        Long2 = Vals(k).TrimEnd().Length
        i = Vals(k).Length
        ' Leading whitespace of any kind comes back as as many spaces. Example: "  a=b " has i = 6
        ' and Long1 = 4, so two spaces are written before the cleaned text.
        If Long1 < i Then
          sb.Append(Space(i - Long1))
        End If
        ValTemp = Selrazo.Config.MyEditeurFonctions.NettoyeSyntaxe(Vals(k).Trim, True)
        ' A trailing "= " produced by NettoyeSyntaxe is trimmed away when the source line did not
        ' end that way.
        If ValTemp.EndsWith("= ") And (Not (Vals(k).EndsWith("= "))) Then
          ValTemp = ValTemp.Trim
        End If
        sb.Append(ValTemp)
        ' Trailing whitespace is restored only for lines with visible text; a whitespace-only line
        ' already got its full length as leading spaces. In the example, Long2 = 5 adds one space.
        If Long2 < i And Long2 > 0 Then
          sb.Append(Space(i - Long2))
        End If
      End If
      If k < Vals.Length - 1 Then sb.Append(Chr(10))
    Next
    Me.TexteLigne = sb.ToString
  End Sub

  ''' <summary>
  ''' By default every run of words equal, ignoring case, to Mot's words is replaced word by word
  ''' from Remp, which needs at least as many words. With FirstWordOnly only the first word after
  ''' the leading blanks is compared.
  ''' </summary>
  Private Function ReplaceCase(ByVal St As String _
                               , ByVal Mot As String _
                               , ByVal Remp As String, _
                               Optional ByVal FirstWordOnly As Boolean = False) As String
    Dim StRet As New System.Text.StringBuilder
    Dim Vals() As String
    Dim i As Integer
    Dim Curseur As Integer
    Dim ExistToLimitWord As Boolean = True
    ' An empty St also equals Nothing here, so it returns Nothing as well.
    If St = Nothing Then Return Nothing
    '----------------------------------------------
    Curseur = FirstPosMot(Me.TexteLigne) - 1
    ' Splitting on a single space keeps empty entries for repeated spaces, so joining with one
    ' space restores the spacing.
    Vals = Split(St, " ", -1, CompareMethod.Binary)
    If Not FirstWordOnly Then
      Dim MotTab() As String
      Dim RempTab() As String
      ' Remplacement dans toute l'instruction
      MotTab = Mot.Split(" "c)
      RempTab = Remp.Split(" "c)
      Dim j As Integer
      Dim Reste As Boolean
      Dim k As Integer
      For j = 0 To Vals.Length - 1
        Reste = True
        If j + MotTab.Length <= Vals.Length Then
          For k = 0 To MotTab.Length - 1
            If MotTab(k).ToUpper <> Vals(j + k).ToUpper Then
              Reste = False
            End If
          Next
        Else
          Reste = False
        End If
        If Reste Then
          For k = 0 To MotTab.Length - 1
            Vals(j + k) = RempTab(k)
            If j + k > 0 Then StRet.Append(" ")
            StRet.Append(Vals(j + k))
          Next
          ' Skips the words just replaced; the For adds one more.
          j = j + (MotTab.Length - 1)
        Else
          If j > 0 Then StRet.Append(" ")
          StRet.Append(Vals(j))
        End If
      Next
    ElseIf FirstWordOnly = ExistToLimitWord Then
      ' Remplacement seulement pour le premier mot
      '----------------------------------------------
      If St.Length - Curseur <= 0 Then Return Nothing
      Vals = St.Substring(Curseur).Split(" "c)
      If Vals(0).ToUpper = Mot.ToUpper Then
        Vals(0) = Remp
      ElseIf Vals(0).ToUpper = Mot.ToUpper & Chr(13) & Chr(10) Then
        ' Mot en fin de ligne
        Vals(0) = Remp & Chr(13) & Chr(10)
      End If
      ' Leading blanks are copied as they are and the words rejoined with single spaces. Example:
      ' TexteLigne "  database x" gives Curseur 2 and "  Database x".
      If Curseur >= 1 Then StRet.Append(St.Substring(0, Curseur))
      For i = 0 To UBound(Vals)
        If i = 0 Then
          StRet.Append(Vals(i))
        Else
          StRet.Append(" ")
          StRet.Append(Vals(i))
        End If
      Next
    End If
    Return StRet.ToString
  End Function

  ''' <summary>
  ''' Same scan as FirstPos with an Integer counter; the result is 1-based.
  ''' </summary>
  Private Function FirstPosMot(ByVal St As String) As Integer
    Dim i As Integer = 1
    Do While Mid(St, i, 1) = " " Or Mid(St, i, 1) = Chr(13) Or Mid(St, i, 1) = Chr(10)
      i = i + 1
    Loop
    Return i
  End Function


  ''' <summary>
  ''' Rewrites, outside quotes, each whole-word occurrence of Fonc, found ignoring case, with Casse.
  ''' Matches are found in St but edited in StRet, so Casse must have Fonc's length to keep later
  ''' positions aligned; each call in FormatCase passes the same text in another case.
  ''' </summary>
  Private Function ReplaceFonc(ByVal St As String _
                               , ByVal Fonc As String _
                               , ByVal Casse As String) As String
    Dim i As Integer
    Dim TabQ As System.Collections.ArrayList
    Dim StRet As New StringBuilder
    StRet.Append(St)
    ' TabQ is indexed here with the 0-based position IndexOf returns.
    TabQ = Selrazo.Config.MyEditeurFonctions.InQuoteArray(St, "'")
    i = St.ToUpper.IndexOf(Fonc.ToUpper)
    Do While i >= 0
      ' A match is a whole word: followed by a character in ListeCharSpe, unless it ends with its
      ' "(". "on" in "RAYON" or "as" in "MAGASINS" is left alone, and so is a match at the end of
      ' the line, which may be the first letters of a name being typed ("or" of "ORIGINES").
      Dim FinDeMot As Boolean = Fonc.EndsWith("(") OrElse (i + Fonc.Length < St.Length AndAlso ListeCharSpe.IndexOf(St.Chars(i + Fonc.Length)) > -1)
      If i > 0 And FinDeMot Then
        ' A match is rewritten only when it is preceded by a character in ListeCharSpe and is
        ' outside quotes. Example: in "x and y" the word becomes "And", but "band" is left
        ' alone.
        If (ListeCharSpe.IndexOf(StRet.ToString.Substring(i - 1, 1)) > -1 _
            And Not TabQ(i)) Then
          StRet.Remove(i, Fonc.Length)
          StRet.Insert(i, Casse)
        End If
      ElseIf FinDeMot Then
        ' A match at the very start has no preceding character, so only the end-of-word test
        ' applies.
        StRet.Remove(0, Fonc.Length)
        StRet.Insert(0, Casse)
      End If
      ' The next search starts one character past the end of the match; this guard stops before
      ' that start would exceed St's length, which IndexOf does not accept.
      If i + Fonc.Length + 1 > St.Length Then Exit Do
      i = St.ToUpper.IndexOf(Fonc.ToUpper, i + Fonc.Length + 1)
    Loop
    ReplaceFonc = StRet.ToString
  End Function

  ''' <summary>
  ''' Normalises the letter case of macro keywords, macro functions, user subroutines and, in the
  ''' database context, SQL keywords and table functions, then writes the result back to TexteLigne.
  ''' </summary>
  Friend Sub FormatCase()
    Dim i As Integer
    Dim Ligne As String = Me.TexteLigne
    If Me.TexteLigne = "" Then Exit Sub
    For i = 0 To MacroLang.Length - 1
      Ligne = Selrazo.Config.MyEditeurFonctions.ReplaceChaineCase(Ligne _
                                    , LCase(Me.MacroLang(i)) _
                                    , Me.MacroLang(i))
    Next
    For i = 0 To MacroFonc.Length - 1
      ' The lower-case spelling is searched, but ReplaceFonc ignores case, so any spelling of the
      ' name followed by "(" ends in the list's spelling.
      Ligne = ReplaceFonc(Ligne, Me.MacroFonc(i).ToLower & "(", Me.MacroFonc(i) & "(")
    Next
    For Each _SubR As KeyValuePair(Of String, Config.Configuration.MySubRoutine) In Config.CONFIG.EDITEUR.FoncMacros
      ' Search and replacement are the same text; as the search ignores case, this only rewrites
      ' the casing to the configured name.
      Ligne = ReplaceFonc(Ligne, "%" & _SubR.Value.NomDeLaSubroutine & "(", "%" & _SubR.Value.NomDeLaSubroutine & "(")
    Next
    Select Case Me.WhereAreWe
      Case Selrazo.Config.MyCodeFonctions.TypeWhereAreWe.inDATABASE
        ' Database and Use are recased only as the first word of the statement.
        Ligne = ReplaceCase(Ligne, "database", "Database", True)
        Ligne = ReplaceCase(Ligne, "use", "Use", True)
        Ligne = ReplaceFonc(Ligne, "where", "Where")
        Ligne = ReplaceFonc(Ligne, "rename", "Rename")
        Ligne = ReplaceFonc(Ligne, "and", "And")
        Ligne = ReplaceFonc(Ligne, "or", "Or")
        Ligne = ReplaceFonc(Ligne, "in", "In")
        ' Each keyword replaces itself, restoring the list's casing; multi-word keywords are found
        ' only with a single space between words.
        For i = 0 To Me.MotCleDatabase.Length - 1
          Ligne = ReplaceFonc(Ligne, Me.MotCleDatabase(i), Me.MotCleDatabase(i))
        Next
        ' Every '*' gets a space on each side, then the count form is closed up again. Example:
        ' "count(*)" becomes "count( * )" then "count(*)", while "a*b" becomes "a * b".
        Ligne = Replace(Ligne, "*", " * ")
        Ligne = Replace(Ligne, "( * )", "(*)")
        Dim ent_fonc As DictionaryEntry
        Dim TempFonction As Selrazo.Config.MyTabFonc
        For Each ent_fonc In Selrazo.Config.TabFonctions
          TempFonction = ent_fonc.Value
          Ligne = ReplaceFonc(Ligne, TempFonction.NomDeLaFonction & "(", TempFonction.NomDeLaFonction & "(")
        Next
    End Select
    Me.TexteLigne = Ligne
  End Sub

  ''' <summary>
  ''' Replaces the statement under SelStart in RTOri with the whole content of RT, colours
  ''' included (MyRtfMono), and puts the scroll position and caret back afterwards.
  ''' </summary>
  Friend Sub RemplaceLigne(ByRef RTOri As System.Windows.Forms.RichTextBox, ByVal SelStart As Integer, ByVal IsAlreadyLocked As Boolean)
    Dim SelD As Integer
    Dim SelF As Integer
    Dim Li() As String
    Dim NumLig As Integer
    ' NewRT is the same control as RTOri, not a copy, since RichTextBox is a reference type; edits
    ' through it change the editor.
    Dim NewRT As System.Windows.Forms.RichTextBox = RTOri
    Dim pt As New POINT
    ' Replacing the text below moves the view, so the first visible character is read first
    ' and scrolled back to at the end.
    Dim PremierVisible As Integer = RTOri.GetCharIndexFromPosition(New Drawing.Point(0, 0))
    If Not IsAlreadyLocked Then
      RTOri.SuspendLayout()
    End If
    ' Statements are the ';'-separated pieces of the editor text; each separator counts one
    ' character in the offsets below.
    Li = NewRT.Text.Split(";"c)
    NumLig = GetNumLigne(Li, SelStart)
    ' Example: for "ab;cde;f" and SelStart 4, NumLig is 1, SelD 3 and SelF 6, so the selection
    ' covers "cde" without its separators.
    SelD = GetSelStartDebutLigne(Li, NumLig)
    SelF = GetSelStartFinLigne(Li, NumLig)
    ' Selection de toutle RT 
    RT.Select(0, RT.TextLength)
    NewRT.Select(SelD, SelF - SelD)
    ' This overwrites the statement's text but leaves its ';' separators in place.
    RemplaceSelection(NewRT, RT, RT.Text.Length)
    Dim Curseur As Integer = NewRT.SelectionStart
    RTOri.SelectionStart = NewRT.SelectionStart
    RTOri.SelectionLength = 0
    ' Selecting the old first visible character and scrolling to it restores the view; the caret
    ' then goes back to where the replacement left it.
    RTOri.Select(PremierVisible, 0)
    RTOri.ScrollToCaret()
    RTOri.Select(Curseur, 0)
    If Not IsAlreadyLocked Then
      RTOri.ResumeLayout()
      RTOri.Refresh()
    End If
  End Sub

  ''' <summary>
  ''' Adds each statement's length plus its separator until the total passes SelStart. A ';' belongs
  ''' to the statement before it (SelStart 2 in "ab;cde;f" gives 0), and a position past the end
  ''' gives the last statement.
  ''' </summary>
  Private Function GetNumLigne(ByVal Li() As String, ByVal SelStart As Integer) As Integer
    Dim i As Integer = 0
    Dim CountPos As Integer = 0
    Do While SelStart >= CountPos
      CountPos = CountPos + Li(i).Length + 1
      i = i + 1
      If i > Li.Length - 1 Then Exit Do
    Loop
    Return i - 1
  End Function

  ''' <summary>
  ''' Offset of the first character of statement NumLigne: the earlier statements' lengths plus one
  ''' separator each.
  ''' </summary>
  Private Function GetSelStartDebutLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer
    Dim i As Integer = 0
    Dim CountPos As Integer = 0
    Do While i < NumLigne
      CountPos = CountPos + Li(i).Length + 1
      i = i + 1
      If i > Li.Length - 1 Then Exit Do
    Loop
    Return CountPos
  End Function


  ''' <summary>
  ''' Offset just past the last character of statement NumLigne, before its ';'; for the last
  ''' statement it equals the text length.
  ''' </summary>
  Private Function GetSelStartFinLigne(ByVal Li() As String, ByVal NumLigne As Integer) As Integer
    Dim i As Integer = 0
    Dim CountPos As Integer = 0
    Do While i <= NumLigne
      CountPos = CountPos + Li(i).Length + 1
      i = i + 1
      If i > Li.Length - 1 Then Exit Do
    Loop
    Return CountPos - 1
  End Function

  ''' <summary>
  ''' The new instance builds its own keyword lists and reads the configuration in New; the RTF copy
  ''' carries RT's text and colours, and the state fields are copied one by one.
  ''' </summary>
  Public Function Clone() As Object Implements System.ICloneable.Clone
    Dim LC As New MyDatabaseLigne
    LC.RT.Rtf = RT.Rtf
    LC.WhereAreWe = WhereAreWe
    LC.TexteLigne = TexteLigne
    LC.SelDeb = SelDeb
    LC.SelFin = SelFin
    LC.CommentLignePrecedente = CommentLignePrecedente
    LC.CommentLigneSuivante = CommentLigneSuivante
    LC.WhereAreWe = WhereAreWe
    LC.ProcEnCours = ProcEnCours
    LC.OptionEnCours = OptionEnCours
    LC.NiveauFor = NiveauFor
    LC.NiveauIf = NiveauIf
    LC.NiveauSelect = NiveauSelect
    LC.NiveauWhile = NiveauWhile
    LC.IsColored = IsColored
    LC.IsWhereDefined = IsWhereDefined
    Return LC
  End Function

End Class
