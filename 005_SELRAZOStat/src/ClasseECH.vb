' Builds a univariate sample, either from a numeric column of a table or by drawing from a named
' probability law, and turns it into statistics, output tables and graphs. SetProcOptions and
' SetProcDensiteOptions read a procedure's options into the fields, then fill the shared array U,
' which is 1-based and treated as sorted ascending once TriDouble has run. From U they derive the
' mean and variance, the empirical distribution Repart, the class densities Histo and, optionally,
' the kernel estimate Epanach. Repart and Histo are written to the RTa and HTa tables, and the
' graph methods read the same arrays. The plotting range mDeb/mFin is shared state that
' Histogramme, BoiteaMoustache, GraphRepart and SetMinMaxDensite each overwrite, so the order of
' graph calls changes the range a later graph starts from. Progress text and finished graphs leave
' through the InfoLog and GraphProducted events.
Imports System.Drawing
Imports Selrazo.Parseur.Fonctions.FonctionsDivers
Imports Selrazo.Graph
Imports Selrazo.Data
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.MyProc
Imports Selrazo.Utilities
Imports Selrazo.Stat.Fonctions.FonctionsStat
Imports Selrazo.Parseur
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas

Public Class ClasseECH
    ''' <summary>
    ''' Input table; assigning its Fichier through the Fichier property also resets mN to the
    ''' table's row count.
    ''' </summary>
    Private mTable As New MyTable
    ''' <summary>
    ''' HTa receives one row per histogram class from StockHisto, and RTa one row per sample point
    ''' from StockRepart.
    ''' </summary>
    Private HTa As New MyTable
    Private RTa As New MyTable
    Private mErreur As String
    ''' <summary>
    ''' All four arrays are sized 0..mN or 0..class count and used from index 1, so slot 0 stays
    ''' zero. Repart(0) = 0 serves as the step before the first point in GraphRepart, and Epanach(0)
    ''' = 0 drops the first kernel point in GraphNoyau.
    ''' </summary>
    Private U() As Double, Repart() As Double, Histo() As Double, Epanach() As Double
    Public mLoi As NomLoiProba = NomLoiProba.NORMALE
    Public mIsLoi As Boolean = False, mIsNoyau As Boolean = False
    ''' <summary>
    ''' Declared without a type, so both hold Object values; the LOI option fills them with defaults
    ''' 0 and 1 when P1 or P2 is absent.
    ''' </summary>
    Private mP1, mP2
    Public mIsParam As Boolean
    ''' <summary>
    ''' Sample size used by every loop over U. It is replaced by the table row count in table mode,
    ''' by TAILLE in generation mode, and forced to 10000 by SetProcDensiteOptions.
    ''' </summary>
    Private mN As Integer = 1000
    ''' <summary>
    ''' Number of equal-width classes, used only while mTClasses is Nothing.
    ''' </summary>
    Private mNbCl As Integer = 20
    Private mClassesHomogenes As Boolean = True
    ''' <summary>
    ''' Class boundaries from the CLASSES VALUES argument; Histogramme fills slot 0 with mDeb and
    ''' appends mFin as the last slot.
    ''' </summary>
    Private mTClasses() As Double
    Private mq025, mq975, mMoy, mVar As Double
    ''' <summary>
    ''' Both pairs start at 0, and the density graphs treat mDeb = mFin or mMinY = mMaxY as "range
    ''' not set yet" and compute one.
    ''' </summary>
    Private mDeb, mFin, mMinY, mMaxY As Double
    Private GrTyp As TypeGraphEchantillon
    Private mNoy As String = "Parabolique"
    ''' <summary>
    ''' Kernel bandwidth, computed in Noyau as mN ^ mCste.
    ''' </summary>
    Private mHi
    ''' <summary>
    ''' Index of the first sample point still inside the kernel window; it only moves forward while
    ''' Noyau walks the sorted sample.
    ''' </summary>
    Private mFenDeb As Integer
    ''' <summary>
    ''' Exponent for the bandwidth: with mN = 1000 and -0.2, the bandwidth is 1000 ^ -0.2 ≈ 0.251.
    ''' </summary>
    Private mCste As Double = -0.2
    Public mTitre As String = "Defaut"
    ''' <summary>
    ''' Drawing styles for the frame, background, curves, axis, bars and point markers. GRAPHOPTIONS
    ''' can replace them with named entries from the shared style collections.
    ''' </summary>
    Public BackCadre As New MyBackground("Cadre")
    Public BackGround As New MyBackground("ArrierePlan")
    Public BordCourbe1 As New MyBackground("Courbe")
    Public BordCourbe2 As New MyBackground("Href")
    Public BordAxe As New MyBackground("Axe")
    Public BackBarres As New MyBackground("Barres")
    Public BackPuce As New MyBackground("BouleRouge")
    Public TexteLabel As New MyTexte("etiquette")
    ''' <summary>
    ''' Cleared by the NOGRAPH option; while False, onGraphProducted does not raise GraphProducted,
    ''' but graph files are still saved.
    ''' </summary>
    Public mIsGraph As Boolean = True

    Public Sub New()
        ' Default targets for the histogram and distribution tables; the SORTIES HISTOGRAMME
        ' argument can redirect both.
        HTa.NouveauFichier = RenvoiFichier("TEMP.ECH_Histogramme", ".selrazo", False)
        RTa.NouveauFichier = RenvoiFichier("TEMP.ECH_Repartition", ".selrazo", False)
        mErreur = ""
    End Sub

    ''' <summary>
    ''' Parses a comma-separated list of class boundaries. Because the list is split on commas, each
    ''' value must use a point as its decimal mark: "1.5,3" gives boundaries 1.5 and 3.
    ''' </summary>
    Public WriteOnly Property Classes() As String
        Set(ByVal Valeurs As String)
            ' An empty string skips parsing and falls through to L0, so it records the same error
            ' as a non-numeric value.
            If Valeurs <> "" Then
                ' Any failure while converting a value to Double jumps to L0 and sets mErreur
                ' instead of raising.
                On Error GoTo L0
                Dim T() As String
                Dim I As Integer
                T = Split(Valeurs, ",")
                ' For n values the array gets indices 0 to n. The values go into 1..n, and
                ' slot 0 is left for Histogramme to fill with mDeb.
                ReDim mTClasses(UBound(T) + 1)
                For I = 0 To T.Length - 1
                    ' The point is swapped for a comma before the implicit string-to-Double
                    ' conversion, which follows the current culture's decimal separator.
                    mTClasses(I + 1) = Replace(T(I), ".", ",")
                Next
                Exit Property
            End If
L0:
            mErreur = "Erreur: Les Classes doivent être numériques séparés par des ,"
        End Set
    End Property
    ''' <summary>
    ''' Callers check this after setting Fichier and reset it to "" once the message has been
    ''' logged, so an old error does not stop the next run.
    ''' </summary>
    Public Property Erreur() As String
        Get
            Erreur = mErreur
        End Get
        Set(ByVal Value As String)
            mErreur = Value
        End Set
    End Property
    Public Property FichierHisto() As String
        Get
            Return HTa.Fichier
        End Get
        Set(ByVal Value As String)
            HTa.Fichier = Value
        End Set
    End Property
    Public Property FichierRepart() As String
        Get
            FichierRepart = RTa.Fichier
        End Get
        Set(ByVal Value As String)
            RTa.Fichier = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting the file opens it into mTable and takes its row count as the sample size.
    ''' </summary>
    Public Property Fichier() As String
        Get
            Return mTable.Fichier
        End Get
        Set(ByVal Value As String)
            mTable.Fichier = Value
            mN = mTable.N
            ' A table of 0 or 1 rows only records an error here; SetProcOptions checks Erreur
            ' right after this assignment and stops the run.
            If mN <= 1 Then
                mErreur = "Erreur: L'échantillon est de taille inférieure où égal à 1"
                Exit Property
            End If
        End Set
    End Property
    Public Property TypeNoyau() As String
        Get
            Return mNoy
        End Get
        Set(ByVal Value As String)
            mNoy = Value
        End Set
    End Property
    Public Property ConstanteLissage() As Double
        Get
            Return mCste
        End Get
        Set(ByVal Value As Double)
            mCste = Value
        End Set
    End Property
    Public Property Param1() As Double
        Get
            Param1 = mP1
        End Get
        Set(ByVal Value As Double)
            ' Setting P1 this way counts as giving parameters, which lets GraphHisto and
            ' GraphRepart draw the theoretical curve over the sample.
            mIsParam = True
            mP1 = Value
        End Set
    End Property
    Public Property Param2() As Double
        Get
            Param2 = mP2
        End Get
        Set(ByVal Value As Double)
            mP2 = Value
        End Set
    End Property
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    ''' <summary>
    ''' InfoLog carries every log line, and GraphProducted hands each finished graph to the listener
    ''' unless NOGRAPH was given.
    ''' </summary>
    Public Event InfoLog(ByVal Info As String)
    Public Event GraphProducted(ByVal GR As MyGraph)
    ''' <summary>
    ''' Runs the DENSITE procedure: it draws a large sample from the named law only to get its mean,
    ''' then draws the theoretical density and/or distribution curve. It needs both LOI and SORTIES;
    ''' MINMAX can fix the axis ranges.
    ''' </summary>
    Public Sub SetProcDensiteOptions(ByVal P As MyProc)
        Dim Os As Object, Chaine As String
        Dim X As New MyTable, Y As String, It As Object, Graph As TypeGraphEchantillon
        Dim T0 As DateTime, T1 As DateTime, Duree As TimeSpan
        Dim Leg, L, M, S, G, V As MyOption

        Chaine = ""
        Y = ""
        L = P.Item("LOI")
        M = P.Item("MINMAX")
        S = P.Item("SORTIES")
        G = P.Item("GRAPHOPTIONS")
        ' NOGRAPH only has to be present; its value is not read.
        mIsGraph = Not (P.Item("NOGRAPH").IsInit)
        If G.IsInit Then
            ' Each GRAPHOPTIONS argument names a style in a shared collection, and the string
            ' shown is the name used when the argument is absent.
            BackCadre = MyBackgrounds.Instance.Item(G.Args("CADRE").GetString("Cadre"))
            BackGround = MyBackgrounds.Instance.Item(G.Args("ARRIEREPLAN").GetString("ArrierePlan"))
            BackBarres = MyBackgrounds.Instance.Item(G.Args("BARRES").GetString("Barres"))
            BackPuce = MyBackgrounds.Instance.Item(G.Args("PUCES").GetString("BouleRouge"))
            BordCourbe1.Bord = MyBords.Instance.Item(G.Args("BORD1").GetString("Courbe"))
            BordCourbe2.Bord = MyBords.Instance.Item(G.Args("BORD2").GetString("Axe"))
            TexteLabel = MyTextes.Instance.Item(G.Args("LABELS").GetString("etiquette"))
        End If
        If L.IsInit And S.IsInit Then
            mIsLoi = L.Args("NOM").IsInit
            If mIsLoi = True Then
                Try
                    ' The law name is matched case-insensitively against NomLoiProba; an unknown
                    ' name falls back to NORMALE without any message.
                    mLoi = CType([Enum].Parse(GetType(NomLoiProba), L.Args("NOM").GetString("NORMALE"), True), NomLoiProba)
                Catch ex As Exception
                    mLoi = NomLoiProba.NORMALE
                End Try
                ' mIsParam only records whether P1 was written; P1 defaults to 0 and P2 to 1.
                mIsParam = L.Args("P1").IsInit
                mP1 = L.Args("P1").GetNumber(0)
                mP2 = L.Args("P2").GetNumber(1)
                mN = L.Args("TAILLE").GetInteger(mN)
                mCste = L.Args("CONSTANTELISSAGE").GetNumber(mCste)
            Else
                ' Without NOM no law can be drawn, so the procedure is aborted with an exception
                ' rather than a log line.
                Throw New InvalidCastException("ERREUR:" & vbTab & "Vous devez initialiser l'argument NOM pour l'option LOI.")
            End If
            T0 = System.DateTime.Now
            RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc DENSITE, " & T0.ToLongDateString & " " & T0.ToLongTimeString)
            RaiseEvent InfoLog("")
            If Erreur <> "" Then
                onInfolog(Erreur)
                Erreur = ""
                Exit Sub
            End If
            ' MINMAX is read before generation, so any range it sets survives, because
            ' GenereLoi(False) does not touch mDeb, mFin, mMinY or mMaxY.
            If M.IsInit Then
                GestionMinMax(M)
            End If
            ' Overrides any TAILLE read above; 10000 draws give a stable sample mean for the
            ' density graph's vertical axis.
            mN = 10000
            ' False skips the distribution table, the histogram and the kernel, because only U,
            ' mMoy and mVar are needed here.
            GenereLoi(False)
            GestionSORTIESDENSITE(S)
            Duree = System.DateTime.Now.Subtract(T0)
            onInfolog("")
            onInfolog("NOTE:" & vbTab & "Fin de la procédure DENSITE, le traitement a pris : " & _
                Fonctions.FonctionsStat.FormatIntervalTemps(Duree))
        Else
            onInfolog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure DENSITE, vous devez initialiser les options LOI et SORTIES")
        End If
    End Sub

    ''' <summary>
    ''' Runs the ECHANTILLON procedure in one of two modes. TABLE plus LOI reads the sample from a
    ''' numeric column of a table. LOI alone, with GENERE, simulates the sample from the named law.
    ''' Both modes end by producing the requested graphs, closing the tables and deleting the ECH_
    ''' temporary files.
    ''' </summary>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim Os As Object, Chaine As String
        Dim X As New MyTable, Y As String, It As Object, Graph As TypeGraphEchantillon
        Dim T0 As DateTime, T1 As DateTime, Duree As TimeSpan
        Dim Leg, L, C, S, G As MyOption

        Chaine = ""
        Y = ""
        Leg = P.Item("TABLE")
        L = P.Item("LOI")
        C = P.Item("CLASSES")
        G = P.Item("GRAPHOPTIONS")
        mIsGraph = Not (P.Item("NOGRAPH").IsInit)
        If G.IsInit Then
            BackCadre = MyBackgrounds.Instance.Item(G.Args("CADRE").GetString("Cadre"))
            BackGround = MyBackgrounds.Instance.Item(G.Args("ARRIEREPLAN").GetString("ArrierePlan"))
            BackBarres = MyBackgrounds.Instance.Item(G.Args("BARRES").GetString("Barres"))
            BackPuce = MyBackgrounds.Instance.Item(G.Args("PUCES").GetString("BouleRouge"))
            BordCourbe1.Bord = MyBords.Instance.Item(G.Args("BORD1").GetString("Courbe"))
            BordCourbe2.Bord = MyBords.Instance.Item(G.Args("BORD2").GetString("Axe"))
            TexteLabel = MyTextes.Instance.Item(G.Args("LABELS").GetString("etiquette"))
        End If
        If Leg.IsInit And L.IsInit Then
            ' FICHIER names the table and VAR the analysed column; both must be present before
            ' anything is opened.
            If Not (Leg.Args("FICHIER").IsInit And Leg.Args("VAR").IsInit) Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "L'option table doit être utilisée avec les arguments FICHIER et VAR.")
            End If
            X.Fichier = RenvoiFichier(Leg.Args("FICHIER").GetString(""), ".selrazo", False)
            ' A row count of 0 is treated as a missing table.
            If X.N = 0 Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & Leg.Args("FICHIER").GetString("") & " n'existe pas")
            End If

            ' IsVarInTab puts a message into Y when the variable is not found, so any non-empty Y
            ' means the column is absent.
            X.IsVarInTab(Leg.Args("VAR").GetString(""), Y)
            If Y <> "" Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & Leg.Args("VAR").GetString("") & " n'appartient pas à la table " & Leg.Args("FICHIER").GetString(""))
            End If
            Dim V As MyVariable = X.VariablesAttributs.Variable(Leg.Args("VAR").GetString(""))
            If Not (MyVariable.IsTypeNumeric(V.mType)) Then
                Throw New InvalidCastException("ERREUR :" & vbTab & "La variable " & Leg.Args("VAR").GetString("") & " n'est pas de type numérique.")
            End If
            mIsLoi = L.Args("NOM").IsInit
            ' Only the presence of NOYAU is read; the kernel type comes from the TypeNoyau
            ' property, which defaults to "Parabolique".
            mIsNoyau = L.Args("NOYAU").IsInit
            If mIsLoi = True Then
                Try
                    mLoi = CType([Enum].Parse(GetType(NomLoiProba), L.Args("NOM").GetString("NORMALE"), True), NomLoiProba)
                Catch ex As Exception
                    mLoi = NomLoiProba.NORMALE
                End Try
                mIsParam = L.Args("P1").IsInit
                mP1 = L.Args("P1").GetNumber(0)
                mP2 = L.Args("P2").GetNumber(1)
                mN = L.Args("TAILLE").GetInteger(mN)
                mCste = L.Args("CONSTANTELISSAGE").GetNumber(mCste)
            End If
            ' Histogramme, StockHisto and GraphHisto branch on whether mTClasses is Nothing, so
            ' once VALUES has filled it, the explicit boundaries are used even when N is also
            ' given.
            If C.IsInit Then
                If C.Args("VALUES").IsInit Then
                    Classes = C.Args("VALUES").GetString("")
                    mClassesHomogenes = False
                End If

                If C.Args("N").IsInit Then
                    mClassesHomogenes = True
                    mNbCl = C.Args("N").GetInteger(10)
                End If

            End If

            T0 = System.DateTime.Now
            RaiseEvent InfoLog("NOTE:" & vbTab & "Début de la Proc ECHANTILLON, " & T0.ToLongDateString & " " & T0.ToLongTimeString)
            RaiseEvent InfoLog("")
            onInfolog("NOTE:" & vbTab & "Table : " & Leg.Args("FICHIER").GetString(""))
            onInfolog("NOTE:" & vbTab & "Variables de l'analyse " & Leg.Args("VAR").GetString(""))
            onInfolog("NOTE:" & vbTab & "Le nombre d'observation est : n= " & Format(X.N, ""))
            ' Reopening the table here resets mN to its row count, so in table mode this count
            ' replaces any TAILLE read from LOI.
            Fichier = X.Fichier
            If Erreur <> "" Then
                onInfolog(Erreur)
                Erreur = ""
                Exit Sub
            End If
            ' Both table names change only when HISTOGRAMME is given; REPARTITION falls back to
            ' the current RTa file when it is absent.
            If P.Item("SORTIES").IsInit Then
                If P.Item("SORTIES").Args("HISTOGRAMME").IsInit Then
                    FichierHisto = RenvoiFichier(P.Item("SORTIES").Args("HISTOGRAMME").GetString(HTa.Fichier), ".selrazo", False)
                    FichierRepart = RenvoiFichier(P.Item("SORTIES").Args("REPARTITION").GetString(RTa.Fichier), ".selrazo", False)
                End If
            End If
            ' Fills U from the column and builds the moments, the distribution, the histogram and,
            ' when asked, the kernel estimate; the graphs below depend on all of these.
            TraiteloiFichier(Leg.Args("VAR").GetString(""))
            If P.Item("SORTIES").IsInit Then GestionSORTIES(P.Item("SORTIES"))
            ' Tables are closed before the temporary files are deleted, so the deletions below are
            ' not blocked by open files.
            FermeECH()

            ' ChDir changes the process's current directory and does not restore it. Dir with a
            ' pattern returns the first match, Dir() with no argument returns the next one, and ""
            ' ends the loop.
            ChDir(Selrazo.Config.Déclarations.RepTemp)
            Y = Dir("ECH_*.*")
            While Not (Y = "")
                Kill(IO.Path.Combine(Selrazo.Config.Déclarations.RepTemp, Y))
                Y = Dir()
            End While
            Duree = System.DateTime.Now.Subtract(T0)
            onInfolog("")
            onInfolog("NOTE:" & vbTab & "Fin de la procédure ECHANTILLON, le traitement a pris : " & _
                Fonctions.FonctionsStat.FormatIntervalTemps(Duree))
        ElseIf L.IsInit Then
            If Not (L.Args("GENERE").IsInit) Then
                Throw New InvalidCastException("ERREUR:" & vbTab & "L'option LOI doit être utilisée avec l'argument GENERE si l'option TABLE n'est pas initialisée.")
            End If
            mIsLoi = L.Args("NOM").IsInit
            mIsNoyau = L.Args("NOYAU").IsInit
            If mIsLoi = True Then
                Try
                    mLoi = CType([Enum].Parse(GetType(NomLoiProba), L.Args("NOM").GetString("NORMALE"), True), NomLoiProba)
                Catch ex As Exception
                    mLoi = NomLoiProba.NORMALE
                End Try
                mIsParam = L.Args("P1").IsInit
                mP1 = L.Args("P1").GetNumber(0)
                mP2 = L.Args("P2").GetNumber(1)
                mN = L.Args("TAILLE").GetInteger(mN)
                mCste = L.Args("CONSTANTELISSAGE").GetNumber(mCste)
            End If
            If C.IsInit Then
                If C.Args("VALUES").IsInit Then
                    Classes = C.Args("VALUES").GetString("")
                    mClassesHomogenes = False
                End If

                If C.Args("N").IsInit Then
                    mClassesHomogenes = True
                    mNbCl = C.Args("N").GetInteger(10)
                End If

            End If

            T0 = System.DateTime.Now
            If P.Item("SORTIES").IsInit Then
                If P.Item("SORTIES").Args("HISTOGRAMME").IsInit Then
                    FichierHisto = RenvoiFichier(P.Item("SORTIES").Args("HISTOGRAMME").GetString(HTa.Fichier), ".selrazo", False)
                    FichierRepart = RenvoiFichier(P.Item("SORTIES").Args("REPARTITION").GetString(RTa.Fichier), ".selrazo", False)
                End If
            End If

            ' True builds the distribution, histogram and kernel from the simulated sample, just
            ' as TraiteloiFichier does for table data.
            GenereLoi(True)
            If P.Item("SORTIES").IsInit Then GestionSORTIES(P.Item("SORTIES"))
            FermeECH()

            ChDir(Selrazo.Config.Déclarations.RepTemp)
            Dim zz As String
            zz = Dir("ECH_*.*")
            While Not (zz = "")
                Kill(IO.Path.Combine(Selrazo.Config.Déclarations.RepTemp, zz))
                zz = Dir()
            End While
            Duree = System.DateTime.Now.Subtract(T0)
            onInfolog("")
            onInfolog("NOTE:" & vbTab & "Fin de la procédure ECHANTILLON, le traitement a pris : " & _
                Fonctions.FonctionsStat.FormatIntervalTemps(Duree))
        Else
            ' Reached when TABLE is given without LOI, or when neither option is given.
            onInfolog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la procédure ECHANTILLON, vous devez initialiser les options TABLE et LOI ou LOI")
        End If

    End Sub
    ''' <summary>
    ''' Each argument requests one graph independently. With law NORMALE and no value given, the
    ''' histogram is saved as "TEMP.ECH_Histo_NORMALE".
    ''' </summary>
    Private Sub GestionSORTIES(ByVal Op As MyOption)
        If Op.Args("GRAPHHISTO").IsInit Then VBGraph(Op.Args("GRAPHHISTO").GetString("TEMP.ECH_Histo_" & mLoi.ToString), Selrazo.Stat.TypeGraphEchantillon.Histogramme)
        If Op.Args("GRAPHREPART").IsInit Then VBGraph(Op.Args("GRAPHREPART").GetString("TEMP.ECH_Repart_" & mLoi.ToString), Selrazo.Stat.TypeGraphEchantillon.Fonction_De_Répartition)
        If Op.Args("BOXPLOT").IsInit Then VBGraph(Op.Args("BOXPLOT").GetString("TEMP.ECH_BoxPlot_" & mLoi.ToString), Selrazo.Stat.TypeGraphEchantillon.Boite_a_Moustaches)
    End Sub

    ''' <summary>
    ''' DENSITE draws the theoretical density and REPARTITION the theoretical distribution curve;
    ''' each is saved under the given name or a default built from the law name.
    ''' </summary>
    Private Sub GestionSORTIESDENSITE(ByVal Op As MyOption)
        If Op.Args("DENSITE").IsInit Then GraphDensite(Op.Args("DENSITE").GetString("TEMP.DENSITE_" & mLoi.ToString))
        If Op.Args("REPARTITION").IsInit Then GraphRepartition(Op.Args("REPARTITION").GetString("TEMP.REPART_" & mLoi.ToString))
    End Sub

    Private Sub GestionMinMax(ByVal Op As MyOption)

        ' An absent argument keeps the current value, so a partial MINMAX only moves the bounds it
        ' names.
        mDeb = Op.Args("XMIN").GetNumber(mDeb)
        mFin = Op.Args("XMAX").GetNumber(mFin)
        mMinY = Op.Args("YMIN").GetNumber(mMinY)
        mMaxY = Op.Args("YMAX").GetNumber(mMaxY)

    End Sub


    ''' <summary>
    ''' Each table is closed only if the object exists.
    ''' </summary>
    Public Sub FermeECH()
        If Not (mTable Is Nothing) Then mTable.CloseTable()
        If Not (HTa Is Nothing) Then HTa.CloseTable()
        If Not (RTa Is Nothing) Then RTa.CloseTable()

    End Sub

    ''' <summary>
    ''' Loads column Var of mTable into U(1..mN), then sorts it and derives the statistics in the
    ''' order the later steps need. Histogramme uses mMoy and mVar to clip its range, and the graphs
    ''' use all the resulting arrays.
    ''' </summary>
    Public Sub TraiteloiFichier(ByVal Var As String)
        Dim I As Integer
        Dim Ch() As String, K As Integer, IC As String

        ReDim U(mN)
        K = mTable.VariablesAttributs.IndiceVariable(Var)
        For I = 1 To mTable.N
            Ch = mTable.RecupLigneTexte(I)
            IC = Ch(K)
            ' Cells stored with a decimal point are converted to the comma form before IsNumeric
            ' and the Double conversion.
            IC = IC.Replace(".", ",")
            ' A blank or non-numeric cell stops the whole run; no rows are skipped.
            If IsNumeric(IC) Then
                U(I) = IC
            Else
                Throw New InvalidCastException("ERREUR :" & vbTab & "La variable " & Var & " contient des données manquantes.")
            End If
        Next
        mTable.CloseTable()
        ' Every step that follows reads U(1) as the minimum and U(mN) as the maximum and walks U
        ' in ascending order.
        TriDouble(U)

        mMoy = Moyenne()
        mVar = Variance()
        RepartitionEchantillon()
        Histogramme()
        If Me.mIsNoyau Then Noyau()
    End Sub


    ''' <summary>
    ''' Fills U(1..mN) with draws from law mLoi, using mP1 and mP2 as parameters where the law needs
    ''' them, then sorts U and computes the mean and variance. UNIF, GUMBEL and CAUCHY are drawn
    ''' without parameters, and a law with no case here leaves its values at 0.
    ''' </summary>
    Public Sub GenereLoi(ByVal IsEchantillon As Boolean)
        Dim I As Long

        ReDim U(mN)
        For I = 1 To mN
            Select Case mLoi
                Case NomLoiProba.UNIF
                    U(I) = RanUni()
                Case NomLoiProba.NORMALE
                    U(I) = RanNor(mP1, mP2)
                Case NomLoiProba.T
                    U(I) = RanT(mP1)
                Case NomLoiProba.F
                    U(I) = RanF(mP1, mP2)
                Case NomLoiProba.KHI2
                    U(I) = RanKhi2(mP1)
                Case NomLoiProba.EXPO
                    U(I) = RanExpo(mP1)
                Case NomLoiProba.LOGNORMALE
                    U(I) = RanLogNor(mP1, mP2)
                Case NomLoiProba.WEIBULL
                    U(I) = RanWeibull(mP1)
                Case NomLoiProba.GUMBEL
                    U(I) = RanGumbel()
                Case NomLoiProba.BETA1
                    U(I) = RanBeta1(mP1, mP2)
                Case NomLoiProba.BETA2
                    U(I) = RanBeta2(mP1, mP2)
                Case NomLoiProba.GAMMA
                    U(I) = RanGamma(mP1)
                Case NomLoiProba.CAUCHY
                    U(I) = RanCauchy()
                Case NomLoiProba.UNID
                    U(I) = RanUnid(mP1)
                Case NomLoiProba.BERNOUILLI
                    U(I) = RanBernouilli(mP1)
                Case NomLoiProba.BINOMIALE
                    U(I) = RanBinom(mP1, mP2)
            End Select

        Next
        TriDouble(U)
        mMoy = Moyenne()
        mVar = Variance()
        ' DENSITE only needs the moments, so it passes False and skips the tables and the kernel
        ' estimate.
        If IsEchantillon Then
            RepartitionEchantillon()
            Histogramme()
            If Me.mIsNoyau Then Noyau()
        End If
    End Sub
    ''' <summary>
    ''' These three public wrappers rebuild one result from the current U after fields such as
    ''' mNbCl, mCste or mNoy have changed.
    ''' </summary>
    Public Sub RefaitRepart()
        RepartitionEchantillon()
    End Sub
    Public Sub RefaitHist()
        Histogramme()
    End Sub
    Public Sub RefaitNoyau()
        If Me.mIsNoyau Then Noyau()
    End Sub
    ''' <summary>
    ''' Builds the empirical distribution by adding 1/mN per sorted point, so Repart(I) ≈ I/mN. With
    ''' mN = 4 it gives 0.25, 0.5, 0.75, 1.0. Equal values are not merged, so each duplicate gets
    ''' its own step.
    ''' </summary>
    Private Sub RepartitionEchantillon()
        Dim I As Integer

        ReDim Repart(mN)
        Repart(1) = 1 / mN
        For I = 2 To mN
            Repart(I) = Repart(I - 1) + 1 / mN
        Next
        StockRepart()
    End Sub
    ''' <summary>
    ''' Writes one row per sample point, holding the sorted value X and its cumulative share
    ''' REPARTITION, into RTa. RempliFin completes the table after the last row.
    ''' </summary>
    Private Sub StockRepart()

        Dim I As Integer
        Dim X As New MyVariables, VX As New MyVariable, VRe As New MyVariable
        VX.Nom = "X"
        VX.mType = MyVariable.TypeDeVariable.Numeric
        VX.mFormat = "0.000"
        VRe.Nom = "REPARTITION"
        VRe.mType = MyVariable.TypeDeVariable.Numeric
        VRe.mFormat = "0.000"
        X.Add(VX)
        X.Add(VRe)
        RTa.InitTab(X)
        For I = 1 To mN
            X.Item(0).Valeur = U(I).ToString
            X.Item(1).Valeur = Repart(I).ToString
            RTa.RempliTab(X, True)
        Next
        RTa.RempliFin()
    End Sub

    ''' <summary>
    ''' Writes one row per histogram class into HTa, holding the class's lower and upper bounds, its
    ''' density and the sample size. It must run after Histogramme, which sets Histo, mDeb, mFin and
    ''' the extended mTClasses.
    ''' </summary>
    Private Sub StockHisto()
        Dim I, J As Integer, Pas As Double
        Dim X As New MyVariables, VX As New MyVariable, VRe As New MyVariable, _
            VXS As New MyVariable, VN As New MyVariable
        VX.SetParams("CLASSEMIN", "N", "0.000")
        VXS.SetParams("CLASSEMAX", "N", "0.000")
        VRe.SetParams("HISTO", "N", "0.000")
        VN.SetParams("N", "N", "0")
        X.Add(VX)
        X.Add(VXS)
        X.Add(VRe)
        X.Add(VN)
        HTa.InitTab(X)
        ' The variables are read back from the collection after InitTab, so the Valeur assignments
        ' below land on the entries that RempliTab reads from X.
        VX = X.Item(0)
        VXS = X.Item(1)
        VRe = X.Item(2)
        VN = X.Item(3)
        If mTClasses Is Nothing Then
            ' Equal-width classes start at mDeb. With mDeb = 0, mFin = 10 and mNbCl = 5, Pas = 2
            ' and the rows are [0,2], [2,4], …, [8,10].
            Pas = (mFin - mDeb) / mNbCl
            Dim Bino As Double = mDeb + Pas
            I = 1

            For J = 1 To UBound(Histo)
                VX.Valeur = CStr(Bino - Pas)
                VXS.Valeur = Bino.ToString
                VRe.Valeur = Histo(J).ToString
                VN.Valeur = mN.ToString
                HTa.RempliTab(X, True)
                Bino = Bino + Pas
            Next
        Else
            For J = 1 To UBound(Histo)
                ' Consecutive boundaries give each class's ends, with slot 0 = mDeb and the last
                ' slot = mFin as set by Histogramme.
                VX.Valeur = mTClasses(J - 1).ToString
                VXS.Valeur = mTClasses(J).ToString
                VRe.Valeur = Histo(J).ToString
                VN.Valeur = mN.ToString
                HTa.RempliTab(X, True)
            Next
        End If
        HTa.RempliFin()

    End Sub
    ''' <summary>
    ''' Chooses the range [mDeb, mFin] and fills Histo with densities, meaning the count share
    ''' divided by the class width, in one pass over the sorted sample. The range starts at the
    ''' sample's min and max and is clipped to mean ± 3 standard deviations. With mean 10 and
    ''' variance 4, it is at most [4, 16].
    ''' </summary>
    Private Sub Histogramme()
        Dim I, J As Integer, Hi, Bino As Double

        mDeb = U(1)
        If U(1) < mMoy - 3 * Math.Sqrt(mVar) Then mDeb = mMoy - 3 * Math.Sqrt(mVar)
        mFin = U(mN)
        If U(mN) > mMoy + 3 * Math.Sqrt(mVar) Then mFin = mMoy + 3 * Math.Sqrt(mVar)

        ' For law F the upper end becomes four times the median: the median plus three times the
        ' median.
        If mLoi = Selrazo.Stat.NomLoiProba.F Then mFin = Quartile(U, 0.5) + 3 * Quartile(U, 0.5)
        ' For T and NORMALE each end is pulled further in to 3 times the distance between the
        ' median and the matching quartile. With median 10 and Q1 = 8.65, the low end is at least
        ' 10 − 3 × 1.35 = 5.95.
        If mLoi = Selrazo.Stat.NomLoiProba.T Or mLoi = Selrazo.Stat.NomLoiProba.NORMALE Then
            If mDeb < mMoy - 3 * (Quartile(U, 0.5) - Quartile(U, 0.25)) Then mDeb = mMoy - 3 * (Quartile(U, 0.5) - Quartile(U, 0.25))
            If mFin > mMoy + 3 * (Quartile(U, 0.75) - Quartile(U, 0.5)) Then mFin = mMoy + 3 * (Quartile(U, 0.75) - Quartile(U, 0.5))

        End If

        If mTClasses Is Nothing Then
            ReDim Histo(mNbCl)
            ' Hi is the common class width, and Bino is the upper edge of the current class I.
            Hi = (mFin - mDeb) / mNbCl
            Bino = mDeb + Hi
            I = 1

            For J = 1 To mN
                If U(J) < Bino Then
                    ' Each value adds 1/(mN × Hi), so bar heights are densities. With mN = 100 and
                    ' Hi = 0.5, each value adds 0.02. Values below mDeb are also counted in class
                    ' 1 here.
                    Histo(I) = Histo(I) + 1 / (mN * Hi)
                ElseIf I < mNbCl Then
                    I = I + 1
                    Bino = Bino + Hi
                    Histo(I) = Histo(I) + 1 / (mN * Hi)
                ElseIf I = mNbCl And U(J) >= mFin Then
                    Histo(I) = Histo(I) + 1 / (mN * Hi)
                    If mDeb > U(1) Then
                        Histo(1) = 0
                    End If
                    Exit For
                End If

            Next
        Else
            ' The boundary array grows by one slot to hold mFin, and slot 0 gets mDeb. This gives
            ' one class per pair of neighbouring boundaries.
            ReDim Preserve Me.mTClasses(UBound(mTClasses) + 1)
            mTClasses(UBound(mTClasses)) = mFin
            mTClasses(0) = mDeb
            ReDim Histo(UBound(mTClasses))
            Bino = mTClasses(1)
            ' Widths differ per class, so each value adds 1/(mN × width of its own class). With
            ' boundaries 0, 2, 5, 10 and mN = 10, a value in class 2 adds 1/30.
            Hi = mTClasses(1) - mTClasses(0)
            I = 1

            For J = 1 To mN
                If U(J) < Bino Then
                    Histo(I) = Histo(I) + 1 / (mN * Hi)
                ElseIf I < UBound(mTClasses) Then
                    I = I + 1
                    Bino = mTClasses(I)
                    Hi = mTClasses(I) - mTClasses(I - 1)
                    Histo(I) = Histo(I) + 1 / (mN * Hi)
                ElseIf I = UBound(mTClasses) And U(J) >= mFin Then
                    ' All values from J to mN are added to the last class at once. With mN = 10
                    ' and J = 8, that is 3 values, or 3/(10 × Hi).
                    Histo(I) = Histo(I) + (mN - J + 1) / (mN * Hi)
                    If mDeb > U(1) Then
                        Histo(1) = 0
                    End If
                    Exit For
                End If
            Next
        End If
        StockHisto()
    End Sub
    ''' <summary>
    ''' Kernel density estimate at each sorted sample point: Epanach(I) = Σ K((U(I) − U(J))/h) / (mN
    ''' × h), with h = mN ^ mCste. The sum is cut short where the kernel becomes negligible, which
    ''' depends on U being sorted.
    ''' </summary>
    Private Sub Noyau()
        Dim Bino As Double, I, J As Integer, ui As Double
        ReDim Epanach(mN)
        mFenDeb = 1
        mHi = mN ^ mCste
        Select Case mNoy
            Case "Gaussien"
                For I = 1 To mN
                    Bino = U(I)
                    For J = 1 To mN
                        ui = (Bino - U(J)) / mHi
                        Epanach(I) = Epanach(I) + FK(ui)
                        If Math.Exp(-ui ^ 2 / 2) < 0.005 And J > I Then
                            Exit For
                        End If
                    Next
                    Epanach(I) = Epanach(I) / (mN * mHi)
                    If I < mN Then
                        While Math.Exp(-((U(I + 1) - U(mFenDeb)) / mHi) ^ 2 / 2) < 0.0001
                            mFenDeb = mFenDeb + 1
                        End While
                    End If
                Next
            Case "Parabolique"

                For I = 1 To mN
                    Bino = U(I)
                    ' The parabolic kernel is zero outside |u| < √5. Points before mFenDeb are
                    ' already farther than √5·h to the left, and the first point beyond √5·h ends
                    ' the sum, since U is ascending.
                    For J = mFenDeb To mN
                        ui = (Bino - U(J)) / mHi
                        Epanach(I) = Epanach(I) + FK(ui)
                        If Math.Abs(ui) > Math.Sqrt(5) Then Exit For
                    Next

                    Epanach(I) = Epanach(I) / (mN * mHi)
                    If I < mN Then
                        ' The window start moves forward until the next point U(I+1) is within
                        ' √5·h of it. The loop stops at the latest when mFenDeb reaches I+1, where
                        ' the distance is 0.
                        While (Math.Abs((U(I + 1) - U(mFenDeb)) / mHi) > Math.Sqrt(5))
                            mFenDeb = mFenDeb + 1
                        End While
                    End If
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Kernel weight for a scaled distance ui. "Parabolique" is 3/(4√5)·(1 − u²/5) on |u| &lt; √5,
    ''' which integrates to 1, and "Gaussien" is the standard normal density. Any other kernel name
    ''' gives 0.
    ''' </summary>
    Private Function FK(ByVal ui As Double) As Double
        FK = 0
        If mNoy = "Parabolique" Then
            If Math.Abs(ui) < Math.Sqrt(5) Then FK = 3 / (4 * Math.Sqrt(5)) * (1 - (ui ^ 2) / 5)
        End If
        If mNoy = "Gaussien" Then FK = 1 / Math.Sqrt(2 * Math.PI) * Math.Exp(-(ui ^ 2) / 2)
    End Function

    ''' <summary>
    ''' Theoretical density of the current law at xi, with the current parameters.
    ''' </summary>
    Private Function fx(ByVal xi) As Double
        fx = FonctionsDensité(xi, mLoi, mP1, mP2)
    End Function
    ''' <summary>
    ''' Theoretical distribution function of the current law at xi. NORMALE and T use symmetry for
    ''' the lower half: with mean 0, F(−1) = 1 − ProbN(1). Laws without a case here, such as GAMMA
    ''' or BINOMIALE, return 0.
    ''' </summary>
    Private Function Fy(ByVal xi) As Double
        Select Case mLoi
            Case Selrazo.Stat.NomLoiProba.BETA1, Selrazo.Stat.NomLoiProba.BETA2, NomLoiProba.EXPO, NomLoiProba.WEIBULL, NomLoiProba.GUMBEL, NomLoiProba.UNIF, NomLoiProba.CAUCHY
                Fy = FonctionsDeRépart(xi, mLoi, mP1, mP2)
            Case NomLoiProba.NORMALE
                If xi >= Val(mP1) Then
                    Fy = ProbN(xi, mP1, mP2)
                Else
                    Fy = 1 - ProbN(2 * mP1 - xi, mP1, mP2)
                End If
            Case NomLoiProba.F
                Fy = ProbF(xi, mP1, mP2)
            Case NomLoiProba.T
                If xi >= 0 Then
                    Fy = ProbT(xi, mP1)
                Else
                    Fy = 1 - ProbT(-xi, mP1)
                End If
            Case NomLoiProba.KHI2
                Fy = ProbKhi2(xi, mP1)

        End Select
    End Function

    ''' <summary>
    ''' Records the graph type and dispatches to the matching builder; an unknown type produces
    ''' nothing.
    ''' </summary>
    Public Sub VBGraph(ByVal Fichier As String, ByVal GTyp As TypeGraphEchantillon)
        GrTyp = GTyp
        If GTyp = Selrazo.Stat.TypeGraphEchantillon.Fonction_De_Répartition Then
            GraphRepart(Fichier)
        ElseIf GTyp = Selrazo.Stat.TypeGraphEchantillon.Boite_a_Moustaches Then
            BoiteaMoustache(Fichier)
        ElseIf GTyp = Selrazo.Stat.TypeGraphEchantillon.Histogramme Then
            GraphHisto(Fichier)
        End If
    End Sub

    ''' <summary>
    ''' Theoretical distribution curve of the law on a fixed y range of −0.1 to 1.1. Without a
    ''' MINMAX range it takes the law's default range, and a law with no default leaves mDeb = mFin,
    ''' so no graph is made.
    ''' </summary>
    Private Sub GraphRepartition(ByVal Fichier As String)
        Dim X As New MyGraph, TitGr As MyLabelTitre, Cadr As MyCadre
        X.Clear()
        Cadr = X.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        If mDeb = mFin Then SetMinMaxDensite()
        If mDeb <> mFin Then
            X.InitMinMax(mDeb, -0.1, mFin, 1.1)
            X.Axes(0, 0)
            TitGr = New MyLabelTitre(mTitre)
            TitGr.Texte.MacroTexte = "Répartition: Loi " & mLoi.ToString
            X.AddItem(TitGr)
            Repartition(X)
            X.EndGraph()
            X.SaveAs(RenvoiFichier(Fichier, ".mmg", False))
            If IO.File.Exists(X.mBMPTempFile) Then IO.File.Delete(X.mBMPTempFile)
            onGraphProducted(X)
        End If
    End Sub

    Private Sub GraphDensite(ByVal Fichier As String)
        Dim X As New MyGraph, TitGr As MyLabelTitre, Cadr As MyCadre
        X.Clear()
        Cadr = X.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        If mDeb = mFin Then SetMinMaxDensite()

        ' With no y range given, the density is sampled at 1001 points to find its peak. A peak of
        ' 0.4 gives mMaxY = 0.44 and mMinY = −0.044.
        If mMinY = mMaxY Then
            Dim mMaX As Double = 0, mMaXi As Double
            Dim Xi As Double = mDeb, Pas As Double
            Pas = (mFin - mDeb) / 1000
            Dim V As Double
            For I As Integer = 0 To 1000
                V = fx(Xi)
                If V > mMaX Then
                    mMaX = V
                End If
                Xi = Xi + Pas
            Next
            mMaxY = mMaX + ((mMaX - 0) / 10)
            mMinY = 0 - ((mMaxY - 0) / 10)
        End If
        If mDeb <> mFin And mMinY <> mMaxY Then
            X.InitMinMax(mDeb, mMinY, mFin, mMaxY)
            X.Axes(0, 0)
            ' The vertical axis is placed at the mean of the sample GenereLoi just drew, not at
            ' the law's parameter.
            X.AxeY(1, mMoy)
            TitGr = New MyLabelTitre(mTitre)
            TitGr.Texte.MacroTexte = "Densité: Loi " & mLoi.ToString
            X.AddItem(TitGr)
            Densité(X)
            X.EndGraph()
            X.SaveAs(RenvoiFichier(Fichier, ".mmg", False))
            If IO.File.Exists(X.mBMPTempFile) Then IO.File.Delete(X.mBMPTempFile)
            onGraphProducted(X)
        End If
    End Sub
    ''' <summary>
    ''' Draws the histogram bars from Histo over [mDeb, mFin], with the y range ending 10% above the
    ''' tallest bar. It adds quantile markers and labels at 5, 25, 50, 75 and 95%, and overlays the
    ''' theoretical density and kernel curve when they were requested.
    ''' </summary>
    Private Sub GraphHisto(ByVal Fichier As String)
        Dim X As New MyGraph, TitGr As MyLabelTitre, Cadr As MyCadre
        Dim pas As Single, I As Integer, Bino As Single
        Dim Pas2 As New ArrayList, Xx As New ArrayList
        Dim Xs As New ArrayList
        Dim Bars As MyBarre
        X.Clear()
        Cadr = X.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        X.InitMinMax(mDeb, 0, mFin, max(Histo) + 0.1 * max(Histo))
        X.Axes(0, 0)
        TitGr = New MyLabelTitre(mTitre)
        TitGr.Texte.MacroTexte = "Histogramme: Loi " & mLoi.ToString
        X.AddItem(TitGr)
        ' Equal-width bars start at mDeb and step by the common width, matching the classes
        ' Histogramme counted.
        If mTClasses Is Nothing Then
            pas = (mFin - mDeb) / mNbCl
            Bino = mDeb
            Xs = New ArrayList
            Xx = New ArrayList
            Pas2 = New ArrayList
            For I = 1 To mNbCl
                Xs.Add(Bino)
                Xx.Add(Histo(I))
                Pas2.Add(pas)
                Bino = Bino + pas
            Next
            Bars = New MyBarre
            Bars.Groupe = 1
            Bars.TypeBarre = MyBarre.TypeDeBarre.Flat
            Bars.mBack = BackBarres.Clone
            Bars.mBack.Bord.IsBord = True
            Bars.mIsSchema = False
            Bars.Width = pas
            Bars.mSeries.Clear()
            Bars.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xs)
            Bars.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Xx))
            Bars.mSeries.mBounds = New MySerie("WIDTH", MyVariable.TypeDeVariable.Numeric, "0", "", Pas2)
            Bars.mIsAbscisseLabel = False
            Bars.mIsValuesLabel = False
            X.AddItem(Bars)

        Else
            Dim Xy As New ArrayList, Xx2 As New ArrayList
            ' After Histogramme, mTClasses.Length − 1 equals the number of classes, and each bar
            ' starts at its lower boundary with its own width in the WIDTH series.
            For I = 1 To mTClasses.Length - 1
                Xy.Add(mTClasses(I - 1))
                Xx2.Add(Histo(I))
                Pas2.Add(mTClasses(I) - mTClasses(I - 1))
            Next
            Dim Bars2 As New MyBarre
            Bars2.Groupe = 1
            Bars2.TypeBarre = MyBarre.TypeDeBarre.Flat
            Bars2.mBack = BackBarres.Clone
            Bars2.mBack.Bord.IsBord = True
            Bars2.mIsSchema = False
            Bars2.mIsAbscisseLabel = False
            Bars2.mIsValuesLabel = False
            Bars2.Width = pas
            Bars2.mSeries.Clear()
            Bars2.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xy)
            Bars2.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Xx2))
            Bars2.mSeries.mBounds = New MySerie("WIDTH", MyVariable.TypeDeVariable.Numeric, "0", "", Pas2)
            X.AddItem(Bars2)

        End If

        X.AddLabel(Quartile(U, 0.05), 0, "5%=" & Format(Quartile(U, 0.05), "0.00"), "", Color.Brown, 2S, "Arial", 10, 1S, 0S, Color.Transparent, 0)

        Dim Xz As New ArrayList
        ' The five quantiles feed a MyOrdonnee item in group 0, placed beside the five text labels
        ' at the same x positions.
        Dim Ord As New MyOrdonnee
        Ord.Groupe = 0
        Ord.Back = BordAxe.Interieur.Clone
        Ord.Bord = BordAxe.Bord.Clone
        Xz.Add(Quartile(U, 0.05))
        Xz.Add(Quartile(U, 0.25))
        Xz.Add(Quartile(U, 0.5))
        Xz.Add(Quartile(U, 0.75))
        Xz.Add(Quartile(U, 0.95))
        Ord.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xz)
        X.AddItem(Ord)

        X.AddLabel(Quartile(U, 0.25), 0, "25%=" & Format(Quartile(U, 0.25), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        X.AddLabel(Quartile(U, 0.5), 0, "50%=" & Format(Quartile(U, 0.5), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        X.AddLabel(Quartile(U, 0.75), 0, "75%=" & Format(Quartile(U, 0.75), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        X.AddLabel(Quartile(U, 0.95), 0, "95%=" & Format(Quartile(U, 0.95), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        ' The theoretical curve is drawn only when a law was named and P1 was given, so the
        ' default parameters 0 and 1 are never plotted by accident.
        If mIsLoi And mIsParam Then
            Densité(X)
        End If
        If mIsNoyau Then
            GraphNoyau(X)
        End If
        X.EndGraph()
        X.SaveAs(RenvoiFichier(Fichier, ".mmg", False))
        ' The temporary bitmap left by drawing is deleted once the graph is saved in .mmg form.
        If IO.File.Exists(X.mBMPTempFile) Then IO.File.Delete(X.mBMPTempFile)
        onGraphProducted(X)
    End Sub
    ''' <summary>
    ''' Adds the kernel estimate as a curve through the sorted points.
    ''' </summary>
    Private Sub GraphNoyau(ByVal MyGr As MyGraph)
        Dim MySpli As New MySpline, Xz As New ArrayList, Xy As New ArrayList
        MySpli.Groupe = 1
        MySpli.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
        MySpli.mBack = BordCourbe2.Clone
        MySpli.mBack.Interieur.IsBack = False
        MySpli.Tension = 0
        MySpli.mIsSchema = False
        MySpli.mSchema = New Selrazo.Utilities.Schemas.MySchemaCouleur("Courbes")
        MySpli.mIsPoint = False
        MySpli.IsLegende = True
        MySpli.Legende.mT = MyTextes.Instance.Item("Defaut")
        MySpli.mIsAbscisseLabel = False
        MySpli.mIsValuesLabel = False
        For I As Integer = 1 To mN
            ' Only points where both this estimate and the previous one exceed 0.01 are kept,
            ' which trims the low tails. Point 1 is always dropped because Epanach(0) is 0.
            If Epanach(I) > 0.01 And Epanach(I - 1) > 0.01 Then
                If I > 1 Then
                    Xz.Add(U(I))
                    Xy.Add(Epanach(I))
                End If
            End If
        Next
        MySpli.mSeries.Clear()
        MySpli.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xz)
        MySpli.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Xy))
        MyGr.AddItem(MySpli)
    End Sub
    ''' <summary>
    ''' Samples the theoretical density at 1001 evenly spaced points over [mDeb, mFin], in Single
    ''' precision. From −3 to 3 the step is 0.006.
    ''' </summary>
    Public Sub Densité(ByVal MyGr As MyGraph)
        Dim MySpli As New MySpline, Xz As ArrayList, Xy As ArrayList
        Dim I As Integer, Xi As Single, Pas As Single
        MySpli.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
        MySpli.mBack = BordCourbe1.Clone
        MySpli.mBack.Interieur.IsBack = False
        MySpli.Groupe = 2
        MySpli.Tension = 0
        MySpli.mIsSchema = False
        MySpli.mSchema = MySchemaCouleurs.Instance.Item("Courbes")
        MySpli.mIsPoint = False
        MySpli.IsLegende = True
        MySpli.Legende.mT = MyTextes.Instance.Item("Defaut")
        MySpli.mIsAbscisseLabel = False
        MySpli.mIsValuesLabel = False
        Pas = (mFin - mDeb) / 1000
        Xi = mDeb
        Xz = New ArrayList
        Xy = New ArrayList
        For I = 0 To 1000
            Dim Y As Single
            Y = fx(Xi)
            Xz.Add(Xi)
            Xy.Add(Y)
            Xi = Xi + Pas
        Next
        MySpli.mSeries.Clear()
        MySpli.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xz)
        MySpli.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Xy))
        MyGr.AddItem(MySpli)
    End Sub
    ''' <summary>
    ''' Same sampling as Densité, using the distribution function Fy in its own curve group.
    ''' </summary>
    Public Sub Repartition(ByVal MyGr As MyGraph)
        Dim MySpli As MySpline, Xz As ArrayList, Xy As ArrayList
        Dim I As Integer, Xi As Single, Pas As Single
        Dim Y As Single

        Pas = (mFin - mDeb) / 1000
        Xi = mDeb
        MySpli = New MySpline
        MySpli.Groupe = 3
        MySpli.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
        MySpli.mBack = BordCourbe1.Clone
        MySpli.mBack.Interieur.IsBack = False
        MySpli.Tension = 0
        MySpli.mIsSchema = False
        MySpli.mSchema = New Selrazo.Utilities.Schemas.MySchemaCouleur("Courbes")
        MySpli.mIsPoint = False
        MySpli.IsLegende = True
        MySpli.Legende.mT = MyTextes.Instance.Item("Defaut")
        MySpli.mIsAbscisseLabel = False
        MySpli.mIsValuesLabel = False
        Xz = New ArrayList
        Xy = New ArrayList
        For I = 0 To 1000
            Y = Fy(Xi)
            Xz.Add(Xi)
            Xy.Add(Y)
            Xi = Xi + Pas
        Next
        MySpli.mSeries.Clear()
        MySpli.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xz)
        MySpli.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Xy))
        MyGr.AddItem(MySpli)
    End Sub

    ''' <summary>
    ''' Box plot on a fixed x axis from −1 to 1. The y range is Q1 − 2·IQR to Q3 + 2·IQR, plus a 10%
    ''' margin. With Q1 = 8 and Q3 = 12 the range is 0 to 20 and the axis runs from −2 to 22. This
    ''' overwrites the shared mDeb/mFin.
    ''' </summary>
    Private Sub BoiteaMoustache(ByVal Fichier As String)
        Dim X As New MyGraph, TitGr As MyLabelTitre
        Dim I As Integer, IB As Integer
        Dim Bars As MyBarre, Point As Graph.MyPoint, Ligne As MyLigne
        Dim Q(3) As Single, Cadr As MyCadre

        Q(1) = Quartile(U, 0.25)
        Q(2) = Quartile(U, 0.5)
        Q(3) = Quartile(U, 0.75)

        mDeb = Q(1) - (Q(3) - Q(1)) * 2
        mFin = Q(3) + (Q(3) - Q(1)) * 2

        Dim Deb1 As Single = mDeb, Fin1 As Single = mFin
        X.Clear()
        Cadr = X.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        X.InitMinMax(-1, Deb1 - 0.1 * (Fin1 - Deb1), 1, Fin1 + 0.1 * (Fin1 - Deb1))
        X.Axes(0, 0)
        TitGr = New MyLabelTitre(mTitre)
        TitGr.Texte.MacroTexte = "Boîte à Moustaches: Loi " & mLoi.ToString
        X.AddItem(TitGr)
        Bars = New MyBarre
        Bars.Groupe = 1
        Bars.IsEmpile = True
        Bars.TypeBarre = MyBarre.TypeDeBarre.Flat
        Bars.mBack = BackBarres.Clone
        Bars.mBack.Bord.IsBord = True
        Bars.mIsSchema = False
        ' The box spans x from −0.4 to 0.4 between Q1 and Q3, and the next line marks the median
        ' across it.
        Bars.Coord1 = New PointF(-0.4, Q(1))
        Bars.Coord2 = New PointF(0.4, Q(3))
        X.AddItem(Bars)
        Ligne = New MyLigne
        Ligne.mSeries.Clear()
        Ligne.IsSchema = False
        Ligne.Back = BordAxe.Interieur.Clone
        Ligne.Bord = BordAxe.Bord.Clone
        Ligne.Groupe = 1
        Ligne.Coord1 = New PointF(-0.4, Q(2))
        Ligne.Coord2 = New PointF(0.4, Q(2))
        Ligne.Bord.Color1 = Color.Blue
        X.AddItem(Ligne)

        Ligne = New MyLigne
        Ligne.mSeries.Clear()
        Ligne.IsSchema = False
        Ligne.Back = BordAxe.Interieur.Clone
        Ligne.Bord = BordAxe.Bord.Clone
        Ligne.Groupe = 2
        Ligne.Coord1 = New PointF(0, Q(3))
        ' Each whisker reaches 1.5·IQR beyond its quartile, whatever the data. In the example
        ' above that is 18 and 2, and each whisker gets a cap 0.2 wide.
        Ligne.Coord2 = New PointF(0, Q(3) + 1.5 * (Q(3) - Q(1)))
        Ligne.Bord.Color1 = Color.Blue
        X.AddItem(Ligne)

        Ligne = New MyLigne
        Ligne.mSeries.Clear()
        Ligne.IsSchema = False
        Ligne.Back = BordAxe.Interieur.Clone
        Ligne.Bord = BordAxe.Bord.Clone
        Ligne.Groupe = 2
        Ligne.Coord1 = New PointF(0, Q(1))
        Ligne.Coord2 = New PointF(0, Q(1) - 1.5 * (Q(3) - Q(1)))
        Ligne.Bord.Color1 = Color.Blue
        X.AddItem(Ligne)

        Ligne = New MyLigne
        Ligne.mSeries.Clear()
        Ligne.IsSchema = False
        Ligne.Back = BordAxe.Interieur.Clone
        Ligne.Bord = BordAxe.Bord.Clone
        Ligne.Groupe = 3
        Ligne.Coord1 = New PointF(-0.1, Q(3) + 1.5 * (Q(3) - Q(1)))
        Ligne.Coord2 = New PointF(0.1, Q(3) + 1.5 * (Q(3) - Q(1)))
        Ligne.Bord.Color1 = Color.Blue
        X.AddItem(Ligne)

        Ligne = New MyLigne
        Ligne.mSeries.Clear()
        Ligne.IsSchema = False
        Ligne.Back = BordAxe.Interieur.Clone
        Ligne.Bord = BordAxe.Bord.Clone
        Ligne.Groupe = 3
        Ligne.Coord1 = New PointF(-0.1, Q(1) - 1.5 * (Q(3) - Q(1)))
        Ligne.Coord2 = New PointF(0.1, Q(1) - 1.5 * (Q(3) - Q(1)))
        Ligne.Bord.Color1 = Color.Blue
        X.AddItem(Ligne)

        Point = New Graph.MyPoint
        Point.Puce.Bounds = New Rectangle(-2, -2, 4, 4)
        Point.Puce.Back = BackPuce.Clone
        Point.mIsSchema = False
        ' These markers sit at the ends of the plotted range, while the Min and Max labels show
        ' the sample's actual U(1) and U(mN).
        Point.Coord1 = New PointF(0, Deb1)
        Point.Groupe = 1
        X.AddItem(Point)
        Point = New Graph.MyPoint
        Point.Puce.Bounds = New Rectangle(-2, -2, 4, 4)
        Point.Puce.Back = BackPuce.Clone
        Point.mIsSchema = False
        Point.Coord1 = New PointF(0, Fin1)
        Point.Groupe = 2
        X.AddItem(Point)
        X.AddLabel(0, Q(2), "Q2= " & Format(Q(2), "0.00"), "", Color.Brown, 1S, "Arial", 12S, 0S, 0S, Color.Transparent, 0)
        X.AddLabel(0, Q(1), "Q1= " & Format(Q(1), "0.00"), "", Color.Brown, 1S, "Arial", 12S, 0S, 0S, Color.Transparent, 0)
        X.AddLabel(0, Q(3), "Q3= " & Format(Q(3), "0.00"), "", Color.Brown, 1S, "Arial", 12S, 0S, 0S, Color.Transparent, 0)
        X.AddLabel(0, Fin1, "Max= " & Format(U(mN), "0.00"), "", Color.Brown, 1S, "Arial", 12S, 1S, 0S, Color.Transparent, 0)
        X.AddLabel(0, Deb1, "Min= " & Format(U(1), "0.00"), "", Color.Brown, 1S, "Arial", 12S, 1S, 0S, Color.Transparent, 0)
        X.EndGraph()
        X.SaveAs(RenvoiFichier(Fichier, ".mmg", False))
        If IO.File.Exists(X.mBMPTempFile) Then IO.File.Delete(X.mBMPTempFile)
        onGraphProducted(X)
    End Sub

    ''' <summary>
    ''' Empirical distribution as a step curve over the sample, clipped the same way as the
    ''' histogram except for the T/NORMALE quartile tightening. The y range runs from Repart(1) =
    ''' 1/mN to 1. The theoretical curve is drawn underneath when a law and P1 were given.
    ''' </summary>
    Private Sub GraphRepart(ByVal Fichier As String)
        Dim X As New MyGraph, TitGr As MyLabelTitre, Cadr As MyCadre
        Dim I As Integer
        Dim Spli As MySpline, Xx, Xy As ArrayList
        mDeb = U(1)
        If U(1) < mMoy - 3 * Math.Sqrt(mVar) Then mDeb = mMoy - 3 * Math.Sqrt(mVar)
        mFin = U(mN)
        If U(mN) > mMoy + 3 * Math.Sqrt(mVar) Then mFin = mMoy + 3 * Math.Sqrt(mVar)
        If mLoi = Selrazo.Stat.NomLoiProba.F Then mFin = Quartile(U, 0.5) + 3 * Quartile(U, 0.5)

        X.Clear()
        Cadr = X.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
        Cadr.mBack = BackCadre.Clone
        Cadr.mBackGround = BackGround
        X.InitMinMax(mDeb, Repart(1), mFin, Repart(UBound(Repart)))
        X.Axes(0, 0)
        TitGr = New MyLabelTitre(mTitre)
        TitGr.Texte.MacroTexte = "Fonction de répartition: Loi " & mLoi.ToString
        X.AddItem(TitGr)
        If mIsLoi And mIsParam Then
            Repartition(X)
        End If
        I = 1
        ' Skips the points at or below the lower plotting bound.
        While U(I) <= mDeb
            I = I + 1
        End While
        Spli = New MySpline
        Spli.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
        Spli.mBack = BordCourbe2.Clone
        Spli.mBack.Interieur.IsBack = False
        Spli.Groupe = 1
        Spli.Tension = 0
        Spli.mIsSchema = False
        Spli.mSchema = New Selrazo.Utilities.Schemas.MySchemaCouleur("Courbes")
        Spli.mIsPoint = False
        Spli.IsLegende = True
        Spli.Legende.mT = MyTextes.Instance.Item("Defaut")
        Spli.mIsAbscisseLabel = False
        Spli.mIsValuesLabel = False
        Xx = New ArrayList
        Xy = New ArrayList
        While U(I) < mFin
            ' Each point adds a vertical jump from Repart(I−1) to Repart(I) at the same x. With U
            ' = 1, 2, 3 the points are (1,0), (1,0.33), (2,0.33), (2,0.67) and so on.
            Xx.Add(U(I))
            Xx.Add(U(I))
            Xy.Add(Repart(I - 1))
            Xy.Add(Repart(I))
            I = I + 1
            ' Stops at the last sample point even if it is still below mFin.
            If I > U.Length - 1 Then Exit While
        End While
        Spli.mSeries.mX.Clear()
        Spli.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xx)
        Spli.mSeries.mSeries.Clear()
        Spli.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Xy))
        X.AddItem(Spli)
        X.AddLabel(Quartile(U, 0.05), 0, "5%=" & Format(Quartile(U, 0.05), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        Dim Xz As New ArrayList
        Dim Ord As New MyOrdonnee
        Ord.Back = BordAxe.Interieur.Clone
        Ord.Bord = BordAxe.Bord.Clone
        Ord.Groupe = 0
        Ord.Bord.Color1 = Color.AliceBlue
        Xz.Add(Quartile(U, 0.05))
        Xz.Add(Quartile(U, 0.25))
        Xz.Add(Quartile(U, 0.5))
        Xz.Add(Quartile(U, 0.75))
        Xz.Add(Quartile(U, 0.95))
        Ord.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xz)
        X.AddItem(Ord)
        X.AddLabel(Quartile(U, 0.25), 0, "25%=" & Format(Quartile(U, 0.25), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        X.AddLabel(Quartile(U, 0.5), 0, "50%=" & Format(Quartile(U, 0.5), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        X.AddLabel(Quartile(U, 0.75), 0, "75%=" & Format(Quartile(U, 0.75), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        X.AddLabel(Quartile(U, 0.95), 0, "95%=" & Format(Quartile(U, 0.95), "0.00"), "", Color.Brown, 2S, "Arial", 10S, 1S, 0S, Color.Transparent, 0)
        X.EndGraph()
        X.SaveAs(RenvoiFichier(Fichier, ".mmg", False))
        If IO.File.Exists(X.mBMPTempFile) Then IO.File.Delete(X.mBMPTempFile)
        onGraphProducted(X)
    End Sub
    ''' <summary>
    ''' Default x ranges for the theoretical curves. NORMALE treats Param2 as the variance: P1 = 0
    ''' and P2 = 4 give [−6, 6]. KHI2 gives [0.0001, 3·df]. Laws without a case return [0, 0], which
    ''' callers take as "no range".
    ''' </summary>
    Private Sub SetMinMaxDensite()
        Select Case mLoi
            Case NomLoiProba.NORMALE
                mDeb = Param1 - 3 * Math.Sqrt(Param2)
                mFin = Param1 + 3 * Math.Sqrt(Param2)
            Case NomLoiProba.KHI2
                mDeb = 0.0001
                mFin = 3 * Param1
            Case NomLoiProba.F
                mDeb = 0.0001
                mFin = 3 * Param2
            Case NomLoiProba.EXPO
                mDeb = 0.0001
                mFin = 3 * Math.Sqrt(Param2)
            Case Else
                mDeb = 0
                mFin = 0
        End Select
    End Sub

    ''' <summary>
    ''' Renders the theoretical density straight to a bitmap of the given size, with the y range
    ''' from 0 to 10% above the peak. It returns Nothing when no law was named or the range is empty
    ''' or reversed.
    ''' </summary>
    Public Function GraphDensite(ByVal Width As Integer, ByVal Height As Integer, ByVal IsSetMinMax As Boolean) As Drawing.Bitmap
        If mIsLoi Then
            Dim MyGr As New MyGraph, I As Integer, Xi As Single, Pas As Single
            Dim Y As Single, Cadr As MyCadre, MySpli As MySpline, Xz As ArrayList, Xy As ArrayList
            Dim MiX As Double = 0
            If IsSetMinMax = True Then
                SetMinMaxDensite()
            End If
            If mDeb >= mFin Then Return Nothing
            MySpli = New MySpline
            MySpli.TypeCourbe = MySpline.TypeDeCourbeEnum.Courbe
            MySpli.mBack = BordCourbe1.Clone
            MySpli.mBack.Interieur.IsBack = False
            MySpli.Groupe = 2
            MySpli.Tension = 0
            MySpli.mIsSchema = False
            MySpli.mSchema = New Selrazo.Utilities.Schemas.MySchemaCouleur("Courbes")
            MySpli.mIsPoint = False
            MySpli.IsLegende = True
            MySpli.Legende.mT = MyTextes.Instance.Item("Defaut")
            MySpli.mIsAbscisseLabel = False
            MySpli.mIsValuesLabel = False
            Pas = (mFin - mDeb) / 1000
            Xi = mDeb
            Xz = New ArrayList
            Xy = New ArrayList
            For I = 0 To 1000
                Y = fx(Xi)
                Xz.Add(Xi)
                Xy.Add(Y)
                If MiX < Y Then MiX = Y
                Xi = Xi + Pas
            Next
            MySpli.mSeries.Clear()
            MySpli.mSeries.mX = New MySerie("X", MyVariable.TypeDeVariable.Numeric, "0", "", Xz)
            MySpli.mSeries.mSeries.Add(New MySerie("Y", MyVariable.TypeDeVariable.Numeric, "0", "", Xy))
            MyGr.Clear()
            Cadr = MyGr.mItems.GetGraphItem(IGraphItem.TypeItem.CADRE)
            Cadr.mBack = BackCadre.Clone
            Cadr.mBackGround = BackGround
            MyGr.InitMinMax(mDeb, 0, mFin, CSng(MiX + 0.1 * MiX))
            MyGr.Axes(0, 0)
            MyGr.AddItem(MySpli)
            MyGr.ReDraw(Width, Height)
            Return MyGr.GetBitmap(Width, Height)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Largest value from index 1 upward; slot 0 is ignored, as elsewhere.
    ''' </summary>
    Private Function max(ByVal V() As Double) As Double
        Dim I As Integer
        max = V(1)
        For I = 2 To UBound(V)
            If V(I) > max Then max = V(I)
        Next
    End Function
    ''' <summary>
    ''' Arithmetic mean of U(1..mN).
    ''' </summary>
    Private Function Moyenne() As Double
        Dim I As Integer
        Moyenne = 0
        For I = 1 To mN
            Moyenne = Moyenne + U(I)
        Next
        Moyenne = Moyenne / mN
    End Function
    ''' <summary>
    ''' Central moment of the given order, divided by mN rather than mN − 1. For U = 2, 4, 6,
    ''' Moment(2) = 8/3 ≈ 2.667.
    ''' </summary>
    Private Function Moment(ByVal ordre As Integer) As Double
        Dim I As Integer
        Dim Moy As Double = Moyenne()
        Moment = 0
        For I = 1 To mN
            Moment = Moment + (U(I) - Moy) ^ ordre
        Next
        Moment = Moment / mN
    End Function
    Private Function Variance() As Double
        Variance = Moment(2)
    End Function
    Private Function EcartType() As Double
        EcartType = Math.Sqrt(Variance)
    End Function
    ''' <summary>
    ''' Standardised third and fourth central moments, each built on the divide-by-mN standard
    ''' deviation.
    ''' </summary>
    Private Function Skewness() As Double
        Skewness = Moment(3) / (EcartType() ^ 3)
    End Function
    Private Function Kurtosis() As Double
        Kurtosis = Moment(4) / (EcartType() ^ 4)
    End Function

    Protected Sub onInfolog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub
    ''' <summary>
    ''' Graphs are saved whatever the NOGRAPH setting; only this notification is suppressed.
    ''' </summary>
    Protected Sub onGraphProducted(ByVal GR As MyGraph)
        If mIsGraph Then
            RaiseEvent GraphProducted(GR)
        End If
    End Sub
End Class
