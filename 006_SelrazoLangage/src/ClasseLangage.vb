' Runs programs written in the Selrazo script language. Compile cleans the text and hands it to a
' new ClasseMacro, which calls back through its Procedure, Database and Compile events, so each
' statement block returns here as an array of pieces split on semicolons. ExecuteProc picks a
' handler from the block header: PROC plus a name, TAB for a data step, or MATRIX for a matrix
' step. Most PROC handlers clone the option template stored under the procedure's name in the
' configuration, append the block's lines, attach this class's relay handlers and call
' SetProcOptions, logging any exception instead of letting it stop the program. Several handlers
' build new script text and feed it back through Compile, so runs nest. The shared LevelCode
' counter makes DemarreProgramme and FinProgramme fire only around the outermost run, and IsBusy,
' IsNoNotes and CONFIG.CARTE.IsGenereCodePGM are saved and restored around the nested calls.
Imports System.Text
Imports System.Windows.Forms
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Data
Imports Selrazo.Data.Procedures
Imports Selrazo.Parseur
Imports Selrazo.Utilities
Imports Selrazo.Graph
Imports Selrazo.Carte
Imports Selrazo.Carte.Procedures
Imports Selrazo.Matrice
Imports Selrazo.Windows.Forms
Imports Selrazo.Geocodage
Imports Selrazo.Geocodage.Procedures
Imports Selrazo.Stat
Imports Selrazo.Langage.Procedures
Imports DateTime = System.DateTime

Public Class ClasseLangage
    ''' <summary>
    ''' Being Shared, this depth count is common to every ClasseLangage instance. Compile raises it
    ''' before resolving macros and lowers it on both the normal and the exception path, so it
    ''' returns to 0 only when the outermost run ends.
    ''' </summary>
    Friend Shared LevelCode As Integer = 0 'Simule l'appel récursif de la macro pour le nom de la WorkDir
    ''' <summary>
    ''' Compile declares a local ClasseMacro under this same name, so the handlers it attaches and
    ''' the macro it resolves belong to that local object, not to this field.
    ''' </summary>
    Private WithEvents Mac As ClasseMacro
    ''' <summary>
    ''' Program text set through Prog; the Compile overloads without a Code argument run this text.
    ''' </summary>
    Private mCode As String
    ''' <summary>
    ''' Set True just before a procedure object is called and back to False after it returns, in
    ''' nearly every handler below.
    ''' </summary>
    Private IsInProc As Boolean

    ''' <summary>
    ''' Stores the text exactly as given; cleaning by NettoyeCode and the DATABASE rewrite happen
    ''' only when Compile runs it.
    ''' </summary>
    Public Property Prog() As String
        Get
            Return mCode
        End Get
        Set(ByVal Value As String)
            mCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Only raises IsBreak. Compile clears that flag when a run starts and again when it ends, so a
    ''' request made between runs is wiped out by the next run and only a request made while code is
    ''' executing can take effect.
    ''' </summary>
    Public Sub Interruption()
        IsBreak = True
    End Sub
    ''' <summary>
    ''' Runs the text stored through Prog under the current IsNoNotes and IsBusy settings.
    ''' </summary>
    Sub Compile()
        Compile(mCode)
    End Sub

    ''' <summary>
    ''' Same as Compile() but can run the stored program without notes; the work is done by the
    ''' (Code, Silent) overload.
    ''' </summary>
    Sub Compile(ByVal Silent As Boolean)
        Compile(mCode, Silent)
    End Sub

    ''' <summary>
    ''' With Silent, IsNoNotes is forced True for the length of the run and its earlier value is
    ''' written back afterwards, so a silent nested run leaves the caller's notes setting as it
    ''' found it. Without Silent the code runs under whatever IsNoNotes already holds.
    ''' </summary>
    Sub Compile(ByVal Code As String, ByVal Silent As Boolean)
        If Silent Then
            Dim Blanc As Boolean = IsNoNotes
            IsNoNotes = True
            Compile(Code)
            IsNoNotes = Blanc
        Else
            Compile(Code)
        End If
    End Sub

    ''' <summary>
    ''' Lets a procedure run generated script while the outer program is still marked busy. IsBusy
    ''' is cleared so the nested Compile does not refuse the code, and since that Compile sets
    ''' IsBusy to False on its way out, the saved value is written back. Example: the outer run
    ''' holds IsBusy True, the inner call sees False, runs and leaves False, then this restore sets
    ''' True again. Without Forced, a nested call would log the ATTENTION message and skip the code.
    ''' </summary>
    Sub Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Dim Blanc As Boolean = IsBusy
        If Forced Then
            IsBusy = False
        End If
        If Silent Then
            Dim Blanc2 As Boolean = IsNoNotes
            IsNoNotes = True
            Compile(Code)
            IsNoNotes = Blanc2
        Else
            Compile(Code)
        End If
        If Forced Then
            IsBusy = Blanc
        End If
    End Sub

    ''' <summary>
    ''' Applies only when the first semicolon-separated statement starts with DATABASE in any case.
    ''' Each FINMAT; is replaced by that first statement plus a semicolon, then each remaining MAT;
    ''' by FinDatabase;. FINMAT; has to go first because it contains MAT; and would otherwise become
    ''' FINFinDatabase;. Any other text comes back unchanged.
    ''' </summary>
    Function GetDatabaseSyntaxe(ByVal Code As String) As String
        Dim Tab() As String = Code.Split(New Char() {";"c})
        If Tab(0).ToUpper.StartsWith("DATABASE") Then
            Code = Selrazo.Config.MyEditeurFonctions.ReplaceChaineCase(Code, "FINMAT;", Tab(0) & ";")
            Code = Selrazo.Config.MyEditeurFonctions.ReplaceChaineCase(Code, "MAT;", "FinDatabase;")
            Return Code
        Else
            Return Code
        End If
    End Function

    ''' <summary>
    ''' Runs one program text. It raises DemarreProgramme only at depth 0, refuses to start while
    ''' IsBusy is set, cleans the code, applies the DATABASE rewrite and lets a fresh ClasseMacro
    ''' resolve it. Statement blocks come back through the macro's events while ResoudMacro is still
    ''' running, so every procedure executes inside this call.
    ''' </summary>
    Sub Compile(ByVal Code As String)
        If LevelCode = 0 Then
            RaiseEvent DemarreProgramme()
        End If
        ' A new resolver per call keeps a nested run's syntax apart from its caller's, because the
        ' caller's resolver still holds its own syntaxe. Its Compile event points back to this
        ' method, which is how generated script recurses.
        Dim Mac As New ClasseMacro

        ' The wait cursor is set on every call but put back to the default only when the outermost
        ' run finishes.
        Cursor.Current = Cursors.WaitCursor
        ' Procedure blocks reach ExecuteProcStr through Mac_Procedure, database blocks reach
        ' ExecuteDatabaseStr through Mac_Database, and nested code comes back to Compile; the
        ' resolver's InfoLog messages go straight to the host.
        AddHandler Mac.Procedure, AddressOf Mac_Procedure
        AddHandler Mac.Compile, AddressOf Compile
        AddHandler Mac.Database, AddressOf Mac_Database

        AddHandler Mac.InfoLog, AddressOf onInfoLog
        ' A program arriving while another runs is logged and skipped, and a nested call only gets
        ' past this check through the Forced overload. Clearing IsBreak at the start keeps an
        ' interruption left over from an earlier run from stopping the new one.
        If IsBusy Then
            onInfoLog("ATTENTION:" & vbTab & "Un traitement est déjà en cours, la syntaxe n'a pas été exécutée")
            Exit Sub
        Else
            IsBusy = True
            IsBreak = False
        End If
        ' Code that is Nothing runs as an empty program, so the run still ends below.
        If IsNothing(Code) Then Code = ""
        ' Both the DATABASE rewrite and the macro resolver work only on the cleaned text.
        Dim newCode As String = MyCodeFonctions.NettoyeCode(Code)

        'Test supplémentaire
        newCode = GetDatabaseSyntaxe(newCode)

        ' The resolver gets the whole program and hands it back block by block through its events.
        Mac.syntaxe = newCode
        Dim Response As String
        ' LevelCode is raised before ResoudMacro so any Compile started from inside it sees a
        ' depth above 0 and raises neither DemarreProgramme nor FinProgramme. It is lowered in the
        ' Catch as well, so an exception cannot leave the count raised. Exceptions are logged, not
        ' rethrown.
        Try
            LevelCode += 1
            Response = Mac.ResoudMacro(Nothing)
            LevelCode -= 1
        Catch ex As Exception
            onInfoLog(ex.Message)
            LevelCode -= 1
        End Try

        ' Reaching this point always clears IsBusy and IsBreak, even at the end of a nested run;
        ' the Forced overload puts the outer IsBusy back afterwards.
        IsBusy = False
        IsBreak = False
        ' Example: an outer run at depth 1 starts a nested Compile, depth goes to 2 and back to 1,
        ' so FinProgramme and the cursor reset wait until the outer call brings it to 0.
        If LevelCode = 0 Then
            RaiseEvent FinProgramme()
            Cursor.Current = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Dispatches one statement block. The header piece TabProc(0) is trimmed, upper-cased and
    ''' split on spaces, so "proc acp" and "PROC ACP" both reach ProcACP. Element 1 is read whenever
    ''' the first word is PROC, so the header must have a name after it. With two spaces, "PROC
    ''' ACP", element 1 is empty and matches nothing. Unknown procedure names and unknown first
    ''' words fall through with no message.
    ''' </summary>
    Sub ExecuteProc(ByVal TabProc() As String)
        Dim TabProc1() As String = Split(Trim(UCase(TabProc(0))), " ")
        If TabProc1(0) = "PROC" Then
            If TabProc1(1) = "PREVISION" Then
                ProcPREVISION(TabProc)
            ElseIf TabProc1(1) = "ACP" Then
                ProcACP(TabProc)
            ElseIf TabProc1(1) = "AFC" Then
                ProcAFC(TabProc)
            ElseIf TabProc1(1) = "AFD" Then
                ProcAFD(TabProc)
            ElseIf TabProc1(1) = "REG" Then
                ProcREG(TabProc)
            ElseIf TabProc1(1) = "LIB" Then
                ProcLIB(TabProc)
            ElseIf TabProc1(1) = "MANAGE" Then
                ProcMANAGE(TabProc)
            ElseIf TabProc1(1) = "IMPORT" Then
                ProcIMPORT(TabProc)
            ElseIf TabProc1(1) = "INFOTABLE" Then
                ProcINFOTABLE(TabProc)
            ElseIf TabProc1(1) = "OPTIONS" Then
                ProcOPTIONS(TabProc)
            ElseIf TabProc1(1) = "GRAPH" Then
                ProcGRAPH(TabProc)
            ElseIf TabProc1(1) = "AFFICHE" Then
                ProcAFFICHE(TabProc)
            ElseIf TabProc1(1) = "EXPORT" Then
                ProcEXPORT(TabProc)
            ElseIf TabProc1(1) = "COPIE" Then
                ProcCOPIE(TabProc)
            ElseIf TabProc1(1) = "STAT" Then
                ProcSTAT(TabProc)
            ElseIf TabProc1(1) = "TRI" Then
                ProcTRI(TabProc)
            ElseIf TabProc1(1) = "SQL" Then
                ProcSQL(TabProc)
            ElseIf TabProc1(1) = "TRANSPOSE" Then
                ProcTRANSPOSE(TabProc)
            ElseIf TabProc1(1) = "X11" Then
                ' PREVISION and X11 share ClasseKRO, just as ECHANTILLON and DENSITE share
                ' ClasseECH; the handlers differ in the option template they clone and the method
                ' they call.
                ProcX11(TabProc)
            ElseIf TabProc1(1) = "ECHANTILLON" Then
                ProcECHANTILLON(TabProc)
            ElseIf TabProc1(1) = "CREATIONTABLE" Then
                ProcCREATIONTABLE(TabProc)
            ElseIf TabProc1(1) = "INVERSE" Then
                ProcINVERSE(TabProc)
            ElseIf TabProc1(1) = "COVARIANCES" Then
                ProcCOVARIANCES(TabProc)
            ElseIf TabProc1(1) = "FREQUENCES" Then
                ProcFREQUENCES(TabProc)
            ElseIf TabProc1(1) = "CARTE" Then
                ProcCARTE(TabProc)
            ElseIf TabProc1(1) = "COUCHEMSH" Then
                ProcCOUCHEMSH(TabProc)
            ElseIf TabProc1(1) = "PROJECTION" Then
                ProcPROJECTION(TabProc)
            ElseIf TabProc1(1) = "ATTRIBUTS" Then
                ProcATTRIBUTS(TabProc)
            ElseIf TabProc1(1) = "ATTRIBUTS2" Then
                ProcATTRIBUTS2(TabProc)
            ElseIf TabProc1(1) = "MMTTOMIG" Then
                ProcMMTTOMIG(TabProc)
            ElseIf TabProc1(1) = "SHPTOMSH" Then
                ProcSHPTOMSH(TabProc)
            ElseIf TabProc1(1) = "MSHTOSHP" Then
                ProcMSHTOSHP(TabProc)
            ElseIf TabProc1(1) = "MIFTOMSH" Then
                ProcMIFTOMSH(TabProc)
            ElseIf TabProc1(1) = "E00TOMSH" Then
                ProcE00TOMSH(TabProc)
            ElseIf TabProc1(1) = "AITOMSH" Then
                ProcAITOMSH(TabProc)
            ElseIf TabProc1(1) = "FUSIONMSH" Then
                ProcFUSIONMSH(TabProc)
            ElseIf TabProc1(1) = "JOINTURE" Then
                ProcJOINTURE(TabProc)
            ElseIf TabProc1(1) = "LICENCE" Then
                ProcLICENCE(TabProc)
            ElseIf TabProc1(1) = "GEOCODAGE" Then
                ProcGEOCODAGE(TabProc)
            ElseIf TabProc1(1) = "IMPORTPOINTS" Then
                ProcIMPORTPOINTS(TabProc)
            ElseIf TabProc1(1) = "OURSINS" Then
                ProcOURSINS(TabProc)
            ElseIf TabProc1(1) = "RAPPORTSTAT" Then
                ProcRAPPORTSTAT(TabProc)
            ElseIf TabProc1(1) = "DIALOG" Then
                ProcDIALOG(TabProc)
            ElseIf TabProc1(1) = "GROUPBY" Then
                ProcGROUPBY(TabProc)
            ElseIf TabProc1(1) = "DENSITE" Then
                ProcDENSITE(TabProc)
            ElseIf TabProc1(1) = "REGROUPE" Then
                ProcREGROUPE(TabProc)
            ElseIf TabProc1(1) = "CONFIG" Then
                ProcCONFIG(TabProc)
            ElseIf TabProc1(1) = "BACKGROUND" Then
                ProcBACKGROUND(TabProc)
            ElseIf TabProc1(1) = "TEXTE" Then
                ProcTEXTE(TabProc)
            ElseIf TabProc1(1) = "SCHEMA" Then
                ProcSCHEMA(TabProc)
            ElseIf TabProc1(1) = "BACK" Then
                ProcBACK(TabProc)
            ElseIf TabProc1(1) = "BORD" Then
                ProcBORD(TabProc)
            ElseIf TabProc1(1) = "SCHEMABORDURE" Then
                ProcSCHEMABORDURE(TabProc)
            ElseIf TabProc1(1) = "PUCE" Then
                ProcPUCE(TabProc)
            ElseIf TabProc1(1) = "FICHE" Then
                ProcFICHE(TabProc)
            ElseIf TabProc1(1) = "SCHEMAPUCES" Then
                ProcSCHEMAPUCES(TabProc)
            ElseIf TabProc1(1) = "DOWNLOAD" Then
                ProcDOWNLOAD(TabProc)
            ElseIf TabProc1(1) = "GOOGLEMAPJS" Then
                ProcGOOGLEMAPJS(TabProc)
            ElseIf TabProc1(1) = "TRIMSH" Then
                ProcTRIMSH(TabProc)
            End If
        ElseIf TabProc1(0) = "TAB" Then
            EtapeDATA(TabProc)
        ElseIf TabProc1(0) = "MATRIX" Then
            EtapeMATRIX(TabProc)
        End If
    End Sub

    ''' <summary>
    ''' Splits a procedure block on semicolons: each ";" that ReplaceChaine replaces becomes a
    ''' one-character marker, and the text is split on that marker. Example: "Tab temp.Tri;Ouvre T;
    ''' Where x&gt;0; Fintab ;" gives "Tab temp.Tri", "Ouvre T", " Where x&gt;0", " Fintab " and an
    ''' empty last piece, UBound 4. This is why handlers read options from index 1 to UBound minus
    ''' 2, skipping the end statement and the empty tail.
    ''' </summary>
    Sub ExecuteProcStr(ByVal StrProc As String)
        StrProc = MyCodeFonctions.ReplaceChaine(StrProc, ";", CStr(Chr(252)))
        Dim TabSpl() As String = Split(StrProc, CStr(Chr(252)))

        ExecuteProc(TabSpl)
    End Sub

    ''' <summary>
    ''' Splits the same way as ExecuteProcStr but sends the pieces to EtapeDATABASE together with
    ''' the database the resolver supplied.
    ''' </summary>
    Sub ExecuteDatabaseStr(ByVal DB As Database.MyDatabase, ByVal StrProc As String)
        StrProc = MyCodeFonctions.ReplaceChaine(StrProc, ";", CStr(Chr(252)))
        Dim TabSpl() As String = Split(StrProc, CStr(Chr(252)))

        EtapeDATABASE(DB, TabSpl)
    End Sub

#Region "EVENTS"

#Region "EVENT DECLARATION"


    Public Event AjouteLib(ByVal Nom As String, ByVal Chemin As String)
    Public Event CarteProducted(ByVal GR As CartesControl)
    ''' <summary>
    ''' DemarreProgramme and FinProgramme bracket only the outermost Compile, because both are
    ''' raised only when LevelCode is 0.
    ''' </summary>
    Public Event DemarreProgramme()
    Public Event DemarreRequeteSQL()
    Public Event DialogWindow()
    Public Event EffaceLib(ByVal Nom As String)
    Public Event FinDeRequeteSQL()
    Public Event FinDialogWindow()
    Public Event FinProgramme()
    ''' <summary>
    ''' The map procedures raise GetActiveCarteControl with an empty variable and read it
    ''' afterwards. Only a host handler that assigns the ByRef argument lets them run; otherwise
    ''' they log an error asking for a map window.
    ''' </summary>
    Public Event GetActiveCarteControl(ByRef CC As CartesControl)
    Public Event GetActiveGraphControl(ByRef GRAPH As GraphControl)
    Public Event GraphProducted(ByVal GR As MyGraph)
    ''' <summary>
    ''' Raised by ProcGRAPH through onGraphStart. The host's handler supplies the GraphControl
    ''' through the ByRef argument, and that control is then passed to ClasseGPLOT.
    ''' </summary>
    Public Event GraphStart(ByRef GR As GraphControl)
    Public Event InfoLog(ByVal Info As String)
    ''' <summary>
    ''' Carries a panel index and text coming from the procedures' AffichePanel events;
    ''' onAffichePanel widens the Short index to Integer.
    ''' </summary>
    Public Event InfoPanel(ByVal Index As Integer, ByVal Info As String)
    ''' <summary>
    ''' Raised by PROC AFFICHE with the full path of an existing .selrazo file.
    ''' </summary>
    Public Event OuvreDonnees(ByVal Fichier As String)
    ''' <summary>
    ''' Relays the database a DATABASE block reports through the UseDatabase event of
    ''' ClasseProcDATABASE.
    ''' </summary>
    Public Event UseDatabase(ByVal DB As Database.MyDatabase)
#End Region

#Region "EVENT CALLS"


#End Region

#End Region

#Region "PROC SQL"


    ''' <summary>
    ''' Handler for ClasseProcSQL's FinDeRequeteSQL event; it passes the end of a query on to the
    ''' host.
    ''' </summary>
    Protected Sub onFinDeRequeteSQL()
        RaiseEvent FinDeRequeteSQL()
    End Sub

    ''' <summary>
    ''' The usual procedure wrapper. The SQL template is cloned from configuration and given the
    ''' block's option lines, pieces 1 to UBound minus 2, and SetProcOptions then parses and runs
    ''' them. Any exception is logged and the program goes on with the next block. The SQL class can
    ''' also run script through Compile and update panels.
    ''' </summary>
    Private Sub ProcSQL(ByVal TabProc() As String)
        Dim Proc As New Selrazo.Data.Procedures.ClasseProcSQL
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.FinDeRequeteSQL, AddressOf onFinDeRequeteSQL
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel

        ' AddLignes works on the object Clone returns, not on the template held in
        ' CONFIG.GENERAL.mProcs.
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("SQL").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
#End Region

#Region "STAT MULTIVARIEE"
    ''' <summary>
    ''' Parses its own options instead of using a template, and option words must match exactly in
    ''' case (Lib, Nom, ListeVars and so on). Tableau and Syntaxe open multi-line blocks closed by
    ''' FINTABLEAU or FINSYNTAXE in any case. Each optional setting reaches CreationTable only if
    ''' its option appeared, so otherwise the class keeps its own value.
    ''' </summary>
    Private Sub ProcCREATIONTABLE(ByVal TabProc() As String)
        Dim Proc As New CreationTable
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile

        ' OK records whether the current line matched an option. It is cleared after every line,
        ' so one unknown word stops the whole procedure before anything runs.
        Dim OK As Boolean
        Dim IsLib As Boolean
        Dim IsLVARSInit As Boolean
        Dim IsLTYPESInit As Boolean
        Dim IsLFORMATSInit As Boolean
        Dim IsSepLigneInit As Boolean
        Dim IsSepVarInit As Boolean
        Dim IsLengthScanInit As Boolean
        Dim IsSourceInit As Boolean
        Dim IsNameSourceInit As Boolean
        Dim IsNomsDansFichierInit As Boolean
        Dim IsTableauInit As Boolean
        Dim IsSyntaxeInit As Boolean
        Dim IsFINTableauInit As Boolean
        Dim IsFINSyntaxeInit As Boolean
        Dim [Lib] As String = ""
        Dim NomSource As String = ""
        Dim ListeVars As String = ""
        Dim ListeTypes As String = ""
        Dim ListeFormats As String = ""
        Dim SepLigne As String = ""
        Dim SepVar As String = ""
        Dim LengthScan As String = ""
        Dim TableauText As String = ""
        Dim SynthaxeText As String = ""
        Dim Source As String = ""
        Dim Syntaxe As String = ""
        Dim i As Integer
        Dim j As Integer
        Dim TabProc2() As String

        ' Only the option pieces are read; the header at index 0 and the last two pieces are left
        ' out.
        For i = 1 To UBound(TabProc) - 2
            TabProc2 = Split(TabProc(i), " ")
            Select Case TabProc2(0)

                Case "Lib" : [Lib] = TabProc2(1) : IsLib = True : OK = True
                Case "Nom" : NomSource = TabProc2(1) : IsNameSourceInit = True : OK = True
                ' The words after the keyword are joined back with one space between each, which
                ' rebuilds the original text. Example: "ListeVars A B C" splits into four words
                ' and gives "A B C".
                Case "ListeVars"
                    If UBound(TabProc2) >= 1 Then ListeVars = TabProc2(1)
                    If UBound(TabProc2) > 1 Then
                        For j = 2 To UBound(TabProc2)
                            ListeVars = ListeVars & " " & TabProc2(j)
                        Next
                    End If
                    IsLVARSInit = True : OK = True
                Case "ListeTypes"
                    If UBound(TabProc2) >= 1 Then ListeTypes = TabProc2(1)
                    If UBound(TabProc2) > 1 Then
                        For j = 2 To UBound(TabProc2)
                            ListeTypes = ListeTypes & " " & TabProc2(j)
                        Next
                    End If
                    IsLTYPESInit = True : OK = True
                Case "ListeFormats"
                    If UBound(TabProc2) >= 1 Then ListeFormats = TabProc2(1)
                    If UBound(TabProc2) > 1 Then
                        For j = 2 To UBound(TabProc2)
                            ListeFormats = ListeFormats & " " & TabProc2(j)
                        Next
                    End If
                    IsLFORMATSInit = True : OK = True
                Case "SeparateurLigne" : SepLigne = TabProc2(1) : IsSepLigneInit = True : OK = True
                Case "LongueurScan" : LengthScan = TabProc2(1) : IsLengthScanInit = True : OK = True
                Case "SeparateurVar" : SepVar = TabProc2(1) : IsSepVarInit = True : OK = True
                ' Every following piece becomes one line of the table text until a piece whose
                ' trimmed, upper-cased form starts with FINTABLEAU. i is moved to that piece so
                ' the outer For resumes after the block and its lines are never checked as
                ' options. Without the closing marker the lines run to the end of the options and
                ' the error is logged.
                Case "Tableau"
                    For j = i + 1 To UBound(TabProc) - 2
                        If TabProc(j).Trim.ToUpper.StartsWith("FINTABLEAU") Then i = j : IsFINTableauInit = True : OK = True : Exit For
                        TableauText &= TabProc(j) & vbNewLine
                    Next
                    ' Removes the vbNewLine appended after the last collected line; vbNewLine is
                    ' two characters, a carriage return and a line feed.
                    TableauText = TableauText.Substring(0, TableauText.Length - 2)
                    OK = True
                    If IsFINTableauInit = False Then
                        onInfoLog("ERREUR:" & vbTab & "L'option FINTABLEAU est requise")
                    End If

                ' Same block scheme as Tableau, closed by a piece starting with FINSYNTAXE; the
                ' collected text goes to Proc.Syntaxe only when the closing marker was found.
                Case "Syntaxe"
                    For j = i + 1 To UBound(TabProc) - 2
                        If TabProc(j).Trim.ToUpper.StartsWith("FINSYNTAXE") Then i = j : IsFINSyntaxeInit = True : OK = True : Exit For
                        SynthaxeText &= TabProc(j) & vbNewLine
                    Next
                    SynthaxeText = SynthaxeText.Substring(0, SynthaxeText.Length - 2)
                    OK = True
                    If IsFINSyntaxeInit = False Then
                        onInfoLog("ERREUR:" & vbTab & "L'option FINSYNTAXE est requise")
                    End If
                ' Rejoining the words keeps any spaces inside the source path.
                Case "FichierSource"
                    If UBound(TabProc2) >= 1 Then Source = TabProc2(1)
                    If UBound(TabProc2) > 1 Then
                        For j = 2 To UBound(TabProc2)
                            Source &= " " & TabProc2(j)
                        Next
                    End If

                    IsSourceInit = True : OK = True
                ' Takes no value; its presence alone sets IsNameInFic on the procedure.
                Case "NomsDansFichier" : IsNomsDansFichierInit = True : OK = True

            End Select
            ' The unmatched word is logged in upper case and the procedure ends here.
            If Not OK Then onInfoLog("ERREUR:" & vbTab & UCase(TabProc2(0)) & " n'est pas une option de la PROC CREATIONTABLE") : Exit Sub
            OK = False
        Next i

        ' Notes are logged with the start time so that the duration can be reported at the end.
        IsInProc = True
        Dim t1 As DateTime = Now
        onInfoLog("NOTE:" & vbTab & "Début de la Proc CREATIONTABLE, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
        ' Runs only with a Nom and either a closed Tableau block or a FichierSource; otherwise a
        ' syntax error is logged. Proc.Tableau is assigned even when no Tableau block was given.
        If IsNameSourceInit And (IsFINTableauInit Or IsSourceInit) Then

            ' Example: Lib W and Nom T give W.T, which RenvoiFichier turns into a .selrazo path.
            If IsLib Then
                NomSource = [Lib] & "." & NomSource
            End If

            ' The output file is resolved before the run so the same path can be reopened
            ' afterwards to count the result.
            Proc.FichierSortie = RenvoiFichier(NomSource, ".selrazo", False)
            Proc.Tableau = TableauText
            If IsLVARSInit Then
                Proc.ListeVars = ListeVars
            End If
            If IsLTYPESInit Then
                Proc.ListeTypes = ListeTypes
            End If
            If IsLFORMATSInit Then
                Proc.ListeFormats = ListeFormats
            End If
            If IsSepLigneInit Then
                Proc.SepLigne = SepLigne
            End If
            If IsSepVarInit Then
                Proc.SepVar = SepVar
            End If
            If IsFINSyntaxeInit Then
                Proc.Syntaxe = SynthaxeText
            End If
            If IsSourceInit Then
                Proc.FichierSource = Source
            End If
            If IsNomsDansFichierInit Then
                Proc.IsNameInFic = True
            End If
            If IsLengthScanInit Then
                ' CInt accepts only numeric text, so a non-numeric LongueurScan value throws at
                ' this line.
                Proc.LongueurScan = CInt(LengthScan)
            End If

            ' Only InvalidCastException is caught. After Execute, the output file is opened as a
            ' MyTable to report its observation and variable counts.
            Try
                Proc.Execute()
                onInfoLog("") : Dim Tb As New MyTable
                Tb.Fichier = Proc.FichierSortie
                onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & NomSource)
                onInfoLog(vbTab & vbTab & "NB OBS : " & Format(Tb.N, "# ##0") & "   ; NB VAR : " & CStr(Tb.P))
                onInfoLog("")
            Catch E As InvalidCastException
                onInfoLog(E.Message)
            End Try

            Dim t As TimeSpan = DateTime.Now.Subtract(t1)
            onInfoLog("NOTE:" & vbTab & "Fin de la procédure CREATIONTABLE, le traitement a pris : " & FormatIntervalTemps(t))
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure CREATIONTABLE")
        End If
    End Sub

    ''' <summary>
    ''' Regression wrapper on the same pattern as ProcSQL; ClasseREG's CopieFicSansDecomp event is
    ''' also handled.
    ''' </summary>
    Private Sub ProcREG(ByVal TabProc() As String)
        Dim Proc As New ClasseREG
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile

        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp

        ' The REG template comes from CONFIG.GENERAL.mProcs and is cloned before the block's lines
        ' are added.
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("REG").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Principal component wrapper; besides logs and nested script, it relays panel updates through
    ''' onAffichePanel and finished graphs through onGraphProducted.
    ''' </summary>
    Private Sub ProcACP(ByVal TabProc() As String)
        Dim Proc As New ClasseACP
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        AddHandler Proc.GraphProducted, AddressOf onGraphProducted
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("ACP").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same wrapper shape as ProcACP, driving ClasseAFC with the AFC template; produced graphs
    ''' reach the host through GraphProducted.
    ''' </summary>
    Private Sub ProcAFC(ByVal TabProc() As String)
        Dim Proc As New ClasseAFC
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        AddHandler Proc.GraphProducted, AddressOf onGraphProducted
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("AFC").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same wrapper shape as ProcACP, driving ClasseAFD with the AFD template.
    ''' </summary>
    Private Sub ProcAFD(ByVal TabProc() As String)
        Dim Proc As New ClasseAFD
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        AddHandler Proc.GraphProducted, AddressOf onGraphProducted
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("AFD").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Statistics wrapper for ClasseSTAT; unlike the factor analysis wrappers it relays no graphs.
    ''' </summary>
    Private Sub ProcSTAT(ByVal TabProc() As String)
        Dim Proc As New ClasseSTAT
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("STAT").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Wrapper for ClassGROUPBY with the GROUPBY template; panel updates and logs are relayed.
    ''' </summary>
    Private Sub ProcGROUPBY(ByVal TabProc() As String)
        Dim Proc As New ClassGROUPBY
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GROUPBY").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

#End Region

#Region "STAT ECHANTILLON"
    ''' <summary>
    ''' Sampling wrapper for ClasseECH; calls SetProcOptions with the ECHANTILLON template.
    ''' </summary>
    Private Sub ProcECHANTILLON(ByVal TabProc() As String)
        Dim Proc As New ClasseECH
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        AddHandler Proc.GraphProducted, AddressOf onGraphProducted
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("ECHANTILLON").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Uses the same ClasseECH as ProcECHANTILLON, but with the DENSITE template and
    ''' SetProcDensiteOptions.
    ''' </summary>
    Private Sub ProcDENSITE(ByVal TabProc() As String)
        Dim Proc As New ClasseECH
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        AddHandler Proc.GraphProducted, AddressOf onGraphProducted
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("DENSITE").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcDensiteOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

#End Region


#Region "STAT SERIE"
    ''' <summary>
    ''' Forecasting wrapper for ClasseKRO through SetProcOptions with the PREVISION template.
    ''' </summary>
    Private Sub ProcPREVISION(ByVal TabProc() As String)
        Dim Proc As New ClasseKRO
        AddHandler Proc.GraphProducted, AddressOf onGraphProducted
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("PREVISION").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Uses the same ClasseKRO as ProcPREVISION, but with the X11 template and SetProcOptionsX11.
    ''' </summary>
    Private Sub ProcX11(ByVal TabProc() As String)
        Dim Proc As New ClasseKRO
        AddHandler Proc.GraphProducted, AddressOf onGraphProducted
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("X11").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptionsX11(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
#End Region

#Region "GEOCODAGE"
    ''' <summary>
    ''' Geocoding wrapper for ClasseProcGEOCODAGE on the usual template pattern.
    ''' </summary>
    Private Sub ProcGEOCODAGE(ByVal TabProc() As String)
        Dim Proc As New ClasseProcGEOCODAGE
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GEOCODAGE").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
#End Region

#Region "MANIP FICHIERS"

    ''' <summary>
    ''' Projection wrapper for ClassePROCProjection on the usual template pattern.
    ''' </summary>
    Private Sub ProcPROJECTION(ByVal TabProc() As String)
        Dim Proc As New ClassePROCProjection
        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("PROJECTION").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
#End Region

#Region "CARTE"
    ''' <summary>
    ''' Map procedures need the host's active map. GetActiveCarteControl is raised with CC empty,
    ''' and only when a handler assigns it is the procedure built around that control; otherwise an
    ''' error asks the user to open a map window.
    ''' </summary>
    Private Sub ProcCARTE(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New ClasseProcCARTE(CC)
            AddHandler Proc.AffichePanel, AddressOf onAffichePanel
            AddHandler Proc.InfoLog, AddressOf onInfoLog
            AddHandler Proc.Compile, AddressOf Compile
            AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
            AddHandler Proc.CarteProducted, AddressOf onCarteProducted
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("CARTE").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            ' IsGenereCodePGM is switched off while the procedure runs and its earlier value
            ' written back afterwards. Because the exception is caught, the restore line is
            ' reached on failure too.
            Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC CARTE.")
        End If
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same map-window check and IsGenereCodePGM save and restore as ProcCARTE, for
    ''' ClasseProcRAPPORTSTAT; only InfoLog is relayed.
    ''' </summary>
    Private Sub ProcRAPPORTSTAT(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New ClasseProcRAPPORTSTAT(CC)
            AddHandler Proc.Infolog, AddressOf onInfoLog
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("RAPPORTSTAT").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC RAPPORTSTAT.")
        End If
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same map-window check and IsGenereCodePGM save and restore as ProcCARTE, for
    ''' ClasseProcIMPORTPOINTS.
    ''' </summary>
    Private Sub ProcIMPORTPOINTS(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New ClasseProcIMPORTPOINTS(CC)
            AddHandler Proc.Infolog, AddressOf onInfoLog
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("IMPORTPOINTS").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC IMPORTPOINTS.")
        End If
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same map-window check and IsGenereCodePGM save and restore as ProcCARTE, for
    ''' ClasseProcREGROUPE.
    ''' </summary>
    Private Sub ProcREGROUPE(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New ClasseProcREGROUPE(CC)
            AddHandler Proc.Infolog, AddressOf onInfoLog
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("REGROUPE").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC REGROUPE.")
        End If
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same map-window check and IsGenereCodePGM save and restore as ProcCARTE, for
    ''' ClasseProcTRIMSH; ProcTRI sends tables that belong to a map background here.
    ''' </summary>
    Private Sub ProcTRIMSH(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New ClasseProcTRIMSH(CC)
            AddHandler Proc.Infolog, AddressOf onInfoLog
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("TRIMSH").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC TRIMSH.")
        End If
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same map-window check and IsGenereCodePGM save and restore as ProcCARTE, for
    ''' ClasseProcOURSINS, which can also run script through Compile.
    ''' </summary>
    Private Sub ProcOURSINS(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New ClasseProcOURSINS(CC)
            AddHandler Proc.Infolog, AddressOf onInfoLog
            AddHandler Proc.Compile, AddressOf Compile
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("OURSINS").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC OURSINS.")
        End If
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Needs an active map like the other map procedures but leaves IsGenereCodePGM as it is during
    ''' the run.
    ''' </summary>
    Private Sub ProcGOOGLEMAPJS(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New ClasseProcGOOGLEMAPJS(CC)
            AddHandler Proc.InfoLog, AddressOf onInfoLog
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GOOGLEMAPJS").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC GOOGLEMAPJS.")
        End If
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Map-layer wrapper with the same map-window check and IsGenereCodePGM save and restore as
    ''' ProcCARTE; it also relays panels and produced maps.
    ''' </summary>
    Private Sub ProcCOUCHEMSH(ByVal TabProc() As String)
        Dim CC As CartesControl
        RaiseEvent GetActiveCarteControl(CC)

        If Not CC Is Nothing Then
            Dim Proc As New Carte.Procedures.ClasseProcCOUCHEMSH(CC)
            AddHandler Proc.AffichePanel, AddressOf onAffichePanel
            AddHandler Proc.InfoLog, AddressOf onInfoLog
            AddHandler Proc.Compile, AddressOf Compile
            AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
            AddHandler Proc.CarteProducted, AddressOf onCarteProducted
            Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("COUCHEMSH").Clone(), MyProc)

            Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
            IsInProc = True
            Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
            Try
                Proc.SetProcOptions(Options)
            Catch ex As Exception
                onInfoLog(ex.Message)
            End Try
            Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        Else
            onInfoLog("ERREUR:" & vbTab & "Vous devez d'abord ouvrir une fenêtre CARTE avant toute utilisation de la PROC CARTE.")
        End If
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' The format conversion procedures need no map window and relay only InfoLog; the SHPTOMSH
    ''' template drives ClasseProcSHPTOMSH.
    ''' </summary>
    Private Sub ProcSHPTOMSH(ByVal TabProc() As String)
        Dim Proc As New Carte.Procedures.ClasseProcSHPTOMSH
        AddHandler Proc.Infolog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("SHPTOMSH").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub

    End Sub
    ''' <summary>
    ''' Conversion wrapper for ClasseProcMIFTOMSH on the same pattern as ProcSHPTOMSH.
    ''' </summary>
    Private Sub ProcMIFTOMSH(ByVal TabProc() As String)
        Dim Proc As New Carte.Procedures.ClasseProcMIFTOMSH
        AddHandler Proc.Infolog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("MIFTOMSH").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub

    End Sub

    ''' <summary>
    ''' Conversion wrapper for ClasseProcE00TOMSH on the same pattern as ProcSHPTOMSH.
    ''' </summary>
    Private Sub ProcE00TOMSH(ByVal TabProc() As String)
        Dim Proc As New Carte.Procedures.ClasseProcE00TOMSH
        AddHandler Proc.Infolog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("E00TOMSH").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Conversion wrapper for ClasseProcAITOMSH on the same pattern as ProcSHPTOMSH.
    ''' </summary>
    Private Sub ProcAITOMSH(ByVal TabProc() As String)
        Dim Proc As New Carte.Procedures.ClasseProcAITOMSH
        AddHandler Proc.Infolog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("AITOMSH").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Conversion wrapper for ClasseProcMSHTOSHP, going the other way from ProcSHPTOMSH.
    ''' </summary>
    Private Sub ProcMSHTOSHP(ByVal TabProc() As String)
        Dim Proc As New Carte.Procedures.ClasseProcMSHTOSHP
        AddHandler Proc.Infolog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("MSHTOSHP").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Merge wrapper for ClasseProcFUSIONMSH; needs no map window but can run script through
    ''' Compile.
    ''' </summary>
    Private Sub ProcFUSIONMSH(ByVal TabProc() As String)
        Dim Proc As New Carte.Procedures.ClasseProcFUSIONMSH
        AddHandler Proc.Infolog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("FUSIONMSH").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
#End Region

#Region "TABLE"


    ''' <summary>
    ''' Transposes a table by itself. It parses options, checks that the table and the named
    ''' variables exist, copies the needed columns into TEMP.Transpose (through a generated TAB step
    ''' when WHERE is given), runs ClasseTRANSPOSE on that copy and reports the counts of the
    ''' result.
    ''' </summary>
    Private Sub ProcTRANSPOSE(ByVal TabProc() As String)
        Dim IsTABLEInit, IsBYInit, IsCOPYInit As Boolean
        Dim i, j As Integer
        Dim OK, IsVARSInit, IsWhere, IsNomVarInit, IsPrefInit, IsTABOUTInit As Boolean
        Dim Table As String = ""
        Dim ListeBy As String = ""
        Dim ListeVar As String = ""
        Dim ListeWhere As String = ""
        Dim ListeCopy As String = ""
        Dim TableOut As String = ""
        Dim NomVar As String = ""
        Dim Pref As String = ""
        Dim TabProcEtape As String = ""
        Dim VarError As String = ""
        Dim TabStr() As String
        Dim DT As New MyTable


        Dim OB As New ClasseEtapeData
        Dim Proc As New ClasseTRANSPOSE

        ' Option words are compared in upper case here, unlike ProcTRI and ProcCREATIONTABLE.
        For i = 1 To UBound(TabProc) - 2

            TabStr = TabProc(i).Split(New Char() {" "c})
            Select Case TabStr(0).ToUpper

                Case "TABLE"
                    If UBound(TabStr, 1) >= 1 Then Table = TabStr(1)
                    IsTABLEInit = True : OK = True

                Case "BY"
                    If UBound(TabStr, 1) >= 1 Then ListeBy = TabStr(1)
                    If UBound(TabStr, 1) > 1 Then
                        For j = 2 To UBound(TabStr) : ListeBy &= " " & TabStr(j) : Next
                    End If
                    IsBYInit = True : OK = True

                Case "VAR"
                    If UBound(TabStr, 1) >= 1 Then ListeVar = TabStr(1)
                    If UBound(TabStr, 1) > 1 Then
                        For j = 2 To UBound(TabStr) : ListeVar &= " " & TabStr(j) : Next
                    End If
                    IsVARSInit = True : OK = True

                Case "WHERE"
                    If UBound(TabStr, 1) >= 1 Then ListeWhere = TabStr(1)
                    If UBound(TabStr, 1) > 1 Then
                        For j = 2 To UBound(TabStr) : ListeWhere &= " " & TabStr(j) : Next
                    End If
                    IsWhere = True : OK = True

                Case "TABOUT"
                    If UBound(TabStr, 1) >= 1 Then TableOut = TabStr(1)
                    IsTABOUTInit = True : OK = True

                Case "COPY"
                    If UBound(TabStr, 1) >= 1 Then ListeCopy = TabStr(1)
                    If UBound(TabStr, 1) > 1 Then
                        For j = 2 To UBound(TabStr) : ListeCopy &= " " & TabStr(j) : Next
                    End If
                    IsCOPYInit = True : OK = True

                Case "NOMVAR"
                    If UBound(TabStr, 1) >= 1 Then NomVar = TabStr(1)
                    IsNomVarInit = True : OK = True

                Case "PREFIX"
                    If UBound(TabStr, 1) >= 1 Then Pref = TabStr(1)
                    IsPrefInit = True : OK = True

            End Select

            If Not OK Then onInfoLog("ERREUR:" & vbTab & UCase(TabStr(0)) & " n'est pas une option de la PROC TRANSPOSE") : Exit Sub
            OK = False

        Next i

        ' Without a TABLE option nothing runs and no message is logged.
        If IsTABLEInit Then
            Dim t1 As DateTime = Now
            onInfoLog("NOTE:" & vbTab & "Début de la Proc TRANSPOSE, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
            IsInProc = True
            DT.Fichier = RenvoiFichier(Table, ".selrazo", False)
            ' The table counts as missing when its observation count N is 0.
            If DT.N = 0 Then onInfoLog("ERREUR:" & vbTab & "La table " & Table & " n'existe pas") : Exit Sub
            ' In Visual Basic an empty string equals Nothing, so both a missing and an empty VAR
            ' option mean _ALL_.
            If ListeVar = Nothing Then
                ListeVar = "_ALL_"
            End If

            ' _ALL_ expands to every variable name of the table, each followed by a space; P is
            ' the variable count and NomVar is read from 1 to P.
            If ListeVar.Trim.ToUpper = "_ALL_" Then
                ListeVar = ""
                For i = 1 To DT.P
                    ListeVar &= CStr(DT.NomVar(i)) & " "
                Next
            End If


            ' Every name in BY, VAR, COPY and NOMVAR must exist in the table; IsVarInTab returns
            ' the unknown ones in VarError.
            DT.IsVarInTab(ListeBy & " " & ListeVar & " " & ListeCopy & " " & NomVar, VarError)
            If VarError <> "" Then
                onInfoLog("ERREUR:" & vbTab & "Les variables " & VarError & " n'appartiennent pas à la table " & Table) : Exit Sub
            End If

            ' Example: TABLE T, BY id, VAR x y and WHERE x>0 build "Tab TEMP.Transpose;Ouvre T;
            ' Keep id x y; Where x>0; Fintab ;", which runs silently through the Forced overload.
            ' Keep is written only when VAR was given.
            If IsWhere Then
                TabProcEtape = "Tab TEMP.Transpose;Ouvre " & Table
                If IsVARSInit Then
                    TabProcEtape &= "; Keep " & ListeBy & " " & ListeVar
                End If
                If IsCOPYInit Then
                    TabProcEtape &= " " & ListeCopy
                End If
                If IsNomVarInit Then
                    TabProcEtape &= " " & NomVar
                End If
                TabProcEtape &= "; Where " & ListeWhere
                TabProcEtape &= "; Fintab ;"
                Compile(TabProcEtape, True, True)
            Else
                ' The nested Trim calls drop the extra spaces when COPY or NOMVAR are empty.
                ' Example: BY id, VAR x y and nothing else give "id x y".
                OB.CopieFicSansDecomp(Table, "TEMP.Transpose", Trim(Trim(Trim(ListeBy & " " & ListeVar) & " " & ListeCopy) & " " & NomVar))
            End If

            If IsBYInit Then
                Proc.Classes = ListeBy
            End If
            If IsVARSInit Then
                Proc.Variables = ListeVar
            End If

            ' ClasseTRANSPOSE always reads the temporary copy, never the input table directly.
            Proc.Table = "TEMP.Transpose"

            If IsCOPYInit Then
                Proc.CopyVars = ListeCopy
            End If

            If IsNomVarInit Then
                Proc.NomV = NomVar
            End If

            If IsPrefInit Then
                Proc.Pref = Pref
            End If
            ' Without TABOUT, the result replaces the input table.
            If IsTABOUTInit Then
                Proc.TableDeSortie = TableOut
            Else
                Proc.TableDeSortie = Table
            End If

            Proc.Execute()
            onInfoLog("") : DT = New MyTable

            ' The output table is opened again only to log its name, observation count and
            ' variable count.
            If IsTABOUTInit Then
                DT.Fichier = RenvoiFichier(TableOut, ".selrazo", False)
                onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & TableOut)
                onInfoLog(vbTab & vbTab & "NB OBS : " & Format(DT.N, "# ##0") & "   ; NB VAR : " & CStr(DT.P))
            Else
                DT.Fichier = RenvoiFichier(Table, ".selrazo", False)
                onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & Table)
                onInfoLog(vbTab & vbTab & "NB OBS : " & Format(DT.N, "# ##0") & "   ; NB VAR : " & CStr(DT.P))
            End If
            onInfoLog("")


            Dim t As TimeSpan = DateTime.Now.Subtract(t1)
            onInfoLog("NOTE:" & vbTab & "Fin de la procédure TRANSPOSE, le traitement a pris : " & FormatIntervalTemps(t))
        End If
    End Sub

    ''' <summary>
    ''' Join wrapper for ClassePROCJointure on the usual template pattern, relaying logs, nested
    ''' script and CopieFicSansDecomp.
    ''' </summary>
    Private Sub ProcJOINTURE(ByVal TabProc() As String)
        Dim Proc As New ClassePROCJointure
        AddHandler Proc.Infolog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("JOINTURE").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Attribute wrapper for ClasseProcAttributs; relays logs and CopieFicSansDecomp only.
    ''' </summary>
    Private Sub ProcATTRIBUTS(ByVal TabProc() As String)
        Dim Proc As New ClasseProcAttributs
        AddHandler Proc.Infolog, AddressOf onInfoLog
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("ATTRIBUTS").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Same wrapper as ProcATTRIBUTS, driving ClasseProcAttributs2 with the ATTRIBUTS2 template.
    ''' </summary>
    Private Sub ProcATTRIBUTS2(ByVal TabProc() As String)
        Dim Proc As New ClasseProcAttributs2
        AddHandler Proc.Infolog, AddressOf onInfoLog
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("ATTRIBUTS2").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Sorts a table. The table must exist and must not belong to a map background, which TRIMSH
    ''' handles instead. The data is first copied to temp.Tri, through a generated TAB step when
    ''' Where is given, and ClasseTRI then sorts that copy into TabOut or back into the input table.
    ''' </summary>
    Private Sub ProcTRI(ByVal TabProc() As String)
        Dim IsNomTab, IsVars, IsWhere, IsOrder, IsTabOut, IsInitb As Boolean
        Dim NomTab As String = ""
        Dim VarsTab As String = ""
        Dim WhereTab As String = ""
        Dim NomTableOut As String = ""
        ' When neither Ascendant nor Descendant appears, Order keeps the default value of the
        ' TypeDeTri enumeration.
        Dim Order As ClasseTRI.TypeDeTri
        Dim str As String
        Dim OK As Boolean
        Dim TabStr() As String
        Dim j As Integer
        Dim i As Integer
        Dim strProc As String
        Dim DT As New MyTable
        Dim OB As New ClasseEtapeData
        Dim Etape As New ClasseTRI
        Dim strtemp As String
        AddHandler Etape.AffichePanel, AddressOf onAffichePanel
        For i = 1 To UBound(TabProc) - 2

            TabStr = Split(TabProc(i), " ")
            ' Option words must match exactly in case: Table, By, Where, TabOut, Ascendant,
            ' Descendant.
            Select Case TabStr(0)

                Case "Table"
                    If UBound(TabStr, 1) >= 1 Then NomTab = TabStr(1)
                    IsNomTab = True : OK = True
                Case "By"
                    If UBound(TabStr, 1) >= 1 Then VarsTab = TabStr(1)
                    If UBound(TabStr, 1) > 1 Then
                        For j = 2 To UBound(TabStr)
                            VarsTab &= " " & TabStr(j)
                        Next j
                    End If
                    IsVars = True : OK = True
                Case "Where"
                    If UBound(TabStr, 1) >= 1 Then WhereTab = TabStr(1)
                    If UBound(TabStr, 1) > 1 Then
                        For j = 2 To UBound(TabStr)
                            WhereTab &= " " & TabStr(j)
                        Next j
                    End If
                    IsWhere = True : OK = True
                Case "TabOut"
                    If UBound(TabStr, 1) >= 1 Then NomTableOut = TabStr(1)
                    IsTabOut = True : OK = True
                Case "Ascendant"
                    Order = ClasseTRI.TypeDeTri.Ascendant : OK = True
                Case "Descendant"
                    Order = ClasseTRI.TypeDeTri.Descendant : OK = True
            End Select
            If Not OK Then onInfoLog("ERREUR:" & vbTab & UCase(TabStr(0)) & " n'est pas une option de la PROC TRI") : Exit Sub
            OK = False
        Next i

        If IsNomTab Then
            Dim t1 As DateTime = Now
            onInfoLog("NOTE:" & vbTab & "Début de la Proc TRI, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
            DT.Fichier = RenvoiFichier(NomTab, ".selrazo", False)
            If DT.N = 0 Then
                onInfoLog("ERREUR:" & vbTab & "La table " & NomTab & " n'existe pas") : Exit Sub
            ElseIf FondCarteExist(DT.Fichier.Remove(DT.Fichier.LastIndexOf("."))) Then
                onInfoLog("ERREUR:" & vbTab & "La table " & NomTab & " appartient à un fond de carte, vous devez utiliser la procédure TRIMSH") : Exit Sub
            End If

            ' Only the By variables are checked; strtemp receives the names the table lacks.
            DT.IsVarInTab(VarsTab, strtemp)
            If strtemp <> "" Then
                onInfoLog("ERREUR:" & vbTab & "Les variables " & strtemp & " n'appartiennent pas à la table " & NomTab) : Exit Sub
            End If

            IsInProc = True
            ' Example: Table T and Where x>0 build "Tab temp.Tri;Ouvre T; Where x>0; Fintab ;",
            ' run silently through the Forced overload.
            If IsWhere Then
                strProc = "Tab temp.Tri;Ouvre " & NomTab
                If IsWhere Then
                    strProc &= "; Where " & WhereTab
                End If
                strProc &= "; Fintab ;"
                Compile(strProc, True, True)
            Else
                ' Without Where, the whole table is copied; the empty list passed here means no
                ' column selection is given.
                OB.CopieFicSansDecomp(NomTab, "temp.Tri", "")
            End If
            If IsVars Then
                Etape.VarsBy = VarsTab
            End If
            Etape.Table = "temp.Tri"
            ' Without TabOut, the sorted rows replace the input table.
            If IsTabOut Then
                Etape.TableDeSortie = NomTableOut
            Else
                Etape.TableDeSortie = NomTab
            End If

            Etape.OrdreDuTri = Order

            Etape.Execute()
            onInfoLog("") : DT = New MyTable
            If IsTabOut Then
                DT.Fichier = RenvoiFichier(NomTableOut, ".selrazo", False)
                onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & NomTableOut)
                onInfoLog(vbTab & vbTab & "NB OBS : " & Format(DT.N, "# ##0") & "   ; NB VAR : " & CStr(DT.P))
            Else
                DT.Fichier = RenvoiFichier(NomTab, ".selrazo", False)
                onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & NomTab)
                onInfoLog(vbTab & vbTab & "NB OBS : " & Format(DT.N, "# ##0") & "   ; NB VAR : " & CStr(DT.P))
            End If
            onInfoLog("")


            Dim t As TimeSpan = DateTime.Now.Subtract(t1)
            onInfoLog("NOTE:" & vbTab & "Fin de la procédure TRI, le traitement a pris : " & FormatIntervalTemps(t))
        End If
    End Sub

#End Region

#Region "MANIP DATA"

    ''' <summary>
    ''' Export wrapper. After the run both handlers are detached from the procedure object.
    ''' </summary>
    Private Sub ProcEXPORT(ByVal TabProc() As String)

        Dim Proc As New Selrazo.Data.Procedures.ClasseProcEXPORT
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("EXPORT").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try

        ' Detaching mirrors the AddHandler calls above, so the procedure object holds no reference
        ' back to this class afterwards.
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        RemoveHandler Proc.Compile, AddressOf Compile
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Import wrapper with the same attach, run and detach sequence as ProcEXPORT.
    ''' </summary>
    Private Sub ProcIMPORT(ByVal TabProc() As String)
        Dim Proc As New Selrazo.Data.Procedures.ClasseProcIMPORT
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("IMPORT").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        RemoveHandler Proc.Compile, AddressOf Compile

        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Migrates tables to the current format through MyTable, either one table (TABLEMMT, with an
    ''' optional target name TABLEMIG) or a whole folder (REPERTOIRE, with an optional output folder
    ''' REPOUT). Option words are compared in upper case.
    ''' </summary>
    Private Sub ProcMMTTOMIG(ByVal TabProc() As String)
        Dim IsTableMMT, IsTableSELRAZO, IsRepertoire, IsRepertoireOut As Boolean
        Dim i As Integer
        Dim OK As Boolean
        Dim TabStr() As String
        Dim NomTableMMT, NomTableSELRAZO, NomRepertoire As String
        Dim NomRepertoireOut As String
        NomTableMMT = ""
        NomTableSELRAZO = ""
        NomRepertoire = ""
        NomRepertoireOut = ""
        For i = 1 To UBound(TabProc) - 2

            TabStr = TabProc(i).Split(New Char() {" "c})
            Select Case TabStr(0).ToUpper

                Case "TABLEMMT"
                    If UBound(TabStr, 1) >= 1 Then
                        ' The value is taken as the whole rest of the line, not just the second
                        ' word, so paths with spaces survive. Example: "REPERTOIRE C:\My Dir" has
                        ' a keyword of length 10, Mid starts at 11 and gives " C:\My Dir", which
                        ' Trim turns into "C:\My Dir".
                        TabStr(1) = Trim(Mid(TabProc(i), Len(TabStr(0)) + 1, Len(TabProc(i))))
                        NomTableMMT = RenvoiFichier(TabStr(1), ".selrazo", False)
                    End If
                    IsTableMMT = True : OK = True

                Case "TABLEMIG"
                    If UBound(TabStr, 1) >= 1 Then
                        TabStr(1) = Trim(Mid(TabProc(i), Len(TabStr(0)) + 1, Len(TabProc(i))))
                        NomTableSELRAZO = TabStr(1)
                    End If
                    IsTableSELRAZO = True : OK = True

                Case "REPERTOIRE"
                    If UBound(TabStr, 1) >= 1 Then
                        TabStr(1) = Trim(Mid(TabProc(i), Len(TabStr(0)) + 1, Len(TabProc(i))))
                        NomRepertoire = TabStr(1)
                    End If
                    IsRepertoire = True : OK = True

                Case "REPOUT"
                    If UBound(TabStr, 1) >= 1 Then
                        TabStr(1) = Trim(Mid(TabProc(i), Len(TabStr(0)) + 1, Len(TabProc(i))))
                        NomRepertoireOut = TabStr(1)
                    End If
                    IsRepertoireOut = True : OK = True

            End Select

            ' An unknown word ends the procedure before any migration starts.
            If Not OK Then
                onInfoLog("ERREUR:" & vbTab & TabStr(0).ToUpper & " n'est pas une option de la PROC MMTTOMIG")
                Exit Sub
            Else
                OK = False
            End If

        Next i

        ' Needs a table or a folder; when both are given, the folder wins.
        If IsTableMMT Or IsRepertoire Then
            IsInProc = True
            Dim t1 As DateTime = Now
            onInfoLog("NOTE:" & vbTab & "Début de la Proc MMTTOMIG, " & t1.ToLongDateString & " " & t1.ToLongTimeString)

            Dim Tbl As New MyTable
            AddHandler Tbl.InfoLog, AddressOf onInfoLog
            ' REPOUT matters only for a folder, and TABLEMIG only for a single table.
            If IsRepertoire Then
                If IsRepertoireOut Then
                    Tbl.MigrerRepertoire(NomRepertoire, NomRepertoireOut)
                Else
                    Tbl.MigrerRepertoire(NomRepertoire)
                End If
            ElseIf IsTableSELRAZO Then
                Tbl.MigrerTable(NomTableMMT, NomTableSELRAZO)
            Else
                Tbl.MigrerTable(NomTableMMT)
            End If

            Dim t As TimeSpan = DateTime.Now.Subtract(t1)

            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la procédure MMTTOMIG, le traitement a pris : " & FormatIntervalTemps(t))
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure MMTTOMIG")
        End If
    End Sub
#End Region

#Region "MANIP GRAPH"

    ''' <summary>
    ''' Graph wrapper. The host supplies the target control through GraphStart before ClasseGPLOT is
    ''' built around it.
    ''' </summary>
    Private Sub ProcGRAPH(ByVal TabProc() As String)
        Dim CG As GraphControl
        ' CG starts empty and is whatever the host's GraphStart handler assigns to the ByRef
        ' argument.
        onGraphStart(CG)

        Dim Proc As New ClasseGPLOT(CG)

        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.CopieFicSansDecomp, AddressOf CopieFicSansDecomp
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GRAPH").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        ' The graph's temporary bitmap file is deleted once the procedure is done, whether or not
        ' it raised an exception.
        If System.IO.File.Exists(Proc.mGR.Graph.mBMPTempFile) Then
            System.IO.File.Delete(Proc.mGR.Graph.mBMPTempFile)
        End If
        IsInProc = False
        Exit Sub

    End Sub
#End Region

#Region "MANIP DESSIN"

    ''' <summary>
    ''' Colour scheme wrapper. MySchemaCouleur is built with False, then run with the SCHEMA
    ''' template, and its InfoLog handler is detached afterwards.
    ''' </summary>
    Private Sub ProcSCHEMA(ByVal TabProc() As String)
        Dim Proc As New Utilities.Schemas.MySchemaCouleur(False)
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("SCHEMA").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same attach, run and detach sequence as ProcSCHEMA, for MySchemaPuce and the SCHEMAPUCES
    ''' template.
    ''' </summary>
    Private Sub ProcSCHEMAPUCES(ByVal TabProc() As String)
        Dim Proc As New Utilities.Schemas.MySchemaPuce(False)
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("SCHEMAPUCES").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same attach, run and detach sequence as ProcSCHEMA, for MySchemaBord and the SCHEMABORDURE
    ''' template.
    ''' </summary>
    Private Sub ProcSCHEMABORDURE(ByVal TabProc() As String)
        Dim Proc As New Utilities.Schemas.MySchemaBord(False)
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("SCHEMABORDURE").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Text drawing wrapper for MyTexte on the same attach, run and detach sequence.
    ''' </summary>
    Private Sub ProcTEXTE(ByVal TabProc() As String)
        Dim Proc As New Utilities.Dessin.MyTexte
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("TEXTE").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Background drawing wrapper for MyBackground on the same attach, run and detach sequence.
    ''' </summary>
    Private Sub ProcBACKGROUND(ByVal TabProc() As String)

        Dim Proc As New Utilities.Dessin.MyBackground
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("BACKGROUND").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Bullet drawing wrapper for MyPuce on the same attach, run and detach sequence.
    ''' </summary>
    Private Sub ProcPUCE(ByVal TabProc() As String)

        Dim Proc As New Utilities.Dessin.MyPuce
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("PUCE").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub

    End Sub

    ''' <summary>
    ''' Card wrapper for MyFiche from the map layers namespace; same attach, run and detach
    ''' sequence.
    ''' </summary>
    Private Sub ProcFICHE(ByVal TabProc() As String)

        Dim Proc As New Carte.Couches.Divers.MyFiche
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("FICHE").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub

    End Sub

    ''' <summary>
    ''' Wrapper for MyInterieur with the BACK template; same attach, run and detach sequence.
    ''' </summary>
    Private Sub ProcBACK(ByVal TabProc() As String)

        Dim Proc As New Utilities.Dessin.MyInterieur
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("BACK").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub

    End Sub

    ''' <summary>
    ''' Border wrapper for MyBord with the BORD template; same attach, run and detach sequence.
    ''' </summary>
    Private Sub ProcBORD(ByVal TabProc() As String)

        Dim Proc As New Utilities.Dessin.MyBord
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("BORD").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RemoveHandler Proc.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub


    End Sub

#End Region

#Region "PROC DES PROCS"

    ''' <summary>
    ''' Applies option lines to the live configuration object Déclarations.CONFIG itself, not to a
    ''' new procedure object.
    ''' </summary>
    Private Sub ProcCONFIG(ByVal TabProc() As String)
        Dim Cfg As Selrazo.Config.Configuration.MyCONFIG = Déclarations.CONFIG
        AddHandler Cfg.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("CONFIG").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Cfg.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        ' CONFIG outlives this call, so the handler has to come off again; otherwise each later
        ' PROC CONFIG would add another subscription and every message would be logged once more.
        RemoveHandler Cfg.InfoLog, AddressOf onInfoLog
        IsInProc = False
        Exit Sub
    End Sub

#End Region

#Region "PROC LANGAGE"
    ''' <summary>
    ''' Dialog wrapper. IsGenereCodePGM is turned off and the host told through DialogWindow before
    ''' the dialog runs, then FinDialogWindow is raised and the setting restored, in that order.
    ''' </summary>
    Private Sub ProcDIALOG(ByVal TabProc() As String)
        Dim Proc As New Selrazo.Langage.Procedures.ClasseProcDIALOG
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("DIALOG").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Dim Bool As Boolean = Déclarations.CONFIG.CARTE.IsGenereCodePGM
        Déclarations.CONFIG.CARTE.IsGenereCodePGM = False
        ' DialogWindow is raised after the setting change and before SetProcOptions;
        ' FinDialogWindow is raised after it even when an exception was caught.
        RaiseEvent DialogWindow()
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        RaiseEvent FinDialogWindow()
        Déclarations.CONFIG.CARTE.IsGenereCodePGM = Bool
        IsInProc = False
        Exit Sub
    End Sub
    ''' <summary>
    ''' Licence wrapper for ClasseProcLICENCE; relays only InfoLog.
    ''' </summary>
    Private Sub ProcLICENCE(ByVal TabProc() As String)
        Dim Proc As New Selrazo.Langage.Procedures.ClasseProcLICENCE
        AddHandler Proc.Infolog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("LICENCE").Clone(), MyProc)
        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub


    ''' <summary>
    ''' Handles its own option words in upper case. Most only raise flags during parsing; the
    ''' reports are written afterwards in a fixed order, whatever order the options came in.
    ''' </summary>
    Private Sub ProcOPTIONS(ByVal TabProc() As String)
        Dim i As Integer
        Dim OK, IsProceduresInit, IsfabFonc, IsEncodingInit, IsMatFoncInit, IsMacvarInit, IsListeEnc, IsPageCode, IsListeEncodages As Boolean
        Dim NomProc As String = ""
        Dim TextProc As String = ""
        Dim Encodage As String = ""
        Dim str As String
        Dim IsSub As Boolean
        Dim Lstr() As String
        Dim l As Integer
        Dim Macro As New ClasseMacro
        Dim Encoding As System.Text.Encoding, e As DictionaryEntry, ue As System.Text.Encoding
        Dim PageCode As String = ""


        ' Each option line is split on spaces; only the first word and at most one value word are
        ' read.
        For i = 1 To UBound(TabProc) - 2
            Lstr = Split(TabProc(i), " ")
            Select Case Lstr(0).ToUpper
                ' PROCHELP acts at once during parsing, and only for a procedure name that
                ' ProcExist knows.
                Case "PROCHELP"
                    If UBound(Lstr, 1) >= 1 Then
                        str = Lstr(1).ToUpper
                        If Déclarations.CONFIG.GENERAL.mProcs.ProcExist(str) Then
                            Déclarations.CONFIG.GENERAL.mProcs.OpenHelp(str)
                        End If

                    End If
                    OK = True
                Case "PROCEDURE"
                    If UBound(Lstr, 1) >= 1 Then NomProc = Lstr(1).ToUpper
                    IsProceduresInit = True : OK = True
                Case "TABFONC"
                    IsfabFonc = True : OK = True
                Case "SUB"
                    IsSub = True : OK = True
                Case "MATFONC"
                    IsMatFoncInit = True : OK = True
                Case "MACVAR"
                    IsMacvarInit = True : OK = True
                Case "SUBTEXT"
                    If UBound(Lstr, 1) >= 1 Then TextProc = UCase(Lstr(1))
                    IsEncodingInit = True : OK = True
                ' NOTES and NONOTES change IsNoNotes at once, so the setting applies to the rest
                ' of the program.
                Case "NOTES"
                    IsNoNotes = False : OK = True
                Case "NONOTES"
                    IsNoNotes = True : OK = True
                Case "NOMENCODAGE"
                    If UBound(Lstr, 1) >= 1 Then Encodage = UCase(Lstr(1))
                    IsListeEnc = True : OK = True
                Case "LISTEENCODAGES"
                    IsListeEncodages = True : OK = True
                Case "CODEPAGEENCODAGE"
                    If UBound(Lstr, 1) >= 1 Then PageCode = UCase(Lstr(1))
                    IsPageCode = True : OK = True
            End Select
            If Not OK Then onInfoLog("ERREUR:" & vbTab & UCase(Lstr(0)) & " n'est pas une option de la PROC OPTIONS") : Exit Sub
            OK = False
        Next i

        ' Reports follow in this order: procedure options, TAB functions, subroutines, MATRIX
        ' functions, macro variables, subroutine text, then the encoding options.
        onInfoLog("NOTE:" & vbTab & "Début de la PROC OPTIONS")

        If IsProceduresInit Then
            onInfoLog("NOTE:" & vbTab & "Options de la procédure " & NomProc)
            onInfoLog(ListeDesOptions(NomProc))
        End If

        If IsfabFonc Then
            onInfoLog("NOTE:" & vbTab & "Fonctions de l'étape Tab")
            onInfoLog(ListeFoncTab)
        End If

        ' The subroutine list and the macro variables are read from a new ClasseMacro created at
        ' the top of this method.
        If IsSub Then
            onInfoLog("NOTE:" & vbTab & "Liste des Subroutines compilées")
            onInfoLog(Macro.ListeMacro)
        End If

        If IsMatFoncInit Then
            onInfoLog("NOTE:" & vbTab & "Fonctions de l'étape Matrix")
            onInfoLog(ListeFoncMat)
        End If

        If IsMacvarInit Then
            onInfoLog("NOTE:" & vbTab & "Liste des Macro Variables et de leurs Valeurs")
            onInfoLog(Macro.ListeVar)
        End If

        ' IsEncodingInit is the flag raised by SUBTEXT; it prints the text of the subroutine named
        ' there, upper-cased.
        If IsEncodingInit Then
            onInfoLog("NOTE:" & vbTab & "Texte de la SubRoutine: " & UCase(TextProc))
            onInfoLog(Macro.SyntMacro(TextProc))
        End If

        ' .NET matches encoding names without regard to case, so upper-casing Encodage changes
        ' nothing. An unknown name throws and is logged. The code page is stored in EncodageSELRAZO
        ' and the configuration saved, so the choice persists.
        If IsListeEnc Then

            Try
                Encoding = System.Text.Encoding.GetEncoding(Encodage)

                Déclarations.CONFIG.GENERAL.EncodageSELRAZO = Encoding.CodePage
                onInfoLog("NOTE:" & vbTab & "Encodage = " & Encoding.EncodingName & " / " & Encoding.HeaderName)
                Selrazo.Config.Configuration.MyCONFIG.Save()
            Catch ex As Exception
                onInfoLog("ERREUR:" & vbTab & ex.Message)
            End Try

        End If

        ' Lists each entry of Encodings as its code page and descriptive name.
        If IsListeEncodages Then
            For Each e In CType(Encodings, DictionaryBase)
                ue = CType(e.Value, System.Text.Encoding)
                onInfoLog("Code Page = " & ue.CodePage.ToString & vbTab & "Description = " & ue.EncodingName)
            Next
        End If

        ' CInt throws on non-numeric text and GetEncoding throws on an unknown page; both are
        ' caught and logged. A valid page is stored in EncodageSELRAZO and the configuration
        ' saved.
        If IsPageCode Then
            Try

                ue = System.Text.Encoding.GetEncoding(CInt(PageCode))

                Déclarations.CONFIG.GENERAL.EncodageSELRAZO = ue.CodePage
                onInfoLog("NOTE:" & vbTab & "Code Page = " & ue.CodePage.ToString & vbTab & "Description = " & ue.EncodingName)
                Selrazo.Config.Configuration.MyCONFIG.Save()
            Catch ex As Exception
                onInfoLog("ERREUR:" & vbTab & ex.Message)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Management wrapper for ClasseProcMANAGE; relays only InfoLog.
    ''' </summary>
    Private Sub ProcMANAGE(ByVal TabProc() As String)
        Dim Proc As New ClasseProcMANAGE
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("MANAGE").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Defines or removes a library in the configuration. NOM is required, together with CHEM
    ''' (path) or EFFACE (remove); when both CHEM and EFFACE are given, the library is defined.
    ''' </summary>
    Private Sub ProcLIB(ByVal TabProc() As String)
        Dim IsLib, IsEfface, OK, IsNom As Boolean
        Dim i As Integer
        Dim j As Integer

        Dim NomLib As String = ""
        Dim CheminLib As String = ""
        Dim str As String

        For i = 1 To UBound(TabProc) - 2
            Dim TabStr() As String
            TabStr = Split(TabProc(i), " ")
            Select Case TabStr(0).ToUpper
                Case "CHEM"
                    If UBound(TabStr, 1) >= 1 Then
                        ' The path words are joined back with spaces, so "CHEM C:\My Data" gives
                        ' "C:\My Data".
                        For j = 1 To UBound(TabStr)
                            If j > 1 Then
                                CheminLib &= " " & TabStr(j)
                            End If
                            If j = 1 Then
                                CheminLib = TabStr(j)
                            End If
                        Next
                    End If
                    IsLib = True : OK = True
                Case "NOM"
                    If UBound(TabStr, 1) >= 1 Then NomLib = TabStr(1)
                    IsNom = True : OK = True
                Case "EFFACE" : IsEfface = True : OK = True
            End Select
            If Not OK Then
                onInfoLog("ERREUR:" & vbTab & UCase(TabStr(0)) & " n'est pas une option de la PROC LIB")
                Exit Sub
            Else
                OK = False
            End If

        Next i

        If (IsLib And IsNom) Or (IsEfface And IsNom) Then
            onInfoLog("NOTE:" & vbTab & "Début de la PROC LIB")
            ' An existing library of the same name is removed before Add, so defining it again
            ' replaces its path.
            If IsLib Then
                'Création d'une Lib ds Config
                If Déclarations.CONFIG.GENERAL.mLibs.NomExist(NomLib) Then Déclarations.CONFIG.GENERAL.mLibs.Remove(NomLib)
                Déclarations.CONFIG.GENERAL.mLibs.Add(NomLib, CheminLib)
            Else
                'Effacement d'une Lib ds Config
                Déclarations.CONFIG.GENERAL.mLibs.Remove(NomLib)
            End If
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure LIB")
        End If
    End Sub


    ''' <summary>
    ''' Reports a table's location, creation date, encoding, counts and variable attributes; with
    ''' TabOut it also writes those attributes into a new table through a generated TAB step. Option
    ''' words must match exactly in case.
    ''' </summary>
    Private Sub ProcINFOTABLE(ByVal TabProc() As String)
        'PROC INFOTABLE´TABLE=TAB1´;
        Dim IsTable, IsPrint, IsTabOut, IsConnect As Boolean
        Dim i As Short
        Dim OK As Boolean
        Dim Nomtab As String = ""
        Dim NomFic As String
        Dim DT As New MyTable
        Dim LstrS() As String
        Dim V, V2 As MyVariable
        Dim Vs As MyVariables
        Dim j As Short
        Dim T As DateTime
        Dim NomTableOut As String
        Dim mgs, mgs2 As String
        Dim LengthNom, LengthFormat, LengthLabel As Integer
        Dim Str As String


        For i = 1 To UBound(TabProc) - 2

            LstrS = Split(TabProc(i), " ")
            ' With the Connect option and a Table, nothing is done at all.
            Select Case LstrS(0)

                Case "Table"
                    If UBound(LstrS, 1) >= 1 Then Nomtab = LstrS(1)
                    IsTable = True : OK = True
                ' NoPrint also reads a table name into Nomtab, so with both NoPrint and Table the
                ' line that comes last sets the name.
                Case "NoPrint"
                    If UBound(LstrS, 1) >= 1 Then Nomtab = LstrS(1)
                    IsPrint = True : OK = True
                Case "TabOut"
                    If UBound(LstrS, 1) >= 1 Then NomTableOut = LstrS(1)
                    IsTabOut = True : OK = True
                Case "Connect"
                    IsConnect = True : OK = True

            End Select

            If Not OK Then onInfoLog("ERREUR:" & vbTab & UCase(LstrS(0)) & " n'est pas une option de la PROC INFOTABLE") : Exit Sub
            OK = False
        Next i

        If IsTable And IsConnect Then
        ElseIf IsTable Then
            onInfoLog("NOTE:" & vbTab & "Début de la PROC INFOTABLE")
            NomFic = RenvoiFichier(Nomtab, ".selrazo", False)
            DT.Fichier = NomFic
            If DT.N = 0 Then
                onInfoLog("ERREUR: La table " & Nomtab & " n'existe pas") : Exit Sub
            End If
            onInfoLog(vbTab & "Table         " & vbTab & ":" & vbTab & Nomtab)
            onInfoLog(vbTab & "Chemin complet" & vbTab & ":" & vbTab & NomFic)
            ' A name without a dot is reported in the WORK library; otherwise the part before the
            ' dot is looked up in Libs.
            LstrS = Split(Nomtab, ".")
            If UBound(LstrS, 1) = 0 Then
                onInfoLog(vbTab & "Librarie     " & vbTab & ":" & vbTab & "WORK")
            Else
                onInfoLog(vbTab & "Librarie     " & vbTab & ": " & vbTab & Déclarations.CONFIG.GENERAL.Libs(LstrS(0)))
            End If
            ' Vs is read once and used for the count, the printout and the TabOut step.
            Vs = DT.VariablesAttributs
            ' RecupDateCreationTab gives an OLE Automation date number, which FromOADate turns
            ' into a DateTime.
            T = Date.FromOADate(DT.RecupDateCreationTab)
            onInfoLog(vbTab & "Table créée le" & vbTab & ":" & vbTab & T.ToLongDateString & " à " & T.ToLongTimeString)
            onInfoLog(vbTab & "Encodage" & vbTab & ":" & vbTab & DT.EncodeIN.EncodingName & vbTab & DT.EncodeIN.HeaderName)
            onInfoLog(vbTab & "Nb Observations" & vbTab & ":" & vbTab & DT.N.ToString)
            onInfoLog(vbTab & "Nb Variables" & vbTab & ":" & vbTab & Vs.Count.ToString)
            onInfoLog("")
            onInfoLog(vbTab & "Variables :")
            If Not IsPrint Then
                For j = 0 To Vs.Count - 1
                    V = Vs(j)
                    mgs = V.Nom
                    ' Names are cut to 20 characters and padded to 20 so the columns line up.
                    ' Example: "Age" gets 17 trailing spaces.
                    If mgs.Length > 20 Then mgs = Left(mgs, 20)
                    mgs = mgs & Space(20 - mgs.Length)
                    mgs2 = vbTab & vbTab & "Nom = " & mgs & vbTab & vbTab & "Type = " & V.mType.ToString & vbTab & "Format = " & V.mFormat & vbTab & "Label = "
                    ' Backquotes in labels are shown as apostrophes.
                    If V.Label <> Nothing Then mgs2 &= V.Label.Replace("`", "'")
                    onInfoLog(mgs2)
                Next
            End If
            If IsTabOut Then
                ' Column widths start at 1 and grow to the longest name, format and label.
                ' Example: names "id" and "revenu" give LengthNom 6.
                LengthNom = 1 : LengthFormat = 1 : LengthLabel = 1
                For j = 0 To Vs.Count - 1
                    V = Vs(j)
                    If V.Nom.Length > LengthNom Then LengthNom = V.Nom.Length
                    If V.mFormat.Length > LengthFormat Then LengthFormat = V.mFormat.Length
                    If V.Label.Length > LengthLabel Then LengthLabel = V.Label.Length
                Next
                ' The script opens the output table, declares the lengths, then assigns Nom, Type,
                ' Format and Label and issues Stock once for each variable, so the result has one
                ' row per variable, and it ends with Fintab.
                Str = "Tab " & NomTableOut & " ;"
                Str &= "  Length " & "NOM = " & LengthNom.ToString & " ;"
                Str &= "  Length " & "Type = " & "1" & " ;"
                Str &= "  Length " & "Format = " & LengthFormat.ToString & " ;"
                Str &= "  Length Label = " & LengthLabel.ToString & " ;"
                For j = 0 To Vs.Count - 1
                    V2 = Vs(j)
                    Str &= "Nom = '" & V2.Nom & "' ;"
                    Str &= "Type = '" & V2.mType.ToString & "' ;"
                    Str &= "Format = '" & V2.mFormat & "' ;"
                    Str &= "Label = '" & V2.Label & "' ;"
                    Str &= "Stock ;"
                Next
                Str &= "Fintab ;"
                ' Not silent, so the generated step logs its own notes; Forced lets it run while
                ' this program is busy.
                Me.Compile(Str, False, True)
            End If
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure INFOTABLE")
        End If
    End Sub

    ''' <summary>
    ''' Asks the host to open a table. Only the exact-case option Table is accepted.
    ''' </summary>
    Private Sub ProcAFFICHE(ByVal TabProc() As String)
        Dim IsTable, IsCARTEInit As Boolean
        Dim i As Short
        Dim OK As Boolean
        Dim T, NomTab As String
        Dim DT As New MyTable
        Dim LstrS() As String

        For i = 1 To UBound(TabProc) - 2

            LstrS = Split(TabProc(i), " ")
            Select Case LstrS(0)

                Case "Table"
                    If UBound(LstrS, 1) >= 1 Then NomTab = LstrS(1)
                    IsTable = True : OK = True

            End Select

            If Not OK Then onInfoLog("ERREUR:" & vbTab & UCase(LstrS(0)) & " n'est pas une option de la PROC AFFICHE") : Exit Sub
            OK = False
        Next i

        ' RenvoiFichier turns the table name into its .selrazo path before the existence check
        ' below.
        If IsTable Then
            onInfoLog("NOTE:" & vbTab & "Début de la PROC AFFICHE")
            T = RenvoiFichier(NomTab, ".selrazo", False)

            ' The host is asked to open the table only when the file exists and has the .SELRAZO
            ' extension.
            If System.IO.File.Exists(T) And T.ToUpper.EndsWith(".SELRAZO") Then
                RaiseEvent OuvreDonnees(T)
            End If
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure INFOTABLE")
        End If
    End Sub

    ''' <summary>
    ''' Download wrapper for ClasseProcDOWNLOAD; relays only InfoLog.
    ''' </summary>
    Private Sub ProcDOWNLOAD(ByVal TabProc() As String)
        Dim Proc As New Selrazo.Data.Procedures.ClasseProcDOWNLOAD
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("DOWNLOAD").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub

    ''' <summary>
    ''' Copy wrapper for ClasseProcCOPIE; relays only InfoLog.
    ''' </summary>
    Private Sub ProcCOPIE(ByVal TabProc() As String)

        Dim Proc As New Selrazo.Langage.Procedures.ClasseProcCOPIE
        AddHandler Proc.InfoLog, AddressOf onInfoLog

        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("COPIE").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        IsInProc = True
        Try
            Proc.SetProcOptions(Options)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
        Exit Sub
    End Sub



#End Region

#Region "PROC STAT TABLE"
#Region "INVERSE"
    ''' <summary>
    ''' Inverts a table seen as a matrix. Options come from the INVERSE template and need TABLE and
    ''' TABOUT. The chosen numeric columns are copied to Temp.ProcInverse, then a generated MATRIX
    ''' step loads them, inverts them and writes the result table.
    ''' </summary>
    Private Sub ProcINVERSE(ByVal TabProc() As String)
        Dim a As Integer
        Dim t1, t2 As DateTime
        Dim t As TimeSpan
        Dim C As String
        Dim NomFic As String
        Dim DT As New MyTable
        Dim OB As New ClasseEtapeData
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("INVERSE").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        ' IsInit tells whether an option was written in the block, so both names must be present.
        If Options.Item("TABLE").IsInit And Options.Item("TABOUT").IsInit Then
            t1 = Now
            onInfoLog("NOTE:" & vbTab & "Début de la PROC INVERSE, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
            onInfoLog("")
            DT.Fichier = RenvoiFichier(Options.Item("TABLE").Texte, ".selrazo", False)
            If DT.N = 0 Then
                onInfoLog("ERREUR: La table " & Options.Item("TABLE").Texte & " n'existe pas") : Exit Sub
            End If
            If Options.Item("VARIABLES").Texte = Nothing Then
                Options.Item("VARIABLES").Texte = "_ALL_"
            End If
            ' _ALL_ here keeps only numeric variables. Types come from the zero-based mVariables
            ' and names from the one-based NomVar, so the loop pairs mVariables(a - 1) with
            ' NomVar(a).
            If Options.Item("VARIABLES").Texte.ToUpper = "_ALL_" Then
                Options.Item("VARIABLES").Texte = ""
                For a = 1 To DT.P
                    If MyVariable.IsTypeNumeric(DT.mVariables(a - 1).mType) Then
                        Options.Item("VARIABLES").Texte &= DT.NomVar(a) & " "
                    End If
                Next
            End If
            DT.IsVarInTab(Options.Item("VARIABLES").Texte, C)
            If C <> "" Then
                onInfoLog("ERREUR:" & vbTab & "Les variables " & C & " n'appartiennent pas à la table " & Options.Item("TABLE").Texte) : Exit Sub
            End If
            IsInProc = True
            ' The input table is closed before the step or copy below reads it.
            DT.CloseTable()
            If Options.Item("WHERE").IsInit Then
                C = "Tab Temp.ProcInverse ;" & vbNewLine
                C &= "  Ouvre " & Options.Item("TABLE").Texte & " ;" & vbNewLine
                C &= "  Keep " & Options.Item("VARIABLES").Texte & " ;" & vbNewLine
                C &= "  Where " & Options.Item("WHERE").Texte & " ;" & vbNewLine
                C &= "Fintab ;" & vbNewLine
                Compile(C, True, True)
            Else
                OB.CopieFicSansDecomp(Options.Item("TABLE").Texte, "Temp.ProcInverse", Options.Item("VARIABLES").Texte)
            End If

            ' Example for TABOUT R: "Matrix ; TabInMat Temp.ProcInverse,A ; B = Inv(A) ; MatInTab
            ' B,R ; FinMatrix ;", run silently through the Forced overload.
            C = "Matrix ;" & vbNewLine
            C &= "  TabInMat Temp.ProcInverse,A ;" & vbNewLine
            C &= "  B = Inv(A) ;" & vbNewLine
            C &= "  MatInTab B," & Options.Item("TABOUT").Texte & " ;" & vbNewLine
            C &= "FinMatrix ;"
            Compile(C, True, True)

            t2 = DateTime.Now
            t = t2.Subtract(t1)
            DT.Fichier = RenvoiFichier(Options.Item("TABOUT").Texte, ".selrazo", False)

            onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & Options.Item("TABOUT").Texte)
            onInfoLog(vbTab & vbTab & "NB OBS : " & Format(DT.N, "# ##0") & "   ; NB VAR : " & CStr(DT.P))
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la PROC INVERSE, le traitement a pris : " & FormatIntervalTemps(t))

        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure INVERSE")
        End If
    End Sub
#End Region

#Region "COVARIANCES"
    ''' <summary>
    ''' Same flow as ProcINVERSE, but the matrix step computes covariances, or correlations when the
    ''' CORRELATIONS option is present, from Temp.ProcCovariances.
    ''' </summary>
    Private Sub ProcCOVARIANCES(ByVal TabProc() As String)
        Dim a As Integer
        Dim t1, t2 As DateTime
        Dim t As TimeSpan
        Dim C As String
        Dim NomFic As String
        Dim DT As New MyTable
        Dim OB As New ClasseEtapeData
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("COVARIANCES").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        If Options.Item("TABLE").IsInit And Options.Item("TABOUT").IsInit Then
            t1 = Now
            onInfoLog("NOTE:" & vbTab & "Début de la PROC COVARIANCES, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
            onInfoLog("")
            NomFic = RenvoiFichier(Options.Item("TABLE").Texte, ".selrazo", False)
            DT.Fichier = NomFic
            If DT.N = 0 Then
                onInfoLog("ERREUR: La table " & Options.Item("TABLE").Texte & " n'existe pas")
                Exit Sub
            End If
            ' Comparing with "" has the same effect as the Nothing tests in the other two
            ' procedures, since Visual Basic treats both alike for strings.
            If Options.Item("VARIABLES").Texte = "" Then
                Options.Item("VARIABLES").Texte = "_ALL_"
            End If
            If Options.Item("VARIABLES").Texte.ToUpper = "_ALL_" Then
                Options.Item("VARIABLES").Texte = ""
                For a = 1 To DT.P
                    If MyVariable.IsTypeNumeric(DT.mVariables(a - 1).mType) Then
                        Options.Item("VARIABLES").Texte &= DT.NomVar(a) & " "
                    End If
                Next
            End If

            DT.IsVarInTab(Options.Item("VARIABLES").Texte, C)

            If C <> "" Then
                onInfoLog("ERREUR: Les variables " & C & " n'appartiennent pas à la table " & Options.Item("TABLE").Texte)
                Exit Sub
            End If
            IsInProc = True
            If Options.Item("WHERE").IsInit Then
                C = "Tab Temp.ProcCovariances ;" & vbNewLine
                C &= "  Ouvre " & Options.Item("TABLE").Texte & " ;" & vbNewLine
                C &= "  Keep " & Options.Item("VARIABLES").Texte & " ;" & vbNewLine
                C &= "  Where " & Options.Item("WHERE").Texte & " ;" & vbNewLine
                C &= "Fintab ;" & vbNewLine
                Compile(C, True, True)
            Else
                OB.CopieFicSansDecomp(Options.Item("TABLE").Texte, "Temp.ProcCovariances", Options.Item("VARIABLES").Texte)
            End If

            C = "Matrix ;" & vbNewLine
            C &= "  TabInMat Temp.ProcCovariances,A ;" & vbNewLine
            ' CORRELATIONS only needs to be present; its value is not read.
            If Options.Item("CORRELATIONS").IsInit Then
                C &= "  B = Corr(A) ;" & vbNewLine
            Else
                C &= "  B = Cov(A) ;" & vbNewLine
            End If
            C &= "  MatInTab B," & Options.Item("TABOUT").Texte & " ;" & vbNewLine
            C &= "FinMatrix ;"
            Compile(C, True, True)
            NomFic = RenvoiFichier(Options.Item("TABOUT").Texte, ".selrazo", False)
            DT.Fichier = NomFic
            onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & Options.Item("TABOUT").Texte)
            onInfoLog(vbTab & vbTab & "NB OBS : " & Format(DT.N, "# ##0") & "   ; NB VAR : " & CStr(DT.P))
            onInfoLog("")
            t2 = DateTime.Now
            t = t2.Subtract(t1)
            onInfoLog("NOTE:" & vbTab & "Fin de la PROC COVARIANCES, le traitement a pris : " & FormatIntervalTemps(t))
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure COVARIANCES")
        End If
    End Sub
#End Region

#Region "FREQUENCES"
    ''' <summary>
    ''' Same flow as ProcINVERSE for frequency tables. LIGNES gives row profiles, COLONNES column
    ''' profiles, and with neither the matrix step calls Freq.
    ''' </summary>
    Private Sub ProcFREQUENCES(ByVal TabProc() As String)
        Dim a As Integer
        Dim t1, t2 As DateTime
        Dim t As TimeSpan
        Dim C As String
        Dim NomFic As String
        Dim DT As New MyTable
        Dim OB As New ClasseEtapeData
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("FREQUENCES").Clone(), MyProc)

        Options.AddLignes(TabProc, 1, UBound(TabProc) - 2)
        If Options.Item("TABLE").IsInit And Options.Item("TABOUT").IsInit Then
            t1 = Now
            onInfoLog("NOTE:" & vbTab & "Début de la PROC FREQUENCES, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
            onInfoLog("")
            DT.Fichier = RenvoiFichier(Options.Item("TABLE").Texte, ".selrazo", False)
            If DT.N = 0 Then
                onInfoLog("ERREUR:" & vbTab & "La table " & Options.Item("TABLE").Texte & " n'existe pas")
                Exit Sub
            End If
            If Options.Item("VARIABLES").Texte = Nothing Then
                Options.Item("VARIABLES").Texte = "_ALL_"
            End If
            If Options.Item("VARIABLES").Texte.ToUpper = "_ALL_" Then
                Options.Item("VARIABLES").Texte = ""
                For a = 1 To DT.P
                    If MyVariable.IsTypeNumeric(DT.mVariables(a - 1).mType) Then
                        Options.Item("VARIABLES").Texte &= DT.NomVar(a) & " "
                    End If
                Next
            End If
            DT.IsVarInTab(Options.Item("VARIABLES").Texte, C)
            If C <> "" Then onInfoLog("ERREUR:" & vbTab & "Les variables " & C & " n'appartiennent pas à la table " & Options.Item("TABLE").Texte) : Exit Sub
            IsInProc = True
            ' Here the generated step writes Where before Keep, the reverse of INVERSE and
            ' COVARIANCES.
            If Options.Item("WHERE").IsInit Then
                C = "Tab Temp.ProcFrequences ;" & vbNewLine
                C &= "  Ouvre " & Options.Item("TABLE").Texte & " ;" & vbNewLine
                C &= "  Where " & Options.Item("WHERE").Texte & " ;" & vbNewLine
                C &= "  Keep " & Options.Item("VARIABLES").Texte & " ;" & vbNewLine
                C &= "Fintab ;" & vbNewLine
                Compile(C, True, True)
            Else
                OB.CopieFicSansDecomp(Options.Item("TABLE").Texte, "Temp.ProcFrequences", Options.Item("VARIABLES").Texte)
            End If
            C = "Matrix ;" & vbNewLine
            C &= "  TabInMat Temp.ProcFrequences,A ;" & vbNewLine
            ' When both LIGNES and COLONNES are given, LIGNES wins.
            If Options.Item("LIGNES").IsInit Then
                C &= "  B = ProfilL(A) ;" & vbNewLine
            ElseIf Options.Item("COLONNES").IsInit Then
                C &= "  B = ProfilC(A) ;" & vbNewLine
            Else
                C &= "  B = Freq(A) ;" & vbNewLine
            End If
            C &= "  MatInTab B," & Options.Item("TABOUT").Texte & " ;" & vbNewLine
            C &= "FinMatrix ;"
            Compile(C, True, True)
            DT.Fichier = RenvoiFichier(Options.Item("TABOUT").Texte, ".selrazo", False)
            onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & Options.Item("TABOUT").Texte)
            onInfoLog(vbTab & vbTab & "NB OBS : " & Format(DT.N, "# ##0") & "   ; NB VAR : " & CStr(DT.P))
            onInfoLog("")
            t2 = DateTime.Now
            t = t2.Subtract(t1)
            onInfoLog("NOTE:" & vbTab & "Fin de la PROC FREQUENCES, le traitement a pris : " & FormatIntervalTemps(t))
        Else
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure FREQUENCES")
        End If
    End Sub
#End Region

#End Region

#Region "Database"
    ''' <summary>
    ''' Runs a DATABASE block on the database the resolver supplied. Besides logs, panels and nested
    ''' script, the procedure can make the UI process pending messages through DoEvents and report
    ''' the database in use.
    ''' </summary>
    Private Sub EtapeDATABASE(ByVal Base As Database.MyDatabase, ByVal TabProc() As String)
        Dim Proc As New Database.ClasseProcDATABASE
        ' The database is set before SetDatabase so that the block's statements act on it.
        Proc.Database = Base

        AddHandler Proc.AffichePanel, AddressOf onAffichePanel
        AddHandler Proc.InfoLog, AddressOf onInfoLog
        AddHandler Proc.Compile, AddressOf Compile
        AddHandler Proc.DoEvents, AddressOf onDoEvents
        AddHandler Proc.UseDatabase, AddressOf onUseDatabase

        IsInProc = True
        Try
            Proc.SetDatabase(TabProc)
        Catch ex As Exception
            onInfoLog(ex.Message)
        End Try
        IsInProc = False
    End Sub
#End Region

#Region "TAB"
    ''' <summary>
    ''' Runs a TAB data step. The header gives the output table and optional output options in
    ''' parentheses. The step writes to a free TEMP._temp file first, which then replaces the output
    ''' table, so the output is left untouched when the step throws.
    ''' </summary>
    Private Sub EtapeDATA(ByVal TabProc() As String)
        Dim NomTabOut As String
        Dim t2 As DateTime
        Dim t As TimeSpan
        Dim OB As ClasseEtapeData
        Dim i, a, Iso As Integer
        Dim str, NomTab, Optio As String
        Dim Tyty() As String
        Dim Tbl As New MyTable
        Dim Lreq() As String = Split(TabProc(0), " ")
        Dim OutInTab As Boolean
        Dim CA As String
        Dim Bool As Boolean = False
        OutInTab = False
        ' Header words after "Tab" are joined back with spaces, so a name followed by " (options)"
        ' stays whole until the parenthesis is cut off below.
        If UBound(Lreq, 1) >= 1 Then NomTab = Lreq(1)
        If UBound(Lreq, 1) > 1 Then
            For i = 2 To UBound(Lreq)
                NomTab = NomTab & " " & Lreq(i)
            Next i
        End If
        Dim t1 As DateTime = Now
        onInfoLog("NOTE:" & vbTab & "Début de l'étape TAB, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
        OB = New ClasseEtapeData
        ' Iso is the 1-based position of the first "(". When there is one, the text inside the
        ' parentheses found by FermePar goes to OptionsTableSortie, and NomTab keeps only the
        ' trimmed part before it.
        Iso = InStr(1, NomTab, "(")
        If Iso > 0 Then
            a = FermePar(NomTab, Iso + 1)
            Optio = Mid(NomTab, Iso + 1, a - Iso - 2)
            NomTab = Trim(Mid(NomTab, 1, Iso - 1))
            OB.OptionsTableSortie = Optio
        End If
        ' Finds the first free temporary name counting from 1. Example: with TEMP._temp1 and
        ' TEMP._temp2 on disk, a ends at 3.
        a = 1
        Do While File.Exists(RenvoiFichier("TEMP._temp" & a, ".selrazo", False))
            a = a + 1
        Loop  'On recherche le premier _temp (n° a)disponibles
        ' Tabs names where the step writes; the real output table is only replaced after a
        ' successful run.
        OB.Tabs = "TEMP._temp" & a

        ' A locked output file only produces a warning here; the step still runs.
        If NomTab <> "" Then
            If File.Exists(RenvoiFichier(NomTab, ".selrazo", False)) Then
                Tbl = New MyTable
                Tbl.Fichier = RenvoiFichier(NomTab, ".selrazo", False)
                Bool = Tbl.IsLockFichier
                If Bool Then
                    onInfoLog("ATTENTION:" & vbTab & "Le fichier est verrouillé.")
                    onInfoLog("ATTENTION:" & vbTab & "" & RenvoiFichier(NomTab, ".selrazo", False))
                End If
            End If
        End If

        ' The output path is resolved once for the database lookup below.
        Dim Fich As String = RenvoiFichier(NomTab, ".selrazo", False)
        Dim NomTabWithoutExtension As String
        Dim NomTabWithoutPath As String
        ' Splits the output path into its folder and its file name without ".selrazo". Example:
        ' "X\Y\T.selrazo" gives "X\Y" and "T". When that folder is a registered database path
        ' and the database holds T, the step writes to that database table.
        If Fich <> "" Then
            NomTabWithoutExtension = Path.GetDirectoryName(Fich)
            NomTabWithoutPath = Path.GetFileNameWithoutExtension(Fich)
            If Selrazo.Data.Declarations.DataBases.IsDatabasePath(NomTabWithoutExtension) Then
                Dim DB As Database.MyDatabase
                DB = Selrazo.Data.Declarations.DataBases.GetDatabase(NomTabWithoutExtension)
                If DB.TableExiste(NomTabWithoutPath) Then
                    OB.DatabaseTable = DB(NomTabWithoutPath)
                End If

            End If
        End If


        ' Body lines are pieces 1 to UBound minus 2. Example: "Tab T", "x = 1", " Fintab " and ""
        ' give UBound 3, so Tyty gets one element, "x = 1". With UBound 2 or less no Synthaxe is
        ' set.
        If UBound(TabProc) > 2 Then
            Tyty = New String(UBound(TabProc) - 3) {}
            For i = 0 To UBound(TabProc) - 3
                Tyty(i) = TabProc(i + 1)
            Next
            OB.Synthaxe = Tyty

        End If
        ' The log handler is detached on both paths; after an exception the step ends without
        ' touching the output table.
        Try
            AddHandler OB.InfoLog, AddressOf onInfoLog
            OB.Execute()
            RemoveHandler OB.InfoLog, AddressOf onInfoLog
        Catch EX As Exception
            RemoveHandler OB.InfoLog, AddressOf onInfoLog
            onInfoLog(EX.Message)
            Exit Sub
        End Try

        ' Only when the step produced the temporary file: the old output is deleted, the temporary
        ' file copied over it and then removed, and the new table reopened for its encoding and
        ' counts.
        If File.Exists(RenvoiFichier("TEMP._temp" & a, ".selrazo", False)) Then
            If File.Exists(RenvoiFichier(NomTab, ".selrazo", False)) Then File.Delete(RenvoiFichier(NomTab, ".selrazo", False))
            Try
                File.Copy(RenvoiFichier("TEMP._temp" & a, ".selrazo", False), RenvoiFichier(NomTab, ".selrazo", False), True)
                File.Delete(RenvoiFichier("TEMP._temp" & a, ".selrazo", False))
                Tbl.Fichier = RenvoiFichier(NomTab, ".selrazo", False)
                t2 = Now
                t = t2.Subtract(t1)
                onInfoLog("NOTE:" & vbTab & "Fin de l'étape TAB, le traitement a pris : " & FormatIntervalTemps(t))
                onInfoLog(vbTab & vbTab & "CREATION DE LA TABLE : " & vbTab & NomTab)
                onInfoLog(vbTab & vbTab & "ENCODAGE : " & vbTab & Tbl.EncodeIN.EncodingName & vbTab & Tbl.EncodeIN.HeaderName)
                onInfoLog(vbTab & vbTab & "NB OBS : " & Format(Tbl.N, "# ##0") & "   ; NB VAR : " & CStr(Tbl.P))
                Tbl.CloseTable()
            Catch EX As Exception
                onInfoLog("ATTENTION:" & vbTab & "La table " & RenvoiFichier(NomTab, ".selrazo", False) & " est déjà ouverte,")
                onInfoLog("ATTENTION:" & vbTab & "elle n'a donc pas été remplacée. Vous pouvez récupérer")
                onInfoLog("ATTENTION:" & vbTab & "le résultats du traitement dans la table : " & RenvoiFichier("TEMP._temp" & Format(a, ""), ".selrazo", False))
            End Try
        Else
            t = DateTime.Now.Subtract(t1)
            onInfoLog("NOTE:" & vbTab & "Fin de l'étape TAB, le traitement a pris : " & FormatIntervalTemps(t))
            onInfoLog("ATTENTION:" & vbTab & "L'étape TAB n'a généré aucun enregistrement.")
        End If
    End Sub
#End Region

#Region "MATRIX"
    ''' <summary>
    ''' Runs a MATRIX step: body pieces 1 to UBound minus 2 become the ClasseMatrix syntax, exactly
    ''' as in EtapeDATA, and start and end notes with the duration surround Execute.
    ''' </summary>
    Private Sub EtapeMATRIX(ByVal TabProc() As String)
        Dim t1, t2 As DateTime
        Dim OB As New ClasseMatrix
        Dim t As TimeSpan
        Dim s As Short, ss() As String, i As Integer
        t1 = Now : onInfoLog("NOTE:" & vbTab & "Début de l'étape MATRIX, " & t1.ToLongDateString & " " & t1.ToLongTimeString) : onInfoLog("")
        ' With UBound 2 or less the block has no body and Synthaxe is not set.
        If UBound(TabProc) > 2 Then
            ReDim ss(UBound(TabProc) - 3)
            For s = 0 To UBound(TabProc) - 3
                ss(s) = TabProc(s + 1)
            Next
            OB.Synthaxe = ss
        End If
        OB.Execute(0, 0)
        t2 = Now : t = t2.Subtract(t1) : onInfoLog("") : onInfoLog("NOTE:" & vbTab & "Fin de l'étape MATRIX, le traitement a pris : " & FormatIntervalTemps(t)) : onInfoLog("")
    End Sub
#End Region


#Region "Events"

#Region "Event Handling"

    ''' <summary>
    ''' Handler for the resolver's Procedure event; it sends the block text to ExecuteProcStr for
    ''' splitting and dispatch.
    ''' </summary>
    Friend Sub Mac_Procedure(ByVal Code As String)
        Me.ExecuteProcStr(Code)
    End Sub

    ''' <summary>
    ''' Handler for the resolver's Database event; it sends the block with its database to
    ''' ExecuteDatabaseStr.
    ''' </summary>
    Friend Sub Mac_Database(ByVal DB As Database.MyDatabase, ByVal Code As String)
        Me.ExecuteDatabaseStr(DB, Code)
    End Sub

#End Region

#Region "Event Calling"

    ''' <summary>
    ''' Application.DoEvents processes pending window messages, so the interface stays responsive
    ''' while a long database block runs.
    ''' </summary>
    Protected Sub onDoEvents()
        Application.DoEvents()
    End Sub

    Friend Sub onFinProgramme()
        RaiseEvent FinProgramme()
    End Sub

    ''' <summary>
    ''' Widens the Short index to the Integer InfoPanel carries.
    ''' </summary>
    Friend Sub onAffichePanel(ByVal Index As Short, ByVal info As String)
        RaiseEvent InfoPanel(Index, info)
    End Sub

    ''' <summary>
    ''' Every log line from this class and from the procedure objects passes through here to the
    ''' host's InfoLog handler.
    ''' </summary>
    Friend Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    Protected Sub onUseDatabase(ByVal DB As Database.MyDatabase)
        RaiseEvent UseDatabase(DB)
    End Sub

    ''' <summary>
    ''' ByRef so that the host's handler can hand back the GraphControl that ProcGRAPH passes to
    ''' ClasseGPLOT.
    ''' </summary>
    Protected Sub onGraphStart(ByRef GR As GraphControl)
        RaiseEvent GraphStart(GR)
    End Sub


    ''' <summary>
    ''' Relays a finished graph from the statistics procedures to the host.
    ''' </summary>
    Protected Sub onGraphProducted(ByVal GR As MyGraph)
        RaiseEvent GraphProducted(GR)
    End Sub

    Protected Sub onCarteProducted(ByVal GR As CartesControl)
        RaiseEvent CarteProducted(GR)
    End Sub

#End Region

#End Region

End Class
