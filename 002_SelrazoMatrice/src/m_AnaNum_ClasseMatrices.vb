Imports Selrazo.Matrice
Namespace Fonctions
''' <summary>
''' Module regroupant des outils relatifs aux matrices
''' déclarée dans Selrazo.Matrice.ClasseMatrice
''' </summary>
''' <remarks></remarks>
Public Module m_AnaNum_ClasseMatrices
    ''' <summary>
    ''' calcul le déterminant de A à partir de la décomposition de Crout de A
    ''' </summary>
    ''' <param name="A"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Det_tab(ByVal A As ClasseMatrice) As Double
        Dim Err As Integer
        Dim i As Integer
        Dim L As ClasseMatrice = New ClasseMatrice()
        Dim U As ClasseMatrice = New ClasseMatrice()
        'déclaration de  U et L
        L.N = A.N
        U.P = A.N
        Call dimensionne(L, U)
        'décomposition de Crout
        Call Crout_Tab(A, L, U, Err)
        'calcul du déterminant
        Det_tab = U.T(1, 1)
        ' Crout_Tab leaves L with a unit diagonal, so det(A) equals the product of U's diagonal.
        ' Example: a U diagonal of 2, 3 and 0.5 gives 3.
        For i = 2 To A.N
            Det_tab = Det_tab * U.T(i, i)
        Next
    End Function


    ''' <summary>
    ''' décompose A en LtU avec t(L)=U
    ''' </summary>
    ''' <param name="A">A est une matrice symétrique définie positive</param>
    ''' <param name="Res">A=LtU avec t(L)=U</param>
    ''' <remarks></remarks>
    Public Sub Cholesky(ByVal A As ClasseMatrice, ByRef Res As ClasseMatrice)
        ' Only the lower triangle of A is read. Example: A = [[4,2],[2,5]] gives Res(1,1) = 2,
        ' Res(2,1) = 1 and Res(2,2) = Sqrt(5-1) = 2. A non-positive pivot makes Math.Sqrt return
        ' NaN, which then spreads into later entries.
        Dim i, j, k As Integer
        Dim s As Double

        dimensionne(A, Res)
        Res.T(1, 1) = Math.Sqrt(A.T(1, 1))
        For i = 2 To A.N
            Res.T(i, 1) = A.T(i, 1) / Res.T(1, 1)
        Next
        For j = 2 To A.N
            For i = j To A.N
                s = 0.0
                For k = 1 To j - 1
                    s = s + Res.T(i, k) * Res.T(j, k)
                Next k
                If (j = i) Then
                    Res.T(i, j) = Math.Sqrt(A.T(i, j) - s)
                End If
                If (j < i) Then
                    Res.T(i, j) = (A.T(i, j) - s) / Res.T(j, j)
                End If
            Next i
        Next j
        ' The loops above write only where i >= j, so the upper triangle is set to zero here to
        ' leave Res lower triangular.
        For i = 1 To A.N - 1
            For j = i + 1 To A.N
                Res.T(i, j) = 0.0
            Next j
        Next i
    End Sub
    ''' <summary>
    ''' U takes row 1 of A. L(i,i) works out to 1 for every i, because on the diagonal s2 equals s.
    ''' </summary>
    Public Sub Crout_Tab(ByVal A As ClasseMatrice, ByVal L As ClasseMatrice, ByVal U As ClasseMatrice, ByVal Err As Integer)
        'A : matrice
        ' L : matrice triangulaire inférieure telle que A=LU
        ' U : matrice triangulaire supérieure telle que A=LU
        Dim i, j, k As Long
        Dim s, s2 As Double

        dimensionne(A, L)
        dimensionne(A, U)
        For j = 1 To A.N
            U.T(1, j) = A.T(1, j)
            L.T(j, 1) = A.T(j, 1) / U.T(1, 1)
        Next

        For i = 1 To A.N
            ' j starts at i, so U(i,i) is set before any L(j,i) below it is divided by it.
            For j = i To A.N
                s = 0.0#
                s2 = 0.0#
                For k = 1 To i - 1
                    s = s + L.T(i, k) * U.T(k, j)
                    s2 = s2 + L.T(j, k) * U.T(k, i)
                Next k
                U.T(i, j) = A.T(i, j) - s
                If Math.Abs(U.T(i, i)) > 1.0E-12 Then
                    'Le sens de passage dépend de la cpolonne en train d'être travaillée.
                    L.T(j, i) = (A.T(j, i) - s2) / U.T(i, i)
                Else
                    'Si U.T(i, i)=0 (le passage au second membre de la colonne est inutile car (A.T(j, i) - s2) = 0)
                    L.T(j, i) = 1
                End If
            Next j
            ' This test has no Abs, so negative pivots are flagged as well as near-zero ones.
            If U.T(i, i) < 1.0E-12 And Err <> 1 Then
                Err = 1
            End If
        Next i
        ' Each matrix was written on one side only, so the opposite triangle is cleared to remove
        ' values left from earlier use.
        For i = 1 To A.N - 1
            For j = i + 1 To A.N
                L.T(i, j) = 0.0#
                U.T(j, i) = 0.0#
            Next j
        Next i
    End Sub
    Public Sub Resoud_Ax_b(ByVal A As ClasseMatrice, ByVal V As ClasseMatrice, ByRef VRes As ClasseMatrice)
        'resoud le systeme Ax=b par la décmposition de Crout
        ' A(N x N) ; V,VRes (N,1) ; L,U (N,N)
        Dim Err, i, j, k As Integer
        Dim B As ClasseMatrice = New ClasseMatrice()
        Dim L As ClasseMatrice = New ClasseMatrice()
        Dim U As ClasseMatrice = New ClasseMatrice()
        Dim s As Double
        Call Crout_Tab(A, L, U, Err)
        '        Crout sur A
        'résolution du systeme Ly = b
        B.N = A.N
        B.P = 1
        VRes.N = A.N
        VRes.P = 1
        ' L's diagonal is 1 after Crout_Tab, so the divisions by L(i,i) leave the values
        ' unchanged.
        B.T(1, 1) = V.T(1, 1) / L.T(1, 1)
        For i = 2 To A.N
            s = 0.0#
            For k = 1 To i - 1
                s = s + L.T(i, k) * B.T(k, 1)
            Next k
            B.T(i, 1) = (V.T(i, 1) - s) / L.T(i, i)
        Next i
        'résolution du systeme Ux = y
        VRes.T(A.N, 1) = B.T(A.N, 1) / U.T(A.N, A.N)
        ' j runs from N-1 down to 1, and m runs from N down to j+1. Example for N = 3: i = 2 gives
        ' j = 2, m = 3; i = 3 gives j = 1, m = 3 then 2.
        For i = 2 To A.N
            j = A.N + 1 - i
            s = 0.0#
            For k = 1 To i - 1
                Dim m As Integer = A.N + 1 - k
                s = s + U.T(j, m) * VRes.T(m, 1)
            Next k
            VRes.T(j, 1) = (B.T(j, 1) - s) / U.T(j, j)
        Next i

    End Sub

    ''' <summary>
    ''' résoud le système LU. V,Vset (N x 1) ; L,U (N x N)
    ''' </summary>
    ''' <param name="A">matrice N x N</param>
    ''' <param name="Vin">matrice N x 1</param>
    ''' <param name="Vout">solution N x 1</param>
    ''' <remarks></remarks>
    Public Sub Resoud_LUx_b(ByVal A As ClasseMatrice, ByVal B As ClasseMatrice, ByVal Vin As ClasseMatrice, ByRef Vout As ClasseMatrice)

        ' A acts as the lower factor and B as the upper one. The code divides by A(i,i), so A need
        ' not have a unit diagonal, as with the factor from Cholesky.
        Dim i, j, k, m As Integer
        Dim C As ClasseMatrice = New ClasseMatrice()
        Dim s As Double

        'résolution du systeme Ly = b
        C.N = A.N
        C.P = 1

        dimensionne(C, Vout)
        C.T(1, 1) = Vin.T(1, 1) / A.T(1, 1)
        For i = 2 To A.N
            s = 0.0#
            For j = 1 To i - 1
                s = s + A.T(i, j) * C.T(j, 1)
            Next j
            C.T(i, 1) = (Vin.T(i, 1) - s) / A.T(i, i)
        Next i
        'résolution du systeme Ux = y
        Vout.T(A.N, 1) = C.T(A.N, 1) / B.T(A.N, A.N)
        For i = 2 To A.N
            j = A.N + 1 - i
            s = 0.0#
            For k = 1 To i - 1
                m = A.N + 1 - k
                s = s + B.T(j, m) * Vout.T(m, 1)
            Next k
            Vout.T(j, 1) = (C.T(j, 1) - s) / B.T(j, j)
        Next i

    End Sub
    Public Sub Inv_Tab(ByVal A As ClasseMatrice, ByRef Inv As ClasseMatrice, Optional ByVal InvErr As Boolean = False)
        'InvErr : Vrai avant la procédure, de façon à déterminer facilement une erreur d'inversion
        'méthode de Newton : X(n+1)=2X(n) - X(n).A.X(n)
        'A est une matrice carrée (N x P) à inverser
        '(on note Min(N,P)=M

        Dim i, n As Integer
        Dim j As Integer
        Dim t(1000), y, z As Double
        Dim In_A As ClasseMatrice = New ClasseMatrice()
        Dim U As ClasseMatrice = New ClasseMatrice()
        Dim X_n As ClasseMatrice = New ClasseMatrice()
        Dim X_prec As ClasseMatrice = New ClasseMatrice()
        ' X_n est une valeur approchée de l'inverse : initialisation à al transposée de X_0

        ' Etude préliminaires : carrés de M x M
        On Error GoTo L0
        Dim v(2) As Object
        v(1) = A.N
        v(2) = A.P

        ' n first sizes the work matrices. Below, it is reused as the loop flag, where 1 means
        ' continue.
        n = FonctionsDivers.Max(v)

        In_A.N = n
        In_A.P = n
        Call dimensionne(In_A, U)
        Call dimensionne(In_A, X_n)
        Call dimensionne(In_A, X_prec)



        ' X_0 est la transposée de X_n

        ' Initialisation de la méthode
        Call Transpo_Tab(A, In_A)
        y = N_L_Tab(In_A)
        z = N_C_tab(In_A)
        ' X_0 = A^T / (||A||_1 * ||A||_inf). Here y is the row norm of A^T, which equals the
        ' column norm of A. This scaling makes the Newton-Schulz iteration converge when A is
        ' invertible.
        For j = 1 To A.P
            For i = 1 To A.N
                X_n.T(j, i) = In_A.T(j, i) / (y * z)
            Next
        Next
        ' X_prec holds the P x P identity for the whole loop; nothing writes to it afterwards.
        Call Id_Tab(X_prec, A.P)

        ' Méthode de convergence : on répète la méthode tant que l'update change et que |U| ne varie plus
        '                          ou jusqu'à une convergence en 70 itérations.
        n = 1
        i = 1
        Do While n = 1

            ' U = I - X.A is the residual, and y is its row norm. Then In_A = I + U = 2I - X.A,
            ' and U = (2I - X.A).X = 2X - X.A.X. The products go into U rather than X_n because
            ' Prod_Tab must not write into an operand it is reading.
            Call Prod_Tab(X_n, A, In_A)
            Call Dif_Tab(X_prec, In_A, U)
            y = N_L_Tab(U)
            If i < 5 Then
                Call Som_Tab(X_prec, U, In_A)
                Call Prod_Tab(In_A, X_n, U)
                Call permute(U, X_n)
                t(i) = y
                n = 1
            End If
            If i >= 5 Then
                ' After the first four passes, updating continues while i < 1000 or the residual
                ' is still falling, provided it stays above 1/(N*10^19), for example 5E-20 when N
                ' = 2.
                If ((i < 1000) Or (y < t(i - 1))) And (y > 1 / (A.N * 10 ^ 19)) Then
                    Call Som_Tab(X_prec, U, In_A)
                    Call Prod_Tab(In_A, X_n, U)
                    Call permute(U, X_n)
                    t(i) = y
                    n = 1
                End If
                If ((i >= 1000) And (y >= t(i - 1))) Or (y <= 1 / (A.N * 10 ^ 19)) Then
                    n = 0
                    t(i) = y
                End If
            End If
            ' Inv receives a copy of X_n on every pass, so it holds the last iterate whenever the
            ' loop ends.
            Call permute(X_n, Inv)
            i = i + 1
        Loop
        Exit Sub
L0:
        InvErr = 1
    End Sub

End Module
End Namespace
