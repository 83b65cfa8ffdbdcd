Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions.m_OperationsClasseMatrices
Imports Selrazo.Matrice.Fonctions.m_AnaNum_ClasseMatrices
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Data.Fonctions.m_OperationsTables
Imports Selrazo.Graph
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Stat.Fonctions.FonctionsStat

Partial Public Class ClasseKRO

    ''' <summary>
    ''' Holds the one series being processed: KRO and X11 rewrite it for each input column.
    ''' MMArithm, MT3, MT5 and Henderson take their loop bounds from X.N, so any matrix passed to
    ''' them must have as many rows as this series (plus S_Prev rows for Henderson).
    ''' </summary>
    Private X As New MyTable
    ''' <summary>
    ''' Date column of the analysed table; KRO and X11 read the first text field of each row as an
    ''' OLE Automation date number to fill Dat.
    ''' </summary>
    Private D As New MyTable
    Private Xcvs As New MyTable
    ''' <summary>
    ''' On the ARIMA path of KRO this receives the order-1 difference; in CensusX11 it receives the
    ''' series left after the third filter. VBGraph draws it for the differenced-series graph
    ''' whichever path wrote it.
    ''' </summary>
    Private Xcvs1 As New MyTable
    ''' <summary>
    ''' Seasonally differenced or adjusted series of the current column. After the column loop, KRO
    ''' and X11 overwrite it with one column per input variable, and the generated output scripts
    ''' merge that table with the dates.
    ''' </summary>
    Private Xcvs2 As New MyTable
    ''' <summary>
    ''' Filtre1 to Filtre5 keep the five successive filter outputs of CensusX11 as tables; of these,
    ''' only Filtre3 is read back, to build the seasonal coefficients.
    ''' </summary>
    Private Filtre1 As New MyTable
    Private Filtre2 As New MyTable
    Private Filtre3 As New MyTable
    Private Filtre4 As New MyTable
    Private Filtre5 As New MyTable
    ''' <summary>
    ''' Seasonal coefficients from CensusX11; the output scripts read the gathered multi-column
    ''' version written after the column loop.
    ''' </summary>
    Private CS As New MyTable
    Private Liss As New MyTable
    ''' <summary>
    ''' Observed adjusted series followed by S_Prev forecast rows, produced by Prevision or
    ''' HoltWinters depending on TypePrev.
    ''' </summary>
    Private Previ As New MyTable
    ''' <summary>
    ''' Autocorrelation matrix built by AutoCorrelationsEtCovariances; its first column is read
    ''' elsewhere as the autocorrelations of lags 0 to 24, so row k+1 means lag k.
    ''' </summary>
    Private AutoCorr As New MyTable
    Private AutoCorrInv As New MyTable
    ''' <summary>
    ''' Lag-product matrix divided by the series length; column 1 is read by Innovations and
    ''' PACFLevinsonDurbin as the autocovariances of lags 0 to 24.
    ''' </summary>
    Private AutoCov As New MyTable
    ''' <summary>
    ''' Partial autocorrelations for lags 1 to 24, one per row, written by PACFLevinsonDurbin (or
    ''' CalculePACF).
    ''' </summary>
    Private PACF As New MyTable
    Private Innov As New MyTable
    ''' <summary>
    ''' Periodogram ordinates, one row per Fourier frequency index 1 to n/2.
    ''' </summary>
    Private Periodo As New MyTable
    Private CVS As New MyTable
    ''' <summary>
    ''' Seasonal period, used as the span of the moving averages in CensusX11 and as the seasonal
    ''' differencing lag on the ARIMA path; the PERIODE argument overrides the default of 12, and a
    ''' value of zero or less skips the seasonal difference.
    ''' </summary>
    Private S_Periode As Integer = 12
    ''' <summary>
    ''' Forecast horizon: the number of dates appended after the last observation and of extra rows
    ''' added by Prevision and HoltWinters; Henderson also extends its loop by this count.
    ''' </summary>
    Private S_Prev As Integer = 12
    ''' <summary>
    ''' Weight HoltWinters gives to the previous level plus trend; the new observation gets 1 -
    ''' Holta, so 0.8 leans heavily on the past.
    ''' </summary>
    Private Holta As Single = 0.8
    ''' <summary>
    ''' Weight HoltWinters gives to the previous trend; the latest level change gets 1 - Holtb.
    ''' </summary>
    Private Holtb As Single = 0.7
    ''' <summary>
    ''' Selects the branch in KRO: Arima runs the correlation analysis, any other value runs
    ''' CensusX11 followed by the matching forecast method.
    ''' </summary>
    Private TypePrev As TypeDePrevision = TypeDePrevision.Arima
    ''' <summary>
    ''' One-based date array; index 0 is left unused. KRO sizes it to the observed dates plus the
    ''' forecast horizon, while X11 sizes it to the observed dates only.
    ''' </summary>
    Private Dat() As Date
    Private S_DebGr As Date
    ''' <summary>
    ''' Prevision fits its regression only from the first date in Dat that is not earlier than this
    ''' one; when it is never set it stays at the Date default, so the whole series is fitted.
    ''' </summary>
    Private S_DebPrev As Date
    ''' <summary>
    ''' Step DateAdd uses to extend Dat past the last observation, one interval per forecast row.
    ''' </summary>
    Private mInterval As DateInterval = DateInterval.Month

    ''' <summary>
    ''' Eleven smoothing weights stored at indices 1 to 11 (index 0 unused), filled in New and
    ''' divided by SommeCoeffHendrson11 when applied.
    ''' </summary>
    Private TabCoeffHendrson11(11) As Integer
    ''' <summary>
    ''' Exact sum of the eleven weights: 2×(-325-468+1100+2475+3600)+4032 = 16796, so the normalised
    ''' weights add up to 1 and a constant series passes through Henderson unchanged.
    ''' </summary>
    Private Const SommeCoeffHendrson11 As Integer = 16796

    ''' <summary>
    ''' Graph type of the most recent VBGraph call, assigned before that call draws anything.
    ''' </summary>
    Private GrTyp As TypeGraphKro
    ''' <summary>
    ''' Orders exposed through the AR, MA and ARMAdiff properties and the ARIMAP, ARIMAQ and ARIMAD
    ''' arguments; New starts all three at 1. The differencing in KRO uses the literal 1 and
    ''' S_Periode rather than these fields.
    ''' </summary>
    Private Structure ARIMA
        Dim P As Integer
        Dim Q As Integer
        Dim D As Integer
    End Structure
    Private ARMA As ARIMA

    ''' <summary>
    ''' Drawing styles looked up by name; SetProcOptions and SetProcOptionsX11 replace the
    ''' background objects from GRAPHOPTIONS, but for BordCourbe1 and BordCourbe2 they replace only
    ''' the Bord member.
    ''' </summary>
    Public BackCadre As New MyBackground("Cadre")
    Public BackGround As New MyBackground("ArrierePlan")
    Public BordCourbe1 As New MyBackground("Courbe")
    Public BordCourbe2 As New MyBackground("Href")
    Public BordAxe As New MyBackground("Axe")
    Public BackBarres As New MyBackground("Barres")
    Public BackPuce As New MyBackground("BouleRouge")
    ''' <summary>
    ''' Label text style, looked up by name from the MyTextes registry; GRAPHOPTIONS LABELS can swap
    ''' it.
    ''' </summary>
    Public TexteLabel As MyTexte = CType(MyTextes.Instance("etiquette"), Utilities.Dessin.MyTexte)
    ''' <summary>
    ''' The class copies no table columns itself: it raises this event and then opens the table
    ''' named TabOut right away. A handler must therefore have written that table by the time
    ''' RaiseEvent returns, which holds for an ordinary synchronous handler.
    ''' </summary>
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    ''' <summary>
    ''' Raised with generated script text that builds the user-named output tables from the
    ''' temporary results.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event InfoLog(ByVal Info As String)
    ''' <summary>
    ''' Raised only through onGraphProducted, which suppresses it when mIsGraph is False.
    ''' </summary>
    Public Event GraphProducted(ByVal GR As MyGraph)
    ''' <summary>
    ''' True unless the NOGRAPH option is present; it gates every VBGraph call in KRO and X11 as
    ''' well as the GraphProducted event.
    ''' </summary>
    Public mIsGraph As Boolean

    ''' <summary>
    ''' Starts the ARIMA orders at 1 and fills the eleven symmetric smoothing weights, whose middle
    ''' value 4032 sits at index 6.
    ''' </summary>
    Public Sub New()
        ARMA.P = 1 : ARMA.Q = 1 : ARMA.D = 1
        TabCoeffHendrson11(1) = -325
        TabCoeffHendrson11(2) = -468
        TabCoeffHendrson11(3) = 1100
        TabCoeffHendrson11(4) = 2475
        TabCoeffHendrson11(5) = 3600
        TabCoeffHendrson11(6) = 4032
        TabCoeffHendrson11(7) = 3600
        TabCoeffHendrson11(8) = 2475
        TabCoeffHendrson11(9) = 1100
        TabCoeffHendrson11(10) = -468
        TabCoeffHendrson11(11) = -325
    End Sub

    ''' <summary>
    ''' KRO calls this first, so it always works on TEMP.KRO_X and TEMP.KRO_Dates; any table set
    ''' earlier through Fichier or Dates is replaced by those names.
    ''' </summary>
    Private Sub Init()
        X.Fichier = RenvoiFichier("TEMP.KRO_X", ".selrazo", False)
        D.Fichier = RenvoiFichier("TEMP.KRO_Dates", ".selrazo", False)
    End Sub

    ''' <summary>
    ''' Points X at a table file. KRO ignores this value because Init re-points X, but X11 uses it
    ''' as set.
    ''' </summary>
    Public WriteOnly Property Fichier() As String
        Set(ByVal value As String)
            X.Fichier = value
        End Set
    End Property

    Public WriteOnly Property Dates() As String
        Set(ByVal value As String)
            D.Fichier = value
        End Set
    End Property

    Public Property Periode() As Integer
        Get
            Return S_Periode
        End Get
        Set(ByVal value As Integer)
            S_Periode = value
        End Set
    End Property

    Public Property AlphaHolt() As Single
        Get
            Return Holta
        End Get
        Set(ByVal value As Single)
            Holta = value
        End Set
    End Property
    Public Property BetaHolt() As Single
        Get
            Return Holtb
        End Get
        Set(ByVal value As Single)
            Holtb = value
        End Set
    End Property

    Public Property LongueurPrevision() As Integer
        Get
            Return S_Prev
        End Get
        Set(ByVal value As Integer)
            S_Prev = value
        End Set
    End Property

    ''' <summary>
    ''' Both directions convert through the enumeration's underlying integer in text form, so the
    ''' getter returns a number as text rather than a member name.
    ''' </summary>
    Public Property TypePrevision() As String
        Get
            Return CType(TypePrev, String)
        End Get
        Set(ByVal value As String)
            TypePrev = CType(UCase(value), TypeDePrevision)
        End Set
    End Property

    Public Property MA() As Integer
        Get
            Return ARMA.Q
        End Get
        Set(ByVal value As Integer)
            ARMA.Q = value
        End Set
    End Property

    Public Property AR() As Integer
        Get
            Return ARMA.P
        End Get
        Set(ByVal value As Integer)
            ARMA.P = value
        End Set
    End Property

    Public Property ARMAdiff() As Integer
        Get
            Return ARMA.D
        End Get
        Set(ByVal value As Integer)
            ARMA.D = value
        End Set
    End Property

    Public Property DateDébutGraph() As Date
        Get
            Return S_DebGr
        End Get
        Set(ByVal value As Date)
            S_DebGr = value
        End Set
    End Property

    Public Property DateDébutPrev() As Date
        Get
            Return S_DebPrev
        End Get
        Set(ByVal value As Date)
            S_DebPrev = value
        End Set
    End Property

    Public Property IntervalSerie() As DateInterval
        Get
            Return mInterval
        End Get
        Set(ByVal value As DateInterval)
            mInterval = value
        End Set
    End Property

    ''' <summary>
    ''' Handles the forecasting procedure. It reads GRAPHOPTIONS, then PREVOPTIONS, then TABLE. Each
    ''' PREVOPTIONS argument falls back to the current field value, so settings from an earlier call
    ''' survive unless they are overridden: with HORIZON=24 alone, only S_Prev changes. Only TABLE
    ''' triggers any computation.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim D1, D2 As Date, Ts As TimeSpan
        Dim F As New MyTable
        Dim code As String = ""
        Dim op_Table As MyOption = P("TABLE")
        Dim op_graph As MyOption = P("GRAPHOPTIONS")
        Dim op_prev As MyOption = P("PREVOPTIONS")
        ' Must be set before KRO runs, since the graph calls inside the column loop test it.
        mIsGraph = Not P("NOGRAPH").IsInit

        If op_graph.IsInit Then
            ' Each style name defaults to the name used at construction when its argument is
            ' absent; BORD2, however, defaults to "Axe", not the "Href" used for BordCourbe2 at
            ' construction.
            BackCadre = CType(MyBackgrounds.Instance(op_graph.Args("CADRE").GetString("Cadre")), MyBackground)
            BackGround = CType(MyBackgrounds.Instance(op_graph.Args("ARRIEREPLAN").GetString("ArrierePlan")), MyBackground)
            BackBarres = CType(MyBackgrounds.Instance(op_graph.Args("BARRES").GetString("Barres")), MyBackground)
            BackPuce = CType(MyBackgrounds.Instance(op_graph.Args("PUCES").GetString("BouleRouge")), MyBackground)
            BordCourbe1.Bord = CType(MyBords.Instance(op_graph.Args("BORD1").GetString("Courbe")), MyBord)
            BordCourbe2.Bord = CType(MyBords.Instance(op_graph.Args("BORD2").GetString("Axe")), MyBord)
            TexteLabel = CType(MyTextes.Instance(op_graph.Args("LABELS").GetString("etiquette")), MyTexte)
            ' The year becomes January 1 of that year; for example ANNEEDEBUT=2015 gives 1/1/2015.
            If op_graph.Args("ANNEEDEBUT").IsInit Then S_DebGr = DateSerial(op_graph.Args("ANNEEDEBUT").GetInteger(2000), 1, 1)
        End If

        If op_prev.IsInit Then
            If op_prev.Args("ANNEEDEBUT").IsInit Then S_DebPrev = DateSerial(op_prev.Args("ANNEEDEBUT").GetInteger(2000), 1, 1)
            ' GetInteger takes its default as Long, hence the casts of the current values.
            S_Prev = op_prev.Args("HORIZON").GetInteger(CType(S_Prev, Long))
            S_Periode = op_prev.Args("PERIODE").GetInteger(CType(S_Periode, Long))
            ARMA.P = op_prev.Args("ARIMAP").GetInteger(CType(ARMA.P, Long))
            ARMA.Q = op_prev.Args("ARIMAQ").GetInteger(CType(ARMA.Q, Long))
            ARMA.D = op_prev.Args("ARIMAD").GetInteger(CType(ARMA.D, Long))
            Holta = CType(op_prev.Args("HOLTA").GetNumber(Holta), Single)
            Holtb = CType(op_prev.Args("HOLTB").GetNumber(Holtb), Single)
            If op_prev.Args("TYPE").IsInit Then
                Try
                    ' Enum.Parse without the ignore-case flag matches member names exactly, so
                    ' text that matches no member exactly makes it throw and TypePrev falls back
                    ' to Arima instead of failing the procedure.
                    TypePrev = CType(System.Enum.Parse(GetType(TypeDePrevision), op_prev.Args("TYPE").GetString("")), TypeDePrevision)
                Catch ex As Exception
                    TypePrev = TypeDePrevision.Arima
                End Try
            End If
            If op_prev.Args("INTERVAL").IsInit Then
                Try
                    ' Parsed against DateInterval member names such as Month or Quarter; any text
                    ' that fails to parse falls back to Month.
                    IntervalSerie = CType(System.Enum.Parse(GetType(DateInterval), op_prev.Args("INTERVAL").GetString("")), DateInterval)
                Catch ex As Exception
                    IntervalSerie = DateInterval.Month
                End Try
            End If
        End If

        If op_Table.IsInit Then
            ' And, not AndAlso, so all three IsInit checks run; missing any of FICHIER, VARS or
            ' VARDATE stops the procedure with an exception before any table is opened.
            If (Not (op_Table.Args("FICHIER").IsInit And op_Table.Args("VARS").IsInit And op_Table.Args("VARDATE").IsInit)) Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "L'option table doit être utilisée avec les arguments FICHIER, VARS et VARDATE.")
            F.Fichier = RenvoiFichier(op_Table.Args("FICHIER").GetString(""), ".selrazo", False)
            ' A row count of zero is reported as a missing table, so an existing but empty table
            ' gets the same message.
            If F.N = 0 Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "La table " & op_Table.Args("FICHIER").GetString("") & " n'existe pas")
            Dim Datavar As String = ""
            ' IsVarInTab reports through Datavar the names it cannot find; an empty Datavar is
            ' treated as success by the check below.
            F.IsVarInTab(op_Table.Args("VARDATE").GetString(""), Datavar)
            If Not Datavar = "" Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & op_Table.Args("VARDATE").GetString("") & " n'appartient pas à la table " & op_Table.Args("FICHIER").GetString(""))
            Dim Vardate As String
            Dim vars As String
            Dim TempVar() As String

            Vardate = op_Table.Args("VARDATE").GetString("") : vars = op_Table.Args("VARS").GetString("")
            Dim V As MyVariable
            Dim i As Integer, j As Short
            ' _ALL_ is replaced by every numeric column except the date column, each followed by a
            ' space that the Trim below removes. NomVar is indexed from 1 while mVariables is
            ' indexed from 0, hence j - 1.
            If vars.ToUpper = "_ALL_" Then
                vars = ""
                For j = 1 To F.P
                    If Not UCase(Vardate) = F.NomVar(j) Then
                        If MyVariable.IsTypeNumeric(F.mVariables(j - 1).mType) Then
                            vars = vars & F.NomVar(j) & " "
                        End If
                    End If
                Next
            End If

            ' Reached with an empty list when _ALL_ finds no numeric column besides the date, or
            ' when VARS was empty.
            If vars = "" Then Throw New System.InvalidCastException("ERREUR " & ":" & vbTab & "Aucune variable numérique n'est présente dans la table.")
            ' Commas are turned into spaces so that "A,B" and "A B" give the same list for the
            ' split below.
            vars = vars.Trim.Replace(",", " ")

            F.IsVarInTab(vars, Datavar)
            If Not Datavar = "" Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "Les variables " & Datavar & " n'appartiennent pas à la table " & op_Table.Args("FICHIER").GetString(""))
            ' Every listed variable must be numeric; the first one that is not stops the
            ' procedure.
            TempVar = vars.Split(CChar(" "))
            For i = 0 To TempVar.Length - 1
                V = F.VariablesAttributs.Variable(TempVar(i))
                If Not MyVariable.IsTypeNumeric(V.mType) Then Throw New System.InvalidCastException("ERREUR " & ":" & vbTab & "La variable " & TempVar(i) & " n'est pas de type numérique.")
            Next
            Dim Var As MyVariable = F.VariablesAttributs.Variable(op_Table.Args("VARDATE").GetString(""))
            If Not MyVariable.IsTypeDate(Var.mType) Then Throw New System.InvalidCastException("ERREUR " & ":" & vbTab & "La variable " & op_Table.Args("VARDATE").GetString("") & " n'est pas de type date.")
            ' D1 marks the start for the elapsed time logged at the end.
            D1 = Now() : RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc PREVISION, " & D1.ToLongDateString & " " & D1.ToLongTimeString) : RaiseEvent InfoLog("")
            onInfolog("NOTE:" & vbTab & "Table : " & op_Table.Args("FICHIER").GetString(""))
            onInfolog("NOTE:" & vbTab & "Variables de l'analyse " & vars)
            onInfolog("NOTE:" & vbTab & "Variables de date " & op_Table.Args("VARDATE").GetString(""))
            onInfolog("NOTE:" & vbTab & "Le nombre d'observation est : n= " & Format(F.N))
            ' The selected columns go to TEMP.KRO_X and the date column to TEMP.KRO_Dates; these
            ' are the names Init gives X and D, so KRO reads exactly these copies.
            onCopieFicSansDecomp(F.Fichier, "TEMP.KRO_X", vars)
            onCopieFicSansDecomp(F.Fichier, "TEMP.KRO_Dates", Var.Nom)
            Fichier = RenvoiFichier("TEMP.KRO_X", ".selrazo", False)
            Dates = RenvoiFichier("TEMP.KRO_Dates", ".selrazo", False)
            ' KRO ends by closing the shared tables, and FermeKRO closes them again; the output
            ' scripts below then read the temporary tables KRO wrote.
            KRO() : FermeKRO()
            If P("SORTIES").IsInit Then
                Dim CVSout, CSout, LISSout, PREVIout As String
                Dim j1, j2 As Short
                'CVS
                If P("SORTIES").Args("CVS").IsInit Then
                    CVSout = RenvoiFichier(P("SORTIES").Args("CVS").GetString("TEMP.CVS_OUT"), ".selrazo", False)
                    TempVar = Split(Trim(vars), " ")
                    ' Example with vars "A B", date variable DT and CVS=OUT: the script is "Tab
                    ' OUT;FullMerge temp.KRO_Dates temp.KRO_CVS2 ; Keep DT CVSA CVSB; CVSA = COL1;
                    ' CVSB = COL2; Fintab ;". COLj maps to the j-th variable because KRO stores
                    ' column j of each output for input column j.
                    code = "Tab " & P("SORTIES").Args("CVS").GetString("TEMP.CVS_OUT") & ";"
                    code = code & "FullMerge temp.KRO_Dates temp.KRO_CVS2 ; Keep " & Vardate
                    For j1 = 0 To UBound(TempVar) : code = code & " CVS" & TempVar(j1) : Next
                    For j2 = 0 To UBound(TempVar) : code = code & "; CVS" & TempVar(j2) & " = COL" & j2 + 1 : Next
                    code = code & "; Fintab ;"
                    ' Silent and Forced are both True for every output script.
                    onCompile(code, True, True)
                End If
                'CS
                If P("SORTIES").Args("CS").IsInit Then
                    CSout = RenvoiFichier(P("SORTIES").Args("CS").GetString("TEMP.CS_OUT"), ".selrazo", False)
                    TempVar = Split(Trim(vars), " ")
                    code = "Tab " & P("SORTIES").Args("CS").GetString("TEMP.CS_OUT") & ";"
                    ' temp.KRO_CS2 receives the gathered multi-column seasonal coefficients only
                    ' when TypePrev is not Arima.
                    code = code & "FullMerge temp.KRO_Dates temp.KRO_CS2 ; Keep " & Vardate
                    For j1 = 0 To UBound(TempVar) : code = code & " CS" & TempVar(j1) : Next
                    For j2 = 0 To UBound(TempVar) : code = code & "; CS" & TempVar(j2) & " = COL" & j2 + 1 : Next
                    code = code & "; Fintab ;"
                    onCompile(code, True, True)
                End If
                'LISS
                If P("SORTIES").Args("LISSEE").IsInit Then
                    LISSout = RenvoiFichier(P("SORTIES").Args("LISSEE").GetString("TEMP.LISSEE_OUT"), ".selrazo", False)
                    TempVar = Split(Trim(vars), " ")
                    code = "Tab " & P("SORTIES").Args("LISSEE").GetString("TEMP.LISSEE_OUT") & ";"
                    ' Same pattern for the smoothed series; temp.KRO_Liss gets its multi-column
                    ' version only on the non-ARIMA path.
                    code = code & "FullMerge temp.KRO_Dates temp.KRO_Liss ; Keep " & Vardate
                    For j1 = 0 To UBound(TempVar) : code = code & " LISS" & TempVar(j1) : Next
                    For j2 = 0 To UBound(TempVar) : code = code & "; LISS" & TempVar(j2) & " = COL" & j2 + 1 : Next
                    code = code & "; Fintab ;"
                    onCompile(code, True, True)
                End If
                'PREVISION
                If P("SORTIES").Args("PREVI").IsInit Then
                    PREVIout = RenvoiFichier(P("SORTIES").Args("PREVI").GetString("TEMP.PREVI_OUT"), ".selrazo", False)
                    TempVar = Split(Trim(vars), " ")
                    code = "Tab " & P("SORTIES").Args("PREVI").GetString("TEMP.PREVI_OUT") & ";"
                    ' Same pattern for the forecasts: temp.KRO_Previ holds, per variable, the
                    ' observed adjusted series followed by the forecast rows.
                    code = code & "FullMerge temp.KRO_Dates temp.KRO_Previ ; Keep " & Vardate
                    For j1 = 0 To UBound(TempVar) : code = code & " PREVI" & TempVar(j1) : Next
                    For j2 = 0 To UBound(TempVar) : code = code & "; PREVI" & TempVar(j2) & " = COL" & j2 + 1 : Next
                    code = code & "; Fintab ;"
                    onCompile(code, True, True)
                End If
            End If
            ' Elapsed time since D1, formatted by FormatIntervalTemps for the closing note.
            D2 = Date.Now : Ts = D2.Subtract(D1)
            onInfolog("") : onInfolog("NOTE:" & vbTab & "Fin de la procédure PREVISION, le traitement a pris : " & Fonctions.FonctionsStat.FormatIntervalTemps(Ts))
        Else
            ' Without TABLE nothing is computed and only a log line is raised, unlike the other
            ' validation failures, which throw.
            onInfolog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure PREVISION, vous devez initialiser l'option TABLE")
        End If
    End Sub

    ''' <summary>
    ''' Handles the X11 procedure with the same TABLE validation as SetProcOptions, but from
    ''' PREVOPTIONS it reads only ANNEEDEBUT and PERIODE. The values are copied to TEMP.X11_X and
    ''' decomposed by X11, the CVS and CS outputs are scripted from X11's own table names, and the
    ''' temporary KRO_ files are then deleted.
    ''' </summary>
    Public Sub SetProcOptionsX11(ByVal P As MyProc)
        Dim D1, D2 As Date, Ts As TimeSpan
        Dim F As New MyTable
        Dim code As String = ""
        Dim op_Table As MyOption = P("TABLE")
        Dim op_graph As MyOption = P("GRAPHOPTIONS")
        Dim op_prev As MyOption = P("PREVOPTIONS")
        mIsGraph = Not P("NOGRAPH").IsInit
        If op_graph.IsInit Then
            BackCadre = CType(MyBackgrounds.Instance(op_graph.Args("CADRE").GetString("Cadre")), MyBackground)
            BackGround = CType(MyBackgrounds.Instance(op_graph.Args("ARRIEREPLAN").GetString("ArrierePlan")), MyBackground)
            BackBarres = CType(MyBackgrounds.Instance(op_graph.Args("BARRES").GetString("Barres")), MyBackground)
            BackPuce = CType(MyBackgrounds.Instance(op_graph.Args("PUCES").GetString("BouleRouge")), MyBackground)
            BordCourbe1.Bord = CType(MyBords.Instance(op_graph.Args("BORD1").GetString("Courbe")), MyBord)
            BordCourbe2.Bord = CType(MyBords.Instance(op_graph.Args("BORD2").GetString("Axe")), MyBord)
            TexteLabel = CType(MyTextes.Instance(op_graph.Args("LABELS").GetString("etiquette")), MyTexte)
            If op_graph.Args("ANNEEDEBUT").IsInit Then S_DebGr = DateSerial(op_graph.Args("ANNEEDEBUT").GetInteger(2000), 1, 1)
        End If

        If op_prev.IsInit Then
            If op_prev.Args("ANNEEDEBUT").IsInit Then S_DebPrev = DateSerial(op_prev.Args("ANNEEDEBUT").GetInteger(2000), 1, 1)
            ' The period sets the span of every moving average in CensusX11; MT3 needs at least
            ' three full periods of data for its edge copies to reach computed values.
            S_Periode = op_prev.Args("PERIODE").GetInteger(CType(S_Periode, Long))
        End If

        If op_Table.IsInit Then
            If (Not (op_Table.Args("FICHIER").IsInit And op_Table.Args("VARS").IsInit And op_Table.Args("VARDATE").IsInit)) Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "L'option table doit être utilisée avec les arguments FICHIER, VARS et VARDATE.")
            F.Fichier = RenvoiFichier(op_Table.Args("FICHIER").GetString(""), ".selrazo", False)
            If F.N = 0 Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "La table " & op_Table.Args("FICHIER").GetString("") & " n'existe pas")
            Dim Datavar As String = ""
            F.IsVarInTab(op_Table.Args("VARDATE").GetString(""), Datavar)
            If Not Datavar = "" Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "La variable " & op_Table.Args("VARDATE").GetString("") & " n'appartient pas à la table " & op_Table.Args("FICHIER").GetString(""))
            Dim Vardate As String
            Dim vars As String
            Dim TempVar() As String

            Vardate = op_Table.Args("VARDATE").GetString("") : vars = op_Table.Args("VARS").GetString("")
            Dim V As MyVariable
            Dim i As Integer, j As Short
            If vars.ToUpper = "_ALL_" Then
                vars = ""
                For j = 1 To F.P
                    If Not UCase(Vardate) = F.NomVar(j) Then
                        If MyVariable.IsTypeNumeric(F.mVariables(j - 1).mType) Then
                            vars = vars & F.NomVar(j) & " "
                        End If
                    End If
                Next
            End If

            If vars = "" Then Throw New System.InvalidCastException("ERREUR " & ":" & vbTab & "Aucune variable numérique n'est présente dans la table.")
            vars = vars.Trim.Replace(",", " ")

            F.IsVarInTab(vars, Datavar)
            If Not Datavar = "" Then Throw New System.InvalidCastException("ERREUR:" & vbTab & "Les variables " & Datavar & " n'appartiennent pas à la table " & op_Table.Args("FICHIER").GetString(""))
            TempVar = vars.Split(CChar(" "))
            For i = 0 To TempVar.Length - 1
                V = F.VariablesAttributs.Variable(TempVar(i))
                If Not MyVariable.IsTypeNumeric(V.mType) Then Throw New System.InvalidCastException("ERREUR " & ":" & vbTab & "La variable " & TempVar(i) & " n'est pas de type numérique.")
            Next
            Dim Var As MyVariable = F.VariablesAttributs.Variable(op_Table.Args("VARDATE").GetString(""))
            If Not MyVariable.IsTypeDate(Var.mType) Then Throw New System.InvalidCastException("ERREUR " & ":" & vbTab & "La variable " & op_Table.Args("VARDATE").GetString("") & " n'est pas de type date.")
            D1 = Now() : RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc X11, " & D1.ToLongDateString & " " & D1.ToLongTimeString) : RaiseEvent InfoLog("")
            onInfolog("NOTE:" & vbTab & "Table : " & op_Table.Args("FICHIER").GetString(""))
            onInfolog("NOTE:" & vbTab & "Variables de l'analyse " & vars)
            onInfolog("NOTE:" & vbTab & "Variables de date " & op_Table.Args("VARDATE").GetString(""))
            onInfolog("NOTE:" & vbTab & "Le nombre d'observation est : n= " & Format(F.N))
            ' X11 does not call Init, so the table set through Fichier just below is the one it
            ' reads.
            onCopieFicSansDecomp(F.Fichier, "TEMP.X11_X", vars)
            onCopieFicSansDecomp(F.Fichier, "TEMP.KRO_Dates", Var.Nom)
            Fichier = RenvoiFichier("TEMP.X11_X", ".selrazo", False)
            Dates = RenvoiFichier("TEMP.KRO_Dates", ".selrazo", False)
            ' X11 does not call FermeKRO itself; it is called below, after the output scripts.
            X11()

            If P("SORTIES").IsInit Then
                Dim CVSout, CSout As String
                Dim j1, j2 As Short
                'CVS
                If P("SORTIES").Args("CVS").IsInit Then
                    CVSout = RenvoiFichier(P("SORTIES").Args("CVS").GetString("TEMP.CVS_OUT"), ".selrazo", False)
                    TempVar = Split(Trim(vars), " ")
                    code = "Tab " & P("SORTIES").Args("CVS").GetString("TEMP.CVS_OUT") & ";"
                    ' X11 writes its gathered results under temp.KRO_CVS and temp.KRO_CS, not
                    ' under the names ending in 2 that KRO uses.
                    code = code & "FullMerge temp.KRO_Dates temp.KRO_CVS ; Keep " & Vardate
                    For j1 = 0 To UBound(TempVar) : code = code & " CVS" & TempVar(j1) : Next
                    For j2 = 0 To UBound(TempVar) : code = code & "; CVS" & TempVar(j2) & " = COL" & j2 + 1 : Next
                    code = code & "; Fintab ;"
                    onCompile(code, True, True)
                End If
                'CS
                If P("SORTIES").Args("CS").IsInit Then
                    CSout = RenvoiFichier(P("SORTIES").Args("CS").GetString("TEMP.CS_OUT"), ".selrazo", False)
                    TempVar = Split(Trim(vars), " ")
                    code = "Tab " & P("SORTIES").Args("CS").GetString("TEMP.CS_OUT") & ";"
                    code = code & "FullMerge temp.KRO_Dates temp.KRO_CS ; Keep " & Vardate
                    For j1 = 0 To UBound(TempVar) : code = code & " CS" & TempVar(j1) : Next
                    For j2 = 0 To UBound(TempVar) : code = code & "; CS" & TempVar(j2) & " = COL" & j2 + 1 : Next
                    code = code & "; Fintab ;"
                    onCompile(code, True, True)
                End If
            End If

            ' The shared tables are closed before their files are deleted below.
            FermeKRO()
            'effacement des tables temporaires
            Dim FichierTemp As String
            ' Dir matches its pattern against the current directory, so the process working
            ' directory is moved to the temporary folder first; this change stays in effect after
            ' the method returns.
            ChDir(RepTemp)
            'Suppression des fichiers temporaires
            '------------------------------------
            FichierTemp = (Dir("KRO_*.*"))
            ' Dir() without arguments continues the same listing, so the loop deletes every file
            ' whose name starts with KRO_ in the temporary folder, including tables left by
            ' earlier KRO runs.
            Do While Not (FichierTemp = "")
                Kill(IO.Path.Combine(RepTemp, FichierTemp))
                FichierTemp = (Dir())
            Loop

            D2 = Date.Now : Ts = D2.Subtract(D1)
            onInfolog("") : onInfolog("NOTE:" & vbTab & "Fin de la procédure X11, le traitement a pris : " & Fonctions.FonctionsStat.FormatIntervalTemps(Ts))
        Else
            onInfolog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure X11, vous devez initialiser l'option TABLE")
        End If
    End Sub

    ''' <summary>
    ''' Processes every column of TEMP.KRO_X in turn, with the type of work chosen by TypePrev.
    ''' Results for each column pass through the shared tables, are gathered column by column into
    ''' MatTous, and are finally written as multi-column tables. It needs TEMP.KRO_X and
    ''' TEMP.KRO_Dates to exist, which SetProcOptions arranges.
    ''' </summary>
    Public Sub KRO()
        Dim i As Integer, j As Integer
        Dim MatX As New ClasseMatrice
        Dim MatCVS1 As New ClasseMatrice
        Dim MatCVS2 As New ClasseMatrice
        Dim MatSeries As New ClasseMatrice
        Dim MatVar As New ClasseMatrice
        Dim MatTous() As ClasseMatrice = Nothing
        ' Re-points X and D at the fixed temporary names before anything is read.
        Init()
        'Recuperation de la série Temporelle

        ReDim Dat(D.N + S_Prev)
        ' Dat was sized above for observed rows plus horizon; for example, 36 monthly rows and
        ' S_Prev 12 fill Dat(1) to Dat(36) here and Dat(37) to Dat(48) below.
        For i = 1 To D.N
            Dim TempTabDate As String() = D.RecupLigneTexte(i)
            Dat(i) = Date.FromOADate(CDbl(TempTabDate(0)))
        Next i

        For i = D.N + 1 To D.N + S_Prev
            ' Each future date is the previous one plus one mInterval, so the forecast dates
            ' continue the last observed date at a regular step.
            Dat(i) = DateAdd(mInterval, 1, Dat(i - 1))
        Next i

        ' All columns are read from this copy, because X is rewritten below to hold a single
        ' column at a time.
        System.IO.File.Copy(X.Fichier, RenvoiFichier("TEMP.KRO_TEMPVX", ".selrazo", False), True)
        Dim tableTempX As New MyTable
        tableTempX.Fichier = RenvoiFichier("TEMP.KRO_TEMPVX", ".selrazo", False)
        Put_TableDansMat(tableTempX, MatX)
        dimensionne(MatX, MatCVS1)
        dimensionne(MatX, MatCVS2)

        ' One pass per input column; every shared table is rebuilt for the current column before
        ' being gathered.
        For j = 1 To tableTempX.P
            MatSeries.N = tableTempX.N
            MatSeries.P = 1
            For i = 1 To tableTempX.N
                MatSeries.T(i, 1) = MatX.T(i, j)
            Next i
            ' From here on X holds only column j, and every later step reads it through X or uses
            ' its length X.N.
            Put_MatDansTable(MatSeries, X, "temp.KRO_TempX", "", "COL", "N")
            If TypePrev = TypeDePrevision.Arima Then
                ' This overwrites whatever ARIMAD set; the two differences below use the literal 1
                ' and S_Periode.
                ARMA.D = 12   'difference saison 12
                Put_TableDansMat(X, MatVar)
                ' An order-1 difference drops one row: 36 observations give 35, and the seasonal
                ' difference with period 12 then leaves 23.
                Differencie(MatVar, MatCVS1, 1)  'différenciation d'ordre 1
                Put_MatDansTable(MatCVS1, Xcvs1, "temp.KRO_CVS1", "", "CVS1", "N")
                If S_Periode > 0 Then
                    ' Seasonal lag: row k of the result is row k+12 minus row k of the first
                    ' difference when S_Periode is 12.
                    Differencie(MatCVS1, MatCVS2, S_Periode)  'différenciation d'ordre 12
                    Put_MatDansTable(MatCVS2, Xcvs2, "temp.KRO_CVS2", "", "CVS2", "N")
                End If
                '-- Calcul des auto-covariance empiriques
                AutoCorrelationsEtCovariances()
                '-- Calcul des pacf par l'algorithme de Lelvison-Durbin
                PACFLevinsonDurbin()
                '-- Calcul des innovations
                Innovations()
                '-- Périodogramme
                Put_TableDansMat(Xcvs2, MatVar)
                ' The periodogram is taken on the seasonally differenced series just computed.
                Periodogramme(MatVar)
                ' The graphs read AutoCorr, PACF and Periodo, so they must follow the computations
                ' above for the same column.
                If mIsGraph Then
                    Me.VBGraph(TypeGraphKro.SérieAutoCorr, tableTempX.NomVar(j))
                    Me.VBGraph(TypeGraphKro.SériePACF, tableTempX.NomVar(j))
                    Me.VBGraph(TypeGraphKro.SériePeriodogramme, tableTempX.NomVar(j))
                End If
            Else
                ' Fills Xcvs2 with the adjusted series and CS with the seasonal coefficients, both
                ' read by the forecasts below.
                CensusX11()
                If TypePrev = TypeDePrevision.RegressionLineaire Then 'Prévision par régresiion linéaire sur série CVS
                    Put_TableDansMat(Xcvs2, MatVar)
                    ' MatCVS1 is reused as the output buffer: observed adjusted values followed by
                    ' S_Prev forecast rows, fitted from S_DebPrev onward with a linear time trend
                    ' (model 1) or a squared time term (model 2).
                    Prevision(Dat, MatVar, MatCVS1, S_DebPrev, 1)
                    Put_MatDansTable(MatCVS1, Previ, "temp.KRO_Previ", "", "COL", "N")
                ElseIf TypePrev = TypeDePrevision.RegressionParabolique Then  'Prévision par régression parabolique sur série CVS
                    Put_TableDansMat(Xcvs2, MatVar)
                    Prevision(Dat, MatVar, MatCVS1, S_DebPrev, 2)
                    Put_MatDansTable(MatCVS1, Previ, "temp.KRO_Previ", "", "COL", "N")
                ElseIf TypePrev = TypeDePrevision.HoltWinters Then
                    'Prévision par Holt Winters sur série CVS
                    Put_TableDansMat(Xcvs2, MatVar)
                    ' Holt forecast of the adjusted series, with the same layout as the regression
                    ' forecasts.
                    HoltWinters(MatVar, MatCVS1)
                    Put_MatDansTable(MatCVS1, Previ, "temp.KRO_Previ", "", "COL", "N")
                End If
                'Série Lissée

                Henderson(MatCVS1, MatCVS2)
                ' The series smoothed by Henderson from the forecast-extended values in MatCVS1 is
                ' stored for the graphs and the gathering step.
                Put_MatDansTable(MatCVS2, Liss, "temp.KRO_Liss", "", "COL", "N")
                ' These four graphs read X, Xcvs2, Xcvs1, Previ, Liss and CS as left by the steps
                ' above for this column.
                If mIsGraph Then
                    Me.VBGraph(TypeGraphKro.SérieChroBrute, tableTempX.NomVar(j))
                    Me.VBGraph(TypeGraphKro.SérieDifférenciée, tableTempX.NomVar(j))
                    Me.VBGraph(TypeGraphKro.SérieChroLisse, tableTempX.NomVar(j))
                    Me.VBGraph(TypeGraphKro.SérieChrocoeff, tableTempX.NomVar(j))
                End If
            End If
            ' Column j of each output table takes the series left for variable j: the adjusted
            ' series and, without ARIMA, the seasonal coefficients, the smoothed series and the
            ' forecasts.
            Dim Sorties() As MyTable = If(TypePrev = TypeDePrevision.Arima, {Xcvs2}, {Xcvs2, CS, Liss, Previ})
            ' MatTous is allocated once, on the first column, with one matrix per output table.
            If j = 1 Then ReDim MatTous(Sorties.Length - 1)
            For IndSortie As Integer = 0 To Sorties.Length - 1
                Put_TableDansMat(Sorties(IndSortie), MatVar)
                ' In a single-line If every statement after Then runs only when j = 1, so the
                ' matrices are created and sized once: rows from the first column's output,
                ' columns equal to the number of input columns.
                If j = 1 Then MatTous(IndSortie) = New ClasseMatrice : MatTous(IndSortie).N = MatVar.N : MatTous(IndSortie).P = tableTempX.P
                ' Column j receives the current output's rows; rows are indexed from 1 like every
                ' ClasseMatrice access in this class.
                For i = 1 To MatVar.N : MatTous(IndSortie).T(i, j) = MatVar.T(i, 1) : Next i
            Next IndSortie
        Next j
        ' Overwrites the per-column temporary tables with the gathered ones, so each holds
        ' COL1..COLp in input-column order, as the output scripts expect.
        Put_MatDansTable(MatTous(0), Xcvs2, "temp.KRO_CVS2", "", "COL", "N")
        If TypePrev <> TypeDePrevision.Arima Then
            Put_MatDansTable(MatTous(1), CS, "temp.KRO_CS2", "", "COL", "N")
            Put_MatDansTable(MatTous(2), Liss, "temp.KRO_Liss", "", "COL", "N")
            Put_MatDansTable(MatTous(3), Previ, "temp.KRO_Previ", "", "COL", "N")
        End If
        tableTempX.CloseTable()
        MatX.EcraseMat() : MatCVS1.EcraseMat() : MatCVS2.EcraseMat() : MatVar.EcraseMat()
        ' Closes every shared table, X and D included.
        FermeKRO()

    End Sub

    ''' <summary>
    ''' Closes the shared tables, X and D included; a later KRO re-points X and D through Init,
    ''' while X11 relies on Fichier and Dates having been set again.
    ''' </summary>
    Public Sub FermeKRO()
        X.CloseTable() : D.CloseTable() : Xcvs.CloseTable() : Xcvs1.CloseTable() : Xcvs2.CloseTable()
        Filtre1.CloseTable() : Filtre2.CloseTable() : Filtre3.CloseTable() : Filtre4.CloseTable()
        Filtre5.CloseTable() : CS.CloseTable() : Liss.CloseTable() : Previ.CloseTable()
        AutoCorr.CloseTable() : AutoCorrInv.CloseTable() : AutoCov.CloseTable() : PACF.CloseTable() : Innov.CloseTable() : Periodo.CloseTable()
    End Sub

    ''' <summary>
    ''' Seasonal decomposition of the series in X through a fixed chain of filters, all spanning
    ''' S_Periode. Each intermediate result is kept in Filtre1 to Filtre5 or Xcvs1, the adjusted
    ''' series goes to Xcvs2 and the seasonal coefficients to CS. The matrices are reused as
    ''' buffers, so the order of the steps must be kept.
    ''' </summary>
    Private Sub CensusX11()
        '---------------------------------------------------
        ' Désaisonnalisation sur l'ensemble de la serie
        '--------------------------------------------------
        '-- Déclaration des MyTables et matrices
        Dim MatX As New ClasseMatrice
        Dim MatTemp As New ClasseMatrice
        Dim MatTemp2 As New ClasseMatrice
        Dim MatTemp3 As New ClasseMatrice

        '-- Sauvegarde des variables de calculs
        Put_TableDansMat(X, MatX)
        ' MMArithm returns the series minus its centred moving average.
        MMArithm(MatX, MatTemp, S_Periode)   'Filtre moyenne mobile de grande amplitudeS1
        Put_MatDansTable(MatTemp, Filtre1, "temp.KRO_Filtre1", "", "COL", "N")
        MT3(MatTemp, MatTemp2, S_Periode) 'filtre moyenne mobilePréliminaire
        Put_MatDansTable(MatTemp2, Filtre2, "temp.KRO_Filtre2", "", "COL", "N")
        ' Third stage: the centred-average difference is applied again, this time to the MT3
        ' result.
        MMArithm(MatTemp2, MatTemp3, S_Periode)   'Filtre moyenne mobile de grande amplitudeS2
        Put_MatDansTable(MatTemp3, Filtre3, "temp.KRO_Filtre3", "", "COL", "N")
        ' Dif_Tab combines the raw series with the third-stage output; the result is stored as
        ' Xcvs1 and feeds the two final filters.
        Dif_Tab(MatX, MatTemp3, MatTemp) 'Extraction de la composante saisonnière et des valeurs extrèmes (irrégulières)
        Put_MatDansTable(MatTemp, Xcvs1, "temp.KRO_XCVS1", "", "COL", "N")
        MMArithm(MatTemp, MatTemp2, S_Periode) 'Filtre moyenne mobile de grande amplitudeS3
        Put_MatDansTable(MatTemp2, Filtre4, "temp.KRO_Filtre4", "", "COL", "N")
        MT3(MatTemp2, MatTemp3, S_Periode)   'Filtre moyenne mobile Finale
        Put_MatDansTable(MatTemp3, Filtre5, "temp.KRO_Filtre5", "", "COL", "N")
        ' MatX is overwritten here; the raw series it held is no longer needed after the step
        ' above.
        Dif_Tab(MatTemp, MatTemp3, MatX)  'Extraction de la composante saisonnière et des valeurs extrèmes
        Put_MatDansTable(MatX, Xcvs2, "temp.KRO_XCVS2", "", "COL", "N") 'série Corrigee des variations saisonnières
        ' MatX is reloaded from Filtre3 only after its previous content was saved to Xcvs2, so
        ' reusing the buffer loses nothing.
        Put_TableDansMat(Filtre3, MatX)
        Som_Tab(MatX, MatTemp3, MatTemp) 'Extraction de la composante saisonnière et des valeurs extrèmes
        ' Som_Tab combines the third-stage output with the final MT3 output to form the seasonal
        ' coefficients.
        Put_MatDansTable(MatTemp, CS, "temp.KRO_CS2", "", "COL", "N")   'Tables des coefficients saisonniers
    End Sub

    Private Sub MMArithm(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice, ByVal T1 As Integer)
        ' But: moyenne mobile arithmétique symétrique de poids +- 1/(2*T1) et sur 1/T1
        ' sauf à 1 et2*T1+1, 1/(2*T1+1) avec T1 = 6,12
        '  i : 1 à 2T1    Xi  Xi   ..........  Xn  Xn   Xn
        '2T1+1   Yi  Xi  Xi   ..........  Xn  Xn   Xn
        'Pour que l'age de la composante corrigée des variations
        'saisonnière soit aussi petit que possible pour les dernières 2T1 années,
        'on reprend les formules de prévision utilisée dans la méthode Box-Jenkins avec
        ' 1 : Xn+k = b
        ' 2 : Xn+k = a + bk
        ' avec  b = Xn et a = Xn - Xn-1
        ' Dans les premiers calculs les p= 1/2fx 1/Tf sont relativement faibles
        ' et s'élevent progressivement
        Dim i, j As Integer
        ' Weights p(1) to p(T1+1): 1/T1 each, with the two ends halved. For T1 = 12 that is 1/24,
        ' eleven times 1/12, then 1/24, which sum to 1.
        Dim p(T1 + 1) As Double 'Déclaration des poids des moyennes mobiles
        '***  Initialisation ***
        Dimensionne(A, B) 'Dimension des matrices
        '*** Déclaration des poids des moyennes mobiles ***
        '
        For j = 1 To T1 + 1
            p(j) = 1 / T1

            ' Or evaluates both sides, which is harmless here since both are plain comparisons.
            If j = 1 Or j = T1 + 1 Then p(j) = p(j) / 2
        Next j
        '*** Calcul des moyennes mobiles  ***
        For i = Int(T1 / 2) + 1 To X.N - Int(T1 / 2)
            '*** Calcul de la somme
            B.T(i, 1) = 0
            ' For T1 = 12 the window is i-6 to i+6, thirteen points, and the weight index j - i +
            ' 7 runs from 1 to 13.
            For j = i - Int(T1 / 2) To i + Int(T1 / 2)
                ' The loop bounds come from X.N, so A must have as many rows as the current
                ' series.
                B.T(i, 1) = B.T(i, 1) + A.T(j, 1) * p(j - i + Int(T1 / 2) + 1)
            Next j
            ' The result is the value minus its centred average, not the average itself.
            B.T(i, 1) = A.T(i, 1) - B.T(i, 1)
        Next i

        'Les T1 valeurs initiales et les T1 valeurs finales sont obtenues par
        'extrapolation

        For i = 1 To Int(T1 / 2)
            ' The first and last T1/2 points copy the value one period inward; for T1 = 12, B(1)
            ' takes B(13) and B(n) takes B(n-12). Every copied point was computed only if n is at
            ' least 2×T1, that is 24 for monthly data.
            B.T(i, 1) = B.T(i + T1, 1)
            B.T(X.N - i + 1, 1) = B.T(X.N - i - T1 + 1, 1)
        Next i
    End Sub

    ''' <summary>
    ''' Averages each point with the points one period before and after it, that is the same season
    ''' over three consecutive cycles, then fills both ends by copying one period inward.
    ''' </summary>
    Private Sub MT3(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice, ByVal T As Integer)
        ' But: moyenne mobile arithmétique symétrique de poids +- 1/(2*T) et sur 1/T
        ' , sauf à 1 et2*T+1, 1/(2*T+1) avec T = 2,6,12
        ' l'age de la composante corrigée des variations saisonnière
        ' qui vaut -T pourr les premières années, est portée progessivement
        ' de -T à + T
        '  i : 1 à 3T    Xi  Xi   .............  Xn  Xn   Xn    Xn
        '3T+1   [Xi  2Xi Xi+3T]/3   Xi  .............  Xn  Xn   Xn
        '            et pour les dernière année    Xi  .............  Xn  2Xn  Xn
        '  i      : 4T+1 à N            Xi Xi   ..........  Xn  Xn * 2T  Xn Xn

        Dim i As Integer

        '*** Calcul des moyennes mobiles  ***
        Dimensionne(A, B)
        ' For T = 12 this runs from row 13 to row n-12, and the loop length comes from X.N.
        For i = T + 1 To X.N - T
            B.T(i, 1) = (A.T(i - T, 1) + A.T(i, 1) + A.T(i + T, 1)) / 3
        Next i
        'Extrapolation
        For i = 1 To T
            ' B(i) copies B(i+T) for the first T rows, and the last T rows copy from T rows
            ' earlier; all copied points were computed only when n is at least 3×T, that is 36 for
            ' T = 12.
            B.T(i, 1) = B.T(i + T, 1)
            B.T(X.N - i + 1, 1) = B.T(X.N - i + 1 - T, 1)
        Next i
    End Sub

    Private Sub MT5(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice, ByVal T As Integer)
        ' Moyenne mobile arithmétique symétrique de poids +- 1/(4*T) et sur 1/2T
        ' sauf à 1 et2*T+1, 1/(4*2+! avec T = 2,6,12 , suivi de T , 2*T, 1
        '  i : 1 à 4*T   Xi  Xi   .............  Xn  Xn   Xn    Xn
        '4T+1= Yi [xi + 2Xi+T+3Xi+2T+...+2Xn-2T+Xn]/9  Xi  ...Xn  Xn * * Xn  Xn
        '...................................................................
        '  i        : 4T+1 à N            Xi Xi   ..........  Xn  Xn * * Xn  Xn

        Dim i As Integer

        '*** Calcul des moyennes mobiles  ***
        For i = 2 * T + 1 To X.N - 2 * T
            ' Weights 1, 2, 3, 2, 1 over 9 at lags -2T to +2T, i.e. the same season over five
            ' cycles. B is not resized here, so the caller must size it.
            B.T(i, 1) = (A.T(i - 2 * T, 1) + 2 * A.T(i - T, 1) + 3 * A.T(i, 1) + 2 * A.T(i + T, 1) + A.T(i + 2 * T, 1)) / 9
        Next i

        'Extrapolation
        For i = 1 To 2 * T
            ' Edge fill copies 2T rows inward, which reaches computed values only when n is at
            ' least 6×T.
            B.T(i, 1) = B.T(i + 2 * T, 1)
            B.T(X.N - i + 1, 1) = B.T(X.N - i + 1 - 2 * T, 1)
        Next i

    End Sub

    '** Déclaration de la procedure de lisage de henderson  ***

    Public Sub Henderson(ByVal SER As ClasseMatrice, ByRef Liss As ClasseMatrice)
        'but  Lissage de Henderson pour moyennes trimestrielles et mensuelles
        ' l'Age du lissage est faible ( 7 mois au lieu de 12 et donne un bon
        ' résultat.
        '*** Déclaration des variables ***
        '----------------------------------
        Dim i As Integer
        '*** Initialisation ***
        '----------------------
        Liss.N = SER.N
        ' Rows are set from 6 to X.N + S_Prev - 5, so SER must carry the forecast rows as well;
        ' rows 1 to 5 and the last five are never assigned here. Example: X.N = 36 and S_Prev = 12
        ' give rows 6 to 43, reading SER rows 1 to 48.
        Liss.P = 1
        '*** Calcul de la série lissée ***
        '---------------------------------
        For i = 6 To X.N + S_Prev - 5
            ' Each smoothed point uses the eleven input rows centred on i.
            Liss.T(i, 1) = Lissage_Henderson(SER, i)
        Next i
    End Sub

    ''' <summary>
    ''' Weighted sum of SER rows i-5 to i+5, with weight index j running from 1 to 11; the weights
    ''' are symmetric, so the direction does not matter.
    ''' </summary>
    Private Function Lissage_Henderson(ByVal SER As ClasseMatrice, ByVal i As Integer) As Double
        Dim j As Integer
        Lissage_Henderson = 0
        For j = 1 To 11
            Lissage_Henderson = Lissage_Henderson + SER.T(i - 6 + j, 1) * Coeff_Henderson(j)
        Next j

    End Function
    ''' <summary>
    ''' Normalised weight: the centre weight becomes 4032/16796, about 0.240, and the outermost ones
    ''' -325/16796, about -0.019.
    ''' </summary>
    Private Function Coeff_Henderson(ByVal i As Long) As Double
        Return CType(TabCoeffHendrson11(CType(i, Integer)) / SommeCoeffHendrson11, Double)
    End Function

    ''' <summary>
    ''' Fits SER from the first date not earlier than DateDebPrevi against a time index restarted at
    ''' 1, then extends it by S_Prev rows. Model 1 regresses on t and model 2 on t² with no linear
    ''' term. Previ keeps every observed row and appends the fitted trend for the future rows.
    ''' </summary>
    Private Sub Prevision(ByVal Dat() As Date, ByVal SER As ClasseMatrice, ByRef Previ As ClasseMatrice, ByRef DateDebPrevi As Date, ByVal Modele As Integer)
        'But " calcul de la projection d'une serie temporelle
        'Modèle 1 : régression linéaire simple , Modèle 2 : régression parabolique
        Dim i As Integer, N2 As Integer
        Dim R1, Fic As Double
        Dim RA, A, VA, E, STCR As ClasseMatrice
        Dim Debut As Integer
        Dim B, SEB As ClasseMatrice

        '*** Initialisation ***
        A = New ClasseMatrice
        RA = New ClasseMatrice
        B = New ClasseMatrice
        E = New ClasseMatrice
        STCR = New ClasseMatrice
        SEB = New ClasseMatrice
        VA = New ClasseMatrice
        'Debut de la série à prévoir
        Debut = 1
        ' Dat(0) is never examined; when DateDebPrevi is at or before Dat(1), Debut stays 1 and
        ' the whole series is fitted.
        While Dat(Debut) < DateDebPrevi
            Debut = Debut + 1
        End While

        ' Number of fitted points: with SER.N = 36 and Debut = 13, N2 = 24, using time indices 1
        ' to 24.
        N2 = SER.N + 1 - Debut
        RA.N = N2 : RA.P = 1
        A.N = N2 : A.P = 2
        B.N = (2) : B.P = 1
        E.N = N2 : E.P = 1
        SEB.N = N2 : SEB.P = 1
        STCR.N = N2 : STCR.P = N2
        'Ecrétage des tables
        VA.N = 2 : VA.P = 2
        ' Previ holds the observed rows followed by the forecast horizon.
        Previ.N = SER.N + S_Prev : Previ.P = 1
        '*** Calcul des coefficients de la régression linéaire ***
        '---------------------------------------------------------
        For i = 1 To N2
            RA.T(i, 1) = SER.T(Debut + i - 1, 1)
            A.T(i, 1) = 1
            If Modele = 1 Then
                ' Column 1 is the constant and column 2 the time regressor, so B comes back as
                ' intercept and slope.
                A.T(i, 2) = i
            Else
                A.T(i, 2) = i * i
            End If
        Next i
        RegressionLinéaire(RA, A, B, E, STCR, SEB, VA, R1, Fic)

        '*** Calcul de la série prévue ***
        '----------------------------------
        For i = 1 To SER.N
            Previ.T(i, 1) = SER.T(i, 1)
        Next i
        For i = SER.N + 1 To SER.N + S_Prev
            If Modele = 1 Then
                ' The time index continues from the fit: with Debut = 13, row 37 uses t = 25, one
                ' step after the last fitted point.
                Previ.T(i, 1) = B.T(1, 1) + B.T(2, 1) * (i - Debut + 1) 'Dans le calcul de Prev, on conserve l'instant courant
            Else
                Previ.T(i, 1) = B.T(1, 1) + B.T(2, 1) * (i - Debut + 1) * (i - Debut + 1)
            End If
        Next i

        A.EcraseMat() : RA.EcraseMat() : B.EcraseMat() : E.EcraseMat() : STCR.EcraseMat()
        SEB.EcraseMat() : VA.EcraseMat()
    End Sub

    ''' <summary>
    ''' Lag-ordre difference: row k of Yt is row k+ordre minus row k of Xt, so Yt has ordre fewer
    ''' rows; with ordre 12 and 35 rows, Yt(1) = Xt(13) - Xt(1) and Yt has 23 rows.
    ''' </summary>
    Private Sub Differencie(ByVal Xt As ClasseMatrice, ByRef Yt As ClasseMatrice, ByVal ordre As Integer)
        'Déclaration de la variable
        Dim i As Integer
        'Dimensionnement des matrices
        Yt.N = Xt.N - ordre : Yt.P = 1
        'On entre les valeurs des différences de la serie
        For i = ordre + 1 To Xt.N
            Yt.T(i - ordre, 1) = Xt.T(i, 1) - Xt.T(i - ordre, 1)
        Next i
    End Sub

    'Calcul des auto-covariance empiriques


    Public Sub AutoCorrelationsEtCovariances()
        ' Builds a shifted, mean-centred copy of Xcvs2 with 25 columns, multiplies its transpose
        ' by itself to get lag products for lags 0 to 24, divides them by the series length to get
        ' autocovariances, and scales each row by its diagonal to get autocorrelations.
        Dim i, j As Integer
        ' This local X shadows the field X, so inside this method X is a plain number, not the
        ' table.
        Dim Moy, X As Double
        Dim TabutoCov As ClasseMatrice
        Dim XX, XXt As ClasseMatrice
        XX = New ClasseMatrice
        XXt = New ClasseMatrice
        TabutoCov = New ClasseMatrice
        Put_TableDansMat(Xcvs2, XXt)
        'Calcul des auto correlation empiriques
        Moy = Moy_Tab(XXt, 1)
        ' 24 lags need 25 columns, and 24 extra rows let every shifted copy fit.
        XX.N = XXt.N + 24 : XX.P = 25
        For i = 25 To XXt.N + 24
            X = (XXt.T(i - 24, 1) - Moy)
            For j = 1 To 25
                ' Row i-j+1 of column j receives the centred value at position i-24, so column j
                ' is the series shifted by j-1 rows; the product below pairs values j-1 positions
                ' apart.
                XX.T(i - j + 1, j) = X
            Next j
        Next i
        Transpo_Tab(XX, XXt) 'Calcul de la transposée de tabsérie
        ' Entry (a, b) of the product sums x(t)·x(t+|a-b|), the raw lag |a-b| cross-product.
        Prod_Tab(XXt, XX, TabutoCov)
        Dimensionne(TabutoCov, XX)
        For i = 1 To TabutoCov.N
            For j = i To TabutoCov.N
                ' The whole symmetric matrix is rebuilt from its upper triangle and divided by n,
                ' the usual biased autocovariance estimate.
                XX.T(i, j) = TabutoCov.T(i, j) / Xcvs2.N
                XX.T(j, i) = XX.T(i, j)
            Next j
        Next i

        Put_MatDansTable(XX, AutoCov, "temp.KRO_AutoCOV", "0.000", "COL", "N")
        Dimensionne(XX, XXt)
        For i = 1 To 25
            For j = 1 To 25
                ' Dividing by the diagonal makes the lag-0 entries 1; the first column then reads
                ' as lag 0 to 24 autocorrelations.
                XXt.T(i, j) = XX.T(i, j) / XX.T(i, i) 'Calcul des coefficients d'ACF
            Next j
        Next i
        Put_MatDansTable(XXt, AutoCorr, "temp.KRO_AutoCORR", "0.0000", "COL", "N")
        XX.EcraseMat() : XXt.EcraseMat() : TabutoCov.EcraseMat()
    End Sub

    ''' <summary>
    ''' Solves the Yule-Walker system of order 24: the inverse of the 24 by 24 leading block of
    ''' AutoCorr is multiplied by the column of lag 1 to 24 correlations, and the result is stored
    ''' in PACF.
    ''' </summary>
    Private Sub CalculePACF()
        Dim i, j As Integer
        Dim AutoCorr11, AutoCorrInverse, PACF1 As ClasseMatrice
        '-- Initialisation
        'Dimensionnement des matrices
        AutoCorr11 = New ClasseMatrice : AutoCorr11.N = AutoCorr.N - 1 : AutoCorr11.P = AutoCorr.P - 1

        'On met les valeurs de la matrice de travail dans une matrice temporaire.
        For i = 1 To AutoCorr11.N
            For j = 1 To AutoCorr11.P
                ' Cell values come back as text formatted with four decimals, so CDbl converts
                ' them with that precision.
                AutoCorr11.T(i, j) = CDbl(AutoCorr.Cell(i, j))
            Next j
        Next i

        AutoCorrInverse = New ClasseMatrice : Inv_Tab(AutoCorr11, AutoCorrInverse, False)

        'Extraction du vecteur colonne de dimension 24 des valeurs de l'Autocorrélation d'ordre k+1
        'pour k=1...24, pour le calcul des PACF.
        AutoCorr11.N = AutoCorr.N - 1 : AutoCorr11.P = 1
        For i = 1 To AutoCorr.P - 1
            ' Row i takes the lag-i correlation, which sits in row i+1 because row 1 is lag 0.
            AutoCorr11.T(i, 1) = CDbl(AutoCorr.Cell(i + 1, 1))

        Next i
        PACF1 = New ClasseMatrice
        '-- Calcul de la PACF
        Prod_Tab(AutoCorrInverse, AutoCorr11, PACF1)
        '-- Sauvegarde de la PACF
        Put_MatDansTable(PACF1, PACF, "temp.KRO_PACF", "0.000", "COL", "N")

        AutoCorr11.EcraseMat() : AutoCorrInverse.EcraseMat() : PACF1.EcraseMat()
    End Sub

    ''' <summary>
    ''' Computes the partial autocorrelations for lags 1 to 24 recursively from the first column of
    ''' AutoCorr, storing in PhiP(j, i) coefficient j of the order-i fit. It then derives a
    ''' normalised lag-product sequence from the stored partial autocorrelations.
    ''' </summary>
    Private Sub PACFLevinsonDurbin()
        Dim i, j As Integer
        Dim M As Double, D As Double
        'On calcule les PACF par la récursivité de Levinson Durbin
        Dim PhiP, Vec_Phi, AutoCorr11, TabAutCov As ClasseMatrice 'Déclaration des variables matrices

        '-- Initialisation
        PhiP = New ClasseMatrice : PhiP.N = AutoCov.N - 1 : PhiP.P = AutoCorr.N - 1 'Dimensionnement des matrices
        ' Vec_Phi keeps only the diagonal PhiP(i, i), the partial autocorrelation at lag i.
        Vec_Phi = New ClasseMatrice : Vec_Phi.N = AutoCov.N - 1 : Vec_Phi.P = 1
        '-- Recuperation des autocorrelations
        AutoCorr11 = New ClasseMatrice : Put_TableDansMat(AutoCorr, AutoCorr11)
        'Initialisation de la matrice des PhiP
        PhiP.T(1, 1) = AutoCorr11.T(2, 1) : Vec_Phi.T(1, 1) = AutoCorr11.T(2, 1)
        'Calcul des PhiP par Levinson-Durbin
        M = CDbl(Replace(CStr(AutoCov.Cell(1, 1)), ".", ",")) 'Init de L'AutoCovariance Empirique d'ordre 0 Empirical
        ' Worked case with correlations 0.5, 0.25, …: phi11 = 0.5; at i = 2, D = 0.5×0.5 = 0.25
        ' and M = 0.25, so phi22 = (0.25 - 0.25)/(1 - 0.25) = 0, as expected for a first-order
        ' process.
        For i = 2 To AutoCorr.N - 1
            D = 0 : M = 0
            For j = 1 To i - 1
                D = D + PhiP.T(j, i - 1) * AutoCorr11.T(i - j + 1, 1)
                M = M + AutoCorr11.T(j + 1, 1) * PhiP.T(j, i - 1)
            Next j
            ' The numerator subtracts the previous fit's prediction of the lag-i correlation; the
            ' denominator is one minus its explained share.
            PhiP.T(i, i) = (AutoCorr11.T(i + 1, 1) - D) / (1 - M)
            For j = 1 To i - 1
                ' Updates the lower-order coefficients of the order-i fit from those of order i-1.
                PhiP.T(j, i) = PhiP.T(j, i - 1) - PhiP.T(i, i) * PhiP.T(i - j, i - 1)
            Next j
            Vec_Phi.T(i, 1) = PhiP.T(i, i)
        Next i
        'Sauvegarde des PACF
        Put_MatDansTable(Vec_Phi, PACF, "temp.KRO_PACF", "0.0000", "COL", "N")

        'On calcule le PhiP inverse (AutoCorrelationInverse)
        TabAutCov = New ClasseMatrice : TabAutCov.N = AutoCorr.N : TabAutCov.P = 1 : D = 1 'Dimensionnement des matrices
        ' D = 1 + Σ v², where v are the saved partial autocorrelations; it equals the lag-0 sum
        ' below, so the first output is 1.
        For i = 1 To PACF.N : D = D + Vec_Phi.T(i, 1) ^ 2 : Next i
        ' Lag i sums c(j)·c(j+i) over the sequence c = 1, v1, v2, …; for v = (0.5, 0, …) this
        ' gives D = 1.25 and lag 1 = 0.5/1.25 = 0.4.
        For i = 0 To PACF.N
            M = 0
            For j = 0 To PACF.N - i
                ' The branches treat c(0) as 1: j = 0 adds v(i), and i = 0 adds the squares.
                If i = 0 And j = 0 Then
                    M = M + 1
                ElseIf j = 0 Then
                    M = M + Vec_Phi.T(i, 1)
                ElseIf i = 0 And j > 0 Then
                    M = M + Vec_Phi.T(j, 1) * Vec_Phi.T(j, 1)
                ElseIf i > 0 And j > 0 Then
                    M = M + Vec_Phi.T(j, 1) * Vec_Phi.T(j + i, 1)
                End If
            Next j
            ' Row i+1 holds lag i, so rows 1 to 25 cover lags 0 to 24.
            TabAutCov.T(i + 1, 1) = M / D
        Next i
        'Sauvegarde de l'inverse de PhiP
        Put_MatDansTable(TabAutCov, AutoCorrInv, "temp.KRO_AutoCorrInv", "", "COL", "N")
        'on écrase les tables inutiles
        PhiP.EcraseMat() : Vec_Phi.EcraseMat() : AutoCorr11.EcraseMat() : TabAutCov.EcraseMat()
    End Sub

    'Calcul des coefficients de variance de l'erreur de pré
    'laboratoires de TELECOM PARIS
    'Reconnaissance Form Signaux Stochastiques
    'Processus temporels ou spatiaux.janvier 1994/
    'CHAP 5 PP 161 à171

    Private Sub Innovations()
        ' Runs the innovations recursion on the autocovariances in column 1 of AutoCov: COEFX(m,
        ' k) is coefficient m of step k, and CoefXError(k+1) is the one-step prediction error
        ' variance after k steps. Only step 24's coefficients are saved.
        Dim i, j, k As Integer, claquee As Double
        Dim AutoCov1 As ClasseMatrice
        ' Indices run from 0 to 24 so that COEFX(k - i, k) and CoefXError(j + 1) can be used
        ' directly with the one-based lag arithmetic below.
        Dim COEFX(0 To 24, 0 To 24) As Double
        Dim CoefXError(0 To 25) As Double
        AutoCov1 = New ClasseMatrice : Put_TableDansMat(AutoCov, AutoCov1)
        '-- Initialisation
        COEFX(1, 1) = CDbl(Replace(CStr(AutoCorr.Cell(1, 2)), ".", ","))
        ' CoefXError(1) is the lag-0 autocovariance, the error variance before any prediction.
        CoefXError(1) = AutoCov1.T(1, 1)
        CoefXError(2) = CoefXError(1)

        ' Example with lag-0 autocovariance 1 and lag-1 autocovariance 0.4: step 1 gives
        ' COEFX(1,1) = 0.4 and CoefXError(2) = 1 - 0.4²×1 = 0.84.
        For k = 1 To 24
            'L'innovation de la serie est une suite de variables indépendantes
            'ayant une distribution normale de variance Sigma(K+1).
            'X^t+1= somme((Kt-j+1) * L(t-j+1)
            'Le vecteur e1 = 1,0, . .0 appartient à l'espace engandré
            'par les variables Lj
            'On calcule les matrices K
            For i = 0 To k - 1
                ' claquee accumulates the contribution of earlier steps and is reset for each
                ' coefficient.
                claquee = 0
                'On calcule le coefficient de corrélation
                If i >= 1 Then
                    For j = 0 To i - 1
                        claquee = claquee + COEFX(k - j, k) * COEFX(i - j, i) * CoefXError(j + 1)
                    Next j
                End If
                ' Divides by the prediction error variance of step i, so a zero variance (a series
                ' whose lag products vanish) would divide by zero.
                COEFX(k - i, k) = 1 / CoefXError(i + 1) * (AutoCov1.T(k - i + 1, 1) - claquee)
            Next i
            '  ----------------------------------
            '***.calcul de Sigma(0) à Sigma(k)***
            '--------- ------------------------
            claquee = 0
            For j = 0 To k - 1
                ' Subtracts the variance explained by each of the k coefficients.
                claquee = claquee + COEFX(k - j, k) ^ 2 * CoefXError(j + 1)
            Next
            CoefXError(k + 1) = CoefXError(1) - claquee
        Next k
        'Méthode dans RECONNAISSANCE DES FORM...... PP165
        AutoCov1.N = 24 : AutoCov1.P = 1 'Dimensionnement des matrices
        ' AutoCov1 is reused as a 24 by 1 output holding step 24's coefficients in order.
        For i = 1 To 24
            AutoCov1.T(i, 1) = COEFX(i, 24)
        Next i
        'On sauvegarde le vecteur des innovations
        Put_MatDansTable(AutoCov1, Innov, "temp.KRO_Innov", "", "COL", "N")
        'On écrase les tables non utilisées
        COEFX = Nothing : CoefXError = Nothing
        AutoCov1.EcraseMat()
    End Sub
    '*** Prévision par la méthode de Holt Winters ***
    '------------------------------------------------
    Public Sub HoltWinters(ByVal A As ClasseMatrice, ByRef Holt As ClasseMatrice)
        ' Two-parameter exponential smoothing with a level and a trend. The forecasts continue the
        ' last level along the last trend, and the observed rows are copied unchanged in front of
        ' them.
        Dim i As Integer
        ' Arrays are indexed by row number; indices 0 and 1 stay unused because the recursion
        ' starts at row 2.
        Dim At(A.N), bt(A.N) As Double
        '--- Initialisation ---
        Holt.N = A.N + S_Prev : Holt.P = 1
        ' Start values: level = second observation, trend = first difference; A must have at least
        ' two rows.
        At(2) = A.T(2, 1) : bt(2) = A.T(2, 1) - A.T(1, 1)
        'Calcul des Drifts à chaque iteration
        For i = 3 To A.N
            ' Example with Holta = 0.8: observation 10, previous level 8, previous trend 1 give
            ' 0.2×10 + 0.8×9 = 9.2.
            At(i) = (1 - Holta) * A.T(i, 1) + Holta * (At(i - 1) + bt(i - 1))
            ' Continuing with Holtb = 0.7: 0.3×(9.2 - 8) + 0.7×1 = 1.06.
            bt(i) = (1 - Holtb) * (At(i) - At(i - 1)) + Holtb * bt(i - 1)
        Next i
        For i = 1 To A.N
            Holt.T(i, 1) = A.T(i, 1)
        Next i
        'Calcul des previsions : la premiere valeur calculée est Au(N+1)
        For i = (A.N + 1) To (A.N + S_Prev)
            ' h steps ahead: last level + h × last trend, for h = 1 to S_Prev.
            Holt.T(i, 1) = At(A.N) + ((i - A.N) * bt(A.N))
        Next i
    End Sub
    '--------------------------------------------------------------------------------
    '*** Calcul du périodogramme de Schuster ***
    '-------------------------------------------
    '--------------------------------------------------------------------------------
    Public Sub Periodogramme(ByVal A As ClasseMatrice)
        'But "Periodogramme" Calcul du periodogramme de Schuster  par la methode de double discretisation
        'Parametre d'entrée : serie temporelle
        '------------------------------------------------------------------------
        'LEt dn (w) et  In (w) les deux formes du peridogramme de Schuster calculé par la methode
        'de discrétisation double
        'Pour fini , dn est calculé par la methode de discretisation double
        'à la reserve d'echelle 1/4 près par  W1=2pi*j/N j=1....n/2
        'So dn (W1)= 1/4 In (W1) D'separtion de phase près par la méthode
        'de discrétisation double avec W1=2pi/N j=1...N/2
        'Et Io ou I(Wo= 2pidx)= 1/N Xt C(ost*dx)²+{stsint*dx²}
        '-------------------------------------------------------------------------
        'Declaration des  variables
        Dim i, j As Integer
        Dim Coeff11, Coeff12 As Double
        Dim Coeff2, Coeff1 As Double
        Dim Peirodo1 As New ClasseMatrice
        ' One ordinate per frequency index j = 1 to floor(n/2); n = 24 gives 12.
        Peirodo1.N = (Int(A.N / 2)) : Peirodo1.P = 1
        'Calcul du priodographe de Schuster
        For j = 1 To Peirodo1.N
            Coeff1 = 0
            Coeff11 = 0
            For i = 1 To A.N
                'Calcul de Ax(coeff1) = somme(t=1à N)(xt*cos(2pij*t/N))
                Coeff1 = Coeff1 + A.T(i, 1) * Math.Cos((2 * Math.PI * j * i / A.N))
                'Calcul de Ax(coeff11) = somme(t=1à N)(xt*sin(2pij*t/N))
                Coeff11 = Coeff11 + A.T(i, 1) * Math.Sin((2 * Math.PI * j * i / A.N))
            Next i
            ' Squared cosine and sine sums at angular frequency 2πj/n, i.e. a cycle of n/j
            ' observations; with n = 24, j = 2 is a 12-observation cycle.
            Coeff2 = Coeff1 ^ 2 : Coeff12 = Coeff11 ^ 2
            ' Scaled by n/4; the input mean is not removed, so only j ≥ 1 is computed.
            Peirodo1.T(j, 1) = CType(((A.N / 4) * (Coeff2 + Coeff12)), Double)
        Next j
        ' Stored with four decimals; VBGraph's periodogram graph is drawn right after this in KRO.
        Put_MatDansTable(Peirodo1, Periodo, "temp.KRO_Periodo", "0.0000", "COL", "N")
    End Sub

    ''' <summary>
    ''' Runs CensusX11 on every column of the table set through Fichier, gathers the adjusted series
    ''' and the seasonal coefficients into one column per variable, writes them as temp.KRO_CVS and
    ''' temp.KRO_CS, then deletes its working copies. Unlike KRO it adds no forecast dates.
    ''' </summary>
    Public Sub X11()
        Dim i, j As Integer
        Dim TabMatX, TabCVS2, TabCS2, TabXcvs2_i, TabCSTempo As New ClasseMatrice
        ' Indices 0 to D.N; as in KRO, index 0 is left unused.
        Dat = New Date(D.N) {}

        For i = 1 To D.N
            Dim TempTabDate As String() = D.RecupLigneTexte(i)
            Dat(i) = Date.FromOADate(CDbl(TempTabDate(0)))
        Next i


        ' All columns are read from this copy, since X is rewritten with one column per pass.
        System.IO.File.Copy(X.Fichier, RenvoiFichier("TEMP.X11_TEMPX", ".selrazo", False), True)
        Dim tableTempX11 As New MyTable
        tableTempX11.Fichier = RenvoiFichier("TEMP.X11_TEMPX", ".selrazo", False)
        ' "Dim a, b As New" gives each variable its own instance, so these matrices are
        ' independent.
        Put_TableDansMat(tableTempX11, TabMatX)
        Dimensionne(TabMatX, TabCVS2)
        Dimensionne(TabMatX, TabCS2)
        For j = 1 To tableTempX11.P
            TabCSTempo.N = tableTempX11.N
            TabCSTempo.P = 1
            For i = 1 To tableTempX11.N
                TabCSTempo.T(i, 1) = TabMatX.T(i, j)
            Next i
            ' X now holds only column j, which CensusX11 reads.
            Put_MatDansTable(TabCSTempo, X, "temp.KRO_TempX", "", "COL", "N")
            ' Leaves the adjusted series in Xcvs2 and the seasonal coefficients in CS for this
            ' column.
            CensusX11()
            'Yt
            Put_TableDansMat(Xcvs2, TabCSTempo)
            ' TabXcvs2_i receives the seasonal coefficients, despite its name.
            Put_TableDansMat(CS, TabXcvs2_i)
            For i = 1 To Xcvs2.N
                TabCVS2.T(i, j) = TabCSTempo.T(i, 1)
                TabCS2.T(i, j) = TabXcvs2_i.T(i, 1)

            Next i

            If mIsGraph Then
                Me.VBGraph(TypeGraphKro.SérieChroBrute, tableTempX11.NomVar(j))
                Me.VBGraph(TypeGraphKro.SérieChrocoeff, tableTempX11.NomVar(j))
            End If
        Next j

        ' Written under names other than KRO's gathered tables, matching what SetProcOptionsX11's
        ' scripts merge.
        Put_MatDansTable(TabCVS2, Xcvs2, "temp.KRO_CVS", "", "COL", "N")
        Put_MatDansTable(TabCS2, CS, "temp.KRO_CS", "", "COL", "N")
        ' The copy is closed before its file is removed.
        tableTempX11.CloseTable() : tableTempX11.EffaceFichier()
        ' Removes the file last written through X, the single-column table of the final variable.
        X.EffaceFichier()
        TabMatX.EcraseMat() : TabCVS2.EcraseMat() : TabCS2.EcraseMat() : TabXcvs2_i.EcraseMat() : TabCSTempo.EcraseMat()
    End Sub
    ''' <summary>
    ''' Loads the shared tables the chosen graph needs and hands them to the drawing routines. Any
    ''' exception is logged by its message rather than rethrown, so a failed graph does not stop KRO
    ''' or X11. It shows whatever the latest steps left in those tables.
    ''' </summary>
    Public Sub VBGraph(ByVal GTyp As TypeGraphKro, ByVal NomVar As String)
        Dim MatSerie As New ClasseMatrice
        Dim MatData As New ClasseMatrice

        Try
            ' Recorded before drawing so the current graph type is known during the draw.
            Me.GrTyp = GTyp
            If GTyp = TypeGraphKro.SérieChroBrute Then
                'Série Brute et Série CVS
                Put_TableDansMat(Xcvs2, MatSerie)
                ' Pairs the adjusted series with the single current column in X.
                Put_TableDansMat(X, MatData)
                GraphCVS(MatSerie, MatData, NomVar & ": Séries Brute et CVS", "Brute_Et_CVS" & NomVar, "Corrigée des Variations Saisonnières", "Brute")
            ElseIf GTyp = TypeGraphKro.SérieDifférenciée Then
                'différenciée
                Put_TableDansMat(Xcvs2, MatData)
                ' On the ARIMA path these hold the two differences; after CensusX11 they hold its
                ' Xcvs1 and Xcvs2 results, and the same titles are used either way.
                Put_TableDansMat(Xcvs1, MatSerie)
                GraphCVS(MatData, MatSerie, NomVar & ": Séries Differenciees d'ordre 1 et 2", "Diff_1_Et_2" & NomVar, "Différenciée d'ordre 2", "Différenciée d'ordre 1")
            ElseIf GTyp = TypeGraphKro.SérieChroLisse Then
                'Série CVS et Série Lissée
                Put_TableDansMat(Previ, MatSerie)
                ' Draws the forecast-extended series against its smoothed version.
                Put_TableDansMat(Liss, MatData)
                GraphCVS(MatSerie, MatData, NomVar & ": Séries Lissée et CVS", "Lissee_Et_CVS" & NomVar, "Corrigée des Variations Saisonnières", "Lissée")
            ElseIf GTyp = TypeGraphKro.SérieChrocoeff Then
                ' Only one series is drawn; the second matrix is passed as Nothing.
                Put_TableDansMat(CS, MatSerie)
                GraphCVS(MatSerie, Nothing, NomVar & ": Coefficients Saisonniers", "CS" & NomVar, "Coefficients saisonniers", "")

            ElseIf GTyp = TypeGraphKro.SérieAutoCorr Then
                Put_TableDansMat(AutoCorr, MatSerie)
                GraphCorr(MatSerie, NomVar & ": AutoCorrélations", "AutoCorrelations" & NomVar)
            ElseIf GTyp = TypeGraphKro.SériePACF Then
                Put_TableDansMat(PACF, MatSerie)
                GraphCorr(MatSerie, NomVar & ": AutoCorrélations Partielles (PACF)", "PACF" & NomVar)
            ElseIf GTyp = TypeGraphKro.SériePeriodogramme Then
                'Périodogramme
                GraphPeriodo(NomVar & ": Périodogramme", "Periodogramme" & NomVar)
            End If
        Catch ex As Exception
            ' Only the message is logged, and execution continues with the cleanup below.
            onInfolog(ex.Message)
        End Try

        ' Runs whether or not drawing failed.
        MatSerie.EcraseMat() : MatData.EcraseMat()
    End Sub

    ''' <summary>
    ''' Smallest value from row Tronq+1 onward; Tronq = 12 skips the first 12 rows. If no row
    ''' remains it returns Double.MaxValue.
    ''' </summary>
    Private Function Min_Vec(ByVal Vect As ClasseMatrice, ByVal Tronq As Integer) As Double
        Dim i As Integer
        Min_Vec = Double.MaxValue
        For i = 1 + Tronq To Vect.N
            If Vect.T(i, 1) < Min_Vec Then Min_Vec = Vect.T(i, 1)
        Next i
    End Function
    ''' <summary>
    ''' Largest value from row Tronq+1 onward; if no row remains it returns Double.MinValue.
    ''' </summary>
    Private Function Max_Vec(ByVal Vect As ClasseMatrice, ByVal Tronq As Integer) As Double
        Dim i As Integer : Max_Vec = Double.MinValue
        For i = 1 + Tronq To Vect.N
            If Vect.T(i, 1) > Max_Vec Then Max_Vec = Vect.T(i, 1)
        Next i
    End Function

    ''' <summary>
    ''' Protected raisers let derived code trigger the events through one place.
    ''' </summary>
    Protected Sub onCompile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        RaiseEvent Compile(Code, Silent, Forced)
    End Sub

    Protected Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
    End Sub

    Protected Sub onInfolog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    ''' <summary>
    ''' The only path to GraphProducted, and it stays silent when NOGRAPH was given.
    ''' </summary>
    Protected Sub onGraphProducted(ByVal GR As MyGraph)
        If mIsGraph Then RaiseEvent GraphProducted(GR)
    End Sub
End Class
