Namespace Fonctions
Public Module FonctionsDivers

    ''' <summary>
    ''' Both FonctionsDensité and FonctionsDeRépart pick their formula from Loi.ToString(), so the
    ''' names of these members are matched as strings by their Case labels, and renaming a member
    ''' changes which branch runs.
    ''' </summary>
    Public Enum NomLoiProba
        NORMALE
        UNIF
        T
        F
        KHI2
        EXPO
        LOGNORMALE
        WEIBULL
        GUMBEL
        BETA1
        BETA2
        GAMMA
        CAUCHY
        UNID
        BERNOUILLI
        BINOMIALE
    End Enum

    ''' <summary>
    ''' Both arguments are Object, so the comparison and the return type are late-bound. On a tie A
    ''' is returned, as in every Min and Max overload here.
    ''' </summary>
    Public Function Min(ByVal A As Object, ByVal B As Object)
        If A <= B Then
            Return A
        Else
            Return B
        End If
    End Function
    Public Function Min(ByVal A As Integer, ByVal B As Integer) As Integer
        If A <= B Then
            Return A
        Else
            Return B
        End If
    End Function

    Public Function Min(ByVal A As Single, ByVal B As Single) As Single
        If A <= B Then
            Return A
        Else
            Return B
        End If
    End Function


    Public Function Min(ByVal A As Double, ByVal B As Double) As Double
        If A <= B Then
            Return A
        Else
            Return B
        End If
    End Function


    Public Function Max(ByVal A As Integer, ByVal B As Integer) As Integer
        If A >= B Then
            Return A
        Else
            Return B
        End If
    End Function


    Public Function Max(ByVal A As Single, ByVal B As Single) As Single
        If A >= B Then
            Return A
        Else
            Return B
        End If
    End Function


    Public Function Max(ByVal A As Double, ByVal B As Double) As Double
        If A >= B Then
            Return A
        Else
            Return B
        End If
    End Function

    ''' <summary>
    ''' The scan starts from Ta(1), so the array is treated as 1-based and index 0 is never read.
    ''' Ta(1) is read outside the Try, so an array with no index 1 throws instead of returning.
    ''' </summary>
    Public Function Max(ByVal Ta() As Object)
        Dim i As Integer
        Max = Ta(1)
        Try
            ' Compares Ta(1), then every later index. A failed comparison ends the scan and keeps
            ' the largest value found so far.
            For i = 2 To UBound(Ta, 1)
                If Ta(i) > Max Then Max = Ta(i)
            Next i
        Catch ex As Exception
        End Try
        Return Max
    End Function

    Public Function RanUnid(ByVal N) As Object
        ' Rnd gives a value in [0,1), so Int(U*N)+1 lies in 1..N. For example, with N=6 and
        ' U=0.999 this gives Int(5.994)+1 = 6.
        Return Int(RanUni() * N) + 1
    End Function

    ''' <summary>
    ''' Returns 1 with probability P because A is uniform on [0,1). A P of 0 or below always gives
    ''' 0, and a P of 1 or above always gives 1.
    ''' </summary>
    Public Function RanBernouilli(ByVal P)
        Dim A As Double
        A = RanUni()
        If A < P Then
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Counts successes over N independent Bernoulli draws. N=0 skips the loop and returns 0.
    ''' </summary>
    Public Function RanBinom(ByVal N, ByVal P)
        Dim i As Long
        RanBinom = 0
        For i = 1 To N
            RanBinom += RanBernouilli(P)
        Next i
    End Function
    ''' <summary>
    ''' Every generator in this module draws through this one call, so seeding Rnd with Randomize
    ''' fixes all of their sequences at once.
    ''' </summary>
    Public Function RanUni()
        Return Rnd()
    End Function
    ''' <summary>
    ''' Box–Muller transform: sqrt(-2 ln U1)·cos(2πU2) is standard normal. It is scaled by sqrt(s2),
    ''' so s2 is a variance, not a standard deviation, and then shifted by M.
    ''' </summary>
    Public Function RanNor(ByVal M, ByVal s2)
        RanNor = Math.Sqrt(s2) * (Math.Sqrt(-2 * Math.Log(RanUni())) * Math.Cos(2 * Math.PI * RanUni())) + CDbl(M)
    End Function
    Public Function RanLogNor(ByVal M, ByVal s2)
        RanLogNor = Math.Exp(RanNor(M, s2))
    End Function
    ''' <summary>
    ''' Draws a chi-square with N degrees of freedom as the sum of N squared standard normals. It
    ''' costs N normal draws, and RanF, RanT, RanBeta1, RanBeta2 and RanGamma all call it.
    ''' </summary>
    Public Function RanKhi2(ByVal N)
        Dim i As Integer
        RanKhi2 = 0
        For i = 1 To N
            RanKhi2 += RanNor(0, 1) ^ 2
        Next i
    End Function
    ''' <summary>
    ''' Divides two independent chi-square draws, each by its own degrees of freedom.
    ''' </summary>
    Public Function RanF(ByVal N, ByVal P)
        RanF = (RanKhi2(N) / N) / (RanKhi2(P) / P)
    End Function
    Public Function RanT(ByVal N)
        RanT = RanNor(0, 1) / Math.Sqrt(RanKhi2(N) / N)
    End Function
    ''' <summary>
    ''' Inverse-transform sampling: with U uniform, (-ln(1-U))^(1/B) is Weibull with shape B and
    ''' scale 1.
    ''' </summary>
    Public Function RanWeibull(ByVal B)
        RanWeibull = (-Math.Log(1 - RanUni())) ^ (1 / B)
    End Function
    Public Function RanExpo(ByVal B)
        ' Inverse transform for an exponential with rate B, so its mean is 1/B.
        RanExpo = -Math.Log(1 - RanUni()) / B
    End Function
    Public Function RanCauchy()
        ' tan(π(U-0.5)) is standard Cauchy. The leading minus only mirrors it, and the
        ' distribution is symmetric.
        RanCauchy = -Math.Tan(Math.PI * (RanUni() - 0.5))
    End Function
    Public Function RanGumbel()
        ' Inverts the Gumbel distribution function exp(-exp(-x)) at a uniform U.
        RanGumbel = -Math.Log(-Math.Log(RanUni()))
    End Function
    ''' <summary>
    ''' With A drawn from F(2N,2P), A/(A+P/N) equals (N/P)A/(1+(N/P)A), which is Beta(N,P) on [0,1].
    ''' </summary>
    Public Function RanBeta1(ByVal N, ByVal P)
        Dim A As Double
        A = RanF(2 * N, 2 * P)
        RanBeta1 = A / (A + P / N)
    End Function
    Public Function RanBeta2(ByVal N, ByVal P)
        Dim A As Double
        A = RanF(2 * N, 2 * P)
        ' Rescales the same F(2N,2P) draw by N/P to get a beta of the second kind on [0,∞).
        RanBeta2 = (N * A) / P
    End Function
    ''' <summary>
    ''' A chi-square with 2R degrees of freedom, halved, is Gamma with shape R and scale 1. RanKhi2
    ''' loops 2R times, so 2R is used as a count.
    ''' </summary>
    Public Function RanGamma(ByVal R)
        Dim A As Double
        A = RanKhi2(2 * R)
        RanGamma = A / 2
    End Function

    ''' <summary>
    ''' Pascal's rule: C(N,P)=C(N-1,P)+C(N-1,P-1). The base cases are reached only when 0≤P≤N. For
    ''' example, C(4,2) expands to C(3,2)+C(3,1) = 3+3 = 6. The number of calls grows with the
    ''' result itself.
    ''' </summary>
    Public Function Combinaison(ByVal N, ByVal P) 'N et P doivent être positifs
        If P = 0 Or N = P Then
            Return 1
        Else
            Return Combinaison(N - 1, P) + Combinaison(N - 1, P - 1)
        End If
    End Function

    ''' <summary>
    ''' Above 30 it returns Stirling's approximation sqrt(2πN)·N^N·e^-N. Otherwise it multiplies
    ''' 2..CInt(N), so 5 gives 120 and any N≤1 gives 1.
    ''' </summary>
    Public Function Factoriel(ByVal N)
        Dim i As Integer
        If N > 30 Then
            Return (Math.Sqrt(2 * Math.PI * N)) * Math.Pow(N, N) * (Math.Exp(-N))
        Else
            Factoriel = 1
            If N > 1 Then
                For i = 2 To CInt(N)
                    Factoriel *= i 'Reste 1 si N<=1
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Computes the falling product N·(N-1)·…·M, which is N!/(M-1)!. For example, (5,3) gives 5·4·3
    ''' = 60. It returns 1 when N≤1 or N&lt;M.
    ''' </summary>
    Public Function Factoriel(ByVal N, ByVal M)
        Dim i As Integer
        Factoriel = 1
        If N > 1 And N >= M Then
            For i = CInt(N) To CInt(M) Step -1
                Factoriel *= i
            Next
        End If
    End Function

    ''' <summary>
    ''' Approximates the normal distribution function with a fifth-degree polynomial in
    ''' T=1/(1+0.2316419|Z|). Only Coef(1)..Coef(5) are used. At Z=0, T=1 and the coefficients sum
    ''' to 1.2533141, which times 1/sqrt(2π) is 0.5, so ProbN=0.5.
    ''' </summary>
    Public Function ProbN(ByVal xi, ByVal M, ByVal s2)
        Dim Coef(15), Z As Double
        Dim Ta, T As Double
        Z = (xi - M) / (Math.Sqrt(s2))
        Ta = Math.Abs(Z)
        T = 1 / (1 + 0.2316419 * Ta)
        Coef(1) = 0.31938153
        Coef(2) = -0.356563782
        Coef(3) = 1.781477937
        Coef(4) = -1.821255978
        Coef(5) = 1.330274429
        ProbN = 1 - (1 / (Math.Sqrt(2 * Math.PI))) * Math.Exp(-((Ta ^ 2) / 2)) * (Coef(1) * T + Coef(2) * T ^ 2 + Coef(3) * T ^ 3 + Coef(4) * T ^ 4 + Coef(5) * T ^ 5)
        ' The polynomial is evaluated on |Z|, and negative Z is handled by reflection:
        ' Φ(-z)=1-Φ(z).
        If Z < 0 Then ProbN = 1 - ProbN
    End Function

    Public Function ProbF(ByVal xi, ByVal V1, ByVal v2)
        Dim Z As Double
        ' Cube-root transformation that maps an F value with V1 and v2 degrees of freedom to an
        ' approximately standard normal Z. The factor applied when v2≤3 corrects for small
        ' denominator degrees of freedom.
        Z = (((xi ^ (1 / 3)) * (1 - (2 / (9 * v2))) + (2 / (9 * V1)) - 1) / Math.Sqrt((2 / (9 * V1)) + (((xi ^ (2 / 3)) * 2) / (9 * v2))))
        If v2 <= 3 Then
            Z = Z * (1 + (((0.08 * (Z ^ 4)) / v2 ^ 3)))
        End If
        If Z <= 0 Then
            ProbF = 1 - ProbN(-Z, 0, 1)
        Else
            ProbF = ProbN(Z, 0, 1)
        End If
    End Function

    ''' <summary>
    ''' Student distribution function through θ=atan(x/√N). N=1 uses the Cauchy closed form, and
    ''' N&lt;1 leaves 0. For example, with N=2 the loop runs once, Sn=1, and the result is
    ''' sin(θ)/2+0.5, which is 0.5 at x=0.
    ''' </summary>
    Public Function ProbT(ByVal xi, ByVal N)
        Dim A As Double
        Dim i As Integer
        Dim Sn As Double
        ProbT = 0
        If N = 1 Then
            ProbT = 0.5 + ((1 / Math.PI) * Math.Atan(Format(xi)))
        Else
            If N > 1 Then
                Dim Fi As Double
                Fi = Math.Atan(xi / (Math.Sqrt(N)))
                ' Tests whether N is even. Even N uses powers of cos θ with even exponents, and
                ' odd N adds θ to a series with odd exponents.
                If Int(N / 2) = Int(N) / 2 Then
                    Sn = 0
                    A = 1
                    For i = 1 To N / 2
                        ' Builds the coefficients 1, 1/2, 1·3/(2·4), … from the previous A, one
                        ' factor per step.
                        If i > 1 Then A = A * (2 * i - 3) / (2 * i - 2)
                        Sn += ((Math.Cos(Fi)) ^ (2 * i - 2)) * A
                    Next i
                    ProbT = ((Math.Sin(Fi)) * Sn / 2) + 0.5
                Else
                    Sn = 0
                    A = 1
                    For i = 1 To (N - 1) / 2
                        ' Odd-N coefficients 1, 2/3, 2·4/(3·5), …, also built one factor per step.
                        If i > 1 Then A = A * (2 * i - 2) / (2 * i - 1)
                        Sn += ((Math.Cos(Fi)) ^ (2 * i - 1)) * A
                    Next i
                    ProbT = (2 / Math.PI) * (Fi + ((Math.Sin(Fi)) * Sn)) / 2 + 0.5
                End If
            End If
        End If
    End Function

    Public Function ProbKhi2(ByVal xi, ByVal N)
        Dim i As Integer
        Dim D As Double
        ProbKhi2 = 0
        ' For even N the chi-square distribution function is 1 minus a Poisson sum,
        ' e^{-x/2}·Σ(x/2)^i/i! for i below N/2. For example, N=2 gives 1-e^{-x/2}.
        If Int(N / 2) = Int(N) / 2 Then
            For i = 0 To (N / 2) - 1
                ProbKhi2 += (Math.Exp(-(xi / 2)) * (xi / 2) ^ i) / Factoriel(i)
            Next i
            ProbKhi2 = 1 - ProbKhi2
        Else
            D = 1
            ' For odd N, D runs through 1, 1·3, 1·3·5, …, and the sum is added to a normal tail
            ' term. N=1 skips the loop and leaves 1-2(1-Φ(√x)).
            For i = 1 To (N - 1) / 2
                D *= (2 * i - 1)
                ProbKhi2 += (xi ^ (i - 1 / 2)) / D
            Next i
            ProbKhi2 = 2 * (1 - ProbN(Math.Sqrt(xi), 0, 1)) + 2 / Math.Sqrt(2 * Math.PI) * Math.Exp(-(xi / 2)) * ProbKhi2
            ProbKhi2 = 1 - ProbKhi2
        End If
    End Function

    ''' <summary>
    ''' n is UBound, so the data are read as 1-based. The index is k = ceil(n·Pct). For n=10 and
    ''' Pct=0.25, CLng(2.5)=2 by banker's rounding, and since 2&lt;2.5 it becomes 3, giving U(3).
    ''' </summary>
    Public Function Quartile(ByVal U() As Double, ByVal Pct As Object) As Double 'Les données doivent être triées par ordre croissant
        Dim n, k As Long
        Dim Q As Double
        n = UBound(U, 1)
        k = CLng(n * Pct)
        If k < (n * Pct) Then k += 1
        Q = U(k)
        Return Q
    End Function

    ''' <summary>
    ''' N&gt;10 uses Stirling's series with three correction terms. An integer N gives (N-1)!. A
    ''' half-integer N1+1/2 gives √π·1·3·…·(2N1-1)/2^N1, so 2.5 gives √π·3/4 ≈ 1.329. N=0.5 gives
    ''' √π, and other non-integers give 0.
    ''' </summary>
    Public Function Gamma(ByVal N) As Double
        Dim k As Integer
        Dim A As Double
        A = 0
        If N > 10 Then
            A = Math.Sqrt(2 * Math.PI) * Math.Pow(N, N - 0.5) * Math.Exp(-N) * _
                    (1 + 1 / (12 * N) + 1 / (288 * Math.Pow(N, 2)) - 139 / (51840 * Math.Pow(N, 3)))
        ElseIf N = Int(N) Then
            A = Factoriel(N - 1)
        ElseIf N <> Int(N) Then
            Dim N1
            N1 = N - 0.5
            If N1 = Int(N1) And N1 > 0 Then
                A = Math.Sqrt(Math.PI) / (2 ^ N1)
                For k = 1 To N1
                    A *= (2 * k - 1)
                Next k
            ElseIf N1 = 0 Then
                Return Math.Sqrt(Math.PI)
            End If
        End If
        Return A
    End Function

    Public Function Beta(ByVal N, ByVal P)
        ' Gives a nonzero result only when N, P and N+P are all values that Gamma covers.
        Return (Gamma(N) * Gamma(P)) / (Gamma(N + P))
    End Function

    ''' <summary>
    ''' P1 and P2 change meaning with Loi: mean and variance for NORMALE, degrees of freedom for F,
    ''' T and KHI2, shapes for BETA1, BETA2, GAMMA and WEIBULL, and rate for EXPO. Outside a
    ''' support, or for a name with no Case, the result stays 0.
    ''' </summary>
    Public Function FonctionsDensité(ByVal xi As Object, ByVal Loi As NomLoiProba, ByVal P1 As Object, ByVal P2 As Object) As Double
        FonctionsDensité = 0
        Select Case Loi.ToString()
            Case "UNIF" : If xi >= 0 And xi <= 1 Then FonctionsDensité = 1
            Case "NORMALE" : FonctionsDensité = (1 / Math.Sqrt(2 * Math.PI * P2)) * Math.Exp(-(((xi - P1) ^ 2) / (2 * P2)))
            Case "CAUCHY" : FonctionsDensité = 1 / (Math.PI * (1 + xi ^ 2))
            Case "F" : FonctionsDensité = (((P1 / P2) ^ (P1 / 2)) * (xi ^ ((P1 / 2) - 1))) / (Beta(P1 / 2, P2 / 2) * ((1 + ((xi * P1) / P2)) ^ ((P1 + P2) / 2)))
            Case "T" : FonctionsDensité = 1 / ((Math.Sqrt(P1) * Beta(1 / 2, P1 / 2)) * ((1 + ((xi ^ 2) / P1)) ^ ((P1 + 1) / 2)))
            Case "KHI2" : FonctionsDensité = ((xi ^ ((P1 / 2) - 1)) * Math.Exp(-(xi / 2))) / ((2 ^ (P1 / 2)) * Gamma(P1 / 2))
            Case "BETA1"
                If xi >= 0 And xi <= 1 Then
                    FonctionsDensité = ((xi ^ (P1 - 1)) * ((1 - xi) ^ (P2 - 1))) / Beta(P1, P2)
                End If
            Case "BETA2" : If xi >= 0 Then FonctionsDensité = ((xi ^ (P1 - 1)) / (Beta(P1, P2) * ((1 + xi) ^ (P1 + P2))))
            Case "EXPO" : If xi >= 0 Then FonctionsDensité = P1 * Math.Exp(-P1 * xi)
            Case "GAMMA" : If xi >= 0 Then FonctionsDensité = (Math.Exp(-xi) * (xi ^ (P1 - 1))) / Gamma(P1)
            Case "ARCSINUS" : If xi >= 0 And xi <= 1 Then FonctionsDensité = 1 / (Math.PI * Math.Sqrt(xi * (1 - xi)))
            Case "GUMBEL" : FonctionsDensité = Math.Exp(-xi - (Math.Exp(-xi)))
            Case "LOGNORMALE" : FonctionsDensité = (1 / (xi * Math.Sqrt(2 * Math.PI * P2))) * Math.Exp(-((((Math.Log(xi) - P1) / Math.Sqrt(P2)) ^ 2) / 2))
            Case "WEIBULL" : If xi > 0 Then FonctionsDensité = (P1 * (xi ^ (P1 - 1))) * Math.Exp(-(xi ^ P1))
        End Select
    End Function

    Public Function FonctionsDeRépart(ByVal xi As Object, ByVal Loi As NomLoiProba, ByVal P1 As Object, ByVal P2 As Object) As Double
        Select Case Loi.ToString()
            ' Clamps the uniform distribution function: below 0 no Return runs, so the Double
            ' default 0 comes back.
            Case "UNIF" : If xi >= 0 And xi <= 1 Then Return xi Else If xi > 1 Then Return 1
            Case "NORMALE" : Return 0
            Case "CAUCHY" : Return (1 / Math.PI) * Math.Atan(xi) + 1 / 2
            Case "F" : Return ProbF(xi, P1, P2)
            Case "T" : Return ProbT(xi, P1)
            Case "KHI2" : Return 0
            Case "BETA1" : Return 0
            Case "BETA2" : Return 0
            Case "EXPO" : Return 1 - Math.Exp(-P1 * xi)
            Case "GAMMA" : Return 0
            Case "ARCSINUS" : Return 0
            Case "GUMBEL" : Return Math.Exp(-(Math.Exp(-xi)))
            Case "LOGNORMALE" : Return 0
            Case "WEIBULL" : If xi > 0 Then Return 1 - (Math.Exp(-(xi ^ P1)))
        End Select
    End Function

    ''' <summary>
    ''' Walks leftward from an upper bound, adding up density area with the trapezoid rule. V0 = 1 -
    ''' area approximates the distribution function at TLim. The walk stops once V0 falls below pi,
    ''' so pi is a lower-tail probability.
    ''' </summary>
    Public Function ProbInv(ByVal Loi As NomLoiProba, ByVal pi As Object, ByVal P1 As Object, ByVal P2 As Object, ByVal fin As Object) As Object
        Dim TLim As Double = 100 'Valeur maximale de retour
        If Not IsNothing(fin) Then TLim = Int(fin)
        Dim S As Double = 0 'Somme des valeurs de la densité
        Dim pas As Double = 0.1
        Dim S0 As Double = 0
        ' Moves the upper bound down until the density there is at least 1e-6.
        While FonctionsDensité(TLim, Loi, P1, P2) < 0.000001 'TLim est la borne supérieure de l'intégration
            TLim -= pas
        End While
        TLim = Math.Round(TLim)
        Dim b0 As Double = FonctionsDensité(TLim, Loi, P1, P2)
        ' Estimates the area beyond TLim with one trapezoid over [TLim, TLim+10].
        S += 10 * (b0 + (FonctionsDensité(TLim + 10, Loi, P1, P2))) / 2
        Dim B As Double = b0 / 2
        Dim V0 As Double = 1
        While V0 >= pi And Not Double.IsNaN(V0)
            Dim f As Double = FonctionsDensité(TLim - pas, Loi, P1, P2)
            ' When the density changes by more than 1e-4 between steps, the pending trapezoid
            ' strip in B is committed to S and the step is halved. Otherwise B keeps summing
            ' densities at the current step.
            If Math.Abs(b0 - f) > 0.0001 Then
                S += (B - b0 / 2) * pas 'On ajoute un rectangle à la surface
                S0 = V0
                V0 = 1 - S
                pas /= 2
                f = FonctionsDensité(TLim - pas, Loi, P1, P2)
                B = b0 / 2 + f
                TLim -= pas
                b0 = f
            Else
                B += f
                S0 = V0
                V0 = 1 - (S + pas * (B - f / 2))
                TLim -= pas
                b0 = f
            End If
        End While
        ' Interpolates linearly between the last two distribution values, S0 and V0, to land on pi
        ' inside the final step.
        Return TLim + (((V0 - pi) / (V0 - S0)) * pas)
    End Function

    ''' <summary>
    ''' Returns the pos-th token, counted from 1, after trimming and collapsing runs of spaces. For
    ''' example, Scan("  a  b c", 2) gives "b". A pos past the last token gives "". A pos of 0
    ''' leaves debut at 0, which Mid rejects.
    ''' </summary>
    Public Function Scan(ByVal Liste As String, ByVal pos As Integer, Optional ByVal charact As String = " ") As String
        Liste = Trim(Liste)
        ' Only double spaces are collapsed, so with another separator, repeated separators yield
        ' empty tokens.
        While InStr(Liste, "  ") > 0
            Liste = Replace(Liste, "  ", " ")
        End While
        Dim debut As Integer, j As Integer, fin As Integer
        j = 1
        fin = 0
        While j <= pos
            fin += 1
            debut = fin
            While Not Mid(Liste, fin, 1) = charact And fin <= Len(Liste)
                fin += 1
            End While
            j = j + 1
        End While
        Return Mid(Liste, debut, fin - debut)
    End Function

    Public Function Reverse(ByVal St As String) As String
        Dim C() As Char, j As Integer
        C = St.ToCharArray()
        Reverse = ""
        ' Appends characters from last to first, so an empty string gives "".
        For j = C.Length - 1 To 0 Step -1
            Reverse &= C(j)
        Next
    End Function

    ''' <summary>
    ''' Any failure from MkDir, such as an existing folder or a bad path, is reported as False
    ''' instead of being thrown.
    ''' </summary>
    Public Function MakeLibrary(ByVal Path As String) As Boolean
        Try
            MkDir(Path)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' RmDir removes only an empty folder, and any exception it raises becomes False.
    ''' </summary>
    Public Function RemoveLibrary(ByVal Path As String) As Boolean
        Try
            RmDir(Path)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
End Namespace
