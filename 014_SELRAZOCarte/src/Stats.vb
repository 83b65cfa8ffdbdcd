Module Stats

    ''' <summary>
    ''' Plane Euclidean distance. For example, (0,0) to (3,4) gives 5.
    ''' </summary>
    Public Function Distance(ByVal Pt1 As Drawing.PointF, ByVal Pt2 As Drawing.PointF) As Double
        Dim D As Single
        D = (Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(D)
    End Function
    ''' <summary>
    ''' Only X and Y enter the result.
    ''' </summary>
    Public Function Distance(ByVal Pt1 As Parseur.GeoProjections.MyTriPoint, ByVal Pt2 As Parseur.GeoProjections.MyTriPoint) As Double
        Dim D As Single
        D = (Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(D)
    End Function
    Public Function Distance(ByVal Pt1 As Drawing.Point, ByVal Pt2 As Drawing.Point) As Double
        Dim D As Single
        D = (Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(D)
    End Function
    'Algorithme de tri par insertion
    '--------------------------------
    'U represente le tableau a trier
    'U doit avoir des indexs partant de 0 (c'est le cas pour un tableau de String)
    'T va contenir les indexs initiaux de U classes par ordre croissant
    'Ex: U(8,4,2) --> T(2,1,0)

    'Premiere etape
    ''      On cree un tableau dimensionne comme le tableau a trier
    ''      Le premier element de tri est le premier element du tableau, on l'isole
    '
    'Deuxieme etape
    ''      On selectionne le deuxieme element du tableau
    '
    'Troisieme etape
    '       Si ce deuxieme element du tableau est inferieur au premier element trie, 
    '           alors on decale tous les elements deja tries vers la droite tant que l'on a 
    '           pas place l'element selectionne avant le premier element du tableau
    '       Si ce deuxieme element du tableau est superieur au premier element trie,
    '           alors on le place juste a droite du premier element trie
    '
    'Quatrieme etape
    '       On recommence l'etape precedente pour le tableau trie (U+1) et ainsi de suite jusqu'a la fin du tableau
    Public Sub TriTableau(ByRef U() As Integer, ByRef T() As Integer)
        ' U is ByRef and is sorted ascending in place. T is reallocated, so whatever it held
        ' before is lost.
        Dim I As Integer
        Dim J As Integer
        Dim Temp As Integer
        Dim TempIndex As Integer
        ReDim T(UBound(U))
        For I = 0 To UBound(U)
            ' T starts as the identity, so each swap in U carries the original index along with
            ' the value.
            T(I) = I
        Next
        For I = 1 To UBound(U)
            J = I
            ' The strict < keeps equal values in their original order. For example, U(5,5,1) gives
            ' T(2,0,1).
            Do While U(J) < U(J - 1)
                Temp = U(J - 1)
                'INDEX
                TempIndex = T(J - 1)
                U(J - 1) = U(J)
                'INDEX
                T(J - 1) = T(J)
                U(J) = Temp
                'INDEX
                T(J) = TempIndex
                ' Stopping at J=1 keeps U(J-1) from reading index -1.
                If J = 1 Then Exit Do
                J = J - 1
            Loop
            If U(1) < U(0) Then
                Temp = U(0)
                'INDEX
                TempIndex = T(0)
                U(0) = U(1)
                'INDEX
                T(0) = T(1)
                U(1) = Temp
                'INDEX
                T(1) = TempIndex
                J = J - 1
            End If
        Next I

    End Sub
    ''' <summary>
    ''' Returns cumulative fraction bounds, symmetric about 0.5. n+1 bounds define n classes. Any
    ''' other profile returns Nothing.
    ''' </summary>
    Public Function GetProfilIntervalles(ByVal P As Base.Discretisation.MyIntervals.ProfilIntervalle) As Double()


        Select Case P
            Case Base.Discretisation.MyIntervals.ProfilIntervalle.Q7
                Dim Ta(7) As Double
                Ta(0) = 0
                Ta(1) = 0.05
                Ta(2) = 0.15
                Ta(3) = 0.35
                Ta(4) = 0.65
                Ta(5) = 0.85
                Ta(6) = 0.95
                ' The top bound is above 1, so a fraction of exactly 1 still falls below it.
                Ta(7) = 1.01

                Return Ta

            Case Base.Discretisation.MyIntervals.ProfilIntervalle.Q6
                Dim Ta(6) As Double
                Ta(0) = 0
                Ta(1) = 0.05
                Ta(2) = 0.25
                Ta(3) = 0.5
                Ta(4) = 0.75
                Ta(5) = 0.95
                Ta(6) = 1.01

                Return Ta

            Case Base.Discretisation.MyIntervals.ProfilIntervalle.Q5
                Dim Ta(5) As Double
                Ta(0) = 0
                Ta(1) = 0.1
                Ta(2) = 0.3
                Ta(3) = 0.7
                Ta(4) = 0.9
                Ta(5) = 1.01

                Return Ta


            Case Base.Discretisation.MyIntervals.ProfilIntervalle.Q4
                Dim Ta(4) As Double
                Ta(0) = 0
                Ta(1) = 0.2
                Ta(2) = 0.5
                Ta(3) = 0.8
                Ta(4) = 1.01

                Return Ta

        End Select

    End Function
    Public Function Max(ByVal Ta() As Double) As Double
        Dim I As Integer
        ' Ta must hold at least one element, since Ta(0) seeds the result.
        Max = Ta(0)
        For I = 1 To UBound(Ta)
            If Ta(I) > Max Then
                Max = Ta(I)
            End If
        Next
    End Function
    Public Function Min(ByVal Ta() As Double) As Double
        Dim I As Integer
        ' Ta must hold at least one element, since Ta(0) seeds the result.
        Min = Ta(0)
        I = 2
        For I = 1 To UBound(Ta)
            If Ta(I) < Min Then
                Min = Ta(I)
            End If
        Next
    End Function

    'Calcul la MOYENNE d'un Tableau de Valeurs Numériques
    Public Function Moyenne(ByVal Ta() As Double) As Double
        Dim I As Integer
        Moyenne = 0
        For I = 0 To Ta.Length - 1
            Moyenne += Ta(I)
        Next
        ' For an empty array this is 0/0, which gives NaN for Double rather than an exception.
        Moyenne /= Ta.Length
    End Function

    'Calcul l'ECART TYPE d'un Tableau de Valeurs Numériques (Population)
    Public Function EcartType(ByVal Ta() As Double) As Double
        Dim V As Double
        V = Variance(Ta)

        EcartType = Math.Sqrt(V)
    End Function

    'Calcul la VARIANCE d'un Tableau de Valeurs Numériques (Population)
    Public Function Variance(ByVal Ta() As Double) As Double
        ' This is the population variance, divided by N. For example, {2,4} has mean 3, variance 1
        ' and EcartType 1.
        Dim A As Double = Moyenne(Ta)
        Dim I As Integer
        Variance = 0
        For I = 0 To Ta.Length - 1
            Variance += (Ta(I) - A) ^ 2
        Next
        Variance /= Ta.Length
    End Function

    Public Function TriVecteur(ByVal U() As Double) As Double()
        ' Array.Sort sorts the caller's array itself and returns that same array.
        Array.Sort(U)
        Return U
    End Function
    Public Function Quartile(ByVal U() As Double, ByVal Pct As Double) As Double
        Dim St As Double
        Dim Valeur, Valeur2 As Integer
        ' As a side effect, the caller's array ends up sorted.
        U = TriVecteur(U)
        Valeur = UBound(U) + 1
        ' The rank ends as the ceiling of N*Pct. With N=10 and Pct=0.25: 2.5, CInt gives 2, raised
        ' to 3, so U(2) is returned.
        Valeur2 = CInt(Valeur * Pct)
        ' Rounding to 3 decimals keeps float noise such as 3.0000000001 from raising the rank to
        ' 4.
        St = Math.Round(Valeur * Pct, 3)
        If Valeur2 < St Then Valeur2 = Valeur2 + 1
        If Valeur2 < 1 Then Valeur2 = 1
        ' A rank above N, e.g. Pct = 1.1, returns the maximum plus one, which is not an element
        ' of U.
        If Valeur2 > U.Length Then Return U(U.Length - 1) + 1
        Return U(Valeur2 - 1)
    End Function


    Public Function GetQuartileFromValue(ByVal U() As Double, ByVal Value As Double) As Double
        ' The result is the 1-based position of the first element >= Value, divided by N. For
        ' example, {10,20,30,40} with 20 gives 0.5.
        U = TriVecteur(U)
        Dim i As Integer
        Dim N = UBound(U) + 1

        'Recherche de la NouvelleBorne
        For i = 0 To UBound(U)
            If Value <= U(i) Then
                Exit For
            End If
        Next
        ' When no element matches, the loop leaves i at N, and the result is 1.
        i = Math.Min(i + 1, N)
        'Si on est plus bas que le minimum des valeurs, on met Nouvelle Valeur = 0
        If Value < U(0) Then
            i = 0
        End If
        Return CDbl(i) / CDbl(N)
    End Function
End Module
