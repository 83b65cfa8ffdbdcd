' Computes the eigenvalues and eigenvectors of a square table. Val_Propre_Table copies the table
' into a matrix and repeatedly factors it with Crout_Tab and recombines it with Prod_Tab until the
' part below the diagonal vanishes, then reads the eigenvalues off the diagonal. Both vector
' routines call it first. They then run an inverse iteration for each eigenvalue, with a shift
' placed slightly off that eigenvalue. The results go through Put_MatDansTable to a named output
' file or a temporary one. The AFC variant drops the first eigenvalue and keeps N - 1 vectors.
Imports Selrazo.Matrice
Imports Selrazo.Matrice.Fonctions
Imports Selrazo.Config

Namespace Fonctions
Public Module m_VP_Tables

    ''' <summary>
    ''' Returns the eigenvalues of A as an N by 1 column in VP. Err is set to 1 by Crout_Tab when a
    ''' factorization fails, which stops the iteration early.
    ''' </summary>
    Public Sub Val_Propre_Table(A As MyTable, ByRef VP As ClasseMatrice, ByRef Err As Integer)
        Dim A_Tab As New ClasseMatrice, R_Tab As New ClasseMatrice, Q_Tab As New ClasseMatrice
        Dim D As Double
        Dim Id As Integer
        Dim N_Diag As Integer
        Dim col As Integer
        Dim Lig As Integer
        Dim som As Double

        A_Tab.N = A.N
        R_Tab.N = A.N
        Q_Tab.N = A.N

        A_Tab.P = A.P
        R_Tab.P = A.P
        Q_Tab.P = A.P

        For Lig = 1 To A.N
            For col = 1 To A.P
                A_Tab.T(Lig, col) = CDbl(A.CellSansClose(Lig, col))
            Next
        Next
        ' The table is closed once every cell has been copied, and all later work uses A_Tab only.
        A.CloseTable()
        N_Diag = A.N
        D = 1.0#
        Id = 1
        ' The bound grows with the matrix size: for N_Diag = 4 the loop stops once the lower
        ' triangle sums to at most 1.6E-8. Because Id starts at 1, at most 499 iterations run.
        Do Until D <= 0.000000001 * (N_Diag ^ 2) Or Id >= 500
            ' On failure the loop exits, but VP is still filled from the current diagonal of
            ' A_Tab.
            Crout_Tab(A_Tab, R_Tab, Q_Tab, Err)
            If Err = 1 Then
                Exit Do
            End If
            ' The factors are multiplied back into A_Tab, so the next pass works on the new
            ' product.
            Prod_Tab(Q_Tab, R_Tab, A_Tab)
            ' Sums the absolute values strictly below the diagonal, column by column. A value near
            ' zero means the diagonal holds the eigenvalues.
            som = 0
            For col = 1 To N_Diag - 1
                For Lig = col + 1 To N_Diag
                    som = som + Math.Abs(A_Tab.T(Lig, col))
                Next
            Next
            D = som
            Id = Id + 1
        Loop
        VP.N = N_Diag
        VP.P = 1
        For Lig = 1 To N_Diag
            VP.T(Lig, 1) = A_Tab.T(Lig, Lig)
        Next

        ' The callers compute shift gaps from neighbouring entries, so they depend on the order
        ' Tri_Vec gives.
        Tri_Vec(VP)
    End Sub

    ''' <summary>
    ''' Adds eigenvectors to the eigenvalues: column N1 of VectPOut pairs with row N1 of VPOut.
    ''' </summary>
    Public Sub Val_Vect_Propre_Table(A As MyTable, ByRef VPOut As MyTable, ByRef VectPOut As MyTable, ByRef Err As Integer, Optional ByVal FicVP As String = "", Optional ByVal FicVectP As String = "")
        Dim Fichier_Sort As String

        Dim A_Tab As New ClasseMatrice
        Dim Ident_Tab As New ClasseMatrice
        Dim Cte_Id_Tab As New ClasseMatrice, A__cI_Tab As New ClasseMatrice, R_Tab As New ClasseMatrice, Res_Tab As New ClasseMatrice
        Dim C_Tab As New ClasseMatrice, AfcVP_Tab As New ClasseMatrice, AfcVectP_Tab As New ClasseMatrice, V1_Tab As New ClasseMatrice
        Dim Prec_Tab As New ClasseMatrice

        Dim N As Integer
        Dim Lig As Integer, col As Integer, ecart As Integer
        Dim Cte() As Double
        Dim N1 As Integer
        Dim d50 As Double
        Dim Dist_Lp1_Lp As Double, N_Lp1 As Double

        N = A.N
        A_Tab.N = N
        Ident_Tab.N = N
        Cte_Id_Tab.N = N
        A__cI_Tab.N = N
        R_Tab.N = N
        C_Tab.N = N
        AfcVectP_Tab.N = N

        A_Tab.P = A.P   'On suppose que c'est une Matrice Carrée !!
        Ident_Tab.P = A.P
        Cte_Id_Tab.P = A.P
        A__cI_Tab.P = A.P
        R_Tab.P = A.P
        AfcVectP_Tab.P = A.P
        C_Tab.P = 1


        Dimensionne(C_Tab, V1_Tab) 'C_Tab est un vecteur !!
        Dimensionne(C_Tab, Res_Tab)
        Dimensionne(C_Tab, Prec_Tab)

        ReDim Cte(N)

        'Remplissage de A_Tab
        For Lig = 1 To A.N
            For col = 1 To A.P
                ' Val only reads a point as the decimal separator, so a comma from a
                ' French-formatted cell is replaced first.
                A_Tab.T(Lig, col) = Val(Replace(A.CellSansClose(Lig, col), ",", "."))
            Next
        Next
        A.CloseTable()


        ' The eigenvalues come from A itself, which is read again after the copy above.
        Val_Propre_Table(A, AfcVP_Tab, Err)

        'Calcul de la précision désirée
        d50 = 0
        For Lig = 2 To N
            ' Each precision is a thousandth of the gap to the next eigenvalue. For eigenvalues 3,
            ' 2 and 0.5 this gives 0.001 and 0.0015.
            Prec_Tab.T(Lig - 1, 1) = (Math.Abs(AfcVP_Tab.T(Lig, 1) - AfcVP_Tab.T(Lig - 1, 1))) / (1000)
        Next Lig
        ' After the loop Lig is N + 1, so the last row reuses the previous gap. In the example,
        ' Prec becomes 0.001, 0.0015, 0.0015.
        Prec_Tab.T(Lig - 1, 1) = Prec_Tab.T(Lig - 2, 1)
        For Lig = 1 To N
            ' The shift lies just beside each eigenvalue (2.999, 1.9985, 0.4985 in the example).
            ' This keeps A - cI invertible while leaving the shift closest to that one eigenvalue.
            Cte(Lig) = AfcVP_Tab.T(Lig, 1) - Prec_Tab.T(Lig, 1)
        Next

        For N1 = 1 To N
            ' Builds c·I, subtracts it from A, and factors A - cI into Cte_Id_Tab and R_Tab.
            ' Cte_Id_Tab is overwritten by the factor, so it is rebuilt on every N1.
            Id_Tab(Ident_Tab, N)
            cXTab(Cte(N1), Ident_Tab, Cte_Id_Tab)
            Dif_Tab(A_Tab, Cte_Id_Tab, A__cI_Tab)
            Crout_Tab(A__cI_Tab, Cte_Id_Tab, R_Tab, Err)

            'Définition d'un 1er vecteur (colonne/vecteur)
            For Lig = 1 To N
                ' Starts from the unit vector on axis N1.
                If Lig = N1 Then
                    C_Tab.T(Lig, 1) = 1.0#
                End If
                If Lig <> N1 Then
                    C_Tab.T(Lig, 1) = 0.0#
                End If
            Next Lig


            'Méthode des puissances inverses

            ecart = 100
            Lig = 1
            N_Lp1 = 0
            Dist_Lp1_Lp = 10
            ' Lig is reused as the iteration counter: at most 99 solves, or fewer once two
            ' successive vectors differ by no more than 1E-20.
            Do While Lig < ecart And Dist_Lp1_Lp > 0.00000000000000000001 '10^-20
                Resoud_LUx_b(Cte_Id_Tab, R_Tab, C_Tab, Res_Tab)
                ' Each solve is scaled to unit length so that the growth from the near-singular
                ' system does not overflow.
                N_Lp1 = 1 / N_Cart_Vec(Res_Tab)
                For col = 1 To N
                    V1_Tab.T(col, 1) = Res_Tab.T(col, 1) * N_Lp1
                Next
                ' The distance between the new and old normalized vectors measures convergence.
                Dist_Lp1_Lp = Distance(V1_Tab, C_Tab)
                For col = 1 To N
                    C_Tab.T(col, 1) = V1_Tab.T(col, 1)
                Next
                Lig = Lig + 1
            Loop '------------------------------------------------------------

            'Mise en forme des Vecteurs Propres obtenus par la méthode
            For Lig = 1 To N
                AfcVectP_Tab.T(Lig, N1) = C_Tab.T(Lig, 1)
            Next
        Next


        ' Without a given name, a fixed temporary file is used, so successive calls reuse it.
        If FicVP <> "" Then
            Fichier_Sort = (RenvoiFichier(FicVP, ".selrazo", False))
        Else
            Fichier_Sort = (RenvoiFichier("TEMP._tempVP", ".selrazo", False))
        End If
        ' Both results are written with three decimals under the labels VP and VECTP.
        Put_MatDansTable(AfcVP_Tab, VPOut, Fichier_Sort, "0.000", "VP", "N")
        If FicVectP <> "" Then
            Fichier_Sort = (RenvoiFichier(FicVectP, ".selrazo", False))
        Else
            Fichier_Sort = (RenvoiFichier("TEMP._tempVectP", ".selrazo", False))
        End If
        Put_MatDansTable(AfcVectP_Tab, VectPOut, Fichier_Sort, "0.000", "VECTP", "N")
    End Sub


    ''' <summary>
    ''' Same as Val_Vect_Propre_Table, but for correspondence analysis: the first sorted eigenvalue
    ''' is discarded, and N - 1 eigenvalues and vectors are returned.
    ''' </summary>
    Public Sub Val_Vect_Propre_AFC_Table(A As MyTable, ByRef VPOut As MyTable, ByRef VectPOut As MyTable, ByRef Err As Integer, Optional ByVal FicVP As String = "", Optional ByVal FicVectP As String = "")
        Dim Fichier_Sort As String

        Dim A_Tab As New ClasseMatrice
        Dim Ident_Tab As New ClasseMatrice
        Dim Cte_Id_Tab As New ClasseMatrice, A__cI_Tab As New ClasseMatrice, R_Tab As New ClasseMatrice, Res_Tab As New ClasseMatrice
        Dim C_Tab As New ClasseMatrice, AfcVP_Tab As New ClasseMatrice, AfcVectP_Tab As New ClasseMatrice, V1_Tab As New ClasseMatrice
        Dim Prec_Tab As New ClasseMatrice
        Dim VPAfc_Tab As New ClasseMatrice


        Dim N As Integer
        Dim Lig As Integer, col As Integer, ecart As Integer
        Dim Cte() As Double
        Dim N1 As Integer
        Dim Dist_Lp1_Lp As Double, N_Lp1 As Double

        N = A.N
        A_Tab.N = N
        Ident_Tab.N = N
        Cte_Id_Tab.N = N
        A__cI_Tab.N = N
        R_Tab.N = N
        C_Tab.N = N
        AfcVectP_Tab.N = N

        A_Tab.P = A.P   'On suppose que c'est une Matrice Carrée !!
        Ident_Tab.P = A.P
        Cte_Id_Tab.P = A.P
        A__cI_Tab.P = A.P
        R_Tab.P = A.P
        AfcVectP_Tab.P = N - 1 'on enleve une valeur propre egale a 1 pour l'AFC
        C_Tab.P = 1


        Dimensionne(C_Tab, V1_Tab) 'C_Tab est un vecteur !!
        Dimensionne(C_Tab, Res_Tab)
        Dimensionne(C_Tab, Prec_Tab)

        ReDim Cte(N)

        'Remplissage de A_Tab
        For Lig = 1 To A.N
            For col = 1 To A.P
                ' Cells are assigned directly, relying on implicit conversion rather than the
                ' comma replacement used above.
                A_Tab.T(Lig, col) = A.CellSansClose(Lig, col)
            Next
        Next
        A.CloseTable()


        Val_Propre_Table(A, AfcVP_Tab, Err)

        ' Shifts the eigenvalues up one row, overwriting the first. Row N keeps its old value and
        ' is excluded when VPAfc_Tab is built.
        For Lig = 1 To N - 1
            AfcVP_Tab.T(Lig, 1) = AfcVP_Tab.T(Lig + 1, 1)
        Next

        'Calcul de la précision désirée
        For Lig = 2 To N - 1
            Prec_Tab.T(Lig - 1, 1) = (Math.Abs(AfcVP_Tab.T(Lig, 1) - AfcVP_Tab.T(Lig - 1, 1))) / (1000)
        Next Lig
        ' Here the loop ends with Lig = N, so row N - 1 copies the gap of row N - 2.
        Prec_Tab.T(Lig - 1, 1) = Prec_Tab.T(Lig - 2, 1)
        For Lig = 1 To N - 1
            Cte(Lig) = AfcVP_Tab.T(Lig, 1) - Prec_Tab.T(Lig, 1)
        Next

        ' Only N - 1 vectors are computed, one for each eigenvalue kept.
        For N1 = 1 To N - 1
            ' The shifted system is still N by N, so each vector has N components even though only
            ' N - 1 are computed.
            Id_Tab(Ident_Tab, N)
            cXTab(Cte(N1), Ident_Tab, Cte_Id_Tab)
            Dif_Tab(A_Tab, Cte_Id_Tab, A__cI_Tab)
            Crout_Tab(A__cI_Tab, Cte_Id_Tab, R_Tab, Err)

            'Définition d'un 1er vecteur (colonne/vecteur)
            For Lig = 1 To N
                If Lig = N1 Then
                    C_Tab.T(Lig, 1) = 1.0#
                End If
                If Lig <> N1 Then
                    C_Tab.T(Lig, 1) = 0.0#
                End If
            Next Lig


            'Méthode des puissances inverses

            ecart = 100
            Lig = 1
            N_Lp1 = 0
            Dist_Lp1_Lp = 10
            Do While Lig < ecart And Dist_Lp1_Lp > 0.00000000000000000001 '10^-20
                Resoud_LUx_b(Cte_Id_Tab, R_Tab, C_Tab, Res_Tab)
                N_Lp1 = 1 / N_Cart_Vec(Res_Tab)
                For col = 1 To N
                    V1_Tab.T(col, 1) = Res_Tab.T(col, 1) * N_Lp1
                Next
                Dist_Lp1_Lp = Distance(V1_Tab, C_Tab)
                For col = 1 To N
                    C_Tab.T(col, 1) = V1_Tab.T(col, 1)
                Next
                Lig = Lig + 1
            Loop '------------------------------------------------------------

            'Mise en forme des Vecteurs Propres obtenus par la méthode
            For Lig = 1 To N
                AfcVectP_Tab.T(Lig, N1) = C_Tab.T(Lig, 1)
            Next
        Next


        If FicVP <> "" Then
            Fichier_Sort = (RenvoiFichier(FicVP, ".selrazo", False))
        Else
            Fichier_Sort = (RenvoiFichier("TEMP.AFC_tempVP", ".selrazo", False))
        End If
        ' Copies only the first N - 1 rows, leaving out the stale last row of AfcVP_Tab.
        VPAfc_Tab.N = N - 1
        VPAfc_Tab.P = 1
        For Lig = 1 To N - 1
            VPAfc_Tab.T(Lig, 1) = AfcVP_Tab.T(Lig, 1)
        Next
        Put_MatDansTable(VPAfc_Tab, VPOut, Fichier_Sort, "0.000", "VP", "N")
        If FicVectP <> "" Then
            Fichier_Sort = (RenvoiFichier(FicVectP, ".selrazo", False))
        Else
            Fichier_Sort = (RenvoiFichier("TEMP.AFC_tempVectP", ".selrazo", False))
        End If
        ' The vector table has N rows and N - 1 columns, matching AfcVectP_Tab.P set at the start.
        Put_MatDansTable(AfcVectP_Tab, VectPOut, Fichier_Sort, "0.000", "VECTP", "N")
    End Sub

End Module
End Namespace
