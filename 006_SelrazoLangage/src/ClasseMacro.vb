' Expands the Selrazo macro language one statement at a time. Each ';'-separated part is rewritten
' by SolveMac, which resolves built-in % functions, &variables, user macro calls and %F(
' expressions. ResoudMacro then sends the part to the handler for %IF, %FOR, %WHILE, %LET, %SUB,
' %INCLU, a cursor statement or plain text. Plain output builds up in a result string; once that
' string is a database statement or a complete procedure block, it goes out through the Database
' or Procedure event and is cleared. MacroVars and FoncMacros are shared, so nested instances see
' the same variables and subroutines and forward their events here.
Imports System.Threading
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Config.MyCodeFonctions
Imports Selrazo.Config.MyEditeurFonctions
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Data.Database


Public Class ClasseMacro

    ''' <summary>
    ''' Carries a complete TAB, LIB, JOURNAL, MATRIX, DATABASE or PROC block after NettoyeCode,
    ''' raised by GestionTABPROC or forwarded from a nested instance.
    ''' </summary>
    Public Event Procedure(ByVal Code As String)

    ''' <summary>
    ''' DB is passed as it stands when the statement is raised, so database-level statements such as
    ''' CREATE DATABASE can arrive with DB still Nothing.
    ''' </summary>
    Public Event Database(ByVal DB As MyDatabase, ByVal Code As String)


    ''' <summary>
    ''' Log lines use the prefixes NOTE:, ATTENTION: or ERREUR: followed by a tab; %OUT text and the
    ''' bodies of newly compiled subroutines come through here unprefixed.
    ''' </summary>
    Public Event InfoLog(ByVal Code As String)
    ''' <summary>
    ''' This class raises Compile only through onCompile, which serves as the handler for nested
    ''' instances and for the ClasseProcDATABASE that opens cursors.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)


    ''' <summary>
    ''' Statements stored by syntaxe, one element per part; ResoudMacro reads them when it gets no
    ''' text, and IsEtiquette scans them for labels.
    ''' </summary>
    Private Synt() As String
    ''' <summary>
    ''' Expression evaluator shared by %IF, %FOR, %WHILE and %F(; each use assigns Phrase, calls
    ''' Calcule, then reads Resultat or RenvoiType, so these three steps must stay together.
    ''' </summary>
    Private Calc As New ClasseParseur
    ''' <summary>
    ''' Holds the nested instance most recently created by %INCLU or by a user macro call; a new one
    ''' replaces it on every such call.
    ''' </summary>
    Private Mac2 As ClasseMacro
    ''' <summary>
    ''' One slot per Synt element, filled by IsEtiquette; a slot holds a label name only when that
    ''' statement has the form %name:.
    ''' </summary>
    Private TEtiqNom() As String
    Dim NumGoto As Integer = -1
    ''' <summary>
    ''' Database chosen by a USE or DATABASE statement and reset to Nothing by FINDATABASE; cursor
    ''' and table statements are only recognised while it is set.
    ''' </summary>
    Private DB As MyDatabase
    ''' <summary>
    ''' Cursors opened by this instance, keyed by their upper-cased names; nested instances have
    ''' their own sets.
    ''' </summary>
    Private mCursor As New MyCursors

    Property syntaxe() As String
        Get
            ' Reading always gives Nothing; the property only serves to load text.
            Return Nothing
        End Get
        Set(ByVal Value As String)
            ' The text goes through ReplaceChaine with ';' and Chr(252) and is then split on
            ' Chr(252), so each Synt element holds one statement.
            Dim StrCode As String = MyCodeFonctions.ReplaceChaine(Value, ";", Chr(252))
            Synt = Split(StrCode, Chr(252))
            ' TEtiqNom is resized to Synt's bounds before IsEtiquette fills it, so both arrays
            ' share the same indexes.
            ReDim TEtiqNom(UBound(Synt))
            IsEtiquette()
        End Set
    End Property

    ''' <summary>
    ''' Expands the given text, or the statements stored through syntaxe when no text is given.
    ''' Returns what is still pending after finished blocks have been raised through the events. An
    ''' empty argument, such as an empty %THEN or %ELSE branch, expands to nothing.
    ''' </summary>
    Public Function ResoudMacro(Optional ByVal str As String = Nothing) As String
        'Exemple Chaine = "MaVar= BilanFin + 2 ;
        '                  %if %f(Var1,'monfich.dat')=9 %then
        '                    &A = 3 ;
        '                  %else %LET B = 5 ;
        '                  %endif ;"
        Dim StrTemp As String
        Dim Temp() As String
        Dim TempoSt As String
        Dim ResStr As String = ""
        Dim I As Integer
        ' Lets pending UI messages run before each expansion, so that IsBreak, which %BREAK sets
        ' through GestionBREAK, is tested with its latest value.
        System.Windows.Forms.Application.DoEvents()
        If IsBreak = True Then
            ' Every error in this class is thrown as InvalidCastException, so a caller catches one
            ' exception type for interruptions and syntax errors alike.
            Throw New InvalidCastException("ATTENTION:" & vbTab & "Le traitement a été interrompu !")
        End If
        ' Without text, the stored statements are used, each trimmed; given text is split the same
        ' way as in syntaxe, but its parts are not trimmed.
        If str Is Nothing Then
            If UBound(Synt) = -1 Then Return ""
            ReDim Temp(UBound(Synt))
            For I = 0 To UBound(Synt)
                Temp(I) = Trim(Synt(I))
            Next
        Else
            TempoSt = MyCodeFonctions.ReplaceChaine(str, ";", Chr(252))
            Temp = TempoSt.Split(Chr(252))
        End If

        ' Block handlers return the index of their closing statement and assign it to I, so the
        ' For increment resumes just after the block.
        For I = 0 To Temp.Length - 1
            ' A statement starting with '$' is skipped entirely, without expansion or output.
            If Temp(I).Trim.StartsWith("$") Then Continue For
            StrTemp = SolveMac(Temp(I))
            ' A %DEQUOTE( call that does not open the statement and yields exactly '' contributes
            ' nothing, not even a separator.
            If Temp(I).Trim.ToUpper.IndexOf("%DEQUOTE(") > 0 And StrTemp = "''" Then Continue For
            ' In Visual Basic "" equals Nothing here, so any empty expansion adds only a ';'
            ' separator, and only when output already exists.
            If StrTemp = Nothing Then
                If I < Temp.Length And ResStr <> "" Then
                    ResStr &= ";"
                End If
            Else
                ' Keywords are searched anywhere in the expanded statement, case-insensitively,
                ' and the first branch that matches wins. %ELSEIF is tested together with %IF
                ' before %ELSE, because '%ELSE' is also the start of '%ELSEIF'.
                If InStr(1, StrTemp.ToUpper, "%SUB ") > 0 Then
                    ' SUB, FOR, WHILE, IF, ELSE and WHILE CURSOR consume the statements that
                    ' follow them and return the index at which scanning resumes.
                    I = GestionSUB(I, StrTemp, Temp)
                ElseIf InStr(1, StrTemp.ToUpper, "%INCLU(") > 0 Then
                    ResStr &= (GestionINCLU(StrTemp))
                ElseIf InStr(1, StrTemp.ToUpper, "%FOR ") > 0 Then
                    I = GestionFOR(I, StrTemp, Temp, ResStr)
                ElseIf InStr(1, StrTemp.ToUpper, "%WHILE ") > 0 Then
                    I = GestionWHILE(I, StrTemp, Temp, ResStr)
                    ' debut des ajouts le 2/4/2005
                ElseIf InStr(1, StrTemp.ToUpper, "%IF ") > 0 Or InStr(1, StrTemp.ToUpper, "%ELSEIF ") > 0 Then
                    I = GestionIFouELSEIF(I, StrTemp, TempoSt, Temp, ResStr)
                ElseIf InStr(1, StrTemp.ToUpper, "%ELSE") > 0 Then
                    I = GestionELSE(I, StrTemp, TempoSt, Temp, ResStr)
                    ' fin des ajouts le 2/4/2005
                ElseIf InStr(1, StrTemp.ToUpper, "%LET ") > 0 Then
                    GestionLET(StrTemp, ResStr)
                ElseIf InStr(1, StrTemp.ToUpper, "%OUT ") > 0 Then
                    GestionOUT(StrTemp, ResStr)
                ElseIf InStr(1, StrTemp.ToUpper, "%SLEEP(") > 0 Then
                    GestionSLEEP(StrTemp)
                ElseIf InStr(1, StrTemp.ToUpper, "%BREAK") > 0 Then
                    GestionBREAK()
                ElseIf IsOpenCursor(StrTemp) Then
                    GestionOpenCursor(StrTemp)
                ElseIf IsCloseCursor(StrTemp) Then
                    GestionCloseCursor(StrTemp)
                ElseIf IsWhileCursor(StrTemp) Then
                    I = GestionWhileCursor(I, StrTemp, Temp, ResStr)
                ElseIf IsFetchCursor(StrTemp) Then
                    GestionFetchCursor(StrTemp)
                Else
                    ' Any other statement is ordinary text: it is expanded and appended to ResStr
                    ' with its ' ;'.
                    GestionNORMALE(I, str, TempoSt, Temp, ResStr)
                End If


                ' The whole accumulated text is tested after every statement. IsDatabaseSyntaxe
                ' also selects DB for USE/DATABASE and clears it for FINDATABASE. A procedure
                ' block is raised as soon as its FIN... statement has been appended.
                If IsDatabaseSyntaxe(ResStr) Then
                    GestionDATABASE(ResStr)
                End If
                If IsTabProc(ResStr) Then
                    GestionTABPROC(ResStr)
                End If
            End If
        Next
        ' What remains is text that is not yet raisable, such as a TAB block still waiting for
        ' FINTAB; nested callers append it to their own result.
        Return ResStr
    End Function

    ''' <summary>
    ''' Built-ins are resolved first, then &amp;variables, then user macro calls one % at a time,
    ''' and %F( expressions last; language keywords such as %IF are left in place for ResoudMacro.
    ''' </summary>
    Public Function SolveMac(ByVal St As String) As String
        ' Nothing or "" gives "" at once.
        If IsNothing(St) Or St = "" Then Return ""
        Dim NbMacro As Integer
        Dim ResStr As String = St
        ' %DEQUOTE is handled before the other built-ins, so its result passes through all of
        ' them.
        ResStr = GestionDEQUOTE(ResStr)
        ResStr = GestionNOBS(ResStr)
        ResStr = GestionNVARS(ResStr)
        ResStr = GestionEXISTE(ResStr)
        ResStr = GestionFREEFILE(ResStr)
        ResStr = GestionDIREXISTE(ResStr)
        ResStr = GestionINPUTBOX(ResStr)
        ' &names are substituted after the built-ins; the built-ins expand their own arguments
        ' through SolveMac, so &x inside %NOBS( is already resolved there.
        ResStr = ResoudEtiquettes(ResStr)
        ' Each % becomes Chr(1) and ReplaceChaine then turns Chr(1) back into %; any Chr(1) it
        ' leaves is hidden from the search below and becomes % again at the end.
        ResStr = Replace(ResStr, "%", Chr(1))
        ResStr = MyEditeurFonctions.ReplaceChaine(ResStr, Chr(1), "%")
        ResStr = Replace(ResStr, """", "'")
        Dim Index As Integer = 0
        NbMacro = 0
        ' Walks the % signs from Index onward. A built-in keyword only moves Index forward by one,
        ' and the search then finds the next %. Any other % is treated as a call to a compiled
        ' subroutine.
        Do
            If ResStr.IndexOf("%", Index) < 0 Then Exit Do
            If IsMacroLangage(CShort(Index), ResStr) Then
                If ResStr.IndexOf("%", Index + 1) < 0 Then Exit Do
                Index += 1
            Else
                ' A statement that starts with %GOTO expands to nothing.
                If ResStr.ToUpper.StartsWith("%GOTO ") Then Return ""
                ' With no compiled subroutines, an unknown %word cannot be a macro call, so it is
                ' reported as an unrecognised instruction.
                If Déclarations.CONFIG.EDITEUR.FoncMacros.Count = 0 Then
                    Throw New InvalidCastException("ERREUR:" & vbTab & St & ": Instruction non reconnue")
                End If
                ' Index is not advanced, so the text that replaces the call is scanned again, and
                ' nested or generated calls are expanded as well.
                ResStr = GestionMACROFonction(ResStr, CShort(Index))
                NbMacro += 1
                ' At most 21 calls are made per statement. A %word that matches no subroutine is
                ' returned unchanged each time, so it stays in the text after 21 attempts.
                If NbMacro > 20 Then Exit Do
            End If
        Loop
        ' %F( runs after all substitutions, so its expression already contains variable values and
        ' macro results.
        ResStr = GestionF(ResStr)
        ResStr = Replace(ResStr, Chr(1), "%")
        Return ResStr
    End Function

    ''' <summary>
    ''' Registers or redefines the subroutine that IsSub reads from '%SUB name(params)' and the
    ''' statements up to %FINSUB. It returns the %FINSUB index, so ResoudMacro skips the body
    ''' instead of executing it.
    ''' </summary>
    Private Function GestionSUB(ByVal i As Integer, ByRef Str As String, ByRef Temp() As String) As Integer
        Dim Fin As Integer
        Dim IsNouvelle As Boolean
        Dim TParm As New List(Of String)
        Dim NouvSub As MySubRoutine
        Dim StMac As String = ""
        Dim NomMac As String = ""
        Fin = 0
        IsSub(i, Str, StMac, NomMac, TParm, Fin, Temp)
        If Fin = 0 Then Return i
        IsNouvelle = True
        ' Stored names are upper-case, hence the comparison with NomMac.ToUpper. A redefinition
        ' updates the existing object in place and rebuilds its parameters with empty values.
        For Each sEntry As KeyValuePair(Of String, MySubRoutine) In Déclarations.CONFIG.EDITEUR.FoncMacros
            If sEntry.Key = NomMac.ToUpper Then
                IsNouvelle = False
                ' IsInLoad silences the compile messages and the body dump.
                If Not IsInLoad Then
                    onInfoLog("ATTENTION:" & vbTab & "La Subroutine " & sEntry.Value.NomDeLaSubroutine & " a été recompilée")
                End If
                sEntry.Value.CorpsDeLaSubroutine = StMac
                sEntry.Value.Parametres.Clear()
                For j As Integer = 0 To TParm.Count - 1
                    sEntry.Value.Parametres.Add(New MyParam(TParm(j), ""))
                Next
                Exit For
            End If
        Next
        If IsNouvelle Then
            NouvSub = New MySubRoutine
            NouvSub.NomDeLaSubroutine = UCase(NomMac)
            NouvSub.CorpsDeLaSubroutine = StMac
            NouvSub.Parametres.Clear()
            For k As Integer = 0 To TParm.Count - 1
                NouvSub.Parametres.Add(New MyParam(TParm(k), ""))
            Next
            Déclarations.CONFIG.EDITEUR.FoncMacros.Add(NouvSub)
            If Not IsInLoad Then
                onInfoLog("NOTE:" & vbTab & "Compilation de la Subroutine " & NouvSub.NomDeLaSubroutine)
            End If
        End If
        If Not IsInLoad Then
            onInfoLog(StMac)
        End If
        Return Fin
    End Function

    ''' <summary>
    ''' The argument is resolved as a file name, and its last four characters are replaced by
    ''' ".mat". The code runs in a new ClasseMacro whose events are forwarded here. That instance
    ''' has its own DB and cursors, so a USE inside the file does not change this instance's
    ''' database.
    ''' </summary>
    Private Function GestionINCLU(ByVal St As String) As String
        ' Debut is the 0-based index just after '%INCLU('; FermePar locates the matching end, and
        ' the argument is cut out between them.
        Dim i As Integer = St.ToUpper.IndexOf("%INCLU(")
        Dim Debut As Integer = i + 7
        Dim Fin As Integer = FermePar(St, Debut)
        St = St.Substring(Debut, Fin - Debut - 2)
        St = RenvoiFichier(St, ".mat", False)
        St = Mid(St, 1, St.Length - 4) & ".mat"
        If IO.File.Exists(St) Then
            Dim Rtb As New System.Windows.Forms.RichTextBox
            ' LoadFile expects rich text and throws on other content; the fallback reads the file
            ' as plain text and puts it into the box, so Rtb.Text is plain text in both cases.
            Try
                Rtb.LoadFile(St)
            Catch ex As Exception
                Dim Lecteur As New IO.StreamReader(St)
                Dim Contenu As String = Lecteur.ReadToEnd
                Lecteur.Close()
                Rtb.SelectAll()
                Rtb.SelectedText = Contenu
            End Try
            St = MyCodeFonctions.NettoyeCode(Rtb.Text)
            Rtb.Dispose()
            ' A file that cleans to nothing returns "" without creating a nested instance.
            If St <> Nothing Then
                Mac2 = New ClasseMacro
                AddHandler Mac2.InfoLog, AddressOf onInfoLog
                AddHandler Mac2.Procedure, AddressOf onProcedure
                AddHandler Mac2.Compile, AddressOf onCompile
                AddHandler Mac2.Database, AddressOf onDatabase
                Mac2.syntaxe = St
                Try
                    ' LevelCode is raised for the nested run and lowered again on both the normal
                    ' path and the error path, so the depth stays balanced.
                    ClasseLangage.LevelCode += 1
                    St = Mac2.ResoudMacro(Nothing)
                    ClasseLangage.LevelCode -= 1
                Catch ex As Exception
                    RemoveHandler Mac2.InfoLog, AddressOf onInfoLog
                    RemoveHandler Mac2.Procedure, AddressOf onProcedure
                    RemoveHandler Mac2.Compile, AddressOf onCompile
                    RemoveHandler Mac2.Database, AddressOf onDatabase
                    ClasseLangage.LevelCode -= 1
                    ' The handlers are detached first, then the error is rethrown with its message
                    ' only.
                    Throw New InvalidCastException(ex.Message)
                End Try
                RemoveHandler Mac2.InfoLog, AddressOf onInfoLog
                RemoveHandler Mac2.Procedure, AddressOf onProcedure
                RemoveHandler Mac2.Compile, AddressOf onCompile
                RemoveHandler Mac2.Database, AddressOf onDatabase
                ' Blocks completed inside the file have already gone out through the forwarded
                ' events; only the unfinished remainder is returned for the caller's ResStr.
                Return St
            End If
        Else
            Throw New InvalidCastException("ERREUR: Le fichier " & St & " n'existe pas")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' IsIf evaluates the condition and splits the statement into the text before %IF or %ELSEIF
    ''' (St1) and the text after %THEN (SuiteStr). IfEnd finds the first %ELSE/%ELSEIF at this depth
    ''' (Saut) and the matching %ENDIF (Fin). The four cases below come from whether the condition
    ''' holds and whether the branch starts on this statement; the returned index is where
    ''' ResoudMacro resumes.
    ''' </summary>
    Private Function GestionIFouELSEIF(ByVal i As Integer, ByVal StrTemp As String, ByRef St2 As String, ByVal Temp() As String, ByRef ResStr As String) As Integer
        Dim Boo As Boolean = False
        Dim Fin As Integer
        Dim rc As Boolean = False
        Dim Saut As Integer
        Dim St1, SuiteStr As String
        ' St2 is ResoudMacro's TempoSt passed by reference; IfEnd may write the text before %ENDIF
        ' into it.
        IsIf(StrTemp, St1, SuiteStr, Boo, rc)
        ResStr &= St1
        ' True condition with text after %THEN: only that text is the branch, and the returned Fin
        ' skips everything up to %ENDIF, including any %ELSE part. A one-line %IF with no %ENDIF
        ' at all returns i.
        If Boo And SuiteStr <> "" Then
            ResStr &= ResoudMacro(SuiteStr)
            IfEnd(i, Saut, Fin, St2, SuiteStr, Temp)
            If Fin > 0 Then Return Fin
            If Fin = 0 And Saut = 0 Then Return i
            Throw New InvalidCastException("ERREUR: Il manque une fin d'instruction %ENDIF pour l'expession: " & Temp(i))
        ElseIf Not Boo And SuiteStr <> "" Then
            IfEnd(i, Saut, Fin, St2, SuiteStr, Temp)
            If Saut > 0 And Fin = 0 Then
                Throw New InvalidCastException("ERREUR: Il manque une fin d'instruction %ENDIF pour l'expession: " & Temp(i))
            End If
            Return i
        ElseIf SuiteStr = "" And Boo Then
            IfEnd(i, Saut, Fin, St2, SuiteStr, Temp)
            If Fin = 0 Then
                Throw New InvalidCastException("ERREUR: Il manque une fin d'instruction %ENDIF pour l'expession: " & Temp(i))
            End If
            St2 = ""
            If i + 1 < Saut Then
                For k As Integer = i + 1 To Saut - 1
                    St2 &= Temp(k) & ";"
                Next
            End If
            St2 &= SuiteStr
            ResStr &= ResoudMacro(St2)
            St2 = ""
            Return Fin
        ElseIf Not Boo And SuiteStr = "" Then
            IfEnd(i, Saut, Fin, St2, SuiteStr, Temp)
            If Fin = 0 Then
                Throw New InvalidCastException("ERREUR: Il manque une fin d'instruction %ENDIF pour l'expession: " & Temp(i))
            End If
            If Saut <> Fin Then Return Saut - 1
            Return Fin
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Reached when a %ELSE statement comes up in order, after a false %IF returned Saut - 1. The
    ''' text after '%ELSE ' on the same statement is the branch when not blank; otherwise the
    ''' statements up to %ENDIF and the text before %ENDIF are expanded. Returns the %ENDIF index.
    ''' </summary>
    Private Function GestionELSE(ByVal i As Integer, ByVal StrTemp As String, ByRef St2 As String, ByVal Temp() As String, ByRef ResStr As String) As Integer
        Dim Fin, Saut As Integer
        Dim StAvant As String
        ' Text before %ELSE on the statement is appended as it is, without expansion.
        If InStr(1, StrTemp.ToUpper, "%ELSE") > 1 Then
            StAvant = Mid(Temp(i), 1, InStr(1, StrTemp.ToUpper, "%ELSE") - 1)
        End If
        ResStr &= StAvant
        ' For a lone '%else', InStr of '%ELSE ' is 0, so Mid starts at character 6 and gives "",
        ' which selects the multi-statement branch.
        StAvant = Mid(Temp(i), InStr(1, StrTemp.ToUpper, "%ELSE ") + 6)
        Dim StSaut As String
        IfEnd(i, Saut, Fin, St2, StSaut, Temp)
        ' IfEnd starts scanning after this statement, so another %ELSE or %ELSEIF at the same
        ' depth makes Saut differ from Fin and raises the error.
        If Saut <> Fin Then
            Throw New InvalidCastException("ERREUR: Il manque une fin d'instruction %ENDIF pour l'expession: " & Temp(i))
        End If
        If Trim(StAvant) <> "" Then
            ResStr &= ResoudMacro(StAvant)
        Else
            St2 = ""
            If i + 1 < Saut Then
                For k As Integer = i + 1 To Saut - 1
                    St2 &= Temp(k) & ";"
                Next
            End If
            St2 &= StSaut
            ResStr &= ResoudMacro(St2)
            St2 = ""
        End If
        Return Fin
    End Function

    ''' <summary>
    ''' Handles '%FOR var = start %TO end [%STEP step]' up to the matching %NEXT. IsFor evaluates
    ''' the bounds once and EndFor finds the %NEXT statement. The body is expanded once per value
    ''' and the %NEXT index is returned.
    ''' </summary>
    Private Function GestionFOR(ByVal i As Integer, ByVal StrTemp As String, ByVal Temp() As String, ByRef ResStr As String) As Integer
        Dim Deb, Fin As Single
        Dim ForCond As String
        Dim j, Pas As Single
        Dim rc As Boolean = False
        Dim Saut As Integer
        Dim St1 As String = ""
        ForCond = ""
        Dim Boucle As String
        Dim VarName As String = ""
        Deb = 0
        Fin = 0
        Pas = 0
        IsFor(StrTemp, St1, ForCond, VarName, Deb, Fin, Pas, rc)
        If rc Then
            If St1 <> "" Then ResStr &= St1
            ' EndFor overwrites St1 with the text before %NEXT, if any; St1 has already been
            ' output at this point.
            EndFor(i, Saut, St1, Temp)
            If Saut = 0 Then
                Throw New InvalidCastException("ERREUR: Il manque une fin de boucle %NEXT pour l'expession: " & ForCond)
            End If
            Boucle = ""
            ' The body is the statements between %FOR and %NEXT. The text before %NEXT is used
            ' only when %NEXT directly follows the %FOR statement.
            If i + 1 < Saut Then
                For j = i + 1 To Saut - 1
                    Boucle &= Temp(CInt(j)) & ";"
                Next
            Else
                Boucle &= St1
            End If
            ' A missing or zero step becomes 1.
            If Pas = 0 Then Pas = 1
            For j = Deb To Fin Step Pas
                ' The value is written with ',' turned into '.', so '1,5', produced under a
                ' comma-decimal culture, is stored as '1.5'.
                AddMacVar(VarName, Replace(CStr(j), ",", "."))
                ResStr &= ResoudMacro(Boucle)
                ' Inside the loop, output is raised and cleared after each iteration rather than
                ' accumulated. A complete block is sent back through ResoudMacro, whose final
                ' check raises it through GestionTABPROC; the returned text is dropped.
                If IsDatabaseSyntaxe(ResStr) Then
                    GestionDATABASE(ResStr)
                    ResStr = ""
                End If
                If IsTabProc(ResStr) Then
                    ResStr = ResoudMacro(ResStr)
                    ResStr = ""
                End If
                ' Reads the variable back, so a %LET in the body steers the loop. For example, in
                ' %FOR i = 1 %TO 3, setting &i to 10 makes j 10; Next then gives 11 and the loop
                ' ends.
                j = CSng(Replace(CStr(MacroVars.Item(VarName.ToUpper)), ".", ","))
            Next
            Boucle = ""
            ' After the loop the variable holds j's final value, one step past the last iteration:
            ' 4 for 1 %TO 3.
            AddMacVar(VarName, Replace(CStr(j), ",", "."))
            Return Saut
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Handles %WHILE cond ... %WEND. IsWhile takes the condition from the unexpanded statement and
    ''' EndWhile finds the matching %WEND by depth. The body is chosen as in GestionFOR. Scanning
    ''' resumes after %WEND.
    ''' </summary>
    Private Function GestionWHILE(ByVal i As Integer, ByVal StrTemp As String, ByVal Temp() As String, ByRef ResStr As String) As Integer
        Dim rc As Boolean
        Dim WhileCond As String
        Dim j, Saut As Integer
        Dim StAvant As String = ""
        Dim Boucle As String = ""
        WhileCond = ""
        rc = False
        IsWhile(StrTemp, StAvant, WhileCond, Temp, i)
        ResStr &= StAvant
        EndWhile(i, Saut, StAvant, Temp)
        If i + 1 < Saut Then
            For j = i + 1 To Saut - 1
                Boucle &= Temp(j) & ";"
            Next
        Else
            Boucle &= StAvant
        End If
        ' The condition is expanded and evaluated again before every iteration, so &variables
        ' changed by %LET in the body take effect. Only a false result, or an exception from a
        ' nested ResoudMacro such as the IsBreak check, ends the loop.
        Calc.Phrase = ResoudMacro(WhileCond)
        Calc.Calcule()
        Do While CBool(Calc.Resultat)
            ResStr &= ResoudMacro(Boucle)
            Calc.Phrase = ResoudMacro(WhileCond)
            Calc.Calcule()
        Loop
        Return Saut
    End Function

    ''' <summary>
    ''' The statement is already expanded, and the value is stored as text without evaluation: '%LET
    ''' X = 1+2' stores '1+2', and &amp;X later substitutes that text. Text before %LET is expanded
    ''' and output first.
    ''' </summary>
    Private Sub GestionLET(ByVal StrTemp As String, ByRef ResStr As String)
        Dim rc As Boolean = False
        Dim StAvantDeb, Valeur, VarName As String
        IsLet(StrTemp, StAvantDeb, VarName, Valeur, rc)
        If StAvantDeb <> Nothing Then
            ResStr &= SolveMac(StAvantDeb)
        End If
        If rc Then
            AddMacVar(VarName, Valeur)
        End If
    End Sub

    ''' <summary>
    ''' Logs the text after '%OUT ', prefixed with any text before %OUT; both parts pass through
    ''' SolveMac again.
    ''' </summary>
    Private Sub GestionOUT(ByVal StrTemp As String, ByRef ResStr As String)
        Dim rc As Boolean = False
        Dim OutCond, StAvantDeb As String
        IsOut(StrTemp, OutCond, StAvantDeb, rc)
        OutCond = SolveMac(OutCond)
        If StAvantDeb <> Nothing Then
            OutCond = SolveMac(StAvantDeb) & OutCond
        End If
        If rc Then
            onInfoLog(OutCond)
        End If
    End Sub

    ''' <summary>
    ''' Appends one plain statement, expanding Temp(i) itself with SolveMac. Every element except
    ''' the last gets ' ;'; the last element, the part after the final ';', gets only a trailing
    ''' space.
    ''' </summary>
    Private Sub GestionNORMALE(ByVal i As Integer, ByVal Str As String, ByRef St2 As String, ByVal Temp() As String, ByRef ResStr As String)
        If i <= UBound(Temp) - 1 Then
            If Str = Nothing Then
                If Temp(i) = "" Then
                    ResStr &= " ;"
                ElseIf Right(Temp(i), 1) <> Chr(252) Then
                    ResStr &= SolveMac(Temp(i)) & " ;"
                Else
                    ResStr &= SolveMac(Temp(i))
                End If
            ElseIf St2 <> Nothing Then
                ' TempoSt ends with Chr(252) only in the caller's split text; it is cleared once
                ' its last part is reached, and the same ' ;' is appended either way.
                If Mid(St2, Len(St2), 1) = Chr(252) Then
                    ResStr &= SolveMac(Temp(i)) & " ;"
                    St2 = ""
                Else
                    ResStr &= SolveMac(Temp(i)) & " ;"
                End If
            ElseIf i < UBound(Temp) Then
                ResStr &= SolveMac(Temp(i)) & " ;"
            End If
        Else
            ResStr &= SolveMac(Temp(i)) & " "
        End If
        ' Output that is only ';' is reset, so leading empty statements do not build up
        ' separators: an empty element gives ' ;', which trims to ';' and becomes "".
        If ResStr.Trim = ";" Then ResStr = ""
    End Sub

    ''' <summary>
    ''' When IsSyntInLog is set, the block is first logged one statement per line. The first and
    ''' last statements get one tab and the others two: 'TAB t; x; FINTAB;' splits into 4 parts, and
    ''' parts 0 and 2 get one tab. The block is then raised through Procedure and the flag is set
    ''' again.
    ''' </summary>
    Private Sub GestionTABPROC(ByRef ResStr As String)
        If IsSyntInLog Then
            IsSyntInLog = False
            Dim Tabul As String
            Dim Lignes() As String = ResStr.Split(";")
            Dim i As Integer
            onInfoLog("NOTE:" & vbTab & "Exécution de la syntaxe suivante")
            For i = 0 To Lignes.Length - 2
                If i = 0 Or i = UBound(Lignes) - 1 Then
                    Tabul = vbTab
                Else
                    Tabul = vbTab & vbTab
                End If
                onInfoLog(Tabul & Trim(Lignes(i)) & " ;")
            Next
        End If
        onProcedure(MyCodeFonctions.NettoyeCode(ResStr.Trim))
        ResStr = ""
        IsSyntInLog = True
    End Sub

    ''' <summary>
    ''' RemoveBlanks runs before raising, and the event receives DB as it now stands: for USE,
    ''' IsDatabaseSyntaxe has already selected the new database. FINDATABASE and 'DATABASE ;' are
    ''' consumed silently, and ResStr is cleared in every case.
    ''' </summary>
    Private Sub GestionDATABASE(ByRef ResStr As String)
        If Not ResStr.Trim.ToUpper.StartsWith("FINDATABASE") And Not ResStr.Trim.ToUpper.StartsWith("DATABASE ;") Then
            ResStr = RemoveBlanks(ResStr)
            onDatabase(DB, MyCodeFonctions.NettoyeCode(ResStr.Trim))
        End If
        ResStr = ""
        IsSyntInLog = True
    End Sub

    Sub GestionCloseCursor(ByRef ResStr As String)
        ' The cursor name is the third space-separated word, upper-cased, as in 'CLOSE CURSOR c';
        ' IsCloseCursor has ensured that it exists. An unknown name is ignored without a message.
        Dim Tab() As String = ResStr.ToUpper.Split(" ")
        Dim Cursor As String = Tab(2)
        If mCursor.CursorExiste(Cursor) Then
            mCursor.Remove(Cursor)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Fermeture du curseur " & Cursor)
        End If
    End Sub
    ''' <summary>
    ''' Collects the statements after 'WHILE CURSOR c' up to the 'WEND CURSOR c' that names the same
    ''' cursor, then expands them repeatedly while the cursor's Found is true. Nothing in the loop
    ''' itself moves the cursor; FETCH statements in the body go through GestionFetchCursor. Returns
    ''' the WEND index.
    ''' </summary>
    Function GestionWhileCursor(ByVal i As Integer, ByVal StrTemp As String, ByVal Tab() As String, ByRef ResStr As String) As Integer
        Dim Tab1() As String = StrTemp.ToUpper.Split(" ")
        Dim Cursor As String = Tab1(2)
        Dim Saut As Integer = i

        If mCursor.CursorExiste(Cursor) Then
            Dim mycurs As MyCursor = mCursor(Cursor)
            Dim DebutBoucle As String = ""
            For j As Integer = i + 1 To Tab.Length - 1

                If IsWendCursor(Tab(j)) Then
                    Dim Tab2() As String = Tab(j).ToUpper.Split(" ")
                    Dim Curs As String = Tab2(2)
                    If Curs = Cursor Then
                        Saut = j
                        Exit For
                    End If
                End If

                DebutBoucle &= Tab(j) & ";"
            Next

            ' Saut still equal to i means no matching WEND was found; the body then never runs as
            ' a loop, and the statements after i are processed once, in order.
            If Saut > i Then
                Do While mycurs.Found
                    ' The body's text result is discarded; only its events and variable changes
                    ' matter.
                    ResoudMacro(DebutBoucle)
                Loop
            End If
            ResStr = ""
        Else
            ResStr = ""
            ' An unknown cursor is logged, not thrown, and i is returned.
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Le curseur " & Cursor & " n'existe pas.")
        End If

        Return Saut
    End Function
    ''' <summary>
    ''' 'FETCH CURSOR c INTO a,b' stores field k of the next record into the k-th name, matched by
    ''' position. Columns that the cursor table types as numeric get ',' replaced by '.'. Nothing is
    ''' stored when there is no record or when the name count differs from the field count.
    ''' </summary>
    Sub GestionFetchCursor(ByRef ResStr As String)
        Dim Tab1() As String = ResStr.ToUpper.Split(" ")
        Dim Cursor As String = Tab1(2)
        If mCursor.CursorExiste(Cursor) Then
            Dim mycurs As MyCursor = mCursor(Cursor)
            Dim Enreg() As String = mycurs.Fetch
            If Not Enreg Is Nothing Then
                Dim tVars As MyVariables = mycurs.Ta.mVariables
                Dim PartDroite As String = GetStringAfterWord(ResStr, "INTO")
                Dim Tab() As String = PartDroite.Split(",")
                If Tab.Length = Enreg.Length Then
                    For i As Integer = 0 To Tab.Length - 1

                        Dim Vari As MyVariable = tVars(i)

                        If MyVariable.IsTypeNumeric(Vari.mType) Then
                            AddMacVar(Tab(i), Enreg(i).Replace(",", "."))
                        Else
                            AddMacVar(Tab(i), Enreg(i))
                        End If
                    Next
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs the query after 'AS' through a ClasseProcDATABASE bound to DB, then copies the result
    ''' table's file to a fresh temporary file. The copy is made before DB.ClearTemporaryTables is
    ''' called, and the new cursor reads from that copy under its upper-cased name. A query that
    ''' returns Nothing opens no cursor.
    ''' </summary>
    Sub GestionOpenCursor(ByRef ResStr As String)
        If DB Is Nothing Then
            'Erreur une base doit être sélectionner
            RaiseEvent InfoLog("ERREUR:" & vbTab & "Aucune base de données n'est sélectionnée")
            ResStr = ""
            Exit Sub
        End If
        Dim Tab1() As String = ResStr.ToUpper.Split(" ")
        Dim Cursor As String = Tab1(2)
        Dim ReqCursor As String = GetStringAfterWord(ResStr, "AS")
        Dim cp As New ClasseProcDATABASE
        cp.Database = DB
        AddHandler cp.InfoLog, AddressOf onInfoLog
        AddHandler cp.Compile, AddressOf onCompile
        Dim ta As MyDatabaseTable = cp.ExecuteQueury(ReqCursor)
        If Not ta Is Nothing Then
            'we create a file temp
            Dim fic As String = Config.Fonctions.GetFreeFile("TEMP", "_Cursor", ".selrazo")
            IO.File.Copy(ta.Table.Fichier, fic, True)
            DB.ClearTemporaryTables()
            Dim TableCursor As New MyTable
            TableCursor.Fichier = fic
            Dim cursor1 As New MyCursor(DB, Cursor, TableCursor)
            mCursor.Add(Cursor, cursor1)
            RaiseEvent InfoLog("NOTE:" & vbTab & "Ouveture du curseur " & Cursor)
        End If
        ResStr = ""
    End Sub
    ''' <summary>
    ''' Replaces each %INPUTBOX(prompt) with the text typed into a modal InputBox. An empty answer,
    ''' which is also what Cancel returns, removes the call from the text.
    ''' </summary>
    Function GestionINPUTBOX(ByVal St As String) As String

        ' Replacement happens only when i > 1, so the call must start after the first two
        ' characters of the statement.
        Do While St.ToUpper.IndexOf("%INPUTBOX(") > 0
            Dim i As Integer = St.ToUpper.IndexOf("%INPUTBOX(")
            Dim Debut As Integer = i + 10
            Dim Fin As Integer = FermePar(St, Debut)
            Dim SousSt As String = InputBox(Mid(St, Debut + 1, Fin - Debut - 2), "Saisie d'une Macro Variable")
            If i > 1 Then
                If SousSt <> Nothing Then
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & SousSt & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i) & SousSt
                    End If
                Else
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i)
                    End If
                End If
            End If
        Loop

        Return St

    End Function

    ''' <summary>
    ''' Same replacement loop as GestionINPUTBOX, with the value computed by GestionNOBSNiveau2.
    ''' </summary>
    Function GestionNOBS(ByVal St As String) As String
        Do While St.ToUpper.IndexOf("%NOBS(") > 0
            Dim i As Integer = St.ToUpper.IndexOf("%NOBS(")
            Dim Debut As Integer = i + 6
            Dim Fin As Integer = FermePar(St, Debut)
            Dim SousSt As String = GestionNOBSNiveau2(St.Substring(Debut, Fin - Debut - 2))
            If i > 1 Then
                If SousSt <> Nothing Then
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & SousSt & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i) & SousSt
                    End If
                Else
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i)
                    End If
                End If
            End If
        Loop

        Return St
    End Function
    ''' <summary>
    ''' The argument is expanded and resolved by RenvoiFichier with '.selrazo' as the default
    ''' extension. The function returns the table's N as text, or 0, which converts to '0', when the
    ''' file does not exist.
    ''' </summary>
    Function GestionNOBSNiveau2(ByVal St As String) As String
        'Renvoi le nombre d'observations dans une table
        St = SolveMac(St)
        St = RenvoiFichier(St, ".selrazo").ToUpper
        If IO.File.Exists(SolveMac(St)) Then
            Dim t As New MyTable
            t.Fichier = St
            Return t.N.ToString
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Same replacement loop, with the value computed by GestionNVARSNiveau2.
    ''' </summary>
    Function GestionNVARS(ByVal St As String) As String
        Do While St.ToUpper.IndexOf("%NVARS(") > 0
            Dim i As Integer = St.ToUpper.IndexOf("%NVARS(")
            Dim Debut As Integer = i + 7
            Dim Fin As Integer = FermePar(St, Debut)
            Dim SousSt As String = GestionNVARSNiveau2(St.Substring(Debut, Fin - Debut - 2))
            If i > 1 Then
                If SousSt <> Nothing Then
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & SousSt & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i) & SousSt
                    End If
                Else
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i)
                    End If
                End If
            End If
        Loop

        Return St
    End Function
    ''' <summary>
    ''' Resolved like %NOBS(, but returns the table's P; a missing file gives '0'.
    ''' </summary>
    Function GestionNVARSNiveau2(ByVal St As String) As String
        'Renvoie le nombre de variables d'une table
        St = SolveMac(St)
        St = RenvoiFichier(St, ".selrazo").ToUpper
        If IO.File.Exists(SolveMac(St)) Then
            Dim t As New MyTable
            t.Fichier = St
            Return t.P.ToString
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' The argument must parse as an integer number of milliseconds. The pause is logged and
    ''' pending UI messages are processed before the thread sleeps; anything else is ignored.
    ''' </summary>
    Function GestionSLEEP(ByVal St As String) As String
        If St.ToUpper.IndexOf("%SLEEP(") > -1 Then
            Dim i As Integer = St.ToUpper.IndexOf("%SLEEP(")
            Dim Debut As Integer = i + 7
            Dim Fin As Integer = FermePar(St, Debut)
            If Fin > Debut + 2 Then
                Dim Tempo As String = St.Substring(Debut, Fin - Debut - 2)
                Dim Nb As Integer = 0
                If Integer.TryParse(Tempo, Nb) Then
                    RaiseEvent InfoLog("NOTE:" & vbTab & "Le traitement est en pause pour " & Nb.ToString & " millisecondes")
                    System.Windows.Forms.Application.DoEvents()
                    Threading.Thread.Sleep(Nb)
                End If

            End If
        End If
        Return St
    End Function

    ''' <summary>
    ''' Sets the shared flag; the next ResoudMacro call in any instance then throws the interruption
    ''' error.
    ''' </summary>
    Function GestionBREAK() As String
        IsBreak = True
    End Function

    ''' <summary>
    ''' Same replacement loop, with the name computed by GestionFREEFILENiveau2.
    ''' </summary>
    Function GestionFREEFILE(ByVal St As String) As String
        Do While St.ToUpper.IndexOf("%FREEFILE(") > 0
            Dim i As Integer = St.ToUpper.IndexOf("%FREEFILE(")
            Dim Debut As Integer = i + 10
            Dim Fin As Integer = FermePar(St, Debut)
            Dim SousSt As String = GestionFREEFILENiveau2(St.Substring(Debut, Fin - Debut - 2))
            If i > 1 Then
                If SousSt <> Nothing Then
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & SousSt & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i) & SousSt
                    End If
                Else
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i)
                    End If
                End If
            End If
        Loop

        Return St
    End Function


    ''' <summary>
    ''' Takes one to three comma-separated arguments, each expanded. A missing second or third
    ''' argument takes "_Temp" or ".selrazo", and more than three gives "".
    ''' </summary>
    Function GestionFREEFILENiveau2(ByVal St As String) As String
        ' Splitting on ',' ignores quotes, so an argument cannot itself contain a comma.
        Dim Tab() As String = St.Split(",")
        For i As Integer = 0 To Tab.Length - 1
            Tab(i) = SolveMac(Tab(i))
        Next

        If Tab.Length = 1 Then
            Return Get_Librairie_Dot_Nom_FromFile(Config.Fonctions.GetFreeFile(Tab(0), "_Temp", ".selrazo"))
        ElseIf Tab.Length = 2 Then
            Return Get_Librairie_Dot_Nom_FromFile(Config.Fonctions.GetFreeFile(Tab(0), Tab(1), ".selrazo"))
        ElseIf Tab.Length = 3 Then
            Return Get_Librairie_Dot_Nom_FromFile(Config.Fonctions.GetFreeFile(Tab(0), Tab(1), Tab(2)))
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Same replacement loop, with the test done by GestionEXISTENiveau2.
    ''' </summary>
    Function GestionEXISTE(ByVal St As String) As String
        Do While St.ToUpper.IndexOf("%EXISTE(") > 0
            Dim i As Integer = St.ToUpper.IndexOf("%EXISTE(")
            Dim Debut As Integer = i + 8
            Dim Fin As Integer = FermePar(St, Debut)
            Dim SousSt As String = GestionEXISTENiveau2(St.Substring(Debut, Fin - Debut - 2))
            If i > 1 Then
                If SousSt <> Nothing Then
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & SousSt & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i) & SousSt
                    End If
                Else
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i)
                    End If
                End If
            End If
        Loop

        Return St
    End Function

    ''' <summary>
    ''' Returns '1' or '0', not True or False, so the result can be compared in conditions such as
    ''' %IF %EXISTE(t)=1 %THEN. The path is passed through ResoudMacro before the test.
    ''' </summary>
    Function GestionEXISTENiveau2(ByVal St As String) As String
        'Renvoi True si le fichier existe
        St = SolveMac(St)
        St = RenvoiFichier(St, ".selrazo").ToUpper
        If IO.File.Exists(ResoudMacro(St)) Then
            Return "1"
        Else
            Return "0"
        End If
    End Function


    ''' <summary>
    ''' Same replacement loop, with the test done by GestionDIREXISTENiveau2.
    ''' </summary>
    Function GestionDIREXISTE(ByVal St As String) As String
        Do While St.ToUpper.IndexOf("%DIREXISTE(") > 0
            Dim i As Integer = St.ToUpper.IndexOf("%DIREXISTE(")
            Dim Debut As Integer = i + 11
            Dim Fin As Integer = FermePar(St, Debut)
            Dim SousSt As String = GestionDIREXISTENiveau2(St.Substring(Debut, Fin - Debut - 2))
            If i > 1 Then
                If SousSt <> Nothing Then
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & SousSt & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i) & SousSt
                    End If
                Else
                    If Fin < St.Length Then
                        St = St.Substring(0, i) & St.Substring(Fin)
                    Else
                        St = St.Substring(0, i)
                    End If
                End If
            End If
        Loop

        Return St
    End Function
    ''' <summary>
    ''' A name registered in CONFIG.GENERAL.Libs is replaced by its path; any other text is used as
    ''' the path itself. Returns '1' or '0'.
    ''' </summary>
    Function GestionDIREXISTENiveau2(ByVal St As String) As String
        'Renvoi True si le fichier existe
        St = SolveMac(St)
        If Déclarations.CONFIG.GENERAL.Libs.NomExist(St.ToUpper) Then
            St = Déclarations.CONFIG.GENERAL.Libs(St).ToUpper
        Else
            St = St.ToUpper
        End If
        If IO.Directory.Exists(St) Then
            Return "1"
        Else
            Return "0"
        End If
    End Function
    ''' <summary>
    ''' Only the first %DEQUOTE( is handled: its expanded argument replaces the call, and then every
    ''' single quote in the statement becomes a double quote. SolveMac later turns double quotes
    ''' back into single ones after ReplaceChaine. Deb and Fin are Short, so positions above 32767
    ''' overflow.
    ''' </summary>
    Function GestionDEQUOTE(ByVal St As String) As String
        Dim Deb, Fin As Short
        Dim St1, St2 As String
        'Recherche la première occurence 
        Deb = InStr(1, St.ToUpper, "%DEQUOTE(")
        If Deb > 0 Then
            If Deb > 1 Then St1 = Mid(St, 1, Deb - 1) Else St1 = ""
            Fin = FermePar(St, Deb + 9)
            St2 = SolveMac(Mid(St, Deb + 9, Fin - Deb - 10))
            St = St1 & St2 & Mid(St, Fin)
            St = Replace(St, "'", """")
        End If
        Return St
    End Function
    ''' <summary>
    ''' Replaces &amp;name with MacroVars values, trying key lengths from longest to shortest so
    ''' that &amp;AB is replaced before &amp;A can match its prefix. Matching uses the upper-cased
    ''' text because keys are stored upper-case. With no variables, the text, including any
    ''' '&amp;&amp;', is returned unchanged.
    ''' </summary>
    Private Function ResoudEtiquettes(ByVal St As String) As String
        Dim i, Deb As Short
        Dim ResStr As String = St
        'On commence par les étiquettes de longueur maximale
        If MacroVars.Count > 0 Then
            ' '&&' gives indirection. Given X='Y' and Y='5', '&&X' becomes '&' plus the resolved
            ' '&X', that is '&Y', which the loop below turns into '5'.
            Deb = InStr(1, ResStr, "&&")
            If Deb > 0 Then
                If Deb > 1 Then
                    ResStr = ResStr.Substring(0, Deb) & ResoudEtiquettes(ResStr.Substring(Deb))
                Else
                    ResStr = "&" & ResoudEtiquettes(ResStr.Substring(1))
                End If
                ResStr = ResStr.Replace("&&", "&")
            End If
            For i = MaxLongueur(MacroVars) To 1 Step -1
                Dim sEntry As DictionaryEntry
                For Each sEntry In MacroVars
                    If InStr(1, ResStr.ToUpper, "&" & sEntry.Key) > 0 And CStr(sEntry.Key).Length = i Then
                        If Len("&" & sEntry.Key) >= Len(sEntry.Value) Then
                            ResStr = ReplaceChaineCase(ResStr, "&" & sEntry.Key, sEntry.Value)
                        Else
                            ResStr = ReplaceChaineCase(ResStr, "&" & sEntry.Key, sEntry.Value)
                        End If
                    End If
                Next
            Next
        End If
        Return ResStr
    End Function
    'Recherche de la variable dont le nom à la plus grande longueur
    Private Function MaxLongueur(ByVal mVars As Hashtable) As Short
        ' Returns the longest key length, for example 3 for keys A, AB and ABC; ResoudEtiquettes
        ' calls it only when the table is not empty.
        Dim Longu As Short = 0
        Dim sEntry As DictionaryEntry
        For Each sEntry In mVars
            If CStr(sEntry.Key).Length > Longu Then Longu = CStr(sEntry.Key).Length
        Next
        Return Longu
    End Function

    ''' <summary>
    ''' Expands the first user macro call found from index xx. The chosen subroutine's arguments are
    ''' written into its parameters by AlimenteMacro, and a nested instance runs '%let p=value;' for
    ''' each parameter followed by the body. The trimmed result, without line breaks, replaces the
    ''' call in St.
    ''' </summary>
    Private Function GestionMACROFonction(ByVal St As String, ByVal xx As Short) As String
        Dim i, xy As Short
        Dim NextMacro As String
        Dim NomPrefixe As String
        Dim Reste As String
        Mac2 = New ClasseMacro
        AddHandler Mac2.InfoLog, AddressOf onInfoLog
        AddHandler Mac2.Procedure, AddressOf onProcedure
        AddHandler Mac2.Compile, AddressOf onCompile
        AddHandler Mac2.Database, AddressOf onDatabase

        Try
            For Each sEntry As KeyValuePair(Of String, MySubRoutine) In Déclarations.CONFIG.EDITEUR.FoncMacros
                'on regarde la position de la macro
                i = St.ToUpper.IndexOf("%" & sEntry.Value.NomDeLaSubroutine, xx) + 1
                'modif le 18/02/2010   Try Bug
                Try
                    NomPrefixe = St.ToUpper.Substring(i, sEntry.Value.NomDeLaSubroutine.Length + 1)
                Catch e As Exception
                    NomPrefixe = St.ToUpper.Substring(i)
                End Try

                ' If the statement contains %RESOLVE( after its first character, the first
                ' subroutine examined instead expands the text inside %RESOLVE(...) as a
                ' statement, and the result replaces the whole of St.
                If St.ToUpper.IndexOf("%RESOLVE(") > 0 Then
                    Reste = St.Substring(St.ToUpper.IndexOf("%RESOLVE(") + 9)
                    xy = FermePar(Reste, 1)
                    NextMacro = Mid(Reste, 1, xy - 2)
                    St = ""
                    St &= NextMacro & ";"
                    Mac2.syntaxe = St
                    St = Trim(Mac2.ResoudMacro(Nothing))
                    Exit For
                End If

                If NomPrefixe = sEntry.Value.NomDeLaSubroutine & "(" Then
                    Reste = St.Substring(i + sEntry.Value.NomDeLaSubroutine.Length)

                    ' xy counts the characters from the '%' through the closing ')': for 'a%F2()',
                    ' Reste is '()' and xy is 3, so the text kept after the call starts at 1 + 2 +
                    ' 3 = 6, which is nothing.
                    If Reste = "" Then
                        xy = 1
                    ElseIf Reste = "()" Then
                        xy = 3
                        'on a aucune variables
                        AlimenteMacro(Reste, sEntry.Value.Parametres, xy)
                    Else
                        xy = FermePar(Reste, 1)
                        AlimenteMacro(Reste, sEntry.Value.Parametres, xy)
                    End If

                    NextMacro = ""
                    'on injecte les valeurs par défaut s'elles existent
                    For Each MonParam As MyParam In sEntry.Value.Parametres
                        NextMacro &= "%let " & MonParam.Nom & "=" & MonParam.Value & ";"
                    Next
                    NextMacro &= sEntry.Value.CorpsDeLaSubroutine
                    Mac2.syntaxe = NextMacro
                    Reste = Mac2.ResoudMacro(Nothing)
                    ' Line breaks are removed so the result can sit inside a single statement.
                    If Reste <> Nothing Then Reste = Reste.Replace(vbCrLf, "").Trim Else Reste = ""
                    NextMacro = ""
                    xx = St.ToUpper.IndexOf("%" & sEntry.Value.NomDeLaSubroutine, xx)
                    If xx > 0 Then
                        St = St.Substring(0, xx) & Reste & St.Substring(xx + sEntry.Value.NomDeLaSubroutine.Length + xy)
                    Else
                        'Si xx = 0 cela signifie que c'est une expression %nom_macro( ( args1 ) )
                        'du coup IndexOf est a faux (tiens/on a pas vu à l'étape précedente)
                        St = Reste & St.Substring(xx + sEntry.Value.NomDeLaSubroutine.Length + xy)
                    End If
                    Exit For
                End If
            Next
        Catch e As Exception
            ' Any failure is rethrown as an unrecognised instruction naming the statement,
            ' including the too-many-parameters error from AlimenteMacro.
            Throw New InvalidCastException("ERREUR: " & St & ": Instruction non reconnue")
        End Try
        RemoveHandler Mac2.InfoLog, AddressOf onInfoLog
        RemoveHandler Mac2.Procedure, AddressOf onProcedure
        RemoveHandler Mac2.Compile, AddressOf onCompile
        RemoveHandler Mac2.Database, AddressOf onDatabase
        Return St
    End Function

    ''' <summary>
    ''' Evaluates each %F(expr) with Calc and splices the result in, from left to right, until no
    ''' %F( remains. Any exception stops the work silently and returns St as far as it got, with the
    ''' failing %F( still in place.
    ''' </summary>
    Private Function GestionF(ByVal St As String) As String
        Dim i, k, m As Short
        Dim StEval As String
        Try
            Do While InStr(1, St.ToUpper, "%F(") > 0
                m = 1
                ' Doubled quotes collapse first; the three rewrites below then restore an empty
                ' quoted argument: f('') becomes f(') here and f('') again in StEval.
                St = Replace(St, "''", "'")
                i = InStr(1, St.ToUpper, "%F(") + 3
                StEval = ""
                ' The expression runs to the ')' that balances the '(' after %F, counting nested
                ' parentheses but ignoring quotes: for 'x=%F(1+(2))y', StEval is '1+(2)' and i
                ' ends just past the last ')'.
                Do While m > 0 And i <= Len(St)
                    If Mid(St, i, 1) = ")" Then
                        m -= 1
                    ElseIf Mid(St, i, 1) = "(" Then
                        m += 1
                    End If
                    If m > 0 Then StEval &= Mid(St, i, 1)
                    i += 1
                Loop

                StEval = MyEditeurFonctions.ReplaceChaine(StEval, "(')", "('')")
                StEval = MyEditeurFonctions.ReplaceChaine(StEval, "(',", "('',")
                StEval = MyEditeurFonctions.ReplaceChaine(StEval, ",')", ",'')")

                Calc.Phrase = StEval.Replace(vbCr, "").Replace(vbLf, "")

                Calc.Calcule()
                Dim res As String = Calc.Resultat
                ' Numeric results get ',' replaced by '.', so a culture-formatted '2,5' is stored
                ' as '2.5'.
                If MyVariable.IsTypeNumeric(MyVariable.GetTypeVariable(Calc.RenvoiType)) Then
                    res = MyCodeFonctions.ReplaceChaine(res, ",", ".")
                End If
                k = InStr(1, St.ToUpper, "%F(")
                If k > 1 Then
                    St = Mid(St, 1, k - 1) & res & Mid(St, i)
                Else
                    St = res & Mid(St, i)
                End If
            Loop
        Catch e As Exception
        End Try
        Return St
    End Function
    'Renvoi la liste des macros compilées
    Public Function ListeMacro() As String
        ' One line per compiled subroutine, showing its ToString indented by 20 spaces.
        Dim St As String = ""
        For Each sEntry As KeyValuePair(Of String, MySubRoutine) In Déclarations.CONFIG.EDITEUR.FoncMacros
            St &= Space(20) & sEntry.Value.ToString
            St &= vbCrLf
        Next
        Return St
    End Function
    'Renvoi la liste des variables macros
    Public Function ListeVar() As String
        ' One 'NAME = value' line per variable, in Hashtable order, which is not sorted.
        Dim St As String = ""
        Dim sEntry As DictionaryEntry
        For Each sEntry In MacroVars  'recupere la valeur
            St += Space(20) & sEntry.Key & " = " & sEntry.Value & vbCrLf
        Next
        Return St
    End Function

    'Renvoi la syntaxe d'une macro donnée
    Public Function SyntMacro(ByVal Nom As String) As String
        ' The name is upper-cased to match the stored names, and the body is listed one statement
        ' per line with its ';' restored. Only the empty part after the last ';' is dropped:
        ' 'a;b;' gives two lines. An unknown name gives "".
        Dim TempSt() As String
        Dim i As Integer
        Dim St As String = ""
        For Each sEntry As KeyValuePair(Of String, MySubRoutine) In Déclarations.CONFIG.EDITEUR.FoncMacros
            If sEntry.Value.NomDeLaSubroutine = Nom.ToUpper Then
                TempSt = Split(sEntry.Value.CorpsDeLaSubroutine, ";")
                For i = 0 To UBound(TempSt)
                    If TempSt(i) <> "" Or (TempSt(i) = "" And i < UBound(TempSt)) Then
                        St &= Space(20) & TempSt(i) & ";" & vbCrLf
                    End If
                Next
                St &= ""
                Exit For
            End If
        Next
        Return St
    End Function
    ''' <summary>
    ''' Keys are upper-cased and values converted to text and trimmed, so &amp;x and &amp;X are the
    ''' same variable and ' 5 ' is stored as '5'. An existing key is overwritten.
    ''' </summary>
    Sub AddMacVar(ByVal MacName As String, ByVal MacVal As Object)
        If MacroVars.Contains(MacName.ToUpper) Then
            MacroVars.Item(MacName.ToUpper) = CStr(MacVal).Trim
        Else
            MacroVars.Add(MacName.ToUpper, CStr(MacVal).Trim)
        End If
    End Sub
    ''' <summary>
    ''' Appends to an existing value after a comma, so A='1' followed by 2 gives '1,2'. A new key
    ''' stores MacVal as given, neither trimmed nor converted.
    ''' </summary>
    Sub AddToMacVar(ByVal MacName As String, ByVal MacVal As Object)
        If MacroVars.Contains(MacName.ToUpper) Then
            MacroVars.Item(MacName.ToUpper) = CStr(MacroVars.Item(MacName.ToUpper)) & "," & CStr(MacVal)
        Else
            MacroVars.Add(MacName.ToUpper, MacVal)
        End If
    End Sub

    Sub AddToMacVar(ByVal MacName As String, ByVal MacVal As Object, ByVal Separateur As String)
        ' Blank values are ignored. An empty existing value is replaced rather than prefixed with
        ' the separator, so adding 'x' and then 'y' with ' ' gives 'x y'.
        If CStr(MacVal).Trim <> "" Then
            If MacroVars.Contains(MacName.ToUpper) Then
                If CStr(MacroVars.Item(MacName.ToUpper)) = "" Then
                    MacroVars.Item(MacName.ToUpper) = CStr(MacVal).Trim
                Else
                    MacroVars.Item(MacName.ToUpper) = CStr(MacroVars.Item(MacName.ToUpper)) & Separateur & CStr(MacVal).Trim
                End If
            Else
                MacroVars.Add(MacName.ToUpper, CStr(MacVal).Trim)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits the argument list after the first '(' into top-level comma-separated values and
    ''' writes them, in order, into the parameters' Value. Nested parentheses and quoted text are
    ''' copied whole, so '(1,'a,b',(2,3))' gives '1', "'a,b'" and '(2,3)'. The value before the
    ''' closing ')' goes to parameter apar, which must exist, or the too-many-parameters error is
    ''' thrown.
    ''' </summary>
    Sub AlimenteMacro(ByVal St As String, ByVal TParm As MyParams, ByVal fin As Integer)
        'Modif le 18/04/2011 Bug si macro %aaaa() avec un argument vide, la macro était non reconnue
        Dim i As Integer
        Dim StPar As String
        Dim epar, apar As Integer
        i = InStr(1, St, "(") + 1
        epar = 1
        StPar = ""
        apar = 0
        Do While epar > 0 And i <= Len(St)
            If Mid(St, i, 1) = ")" Then
                epar -= 1
                If epar = 0 Then
                    If apar < TParm.Count Then
                        TParm.Item(apar).Value = StPar
                    Else
                        Throw New InvalidCastException("ERREUR:" & vbTab & "Trop de paramètres dans l'appel de la macro :" & St)
                    End If
                    fin = i
                    Exit Do
                Else
                    StPar &= ")"
                End If
            ElseIf Mid(St, i, 1) = "(" Then
                epar += 1
                StPar &= "("
            ElseIf Mid(St, i, 1) = "'" Then
                StPar &= "'"
                i += 1
                Do While Mid(St, i, 1) <> "'" And i <= Len(St)
                    StPar &= Mid(St, i, 1)
                    i += 1
                Loop
                StPar &= "'"
            ElseIf Mid(St, i, 1) = """" Then
                StPar &= """"
                i += 1
                Do While Mid(St, i, 1) <> """" And i <= Len(St)
                    StPar &= Mid(St, i, 1)
                    i += 1
                Loop
                StPar &= """"
            ElseIf Mid(St, i, 1) = "," And epar = 1 Then
                If apar > TParm.Count Then
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Trop de paramètres")
                Else
                    TParm.Item(apar).Value = StPar
                End If
                StPar = ""
                apar += 1
            Else
                StPar &= Mid(St, i, 1)
            End If
            i += 1
        Loop
    End Sub

    ''' <summary>
    ''' Decides whether the accumulated text is a block ready for GestionTABPROC. Line breaks are
    ''' removed, the text is split on ';', and the first word chooses the rule. TAB, MATRIX,
    ''' DATABASE and PROC need the part before the final ';' to be their FIN word, while LIB and
    ''' JOURNAL are ready at once. Example: 'PROC X; a; FINPROC ;' gives temp(2) = 'FINPROC'.
    ''' </summary>
    Private Function IsTabProc(ByVal Proc As String) As Boolean
        If Proc = "" Then Return False
        Dim temp() As String = Proc.Replace(vbLf, "").Replace(vbCr, "").ToUpper.Split(";")
        Dim temp1() As String
        ' Text without any ';' is never a complete block.
        If UBound(temp) = 0 Then Return False
        temp1 = temp(0).Trim.Split(" ")
        Select Case temp1(0)
            Case "TAB"
                If Trim(temp(UBound(temp) - 1)) = "FINTAB" Then
                    Return True
                End If
            Case "LIB"
                Return True
            Case "JOURNAL"
                Return True
            Case "MATRIX"
                If Trim(temp(UBound(temp) - 1)) = "FINMATRIX" Then
                    Return True
                End If
            Case "DATABASE"
                If temp1.Length > 1 Then
                    ' The DATABASE or PROC name is checked on the block's first statement, so an
                    ' unknown name fails immediately rather than at the FIN word.
                    If Not Declarations.DataBases.DatabaseExiste(temp1(1)) Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "PROBLEME DE COMPILATION: La base de données " & UCase(temp1(1)) & " n'existe pas")
                    End If
                End If
                If Trim(temp(UBound(temp) - 1)) = "FINDATABASE" Then
                    Return True
                End If
            Case "PROC"
                If temp1.Length > 1 Then
                    If Not Déclarations.CONFIG.GENERAL.mProcs.ProcExist(temp1(1)) Then
                        Throw New InvalidCastException("ERREUR:" & vbTab & "PROBLEME DE COMPILATION: La procédure " & UCase(temp1(1)) & " n'existe pas")
                    End If
                End If
                If Trim(temp(UBound(temp) - 1)) = "FINPROC" Then
                    Return True
                End If
            Case Else

        End Select
        Return False
    End Function

    ''' <summary>
    ''' True when the first % at or after Index starts a keyword or built-in handled elsewhere, so
    ''' SolveMac leaves it in place; False means a user macro call. Keywords listed with a trailing
    ''' space, such as '%LET ' or '%BREAK ', match only when a space follows them. Positions are
    ''' Short, so they overflow above 32767.
    ''' </summary>
    Private Function IsMacroLangage(ByVal Index As Short, ByVal St As String) As Boolean
        Dim i As Short = St.IndexOf("%", Index)
        'On regarde si c'est une macro code
        If St.ToUpper.IndexOf("%F(", Index) = i Or _
           St.ToUpper.IndexOf("%IF ", Index) = i Or _
           St.ToUpper.IndexOf("%THEN", Index) = i Or _
           St.ToUpper.IndexOf("%ELSEIF ", Index) = i Or _
           St.ToUpper.IndexOf("%ELSE", Index) = i Or _
           St.ToUpper.IndexOf("%ENDIF", Index) = i Or _
           St.ToUpper.IndexOf("%FOR ", Index) = i Or _
           St.ToUpper.IndexOf("%TO ", Index) = i Or _
           St.ToUpper.IndexOf("%NEXT", Index) = i Or _
           St.ToUpper.IndexOf("%WHILE ", Index) = i Or _
           St.ToUpper.IndexOf("%WEND", Index) = i Or _
           St.ToUpper.IndexOf("%SUB ", Index) = i Or _
           St.ToUpper.IndexOf("%FINSUB", Index) = i Or _
           St.ToUpper.IndexOf("%LET ", Index) = i Or _
           St.ToUpper.IndexOf("%INCLU(", Index) = i Or _
           St.ToUpper.IndexOf("%INPUTBOX(", Index) = i Or _
           St.ToUpper.IndexOf("%OUT ", Index) = i Or _
           St.ToUpper.IndexOf("%NOBS(", Index) = i Or _
           St.ToUpper.IndexOf("%EXISTE(", Index) = i Or _
           St.ToUpper.IndexOf("%DIREXISTE(", Index) = i Or _
           St.ToUpper.IndexOf("%NVARS(", Index) = i Or _
           St.ToUpper.IndexOf("%FREEFILE(", Index) = i Or _
           St.ToUpper.IndexOf("%SLEEP(", Index) = i Or _
           St.ToUpper.IndexOf("%BREAK ", Index) = i Or _
           St.ToUpper.IndexOf("%STEP ", Index) = i _
        Then
            'Ce n'est pas une macro fonction
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Parses '%SUB name(p1, p2)'. The name lies between '%SUB ' and the first '(' and runs to the
    ''' end when there is none. The parameters are the upper-cased, trimmed parts up to the first
    ''' ')'. The body collects each following statement with ';' until one contains %FINSUB, plus
    ''' any text before it, and fin gets that index.
    ''' </summary>
    Private Sub IsSub(ByVal i As Integer, ByRef St As String, ByRef StMac As String, ByRef NomMac As String, ByRef TParm As List(Of String), ByRef fin As Integer, ByRef Temp() As String)
        Dim Deb, j, k As Integer
        Dim Parm As String
        Dim TParmTemp() As String

        Deb = InStr(1, St.ToUpper, "%SUB ")
        j = InStr(1, St, "(")
        k = InStr(1, St, ")")
        If j = 0 Then
            NomMac = UCase(Trim(Mid(St, Deb + 4, Len(St))))
        Else
            ' Example: for '%SUB ADD(a, b)', Deb is 1 and j is 9, so Mid takes 4 characters from
            ' position 5, ' ADD', which gives the name ADD and the parameters A and B.
            NomMac = UCase(Trim(Mid(St, Deb + 4, j - Deb - 4)))
            Parm = Mid(St, j + 1, k - j - 1)
            TParmTemp = Split(UCase(Parm), ",")
            For k = 0 To TParmTemp.Length - 1
                TParm.Add(Trim(TParmTemp(k)))
            Next
        End If

        j = i + 1
        Do While InStr(1, Temp(j).ToUpper, "%FINSUB") = 0 And j <= UBound(Temp)
            StMac &= Temp(j) & ";"
            j += 1
        Loop
        If InStr(1, Temp(j).ToUpper, "%FINSUB") > 1 Then
            StMac &= Mid(Temp(j), 1, InStr(1, Temp(j).ToUpper, "%FINSUB") - 1)
        ElseIf InStr(1, Temp(j).ToUpper, "%FINSUB") = 0 Then
            Throw New InvalidCastException("ERREUR: La Macro " & NomMac & " n'a pas été compilée, il manque un %FINSUB")
        End If
        fin = j
    End Sub

    ''' <summary>
    ''' The upper-cased text from %FOR is split on single spaces, so it must read '%FOR var = start
    ''' %TO end' with an optional '%STEP step'. There must be one space between tokens and none
    ''' inside the expressions. Example: '%FOR I = 1 %TO 10 %STEP 2' gives 8 tokens; tokens 3, 5 and
    ''' 7 are evaluated.
    ''' </summary>
    Private Sub IsFor(ByVal St As String, ByRef St1 As String, ByRef ForCond As String, ByRef VarName As String, _
    ByRef deb As Single, ByRef fin As Single, ByRef pas As Single, ByRef rc As Boolean)
        Dim i, j As Integer
        Dim Temp() As String

        i = InStr(1, UCase(St), "%FOR ")
        j = InStr(1, UCase(St), "%TO ")

        If i > 0 And j > 0 Then
            If i > 1 Then St1 = Mid(St, 1, i - 1)
            ForCond = Mid(UCase(St), i, Len(St))
            Temp = Split(ForCond, " ")
            ' A wrong token 4 or token 2, or a token 6 other than %STEP in the 8-token form, jumps
            ' to err and throws the %FOR syntax error.
            If Temp(4) = "%TO" And Temp(2) = "=" Then
                VarName = UCase(Temp(1))
                Calc.Phrase = Temp(3)
                Calc.Calcule()
                deb = Calc.Resultat
                Calc.Phrase = Temp(5)
                Calc.Calcule()
                fin = Calc.Resultat

                If UBound(Temp) = 7 Then
                    If Temp(6) <> "%STEP" Then GoTo err
                    Calc.Phrase = Temp(7)
                    Calc.Calcule()
                    pas = Calc.Resultat
                End If

                rc = True
            Else
                GoTo err
            End If
        ElseIf i > 0 And j = 0 Then
            GoTo err
        End If
        Exit Sub
err:
        Throw New InvalidCastException("ERREUR: Problème de syntaxe dans la boucle %FOR")
    End Sub
    'Recherche la fin d'une boucle %for
    Private Sub EndFor(ByVal i As Integer, ByRef Saut As Integer, ByRef St As String, ByRef Temp() As String)
        ' Nesting count: a statement containing '%FOR ' opens a level and one containing %NEXT
        ' closes one, and a statement with both counts only as an opening. Saut keeps the caller's
        ' 0 when no %NEXT matches.
        Dim j, m As Integer

        m = 1 : j = i + 1
        Do While m > 0 And j <= UBound(Temp)
            If InStr(1, UCase(Temp(j)), "%FOR ") > 0 Then
                m += 1
            ElseIf InStr(1, UCase(Temp(j)), "%NEXT") > 0 Then
                m -= 1
            End If
            If m = 0 Then
                Saut = j
                If InStr(1, UCase(Temp(j)), "%NEXT") > 1 Then
                    St = Mid(Temp(j), 1, InStr(1, UCase(Temp(j)), "%NEXT") - 1)
                    Exit Do
                Else
                    Exit Do
                End If
            End If
            j += 1
        Loop
    End Sub

    Private Sub IsWhile(ByVal St As String, ByRef StAvantDeb As String, ByRef WhileCond As String, _
        ByRef Temp() As String, ByRef j As Integer)
        ' The text before %WHILE comes from the expanded St, but the condition is taken from the
        ' raw Temp(j), so its &variables stay unresolved and are substituted afresh at each
        ' evaluation in GestionWHILE.
        Dim i As Integer
        i = InStr(1, UCase(St), "%WHILE ")
        If i > 1 Then StAvantDeb = Mid(St, 1, i - 1)
        i = InStr(1, UCase(Temp(j)), "%WHILE ")
        WhileCond = Mid(Temp(j), i + 7, Len(Temp(j)))
    End Sub
    Private Sub EndWhile(ByVal i As Integer, ByRef Saut As Integer, ByRef StAvantFin As String, _
        ByRef Temp() As String)
        ' Same depth counting as EndFor, pairing '%WHILE ' with %WEND; StAvantFin receives the
        ' text before %WEND.
        Dim j, m As Integer

        m = 1 : j = i + 1
        Do While m > 0 And j <= UBound(Temp)
            If InStr(1, UCase(Temp(j)), "%WHILE ") > 0 Then
                m += 1
            ElseIf InStr(1, UCase(Temp(j)), "%WEND") > 0 Then
                m -= 1
            End If
            If m = 0 Then
                Saut = j
                If InStr(1, UCase(Temp(j)), "%WEND") > 1 Then
                    StAvantFin = Mid(Temp(j), 1, InStr(1, UCase(Temp(j)), "%WEND") - 1)
                    Exit Do
                Else
                    Exit Do
                End If
            End If
            j += 1
        Loop
    End Sub

    Private Sub IsLet(ByVal St As String, ByRef StAvantDeb As String, ByRef VarName As String, _
    ByRef deb As String, ByRef rc As Boolean)
        ' The parts after the first '=' are rejoined, so the value may contain '=': '%LET A = x=y'
        ' splits into 'A ', ' x' and 'y', and stores 'x=y'. Each of those parts is left-trimmed.
        ' Without any '=', the %LET syntax error is thrown.
        Dim i, j As Integer
        Dim St1 As String
        Dim Temp() As String

        StAvantDeb = ""
        i = InStr(1, UCase(St), "%LET ")
        If i > 0 Then
            If i > 1 Then StAvantDeb = Mid(St, 1, i - 1)
            St1 = Mid(St, i + 4, Len(St))
            Temp = Split(Trim(St1), "=")
            If UBound(Temp) > 0 Then
                VarName = Trim(UCase(Temp(0)))
                deb = ""
                For j = 1 To UBound(Temp)
                    deb &= LTrim(Temp(j)) & "="
                Next
                deb = Mid(deb, 1, Len(deb) - 1)
                rc = True
                Exit Sub
            End If
        ElseIf i <= 0 Then
            Exit Sub
        End If

        Throw New InvalidCastException("ERREUR: Problème de syntaxe dans l'affectation %LET")
    End Sub

    Private Sub IsOut(ByVal St As String, ByRef OutCond As String, ByRef StAvantDeb As String, ByRef rc As Boolean)
        ' Everything after '%OUT ' is the message; a statement without %OUT throws the %OUT syntax
        ' error.
        Dim i As Integer
        StAvantDeb = ""
        i = InStr(1, UCase(St), "%OUT ")
        If i > 0 Then
            If i > 1 Then StAvantDeb = Mid(St, 1, i - 1)
            OutCond = Mid(St, i + 5, Len(St))
            rc = True
        Else
            Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de syntaxe dans la fonction %OUT")
        End If
    End Sub

    Private Sub IsIf(ByVal St As String, ByRef St1 As String, ByRef SuiteStr As String, ByRef Boo As Boolean, ByRef rc As Boolean)
        ' The condition is the upper-cased text between '%IF ' (or '%ELSEIF ') and %THEN, so
        ' string literals are compared in upper case. SuiteStr starts 6 characters after %THEN:
        ' for '%IF 1=1 %THEN x', k is 9, the condition is '1=1 ' and SuiteStr is 'x'. A %IF
        ' without %THEN throws.
        Dim i, j, k As Integer
        Dim StCond As String

        i = InStr(1, UCase(St), "%IF ")
        j = InStr(1, UCase(St), "%ELSEIF ")
        k = InStr(1, UCase(St), "%THEN")

        If (i > 0 Or j > 0) And k > 0 Then
            If i > 1 Or j > 1 Then
                If i > 0 Then St1 = Mid(St, 1, i - 1)
                If j > 0 Then St1 = Mid(St, 1, j - 1)
            End If
            'Case %if %f(moof)= yes %then
            If i > 0 Then StCond = Mid(UCase(St), i + 4, k - i - 4)
            If j > 0 Then StCond = Mid(UCase(St), j + 8, k - j - 8)
            Calc.Phrase = StCond
            Calc.Calcule()
            Boo = Calc.Resultat
            SuiteStr = Mid(St, k + 6, Len(St))
            rc = True
        ElseIf (i > 0 Or j > 0) And k = 0 Then
            Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de syntaxe dans la clause %IF")
        End If

    End Sub

    'Recherche l'instruction %endif correspondant à %if (Saut = %Else ou %endif)
    Private Sub IfEnd(ByVal i As Integer, ByRef Saut As Integer, ByRef fin As Integer, ByRef StFin As String, ByRef StSaut As String, ByRef Temp() As String)
        ' Depth counting as in EndFor, pairing '%IF ' with %ENDIF. It also records the first %ELSE
        ' or %ELSEIF found at depth 1 as Saut, with the text before it as StSaut. At the matching
        ' %ENDIF, fin is set, Saut falls back to fin, and StFin gets the text before %ENDIF. Both
        ' stay 0 when nothing matches.
        Dim j, m As Integer

        m = 1 : j = i + 1
        fin = 0 : Saut = 0
        Do While m > 0 And j <= UBound(Temp)
            If InStr(1, UCase(Temp(j)), "%IF ") > 0 Then
                m += 1
            ElseIf InStr(1, UCase(Temp(j)), "%ENDIF") > 0 Then
                m -= 1
            End If
            If m = 1 Then
                If InStr(1, UCase(Temp(j)), "%ELSE") > 0 And Saut = 0 Then
                    Saut = j
                    StSaut = Mid(Temp(j), 1, InStr(1, UCase(Temp(j)), "%ELSE") - 1)
                ElseIf InStr(1, UCase(Temp(j)), "%ELSEIF ") > 0 And Saut = 0 Then
                    Saut = j
                    StSaut = Mid(Temp(j), 1, InStr(1, UCase(Temp(j)), "%ELSEIF ") - 1)
                End If
            End If
            If m = 0 Then
                fin = j
                If Saut = 0 Then Saut = fin
                If InStr(1, UCase(Temp(j)), "%ENDIF") > 1 Then
                    StFin = Mid(Temp(j), 1, InStr(1, UCase(Temp(j)), "%ENDIF") - 1)
                    If Saut = fin Then StSaut = StFin
                    Exit Do
                Else
                    Exit Do
                End If
            End If
            j += 1
        Loop
    End Sub


    Public Sub IsEtiquette()
        ' A trimmed statement such as '%FIN:' stores 'FIN', upper-cased. Statements of two
        ' characters or fewer, and any statement not both starting with % and ending with ':',
        ' leave their slot empty.
        Dim i As Integer
        For i = 0 To UBound(Synt)
            TEtiqNom(i) = ""
            If Right(Trim(Synt(i)), 1) = ":" And Left(Trim(Synt(i)), 1) = "%" Then
                If Len(Synt(i)) > 2 Then
                    TEtiqNom(i) = UCase(Mid(Synt(i), 2, Len(Synt(i)) - 2))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Accepts 'USE name' or 'DATABASE name', with an optional third word. A registered upper-cased
    ''' name becomes DB; an unknown name leaves DB as it was.
    ''' </summary>
    Private Sub GestionUSE(ByVal St As String)
        'Vérifie si la base de données existe
        Dim Temp() As String = St.Split(" ")
        If Temp.Length = 2 Or _
            Temp.Length = 3 Then
            Dim baseNom As String = Temp(1).ToUpper
            If Declarations.DataBases.DatabaseExiste(baseNom) Then
                DB = Declarations.DataBases(baseNom)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Classifies the accumulated text after RemoveBlanks. USE/DATABASE and FINDATABASE are acted
    ''' on here, changing DB. Database-level statements match without a selection, while table,
    ''' view, cursor and data statements match only when DB is set; without it they stay ordinary
    ''' text. No match returns False.
    ''' </summary>
    Private Function IsDatabaseSyntaxe(ByVal St As String) As Boolean
        If St = Nothing Then Return False
        St = RemoveBlanks(St)
        If IsUSE(St) Then
            GestionUSE(St)
            Return True
        End If
        If IsFINDATABASE(St) Then
            DB = Nothing
            Return True
        End If


        If IsCreateDatabase(St) Then
            Return True
        ElseIf IsRestoreDatabase(St) Then
            Return True
        ElseIf IsDropDatabase(St) Then
            Return True
        ElseIf IsExcludeDatabase(St) Then
            Return True
        ElseIf IsShowDataBase(St) Then
            Return True
        ElseIf IsDumpDataBase(St) Then
            Return True

        End If

        If DB Is Nothing Then Return False
        If IsInsert(St) Then
            Return True
        ElseIf IsOpenCursor(St) Then
            Return True
        ElseIf IsCloseCursor(St) Then
            Return True
        ElseIf IsFetchCursor(St) Then
            Return True
        ElseIf IsWhileCursor(St) Then
            Return True
        ElseIf IsWendCursor(St) Then
            Return True
        ElseIf IsAlterTable(St) Then
            Return True
        ElseIf IsCreateTable(St) Then
            Return True
        ElseIf IsDropTable(St) Then
            Return True
        ElseIf IsSelect(St) Then
            Return True
        ElseIf IsUpdate(St) Then
            Return True
        ElseIf IsDELETE(St) Then
            Return True
        ElseIf IsTRUNCATETABLE(St) Then
            Return True
        ElseIf IsIMPORTTABLE(St) Then
            Return True
        ElseIf IsEXCLUDETABLE(St) Then
            Return True
        ElseIf IsCreateView(St) Then
            Return True
        ElseIf IsDropView(St) Then
            Return True
        ElseIf IsShowView(St) Then
            Return True
        ElseIf IsShowTable(St) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' At least three words are required, so Tab(2), the cursor name read by the handlers, always
    ''' exists; the same holds for the other cursor tests.
    ''' </summary>
    Private Function IsOpenCursor(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "OPEN" And _
                Tab(1) = "CURSOR" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsCloseCursor(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "CLOSE" And _
                Tab(1) = "CURSOR" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsFetchCursor(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "FETCH" And _
                Tab(1) = "CURSOR" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsWhileCursor(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "WHILE" And _
                Tab(1) = "CURSOR" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsWendCursor(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "WEND" And _
                Tab(1) = "CURSOR" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Needs four or more words with INTO as the fourth, as in 'DUMP DATABASE name INTO target'.
    ''' </summary>
    Private Function IsDumpDataBase(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 3 Then
            If Tab(0) = "DUMP" And _
                Tab(1) = "DATABASE" And Tab(3) = "INTO" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only a lone FINDATABASE word matches, with or without the ';' that ends its statement.
    ''' </summary>
    Private Function IsFINDATABASE(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Replace(";", "").Trim.Split(" ")
        If Tab.Length = 1 Then
            If Tab(0) = "FINDATABASE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' 'DATABASE name' also matches, so the opening line of a DATABASE block selects DB. Each
    ''' following table statement is then raised on its own until FINDATABASE clears DB. A lone word
    ''' does not match.
    ''' </summary>
    Private Function IsUSE(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length >= 2 Then
            If Tab(0) = "USE" Or Tab(0) = "DATABASE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsCreateDatabase(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "CREATE" And _
                Tab(1) = "DATABASE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsRestoreDatabase(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "RESTORE" And _
                Tab(1) = "DATABASE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsDropDatabase(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "DROP" And _
                Tab(1) = "DATABASE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsExcludeDatabase(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "EXCLUDE" And _
                Tab(1) = "DATABASE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    Private Function IsInsert(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "INSERT" And _
                Tab(1) = "INTO" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    'Traitement Amelioration
    Private Function IsSelect(ByVal St As String) As Boolean
        ' Two words are enough here, while most other tests need three.
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 1 Then
            If Tab(0) = "SELECT" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsUpdate(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            ' The third word must be SET, so the table name is the second word, as in 'UPDATE t
            ' SET ...'.
            If Tab(0) = "UPDATE" And _
                Tab(2) = "SET" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsDELETE(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "DELETE" And _
                Tab(1) = "FROM" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsTRUNCATETABLE(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "TRUNCATE" And _
                Tab(1) = "TABLE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsEXCLUDETABLE(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "EXCLUDE" And _
                Tab(1) = "TABLE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsIMPORTTABLE(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "IMPORT" And _
                Tab(1) = "TABLE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsAlterTable(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "ALTER" And _
                Tab(1) = "TABLE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If

    End Function
    Private Function IsAddPrimary(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ADD" And _
               Temp(4).ToUpper = "PRIMARYKEY" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsAddIndex(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ADD" And _
               Temp(4).ToUpper = "INDEX" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsAddIndexNonUnique(ByVal Temp() As String) As Boolean
        If Temp.Length > 7 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ADD" And _
               Temp(4).ToUpper = "NON" And _
               Temp(5).ToUpper = "UNIQUE" And _
               Temp(6).ToUpper = "INDEX" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsDropIndex(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "DROP" And _
               Temp(4).ToUpper = "INDEX" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsDropPrimary(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "DROP" And _
               Temp(4).ToUpper = "PRIMARYKEY" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsAddForeign(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ADD" And _
               Temp(4).ToUpper = "FOREIGNKEY" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsDropForeign(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "DROP" And _
               Temp(4).ToUpper = "FOREIGNKEY" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsAddColumn(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ADD" And _
               Temp(4).ToUpper = "COLUMN" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsAlterColumn(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ALTER" And _
               Temp(4).ToUpper = "COLUMN" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    Private Function IsDropColumn(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "DROP" And _
               Temp(4).ToUpper = "COLUMN" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsAddDefault(ByVal Temp() As String) As Boolean
        If Temp.Length > 6 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ADD" And _
               Temp(4).ToUpper = "CONSTRAINT" And _
               Temp(6).ToUpper = "DEFAULT" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsAddCheck(ByVal Temp() As String) As Boolean
        If Temp.Length > 6 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "ADD" And _
               Temp(4).ToUpper = "CONSTRAINT" And _
               Temp(6).ToUpper = "CHECK" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsDropConstraint(ByVal Temp() As String) As Boolean
        If Temp.Length > 5 Then
            If Temp(0).ToUpper = "ALTER" And _
               Temp(1).ToUpper = "TABLE" And _
               Temp(3).ToUpper = "DROP" And _
               Temp(4).ToUpper = "CONSTRAINT" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    'Fin Traitement Amelioration

    Private Function IsCreateTable(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "CREATE" And _
                Tab(1) = "TABLE" Then
                ' A '(' is also required after the first character; without it the function ends
                ' without a Return and gives False.
                If St.IndexOf("(") > 0 Then
                    Return True
                End If
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsDropTable(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 2 Then
            If Tab(0) = "DROP" And _
                Tab(1) = "TABLE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Needs at least six words shaped as 'CREATE VIEW name AS SELECT ...'.
    ''' </summary>
    Private Function IsCreateView(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length > 5 Then
            If Tab(0) = "CREATE" And _
               Tab(1) = "VIEW" And _
               Tab(3) = "AS" And _
               Tab(4) = "SELECT" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsDropView(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        ' Exactly three or four words; longer statements starting with DROP VIEW are not
        ' recognised.
        If Tab.Length = 3 Or Tab.Length = 4 Then
            If Tab(0) = "DROP" And _
               Tab(1) = "VIEW" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsShowView(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length = 3 Or Tab.Length = 4 Then
            If Tab(0) = "SHOW" And _
               Tab(1) = "VIEW" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsShowTable(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length = 3 Or Tab.Length = 4 Then
            If Tab(0) = "SHOW" And _
               Tab(1) = "TABLE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
    Private Function IsShowDataBase(ByVal St As String) As Boolean
        Dim Tab() As String = St.ToUpper.Split(" ")
        If Tab.Length = 3 Or Tab.Length = 4 Then
            If Tab(0) = "SHOW" And _
               Tab(1) = "DATABASE" Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' These methods re-raise this instance's events and also serve as handlers, so events from
    ''' nested instances and from the cursor query surface here.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    Protected Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub
    Protected Sub onProcedure(ByVal Code As String)
        RaiseEvent Procedure(Code)
    End Sub

    Protected Sub onDatabase(ByVal DB As MyDatabase, ByVal Code As String)
        RaiseEvent Database(DB, Code)
    End Sub

End Class
