Imports Selrazo.Matrice
Imports System.Math
Namespace Fonctions

''' <summary>
''' Module regroupant des outils relatifs aux matrices
''' déclarée dans Selrazo.Matrice.ClasseMatrice
''' </summary>
''' <remarks></remarks>
Public Module m_OperationsClasseMatrices

    ''' <summary>
    ''' Copies only N and P; no values are copied.
    ''' </summary>
    Public Sub dimensionne(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        'B prend les dimesions de A
        B.N = A.N
        B.P = A.P
    End Sub
    ''' <summary>
    ''' This copies A into B rather than exchanging them, so A keeps its values.
    ''' </summary>
    Public Sub permute(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        Dim i, j As Integer
        dimensionne(A, B)
        For i = 1 To A.N
            For j = 1 To A.P
                B.T(i, j) = A.T(i, j)
            Next
        Next
    End Sub
    ''' <summary>
    ''' Transpo must be a different object from A. In the same object, writing T(j,i) while reading
    ''' A(i,j) would overwrite values not yet read.
    ''' </summary>
    Public Sub Transpo_Tab(ByVal A As ClasseMatrice, ByRef Transpo As ClasseMatrice)
        Dim i, j, M, L As Integer
        M = A.N
        L = A.P
        Transpo.N = L
        Transpo.P = M
        For i = 1 To M
            For j = 1 To L
                Transpo.T(j, i) = A.T(i, j)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Divides by A.N, not A.N - 1. Example: a column holding 1 and 3 centres to -1 and 1, giving
    ''' (1+1)/2 = 1.
    ''' </summary>
    Public Sub covar_Tab(ByVal A As ClasseMatrice, ByRef Covar As ClasseMatrice)
        Dim i, j, k, M As Integer
        Dim E As Double
        Dim B, C As ClasseMatrice
        B = New ClasseMatrice()
        C = New ClasseMatrice()

        M = A.P
        Call Centre(A, B)
        Call Transpo_Tab(B, C)
        Covar.N = M
        Covar.P = M
        For i = 1 To M
            For j = 1 To M
                E = 0.0#
                For k = 1 To A.N
                    E = E + C.T(i, k) * B.T(k, j)
                Next
                Covar.T(i, j) = E / A.N
            Next
        Next
    End Sub

    ''' <summary>
    ''' Every element is divided by the grand total, so the entries of B sum to 1. A zero total
    ''' gives infinities or NaN.
    ''' </summary>
    Public Sub Freq_Tab(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        'Transforme un tableau A en matice de coeff elts/Tot
        Dim i, j As Integer
        Dim sum As Double = 0

        dimensionne(A, B)
        For j = 1 To A.N
            For i = 1 To A.P
                sum = sum + A.T(j, i)
            Next
        Next
        For j = 1 To A.N
            For i = 1 To A.P
                B.T(j, i) = A.T(j, i) / sum
            Next
        Next

    End Sub

    ''' <summary>
    ''' Each row is divided by its own sum, so every row of B sums to 1.
    ''' </summary>
    Public Sub Profil_Ligne_Tab(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        Dim i, j As Integer
        Dim Coeff As Double

        dimensionne(A, B)

        For i = 1 To A.N
            Coeff = Sum_Ligne_Tab(A, i)

            For j = 1 To A.P
                B.T(i, j) = A.T(i, j) / Coeff
            Next
        Next

    End Sub


    ''' <summary>
    ''' The result is P x N: row i of B is column i of A divided by that column's sum.
    ''' </summary>
    Public Sub Profil_Colonne_Tab(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        Dim i, j As Integer
        Dim Coeff As Double

        B.N = A.P
        B.P = A.N
        For i = 1 To A.P
            Coeff = Sum_Col_Tab(A, i)

            For j = 1 To A.N
                B.T(i, j) = A.T(j, i) / Coeff
            Next
        Next

    End Sub

    ''' <summary>
    ''' Uses the same formula as covar_Tab without centring, giving A^T.A / N.
    ''' </summary>
    Public Sub covar_Tab_Non_Centrée(ByVal A As ClasseMatrice, ByRef Covar As ClasseMatrice)
        Dim i, j, k, M As Integer
        Dim E As Double
        Dim C As ClasseMatrice
        C = New ClasseMatrice()

        M = A.P
        Call Transpo_Tab(A, C)
        Covar.N = M
        Covar.P = M
        For i = 1 To M
            For j = 1 To M
                E = 0.0#
                For k = 1 To A.N
                    E = E + C.T(i, k) * A.T(k, j)
                Next
                Covar.T(i, j) = E / A.N
            Next
        Next

    End Sub
    ''' <summary>
    ''' A 1 x 1 operand is treated as a scalar, with B tested first. If the inner dimensions differ,
    ''' the routine returns without touching Prod. Prod must not be A or B, since result entries are
    ''' written while rows and columns are still being read.
    ''' </summary>
    Public Sub Prod_Tab(ByVal A As ClasseMatrice, ByVal B As ClasseMatrice, ByRef Prod As ClasseMatrice)
        ' Pre : A et B deux matrices compatibles pour une multiplication
        Dim L As Double
        Dim i, j, k As Integer
        If B.N = 1 And B.P = 1 Then Call cXTab(B.T(1, 1), A, Prod) : Exit Sub
        If A.N = 1 And A.P = 1 Then Call cXTab(A.T(1, 1), B, Prod) : Exit Sub
        If B.N <> A.P Then Exit Sub

        Prod.N = A.N
        Prod.P = B.P
        For i = 1 To A.N
            For j = 1 To B.P
                L = 0
                For k = 1 To A.P
                    L = L + A.T(i, k) * B.T(k, j)
                Next k
                Prod.T(i, j) = L
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' AA holds the running power because Prod_Tab cannot write into an operand. A Deg of 1 runs
    ''' no product, and Expo gets a copy of A.
    ''' </summary>
    Public Sub Exp_Tab(ByVal A As ClasseMatrice, ByRef Expo As ClasseMatrice, ByVal Deg As Integer)
        'Pre : A est une matrice carrée et Deg supérieur ou égal à 1
        Dim AA As ClasseMatrice = New ClasseMatrice()
        Dim iexp As Integer

        dimensionne(A, AA)
        dimensionne(A, Expo)
        Call permute(A, AA)

        For iexp = 2 To Deg
            Call Prod_Tab(AA, A, Expo)
            Call permute(Expo, AA)
        Next iexp
        Call permute(AA, Expo)

    End Sub

    ''' <summary>
    ''' A 1 x 1 operand is added as a scalar to every entry. Any other size mismatch shows a message
    ''' box and leaves Som untouched.
    ''' </summary>
    Public Sub Som_Tab(ByVal A As ClasseMatrice, ByVal B As ClasseMatrice, ByRef Som As ClasseMatrice)
        Dim i, j As Integer

        If B.N = 1 And B.P = 1 Then Call cpTab(B.T(1, 1), A, Som) : Exit Sub
        If A.N = 1 And A.P = 1 Then Call cpTab(A.T(1, 1), B, Som) : Exit Sub

        If A.N <> B.N Or A.P <> B.P Then
            MsgBox("problème de dimensionnement des ClasseMatrices pour la somme", MsgBoxStyle.Critical)
            Exit Sub
        End If

        dimensionne(A, Som)

        For i = 1 To A.N
            For j = 1 To A.P
                Som.T(i, j) = A.T(i, j) + B.T(i, j)
            Next j
        Next i
    End Sub
    Public Sub InvSigne_Tab(ByVal A As ClasseMatrice, ByRef Res As ClasseMatrice)
        Dim i, j As Integer
        dimensionne(A, Res)
        For i = 1 To A.N
            For j = 1 To A.P
                Res.T(i, j) = -A.T(i, j)
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' For a scalar A, this computes A - B as A + (-B). Unlike Som_Tab, a size mismatch returns
    ''' without a message.
    ''' </summary>
    Public Sub Dif_Tab(ByVal A As ClasseMatrice, ByVal B As ClasseMatrice, ByRef Dif As ClasseMatrice)
        Dim i, j As Integer
        If B.N = 1 And B.P = 1 Then Call cpTab(-B.T(1, 1), A, Dif) : Exit Sub
        If A.N = 1 And A.P = 1 Then
            Dim C As ClasseMatrice = New ClasseMatrice()
            Call InvSigne_Tab(B, C)
            Call cpTab(A.T(1, 1), C, Dif)
            Exit Sub
        End If
        If A.N <> B.N Or A.P <> B.P Then Exit Sub

        dimensionne(A, Dif)

        For i = 1 To A.N
            For j = 1 To A.P
                Dif.T(i, j) = A.T(i, j) - B.T(i, j)
            Next j
        Next i
    End Sub

    Public Sub cXTab(ByVal C As Double, ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        'Multiplie Tab par C dans B
        Dim i, j As Integer

        dimensionne(A, B)

        For i = 1 To A.N
            For j = 1 To A.P
                B.T(i, j) = C * A.T(i, j)
            Next j
        Next i

    End Sub

    Public Sub cpTab(ByVal C As Double, ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        ' Ajoute C à la matrice A
        Dim i, j As Integer

        dimensionne(A, B)

        For i = 1 To A.N
            For j = 1 To A.P
                B.T(i, j) = C + A.T(i, j)
            Next j
        Next i

    End Sub


    Public Sub C_R_Tab(ByVal A As ClasseMatrice, ByRef CR As ClasseMatrice)
        Dim i, j As Integer
        Dim mu, sigma As Double

        dimensionne(A, CR)

        For j = 1 To A.P
            mu = Moy_Tab(A, j)
            sigma = Math.Sqrt(Var_Tab(A, j))

            For i = 1 To A.N
                ' Each column is standardised with the population standard deviation from Var_Tab.
                ' A constant column has sigma 0 and becomes all zeros instead of being divided by
                ' zero.
                If sigma > 0 Then
                    'maj 21-05-13
                    CR.T(i, j) = (A.T(i, j) - mu) / sigma
                Else
                    CR.T(i, j) = 0
                End If
            Next i
        Next j

    End Sub

    Public Sub Centre(ByVal A As ClasseMatrice, ByRef Cent As ClasseMatrice)
        Dim i, j As Integer
        Dim mu As Double
        dimensionne(A, Cent)

        For j = 1 To A.P
            mu = Moy_Tab(A, j)
            For i = 1 To A.N
                Cent.T(i, j) = A.T(i, j) - mu
            Next i
        Next j
    End Sub

    ''' <summary>
    ''' C_R_Tab and covar_Tab both divide by N, so the diagonal is 1 for every non-constant column.
    ''' A constant column gives a zero row and a zero column.
    ''' </summary>
    Public Sub Corr_Tab(ByVal A As ClasseMatrice, ByRef Corr2 As ClasseMatrice)
        'Détermine Corr2 = Covar(C_R_Tab(A))
        Dim CR As ClasseMatrice = New ClasseMatrice()

        dimensionne(A, CR)
        Call C_R_Tab(A, CR)
        Call covar_Tab(CR, Corr2)

    End Sub

    ''' <summary>
    ''' When A.N = 0, the division is 0/0 and the result is NaN.
    ''' </summary>
    Public Function Moy_Tab(ByVal A As ClasseMatrice, ByVal col As Integer) As Double
        Dim i As Integer
        Moy_Tab = 0

        For i = 1 To A.N
            Moy_Tab = Moy_Tab + A.T(i, col)
        Next i
        Moy_Tab = Moy_Tab / (A.N)
    End Function
    Public Function Sum_Col_Tab(ByVal A As ClasseMatrice, ByVal col As Integer) As Double
        Dim i As Integer
        Sum_Col_Tab = 0

        For i = 1 To A.N
            Sum_Col_Tab = Sum_Col_Tab + A.T(i, col)
        Next i
    End Function
    Public Function Sum_Ligne_Tab(ByVal A As ClasseMatrice, ByVal Ligne As Integer) As Double
        Dim i As Integer
        Sum_Ligne_Tab = 0

        For i = 1 To A.P
            Sum_Ligne_Tab = Sum_Ligne_Tab + A.T(Ligne, i)
        Next i
    End Function

    ''' <summary>
    ''' Population variance: the sum of squared deviations is divided by N, not N - 1.
    ''' </summary>
    Public Function Var_Tab(ByVal A As ClasseMatrice, ByVal col As Integer) As Double
        Dim i As Integer
        Var_Tab = 0
        Dim Moy As Double = Moy_Tab(A, col)
        For i = 1 To A.N
            Var_Tab = Var_Tab + (A.T(i, col) - Moy) ^ 2
        Next i
        Var_Tab = Var_Tab / (A.N)
    End Function


    ''' <summary>
    ''' Example: [[1,-2],[3,4]] has absolute row sums 3 and 7, so the result is 7; N_C_tab gives
    ''' column sums 4 and 6, so 6. An empty matrix gives 0.
    ''' </summary>
    Public Function N_L_Tab(ByVal A As ClasseMatrice) As Double
        'pre : A une matrice
        'on retourne la norme linéaire : max de la somme en valeur absolue par ligne
        Dim Sum As Double
        Dim i, j As Integer

        N_L_Tab = 0
        For i = 1 To A.N
            Sum = 0
            For j = 1 To A.P
                Sum = Sum + Math.Abs(A.T(i, j))
            Next
            If Sum > N_L_Tab Then N_L_Tab = Sum
        Next
    End Function
    Public Function N_C_tab(ByVal A As ClasseMatrice) As Double
        'pre : A une matrice
        'on retourne la norme en colonne : max de la somme en valeur absolue par colonne
        Dim Sum As Double
        Dim i, j As Integer

        N_C_tab = 0
        For j = 1 To A.P
            Sum = 0
            For i = 1 To A.N
                Sum = Sum + Math.Abs(A.T(i, j))
            Next
            If Sum > N_C_tab Then N_C_tab = Sum
        Next
    End Function

    ''' <summary>
    ''' There is no square root here, so this is the squared Frobenius norm; N_Cart_Vec takes the
    ''' root.
    ''' </summary>
    Public Function N_Cart_Tab(ByVal A As ClasseMatrice) As Double
        'pre : A une matrice
        'on retourne la somme des carres des elts
        Dim i, j As Integer
        N_Cart_Tab = 0
        For i = 1 To A.N
            For j = 1 To A.P
                N_Cart_Tab = N_Cart_Tab + A.T(i, j) * A.T(i, j)
            Next
        Next

    End Function
    Public Function N_Cart_Vec(ByVal A As ClasseMatrice) As Double
        'pre : A une matrice
        'on retourne la norme cartésienne : racine de la somme des carres des elts

        N_Cart_Vec = Math.Sqrt(N_Cart_Tab(A))

    End Function

    ''' <summary>
    ''' Every entry of the na x na block is written, so any earlier contents there are overwritten.
    ''' </summary>
    Public Sub Id_Tab(ByRef Id As ClasseMatrice, ByVal na As Integer)
        'pre : Id ClasseMatrice
        'resultat : ClasseMatrice identitée construite sur Id dimensionné à na x na
        Dim i, j As Integer
        Id.N = na
        Id.P = na

        For i = 1 To na
            For j = 1 To na
                If i = j Then Id.T(i, j) = 1
                If i <> j Then Id.T(i, j) = 0
            Next j
        Next i
    End Sub

    Public Sub One_Tab(ByRef One As ClasseMatrice, ByVal na As Integer, ByVal pa As Integer)
        'pre : One ClasseMatrice
        'resultat : ClasseMatrice remplie de 1 construite sur One dimensionnée à na x pa
        Dim i, j As Integer

        One.N = na
        One.P = pa
        For i = 1 To na
            For j = 1 To pa
                One.T(i, j) = 1
            Next j
        Next i
    End Sub

    ''' <summary>
    ''' Only column 1 and the first A.N rows are read, so B needs at least A.N rows.
    ''' </summary>
    Public Function Distance(ByVal A As ClasseMatrice, ByVal B As ClasseMatrice) As Double
        ' retourne la distance au vecteur ('vect') `a partir de A et B
        ' hyp : A et B sont des vecteurs de meme longueur
        Dim i As Integer

        Distance = 0
        For i = 1 To A.N
            Distance = Distance + (A.T(i, 1) - B.T(i, 1)) ^ 2
        Next i
        Distance = Math.Sqrt(Distance)
    End Function

    Public Function Var_Vec(ByVal Vect As ClasseMatrice) As Double
        'Prend la 1ere colonne de vect et calcule la variance du vecteur formé
        Dim i As Integer

        Var_Vec = 0

        For i = 1 To Vect.N
            Var_Vec = Var_Vec + Vect.T(i, 1) ^ 2
        Next i
        Var_Vec = Var_Vec / (Vect.N)
    End Function

    Public Function Moy_Vec(ByVal Vect As ClasseMatrice) As Double
        'Prend la 1ere colonne de vect et calcule la moyenne du vecteur formé
        Dim i As Integer

        Moy_Vec = 0

        For i = 1 To Vect.N
            Moy_Vec = Moy_Vec + Vect.T(i, 1)
        Next i
        Moy_Vec = Moy_Vec / (Vect.N)
    End Function

    ''' <summary>
    ''' Tronq entries are skipped at each end. Example: N = 10 with Tronq = 2 scans rows 3 to 8.
    ''' </summary>
    Public Function Min_Vec(ByVal Vect As ClasseMatrice, ByVal Tronq As Integer) As Double
        'Prend la 1ere colonne de vect et calcule le min du vecteur formé
        Dim i As Integer

        Min_Vec = 1000000

        For i = 1 + Tronq To Vect.N - Tronq
            If i = 1 + Tronq OrElse Vect.T(i, 1) < Min_Vec Then Min_Vec = Vect.T(i, 1)
        Next i
    End Function

    Public Function Max_Vec(ByVal Vect As ClasseMatrice, ByVal Tronq As Integer) As Double
        'Prend la 1ere colonne de vect et calcule le max du vecteur formé
        Dim i As Integer

        Max_Vec = 0

        For i = 1 + Tronq To Vect.N - Tronq
            If i = 1 + Tronq OrElse Vect.T(i, 1) > Max_Vec Then Max_Vec = Vect.T(i, 1)
        Next i
    End Function
End Module
End Namespace
