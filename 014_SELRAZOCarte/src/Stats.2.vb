Imports SELRAZO.Carte.Base.Discretisation
Imports SELRAZO.Parseur.GeoProjections

''' <summary>
''' Shared numeric helpers. The array functions work on the values as given and do not filter out
''' missing values.
''' </summary>
Friend Module Stats


#Region "Distance"

#Region "Distance points"

    ''' <summary>
    ''' Euclidean distance: (0,0) to (3,4) gives 5. The squared sum is held in a Single before the
    ''' root, so the result has only single precision.
    ''' </summary>
    Public Function Distance(ByVal Pt1 As PointF, ByVal Pt2 As PointF) As Double
        Dim D As Single = (Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(D)
    End Function

    ''' <summary>
    ''' Same formula, using only X and Y.
    ''' </summary>
    Public Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
        Dim D As Single = (Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(D)
    End Function

    Public Function Distance(ByVal Pt1 As Point, ByVal Pt2 As Point) As Double
        Dim D As Single = (Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2))
        Return Math.Sqrt(D)
    End Function
#End Region

#End Region



#Region "TriTableau"
    'pour Trier un vecteur croissant
    Public Sub TriTableau(ByRef U() As Integer, ByRef T() As Integer)
        'U(0 à n), tableau à trier
        'ATTENTION: le tableau va finalement trier avec l'INDEX
        'mais T() n'a aucune INITIALISATION et est REDIMENSIONNER à U()
        ReDim T(UBound(U))
        'T(0 à n), Vecteur d'indexation du vecteur trié
        'ATTENTION: T() EST REDIMENSIONE ICI
        Dim i, j, ii As Integer
        Dim temp, temp2 As Integer

        'INITIALISATION
        For i = 0 To UBound(U)
            ' T starts as the identity, so after sorting T(k) is the original position of the k-th
            ' smallest value. U = {30, 10, 20} ends as {10, 20, 30} with T = {1, 2, 0}. An empty U
            ' gives an empty T.
            T(i) = i
        Next i

        'TRI
        For j = 1 To UBound(U)
            'si U[j] < U[j-1], alors descendre U[j]
            ii = j
            ' Insertion step. The strict comparison keeps equal values in their original order,
            ' and U is sorted in place because it is passed ByRef.
            Do While U(ii) < U(ii - 1)
                'deplacement de l'e
                temp = U(ii - 1)
                ' U and T are swapped together, so each index stays paired with its value.
                temp2 = T(ii - 1)
                U(ii - 1) = U(ii)
                T(ii - 1) = T(ii)
                U(ii) = temp
                T(ii) = temp2

                'condition de sortie
                'comparaison avec le premier, on remonte plus rien
                If ii = 1 Then Exit Do
                ii = ii - 1

            Loop
            'si, en fin de boucle, U[2] est plus grand
            '   alors remonter à la deuxieme place

            If U(1) < U(0) Then
                temp = U(0)
                temp2 = T(0)
                U(0) = U(1)
                T(0) = T(1)
                U(1) = temp
                T(1) = temp2
                ii = ii - 1
            End If
        Next j

    End Sub
#End Region

    ''' <summary>
    ''' An empty array throws on Ta(0). A single element is returned as is.
    ''' </summary>
    Public Function Max(ByVal Ta() As Double) As Double
        Dim i As Integer

        Max = Ta(0)

        For i = 1 To UBound(Ta)
            If Ta(i) > Max Then
                Max = Ta(i)
            End If
        Next


    End Function

    ''' <summary>
    ''' An empty array throws on Ta(0). A single element is returned as is.
    ''' </summary>
    Public Function Min(ByVal Ta() As Double) As Double
        Dim i As Integer

        Min = Ta(0)

        For i = 1 To UBound(Ta)
            If Ta(i) < Min Then
                Min = Ta(i)

            End If
        Next


    End Function

    ''' <summary>
    ''' An empty array divides 0 by 0 and returns NaN.
    ''' </summary>
    Public Function Moyenne(ByVal Ta() As Double) As Double
        Dim Sc As Double
        Dim i As Integer
        For i = 0 To Ta.Length - 1
            Sc += Ta(i)
        Next
        Sc /= Ta.Length
        Moyenne = Sc
    End Function


    ''' <summary>
    ''' Square root of the population variance, so {2, 4} gives 1.
    ''' </summary>
    Public Function EcartType(ByVal Ta() As Double) As Double
        Dim V As Double = Variance(Ta)
        Return Math.Sqrt(V)
    End Function


    ''' <summary>
    ''' Population variance, divided by n and not n - 1: {2, 4} gives mean 3 and variance 1.
    ''' </summary>
    Public Function Variance(ByVal Ta() As Double) As Double
        Dim M As Double = Moyenne(Ta)
        Dim V As Double = 0

        For i = 0 To Ta.Length - 1
            V += Math.Pow(Ta(i) - M, 2)
        Next

        V /= Ta.Length
        Return V
    End Function

#Region "Tri vecteur"
    ''' <summary>
    ''' Sorts in place. Arrays are references, so the caller's array is reordered and the same
    ''' instance is returned.
    ''' </summary>
    Public Function TriVecteur(ByVal U() As Double) As Double()

        Array.Sort(Of Double)(U)

        Return U


    End Function
#End Region

#Region "Quartile"
    ''' <summary>
    ''' Returns the value of 1-based rank ceil(n * Pct) in the sorted values, and sorts the caller's
    ''' array as a side effect. For n = 10 and Pct = 0.33, R is 3.3, the rank is 4 and the result is
    ''' U(3).
    ''' </summary>
    Public Function Quartile(ByVal U() As Double, ByVal Pct As Double) As Double
        'le 1° quartile correspond à la valeur V[i] telle que 
        ' i/n = 25% (en pct): i=n*25%

        Dim R As Double
        Dim n, x As Integer

        'tri du tableau
        U = TriVecteur(U)

        n = UBound(U) + 1
        ' Assigning a Double to an Integer rounds to nearest, with halves to even, so x can be
        ' below R. The step below raises it to the ceiling.
        x = n * Pct
        R = n * Pct
        ' Rounding to three decimals stops noise such as 3.0000000004 from raising the rank by
        ' one.
        R = Math.Round(R, 3)

        'si R = x.0000, alors R est VRAIMENT une valeur ronde
        'exemple: 22 * 25% = 5.5
        'si R = 5,5 -> E = Fix(x) = Fix(5,5) = 5, mais R=R donc c'est 5,5 qui doit être l'indice (passage du pct)
        'donc l'"indice" unitaire doit être entier donc arrondi à l'entier supérieur = 6
        If x < R Then x += 1

        'verif pour des valeurs plus grandes que le vecteur
        'sinon 100% = plus loin que le vecteur
        If x > U.Length - 1 Then
            ' A rank of n or more, which includes Pct = 1, returns the largest value plus 1, above
            ' every value.
            Return U(U.Length - 1) + 1
        End If

        Return U(Math.Max(x - 1, 0))

    End Function

    ''' <summary>
    ''' Fraction of the values up to the first one that is &gt;= Value. With U = {1, 2, 3, 4}: 2
    ''' gives 0.5, 2.5 gives 0.75, below 1 gives 0, above 4 gives 1.25. The caller's array is sorted
    ''' in place.
    ''' </summary>
    Public Function GetQuartileFromValue(ByVal U() As Double, ByVal Value As Double) As Double

        U = TriVecteur(U)

        Dim i As Integer
        Dim n As Integer = UBound(U) + 1

        For i = 0 To UBound(U)
            If Value <= U(i) Then Exit For
        Next
        ' When no value is >= Value, i leaves the loop at n, so the result is (n + 1) / n.
        i += 1
        ' A Value below the smallest would otherwise give 1 / n. It is forced to 0, while a Value
        ' equal to the smallest still gives 1 / n.
        If Value < U(0) Then i = 0

        Return CDbl(i) / CDbl(n)
    End Function

#End Region


End Module
