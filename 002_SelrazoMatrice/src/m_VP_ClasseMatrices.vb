Imports Selrazo.Matrice
Namespace Fonctions

''' <summary>
''' Eigenvalue and eigenvector routines on ClasseMatrice. Vectors are N x 1 matrices indexed from 1
''' in column 1.
''' </summary>
Public Module m_VP_ClasseMatrices

#Region "  Valeurs propres  "

    '********************************************************************************************************
    '   Calcul des valeurs propres de A par la méthode de Jacobi (A doit être symétrique) A V= lambda V
    '      Proc suivante.
    '*******************************************************************************************************
    Public Sub Val_Propre_Tab(ByVal A As ClasseMatrice, ByRef VP As ClasseMatrice, ByRef Err As Integer)
        Dim Eps As Double, Iter As Integer, i As Integer, j As Integer, k As Integer, N As Integer
        Dim Aux As Double
        Dim D As New ClasseMatrice, BB As New ClasseMatrice, B As New ClasseMatrice
        dimensionne(A, D)
        dimensionne(A, BB)
        dimensionne(A, B)
        permute(A, D)
        N = A.N
        Eps = 1
        Iter = 1
        ' Stops once the sum of absolute values below D's diagonal is at most 1e-9 * N², or after
        ' 499 passes. For N = 4 the bound is 1.6e-8. When the pass limit is hit, the diagonal is
        ' returned as it stands.
        While (Eps > (1.0E-09 * (Math.Pow(N, 2))) And Iter < 500)
            Crout_Tab(D, BB, B, Err)
            Prod_Tab(B, BB, D)
            If Err = 1 Then Exit Sub
            ' Eps is rebuilt from zero on every pass, from the strictly lower triangle only.
            Eps = 0
            For k = 1 To N - 1
                For i = k + 1 To N
                    Eps = Eps + Math.Abs(D.T(i, k))
                Next
            Next
            Iter = Iter + 1
        End While
        VP.N = N
        VP.P = 1
        ' The diagonal of the last D gives the eigenvalues, stored as an N x 1 column.
        For i = 1 To N
            VP.T(i, 1) = D.T(i, i)
        Next
        ' Callers rely on descending order, since Val_Vect_Propre pairs column l of the vectors
        ' with row l of VP.
        Tri_Vec(VP)
        Exit Sub
    End Sub
    '******************************************************************************
    '   trie un vecteur Vp dans l'ordre decroissant (proc suivante)
    '******************************************************************************
    Public Sub Tri_Vec(ByRef VP As ClasseMatrice)
        Dim i As Integer, j As Integer
        Dim X As Double
        ' Exchange sort on column 1 only, O(N²) comparisons. Equal values are not swapped.
        For i = 1 To VP.N - 1
            For j = i + 1 To VP.N
                If VP.T(j, 1) > VP.T(i, 1) Then X = VP.T(j, 1) : VP.T(j, 1) = VP.T(i, 1) : VP.T(i, 1) = X
            Next
        Next
    End Sub

#End Region
#Region "  Vecteur  propres  "
    ' ************************************************************************************************
    '   Calcul des Vect propres de A par la méthode de Jacobi (A doit être symétrique) A V= lambda V
    '    A est une matrice symétrique
    '    VP les valeur propres par ordre décroissant  (proc Qui calcul les val propres: Val_Propre_Tab)
    '    VectP est la matrice des vecteur propres (unitaire) V(X=1...N) =VectP(X=1...N,X)
    ' *************************************************************************************************
    Public Sub Val_Vect_Propre(ByVal A As ClasseMatrice, ByRef VP As ClasseMatrice, ByRef VectP As ClasseMatrice, ByRef Err As Integer)
        Dim i As Integer, j As Integer, k As Integer, l As Integer, N As Integer
        Dim sp As Double, lambda As Double, EpsX As Double
        Dim B As New ClasseMatrice, BB As New ClasseMatrice, BBB As New ClasseMatrice, D As New ClasseMatrice, V As New ClasseMatrice
        Dim WW As New ClasseMatrice, ViP As New ClasseMatrice, ViP1 As New ClasseMatrice, Xp As New ClasseMatrice
        Dim Eps As New ClasseMatrice, Tab() As Double
        N = A.N

        dimensionne(A, B) : dimensionne(A, BB) : dimensionne(A, BBB) : dimensionne(A, D) : dimensionne(A, V)
        dimensionne(A, VectP)
        WW.N = N : WW.P = 1
        dimensionne(WW, ViP)
        dimensionne(WW, ViP1)
        dimensionne(WW, Eps)
        ReDim Tab(N)
        permute(A, BB)
        ' BB holds the input for the shifted systems below. VP comes back sorted in descending
        ' order.
        Val_Propre_Tab(A, VP, Err)
        If Err <> 1 Then
            '*********Def tab Eps
            EpsX = 0
            ' Each tolerance is one thousandth of the gap to the next eigenvalue. For VP = 5, 3, 1
            ' this gives 0.002, 0.002.
            For j = 2 To N
                Eps.T(j - 1, 1) = Math.Abs((VP.T(j, 1) - VP.T(j - 1, 1))) / 1000
            Next j
            ' After the loop j is N + 1, so this gives the last entry the previous tolerance.
            Eps.T(j - 1, 1) = Eps.T(j - 2, 1)
            ' Each shift sits just below its eigenvalue, e.g. 5 - 0.002 = 4.998, so that
            ' eigenvalue is the nearest one to the shift. A repeated eigenvalue has no gap: its
            ' shift is kept a billionth of its size below it, or the shifted matrix is singular.
            For j = 1 To N
                Tab(j) = VP.T(j, 1) - Math.Max(Eps.T(j, 1), 0.000000001 * Math.Max(Math.Abs(VP.T(j, 1)), 1))
            Next j
            '*********boucle principale
            For l = 1 To N
            ' The results left in D and BBB are reused by every solve in the loop below, so they
            ' must not change inside it.
            Id_Tab(B, N) : cXTab(Tab(l), B, D) : Dif_Tab(BB, D, V) : Crout_Tab(V, D, BBB, Err)
            ' The start vector is the l-th unit vector.
            For j = 1 To N
                If j = l Then WW.T(j, 1) = 1
                If j <> l Then WW.T(j, 1) = 0
            Next j
            Dim lim As Integer = 100
            j = 1 : lambda = 0 : sp = 10
            ' At most 99 solves. The loop stops earlier when successive unit vectors differ by
            ' 1e-20 or less.
            While j < lim And sp > 1.0E-20
                Resoud_LUx_b(D, BBB, WW, ViP)
                ' Rescaling to unit length keeps the vector bounded as the repeated solves amplify
                ' it.
                lambda = 1 / N_Cart_Vec(ViP)
                For i = 1 To N : ViP1.T(i, 1) = ViP.T(i, 1) * lambda : Next i
                sp = Distance(ViP1, WW)
                For i = 1 To N : WW.T(i, 1) = ViP1.T(i, 1) : Next i
                j = j + 1
            End While
            ' Column l of VectP pairs with row l of VP.
            For j = 1 To N : VectP.T(j, l) = WW.T(j, 1) : Next j
            Next l
            Exit Sub
        End If
    End Sub
    '*****************************************************************************************************
    '  Calcul des Vec propres de A par la méthode de Jacobi (A ne doit pas etre symétrique)
    '     Cette méthode sert dans le cas de la recherche des Vect propres et valeurs propres de
    '     la matice Ut W-1 U (Wij, element de la matrice de ponderation, et Uik element de la matrice A.F.C.
    '***********************************************************************
    Public Sub Val_Vect_Propre_AFC(ByVal A As ClasseMatrice, ByRef VP As ClasseMatrice, ByRef VectP As ClasseMatrice, ByRef Err As Integer)
        Dim i As Integer, j As Integer, k As Integer, l As Integer, N As Integer
        Dim sp As Double, lambda As Double, EpsX As Double
        Dim B As New ClasseMatrice, BB As New ClasseMatrice, BBB As New ClasseMatrice, D As New ClasseMatrice, V As New ClasseMatrice
        Dim WW As New ClasseMatrice, ViP As New ClasseMatrice, ViP1 As New ClasseMatrice, Xp As New ClasseMatrice
        Dim Eps As New ClasseMatrice, Tab() As Double
        N = A.N
        dimensionne(A, B) : dimensionne(A, BB) : dimensionne(A, BBB) : dimensionne(A, D) : dimensionne(A, V)
        WW.N = N : WW.P = 1
        dimensionne(WW, ViP)
        dimensionne(WW, ViP1)
        dimensionne(WW, Eps)
        VectP.N = N : VectP.P = N
        ReDim Tab(N)
        permute(A, BB)
        Val_Propre_Tab(A, VP, Err)

        ' The largest eigenvalue is dropped. The others move up one row, and only N - 1 vectors
        ' are computed, so column N of VectP is never filled.
        For j = 1 To N - 1
            VP.T(j, 1) = VP.T(j + 1, 1)
        Next j
        '*********Def tab Eps
        EpsX = 0
        For j = 2 To N - 1
            Eps.T(j - 1, 1) = Math.Abs((VP.T(j, 1) - VP.T(j - 1, 1))) / 1000
        Next j
        Eps.T(j - 1, 1) = Eps.T(j - 2, 1)
        For j = 1 To N - 1
            Tab(j) = VP.T(j, 1) - Math.Max(Eps.T(j, 1), 0.000000001 * Math.Max(Math.Abs(VP.T(j, 1)), 1))
        Next j
        '*********boucle principale
        For l = 1 To N - 1
            Id_Tab(B, N) : cXTab(Tab(l), B, D) : Dif_Tab(BB, D, V) : Crout_Tab(V, D, BBB, Err)
            For j = 1 To N
                If j = l Then WW.T(j, 1) = 1
                If j <> l Then WW.T(j, 1) = 0
            Next j
            Dim lim As Integer = 100
            j = 1 : lambda = 0 : sp = 10
            While j < lim And sp > 1.0E-20
                Resoud_LUx_b(D, BBB, WW, ViP)
                lambda = 1 / N_Cart_Vec(ViP)
                For i = 1 To N : ViP1.T(i, 1) = ViP.T(i, 1) * lambda : Next i
                sp = Distance(ViP1, WW)
                For i = 1 To N : WW.T(i, 1) = ViP1.T(i, 1) : Next i
                j = j + 1
            End While
            For j = 1 To N : VectP.T(j, l) = WW.T(j, 1) : Next j
        Next l
    End Sub
#End Region

End Module
End Namespace
