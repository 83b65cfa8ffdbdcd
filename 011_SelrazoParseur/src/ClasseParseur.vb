' Turns a formula string into a packed array of integer tokens and evaluates it: arithmetic and
' comparisons by recursive descent, and logical formulas by a separate pass that combines And, Or
' and Not. Setting Phrase runs Conversion, then IsLogicSynt to pick the evaluator, then Calcule,
' which stores the result in mValeur. Valeur, Term, Nmbre and GetParams share one cursor, sntA.P:
' each starts at a given index and leaves P on the first token it did not consume, and its caller
' resumes there. PasseVariables must come before Phrase so that variable names are recognised;
' PasseVariablesValues or PasseValues then refresh values before Calcule().
Imports Selrazo.Config
Imports Selrazo.Parseur.Fonctions.FonctionsDivers
Public Class ClasseParseur
    ''' <summary>
    ''' Syntaxe
    ''' </summary>
    Public Structure SYNTAXFORMULE
        ''' <summary>
        ''' One code per slot from index 1, with slot 0 left unused. Text outside quotes is stored
        ''' as character codes and text inside quotes as encoded bytes. Names become codes from
        ''' TabFonctions and TabLogiques, the k-th entry of mVarsArray becomes 1000 + k, and a 0
        ''' after the last token marks the end for every reader. Digits stay one per slot and Nmbre
        ''' assembles them, so 12 is stored as the codes of 1 and 2.
        ''' </summary>
        Dim T() As Integer
        ''' <summary>
        ''' Shared read cursor. Each reader leaves P on the first token it did not consume.
        ''' Conversion sets it to 1 on success and to the failing character position on error.
        ''' </summary>
        Dim P As Integer '(position du curseur)
    End Structure
    ''' <summary>
    ''' Rebuilt by every Conversion. Evaluation moves its cursor, so calls on one instance must not
    ''' overlap.
    ''' </summary>
    Public sntA As SYNTAXFORMULE
    Public mPhrase As String
    Public mErreur As String
    ''' <summary>
    ''' Valeur calculée de la syntaxe
    ''' </summary>
    ''' <remarks></remarks>
    Public mValeur As Object
    ''' <summary>
    ''' Variables in the order ToArraySortByLength returns them. Token 1000 + k points at entry k,
    ''' so this order must stay fixed between Conversion and evaluation. Conversion tries the names
    ''' in this order and takes the first that matches, which decides between a name and a longer
    ''' name that begins with it.
    ''' </summary>
    Public mVarsArray As New MyVariablesArray
    ''' <summary>
    ''' Each variable Conversion met in the phrase, added once however often it appears.
    ''' </summary>
    Public mVarsArrayUsed As New MyVariablesArray
    ''' <summary>
    ''' For each entry k of mVarsArray, that variable's index in the MyVariables given to
    ''' PasseVariables; PasseVariablesValues and PasseValues use it to fetch values from the
    ''' caller's ordering.
    ''' </summary>
    Public mVarsArrayIndex As New ArrayList
    Public mVarsArrayIndex2 As New ArrayList
    ''' <summary>
    ''' Set when a Conversion runs to its end; both Calcule overloads do nothing while it is False.
    ''' </summary>
    Public IsConvert As Boolean
    ''' <summary>
    ''' Chooses ValLogic over Valeur in Calcule; only IsLogicSynt sets it.
    ''' </summary>
    Public IsLogic As Boolean
    Public IsSorted As Boolean = False
    ''' <summary>
    ''' True when the phrase references a variable or a statistical RAN function; Calcule() without
    ''' an argument recomputes only then.
    ''' </summary>
    Public IsUseVariable As Boolean
    ''' <summary>
    ''' Raised with mErreur when Conversion, Valeur or ValLogic fails.
    ''' </summary>
    Public Event Erreur(ByVal Message As String)

    ''' <summary>
    ''' Gestion de l'encodage utilisé
    ''' </summary>
    ''' <remarks></remarks>
    Public Encode As System.Text.Encoding = System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)
    ''' <summary>
    ''' Passed to each variable's GetValue when Nmbre reads it, and replaced by PasseVariables.
    ''' Quoted literals use Encode instead: Conversion writes their bytes with it and Nmbre decodes
    ''' them with it, so literal text comes back intact only while that one field serves both steps.
    ''' </summary>
    Public Text As System.Text.Encoding = System.Text.Encoding.GetEncoding(Config.Déclarations.CONFIG.GENERAL.EncodageSELRAZO)

    ''' <summary>
    ''' Mutateur/Accesseur de la phrase à parser
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Phrase As String
        Get
            Return mPhrase
        End Get
        Set(ByVal MaPhrase As String)
            mPhrase = MaPhrase
            ' IsUseVariable is cleared first because Conversion sets it again only when it meets a
            ' variable or RAN function. The order matters: IsLogicSynt scans the tokens Conversion
            ' has just written, and Calcule(True) evaluates at once, whether or not variables are
            ' used.
            Me.IsUseVariable = False
            Conversion()
            IsLogicSynt()
            Calcule(True)
        End Set
    End Property

    ''' <summary>
    ''' Accesseur du résultat
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Resultat As Object
        Get
            ' Holds what the last Calcule stored; reading it evaluates nothing.
            Return Me.mValeur
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Retourne le message d'erreur
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property MessageErreur As String
        Get
            Return mErreur
        End Get
        Set(ByVal value As String)
            mErreur = value
        End Set
    End Property

    ''' <summary>
    ''' Retourne le type de la phrase à parser
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overridable Function RenvoiType() As String
        ' Guesses the result type from the first telling token instead of evaluating. A leading
        ' '.' gives Numeric and a leading quote gives C; otherwise tokens are scanned from slot 1,
        ' the first filled slot. For example (X*2) skips '(' and reports Numeric because X is
        ' followed by '*'.
        Dim i As Integer = 1
        If Mid(Trim(mPhrase), 1, 1) = "." Then
            Return "Numeric"
        ElseIf Mid(Trim(mPhrase), 1, 1) = "'" Then
            Return "C"
        End If
        Do While True
            ' A variable decides by the token after it. A comparison or logic code from 900 up, or
            ' '*', '-', '/' or '^', means Numeric; anything else, '+' included, reports the
            ' variable's own type, so X+1 gives X's type. A successful Conversion writes a 0 after
            ' the last token, so a variable is never in the last slot and this branch returns.
            If sntA.T(i) >= 1000 Then
                If UBound(sntA.T) > i Then
                    If sntA.T(i + 1) >= 900 Then
                        Return "Numeric"
                    Else
                        If sntA.T(i + 1) = 42 _
                            Or sntA.T(i + 1) = 45 _
                            Or sntA.T(i + 1) = 47 _
                            Or sntA.T(i + 1) = 94 _
                            Then
                            Return "Numeric"
                        ElseIf sntA.T(i + 1) = 0 Then
                            Return CType(mVarsArray.Item(sntA.T(i) - 1000).mType, MyVariable.TypeDeVariable).ToString
                        Else
                            Return CType(mVarsArray.Item(sntA.T(i) - 1000).mType, MyVariable.TypeDeVariable).ToString
                        End If
                    End If
                End If
            Else
                ' A function call reports C when TabFonctions marks that function as returning
                ' characters, else Numeric.
                If sntA.T(i) >= 300 Then
                    If TabFonctions.IsReturnTypeDeLaFonctionCaractere(sntA.T(i)) Then
                        Return "C"
                    Else
                        Return "Numeric"
                    End If
                ElseIf sntA.T(i) >= 48 And sntA.T(i) <= 57 _
               Or sntA.T(i) = 46 Or sntA.T(i) = 45 Then
                    Return "Numeric"
                ElseIf sntA.T(i) = 0 Then
                    ' Reaching the terminator without a telling token, as with (), gives an empty
                    ' type and sets the message but raises no event.
                    Me.mErreur = "Erreur: Problème de syntaxe"
                    Return ""
                End If
                ' Any other token, such as '(' or ')', is skipped.
                i = i + 1
            End If
        Loop
    End Function

    ''' <summary>
    ''' Effectue le calcul de la phrase (avec des valeurs de variables si elle existe)
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Calcule(ByVal Forced As Boolean)
        ' Evaluates into mValeur when forced or when the phrase uses variables or random draws;
        ' Phrase calls it forced, so a constant formula gets its value once. Nothing happens
        ' before a successful Conversion.
        If IsConvert = False Then
            Exit Sub
        End If
        If Forced = True Or IsUseVariable = True Then
            If Me.IsLogic = False Then
                mValeur = Me.Valeur(1)
            Else
                mValeur = ValLogic()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes after new values are passed in. A formula without variables or random draws keeps
    ''' the value computed when Phrase was set.
    ''' </summary>
    Public Sub Calcule()
        If IsConvert = False Then
            Exit Sub
        End If
        If IsUseVariable = True Then
            If Me.IsLogic = False Then
                mValeur = Me.Valeur(1)
            Else
                mValeur = ValLogic()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Passe le tableau de variables
    ''' </summary>
    ''' <param name="Vars"></param>
    ''' <remarks></remarks>
    Public Overridable Sub PasseVariables(ByVal Vars As MyVariables, ByVal Text As System.Text.Encoding)
        ' Replaces the variable list and the encoding that Nmbre passes to GetValue. It has to run
        ' before Phrase is set, since Conversion recognises only names in mVarsArray and the
        ' tokens store positions in it.
        Me.Text = Text
        'Crée un tableau avec l'indice des variables
        mVarsArray = Vars.ToArraySortByLength
        Me.mVarsArrayIndex.Clear()
        For i = 0 To mVarsArray.Count - 1
            ' Records where each sorted entry sits in Vars. If Vars holds A then LONGNAME, and the
            ' sorted array holds LONGNAME then A, the list becomes 1, 0.
            Me.mVarsArrayIndex.Add(Vars.IndiceVariable(mVarsArray(i).Nom))
        Next

    End Sub
    ''' <summary>
    ''' Passe les valeurs des variables
    ''' </summary>
    ''' <param name="Vars"></param>
    ''' <remarks></remarks>
    Public Overridable Sub PasseVariablesValues(ByVal Vars As MyVariables)
        For i = 0 To mVarsArray.Count - 1
            ' Swaps in whole entries from Vars by the recorded indices, keeping each one at the
            ' position its tokens point to.
            mVarsArray.Item(i) = Vars.Item(Me.mVarsArrayIndex(i))
        Next
    End Sub
    Public Overridable Sub PasseValues(ByVal TableRow() As String)
        For i = 0 To mVarsArray.Count - 1
            ' Writes strings from a row straight into the entries' values. TableRow is indexed in
            ' the caller's variable order, so it must be longer than the highest recorded index.
            mVarsArray.Item(i).Valeur = TableRow(Me.mVarsArrayIndex(i))
        Next
    End Sub
    ''' <summary>
    ''' Fonction convertissant la phrase à parser.
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub Conversion()
        ' Walks the phrase one character at a time and packs tokens into sntA.T. Outside quotes,
        ' letters, '_', '=', '>' and '<' start a name, tried as a function, then a logical word or
        ' comparison, then a variable. Every other character outside quotes is stored as its code,
        ' and spaces are dropped. With a variable X, 2 + x*3 becomes the codes of 2 and +, then
        ' 1000, the codes of * and 3, and 0.
        Dim Phrase As String = mPhrase
        'Purge de la phrase (Mise en minuscule, ...)
        Dim A As String = LCase(mPhrase)
        Dim PosFonction, ind, i As Integer
        ' InQuote is indexed from 0, so character i of the phrase is InQuote(i - 1); quoted text
        ' keeps its spaces and its letters.
        Dim InQuote As Config.MyBooleanArray = MyCodeFonctions.InQuoteArray(A, "'")
        Dim Ind0 As Integer
        Dim ii As Long = A.Length
        Dim j As String
        Dim jj As String
        With sntA
            ' Room for 32767 slots while converting; the array is cut down to the used size at the
            ' end.
            ReDim .T(32767)
        End With

        For i = 1 To ii
            ' ind is the next free slot. It rises for every character and steps back for each
            ' skipped space, so tokens stay contiguous from slot 1.
            ind = ind + 1
            j = Mid(A, i, 1)
            jj = Mid(Phrase, i, 1)
            If j = " " And Not InQuote(i - 1) Then
                ind = ind - 1
            ElseIf Not (j >= "a" And j <= "z" _
                Or j = "_" _
                Or j = "=" Or j = ">" Or j = "<") _
                Or InQuote(i - 1) Then
                If Not InQuote(i - 1) Then
                    ' Outside quotes the lower-cased character's code is stored, so digits,
                    ' operators, '.', ',' and parentheses are single-slot tokens.
                    sntA.T(ind) = Asc(j)
                Else
                    ' Inside quotes the original-case character from Phrase is encoded with Encode
                    ' and each byte takes its own slot. ind then jumps by the extra bytes, so a
                    ' character encoded as two bytes fills ind and ind + 1.
                    Dim a2 As Byte() = Encode.GetBytes(jj)
                    For k As Integer = 0 To a2.Length - 1
                        Me.sntA.T(ind + k) = a2(k)
                    Next
                    ind = ind + (a2.Length - 1)
                End If
            Else
                Dim fc As Integer
                ' Names are matched at the current position of the lower-cased text, a function
                ' first and a logical word second.
                fc = TabFonctions.StartsWithAvecParentheseIndex(A.Substring(i - 1))
                Dim fl As Integer = TabLogiques.StartsWithIndex(A.Substring(i - 1))
                ' When the plain lookup returns code 909, the parenthesised lookup is run again on
                ' the text with ' (' collapsed to '(', and its result replaces the first one.
                If fl = 909 Then
                    fl = TabLogiques.StartsWithAvecParentheseIndex((A.Substring(i - 1)).Replace(" (", "("))
                End If
                If fc > 0 Then
                    sntA.T(ind) = fc
                    ' Statistical RAN* functions (random draws) mark the formula for recomputation, so
                    ' Calcule() recomputes it even when no variable is used.
                    If TabFonctions(fc).TypeDeLaFonction = MyTabFonc.TypeDeFonction.Statistique And TabFonctions(fc).NomDeLaFonction.ToUpper.StartsWith("RAN") Then
                        IsUseVariable = True
                    End If
                    ' Skips the rest of the name, and the For adds one more. A four-letter name
                    ' found at character 3 leaves the next read at character 7.
                    i = i + (TabFonctions(fc).NomDeLaFonction.Length - 1)
                ElseIf fl > 0 Then
                    sntA.T(ind) = fl
                    ' The logical name is measured trimmed, so padding in the table does not
                    ' swallow the characters that follow.
                    i = i + (TabLogiques(fl).NomDeLaFonction.Trim.Length - 1)

                ElseIf mVarsArray.Count > 0 Then
                    ' Tries each variable in mVarsArray order and takes the first whose name
                    ' starts exactly here.
                    For Ind0 = 0 To mVarsArray.Count - 1
                        'Si on tombe sur un débit alors on lui donne sa valeur.
                        PosFonction = InStr(Mid(A, i, Len(A) - i + 1).ToUpper, mVarsArray.Item(Ind0).Nom)
                        If PosFonction = 1 Then
                            sntA.T(ind) = 1000 + Ind0
                            i = i + (mVarsArray.Item(Ind0).Nom.Length - 1)
                            ' Contains stops a repeated name from adding its variable twice.
                            If mVarsArrayUsed.Contains(mVarsArray.Item(Ind0)) = False Then
                                mVarsArrayUsed.Add(mVarsArray.Item(Ind0))
                            End If
                            Me.IsUseVariable = True
                            Exit For
                        End If
                    Next
                    ' When the For runs out without Exit For, Ind0 equals Count, meaning no
                    ' variable matched. P then records the character position and T is reduced to
                    ' one slot before the error is reported; IsConvert is not set on this path.
                    If Ind0 > mVarsArray.Count - 1 Then
                        sntA.P = i
                        ReDim sntA.T(0)
                        GoTo AfficheErreur
                    End If
                End If
            End If
        Next
        IsConvert = True
        ' Cuts the array just past the last token, writes the 0 terminator there and points P at
        ' the first token. For 2+3 the array ends as the unused slot 0, the codes of 2, + and 3,
        ' and then 0.
        ReDim Preserve sntA.T(ind + 1)
        sntA.T(ind + 1) = 0
        sntA.P = 1
        Exit Sub
AfficheErreur:
        Me.mErreur = "Un problème est survenu lors de la conversion"
        RaiseEvent Erreur(Me.mErreur)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Collects the argument values of a call and leaves P on its closing ')'. It accepts the
    ''' function token's index (from Nmbre) or the index just after it (from the If operator),
    ''' checking both for '('. For Max(1,2), P moves onto 1 and Fin is the index of the ')'. Nmbre
    ''' reads 1 and stops on ','. IsNextParam accepts the comma, and Nmbre reads 2 from the slot
    ''' after it and stops on ')'. P is no longer below Fin, so the list is 1, 2.
    ''' </summary>
    Public Function GetParams(ByVal i As Integer) As Collections.ArrayList
        Dim al As New Collections.ArrayList
        sntA.P = i
        If Me.sntA.T(Me.sntA.P + 1) = 40 Then '(
            Me.sntA.P += 2
        ElseIf Me.sntA.T(Me.sntA.P) = 40 Then '(
            Me.sntA.P += 1
        End If
        ' An empty call returns an empty list with P stepped past the ')', so f() has no
        ' arguments.
        If Me.sntA.T(Me.sntA.P) = 41 Then ')
            Me.sntA.P += 1
            Return al
        End If
        ' Each argument is read with Nmbre, which takes one operand and stops at +, -, * or /.
        ' Reading stops at the call's own ')', so in Substr(Upcase(NOM),2) the ',' after Upcase's
        ' ')' goes to Substr.
        Dim Fin As Integer = Search41(Me.sntA.P)
        al.Add(Me.Nmbre(Me.sntA.P))
        Do While Me.sntA.P < Fin AndAlso IsNextParam() = True
            al.Add(Me.Nmbre(Me.sntA.P + 1))
        Loop
        Return al
    End Function
    ''' <summary>
    ''' Same walk as the untyped overload, but every argument is converted with CDbl or CStr
    ''' according to ForcedType. The If operator thus compares the left value against a list of the
    ''' same type; a non-numeric argument under a numeric type makes CDbl throw.
    ''' </summary>
    Public Function GetParams(ByVal i As Integer, ByVal ForcedType As MyVariable.TypeDeVariable) As Collections.ArrayList
        Dim al As New Collections.ArrayList
        sntA.P = i
        If Me.sntA.T(Me.sntA.P + 1) = 40 Then '(
            Me.sntA.P += 2
        ElseIf Me.sntA.T(Me.sntA.P) = 40 Then '(
            Me.sntA.P += 1
        End If
        If Me.sntA.T(Me.sntA.P) = 41 Then ')
            Me.sntA.P += 1
            Return al
        End If
        Dim Fin As Integer = Search41(Me.sntA.P)
        If MyVariable.IsTypeNumeric(ForcedType) Then
            al.Add(CDbl(Me.Nmbre(Me.sntA.P)))
            Do While Me.sntA.P < Fin AndAlso IsNextParam() = True
                al.Add(CDbl(Me.Nmbre(Me.sntA.P + 1)))
            Loop
        Else
            al.Add(CStr(Me.Nmbre(Me.sntA.P)))
            Do While Me.sntA.P < Fin AndAlso IsNextParam() = True
                al.Add(CStr(Me.Nmbre(Me.sntA.P + 1)))
            Loop
        End If
        Return al

    End Function
    ''' <summary>
    ''' Tells GetParams whether another argument follows. On a ')' followed by ',' it steps P onto
    ''' the comma, which happens after a nested call or group argument, as in Max((1),2). On a ','
    ''' it leaves P there; anything else returns the default False.
    ''' </summary>
    Public Function IsNextParam() As Boolean
        If Me.sntA.T(Me.sntA.P) = 41 Then
            If Me.sntA.T.Length > Me.sntA.P Then
                If Me.sntA.T(Me.sntA.P + 1) = 44 Then
                    Me.sntA.P += 1
                    Return True
                End If
            End If
        ElseIf Me.sntA.T(Me.sntA.P) = 44 Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Reads one operand starting at i. The operand can be a function call, a variable, a
    ''' parenthesised group, an unsigned number with an optional decimal part and '^' exponent, or a
    ''' quoted string. The result is Nothing when the argument count fits no form of the call, or
    ''' when a variable holds its empty marker. On return P sits on the first unread token, where
    ''' Term looks for '*' or '/'.
    ''' </summary>
    Public Overridable Function Nmbre(ByVal i As Integer) As Object
        '' Vérifie que c'est un fonction à plusieurs parametres
        ''   Exemple : Max(1,2,3)
        If Me.sntA.T(i) >= 300 And Me.sntA.T(i) < 1000 Then
            ' Every Case below sets the result only when the argument count matches a supported
            ' form; otherwise the value stays Nothing, which Term hands straight back. Each Case
            ' then copies P into i, so the checks after the Select continue from the closing ')'.
            Dim al As Collections.ArrayList = Me.GetParams(i)
            Select Case Me.sntA.T(i)
                Case 300
                    If al.Count = 1 Then
                        ' The trigonometric codes take and give angles in radians, as the Math
                        ' methods do; code 304 is the natural logarithm.
                        Nmbre = Math.Cos(CDbl(al(0)))
                    End If
                    i = Me.sntA.P
                Case 301
                    If al.Count = 1 Then
                        Nmbre = Math.Sin(CDbl(al(0)))
                    End If
                    i = Me.sntA.P
                Case 302
                    If al.Count = 1 Then
                        Nmbre = Math.Tan(CDbl(al(0)))
                    End If
                    i = Me.sntA.P
                Case 303
                    If al.Count = 1 Then
                        Nmbre = Math.Atan(CDbl(al(0)))
                    End If
                    i = Me.sntA.P
                Case 304
                    If al.Count = 1 Then
                        Nmbre = Math.Log(CDbl(al(0)))
                    End If
                    i = Me.sntA.P
                Case 305
                    If al.Count = 1 Then
                        Nmbre = Math.Exp(CDbl(al(0)))
                    End If
                    i = Me.sntA.P
                Case 306
                    If al.Count = 1 Then
                        Nmbre = Math.Sqrt(CDbl(al(0)))
                    End If
                    i = Me.sntA.P
                Case 307 'DateSerial
                    If al.Count = 3 Then
                        ' Dates travel as OLE Automation numbers from ToOADate: whole days plus
                        ' the time of day as a fraction. Arguments come in the order month, day,
                        ' year, since al(2) is passed as the year.
                        Nmbre = DateSerial(al(2), al(0), al(1)).ToOADate
                    End If
                    i = Me.sntA.P
                Case 308 'DatePart
                    If al.Count = 1 Then
                        Nmbre = Microsoft.VisualBasic.DateAndTime.Day(Date.FromOADate(al(0)))
                    End If
                    i = Me.sntA.P
                Case 309 'Combinaison
                    If al.Count = 2 Then
                        Nmbre = Combinaison(al.Item(0), al.Item(1))
                    End If
                    i = Me.sntA.P
                Case 310
                    If al.Count = 2 Then
                        ' Mid counts from 1, so code 310 on 'abcd' with 2 gives bcd. Code 721 uses
                        ' the 0-based Substring and gives cd for the same arguments.
                        Nmbre = CStr(Microsoft.VisualBasic.Mid(CStr(al.Item(0)), CInt(al.Item(1))))
                    ElseIf al.Count = 3 Then
                        Nmbre = CStr(Microsoft.VisualBasic.Mid(CStr(al.Item(0)), CInt(al.Item(1)), CInt(al.Item(2))))
                    End If
                    i = Me.sntA.P
                Case 311
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).Length
                    End If
                    i = Me.sntA.P
                Case 312
                    If al.Count = 1 Then
                        Nmbre = Microsoft.VisualBasic.Chr(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 313
                    If al.Count = 1 Then
                        Nmbre = Microsoft.VisualBasic.Asc(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 314
                    If al.Count = 1 Then
                        Nmbre = Math.Abs(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 315
                    If al.Count = 1 Then
                        ' CInt rounds halves to the even neighbour, so 2.5 gives 2 and 3.5 gives
                        ' 4.
                        Nmbre = CInt(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 316
                    If al.Count = 0 Then
                        Nmbre = Date.Now.ToOADate
                    End If
                    i = Me.sntA.P
                Case 317 'TimeSerial
                    If al.Count = 3 Then
                        Nmbre = TimeSerial(CInt(al.Item(0)), CInt(al.Item(1)), CInt(al.Item(2))).ToOADate
                    End If
                    i = Me.sntA.P
                Case 318 'Couleur RGB
                    If al.Count = 3 Then
                        ' RGB packs the three components into one integer, with red in the lowest
                        ' byte.
                        Nmbre = RGB(CInt(al.Item(0)), CInt(al.Item(1)), CInt(al.Item(2)))
                    End If
                    i = Me.sntA.P
                Case 400
                    If al.Count = 1 Then
                        Nmbre = DateAndTime.Year(Date.FromOADate(al(0)))
                    End If
                    i = Me.sntA.P
                Case 401
                    If al.Count = 2 Then
                        Nmbre = RanF(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 402
                    If al.Count = 1 Then
                        Nmbre = RanT(al(0))
                    End If
                    i = Me.sntA.P
                Case 403
                    'Factoriel
                    If al.Count = 1 Then
                        Nmbre = Factoriel(al(0))
                    End If
                    i = Me.sntA.P
                Case 404
                    If al.Count = 2 Then
                        Nmbre = Beta(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 405 'UTCNow
                    If al.Count = 0 Then
                        Dim ltemp As Date = Date.UtcNow
                        Nmbre = ltemp.ToOADate
                    End If
                    i = Me.sntA.P
                Case 406 'heure du jour  
                    If al.Count = 0 Then
                        Dim ltemp As Date = DateAndTime.TimeOfDay
                        Nmbre = ltemp.ToOADate
                    End If
                    i = Me.sntA.P

                Case 407 'scan
                    If al.Count = 2 Then
                        Nmbre = Trim(Scan(al(0), al(1), " "))
                    ElseIf al.Count = 3 Then
                        Nmbre = Trim(Scan(al(0), al(1), al(2)))
                    End If
                    i = Me.sntA.P
                Case 408
                    If al.Count = 1 Then
                        Nmbre = Trim(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 409
                    If al.Count = 1 Then
                        Nmbre = Math.Ceiling(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 410
                    If al.Count = 1 Then
                        Nmbre = Date.FromOADate(al(0)).Hour
                    End If
                    i = Me.sntA.P
                Case 411
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0))
                    ElseIf al.Count = 2 Then
                        Nmbre = Format(al.Item(0), CStr(al.Item(1)))
                    End If
                    i = Me.sntA.P
                Case 412 'IsNumeric
                    If al.Count = 1 Then
                        If Not al.Item(0) = Nothing Then
                            'Test pour valider si la conversion en nbre peut marcher
                            al.Item(0) = CStr(al.Item(0)).Replace(".", ",")
                            If IsNumeric(al.Item(0)) Then
                                Nmbre = CDbl(al.Item(0))
                            End If
                        End If
                    End If
                    i = Me.sntA.P
                Case 500
                    'Mois
                    If al.Count = 1 Then
                        Nmbre = Month(Date.FromOADate(al(0)))
                    End If
                    i = Me.sntA.P
                Case 502 'ProbN
                    If al.Count = 3 Then
                        Nmbre = ProbN(al(0), al(1), al(2))
                    End If
                    i = Me.sntA.P
                Case 503 'ProbF
                    If al.Count = 3 Then
                        Nmbre = ProbF(al(0), al(1), al(2))
                    End If
                    i = Me.sntA.P
                Case 504 'ProbT
                    If al.Count = 2 Then
                        Nmbre = ProbT(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 505 'RanBeta1
                    Dim temp(1) As Object

                    If al.Count = 2 Then
                        Nmbre = RanBeta1(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 506 'RanBeta2

                    If al.Count = 2 Then
                        Nmbre = RanBeta2(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 507 'RanLogNor
                    If al.Count = 2 Then
                        Nmbre = RanLogNor(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 508
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).ToLower
                    End If
                    i = Me.sntA.P
                Case 509
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).ToUpper
                    End If
                    i = Me.sntA.P
                Case 510, 713
                    If al.Count = 2 Then
                        ' Searches for the first argument inside the second and returns a 0-based
                        ' index, or -1 if it is absent: ('b','abc') gives 1.
                        Nmbre = CStr(al.Item(1)).IndexOf(CStr(al.Item(0)))
                    ElseIf al.Count = 3 Then
                        Nmbre = CStr(al.Item(1)).IndexOf(CStr(al.Item(0)), CInt(al.Item(2)))
                    End If
                    i = Me.sntA.P
                Case 511
                    If al.Count = 1 Then
                        Nmbre = Space(CInt(al.Item(0)))
                    End If
                    i = Me.sntA.P
                Case 512
                    If al.Count = 3 Then
                        Dim d1 As Date = Date.FromOADate(al.Item(1))
                        Dim d2 As Date = Date.FromOADate(al.Item(2))
                        ' The unit is chosen by its first three letters, upper-cased, in French or
                        ' English (JOU or DAY, HEU or HOU, and so on). A unit shorter than three
                        ' letters makes Substring throw, which the handler of the calling Valeur
                        ' or ValLogic catches. An unknown unit leaves the result Nothing.
                        Select Case DirectCast(CStr(al.Item(0)).ToUpper.Substring(0, 3), String)

                            Case "TRI", "QUA"
                                Nmbre = DateDiff(DateInterval.Quarter, d1, d2)
                            Case "ANN", "YEA"
                                Nmbre = DateDiff(DateInterval.Year, d1, d2)
                            Case "MON", "MOI"
                                Nmbre = DateDiff(DateInterval.Month, d1, d2)
                            Case "DAY", "JOU"
                                Nmbre = DateDiff(DateInterval.Day, d1, d2)
                            Case "HEU", "HOU"
                                ' Hours, minutes, seconds and milliseconds are whole totals from d1
                                ' to d2, as DateDiff counts: dates 26 hours apart give 26.
                                Dim t As TimeSpan = d2.Subtract(d1)
                                Nmbre = CLng(Fix(t.TotalHours))
                            Case "MIN"
                                Dim t As TimeSpan = d2.Subtract(d1)
                                Nmbre = CLng(Fix(t.TotalMinutes))
                            Case "SEC"
                                Dim t As TimeSpan = d2.Subtract(d1)
                                Nmbre = CLng(Fix(t.TotalSeconds))
                            Case "MIL"
                                Dim t As TimeSpan = d2.Subtract(d1)
                                Nmbre = CLng(Fix(t.TotalMilliseconds))
                        End Select

                    End If
                    i = Me.sntA.P
                Case 513
                    If al.Count = 1 Then
                        Nmbre = LTrim(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 514
                    If al.Count = 1 Then
                        Nmbre = RTrim(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 515
                    If al.Count = 2 Then
                        ' Math.Round rounds halves to even by default, so 2.5 gives 2; with two
                        ' arguments the second is the number of decimals.
                        Nmbre = Math.Round(al.Item(0), al.Item(1))
                    ElseIf al.Count = 1 Then
                        Nmbre = Math.Round(al.Item(0))
                    End If
                    i = Me.sntA.P
                Case 516
                    If al.Count = 2 Then
                        Nmbre = Microsoft.VisualBasic.Right(al.Item(0), al.Item(1))
                    End If
                    i = Me.sntA.P
                Case 517
                    If al.Count = 1 Then
                        ' Boolean results become 1 or 0 through -CInt, since True converts to -1.
                        Nmbre = -CInt(MakeLibrary(CStr(al.Item(0))))
                    End If
                    i = Me.sntA.P
                Case 518
                    If al.Count = 1 Then
                        Nmbre = -CInt(RemoveLibrary(CStr(al.Item(0))))
                    End If
                    i = Me.sntA.P
                Case 600
                    If al.Count = 2 Then
                        Nmbre = RanNor(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 601
                    If al.Count = 0 Then
                        Nmbre = RanUni()
                    End If
                    i = Me.sntA.P
                Case 602
                    If al.Count = 1 Then
                        Nmbre = RanExpo(al(0))
                    End If
                    i = Me.sntA.P
                Case 603
                    If al.Count = 1 Then
                        Nmbre = RanGamma(al(0))
                    End If
                    i = Me.sntA.P
                Case 604
                    If al.Count = 0 Then
                        Nmbre = RanCauchy()
                    End If
                    i = Me.sntA.P
                Case 605
                    If al.Count = 2 Then
                        Nmbre = RanBinom(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 606 'Minute
                    If al.Count = 1 Then
                        Nmbre = DateAndTime.Minute(Date.FromOADate(al(0)))
                    End If
                    i = Me.sntA.P
                Case 607 'Seconde
                    If al.Count = 1 Then
                        Nmbre = DateAndTime.Second(Date.FromOADate(al(0)))
                    End If
                    i = Me.sntA.P
                Case 608 'Format
                    If al.Count = 2 Then
                        Nmbre = Format(al.Item(0), CStr(al.Item(1)))
                    End If
                    i = Me.sntA.P
                Case 700
                    If al.Count = 1 Then
                        Nmbre = RanUnid(al(0))
                    End If
                    i = Me.sntA.P
                Case 701
                    If al.Count = 1 Then
                        Nmbre = RanBernouilli(al(0))
                    End If
                    i = Me.sntA.P
                Case 702
                    If al.Count = 1 Then
                        Nmbre = RanKhi2(al(0))
                    End If
                    i = Me.sntA.P
                Case 703
                    If al.Count = 1 Then
                        Nmbre = RanWeibull(al(0))
                    End If
                    i = Me.sntA.P
                Case 704
                    If al.Count = 0 Then
                        Nmbre = RanGumbel()
                    End If
                    i = Me.sntA.P
                Case 705
                    If al.Count = 2 Then
                        Nmbre = ProbKhi2(al(0), al(1))
                    End If
                    i = Me.sntA.P
                Case 706
                    If al.Count = 3 Then
                        Dim d1 As Date = Date.FromOADate(al.Item(1))
                        Select Case DirectCast(CStr(al.Item(0)).ToUpper.Substring(0, 3), String)
                            Case "TRI", "QUA"
                                ' Adds al(2) units to the date given as the second argument; the
                                ' units are named as for code 512.
                                Nmbre = DateAdd(DateInterval.Quarter, al.Item(2), d1).ToOADate
                            Case "ANN", "YEA"
                                Nmbre = DateAdd(DateInterval.Year, al.Item(2), d1).ToOADate
                            Case "MON", "MOI"
                                Nmbre = DateAdd(DateInterval.Month, al.Item(2), d1).ToOADate
                            Case "DAY", "JOU"
                                Nmbre = DateAdd(DateInterval.Day, al.Item(2), d1).ToOADate
                            Case "HEU", "HOU"
                                Nmbre = DateAdd(DateInterval.Hour, al.Item(2), d1).ToOADate
                            Case "MIN"
                                Nmbre = DateAdd(DateInterval.Minute, al.Item(2), d1).ToOADate
                            Case "SEC"
                                Nmbre = DateAdd(DateInterval.Second, al.Item(2), d1).ToOADate
                        End Select
                    End If
                    i = Me.sntA.P
                Case 707
                    If al.Count = 3 Then
                        Nmbre = Replace(al.Item(0), al.Item(1), al.Item(2))
                    End If
                    i = Me.sntA.P
                Case 708
                    If al.Count = 1 Then
                        ' Gives 1 for an empty value, Nothing or an empty string, and 0 for a
                        ' number or non-empty text. The numeric test comes first, so 0 counts as
                        ' filled.
                        If IsNothing(al.Item(0)) Then
                            Nmbre = 1
                        ElseIf IsNumeric(al.Item(0)) Then
                            Nmbre = 0
                        ElseIf al.Item(0) = "" Then
                            Nmbre = 1
                        Else
                            Nmbre = 0
                        End If

                    End If
                    i = Me.sntA.P
                Case 709
                    If al.Count = 1 Then
                        Nmbre = DateAndTime.Weekday(Date.FromOADate(al.Item(0)))
                    End If
                    i = Me.sntA.P
                Case 710
                    If al.Count = 2 Then
                        Dim d1 As Date = Date.FromOADate(al.Item(1))
                        Select Case DirectCast(CStr(al.Item(0)).ToUpper.Substring(0, 3), String)
                            Case "TRI", "QUA"
                                Nmbre = DateAndTime.DatePart(DateInterval.Quarter, d1)
                            Case "ANN", "YEA"
                                Nmbre = DateAndTime.DatePart(DateInterval.Year, d1)
                            Case "MON", "MOI"
                                Nmbre = DateAndTime.DatePart(DateInterval.Month, d1)
                            Case "DAY", "JOU"
                                Nmbre = DateAndTime.DatePart(DateInterval.Day, d1)
                            Case "HEU", "HOU"
                                Nmbre = DateAndTime.DatePart(DateInterval.Hour, d1)
                            Case "MIN"
                                Nmbre = DateAndTime.DatePart(DateInterval.Minute, d1)
                            Case "SEC"
                                Nmbre = DateAndTime.DatePart(DateInterval.Second, d1)
                        End Select

                    End If
                    i = Me.sntA.P
                Case 711
                    If al.Count = 1 Then
                        Dim temp As Date = DateAndTime.TimeValue(al.Item(0))
                        Nmbre = CDbl(temp.ToOADate)
                    End If
                    i = Me.sntA.P
                Case 712
                    If al.Count = 1 Then
                        Dim temp As Date = DateAndTime.DateValue(al.Item(0))

                        Nmbre = CDbl(temp.ToOADate)
                    End If
                    i = Me.sntA.P
                Case 714
                    If al.Count = 3 Then
                        ' With three arguments the order is start index, text, then the text to
                        ' find, searching backward from that index. With two it is text, then the
                        ' text to find.
                        Nmbre = CStr(al.Item(1)).LastIndexOf(CStr(al.Item(2)), CInt(al.Item(0)))
                    ElseIf al.Count = 2 Then
                        Nmbre = CStr(al.Item(0)).LastIndexOf(CStr(al.Item(1)))
                    End If
                    i = Me.sntA.P
                Case 715
                    If al.Count = 1 Then
                        Nmbre = Reverse(CStr(al(0)))
                    End If
                    i = Me.sntA.P
                Case 716
                    If al.Count = 2 Then
                        Nmbre = -CInt(CStr(al.Item(0)).StartsWith(CStr(al.Item(1))))
                    End If
                    i = Me.sntA.P
                Case 717
                    If al.Count = 2 Then
                        Nmbre = -CInt(CStr(al.Item(0)).EndsWith(CStr(al.Item(1))))
                    End If
                    i = Me.sntA.P
                Case 718
                    If al.Count = 3 Then
                        Nmbre = CStr(al.Item(0)).Insert(al.Item(1), al.Item(2))
                    End If
                    i = Me.sntA.P
                Case 719
                    If al.Count = 1 Then
                        Nmbre = DateAndTime.WeekdayName(al.Item(0))
                    ElseIf al.Count = 2 Then
                        Nmbre = DateAndTime.WeekdayName(al.Item(0), CBool(al.Item(1)))
                    End If
                    i = Me.sntA.P
                Case 720
                    If al.Count = 1 Then
                        Nmbre = DateAndTime.MonthName(al.Item(0))
                    ElseIf al.Count = 2 Then
                        Nmbre = DateAndTime.MonthName(al.Item(0), CBool(al.Item(1)))
                    End If
                    i = Me.sntA.P
                Case 721
                    If al.Count = 2 Then
                        If CStr(al.Item(0)) <> "" Then
                            If CInt(al.Item(1)) < CStr(al.Item(0)).Length Then
                                ' Substring is 0-based. A start that is not below the length
                                ' leaves the result Nothing instead of throwing, and so does an
                                ' empty text.
                                Nmbre = CStr(al.Item(0)).Substring(al.Item(1))
                            End If
                        End If
                    ElseIf al.Count = 3 Then
                        If CStr(al.Item(0)) <> "" Then
                            If CInt(al.Item(1)) < CStr(al.Item(0)).Length Then
                                Nmbre = CStr(al.Item(0)).Substring(al.Item(1), al.Item(2))
                            End If
                        End If
                    End If
                    i = Me.sntA.P
                Case 722
                    If al.Count = 3 Then
                        Nmbre = CStr(al.Item(0)).Remove(al.Item(1), al.Item(2))
                    End If
                    i = Me.sntA.P
                Case 723
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).Length
                    End If
                    i = Me.sntA.P
                Case 724
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).ToLower
                    End If
                    i = Me.sntA.P
                Case 725
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).ToUpper
                    End If
                    i = Me.sntA.P
                Case 726
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).TrimEnd()
                    End If
                    i = Me.sntA.P
                Case 727
                    If al.Count = 1 Then
                        Nmbre = CStr(al.Item(0)).TrimStart()
                    End If
                    i = Me.sntA.P
                Case 728

                    If al.Count = 2 Then
                        ' Equals compares the boxed values including their type, so an Integer 2
                        ' and a Double 2 give 0.
                        Nmbre = -CInt(al(0).Equals(al(1)))
                    End If
                    i = Me.sntA.P
                Case 729
                    If al.Count = 2 Then
                        ' Arguments are year then month, as DateTime.DaysInMonth takes them.
                        Nmbre = DateTime.DaysInMonth(al(0), al(1))
                    End If
                    i = Me.sntA.P

                Case 730
                    If al.Count = 0 Then
                        Nmbre = Math.PI
                    End If
                    i = Me.sntA.P
                Case 731 'Pow
                    If al.Count = 2 Then
                        Nmbre = Math.Pow(al.Item(0), al.Item(1))
                    End If
                    i = Me.sntA.P
                Case 732 'Somme
                    ' Sum accepts any number of arguments and gives 0 for none; the average
                    ' divides the same total by the count.
                    Nmbre = 0
                    For i1 = 0 To al.Count - 1
                        Nmbre += CDbl(al.Item(i1))
                    Next
                    i = Me.sntA.P
                Case 733 'Moyenne
                    Nmbre = 0
                    For i1 = 0 To al.Count - 1
                        Nmbre += CDbl(al.Item(i1))
                    Next
                    Nmbre = Nmbre / al.Count
                    i = Me.sntA.P

                Case 734 'Max
                    If al.Count > 0 Then
                        ' Max and Min convert each argument with CDbl, so numeric text takes part;
                        ' with no arguments the result stays Nothing.
                        Nmbre = CDbl(al.Item(0))
                        For i1 = 1 To al.Count - 1
                            If Nmbre < CDbl(al.Item(i1)) Then
                                Nmbre = CDbl(al.Item(i1))
                            End If
                        Next
                    End If
                    i = Me.sntA.P

                Case 735 'Min
                    If al.Count > 0 Then
                        Nmbre = CDbl(al.Item(0))
                        For i1 = 1 To al.Count - 1
                            If Nmbre > CDbl(al.Item(i1)) Then
                                Nmbre = CDbl(al.Item(i1))
                            End If
                        Next
                    End If
                    i = Me.sntA.P
            End Select
            ' After its arguments P rests on the call's closing ')'. Stepping past it lets *, / and ^
            ' apply to the result, as after a parenthesised group: Sqrt(16)*2 gives 8, not 4.
            If al.Count > 0 AndAlso Me.sntA.T(i) = 41 Then i += 1
        End If
        'Lire un débit
        If Me.sntA.T(i) >= 1000 Then
            ' For a variable token, P moves past it first, and the value is read as text through
            ' GetValue with the Text encoding.
            Me.sntA.P = i + 1
            Dim res As String = Me.mVarsArray(Me.sntA.T(i) - 1000).GetValue(Me.Text)
            ' The text ',' for a numeric variable, or '' for a C variable, is read as Nothing.
            If (res = "," And MyVariable.IsTypeNumeric(Me.mVarsArray(Me.sntA.T(i) - 1000).mType)) _
                Or (res = "''" And Me.mVarsArray(Me.sntA.T(i) - 1000).mType = MyVariable.TypeDeVariable.C) Then
                Nmbre = Nothing
            Else
                Nmbre = res
                If (Me.mVarsArray(Me.sntA.T(i) - 1000).mType <> MyVariable.TypeDeVariable.C And Me.mVarsArray(Me.sntA.T(i) - 1000).mType <> MyVariable.TypeDeVariable.NonDefini) Then
                    ' Typed non-text variables are parsed as numbers after points become commas.
                    ' CDbl follows the current culture, so 2.5 reads as 2.5 where the comma is the
                    ' decimal separator.
                    Nmbre = CDbl(Replace(Nmbre, ".", ","))
                Else
                    'C'est peut etre une string
                    If Mid(Nmbre, 1, 1) = "'" Then
                        ' A value wrapped in quotes is unwrapped and trimmed, so 'ab ' gives ab; a
                        ' value with only an opening quote is kept as it is.
                        If Mid(Nmbre, Len(Nmbre), 1) = "'" Then
                            Nmbre = Trim(Mid(Nmbre, 2, Len(Nmbre) - 2))
                        End If
                    ElseIf CStr(Nmbre) = "," Then
                        Nmbre = Nothing
                        i = Me.sntA.P
                        Return Nmbre
                    End If
                End If
            End If
            i = Me.sntA.P
        End If
        'Lire une parenthèse ouvrante
        If Me.sntA.T(i) = 40 Then '(
            ' A group is evaluated by Valeur from the token after '('. Valeur stops after the
            ' matching ')' unless '+', '-' or a comparison follows it. So (1+2)*4 returns 3 here,
            ' with P on '*', and Term then applies the multiplication.
            Me.sntA.P = i + 1
            Nmbre = Me.Valeur(Me.sntA.P)
            i = Me.sntA.P
        End If
        ' A comma ends the operand, with P left on it for GetParams.
        If Me.sntA.T(i) = 44 Then ',
            Me.sntA.P = i
            Return Nmbre
        End If

        'Si le terme suivant est un chiffre
Lire:   If Me.sntA.T(i) <= 57 And Me.sntA.T(i) >= 48 Then
            Nmbre = Nmbre * 10 + Me.sntA.T(i) - 48
            i = i + 1
            GoTo Lire
        End If
        Dim fatc As Integer

        'Lit un réel
        If Me.sntA.T(i) = 46 Then '.
            ' Each digit after '.' adds its value over the next power of ten: 12.75 adds 7/10 and
            ' then 5/100 to 12.
            i = i + 1
ReEcrit:    If Me.sntA.T(i) <= 57 And Me.sntA.T(i) >= 48 Then
                fatc = fatc + 1
                Nmbre = Nmbre + (Me.sntA.T(i) - 48) / Math.Pow(10.0#, fatc)
                i = i + 1
                GoTo ReEcrit
            End If
        End If
        'Lit une puissance
        If Me.sntA.T(i) = 94 Then ' ^
            ' The exponent is read by a recursive Nmbre, so '^' binds tighter than '*' and groups
            ' from the right: 2^3^2 reads 3^2 first and gives 512. Only one operand follows the
            ' '^', so 2^1+1 gives 3.
            Me.sntA.P = i + 1
            Nmbre = Nmbre ^ Nmbre(Me.sntA.P)
            i = Me.sntA.P
        End If
        'Lit un guillemet
        If Me.sntA.T(i) = 39 Then ''
            ' A quoted literal is rebuilt from its bytes. The scan stops at the first quote not
            ' preceded by a backslash and counts the escaped quotes on the way. The copy then
            ' drops the backslash before each escaped quote, so for a\'b the four bytes give a
            ' three-byte array holding a, ' and b.
            i = i + 1
            Dim nbSlash As Integer = 0
            Dim iStringStart As Integer = i
            Do While Not (Me.sntA.T(i) = 39) Or Me.sntA.T(i - 1) = 92 '\'
                i += 1
                If Me.sntA.T(i) = 39 And Me.sntA.T(i - 1) = 92 Then '\'
                    nbSlash += 1
                End If
            Loop
            Dim iStringEnd As Integer = i - 1
            Dim ar As Byte() = New Byte(iStringEnd - iStringStart - nbSlash) {}
            Dim j As Integer = iStringStart
            For k = iStringStart To iStringEnd
                If Me.sntA.T(k + 1) = 39 And Me.sntA.T(k) = 92 Then '\'
                    j -= 1
                Else
                    ar(j - iStringStart) = Me.sntA.T(k)
                End If
                j += 1
            Next
            ' CStr of Nothing is empty, so a lone literal gives just its text; Encode has to be
            ' the encoding Conversion used.
            Nmbre = CStr(Nmbre) & Me.Encode.GetString(ar)
            i += 1
        End If
        ' P is left on the first unread token for the caller.
        Me.sntA.P = i
        Return Nmbre
    End Function
    ''' <summary>
    ''' Reads one operand and folds any following '*' and '/' into it from left to right: 8/2*3
    ''' gives 4 and then 12. Any other token ends the term, with P on it.
    ''' </summary>
    Private Function Term(ByVal i As Integer) As Object
        Term = Me.Nmbre(i)
        If IsNothing(Term) Then
            Return Nothing
        End If
        ' Text is returned at once, without looking for '*' or '/'.
        If Not IsNumeric(Term) Then
            Return Term
        End If
        i = Me.sntA.P

        Do While True
            Select Case Me.sntA.T(i)
                Case 42 ' *
                    Me.sntA.P = i + 1
                    Dim nb As Object = Me.Nmbre(Me.sntA.P)
                    If Not IsNothing(nb) Then
                        Term *= nb
                    Else
                        ' A Nothing factor makes the whole term Nothing.
                        Term = Nothing
                    End If
                    i = Me.sntA.P
                Case 47 ' /
                    Me.sntA.P = i + 1
                    Dim nb As Object = Me.Nmbre(Me.sntA.P)
                    If Not IsNothing(nb) Then
                        Term /= nb
                    Else
                        Term = Nothing
                    End If
                    i = Me.sntA.P
                Case 43, 44, 45, 46
                    Exit Do
                Case Else
                    Exit Do
            End Select
        Loop

        Return Term
    End Function

    ''' <summary>
    ''' Evaluates a sum of terms from i, then handles comparisons, If, Not and stop tokens. max
    ''' defaults to the last slot and marks a stop position. ExitWhenNothing makes a Nothing first
    ''' term end the call, with P set to max. Errors from anywhere below land in the handler at the
    ''' end.
    ''' </summary>
    Public Function Valeur(ByVal i As Integer, Optional ByVal max As Integer = 0, Optional ByVal ExitWhenNothing As Boolean = False) As Object
        ' A '.' at the start yields Nothing.
        If Me.sntA.T(i) = 46 Then
            Return Nothing
        End If
        If max = 0 Then max = UBound(Me.sntA.T)
        On Error GoTo Erreur
        ' Only slot 1 can hold a unary minus; anywhere else '-' is a subtraction. After the unary
        ' branch i stays at 1, which the first loop pass relies on.
        If i > 1 Or Not Me.sntA.T(1) = 45 Then
            Valeur = Term(i)
            If IsNothing(Valeur) And ExitWhenNothing Then
                Me.sntA.P = max
                Return Nothing
            End If
            i = Me.sntA.P
        ElseIf i = 1 And Me.sntA.T(1) = 45 Then '-
            Valeur = (-1) * Term(i + 1)
        End If
        Dim comp As Integer
        Dim interm As Object
' Loop over binary operators. comp counts passes, and the loop gives up after twice the token
' count. A token no branch consumes, such as '-' after text, therefore ends evaluation instead of
' looping for ever.
comp:   comp = comp + 1

        'Somme
        If Me.sntA.T(i) = 43 Then ' +
            ' With two strings the late-bound + joins them, so 'ab'+'cd' gives abcd; a Nothing
            ' term makes the sum Nothing.
            Me.sntA.P = i + 1
            interm = Term(Me.sntA.P)
            If Not IsNothing(interm) Then
                Valeur = Valeur + interm
            Else
                Valeur = Nothing
            End If
            i = Me.sntA.P
            'Difference
        ElseIf IsNumeric(Valeur) And Me.sntA.T(i) = 45 Then ' -
            Me.sntA.P = i + 1
            interm = Term(Me.sntA.P)
            ' i = 1 only after a leading minus. This pass re-reads the same term, stores its
            ' negation and moves on. For -3*2+1 the first value is -6, this pass sets -6 again,
            ' and '+1' then gives -5.
            If i = 1 Then
                If Not IsNothing(interm) Then
                    Valeur = -interm
                Else
                    Valeur = Nothing
                End If
            Else
                If interm IsNot Nothing Then
                    Valeur = Valeur - interm
                Else
                    Valeur = Nothing
                End If
            End If
            i = Me.sntA.P
            'Lire une parenthèse fermante
        ElseIf Me.sntA.T(i) = 41 Then ' )
            ' On a ')' not followed by ',', P steps past it. The group goes on only if '+', '-' or
            ' a comparison comes next; otherwise Valeur returns, so Nmbre and Term can apply '*'
            ' or '/' or end the argument.
            If Not Me.sntA.T(i + 1) = 44 And _
                (Me.sntA.T(Me.sntA.P) < 900 Or Me.sntA.T(Me.sntA.P) > 910) Then
                Me.sntA.P = i + 1
                If Not Me.sntA.T(Me.sntA.P) = 43 And _
                    Not Me.sntA.T(Me.sntA.P) = 45 And _
                    (Me.sntA.T(Me.sntA.P) < 900 Or Me.sntA.T(Me.sntA.P) > 910) Then GoTo Pass
                i = Me.sntA.P
            ElseIf Me.sntA.T(Me.sntA.P) >= 900 And Me.sntA.T(Me.sntA.P) <= 910 Then
                i = Me.sntA.P
            Else
                GoTo Pass
            End If
            'Virgule
        ElseIf Me.sntA.T(i) = 44 Then ' ,
            ' A comma ends this argument, with P on it for GetParams.
            Me.sntA.P = i
            GoTo Pass
            'Comparaison
            'Lire >fonct
        ElseIf Me.sntA.T(i) = 900 Then ' >
            ' Comparisons give 1 for true and 0 for false. Their right side is a full recursive
            ' Valeur, so everything after the operator belongs to it: 2+3>4 compares 5 with 4 and
            ' gives 1. Two-token forms such as >=, <= and <> are recognised by checking the token
            ' after the operator.
            If Me.sntA.T(i + 1) = 902 Then  ' >=
                Me.sntA.P = i + 2
                Valeur = -CInt(Valeur >= Me.Valeur(Me.sntA.P))
            Else
                Me.sntA.P = i + 1
                interm = Me.Valeur(Me.sntA.P)
                Valeur = -CInt(Valeur > interm)
            End If
            i = Me.sntA.P

            'Lire <fonct
        ElseIf Me.sntA.T(i) = 901 Then ' <
            If Me.sntA.T(i + 1) = 902 Then  ' <=
                Me.sntA.P = i + 2
                Valeur = -CInt(Valeur <= Me.Valeur(Me.sntA.P))
            ElseIf Me.sntA.T(i + 1) = 900 Then  ' <>
                Me.sntA.P = i + 2
                Valeur = -CInt(Valeur <> Me.Valeur(Me.sntA.P))
            Else
                Me.sntA.P = i + 1
                Valeur = -CInt(Valeur < Me.Valeur(Me.sntA.P))
            End If
            i = Me.sntA.P

            'Lire =fonct
        ElseIf Me.sntA.T(i) = 902 Then ' =
            If Me.sntA.T(i + 1) = 901 Then  ' =<
                Me.sntA.P = i + 2
                Valeur = -CInt(Valeur <= Me.Valeur(Me.sntA.P))
            ElseIf Me.sntA.T(i + 1) = 900 Then  ' =>
                Me.sntA.P = i + 2
                Valeur = -CInt(Valeur >= Me.Valeur(Me.sntA.P))
            Else
                Me.sntA.P = i + 1
                Valeur = -CInt(Valeur = Me.Valeur(Me.sntA.P))
            End If
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 904 Then ' <>
            Me.sntA.P = i + 1
            Valeur = -CInt(Valeur <> Me.Valeur(Me.sntA.P))
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 905 Then ' >=
            Me.sntA.P = i + 1
            Valeur = -CInt(Valeur >= Me.Valeur(Me.sntA.P))
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 906 Then ' <=
            Me.sntA.P = i + 1
            Valeur = -CInt(Valeur <= Me.Valeur(Me.sntA.P))
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 908 Then ' Not
            Me.sntA.P = i + 1
            ' Not discards the value so far and applies Not to the evaluated rest.
            Valeur = -CInt(Not Me.Valeur(Me.sntA.P))
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 909 Then ' If
            ' Membership test. The arguments are converted to Double when the value so far is a
            ' Double, else to text, and the result is 1 if the value is among them. A numeric
            ' variable holding 2, tested against (1,2,3), gives 1.
            Me.sntA.P = i + 1
            Dim al As ArrayList
            If TypeOf (Valeur) Is Double Then
                al = Me.GetParams(Me.sntA.P, MyVariable.TypeDeVariable.Numeric)
            Else
                al = Me.GetParams(Me.sntA.P, MyVariable.TypeDeVariable.C)
            End If
            If al.Contains(Valeur) Then
                Valeur = 1
            Else
                Valeur = 0
            End If
            i = Me.sntA.P
            'Lire une fin
        ElseIf Me.sntA.T(i) = 903 Or Me.sntA.T(i) = 907 Or i = max Then
            ' Or, And, the stop position and the terminator end this evaluation; ValLogic carries
            ' on at an Or or And.
            GoTo Pass
            'Lire un 0
        ElseIf Me.sntA.T(i) = 0 Then
            GoTo Pass
        ElseIf IsNothing(Valeur) And Not ExitWhenNothing Then
            GoTo Pass
        End If

        'Si il reste des comp au dela de la taille de la syntaxe alors bug
        If comp <= 2 * Me.sntA.T.Length Then GoTo comp

Pass:
        Return Valeur

' Any runtime error sets mErreur, raises Erreur and returns whatever value had been reached.
Erreur: Me.mErreur = "Un problème est survenu lors de l'évaluation de la phrase"
        RaiseEvent Erreur(Me.mErreur)
        Exit Function
    End Function

    ''' <summary>
    ''' Fonction parsant la fonction.
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ValLogic(Optional ByVal i As Integer = 1, Optional ByVal max As Integer = 0) As Object

        ' Evaluates a logical formula from i up to max. Groups recurse to the matching ')', and
        ' And and Not apply to the rest of the current group. Or collects the following operands
        ' into an array that ResoudTOr reduces. Plain operands, comparisons included, go to
        ' Valeur. Results of groups, And and Not pass through Math.Abs, so True's -1 becomes 1.
        On Error GoTo Erreur1

        Me.sntA.P = i
        Dim akk, T() As Object
        Dim Valeur As Object
        Dim tempo As Integer
        If max = 0 Then max = UBound(Me.sntA.T)

        Dim comp As Integer

Boucle: comp = comp + 1

        If Me.sntA.T(i) = 40 Then '(
            i = i + 1
            'Lire une valeur entre parenthèse
            akk = Me.ValLogic(i, Me.Search41(i))
            Valeur = Math.Abs(akk)
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 907 Then 'And
            i = i + 1
            ' The right side is the rest of the group, up to the matching ')'. And on two 0/1
            ' integers is bitwise, so 1 And 0 gives 0.
            akk = CInt(Valeur And ValLogic(i, Me.Search41(i)))
            Valeur = Math.Abs(akk)
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 908 Then 'Not
            i = i + 1
            ' Turns any non-zero result into 0, and 0 into 1.
            akk = CInt(Me.ValLogic(i, Me.Search41(i)))
            Valeur = Math.Abs(CInt(Not CBool(Math.Abs(akk))))
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 909 Then ' If
            i = i + 1
            ' The arguments here are untyped, so the membership test compares the value with the
            ' arguments exactly as Nmbre returned them.
            Dim al As ArrayList = Me.GetParams(i)
            If al.Contains(Valeur) Then
                Valeur = 1
            Else
                Valeur = 0
            End If
            i = Me.sntA.P
        ElseIf Me.sntA.T(i) = 903 Then 'Or
            ' T starts as unused slot, left value, Or. It grows by value and operator pairs while
            ' more Or or And tokens appear before max, and the last operand closes it before
            ' ResoudTOr reduces it. The left value is akk, the last sub-result read before the Or.
            i = i + 1
            tempo = Me.Search41(i)
            ReDim T(3)
            T(1) = Math.Abs(akk)
            T(2) = 903
            Do While i < tempo
                akk = Me.ValLogic(i, tempo)
                i = Me.sntA.P
                'Si on lit un OU ou un ET
                If Me.sntA.T(i) = 903 Or _
                    (Me.sntA.T(i) = 907 And i < max) Then
                    T(UBound(T)) = Math.Abs(akk)
                    ReDim Preserve T(UBound(T) + 1)
                    T(UBound(T)) = Me.sntA.T(i)
                    ReDim Preserve T(UBound(T) + 1)
                    i = i + 1
                Else
                    T(UBound(T)) = Math.Abs(akk)
                    Valeur = Math.Abs(Me.ResoudTOr(T))
                    Exit Do
                End If
            Loop
        Else
            ' Anything else is an arithmetic or comparison expression, evaluated by Valeur up to
            ' the next unmatched ')' (or to the last slot at top level); a Nothing result counts
            ' as 0.
            akk = Me.Valeur(i, Me.Search41(i))
            If IsNumeric(akk) Then
                Valeur = akk
            ElseIf IsNothing(akk) Then
                Valeur = 0
            Else
                Valeur = akk
            End If
            i = Me.sntA.P
        End If

        ' Stops at max, at the terminator, or on a ')' or ',' just before max; otherwise it loops
        ' back for the next operator, under the same pass cap as Valeur.
        If i >= max Or Me.sntA.T(i) = 0 Or ((Me.sntA.T(i) = 41 Or Me.sntA.T(i) = 44) And i = max - 1) Then
            GoTo Suivant
        End If

        'Si il reste des comp au dela de la taille de la syntaxe alors bug
        If comp <= 2 * Me.sntA.T.Length Then GoTo Boucle
Suivant:
        Return Valeur
' Runtime errors set mErreur, raise Erreur and return the value reached so far.
Erreur1: Me.mErreur = "Un problème est survenu dans l'evaluation de la phrase logique"
        RaiseEvent Erreur(Me.mErreur)
        Return Valeur
    End Function

    ''' <summary>
    ''' T holds values at odd slots and operator codes (903 Or, 907 And) at even slots, starting
    ''' from 1. The first pass folds each And with its two neighbours, closes the gap by two slots
    ''' and re-checks the same slot, so And binds tighter than Or. The second pass ORs the remaining
    ''' values. For 1 Or 0 And 1, the And gives 0, leaving 1 Or 0, which gives 1.
    ''' </summary>
    Private Function ResoudTOr(ByVal T() As Object) As Object
        Dim i, J As Integer
        Dim ii As Integer = 2
        Do While ii < UBound(T) And UBound(T) >= 2
            If T(ii) = 907 Then ' And
                i = -CInt(CBool(T(ii - 1)) And CBool(T(ii + 1)))
                T(ii - 1) = i
                If UBound(T) > ii + 1 Then
                    For J = ii To UBound(T) - 2
                        T(J) = T(J + 2)
                    Next
                End If
                ReDim Preserve T(UBound(T) - 2)
                ii = ii - 1
            End If
            ii = ii + 1
        Loop
        Dim Valeur As Object
        Valeur = T(1)


        ii = 1
        ' ORs T(1), T(3), T(5) and so on in turn; the result is 1 or 0.
        Do While ii + 2 <= UBound(T)
            ii = ii + 2
            Valeur = -CInt(CBool(Valeur) Or CBool(T(ii)))
        Loop
        Return Valeur
    End Function

    ''' <summary>
    ''' Detecte à partir d'un point de depart la position de la parenthese fermante.
    ''' </summary>
    ''' <param name="i"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function Search41(ByVal i As Integer) As Integer
        ' Returns the index of the ')' that closes the level open at i, counting nested pairs.
        ' Starting from the token after '(' in (2*(3)),4, it returns the index of the second ')'.
        ' With no unmatched ')', the scan runs off the end and the last slot is returned, which is
        ' how top-level calls reach the terminator.
        Dim Niveau, Ind As Integer
        Niveau = 1
        Ind = i
        Do While Niveau > 0 And Ind <= UBound(Me.sntA.T)
            If Me.sntA.T(Ind) = 40 Then '(
                Niveau = Niveau + 1
            ElseIf Me.sntA.T(Ind) = 41 Then ')
                Niveau = Niveau - 1
            End If
            Ind = Ind + 1
        Loop
        Return Ind - 1
    End Function
    ''' <summary>
    ''' Vérifie si la syntaxe est logique (>, <, etc...)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub IsLogicSynt()
        ' Sets IsLogic when TabLogiques counts any token as a logical operator, scanning the whole
        ' array including the terminator.
        For i = 1 To UBound(Me.sntA.T)
            If Config.Déclarations.TabLogiques.IsOperateurLogique(Me.sntA.T(i)) Then
                Me.IsLogic = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Retourne la position de la parenthese fermante d'une phrase.
    ''' </summary>
    ''' <param name="St"></param>
    ''' <param name="PosDeb"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function FermePar(ByVal St As String, ByVal PosDeb As Integer) As Integer
        ' Works on the raw string with 1-based Mid positions. Starting after the '(' at PosDeb, it
        ' counts nesting and returns the position just past the matching ')'. For f(a(b))c with
        ' PosDeb 2 it returns 8. St must hold that ')', since the loop ends only when the level
        ' reaches 0.
        Dim Ind As Integer = PosDeb + 1
        Dim Niveau As Integer = 1
        Do While Niveau > 0
            If Mid(St, Ind, 1) = "(" Then
                Niveau = Niveau + 1
            ElseIf Mid(St, Ind, 1) = ")" Then
                Niveau = Niveau - 1
            End If
            Ind = Ind + 1
        Loop
        Return Ind
    End Function


End Class
