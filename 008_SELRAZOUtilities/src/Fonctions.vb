' Expands two text macros and holds shared helpers. RemplaceFormat finds each %FORMAT( call,
' FermePar locates its closing parenthesis, AlimenteMacro splits the arguments into a three-slot
' array and FormatValeur formats the value. RemplaceF runs the same search for %F( and hands the
' inner text to GestionF, which evaluates it with Parseur.ClasseParseur. Both loops rescan the
' whole string after each replacement until no macro is left. EventRaiser is a single module-wide
' MyEventRaiser instance.
Imports Selrazo.Config

Public Module Fonctions
    Public EventRaiser As MyEventRaiser = New MyEventRaiser
#Region "%FORMAT()"
    Public Enum Orientation
        Vertical
        Horizontal
    End Enum
#End Region
#Region "General"
    ''' <summary>
    ''' Subtracts the larger units already counted from each floored total; 1 h 2 min 3.045 s gives
    ''' H=1, m=62-60=2, s=3723-3600-120=3, mS=3723045-3600000-120000-3000=45, so "01:02:03,045".
    ''' Hours are padded to two digits but never cut, so 123 h stays "123".
    ''' </summary>
    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String
        Dim H, m, s, mS As Int16
        Dim StrH, StrM, StrS, StrmS As String
        H = CShort(Math.Floor(TSpan.TotalHours))
        m = CShort(Math.Floor(TSpan.TotalMinutes) - 60 * H)
        s = CShort(Math.Floor(TSpan.TotalSeconds) - 3600 * H - 60 * m)
        mS = CShort(Math.Floor(TSpan.TotalMilliseconds) - 3600000L * H - 60000 * m - 1000 * s)
        StrH = H.ToString
        StrM = m.ToString
        StrS = s.ToString
        StrmS = mS.ToString
        If StrH.Length = 1 Then StrH = "0" + StrH
        If StrM.Length = 1 Then StrM = "0" + StrM
        If StrS.Length = 1 Then StrS = "0" + StrS
        If StrmS.Length = 1 Then StrmS = "00" + StrmS
        If StrmS.Length = 2 Then StrmS = "0" + StrmS
        Return StrH + ":" + StrM + ":" + StrS + "," + StrmS
    End Function
    ''' <summary>
    ''' The search ignores case. A Nothing or empty string returns "", because VB compares a Nothing
    ''' string as equal to "". If argument splitting throws, the text is returned with this macro
    ''' and any later ones unexpanded.
    ''' </summary>
    Public Function RemplaceFormat(ByVal T As String) As String
        Dim St As String
        Dim d, f As Int32
        If T = Nothing Then
            Return ""
        End If
        Do While T.ToUpper.IndexOf("%FORMAT(") >= 0
            d = T.ToUpper.IndexOf("%FORMAT(")
            ' d+8 is the 1-based position of the opening parenthesis; f comes back as the 1-based
            ' position just after the matching ')'.
            f = FermePar(T, d + 8)
            ' Slot 0 stays unused: slot 1 receives the value, slot 2 the format, and a third
            ' argument makes AlimenteMacro throw.
            Dim TParam(2) As String
            Try
                AlimenteMacro(T.Substring(d), TParam, f - d + 1)
            Catch ex As Exception
                Return T
            End Try
            If d > 0 Then
                St = T.Substring(0, d)
            Else
                St = ""
            End If
            St += FormatValeur(TParam)
            ' For "%FORMAT(x)ab", f is 11 and Substring(10) keeps "ab". With no closing
            ' parenthesis, f is Length + 1 and nothing is appended.
            If f <= T.Length Then
                St += T.Substring(f - 1)
            End If
            T = St
        Loop
        Return T
    End Function
    Public Function RemplaceF(ByVal T As String) As String
        Dim St, str As String
        Dim f As Int32
        If T = Nothing Then
            Return ""
        End If
        Do While T.ToUpper.IndexOf("%F(") >= 0
            Dim d As Int32 = T.ToUpper.IndexOf("%F(")
            f = FermePar(T, d + 3)
            ' début de la macro d+3 : on enlève % f ( et )
            str = T.Substring(d + 3, Math.Max(0, f - d - 5))
            If d > 0 Then
                St = T.Substring(0, d)
            Else
                St = ""
            End If
            St += GestionF(str)
            If f <= T.Length Then
                St += T.Substring(f - 1)
            End If
            T = St
        Loop
        Return T
    End Function
    ''' <summary>
    ''' Starts at depth 1 one character past posdeb and returns the 1-based position after the ')'
    ''' that brings the depth to 0, or Length + 1 if none does. Parentheses inside quotes are
    ''' counted too.
    ''' </summary>
    Public Function FermePar(ByVal St As String, ByVal posdeb As Int32) As Int32
        ' posdeb est la position de la parenthèse ouvrante
        Dim ch As String
        Dim nb As Int32 = 1
        Dim pos As Int32 = posdeb + 1
        Do While nb > 0 And pos < St.Length + 1
            ch = Mid(St, pos, 1)
            If ch = "(" Then
                nb += 1
            Else
                If ch = ")" Then
                    nb -= 1
                End If
            End If
            pos += 1
        Loop
        Return pos
    End Function
    ''' <summary>
    ''' Dots become commas before IsNumeric and CSng. "nc" is returned for a missing or short array,
    ''' a non-numeric value, or a format that Format rejects.
    ''' </summary>
    Private Function FormatValeur(ByVal TParm() As String) As String
        Try
            If TParm Is Nothing OrElse TParm.Length < 3 Then
                Return "nc"
            End If
            If IsNumeric(TParm(1).Replace(".", ",")) Then
                Try
                    Return Format(CSng(TParm(1).Replace(".", ",")), TParm(2))
                Catch ex As Exception
                    ' parm(2) est invalide
                    Return "nc"
                End Try
            End If
            Return "nc" ' Pas numérique 
        Catch ex As Exception
            Return "nc"
        End Try
    End Function
    ''' <summary>
    ''' The first Replace collapses '' to ', so an empty literal such as f('') becomes f('); the
    ''' three ReplaceChaine calls target exactly the (') (', and ,') forms this leaves. For a
    ''' numeric result type, commas are turned into dots. On any exception, the preprocessed Phrase
    ''' is returned.
    ''' </summary>
    Private Function GestionF(ByVal Phrase As String) As String
        Try
            Phrase = Strings.Replace(Phrase, "''", "'")
            Phrase = MyEditeurFonctions.ReplaceChaine(Phrase, "(')", "('')")
            Phrase = MyEditeurFonctions.ReplaceChaine(Phrase, "(',", "('',")
            Phrase = MyEditeurFonctions.ReplaceChaine(Phrase, ",')", ",'')")
            With New Parseur.ClasseParseur
                .Phrase = Phrase.Replace(vbCr, "").Replace(vbLf, "")
                .Calcule()
                GestionF = .Resultat
                If Parseur.MyVariable.IsTypeNumeric(Parseur.MyVariable.GetTypeVariable(.RenvoiType)) Then
                    GestionF = MyCodeFonctions.ReplaceChaine(GestionF, ",", ".")
                End If
            End With
        Catch ex As Exception
            Return Phrase
        End Try
    End Function
    ''' <summary>
    ''' Starts after the first '(' and cuts at commas only at the outer level (ipar = 1), ending at
    ''' the ')' that brings the depth to 0. Quoted text is copied with its quotes, so commas and
    ''' parentheses inside a literal neither split nor change the depth. An argument beyond
    ''' UBound(TParm) throws InvalidCastException.
    ''' </summary>
    Public Sub AlimenteMacro(ByVal St As String, ByRef TParm() As String, ByVal fin As Int32)
        Dim Pos As Integer = InStr(1, St, "(") + 1
        Dim ipar As Integer = 1
        Dim Str As String = ""
        Dim CompteurPar As Integer = 1
        Do While ipar > 0 And Pos <= Len(St)
            If Mid(St, Pos, 1) = ")" Then
                ipar = ipar - 1
                If ipar = 0 Then
                    If CompteurPar <= UBound(TParm) Then
                        TParm(CompteurPar) = Str
                    Else
                        Throw New InvalidCastException("ERREUR: Trop de paramètres dans l'appel de la macro :" + St)
                    End If
                    fin = Pos
                    Exit Sub
                End If
                Str += ")"
            ElseIf Mid(St, Pos, 1) = "(" Then
                ipar = ipar + 1
                Str += "("
            ElseIf Mid(St, Pos, 1) = "'" Then ' Parenthèse(s) entre apostrophes
                Str += "'"
                Pos += 1
                Do While Mid(St, Pos, 1) <> "'" And Pos <= Len(St)
                    Str += Mid(St, Pos, 1)
                    Pos += 1
                Loop
                Str += "'"
            ElseIf Mid(St, Pos, 1) = """" Then ' Parenthèse(s) entre guillemets
                Str += """"
                Pos += 1
                Do While Mid(St, Pos, 1) <> """" And Pos <= Len(St)
                    Str += Mid(St, Pos, 1)
                    Pos += 1
                Loop
                Str += """"
            ElseIf Mid(St, Pos, 1) = "," And ipar = 1 Then
                If CompteurPar > UBound(TParm) Then
                    Throw New InvalidCastException("ERREUR: Trop de paramètres")
                End If
                TParm(CompteurPar) = Str
                Str = ""
                CompteurPar = CompteurPar + 1
            Else
                Str = Str + Mid(St, Pos, 1)
            End If
            Pos = Pos + 1
        Loop
    End Sub
#End Region
#Region "Gestion des évènements exéepté Propriety Event"
    ''' <summary>
    ''' VB events can only be raised inside their declaring class, so each on... method raises its
    ''' event for outside callers.
    ''' </summary>
    Public Class MyEventRaiser
        Public Event VisualiserPGM(ByVal Code As String)
        Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
        Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
        Public Sub onCompile(ByVal StrCode As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
            RaiseEvent Compile(StrCode, Silent, Forced)
        End Sub
        ''' <summary>
        ''' Raises Compile with both Silent and Forced set to True.
        ''' </summary>
        Public Sub onCompile(ByVal StrCode As String)
            RaiseEvent Compile(StrCode, True, True)
        End Sub
        Public Sub onCopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)
            RaiseEvent CopieFicSansDecomp(TabIn, TabOut, KeepVars)
        End Sub
        Public Sub onVisualiserPGM(ByVal StrCode As String)
            RaiseEvent VisualiserPGM(StrCode)
        End Sub
    End Class
#End Region
#Region "Gestion souris pour redimensionnement"
    Public Enum ModeDeplacementObjet
        CoinHautGauche
        CoinHautDroit
        CoinBasGauche
        CoinBasDroit
        MilieuHaut
        MilieuBas
        MilieuDroit
        MilieuGauche
        Milieu
        Normal
    End Enum
#End Region
#Region "Rotation et retournement"
    Public Enum TypeRotation
        Flip0 = 0
        Flip90 = 1
        Flip180 = 2
        Flip270 = 3
        ReflectionVerticale = 4
        ReflectionHorizontale = 5
        RetourneY = 6
        ''' <summary>
        ''' RetourneX repeats RetourneY's value 6, so the two compare equal.
        ''' </summary>
        RetourneX = 6
        Aucune = 8
    End Enum
#End Region


End Module
