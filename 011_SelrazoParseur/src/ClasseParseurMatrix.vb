' Evaluates a text formula over named matrices. Setting Phrase turns the text into integer codes
' in sntA.T and notes whether it contains or, and or not; Calcule then walks those codes with a
' recursive-descent evaluator and leaves the matrix in Resultat. Codes below 300 are the formula's
' own character codes, 300 to 502 are matrix functions, 900 to 908 are comparison and logic
' operators, 999 plus a sorted position is a plain variable, 1999 plus a position is an indexed
' variable, and 0 ends the list. Nmbre reads a primary, Term applies * and /, Valeur applies + and
' - and comparisons, and ValLogicMat applies and/or/not on top of Valeur, all sharing sntA.P as
' the read cursor that each call leaves just past what it consumed. PasseVariables must run before
' Phrase is set, because conversion matches names against the sorted variable list, while matrix
' values are only read when Calcule runs.
Option Explicit On

Imports Selrazo.Matrice.Fonctions

''' <summary>
''' Classe d'analyse et de calcul d'une phrase ou d'une formule 
''' </summary>
Public Class ClasseParseurMatrix

    ''' <summary>
    ''' T holds the token codes from index 1 up to a 0 terminator, with index 0 unused; P is the
    ''' cursor every parsing routine reads from and moves forward, and it is reset to 1 after a
    ''' successful conversion.
    ''' </summary>
    Private Structure SYNTAXFORMULE
        Public T() As Integer
        Public P As Integer
    End Structure

    ''' <summary>
    ''' Variables as passed to PasseVariables; conversion and sorting only visit indices 1 to the
    ''' upper bound, so slot 0 is never matched by name.
    ''' </summary>
    Private mTM() As TabMatrix
    Private sntA As SYNTAXFORMULE
    Private mPhrase As String
    Private mErreur As String
    Private mValeur As Matrice.ClasseMatrice
    Private mNomVar() As String
    ''' <summary>
    ''' Maps a position in the longest-name-first order to an index in mTM; variable token codes
    ''' carry that position, and Nmbre maps it back through this array.
    ''' </summary>
    Private mIndiceVar() As Integer
    Private IsConvert As Boolean
    Private IsLogic As Boolean

    'Table des opérations logiques
    Private Const Logic1 As String = ">900<901=902"
    Private Const Logic2 As String = "<>904>=905<=906"
    ''' <summary>
    ''' The names here include a trailing space, so or, and and not are only recognised when a space
    ''' follows them in the phrase, as in "a&gt;1 or b&gt;2".
    ''' </summary>
    Private Const Logic3 As String = "or 903"
    Private Const Logic4 As String = "and 907not 908"

    'Table des fonctions
    Private Const Fonc1 As String = "t(300n(301p(302c(307"
    Private Const Fonc2 As String = "cr(306vp(309"
    Private Const Fonc3 As String = "inv(303cov(304exp(305det(308"
    Private Const Fonc4 As String = "corr(400freq(401"
    Private Const Fonc5 As String = "vectp(500profl(501profc(502"
    Private Const Fonc6 As String = ""

    Private Calc As New ClasseParseur

    Public Event Erreur(ByVal Message As String)

    ''' <value>La formule ou la phrase à calculer</value>
    ''' <returns>La phrase</returns>
    ''' <remarks>Il est conseillé ne n'utiliser que des variables de type A
    ''' c'est à dire de nom composé d'une seule lettre</remarks>
    Public Property Phrase() As String
        Get
            Return mPhrase
        End Get
        Set(ByVal Value As String)
            ' Conversion must run first: IsLogicSynt scans the token list that Conversion has just
            ' rebuilt.
            mPhrase = Value
            Conversion()
            IsLogicSynt()
        End Set
    End Property

    ''' <value>La matrice resultat est inscrite dans la varible Resultat</value>
    ''' <returns>La matrice résultant du calcul</returns>
    ''' <remarks>Solution de remplacement du type variant dans la version 2.0 du Framework.</remarks>
    Public Property Resultat() As Matrice.ClasseMatrice
        Get
            ' Holds the matrix from the last Calcule that got past conversion; the setter below
            ' discards any assignment.
            Return mValeur
        End Get
        Set(ByVal Value As Matrice.ClasseMatrice)

        End Set
    End Property

    Public Property MessageErreur() As String
        Get
            Return mErreur
        End Get
        Set(ByVal Value As String)
            mErreur = Value
        End Set
    End Property

    ''' <summary>
    ''' Procedure du calcul
    ''' </summary>
    ''' <remarks>On suppose la phrase connue
    ''' et on insère le résultat de calcul dans la variable Resultat</remarks>
    Public Sub Calcule()
        ' A failed conversion leaves mValeur untouched, so Resultat still returns the previous
        ' result.
        If IsConvert = False Then Exit Sub
        ' A new matrix per run means a result fetched earlier from Resultat is not changed by this
        ' run.
        mValeur = New Matrice.ClasseMatrice
        If IsLogic = False Then
            Valeur(1, mValeur)
        Else
            ValLogicMat(mValeur)
        End If
    End Sub

    Public Sub PasseVariables(ByVal Noms As TabMatrix())
        mTM = Noms
        ' mIndiceVar gets the same upper bound as the variable array so TriVariables can index
        ' both in step.
        ReDim mIndiceVar(UBound(Noms, 1))
        TriVariables()
    End Sub

    Public Sub PasseTableauValeurs(ByVal Valeurs As TabMatrix())
        Dim i As Short
        ' Values are copied by position starting at 0, so Valeurs must not be longer than the
        ' array given to PasseVariables.
        For i = 0 To Valeurs.Length - 1
            mTM(i).Mat = Valeurs(i).Mat
        Next
    End Sub

    Public Sub PasseValeur(ByVal Indice As Integer, ByVal Valeur As Selrazo.Matrice.ClasseMatrice)
        If UBound(mTM, 1) < Indice Then Exit Sub
        mTM(Indice).Mat = Valeur
    End Sub

    ''' <summary>
    ''' Tokenizes mPhrase into sntA.T, writing one code per operator, function, variable or plain
    ''' character at J while i walks the text; any failure raises the Erreur event and leaves
    ''' IsConvert False so Calcule does nothing.
    ''' </summary>
    Private Function Conversion() As Boolean
        Dim Jx, I, J, M As Integer
        Dim T As String
        Dim Phrase As String
        T = mPhrase
        ' The lower-case copy is used for matching, while T keeps the original case for characters
        ' inside quotes.
        Phrase = LCase(mPhrase)
        Dim Virg As Boolean = False
        Dim Lng As Long
        Dim CarA, CarN As String
        Lng = Len(Phrase)
        ReDim sntA.T(32767)
        For i = 1 To Lng
            J = J + 1
            CarA = Mid(Phrase, i, 1)
            CarN = Mid(T, i, 1)
            ' Outside quotes a space produces no token, so J is moved back to reuse the slot.
            ' Digits, punctuation and anything inside quotes are stored as their character codes,
            ' e.g. "(" as 40 and "," as 44.
            If CarA = " " And Virg = False Then
                J = J - 1
                GoTo Next_I
            ElseIf Not ((CarA >= "a" And CarA <= "z") Or CarA = "_" Or CarA = "=" _
            Or CarA = ">" Or CarA = "<") Or Virg = True Then
                If Virg = False Then
                    sntA.T(J) = Asc(CarA)
                Else
                    sntA.T(J) = Asc(CarN)
                End If
                ' The quote itself is stored, then toggles quote mode for the characters that
                ' follow.
                If CarA = "'" Then
                    Virg = Not (Virg)
                End If
                GoTo Next_I
            End If

            ' Each lookup takes as many characters as that table's names are long; when the slice
            ' occurs in the table, the three characters after it are its code, and i skips all but
            ' the final "(" so the parenthesis becomes its own token.
            Jx = InStr(Fonc1, Mid(Phrase, i, 7), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 7)) = 7 Then
                sntA.T(J) = Mid(Fonc1, Jx + 7, 3)
                i = i + 5
                GoTo Next_I
            End If

            Jx = InStr(Fonc5, Mid(Phrase, i, 6), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 6)) = 6 Then
                ' For "vectp(" i moves 4 here and 1 more at Next, consuming "vectp" and leaving
                ' "(" to be stored as 40, which Nmbre needs in order to open the argument.
                sntA.T(J) = Mid(Fonc5, Jx + 6, 3)
                i = i + 4
                GoTo Next_I
            End If

            Jx = InStr(Fonc4, Mid(Phrase, i, 5), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 5)) = 5 Then
                sntA.T(J) = Mid(Fonc4, Jx + 5, 3)
                i = i + 3
                GoTo Next_I
            End If

            Jx = InStr(Fonc3, Mid(Phrase, i, 4), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 4)) = 4 Then
                sntA.T(J) = Mid(Fonc3, Jx + 4, 3)
                i = i + 2
                GoTo Next_I
            End If

            Jx = InStr(Fonc2, Mid(Phrase, i, 3), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 3)) = 3 Then
                sntA.T(J) = Mid(Fonc2, Jx + 3, 3)
                i = i + 1
                GoTo Next_I
            End If

            ' Two-character names such as "t(" need no extra skip: the next pass stores the "(".
            Jx = InStr(Fonc1, Mid(Phrase, i, 2), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 2)) = 2 Then
                sntA.T(J) = Mid(Fonc1, Jx + 2, 3)
                GoTo Next_I
            End If


            ' Four characters cover "and " and "not " including the space; i skips the three
            ' letters and the space is then dropped.
            Jx = InStr(Logic4, Mid(Phrase, i, 4), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 4)) = 4 Then
                sntA.T(J) = Mid(Logic4, Jx + 4, 3)
                i = i + 2
                GoTo Next_I
            End If

            Jx = InStr(Logic3, Mid(Phrase, i, 3), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 3)) = 3 Then
                sntA.T(J) = Mid(Logic3, Jx + 3, 3)
                i = i + 1
                GoTo Next_I
            End If

            Jx = InStr(Logic2, Mid(Phrase, i, 2), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 2)) = 2 Then
                ' A two-character operator is taken only when its second character is <, > or =;
                ' otherwise the single-character table below handles the first character alone.
                If InStr("<>=", Mid(Phrase, i + 1, 1), CompareMethod.Binary) > 0 Then
                    sntA.T(J) = Mid(Logic2, Jx + 2, 3)
                    i = i + 1
                    GoTo Next_I
                End If
            End If

            Jx = InStr(Logic1, Mid(Phrase, i, 1), CompareMethod.Binary)
            If Jx < 0 Then
                sntA.P = i
                ReDim sntA.T(0)
                GoTo L_Erreur
            ElseIf Jx > 0 And Len(Mid(Phrase, i, 1)) = 1 Then
                sntA.T(J) = Mid(Logic1, Jx + 1, 3)
                GoTo Next_I
            Else
                'Cas des variables à récupérer
                On Error GoTo L_Erreur
                ' Indexed variables are tried first, as the name followed directly by "("; i skips
                ' the name and the "(", so the arguments follow the code directly, e.g. "m(2,3)"
                ' becomes 1999+M, 50, 44, 51, 41.
                For M = 1 To UBound(mTM, 1)
                    Jx = InStr(Mid(Phrase, i, Len(Phrase) - i + 1), LCase(mTM(mIndiceVar(M)).Nom) & "(", CompareMethod.Binary)
                    If Jx = 1 Then
                        sntA.T(J) = 1999 + M
                        i = i + Len(mTM(mIndiceVar(M)).Nom)
                        GoTo Next_I
                    End If
                Next M

                'Puis le cas des variables simples
                On Error GoTo L_Erreur
                ' Plain variables are tried in longest-name-first order, so the first prefix that
                ' matches is the longest name that fits, and i skips exactly the name.
                For M = 1 To UBound(mTM, 1)
                    Jx = InStr(Mid(Phrase, i, Len(Phrase) - i + 1), LCase(mTM(mIndiceVar(M)).Nom), CompareMethod.Binary)
                    If Jx = 1 Then
                        sntA.T(J) = 999 + M
                        i = i + Len(mTM(mIndiceVar(M)).Nom) - 1
                        Exit For
                    End If
                Next M
                ' M only passes the upper bound when no name matched, so any run of letters that
                ' is not a function, operator or variable fails the conversion.
                If M > UBound(mTM, 1) Then GoTo L_Erreur

            End If

Next_I:
        Next

        ' The 0 written after the last token is what stops Valeur and ValLogicMat at the end of
        ' the formula.
        IsConvert = True
        ReDim Preserve sntA.T(J + 1)
        sntA.T(J + 1) = 0
        sntA.P = 1

        Exit Function
L_Erreur:
        ' Conversion failures reach here either through GoTo or through any run-time error once
        ' the handlers above are active.
        IsConvert = False
        mErreur = "Un problème est survenu lors de la conversion"
        RaiseEvent Erreur(mErreur)
    End Function

    Private Sub Nmbre(ByVal I As Integer, ByRef Mat As Matrice.ClasseMatrice)
        Dim Decim As Boolean
        Dim K As Integer
        Dim A As Single
        Dim Mat1 As New Matrice.ClasseMatrice
        Dim Mat2 As New Matrice.ClasseMatrice
        Dim E, N As Integer
        Dim VP As Integer



        ' Logic codes 900 to 908 also pass this range test but match no Case, so they fall through
        ' untouched.
        If sntA.T(I) >= 300 And sntA.T(I) < 1000 Then
            Select Case sntA.T(I)
                Case 300 'Transpose() ou t()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Transpo_Tab(Mat1, Mat)
                    I = sntA.P
                Case 301 'Nb de ligne() ou n()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    ' n() and p() produce a 1x1 matrix holding the argument's N or P count.
                    Mat.N = 1
                    Mat.P = 1
                    Mat.T(1, 1) = Mat1.N
                    I = sntA.P
                Case 302 'Nb de colonne() ou p()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Mat.N = 1
                    Mat.P = 1
                    Mat.T(1, 1) = Mat1.P
                    I = sntA.P
                Case 303 'Inverse() ou inv()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Inv_Tab(Mat1, Mat, False)
                    I = sntA.P
                Case 304 'Covariance() ou cov()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    covar_Tab(Mat1, Mat)
                    I = sntA.P
                Case 306 'CentrageReduction() ou cr()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    C_R_Tab(Mat1, Mat)
                    I = sntA.P
                Case 307
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Centre(Mat1, Mat)
                    I = sntA.P
                Case 308 'Deteminant() ou det()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Mat.N = 1
                    Mat.P = 1
                    Mat.T(1, 1) = Det_tab(Mat1)
                    I = sntA.P
                Case 309 'ValeursPropres() ou vp()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Val_Vect_Propre(Mat1, Mat, Mat2, VP)
                    I = sntA.P
                Case 400 'Corrélation() ou Corr()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Corr_Tab(Mat1, Mat)
                    I = sntA.P
                Case 401 'Frequence() ou Freq()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Freq_Tab(Mat1, Mat)
                    I = sntA.P

                Case 500 'Vecteurs propres ou vectp()
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    ' Same routine as code 309 with its two matrix outputs swapped, so Mat
                    ' receives the other output.
                    Val_Vect_Propre(Mat1, Mat2, Mat, VP)
                    I = sntA.P
                Case 501 'Profil Ligne
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Profil_Ligne_Tab(Mat1, Mat)
                    I = sntA.P

                Case 502 'Profil Colonne
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    Profil_Colonne_Tab(Mat1, Mat)
                    I = sntA.P

            End Select

        End If

        ' "(" starts a subexpression and "," starts the next argument of an indexed variable; in
        ' both cases Valeur parses from the token after it.
        If sntA.T(I) = 40 Or sntA.T(I) = 44 Then
            sntA.P = I + 1
            Valeur(sntA.P, Mat)
            I = sntA.P
        End If
        If sntA.T(I) >= 2000 Then
            sntA.P = I + 1
            Nmbre(sntA.P, Mat1)
            ' The two arguments are read one after the other into the same Mat1, the second
            ' starting at the comma; each is stored in an Integer, so fractional indices are
            ' rounded.
            E = Mat1.T(1, 1)
            Nmbre(sntA.P, Mat1)
            N = Mat1.T(1, 1)
            Mat.N = 1
            Mat.P = 1
            ' The code minus 1999 gives the sorted position, and mIndiceVar turns it into the mTM
            ' index, so the result is the single element at row E, column N.
            Mat.T(1, 1) = Me.mTM(mIndiceVar(sntA.T(I) - 1999)).Mat.T(E, N)
            I = sntA.P
        End If
        If sntA.T(I) >= 1000 Then
            sntA.P = I + 1
            ' The code minus 999 gives the sorted position of a plain variable; its whole stored
            ' matrix is passed with Mat to permute.
            permute(Me.mTM(mIndiceVar(sntA.T(I) - 999)).Mat, Mat)
            I = sntA.P
        End If
        ' Digits accumulate as codes minus 48; for "12.5" the integer part gives 12, the "." moves
        ' to the fraction loop, and 5 / 10^1 makes 12.5. A is a Single, so long literals keep only
        ' its precision.
        While (sntA.T(I) <= 57 And sntA.T(I) >= 48)
            A = A * 10 + (sntA.T(I) - 48)
            I = I + 1
            Decim = True
        End While
        If sntA.T(I) = 46 Then
            I = I + 1
            While (sntA.T(I) <= 57 And sntA.T(I) >= 48)
                K = K + 1
                A = A + (sntA.T(I) - 48) / 10 ^ K
                I = I + 1
            End While
            Decim = True
        End If
        ' A literal, or a lone ".", becomes a 1x1 matrix; when nothing was read, Mat is left as it
        ' was.
        If Decim = True Then
            Mat.N = 1
            Mat.P = 1
            Mat.T(1, 1) = A
            Decim = False
        End If
        sntA.P = I

    End Sub

    ''' <summary>
    ''' Reads a product or quotient chain: the first primary goes into Mat, then each "*" or "/"
    ''' reads the next primary into Mat1 and combines it with Mat.
    ''' </summary>
    Private Sub Term(ByVal I As Integer, ByRef Mat As Matrice.ClasseMatrice)
        Dim Mat1 As New Matrice.ClasseMatrice
        Dim Mat2 As New Matrice.ClasseMatrice
        Nmbre(I, Mat)
        I = sntA.P

        Do

            Select Case sntA.T(I)
                Case 42 'Multiply
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    ' The product is built in Mat2 from Mat and Mat1, and permute(Mat2, Mat)
                    ' follows so the running value stays in Mat for the next operator.
                    Prod_Tab(Mat, Mat1, Mat2)
                    permute(Mat2, Mat)
                    I = sntA.P
                Case 47 'Divide
                    sntA.P = I + 1
                    Nmbre(sntA.P, Mat1)
                    ' Division works only on element (1,1), e.g. "6/3" sets that cell to 2 and
                    ' leaves any other cells of Mat unchanged.
                    Mat.T(1, 1) = Mat.T(1, 1) / Mat1.T(1, 1)
                    I = sntA.P
                Case Else
                    Exit Do
            End Select

        Loop
    End Sub

    ''' <summary>
    ''' Reads a sum or difference of terms and then any comparisons, stopping at ")", ",", or, and,
    ''' the 0 terminator or any other token, with sntA.P left where the caller should continue.
    ''' </summary>
    Private Sub Valeur(ByVal I As Integer, ByRef Mat As Matrice.ClasseMatrice, Optional ByVal max As Integer = 0)
        Dim Dblx As Double
        Dim Mat1 As New Matrice.ClasseMatrice
        Dim Mat2 As New Matrice.ClasseMatrice

        ' A "." at the start reads nothing and leaves Mat as it is.
        If sntA.T(I) = 46 Then Exit Sub 'Ponctuation

        If max = 0 Then max = UBound(sntA.T, 1)

        On Error GoTo L_Erreur

        ' Only a "-" at the very first token skips the first term, so the loop below treats it as
        ' subtraction from the Mat passed in, which Calcule has just created.
        If I > 1 Or sntA.T(1) <> 45 Then 'Différent du Moins en premier élément
            Term(I, Mat)
            I = sntA.P
        Else
            sntA.P = 1
        End If

        Do

            Select Case sntA.T(I)
                Case 43 'Plus
                    sntA.P = I + 1
                    Term(sntA.P, Mat1)
                    Som_Tab(Mat, Mat1, Mat2)
                    permute(Mat2, Mat)
                    I = sntA.P

                Case 45 'Moins
                    sntA.P = I + 1
                    Term(sntA.P, Mat1)
                    Dif_Tab(Mat, Mat1, Mat2)
                    permute(Mat2, Mat)
                    I = sntA.P

                ' The cursor moves past ")" unless a "," follows, in which case it stays on the
                ' ")".
                Case 41 ' )
                    If sntA.T(I + 1) <> 44 Then sntA.P = I + 1
                    Exit Sub

                ' The cursor stays on the comma so the indexed-variable code in Nmbre starts its
                ' second argument there.
                Case 44 ' , pour les fonctions de deux variables
                    sntA.P = I
                    Exit Sub

                ' Comparisons store 1 or 0 in element (1,1), because a VB True is -1 and is
                ' negated. The right side is a full recursive Valeur, so chains group to the
                ' right: "1<2<3" evaluates 2<3 as 1, then 1<1 as 0.
                Case 900 '>
                    ' 900 followed by 902 comes from ">" and "=" written with a space between
                    ' them: the two-character table sees "> ", and the space is then dropped.
                    If sntA.T(I + 1) = 902 Then 'Cas de >=
                        sntA.P = I + 2
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx >= Mat1.T(1, 1))
                    Else
                        sntA.P = I + 1
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx > Mat1.T(1, 1))
                    End If

                    I = sntA.P

                Case 901 '<
                    If sntA.T(I + 1) = 902 Then
                        sntA.P = I + 2
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx <= Mat1.T(1, 1))
                    ElseIf sntA.T(I + 1) = 900 Then
                        sntA.P = I + 2
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx <> Mat1.T(1, 1))
                    Else
                        sntA.P = I + 1
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx < Mat1.T(1, 1))
                    End If

                    I = sntA.P

                Case 902 '=
                    ' "=<" and "=>" are not in the two-character table, so they arrive as 902
                    ' followed by 901 or 900 and are handled here.
                    If sntA.T(I + 1) = 901 Then
                        sntA.P = I + 2
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx <= Mat1.T(1, 1))
                    ElseIf sntA.T(I + 1) = 900 Then
                        sntA.P = I + 2
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx >= Mat1.T(1, 1))
                    Else
                        sntA.P = I + 1
                        Dblx = Mat.T(1, 1)
                        Valeur(sntA.P, Mat1)
                        Mat.T(1, 1) = -(Dblx = Mat1.T(1, 1))
                    End If

                    I = sntA.P

                Case 904 '<>
                    sntA.P = I + 1
                    Dblx = Mat.T(1, 1)
                    Valeur(sntA.P, Mat1)
                    Mat.T(1, 1) = -(Dblx <> Mat1.T(1, 1))
                    I = sntA.P

                Case 905 '>=
                    sntA.P = I + 1
                    Dblx = Mat.T(1, 1)
                    Valeur(sntA.P, Mat1)
                    Mat.T(1, 1) = -(Dblx >= Mat1.T(1, 1))
                    I = sntA.P

                Case 906 '<=
                    sntA.P = I + 1
                    Dblx = Mat.T(1, 1)
                    Valeur(sntA.P, Mat1)
                    Mat.T(1, 1) = -(Dblx <= Mat1.T(1, 1))
                    I = sntA.P

                ' not evaluates everything after it into Mat, then turns zero into 1 and any other
                ' value into 0.
                Case 908 'Pas logique
                    sntA.P = I + 1
                    Valeur(sntA.P, Mat)
                    Mat.T(1, 1) = -(Mat.T(1, 1) = 0)
                    I = sntA.P

                ' or and and are left to ValLogicMat, which reads the cursor left on them.
                Case 903, 907 'Ou logique dans Valeur
                    Exit Sub
                Case 0
                    Exit Sub
                Case Else
                    Exit Sub
            End Select

        Loop

' A run-time error ends evaluation silently, with Mat holding whatever had been computed so far.
L_Erreur:

    End Sub

    ''' <summary>
    ''' Evaluates and/or/not over values produced by Valeur, starting at token i and stopping at max
    ''' or the 0 terminator; parentheses recurse down to their matching ")", and sntA.P carries the
    ''' position back to the caller.
    ''' </summary>
    Private Sub ValLogicMat(ByRef Mat As Matrice.ClasseMatrice, Optional ByVal i As Integer = 1, Optional ByVal max As Integer = 0)

        Dim bool As Integer
        Dim k, j As Integer
        Dim Mat1 As New Matrice.ClasseMatrice
        On Error GoTo L_Erreur
        j = i
        sntA.P = j

        If max = 0 Then max = UBound(sntA.T, 1)

        Do
            If sntA.T(j) = 40 Then
                j = j + 1
                ValLogicMat(Mat, j, Search41(j))
                Mat.T(1, 1) = Math.Abs(Mat.T(1, 1))
                'En fin de boucle si j ne rencontre pas de OU logique
                j = sntA.P

            ElseIf sntA.T(j) = 907 Then 'And logique
                ' The right operand of and extends only to the next top-level or/and, as found by
                ' SearchOperande, so and binds tighter than the or handled below.
                j = j + 1
                ValLogicMat(Mat1, j, SearchOperande(j))
                ' A bitwise And of the two values: with the 0/1 produced by comparisons it is the
                ' logical and, but with other integers 2 and 1 give 0.
                Mat.T(1, 1) = CLng(Mat.T(1, 1)) And CLng(Mat1.T(1, 1))
                Mat.T(1, 1) = Math.Abs(Mat.T(1, 1))
                j = sntA.P

            ElseIf sntA.T(j) = 908 Then
                j = j + 1
                ValLogicMat(Mat, j, Search41(j))
                ' The operand runs to the enclosing ")"; the Abs, CBool, Not and CInt chain gives
                ' 1 when the value is 0 and 0 otherwise.
                bool = CInt(Mat.T(1, 1))
                Mat.T(1, 1) = Math.Abs(CInt(Not CBool(Math.Abs(bool))))
                j = sntA.P

            ElseIf sntA.T(j) = 903 Then
                j = j + 1

                ' The or chain is collected in TabIndice as value, code, value, ... starting at
                ' index 1, up to the ")" of the enclosing group found by Search41.
                k = Search41(j)
                Dim TabIndice(3) As Short
                TabIndice(1) = Math.Abs(Mat.T(1, 1))
                TabIndice(2) = 903

                While j < k
                    ValLogicMat(Mat1, j, k)
                    j = sntA.P
                    ' VB's And binds tighter than Or, so the j < max test applies only to the 907
                    ' check.
                    If sntA.T(j) = 903 Or sntA.T(j) = 907 And j < max Then
                        'Ou et et mis entre parenthèses
                        TabIndice(UBound(TabIndice, 1)) = Math.Abs(bool)
                        ReDim Preserve TabIndice(UBound(TabIndice, 1) + 1)
                        TabIndice(UBound(TabIndice, 1)) = sntA.T(j)
                        ReDim Preserve TabIndice(UBound(TabIndice, 1) + 1)
                        j = j + 1
                    Else
                        TabIndice(UBound(TabIndice, 1)) = Math.Abs(Mat1.T(1, 1))
                        ' The last operand fills the trailing slot, and ResoudTOr reduces the
                        ' collected chain to 0 or 1.
                        Mat.T(1, 1) = Math.Abs(ResoudTOr(TabIndice))
                        Exit While
                    End If
                End While

            Else
                ' Anything else is an arithmetic or comparison operand that Valeur reads up to the
                ' next or/and.
                Valeur(j, Mat, Search41(j))
                j = sntA.P

            End If

            If j >= max Then Exit Sub

            If sntA.T(j) = 0 Then Exit Sub

        Loop

L_Erreur:
    End Sub

    ''' <summary>
    ''' Reduces a chain laid out as value, operator, value, ... from index 1: the first pass folds
    ''' each 907 with its neighbours into 0 or 1 and shortens the array by two, and the second pass
    ''' ORs the values left at odd indices.
    ''' </summary>
    Function ResoudTOr(ByVal T() As Short) As Short
        Dim i As Short
        Dim Result, bool As Short

        For i = 2 To UBound(T, 1)
            ' The For limit is fixed when the loop starts, so this test against the current upper
            ' bound is what stops it once ReDim has shortened the array.
            If i >= UBound(T, 1) Then
                Exit For
            ElseIf UBound(T, 1) < 2 Then
                Exit For
            End If
            If T(i) = 907 Then 'ET logique
                bool = -(T(i - 1) <> 0 And T(i + 1) <> 0)
                T(i - 1) = bool
                If UBound(T, 1) > i + 1 Then
                    For M As Short = i To UBound(T, 1)
                        T(i) = T(i + 2)
                    Next M
                End If
                ReDim Preserve T(UBound(T, 1) - 2)
            End If
        Next

        Result = T(1)
        i = 1
        Do While i + 2 <= UBound(T, 1)
            i = i + 2
            ' Result becomes 1 unless both it and the next value are 0, e.g. 0 then 1 gives
            ' Not(True And False) = True, which is negated to 1.
            Result = -(Not (Result = 0 And T(i) = 0))
        Loop

        Return Result
    End Function

    ''' <summary>
    ''' Starting just inside a "(", counts depth up at 40 and down at 41 and returns the index of
    ''' the ")" that brings it to zero, or the last index of the token array when none does.
    ''' </summary>
    Function Search41(ByVal i As Integer) As Short
        Dim j As Short
        Dim n As Short

        j = 1
        n = i
        While j > 0 And n <= UBound(sntA.T, 1)
            If sntA.T(n) = 40 Then
                j = j + 1
            ElseIf sntA.T(n) = 41 Then
                j = j - 1
            End If
            n = n + 1
        End While
        n = n - 1

        Return n
    End Function

    ''' <summary>
    ''' Returns the index of the first or/and not nested in parentheses between i and the group's
    ''' closing ")", or that ")" when there is none, giving the end of an and operand.
    ''' </summary>
    Private Function SearchOperande(ByVal i As Integer) As Integer
        Dim n As Integer = i
        Dim d As Integer = 0
        Dim k As Integer = Search41(i)
        While n < k
            If sntA.T(n) = 40 Then
                d = d + 1
            ElseIf sntA.T(n) = 41 Then
                d = d - 1
            ElseIf d = 0 And (sntA.T(n) = 903 Or sntA.T(n) = 907) Then
                Exit While
            End If
            n = n + 1
        End While
        Return n
    End Function


    ''' <summary>
    ''' Only or, and and not choose the ValLogicMat path; comparisons alone are handled by Valeur.
    ''' </summary>
    Sub IsLogicSynt()
        Dim I As Integer
        IsLogic = False
        For I = 1 To UBound(sntA.T, 1)
            If sntA.T(I) = 903 Or sntA.T(I) = 907 Or sntA.T(I) = 908 Then
                IsLogic = True
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Orders the variable positions by decreasing name length so Conversion, which takes the first
    ''' prefix that matches, prefers "ab" over "a" followed by "b"; the names themselves are only
    ''' copied into NomVar and left in place in mTM.
    ''' </summary>
    Private Sub TriVariables()
        Dim I, J As Long
        Dim Max As Long
        Dim Fini As Boolean
        Dim Varx As String
        Dim Ind As Integer
        Dim NomVar() As String

        Max = UBound(mTM)

        ReDim NomVar(Max)
        For I = 1 To Max
            NomVar(I) = mTM(I).Nom
            mIndiceVar(I) = I
        Next

        For I = 1 To Max
            Fini = True
            'Pour chaque passage la taille max va aller en dimininuant
            'Tri bul dans l'ordre décroissant des tailles de la chaîne de caractères
            For J = 2 To Max

                ' A strict < never swaps names of equal length, so they keep their original
                ' relative order.
                If Len(NomVar(J - 1)) < Len(NomVar(J)) Then
                    Varx = NomVar(J - 1)
                    Ind = mIndiceVar(J - 1)
                    NomVar(J - 1) = NomVar(J)
                    mIndiceVar(J - 1) = mIndiceVar(J)
                    NomVar(J) = Varx
                    mIndiceVar(J) = Ind
                    Fini = False
                End If
            Next J
            If Fini = True Then I = Max
        Next I

    End Sub

End Class
