' Tokenizes and evaluates expressions for a MyCartes object, reading variable values from the
' encoded text of a layer table. Each constructor binds the parser to Cs and at most one
' MyPolygones, MyReseaux or MyVilles layer, copies that table's EncodeIN into Text and sets one of
' four kind flags. Conversion must run before the other two methods, since both read the sntA.T
' token array it fills. Conversion ends that array with a 0 terminator and resets sntA.P to 1, or
' raises Erreur on failure. RenvoiType guesses the result type from the leading tokens. Nmbre
' reads one operand at sntA.P, calls GetParams, Valeur or itself as needed, and moves sntA.P past
' what it read.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Parseur.Fonctions
Imports Selrazo.Carte.Couches
Imports Selrazo.Windows.Forms
Imports Selrazo.Geocodage
Namespace Base.Variables
''' <summary>
''' Overrides Conversion, RenvoiType and Nmbre of the base parser, which pass state to each other
''' through the inherited sntA (tokens T and cursor P), mVarsArray, mPhrase, mErreur and Text.
''' </summary>
Public Class MyParseurSpatial
    Inherits Selrazo.Parseur.ClasseParseur

    ''' <summary>
    ''' Raised by Conversion, with the same message stored in mErreur, when a word in the phrase
    ''' matches no function, logical name or variable.
    ''' </summary>
    Event Erreur(ByVal Message As String)

    '---------------------------------------------------------------------------------------------------------------
    Friend mIndexID As Integer
    ''' <summary>
    ''' Set by every constructor; the three layer fields below are set only by their matching
    ''' constructor and stay Nothing otherwise.
    ''' </summary>
    Friend Cs As Selrazo.Carte.Base.MyCartes
    Friend Ps As Couches.MyPolygones
    Friend Rs As Couches.MyReseaux
    Friend Vs As Couches.MyVilles

    ''' <summary>
    ''' Exactly one of these four flags becomes True, depending on which constructor built the
    ''' instance.
    ''' </summary>
    Dim IsPolygones As Boolean = False
    Dim IsReseaux As Boolean = False
    Dim IsPoints As Boolean = False
    Dim IsCartes As Boolean = False


    '----------------------------------------------------------------------------------
    Public Sub New(ByVal Cs As Selrazo.Carte.Base.MyCartes, ByVal IndexID As Integer)
        Me.Cs = Cs
        ' Text keeps its inherited value when Cs or its TableSELRAZO is Nothing.
        If Not Cs Is Nothing Then If Not Cs.TableSELRAZO Is Nothing Then Text = Cs.TableSELRAZO.EncodeIN
        mIndexID = IndexID
        IsCartes = True
    End Sub
    Public Sub New(ByVal Cs As Selrazo.Carte.Base.MyCartes, ByVal Ps As Selrazo.Carte.Couches.MyPolygones, ByVal IndexID As Integer)
        Me.Cs = Cs
        Me.Ps = Ps
        ' For a layer parser, Text comes from the layer's own table, not from Cs.
        If Not Ps Is Nothing Then If Not Ps.TableSELRAZO Is Nothing Then Text = Ps.TableSELRAZO.EncodeIN
        mIndexID = IndexID
        IsPolygones = True
    End Sub
    Public Sub New(ByVal Cs As Selrazo.Carte.Base.MyCartes, ByVal Rs As Selrazo.Carte.Couches.MyReseaux, ByVal IndexID As Integer)
        Me.Cs = Cs
        Me.Rs = Rs
        If Not Rs Is Nothing Then If Not Rs.TableSELRAZO Is Nothing Then Text = Rs.TableSELRAZO.EncodeIN
        mIndexID = IndexID
        IsReseaux = True
    End Sub
    Public Sub New(ByVal Cs As Selrazo.Carte.Base.MyCartes, ByVal Vs As Selrazo.Carte.Couches.MyVilles, ByVal IndexID As Integer)
        Me.Cs = Cs
        Me.Vs = Vs
        If Not Vs Is Nothing Then If Not Vs.TableSELRAZO Is Nothing Then Text = Vs.TableSELRAZO.EncodeIN
        mIndexID = IndexID
        IsPoints = True
    End Sub
    '----------------------------------------------------------------------------------
    Public Overrides Function RenvoiType() As String

        ' A phrase whose trimmed text starts with a dot is numeric, and one starting with a quote
        ' is text. Other phrases are typed from the tokens, starting at index 1 because Conversion
        ' never writes index 0.
        If Mid(Trim(mPhrase), 1, 1) = "." Then RenvoiType = "N" : Exit Function
        If Mid(Trim(mPhrase), 1, 1) = "'" Then RenvoiType = "C" : Exit Function
        Dim i As Integer = 1
        Do
            ' Tokens below 1000 are single characters or function codes. The scan skips brackets
            ' and other signs until it meets a function, a number, the terminator or a variable.
            While (sntA.T(i) < 1000)
                ' Codes from 300 upward are general functions typed by the function table. Codes
                ' from 100 to 299 always count as numeric.
                If sntA.T(i) >= 300 Then
                    If Déclarations.TabFonctions.IsReturnTypeDeLaFonctionCaractere(sntA.T(i)) Then Return "C"
                    Return "N"
                ElseIf sntA.T(i) >= 100 Then
                    Return "N"
                ElseIf (((sntA.T(i) >= Asc("0")) And (sntA.T(i) <= Asc("9"))) Or (sntA.T(i) = Asc(".")) Or (sntA.T(i) = Asc("-"))) Then
                    Return "N"
                ElseIf sntA.T(i) = 0 Then
                    mErreur = "Erreur: Problème de syntaxe"
                    Return ""
                Else
                    i += 1
                End If
            End While
            ' At a variable token, the next token decides. A code of 900 or more, or one of * - /
            ' ^, makes the result numeric. A + or anything else returns the variable's own mType
            ' as a string, so x + y keeps the type of x.
            If UBound(sntA.T) > i Then
                If (sntA.T(i + 1) >= 900) Then
                    Return "N"
                ElseIf ((sntA.T(i + 1) = Asc("*")) Or (sntA.T(i + 1) = Asc("-")) Or (sntA.T(i + 1) = Asc("/")) Or (sntA.T(i + 1) = Asc("^"))) Then
                    Return "N"
                ElseIf (sntA.T(i + 1) = 0) Then
                    Return mVarsArray(sntA.T(i) - 1000).mType.ToString
                Else
                    Return mVarsArray(sntA.T(i) - 1000).mType.ToString
                End If
            End If
        Loop
    End Function
    Private Function Aire() As Double
    End Function

    Private Function Perimetre() As Double
    End Function

    Private Function Longueur() As Double
    End Function
    Private Function CentroidX() As Double
    End Function
    Private Function CentroidY() As Double
    End Function
    Private Function DistanceFrom(ByVal ID As String) As Double
    End Function
    '----------------------------------------------------------------------------------
    Public Overrides Sub Conversion()

        Dim P As Integer
        Dim PS1 As String = mPhrase
        ' Names are matched on the lowercased copy, while PS1 keeps the original letters for text
        ' inside quotes.
        Dim PS As String = LCase(mPhrase)
        Dim mi As Integer
        Dim mIN As Integer
        Dim mc As Boolean = False
        Dim FixedParametre As Integer
        Dim ps2, ps3 As String
        Dim CountVars As Integer

        Dim mLEN As Long = Len(PS)
        Dim NewL As Integer
        ' The token array is sized to 32767 entries up front and trimmed to P + 1 after a
        ' successful pass. P counts the written tokens, so the first token lands at index 1.
        ReDim sntA.T(32767)

        For i As Integer = 1 To mLEN
            ' P advances for every character and steps back for a space outside quotes, so such
            ' spaces leave no token.
            P = P + 1
            ps2 = Mid(PS, i, 1)
            ps3 = Mid(PS1, i, 1)

            If (ps2 = " ") And (mc = False) Then
                P = P - 1
            ElseIf (Not (((ps2 >= "a") And (ps2 <= "z")) Or (ps2 = "_") Or (ps2 = "=") Or (ps2 = ">") Or (ps2 = "<"))) Or (mc = True) Then

                ' These characters are stored as their character code: anything other than a
                ' lowercase letter, underscore, =, > or <, plus every character inside a quoted
                ' literal. mc tracks whether the scan is inside quotes.
                If Not mc Then
                    sntA.T(P) = Asc(ps2)
                Else
                    sntA.T(P) = Asc(ps3)
                End If

                ' Both the opening and the closing quote are stored before mc flips, so a literal
                ' such as 'Ab' keeps its quotes and its capital letter.
                If ps2 = "'" Then
                    mc = Not (mc)
                End If
            Else
                'Fonction ? 
                NewL = Déclarations.TabFonctions.StartsWithAvecParentheseIndex(PS.Substring(i - 1))
                FixedParametre = Déclarations.TabLogiques.StartsWithIndex(PS.Substring(i - 1))
                CountVars = Déclarations.TabFonctionsSpatiales.StartsWithAvecParentheseIndex(PS.Substring(i - 1))

                ' Names are tried in this order: general functions, then logical names, then
                ' spatial functions. The first table that matches supplies the token, and i jumps
                ' to the last character of the matched name.
                If NewL > 0 Then
                    sntA.T(P) = NewL
                    ' The TabFonctions name length is used untrimmed, while the other two tables
                    ' trim the name first.
                    i = i + (Déclarations.TabFonctions(NewL).NomDeLaFonction.Length - 1)
                ElseIf FixedParametre > 0 Then
                    sntA.T(P) = FixedParametre
                    i = i + (Déclarations.TabLogiques(FixedParametre).NomDeLaFonction.Trim.Length - 1)
                ElseIf CountVars > 0 Then
                    sntA.T(P) = CountVars
                    i = i + (Déclarations.TabFonctionsSpatiales(CountVars).NomDeLaFonction.Trim.Length - 1)
                ElseIf mVarsArray.Count > 0 Then
                    ' Variables are tried in array order against the uppercased rest of the
                    ' phrase, so only a name held in upper case can match. An earlier name that is
                    ' a prefix of a later one wins, such as X listed before XMAX.
                    For mIN = 0 To mVarsArray.Count - 1
                        mi = InStr(Mid(PS, i, Len(PS) - i + 1).ToUpper, mVarsArray(mIN).Nom)

                        If mi = 1 Then
                            ' A variable token is 1000 plus the variable's index in mVarsArray;
                            ' RenvoiType and Nmbre subtract 1000 to find it again.
                            sntA.T(P) = 1000 + mIN
                            i = i + (mVarsArray(mIN).Nom.Length - 1)
                            Exit For
                        End If
                    Next mIN

                    ' When no variable matched, the For loop leaves mIN equal to Count, which
                    ' marks the word as unknown.
                    If Not mIN <= mVarsArray.Count - 1 Then
                        ' On failure, sntA.P records the character position where conversion
                        ' stopped, and the token array shrinks to a single entry.
                        sntA.P = i
                        ReDim sntA.T(0)
                        GoTo finn
                    End If
                Else
                    'variables non détectées
                    sntA.P = i
                    ReDim sntA.T(0)
                    GoTo finn
                End If
            End If
        Next
        ' Example: with X as variable 0 and no function or logical name matching it, X * 2 becomes
        ' T(1)=1000, T(2)=42, T(3)=50, followed by the terminator T(4)=0.
        IsConvert = True
        ' RenvoiType and Nmbre test for this 0 terminator to find the end of the phrase, and
        ' sntA.P = 1 points evaluation at the first token.
        ReDim Preserve sntA.T(P + 1)
        sntA.T(P + 1) = 0
        sntA.P = 1
        Exit Sub
' The message is stored in mErreur and sent through the Erreur event; IsConvert is not set on this
' path.
finn:   mErreur = "Un problème est survenu lors de la conversion"
        RaiseEvent Erreur(mErreur)
    End Sub
    '----------------------------------------------------------------------------------
    Public Overrides Function Nmbre(ByVal i As Integer) As Object
        ' rVal starts as Nothing, which late-bound arithmetic treats as 0 and concatenation treats
        ' as empty text. The digit and literal loops below depend on this.
        Dim j As Integer
        Dim rVal As Object
        Dim tmp() As Object

        ' For function tokens 100-105 and 300-999 the arguments are collected first, then each
        ' case resumes at sntA.P, which must point past the call. A call with the wrong argument
        ' count leaves rVal as Nothing instead of raising an error.
        If ((sntA.T(i) >= 300) And (sntA.T(i) < 1000)) Or ((sntA.T(i) >= 100) And (sntA.T(i) <= 105)) Then

            ' GetParams evaluates the bracketed arguments of the call at token i into vps.
            Dim vps As Collections.ArrayList = GetParams(i)
            Dim d1, d2 As Date, jj As Integer

            'Fonctions Spatiales
            Select Case sntA.T(i)

                Case 100
                    rVal = Aire() : i = sntA.P
                Case 101
                    rVal = Perimetre() : i = sntA.P
                Case 102
                    rVal = Longueur() : i = sntA.P
                Case 103
                    rVal = CentroidX() : i = sntA.P
                Case 104
                    rVal = CentroidY() : i = sntA.P
                Case 105
                    If vps.Count = 1 Then rVal = DistanceFrom(vps(0))
                    i = sntA.P

                Case 300
                    If vps.Count = 1 Then rVal = Math.Cos(vps(0)) 'Cosinus
                    i = sntA.P
                Case 301
                    If vps.Count = 1 Then rVal = Math.Sin(vps(0)) 'Sinus
                    i = sntA.P
                Case 302
                    If vps.Count = 1 Then rVal = Math.Tan(vps(0)) 'Tangente
                    i = sntA.P
                Case 303
                    If vps.Count = 1 Then rVal = Math.Atan(vps(0)) 'ArcTangente
                    i = sntA.P
                Case 304
                    If vps.Count = 1 Then rVal = Math.Log(vps(0)) 'Logarithme
                    i = sntA.P
                Case 305
                    If vps.Count = 1 Then rVal = Math.Exp(vps(0)) 'Exponentielle
                    i = sntA.P
                Case 306
                    If vps.Count = 1 Then rVal = Math.Sqrt(vps(0)) 'Racine Carré
                    i = sntA.P
                Case 307
                    ' The arguments come in the order month, day, year. The date is returned as an
                    ' OLE Automation number, the form that other date functions here read back
                    ' with Date.FromOADate.
                    If vps.Count = 3 Then d1 = DateSerial(vps(2), vps(0), vps(1)) : rVal = d1.ToOADate 'Date Serial
                    i = sntA.P
                Case 308
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.DateAndTime.Day(Date.FromOADate(vps(0))) 'Jour
                    i = sntA.P
                Case 309
                    If vps.Count = 2 Then rVal = Combinaison(vps(0), vps(1))
                    i = sntA.P
                Case 310
                    ' Mid counts from 1, so Mid of abcd from 2 for 2 characters gives bc.
                    If vps.Count = 2 Then rVal = Microsoft.VisualBasic.Mid(vps(0), vps(1))
                    If vps.Count = 3 Then rVal = Microsoft.VisualBasic.Mid(vps(0), vps(1), vps(2))
                    i = sntA.P
                Case 311
                    If vps.Count = 1 Then rVal = CStr(vps(0)).Length
                    i = sntA.P
                Case 312
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.Chr(vps(0))
                    i = sntA.P
                Case 313
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.Asc(vps(0))
                    i = sntA.P
                Case 314
                    If vps.Count = 1 Then rVal = Math.Abs(vps(0))
                    i = sntA.P
                Case 315
                    ' CInt rounds halves to the even integer, so 2.5 gives 2 and 3.5 gives 4.
                    If vps.Count = 1 Then rVal = CInt(vps(0))
                    i = sntA.P
                Case 316
                    If vps.Count = 0 Then d1 = Now() : rVal = d1.ToOADate
                    i = sntA.P
                Case 317
                    ' A value with no date part converts to a fraction of a day, so TimeSerial(6,
                    ' 0, 0) gives 0.25.
                    If vps.Count = 3 Then d2 = TimeSerial(vps(0), vps(1), vps(2)) : rVal = d2.ToOADate
                    i = sntA.P
                Case 318
                    If vps.Count = 3 Then rVal = Microsoft.VisualBasic.RGB(vps(0), vps(1), vps(2))
                    i = sntA.P
                Case 400
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.DateAndTime.Year(Date.FromOADate(vps(0)))
                    i = sntA.P
                Case 401
                    If vps.Count = 2 Then rVal = RanF(vps(0), vps(1))
                    i = sntA.P
                Case 402
                    If vps.Count = 1 Then rVal = RanT(vps(0))
                    i = sntA.P
                Case 403
                    If vps.Count = 1 Then rVal = Factoriel(vps(0))
                    i = sntA.P
                Case 404
                    If vps.Count = 2 Then rVal = Beta(vps(0), vps(1))
                    i = sntA.P
                Case 405
                    If vps.Count = 0 Then d2 = Date.UtcNow : rVal = d2.ToOADate
                    i = sntA.P
                Case 406
                    ' TimeOfDay also converts to a day fraction, such as 0.5 at noon.
                    If vps.Count = 0 Then d2 = TimeOfDay : rVal = d2.ToOADate
                    i = sntA.P
                Case 407
                    ' With two arguments, Scan gets a space as its third argument; either way the
                    ' result is trimmed.
                    If vps.Count = 2 Then rVal = Trim(Scan(vps(0), vps(1), " "))
                    If vps.Count = 3 Then rVal = Trim(Scan(vps(0), vps(1), vps(2)))
                    i = sntA.P
                Case 408
                    If vps.Count = 1 Then rVal = Trim(vps(0))
                    i = sntA.P
                Case 409
                    If vps.Count = 1 Then rVal = Math.Ceiling(vps(0))
                    i = sntA.P
                Case 410
                    If vps.Count = 1 Then d2 = Date.FromOADate(vps(0)) : rVal = d2.Hour
                    i = sntA.P
                Case 411
                    If vps.Count = 1 Then rVal = CStr(vps(0))
                    ' With a second argument, the value is formatted with that pattern string.
                    If vps.Count = 2 Then rVal = Microsoft.VisualBasic.Format(vps(0), vps(1))
                    i = sntA.P
                Case 412
                    If vps.Count = 1 Then
                        If Not vps(0) = Nothing Then
                            ' Points become commas before the numeric test, so 3.5 is read as 3,5
                            ' under the current culture. Non-numeric text leaves rVal as Nothing.
                            vps(0) = CStr(vps(0)).Replace(".", ",")
                            If IsNumeric(vps(0)) Then rVal = CDbl(vps(0))
                        End If
                    End If

                    i = sntA.P
                Case 500
                    If vps.Count = 1 Then d2 = Date.FromOADate(vps(0)) : rVal = d2.Month
                    i = sntA.P
                Case 502
                    If vps.Count = 3 Then rVal = ProbN(vps(0), vps(1), vps(2))
                    i = sntA.P
                Case 503
                    If vps.Count = 3 Then rVal = ProbF(vps(0), vps(1), vps(2))
                    i = sntA.P
                Case 504
                    If vps.Count = 2 Then rVal = ProbT(vps(0), vps(1))
                    i = sntA.P
                Case 505
                    ReDim tmp(1)
                    If vps.Count = 2 Then rVal = RanBeta1(vps(0), vps(1))
                    i = sntA.P
                Case 506
                    If vps.Count = 2 Then rVal = RanBeta2(vps(0), vps(1))
                    i = sntA.P
                Case 507
                    If vps.Count = 2 Then rVal = RanLogNor(vps(0), vps(1))
                    i = sntA.P
                Case 508
                    If vps.Count = 1 Then rVal = CStr(vps(0)).ToLower
                    i = sntA.P
                Case 509
                    If vps.Count = 1 Then rVal = CStr(vps(0)).ToUpper
                    i = sntA.P
                Case 510, 713
                    ' Finds the first argument inside the second and returns a 0-based index, or
                    ' -1 when it is absent. A third argument sets the start index.
                    If vps.Count = 2 Then rVal = CStr(vps(1)).IndexOf(CStr(vps(0)))
                    If vps.Count = 3 Then rVal = CStr(vps(1)).IndexOf(CStr(vps(0)), CInt(vps(2)))
                    i = sntA.P
                Case 511
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.Space(vps(0))
                    i = sntA.P
                Case 512
                    If vps.Count = 3 Then
                        d1 = Date.FromOADate(vps(1))
                        d2 = Date.FromOADate(vps(2))
                        ' The unit is chosen by the first three letters of the first argument,
                        ' upper-cased, in French or English, so the unit text needs at least three
                        ' characters. d1 and d2 are read from OLE Automation date numbers.
                        Dim s As String = CStr(vps(0)).ToUpper.Substring(0, 3)
                        If s = "TRI" OrElse s = "QUA" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DateDiff(DateInterval.Quarter, d1, d2)
                        ElseIf s = "ANN" OrElse s = "YEA" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DateDiff(DateInterval.Year, d1, d2)
                        ElseIf s = "MON" OrElse s = "MOI" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DateDiff(DateInterval.Month, d1, d2)
                        ElseIf s = "DAY" OrElse s = "JOU" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DateDiff(DateInterval.Day, d1, d2)
                        ElseIf s = "HEU" OrElse s = "HOU" Then
                            ' Hours, minutes, seconds and milliseconds come from the elapsed
                            ' TimeSpan cut toward zero. For example, 10:50 to 11:10 gives 0 hours
                            ' and 20 minutes.
                            Dim tSpan As TimeSpan = d2.Subtract(d1)
                            rVal = CLng(Fix(tSpan.TotalHours))
                        ElseIf s = "MIN" Then
                            Dim tSpan As TimeSpan = d2.Subtract(d1)
                            rVal = CLng(Fix(tSpan.TotalMinutes))
                        ElseIf s = "SEC" Then
                            Dim tSpan As TimeSpan = d2.Subtract(d1)
                            rVal = CLng(Fix(tSpan.TotalSeconds))
                        ElseIf s = "MIL" Then
                            Dim tSpan As TimeSpan = d2.Subtract(d1)
                            rVal = CLng(Fix(tSpan.TotalMilliseconds))
                        End If

                    End If
                    i = sntA.P
                Case 513
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.LTrim(vps(0))
                    i = sntA.P
                Case 514
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.RTrim(vps(0))
                    i = sntA.P
                Case 515
                    If vps.Count = 2 Then
                        ' Math.Round rounds halves to even by default, so 2.5 gives 2; with two
                        ' arguments, the second sets the number of decimals.
                        rVal = Math.Round(vps(0), vps(1))
                    ElseIf vps.Count = 1 Then
                        rVal = Math.Round(vps(0))
                    End If
                    i = sntA.P
                Case 516
                    If vps.Count = 2 Then rVal = Microsoft.VisualBasic.Right(vps(0), vps(1))
                    i = sntA.P
                Case 517
                    'MakeLibrary
                    If vps.Count = 1 Then rVal = -CInt(Parseur.Fonctions.FonctionsDivers.MakeLibrary(vps(0)))
                    i = sntA.P
                Case 518
                    'RemoveLibrary
                    If vps.Count = 1 Then rVal = -CInt(Parseur.Fonctions.FonctionsDivers.RemoveLibrary(vps(0)))
                    i = sntA.P

                    'les statistiques
                Case 600
                    If vps.Count = 2 Then rVal = RanNor(vps(0), vps(1))
                    i = sntA.P
                Case 601
                    If vps.Count = 0 Then rVal = RanUni()
                    i = sntA.P
                Case 602
                    If vps.Count = 1 Then rVal = RanExpo(vps(0))
                    i = sntA.P
                Case 603
                    If vps.Count = 1 Then rVal = RanGamma(vps(0))
                    i = sntA.P
                Case 604
                    If vps.Count = 0 Then rVal = RanCauchy()
                    i = sntA.P
                Case 605
                    If vps.Count = 2 Then rVal = RanBinom(vps(0), vps(1))
                    i = sntA.P
                Case 606
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.DateAndTime.Minute(Date.FromOADate(vps(0)))
                    i = sntA.P
                Case 607
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.DateAndTime.Second(Date.FromOADate(vps(0)))
                    i = sntA.P
                Case 608
                    If vps.Count = 2 Then rVal = Microsoft.VisualBasic.Format(vps(0), vps(1))
                    i = sntA.P

                    'les statistiques
                Case 700
                    If vps.Count = 1 Then rVal = RanUnid(vps(0))
                    i = sntA.P
                Case 701
                    If vps.Count = 1 Then rVal = RanBernouilli(vps(0))
                    i = sntA.P
                Case 702
                    If vps.Count = 1 Then rVal = RanKhi2(vps(0))
                    i = sntA.P
                Case 703
                    If vps.Count = 1 Then rVal = RanWeibull(vps(0))
                    i = sntA.P
                Case 704
                    If vps.Count = 0 Then rVal = RanGumbel()
                    i = sntA.P
                Case 705
                    If vps.Count = 2 Then rVal = ProbKhi2(vps(0), vps(1))
                    i = sntA.P
                Case 706
                    If vps.Count = 3 Then
                        d1 = Date.FromOADate(vps(1))
                        Dim s As String = CStr(vps(0)).ToUpper.Substring(0, 3)
                        If s = "TRI" OrElse s = "QUA" Then
                            ' Adds vps(2) units of the named interval to the date in vps(1) and
                            ' returns an OLE Automation number. There is no millisecond unit here,
                            ' so an unmatched unit name leaves rVal as Nothing.
                            d2 = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Quarter, vps(2), d1)
                            rVal = d2.ToOADate
                        ElseIf s = "ANN" OrElse s = "YEA" Then
                            d2 = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Year, vps(2), d1)
                            rVal = d2.ToOADate
                        ElseIf s = "MON" OrElse s = "MOI" Then
                            d2 = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Month, vps(2), d1)
                            rVal = d2.ToOADate
                        ElseIf s = "DAY" OrElse s = "JOU" Then
                            d2 = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Day, vps(2), d1)
                            rVal = d2.ToOADate
                        ElseIf s = "HEU" OrElse s = "HOU" Then
                            d2 = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Hour, vps(2), d1)
                            rVal = d2.ToOADate
                        ElseIf s = "MIN" Then
                            d2 = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Minute, vps(2), d1)
                            rVal = d2.ToOADate
                        ElseIf s = "SEC" Then
                            d2 = Microsoft.VisualBasic.DateAndTime.DateAdd(DateInterval.Second, vps(2), d1)
                            rVal = d2.ToOADate
                        End If

                    End If
                    i = sntA.P
                Case 707
                    If vps.Count = 3 Then rVal = Microsoft.VisualBasic.Replace(vps(0), vps(1), vps(2))
                    i = sntA.P
                Case 708
                    ' Returns 1 when the argument is Nothing and 0 otherwise.
                    If vps.Count = 1 Then rVal = -CInt(Microsoft.VisualBasic.IsNothing(vps(0)))
                    i = sntA.P
                Case 709
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.DateAndTime.Weekday(Date.FromOADate(vps(0)))
                    i = sntA.P
                Case 710
                    If vps.Count = 2 Then
                        d1 = Date.FromOADate(vps(1))
                        Dim s As String = CStr(vps(0)).ToUpper.Substring(0, 3)
                        If s = "TRI" OrElse s = "QUA" Then
                            ' Uses DatePart with the same three-letter unit names, reading the
                            ' date from the second argument.
                            rVal = Microsoft.VisualBasic.DateAndTime.DatePart(DateInterval.Quarter, d1)
                        ElseIf s = "ANN" OrElse s = "YEA" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DatePart(DateInterval.Year, d1)
                        ElseIf s = "MON" OrElse s = "MOI" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DatePart(DateInterval.Month, d1)
                        ElseIf s = "DAY" OrElse s = "JOU" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DatePart(DateInterval.Day, d1)
                        ElseIf s = "HEU" OrElse s = "HOU" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DatePart(DateInterval.Hour, d1)
                        ElseIf s = "MIN" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DatePart(DateInterval.Minute, d1)
                        ElseIf s = "SEC" Then
                            rVal = Microsoft.VisualBasic.DateAndTime.DatePart(DateInterval.Second, d1)
                        End If

                    End If
                    i = sntA.P
                Case 711
                    ' TimeValue gives a time-only value, so the result is a day fraction;
                    ' DateValue below gives a whole day number.
                    If vps.Count = 1 Then d1 = TimeValue(vps(0)) : rVal = d1.ToOADate()
                    i = sntA.P
                Case 712
                    If vps.Count = 1 Then d1 = DateValue(vps(0)) : rVal = d1.ToOADate()
                    i = sntA.P
                Case 714
                    If vps.Count = 3 Then
                        ' With three arguments, the first is the start index and the third is
                        ' sought inside the second. With two arguments, the second is sought
                        ' inside the first.
                        rVal = CStr(vps(1)).LastIndexOf(CStr(vps(2)), CInt(vps(0)))
                    ElseIf vps.Count = 2 Then
                        rVal = CStr(vps(0)).LastIndexOf(CStr(vps(1)))
                    End If
                    i = sntA.P
                Case 715
                    If vps.Count = 1 Then rVal = Reverse(vps(0))
                    i = sntA.P
                Case 716
                    If vps.Count = 2 Then rVal = CStr(vps(0)).StartsWith(CStr(vps(1)))
                    i = sntA.P
                Case 717
                    If vps.Count = 2 Then rVal = CStr(vps(0)).EndsWith(CStr(vps(1)))
                    i = sntA.P
                Case 718
                    If vps.Count = 3 Then rVal = CStr(vps(0)).Insert(CInt(vps(1)), CStr(vps(2)))
                    i = sntA.P
                Case 719
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.DateAndTime.WeekdayName(vps(0))
                    If vps.Count = 2 Then rVal = Microsoft.VisualBasic.DateAndTime.WeekdayName(vps(0), vps(1))
                    i = sntA.P
                Case 720
                    If vps.Count = 1 Then rVal = Microsoft.VisualBasic.DateAndTime.MonthName(vps(0))
                    If vps.Count = 2 Then rVal = Microsoft.VisualBasic.DateAndTime.MonthName(vps(0), vps(1))
                    i = sntA.P
                Case 721
                    If vps.Count = 2 Then
                        If CStr(vps(0)) <> "" Then
                            ' Substring runs only when the 0-based start is below the text length;
                            ' otherwise, and for empty text, rVal stays Nothing.
                            If CInt(vps(1)) < CStr(vps(0)).Length Then _
                                rVal = CStr(vps(0)).Substring(CInt(vps(1)))
                        End If
                    ElseIf vps.Count = 3 Then
                        If CStr(vps(0)) <> "" Then
                            If CInt(vps(1)) < CStr(vps(0)).Length Then _
                                rVal = CStr(vps(0)).Substring(CInt(vps(1)), CInt(vps(2)))
                        End If
                    End If
                    i = sntA.P
                Case 722
                    If vps.Count = 3 Then rVal = CStr(vps(0)).Remove(CInt(vps(1)), CInt(vps(2)))
                    i = sntA.P
                Case 723
                    If vps.Count = 1 Then rVal = CStr(vps(0)).Length()
                    i = sntA.P
                Case 724
                    If vps.Count = 1 Then rVal = CStr(vps(0)).ToLower()
                    i = sntA.P
                Case 725
                    If vps.Count = 1 Then rVal = CStr(vps(0)).ToUpper()
                    i = sntA.P
                Case 726
                    If vps.Count = 1 Then rVal = CStr(vps(0)).TrimEnd()
                    i = sntA.P
                Case 727
                    If vps.Count = 1 Then rVal = CStr(vps(0)).TrimStart()
                    i = sntA.P
                Case 728
                    ' Returns 1 when the two arguments are equal by Equals, and 0 otherwise.
                    If vps.Count = 2 Then rVal = -CInt(vps(0).Equals(vps(1)))
                    i = sntA.P
                Case 729
                    ' Takes the year first, then the month.
                    If vps.Count = 2 Then rVal = Date.DaysInMonth(vps(0), vps(1))
                    i = sntA.P
                Case 730
                    If vps.Count = 0 Then rVal = Math.PI
                    i = sntA.P
                Case 731
                    If vps.Count = 2 Then rVal = Math.Pow(vps(0), vps(1))
                    i = sntA.P
                Case 732
                    rVal = 0
                    For jj = 0 To vps.Count - 1
                        ' Adds every argument as a Double, so 2, 4 and 9 give 15. The next case
                        ' divides the same sum by the argument count, giving 5.
                        rVal += CDbl(vps(jj))
                    Next
                    i = sntA.P
                Case 733
                    rVal = 0
                    For jj = 0 To vps.Count - 1
                        rVal += CDbl(vps(jj))
                    Next
                    rVal /= vps.Count
                    i = sntA.P
                Case 734
                    If vps.Count > 0 Then
                        ' Starts from the first argument and keeps any smaller one, so 7, 3, 5
                        ' gives 3.
                        rVal = CDbl(vps(0))
                        For jj = 1 To vps.Count - 1
                            If rVal > CDbl(vps(jj)) Then
                                rVal = CDbl(vps(jj))
                            End If
                        Next
                    End If
                    i = sntA.P
                Case 735
                    If vps.Count > 0 Then
                        rVal = CDbl(vps(0))
                        For jj = 1 To vps.Count - 1
                            If rVal > CDbl(vps(jj)) Then
                                rVal = CDbl(vps(jj))
                            End If
                        Next
                    End If
                    i = sntA.P

            End Select
        End If

        ' For a variable token, sntA.P moves past the token before the value is read from Text
        ' through the variable's GetValue.
        If (sntA.T(i) >= 1000) Then
            sntA.P = i + 1

            ' A lone comma for a numeric variable, or two quotes for a variable whose mType is 1,
            ' counts as an empty value and yields Nothing.
            If ((((mVarsArray(sntA.T(i) - 1000).GetValue(Text) = ",") And Selrazo.Parseur.MyVariable.IsTypeNumeric(mVarsArray(sntA.T(i) - 1000).mType)) Or ((mVarsArray(sntA.T(i) - 1000).GetValue(Text) = "''") And (mVarsArray(sntA.T(i) - 1000).mType = 1)))) Then
                rVal = Nothing
            Else
                rVal = mVarsArray(sntA.T(i) - 1000).GetValue(Text)
                If Selrazo.Parseur.MyVariable.IsTypeNumeric(mVarsArray(sntA.T(i) - 1000).mType) Then
                    ' Numeric values have points turned to commas before CDbl, which reads them
                    ' with the current culture.
                    rVal = CDbl(Replace(rVal, ".", ","))
                ElseIf Mid(CStr(rVal), 1, 1) = "'" Then
                    ' Text wrapped in quotes loses both quotes and any surrounding spaces, so ' ab
                    ' ' gives ab.
                    If Mid(rVal, Len(rVal), 1) = "'" Then
                        rVal = Trim$(Mid$(rVal, 2, Len(rVal) - 2))
                    End If

                ElseIf CStr(rVal) = "," Then
                    rVal = Nothing
                    i = sntA.P
                    Return rVal
                End If
            End If
            i = sntA.P
        End If

        ' A bracket evaluates the enclosed expression with Valeur, starting after the bracket, and
        ' i continues wherever Valeur left sntA.P.
        If (sntA.T(i) = Asc("(")) Then
            sntA.P = i + 1
            rVal = Valeur((sntA.P), 0, False)
            i = sntA.P
        End If

        ' A comma ends the operand without being consumed, so a caller collecting arguments finds
        ' the separator at sntA.P.
        If (sntA.T(i) = Asc(",")) Then
            sntA.P = i
            Return rVal
        End If

        ' Digits accumulate from left to right. For 3.25 this loop gives 3, and the fractional
        ' loop then adds 2/10 and 5/100.
        While ((sntA.T(i) <= Asc("9")) And (sntA.T(i) >= Asc("0")))
            rVal = rVal * 10 + sntA.T(i) - Asc("0")
            i = i + 1
        End While

        If (sntA.T(i) = Asc(".")) Then
            i = i + 1
            While ((sntA.T(i) <= Asc("9")) And (sntA.T(i) >= Asc("0")))
                j = j + 1
                rVal = rVal + (sntA.T(i) - Asc("0")) / (10 ^ j)
                i = i + 1
            End While
        End If

        ' The exponent is read by a recursive call to Nmbre, which handles any further ^ itself,
        ' so powers group from the right: 2^3^2 is 2^9 = 512.
        If (sntA.T(i) = Asc("^")) Then
            sntA.P = i + 1
            rVal = rVal ^ Nmbre((sntA.P))
            i = sntA.P
        End If

        ' A quoted literal is copied character by character up to the closing quote; an empty
        ' literal '' leaves rVal as Nothing.
        If (sntA.T(i) = Asc("'")) Then
            i = i + 1
            While (sntA.T(i) <> Asc("'")) And (sntA.T(i) <> 0)
                rVal = rVal & Chr(sntA.T(i))
                i = i + 1
            End While
            ' Reaching the 0 terminator means the quote was never closed, so mErreur is set and
            ' sntA.P stays on the terminator.
            If sntA.T(i) = 0 Then
                mErreur = "Erreur: Problème de syntaxe"
                sntA.P = i
                Return Nothing
            End If
            i = i + 1
        End If

        ' On this path, sntA.P ends just past the operand so the caller resumes at the next
        ' operator.
        sntA.P = i
        Return rVal

    End Function


End Class
End Namespace
