' Interprets a small line-based matrix script against a table of up to 50 named matrices held in
' TM. Before a top-level run, every name the script loads, declares, loops over or assigns gets a
' slot in TM. Each condition is also reduced to a bare expression, and each right-hand side is
' handed to a per-line parser. Execute then walks the lines and passes For, While and If blocks to
' handlers that find the matching closing line, run the body through a nested Execute over that
' sub-range, and return the closing index so the walk resumes after it. Expressions, indexes and
' bounds are computed by the shared parser CalcTemp, whose scalar result is read at T(1, 1); load
' and save lines report progress through the InfoLog event.
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions
Imports Selrazo.Data
Imports Selrazo.Data.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Graph
Imports Selrazo.Geocodage
Imports Microsoft.VisualBasic.FileIO
Imports System.Threading.Thread
Imports System.Text
Public Class ClasseMatrix

    '/////////////////////////////////////////////////////
    '///////// INITIALISATION des DIVERS
    '/////////////////////////////////////////////////////
    Dim CalcTemp As New ClasseParseurMatrix
    Public Sub New()
        ' Creates slots 0 to 50; lookups start at 1, so slot 0 is never used for a name.
        TM = New TabMatrix(50) {}
    End Sub
    ''' <summary>
    ''' This is the variable table: each slot pairs an uppercase name with its matrix. PlaceNom
    ''' keeps the names in non-increasing length order, and an empty name marks the end of the used
    ''' part.
    ''' </summary>
    Dim TM() As TabMatrix
    Dim Message As String
    '/////////////////////////////////////////////////////
    '///////// Variables concernant la gestion automatique
    '/////////////////////////////////////////////////////
    Dim Synt() As String
    ''' <summary>
    ''' All four arrays are indexed like Synt. SyntValue holds the normalized line, SyntPhrase the
    ''' text after its first '=', and SyntFormat the line reduced to a bare condition.
    ''' </summary>
    Dim SyntPhrase() As String
    Dim SyntValue() As String
    Dim SyntFormat() As String
    Dim SyntLogic() As Boolean


    '/////////////////////////////////////////////////////
    '///////// PROGRAMMATION AUTOMATIQUE
    '/////////////////////////////////////////////////////

    'Calculateurs simples
    Dim CalcLigne() As ClasseParseurMatrix


    ''' <summary>
    ''' Loads the script with one entry per line and a fresh parser per line. It also keeps a
    ''' normalized copy in which word operators become symbols and the spaces around comparison
    ''' signs and '=' are removed, so 'X = Y ge 2' becomes 'X=Y&gt;=2'. Execution reads Synt; the
    ''' normalized copy only feeds InitFormatPhrase.
    ''' </summary>
    Public WriteOnly Property Synthaxe() As String()
        Set(ByVal syntheses As String())

            ReDim Synt(UBound(syntheses))
            ReDim SyntValue(UBound(syntheses))
            ReDim SyntPhrase(UBound(syntheses))
            ReDim CalcLigne(UBound(syntheses))

            For J As Int16 = 0 To UBound(Synt)
                Synt(J) = syntheses(J)
                CalcLigne(J) = New ClasseParseurMatrix()
            Next J
            ReDim SyntValue(UBound(Synt))
            ReDim SyntPhrase(UBound(Synt))
            'Suppression des "ne" et autres mots afin de ne pas être confondu avec des variables
            For J As Int16 = 0 To UBound(Synt)
                Dim A As New System.Text.StringBuilder(Synt(J))

                A = MyCodeFonctions.ReplaceChaine(A, " ne ", "<>")
                A = MyCodeFonctions.ReplaceChaine(A, " lt ", "<")
                A = MyCodeFonctions.ReplaceChaine(A, " gt ", ">")
                A = MyCodeFonctions.ReplaceChaine(A, " eq ", "=")
                A = MyCodeFonctions.ReplaceChaine(A, " le ", "<=")
                A = MyCodeFonctions.ReplaceChaine(A, " ge ", ">=")

                A = MyCodeFonctions.ReplaceChaine(A, " >= ", ">=")
                A = MyCodeFonctions.ReplaceChaine(A, " <= ", "<=")
                A = MyCodeFonctions.ReplaceChaine(A, " <> ", "<>")

                ' Spaces next to '=', '<' and '>' are dropped one side at a time, so ' = '
                ' collapses to '=' in two steps.
                A = MyCodeFonctions.ReplaceChaine(A, " =", "=")
                A = MyCodeFonctions.ReplaceChaine(A, "= ", "=")
                A = MyCodeFonctions.ReplaceChaine(A, " <", "<")
                A = MyCodeFonctions.ReplaceChaine(A, " >", ">")
                A = MyCodeFonctions.ReplaceChaine(A, "< ", "<")
                A = MyCodeFonctions.ReplaceChaine(A, "> ", ">")

                SyntValue(J) = A.ToString()
            Next J
        End Set
    End Property
    '\\\\\\\\\\\\\\\\\\\\\\\
    'EXECUTION SIMPLE
    '\\\\\\\\\\\\\\\\\\\\\\\
    Public Sub Execute(Optional ByVal deb As Integer = 0, Optional ByVal fin As Integer = 0)
        'Dans l'appel à partir de l'intérieure de la classe cette méthode, Fin <> 0
        'Dans l'appel à partir des quatre classes utilisant cette classe, Fin = 0
        If fin = 0 And deb = 0 Then
            ' fin = 0 with deb = 0 marks the outer call. Names are placed before the parsers receive TM, and
            ' conditions and right-hand sides are prepared once for the whole run.
            InitNewNom()
            InitFormatCond()
            InitFormatPhrase()
            ' The top-level run covers every stored line.
            fin = UBound(Synt)
        End If

        ' Every call, nested ones included, pumps UI messages and checks IsBreak, so loops can be
        ' interrupted between passes; an interruption surfaces as an exception.
        Application.DoEvents()
        If IsBreak = True Then Throw New InvalidCastException("ATTENTION:" & vbTab & "L'étape MATRIX a été interrompue !")

        'La boucle qui analyse l'ensemble des instructions
        Dim ii As Integer
        ' Dispatch order matters: load, save and DIM lines are recognized first, then block
        ' openers, and any other line is treated as an assignment. Block handlers return the index
        ' of their closing line, which becomes ii so the next step resumes just after it.
        For ii = deb To fin
            ' An empty line ends the run, and no line below it is executed.
            If Synt(ii) = "" Then Exit For
            'Dans les matrix:
            If IsTabInMat(ii) Then
                GestionDuTABINMAT(ii)
            ElseIf IsMatInTab(ii) Then
                GestionDuMATINTAB(ii)
            ElseIf IsDim(ii) Then
                GestionDuDIM(ii)
            ElseIf LoopFor(Synt(ii)) Then
                ii = GestionDuFOR(ii)
            ElseIf LoopWhile(Synt(ii)) Then
                ii = GestionDuWHILE(ii)
            ElseIf LoopIf(Synt(ii)) Then
                ii = GestionDuIF(ii)
            Else
                GestionNORMALE(ii)
            End If
        Next ii
        ' A full pass, where the index ran past the last line, clears the variable table. An early
        ' stop on an empty line, or a nested run over a sub-range ending before the last line,
        ' keeps it.
        If ii > UBound(Synt) Then ReDim TM(50)
    End Sub
    '__________________________________________________________
    '///////////////////////////////////////////////////////
    ' Gestion des DIFFERENTS BLOCS
    '\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\
    'Gestion du TABINMAT
    Private Sub GestionDuTABINMAT(deb As Short)
        ' Handles 'TABINMAT file, name'. The words after the keyword are joined without spaces and
        ' split on the comma, so 'TABINMAT data, A' loads file 'data', resolved through
        ' RenvoiFichier with '.selrazo', into matrix A.
        Dim M As New MyTable
        Dim Chaine() As String
        Chaine = Split(Synt(deb), " ")
        Dim TBI As String = ""
        Dim TBJ, TBK As Short
        'Analyse de ligne
        For TBJ = 1 To UBound(Chaine)
            TBI = TBI & Chaine(TBJ)
        Next TBJ
        Chaine = Split(TBI, ",")
        M.Fichier = RenvoiFichier(Chaine(0), ".selrazo", False)

        'recherche du numéro de la matrice
        TBK = RechercheIndice(Chaine(1))

        ' InitNewNom already reserved this name, so the lookup finds that slot rather than a fresh
        ' empty one.
        TM(TBK).Nom = UCase(Trim(Chaine(1)))
        Put_TableNumDansMat(M, TM(TBK).Mat)
        onInfoLog(vbTab & "La matrice " & TM(TBK).Nom & " a été chargée.")
        onInfoLog(vbTab & "Elle contient " & TM(TBK).Mat.N & " lignes, et " & TM(TBK).Mat.P & " colonnes.")
        onInfoLog(vbTab & "_________________________")
    End Sub
    'Gestion du MATINTAB
    Private Sub GestionDuMATINTAB(deb As Short)
        ' Handles 'MATINTAB name, table': the named matrix is written to a table using the format
        ' '0.000'. If the name was never assigned, nothing is written, but the messages are still
        ' logged.
        Dim M As New MyTable
        Dim Chaine() As String
        Chaine = Split(Synt(deb), " ")
        Dim TBI As String = ""
        Dim TBJ, TBK As Short
        'Analyse de ligne
        For TBJ = 1 To UBound(Chaine)
            TBI = TBI & Chaine(TBJ)
        Next TBJ
        Chaine = Split(TBI, ",")
        'recherche du numéro de la matrice
        TBK = RechercheIndice(Chaine(0))
        If TM(TBK).Nom <> "" Then Put_MatDansTable(TM(TBK).Mat, M, Chaine(1), "0.000", "COL", "N")
        onInfoLog(vbTab & "La table " & Chaine(1) & " a été créée à partir de la matrice " & TM(TBK).Nom & ".")
        onInfoLog(vbTab & "Elle contient " & M.N & " lignes, et " & M.P & " colonnes.")
        onInfoLog(vbTab & "_________________________")
    End Sub
    'Gestion du If
    Private Function GestionDuIF(deb As Short) As Short
        Dim Lancement As Boolean
        Dim NextWord As String = ""
        Dim pos As Integer
        CalcTemp.PasseVariables(TM)
        CalcTemp.Phrase = SyntFormat(deb)
        CalcTemp.Calcule()
        Lancement = Not (CalcTemp.Resultat.T(1, 1) = 0)
        Do Until Lancement = True
            EndLoopIf(Synt, deb, NextWord, pos)
            deb = pos
            If NextWord = "EndIf" Then
                Return deb
            ElseIf NextWord = "ElseIf" Then
                ' The ElseIf line's own condition is tested; FormatCond has already stripped its
                ' marker words.
                CalcTemp.PasseVariables(TM)
                CalcTemp.Phrase = SyntFormat(deb)
                CalcTemp.Calcule()
                Lancement = Not (CalcTemp.Resultat.T(1, 1) = 0)
            ElseIf NextWord = "Else" Then
                EndLoopIf(Synt, deb, NextWord, pos)
                Execute(deb + 1, pos - 1)
                deb = pos
                Return deb
            End If
        Loop
        ' A true branch runs up to the next same-level marker, and any remaining Else or ElseIf
        ' markers are then skipped until EndIf.
        EndLoopIf(Synt, deb, NextWord, pos)
        Execute(deb + 1, pos - 1)
        deb = pos
        Do Until NextWord = "EndIf"
            EndLoopIf(Synt, deb, NextWord, pos)
            deb = pos
        Loop
        Return deb
    End Function
    'Gestion du for Next (i.e. boucle itérative)
    Private Function GestionDuFOR(deb As Short) As Short
        ' Runs 'For V = a To b [Step c]', split on single spaces, so each bound must be one token
        ' without spaces. The variable becomes a fresh 1×1 matrix, and From, To and Step are
        ' computed once before the first pass. The body runs through a nested Execute, and the
        ' Next line index is returned.
        Dim FromV, ToV, StepV, Val As Single
        Dim EndFor, TBlocal As Short
        EndFor = EndLoopFor(Synt, deb)
        'Par convention, les mots "for", "=", To et Step DOIVENT être séparés par un espace
        'De plus, Step est facultatif !
        Dim TBI() As String = Split(Trim(Synt(deb)), " ")
        ' Eight tokens means a Step clause, with its expression in token 7; otherwise the step is
        ' 1.
        If UBound(TBI) = 7 Then
            CalcTemp.PasseVariables(TM)
            CalcTemp.Phrase = TBI(7)
            CalcTemp.Calcule()
            StepV = CalcTemp.Resultat.T(1, 1)
        Else
            StepV = 1
        End If
        TBlocal = RechercheIndice(UCase(Trim(TBI(1))))
        TM(TBlocal).Nom = UCase(Trim(TBI(1)))
        TM(TBlocal).Mat = New ClasseMatrice
        TM(TBlocal).Mat.N = 1
        TM(TBlocal).Mat.P = 1
        CalcTemp.PasseVariables(TM)
        CalcTemp.Phrase = TBI(3)
        CalcTemp.Calcule()
        FromV = CalcTemp.Resultat.T(1, 1)
        CalcTemp.Phrase = TBI(5)
        CalcTemp.Calcule()
        ToV = CalcTemp.Resultat.T(1, 1)
        For Val = FromV To ToV Step StepV
            TM(TBlocal).Mat.T(1, 1) = Val
            Execute(deb + 1, EndFor - 1)
            Val = TM(TBlocal).Mat.T(1, 1)
        Next Val
        Return EndFor

    End Function
    'Gestion du while (boucle itérative)
    Private Function GestionDuWHILE(deb As Short) As Short
        ' Runs a While…Wend block and returns the Wend index. The condition is tested before the
        ' first pass and after each one, with a non-zero scalar meaning true; before each re-test
        ' the table is passed with PasseTableauValeurs.
        Dim Lancement As Boolean
        Dim EndWhile As Short
        EndWhile = EndLoopWhile(Synt, deb)
        CalcTemp.PasseVariables(TM)
        CalcTemp.Phrase() = SyntFormat(deb)
        CalcTemp.Calcule()
        Lancement = Not (CalcTemp.Resultat.T(1, 1) = 0)
        Do While Lancement = True
            Execute(deb + 1, EndWhile - 1)
            CalcTemp.PasseTableauValeurs(TM)
            CalcTemp.Phrase() = SyntFormat(deb)
            CalcTemp.Calcule()
            Lancement = Not (CalcTemp.Resultat.T(1, 1) = 0)
        Loop
        Return EndWhile
    End Function
    'Gestion du DIM
    Private Sub GestionDuDIM(deb As Short)
        ' Handles 'DIM name(rows, cols)': the words after DIM are joined, the name is whatever
        ' precedes '(', and the depth-zero comma splits the two size expressions. For 'DIM M(2*K,
        ' 3)', TBI is 'M(2*K,3)' and the comma is at position 6, giving '2*K', and '3' once the
        ' final ')' is cut. Both sizes, converted to Short, must be positive, and the matrix is
        ' then replaced by a new one; a line without '(' does nothing.
        Dim Chaine() As String
        Dim TBJ, TBK, NbLigne, NbColonne As Short
        Dim TBNomMatrix As String
        Dim ChaineParam1, ChaineParam2, TBI As String
        Chaine = Split(Synt(deb), " ")
        TBI = ""
        For TBJ = 1 To UBound(Chaine)
            TBI = TBI & Chaine(TBJ)
        Next TBJ
        If InStr(1, TBI, "(") > 0 Then
            TBI = Trim(TBI)

            TBJ = InStr(1, TBI, "(")
            TBNomMatrix = UCase(Mid(TBI, 1, TBJ - 1))
            TBK = RechercheIndice(TBNomMatrix)
            Dim Pos As Short
            Pos = SearchSameLevel(TBI, TBJ + 1, ",")
            If Pos > 0 Then
                ChaineParam1 = Mid(TBI, TBJ + 1, Pos - TBJ - 1)
                ChaineParam2 = Mid(TBI, Pos + 1, Len(TBI))
                ChaineParam2 = Mid(ChaineParam2, 1, Len(ChaineParam2) - 1)
            Else
                Throw New InvalidCastException("ERREUR: La matrice doit absolument avoir deux dimensions")
            End If


            'Faire le calcul de la première dimension
            CalcTemp.PasseVariables(TM)
            CalcTemp.Phrase() = ChaineParam1
            CalcTemp.Calcule()
            NbLigne = CalcTemp.Resultat.T(1, 1)
            'Faire le calcul de la deuxième dimension
            CalcTemp.Phrase() = ChaineParam2
            CalcTemp.Calcule()
            NbColonne = CalcTemp.Resultat.T(1, 1)
            If NbColonne > 0 And NbLigne > 0 Then
                TM(TBK).Mat = New ClasseMatrice
                TM(TBK).Mat.N = NbLigne
                TM(TBK).Mat.P = NbColonne
            Else
                Throw New InvalidCastException("ERREUR: Les indices de la matrice " & TBNomMatrix & " sont hors des plages")
            End If
        End If
    End Sub
    'Dans le cas de toute autre affectation
    Private Function GestionNORMALE(deb As Short) As Short
        ' Handles assignments by splitting the raw line on '='. With '(' on the left it sets one
        ' element: the matrix must already be named, indexes are 1-based and checked against N and
        ' P, and the scalar result is stored, so 'A(2,3) = X*2' writes T(2, 3). Without '(' the
        ' variable gets a new matrix, which is passed to permute along with the parser result.
        Dim Chaine() As String
        Dim TBJ, TBK, NbLigne, NbColonne As Short
        Dim TBNomMatrix As String
        Dim ChaineParam1, ChaineParam2 As String
        Chaine = Split(Synt(deb), "=")
        If InStr(1, Chaine(0), "(") > 0 Then
            Chaine(0) = Trim(Chaine(0))
            TBJ = InStr(1, Chaine(0), "(")
            TBNomMatrix = UCase(Mid(Chaine(0), 1, TBJ - 1))
            TBK = RechercheIndice(TBNomMatrix)
            If TM(TBK).Nom = "" Then Throw New InvalidCastException("ERREUR: La matrice " & TBNomMatrix & " n'a pas été déclarée")
            Dim Pos As Short
            Pos = SearchSameLevel(Chaine(0), TBJ + 1, ",")
            If Pos > 0 Then
                ChaineParam1 = Mid(Chaine(0), TBJ + 1, Pos - TBJ - 1)
                ChaineParam2 = Mid(Chaine(0), Pos + 1, Len(Chaine(0)))
                ChaineParam2 = Mid(ChaineParam2, 1, Len(ChaineParam2) - 1)
            Else
                Throw New InvalidCastException("ERREUR: La matrice doit absolument avoir deux dimensions")
            End If

            'Faire le calcul de la première dimension
            CalcTemp.PasseVariables(TM)
            CalcTemp.Phrase() = ChaineParam1
            CalcTemp.Calcule()
            NbLigne = CalcTemp.Resultat.T(1, 1)
            'Faire le calcul de la deuxième dimension
            CalcTemp.Phrase() = ChaineParam2
            CalcTemp.Calcule()
            NbColonne = CalcTemp.Resultat.T(1, 1)
            If NbColonne > 0 And NbLigne > 0 And NbLigne <= TM(TBK).Mat.N And NbColonne <= TM(TBK).Mat.P Then
                'Faire le calcul de la valeur de l'élément
                CalcTemp.PasseVariables(TM)
                CalcTemp.Phrase() = Trim(Chaine(1))
                CalcTemp.Calcule()
                TM(TBK).Mat.T(NbLigne, NbColonne) = CalcTemp.Resultat.T(1, 1)

            Else
                Throw New InvalidCastException("ERREUR: Les indices de la matrice " & TBNomMatrix & " sont hors des plages")
            End If
        Else
            TBK = RechercheIndice(Trim(Chaine(0)))
            'Faire le calcul de la valeur
            TM(TBK).Nom = UCase(Trim(Chaine(0)))

            CalcTemp.PasseVariables(TM)
            CalcTemp.Phrase() = Trim(Chaine(1))
            CalcTemp.Calcule()
            TM(TBK).Mat = New ClasseMatrice
            permute(CalcTemp.Resultat, TM(TBK).Mat)
        End If
    End Function
    ''' <summary>
    ''' TABINMAT, MATINTAB and DIM are recognized from the first space-separated word regardless of
    ''' case, whereas For, While, If and their closing words must match case exactly.
    ''' </summary>
    Private Function IsTabInMat(ByVal j As Integer) As Boolean
        Dim Chaine() As String
        Dim Flag As Boolean = False
        Chaine = Split(Trim(Synt(j)), " ")
        If UCase(Chaine(0)) = "TABINMAT" Then Flag = True
        Return Flag
    End Function
    Private Function IsMatInTab(ByVal j As Integer) As Boolean
        Dim Chaine() As String
        Dim Flag As Boolean = False
        Chaine = Split(Trim(Synt(j)), " ")
        If UCase(Chaine(0)) = "MATINTAB" Then Flag = True
        Return Flag
    End Function
    Private Function IsDim(ByVal j As Integer) As Boolean
        Dim Chaine() As String
        Dim Flag As Boolean = False
        Chaine = Split(Trim(Synt(j)), " ")
        If UCase(Chaine(0)) = "DIM" Then Flag = True
        Return Flag
    End Function
    Private Function LoopFor(St As String) As Boolean
        Dim Chaine() As String
        Dim Flag As Boolean = False
        Chaine = Split(Trim(St), " ")
        ' Accepts only 'For V = a To b' (6 tokens) or that form with 'Step c' (8 tokens), with
        ' token 4 equal to 'To'; AndAlso keeps token 4 from being read for shorter lines.
        If Chaine(0) = "For" And (UBound(Chaine) = 5 Or UBound(Chaine) = 7) AndAlso Chaine(4) = "To" Then
            If UBound(Chaine) = 7 Then
                If Chaine(6) = "Step" Then Flag = True
            Else
                Flag = True
            End If
        End If
        Return Flag
    End Function
    Private Function LoopWhile(St As String) As Boolean
        Dim Flag As Boolean = False
        Dim Chaine() As String = Split(Trim(St), " ")
        ' Requires 'While' followed by at least two more words.
        If Chaine(0) = "While" Then If UBound(Chaine) > 1 Then Flag = True
        Return Flag
    End Function
    Private Function LoopIf(ByVal St As String) As Boolean
        Dim Chaine() As String
        Dim Flag As Boolean = False
        Chaine = Split(Trim(St), " ")
        ' An If line needs at least three words and must end with 'Then'.
        If UBound(Chaine) >= 2 And (Chaine(0) = "If") And (Chaine(UBound(Chaine)) = "Then") Then Flag = True
        Return Flag
    End Function
    'Recherche du dernier Loop
    Private Sub EndLoopIf(Synt() As String, deb As Integer, ByRef NextWord As String, ByRef pos As Integer)
        ' Scans forward from the line after deb, counting nested 'If … Then' lines up and EndIf
        ' lines down. It reports, in NextWord, the first outer-level Else or ElseIf, or the EndIf
        ' that closes the block, and gives its index in pos; markers inside nested blocks are
        ' passed over.
        Dim LoopLevel As Integer = 1
        deb += 1
        Dim Chaine() As String = Split(Trim(Synt(deb)), " ")

        Do Until deb > UBound(Synt)
            If UBound(Chaine) >= 2 And (Chaine(0) = "If") And (Chaine(UBound(Chaine)) = "Then") Then
                LoopLevel += 1
            ElseIf Chaine(0) = "EndIf" Then
                LoopLevel -= 1
            End If

            If LoopLevel = 0 Then
                NextWord = "EndIf" : pos = deb : Exit Sub
            ElseIf (LoopLevel = 1 And Chaine(0) = "Else") Then
                NextWord = "Else" : pos = deb : Exit Sub
            ElseIf (LoopLevel = 1 And Chaine(0) = "ElseIf") Then
                NextWord = "ElseIf" : pos = deb : Exit Sub
            End If
            deb += 1
            If deb <= UBound(Synt) Then Chaine = Split(Trim(Synt(deb)), " ")
        Loop
        ' Without a matching EndIf, the block ends with the script.
        NextWord = "EndIf" : pos = deb
    End Sub
    'Recherche du dernier Loop
    Private Function EndLoopFor(Synt() As String, deb As Integer) As Integer
        ' Returns the index of the Next that matches the For at deb, counting nested For lines of
        ' 6 or 8 words up and Next lines down.
        Dim LoopLevel As Integer = 1
        deb += 1
        Dim Chaine() As String = Split(Trim(Synt(deb)), " ")

        Do Until deb > UBound(Synt)

            If (UBound(Chaine) = 5 Or UBound(Chaine) = 7) And (Chaine(0) = "For") Then
                LoopLevel += 1

            ElseIf Chaine(0) = "Next" Then
                LoopLevel -= 1
            End If

            If LoopLevel = 0 Then
                Return deb
            End If
            deb += 1
            Chaine = Split(Trim(Synt(deb)), " ")
        Loop
        Return 0
    End Function
    Private Function EndLoopWhile(Synt() As String, deb As Integer) As Integer
        ' Uses the same depth count for While and Wend, returning the index of the matching Wend.
        Dim LoopLevel As Integer = 1
        deb += 1
        Dim Chaine() As String = Split(Trim(Synt(deb)), " ")

        Do Until deb > UBound(Synt)

            If Chaine(0) = "While" Then
                LoopLevel += 1
            ElseIf Chaine(0) = "Wend" Then
                LoopLevel -= 1
            End If

            If LoopLevel = 0 Then
                Return deb
            End If
            deb += 1
            Chaine = Split(Trim(Synt(deb)), " ")
        Loop
        Return 0

    End Function

    ''' <summary>
    ''' For each line containing '=', gives that line's parser the variable table and the normalized
    ''' text after the first '=', so 'X=Y&gt;=2' yields 'Y&gt;=2'.
    ''' </summary>
    Private Sub InitFormatPhrase()
        Dim Chaine() As String
        For J As Integer = 0 To UBound(Synt)
            Chaine = Split(SyntValue(J), "=")
            If InStr(SyntValue(J), "=") > 0 Then
                CalcLigne(J).PasseVariables(TM)
                SyntPhrase(J) = Trim(Mid(SyntValue(J), InStr(SyntValue(J), "=") + 1))
                CalcLigne(J).Phrase = SyntPhrase(J)
            End If
        Next J
    End Sub
    'Format des conditions
    Private Function FormatCond(St As String) As String
        ' Reduces a While, If or ElseIf line to its bare condition with spaced symbolic operators,
        ' so 'If A ge 3 Then' becomes 'A >= 3'. 'ElseIf ' is removed before 'If ' so that it is
        ' not left behind as 'Else'.
        St = Trim(St)
        St = Replace(St, "While ", vbNullString)
        St = Replace(St, "ElseIf ", vbNullString)
        St = Replace(St, "If ", vbNullString)
        St = Replace(St, " Then", vbNullString)
        St = Replace(St, "Where ", vbNullString)
        St = Replace(St, " ne ", " <> ")
        St = Replace(St, " lt ", " < ")
        St = Replace(St, " gt ", " > ")
        St = Replace(St, " eq ", " = ")
        St = Replace(St, " le ", " <= ")
        St = Replace(St, " ge ", " >= ")
        FormatCond = St

    End Function
    ''' <summary>
    ''' Builds SyntFormat for every line, conditional or not, so the block handlers can index it by
    ''' line number.
    ''' </summary>
    Public Sub InitFormatCond()
        ReDim SyntFormat(UBound(Synt))
        For J As Int16 = 0 To UBound(Synt)
            SyntFormat(J) = FormatCond(Synt(J))
        Next J
    End Sub
    ''' <summary>
    ''' Reserves a TM slot, in name-length order, for each name introduced before the first empty
    ''' line. These are the matrix of a TABINMAT line (which must contain exactly one comma), the
    ''' DIM name before '(', a For variable, and the left side of an assignment whose '=' is a
    ''' separate word. So 'X = 1' is registered here, while 'X=1' only gets a slot when it first
    ''' runs.
    ''' </summary>
    Private Sub InitNewNom()
        Dim J As Integer = 0
        Dim K As Integer = 1
        Dim Chaine() As String
        Dim Chaine2() As String
        Dim Chaine3 As String
        Dim PosOpen As Integer
        Dim L As Int16
        Do Until J > UBound(Synt)
            If Synt(J) = "" Then Exit Do
            ' Uppercasing here makes every reserved name uppercase, matching the comparisons in
            ' RechercheIndice.
            Chaine = Split(Trim(UCase(Synt(J))), " ")
            If Chaine(0) = "TABINMAT" Then

                'Analyse de ligne
                Chaine3 = ""
                For L = 1 To UBound(Chaine)
                    Chaine3 = Chaine3 & Chaine(L)
                Next L
                Chaine2 = Split(Chaine3, ",")
                If UBound(Chaine2) = 1 Then
                    PlaceNom(Chaine2(1))
                Else
                    Throw New InvalidCastException("ERREUR: Aucun nom de matrice n'a été saisi.")
                End If
            ElseIf Chaine(0) = "DIM" Then
                PosOpen = InStr(1, Chaine(1), "(")
                Chaine(1) = Mid(Chaine(1), 1, PosOpen - 1)
                PlaceNom(Chaine(1))


            ElseIf Chaine(0) = "FOR" Then
                If Chaine(2) = "=" Then
                    PlaceNom(Chaine(1))
                End If

            ElseIf UBound(Chaine) >= 1 Then
                ' 'A(1,2) = 5' passes 'A(1,2)', and PlaceNom drops the index part.
                If Chaine(1) = "=" Then
                    PlaceNom(Chaine(0))
                End If
            End If

            J += 1
        Loop
    End Sub
    'Fonction de recherche de l'indice pour un nom de variable
    Private Function RechercheIndice(Nom As String) As Integer
        ' Scans linearly from slot 1 and returns the slot holding this name, compared in
        ' uppercase. Otherwise it returns the first empty slot, which callers then claim by
        ' setting Nom.
        Dim TBI As Integer
        TBI = 1
        Do Until TM(TBI).Nom = UCase(Nom) Or TM(TBI).Nom = ""
            TBI = TBI + 1
        Loop
        RechercheIndice = TBI
    End Function
    'Procédure permettant de placer un nom à l'endroit optimal
    Private Sub PlaceNom(Nom As String)
        'Avant de créer un nouveau nom, il vaut mieux vérifier qu'il n'existe pas déjà
        Dim PosOpen As Integer
        Dim J, K As Integer
        ' Inserts a name so that TM stays ordered by non-increasing length. It skips entries at
        ' least as long, stops on a match or an empty slot, and shifts later names down one slot,
        ' down to slot 50; only names move, not matrices. For example, 'ABC','X' plus 'YY' gives
        ' 'ABC','YY','X'.
        If InStr(1, Nom, "(") > 0 Then
            PosOpen = InStr(1, Nom, "(")
            Nom = UCase(Mid(Trim(Nom), 1, PosOpen - 1))
        End If
        J = 1
        Do While Len(TM(J).Nom) >= Len(Nom) And TM(J).Nom <> UCase(Nom) And TM(J).Nom <> ""
            J += 1
        Loop
        ' When the scan stops on the same name, the table is left unchanged.
        If TM(J).Nom = Nom Then Exit Sub


        'Maintenant, il s'agit de déplacer toutes les variables
        For K = 49 To J Step -1
            TM(K + 1).Nom = TM(K).Nom
        Next K
        TM(J).Nom = Nom
    End Sub


    '______________________________________________________
    '///////////////////////////////////////////////////////
    ' DIVERSES FONCTIONS
    '\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\\

    'Fonction de recherche d'une parenthèse fermante de même niveau
    Private Function SearchSameLevel(St As String, DebPos As Integer, Car As String) As Integer
        ' Returns the position of the first Car at depth zero from DebPos onward, where depth
        ' counts '(' up and ')' down, or 0 if there is none. Starting just after an opening '(',
        ' the text 'f(1,2),3)' yields the comma before 3, not the one inside f.
        Dim NiveauParenthèse As Short = 0
        Dim i As Integer = DebPos
        Do Until (Mid(St, i, 1) = Car And NiveauParenthèse = 0) Or i > Len(St)
            If Mid(St, i, 1) = "(" Then
                NiveauParenthèse = NiveauParenthèse + 1
            ElseIf Mid(St, i, 1) = ")" Then
                NiveauParenthèse = NiveauParenthèse - 1
            End If
            i = i + 1
        Loop
        If i > Len(St) Then i = 0
        SearchSameLevel = i
    End Function
    '/////////////////////////////////////////////////////////
    'Messages d'information
    '\\\\\\\\\\\\\\\\\\\\\\\\\
    Public Event InfoLog(ByVal Info As String)
    ''' <summary>
    ''' Raises InfoLog so that a host can display the progress messages.
    ''' </summary>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub


End Class
