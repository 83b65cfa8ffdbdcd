''' <summary>
''' Numeric helpers over arrays: an insertion sort that also reports where each item came from, the
''' extreme values, the mean, population variance and standard deviation, and percentile lookup in
''' both directions. EcartType builds on Variance, which builds on Moyenne. Quartile and
''' GetQuartileFromValue sort through TriVecteur, and because Array.Sort works in place, the
''' caller's array comes back sorted too.
''' </summary>
Module Stats
    ''' <summary>
    ''' Sorts U ascending in place. T is rebuilt to the same length and ends holding, at each
    ''' position, the original index of the value now there; for example, U = {30,10,20} gives U =
    ''' {10,20,30} and T = {1,2,0}.
    ''' </summary>
    Public Sub TriTableau(ByRef U() As Integer, ByRef T() As Integer)
        'Trie un tableau U
        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim v As Integer

        ReDim T(UBound(U))

        For i = 0 To UBound(U)
            T(i) = i
        Next

        For i = 1 To UBound(U)
            j = i
            Do While U(j) < U(j - 1)
                v = U(j - 1)
                n = T(j - 1)
                U(j - 1) = U(j)
                T(j - 1) = T(j)
                U(j) = v
                T(j) = n

                If j = 1 Then
                    Exit Do
                End If
                j = j - 1
            Loop
            If U(1) < U(0) Then
                v = U(0)
                n = T(0)
                U(0) = U(1)
                T(0) = T(1)
                U(1) = v
                T(1) = n
                j = j - 1
            End If
        Next
    End Sub

    Public Function Max(ByVal Ta() As Double) As Double
        'Valeur maximale dans un tableau de Reels
        Dim i As Integer
        Dim M As Double

        ' Starts from the first element, so Ta needs at least one value; Min works the same way.
        M = Ta(0)
        For i = 1 To UBound(Ta)
            If Ta(i) > M Then M = Ta(i)
        Next
        Return M
    End Function

    Public Function Min(ByVal Ta() As Double) As Double
        'Valeur minimale dans un tableau de Reels
        Dim i As Integer
        Dim M As Double

        M = Ta(0)
        i = 2
        For i = 1 To UBound(Ta)
            If Ta(i) < M Then M = Ta(i)
        Next
        Return M
    End Function

    Public Function Moyenne(ByVal Ta() As Double) As Double
        'Calcule la moyenne de la série
        Dim i As Integer
        Dim j As Double
        For i = 0 To Ta.Length - 1
            j = j + Ta(i)
        Next
        ' An empty array gives 0/0, which is NaN for Double.
        j = j / Ta.Length
        Return j
    End Function

    Public Function EcartType(ByVal Ta() As Double) As Double
        'Ecart-type de la série
        Dim E As Double
        E = Variance(Ta)
        Return Math.Sqrt(E)
    End Function

    Public Function Variance(ByVal Ta() As Double) As Double
        'Retourne la variance
        Dim V As Double
        Dim M As Double
        Dim i As Integer
        M = Moyenne(Ta)
        For i = 0 To Ta.Length - 1
            V = V + (Ta(i) - M) ^ 2
        Next
        ' Population variance, divided by N rather than N - 1: {2,4,4,4,5,5,7,9} has mean 5 and
        ' variance 4, so EcartType gives 2.
        V = V / Ta.Length
        Return V
    End Function

    Public Function TriVecteur(ByVal U() As Double) As Double()
        Array.Sort(U)
        Return U
    End Function

    Public Function Quartile(ByVal U() As Double, ByVal Pct As Double) As Double
        'Pct (0-1)

        U = TriVecteur(U)
        Dim N As Integer = UBound(U) + 1
        ' Nearest-rank index. CInt rounds halves to even, and the check against Temp raises i
        ' whenever N*Pct has a fraction, which gives the ceiling. With N = 10 and Pct = 0.25,
        ' CInt(2.5) = 2 and Temp = 2.5, so i becomes 3 and U(2) is returned.
        Dim i = CInt(N * Pct)
        Dim Temp As Double = Math.Round(N * Pct, 3)
        If i < Temp Then i = i + 1
        If i < 1 Then i = 1
        ' Once the index passes N, the result is the largest value plus one, e.g. N = 10 with Pct
        ' = 1.1.
        If i > U.Length Then Return U(U.Length - 1) + 1

        Return U(i - 1)
    End Function

    Public Function GetQuartileFromValue(ByVal U() As Double, ByVal Value As Double) As Double
        Dim Q As Integer
        U = TriVecteur(U)
        Dim N As Integer = UBound(U) + 1
        Dim i As Integer

        For i = 0 To UBound(U)
            If Value <= U(i) Then
                Exit For
            End If
        Next
        ' After the loop, i is the index of the first value at or above Value, or N when there is
        ' none; Q is capped at N.
        Q = Math.Min(i + 1, N)

        ' With U = {10,20,30,40}, Value 20 gives 0.5, 25 gives 0.75, anything below 10 gives 0,
        ' and above 40 gives 1.
        If Value < U(0) Then
            Q = 0
        End If

        Return Q / N

    End Function
End Module
