' Builds derived matrices by chaining ClasseMatrice helpers. Each routine first copies the
' source's N and P onto its working and output matrices, which reallocates their tables, and only
' then calls the helpers.
Namespace Fonctions
Public Module m_OperationsClasseMatrices
    Public Sub dimensionne(ByVal A As ClasseMatrice, ByRef B As ClasseMatrice)
        B.N = A.N
        B.P = A.P
    End Sub
    Public Sub Exp_Tab(ByVal A As ClasseMatrice, ByRef Expo As ClasseMatrice, ByVal Deg As Integer)
        Dim i As Integer
        Dim Temp As New ClasseMatrice
        dimensionne(A, Temp)
        dimensionne(A, Expo)
        permute(A, Temp)
        ' The loop runs Deg-1 times, so Deg 3 makes two Prod_Tab calls. For Deg 1 or less, only
        ' the permute calls run.
        For i = 2 To Deg
            Prod_Tab(Temp, A, Expo)
            permute(Expo, Temp)
        Next
        permute(Temp, Expo)
    End Sub
    Public Sub Corr_Tab(ByVal A As ClasseMatrice, ByRef Corr2 As ClasseMatrice)
        Dim Temp As New ClasseMatrice
        dimensionne(A, Temp)
        C_R_Tab(A, Temp)
        covar_Tab(Temp, Corr2)
    End Sub
    Public Function N_Cart_Vec(ByVal A As ClasseMatrice) As Double
        N_Cart_Vec = Math.Sqrt(N_Cart_Tab(A))
    End Function
End Module
End Namespace
