Public Module FonctionsDivers


#Region "Tris"
    ''' <summary>
    ''' QSort does not split ranges where r - L is at most M, so eleven entries or fewer; these are
    ''' left to the insertion pass in ISort.
    ''' </summary>
    Private Const M As Integer = 10
    'tableau fichier
    Public Sub TriMyFS(ByVal U() As MyFS, ByRef T() As Integer)
        ' Any array passed in T is replaced by the index order from TriRapide.
        T = TriRapide(U)
    End Sub
    Public Sub TriInsert(ByVal U() As MyFS)
        Dim i, j As Integer
        Dim T(UBound(U)) As Integer
        For i = 0 To UBound(U)
            T(i) = i
        Next i

        For i = 1 To UBound(U)
            'tant que le nouvel élément est plus petit que son prédécesseur
            'on l'échange
            j = i
            Do While U(T(j)).InferieurStrict(U(T(j - 1)))
                Dim t2 As Integer
                t2 = T(j - 1)
                T(j - 1) = T(j)
                T(j) = t2
                j = j - 1
                If j = 0 Then
                    Exit Do
                End If
            Loop
            'le nouvel élément est plus grand que son prédécesseur
            'on ne fait rien
        Next i
        Dim V(UBound(U)) As MyFS
        For i = 0 To UBound(U)
            V(i) = U(T(i))
        Next i
        For i = 0 To UBound(U)
            U(i) = V(i)
        Next i
    End Sub
    ''' <summary>
    ''' Shell sort of an index array that only reads U. Each pass is an insertion sort over items e
    ''' apart, ending with gap 1 whenever U has two or more items.
    ''' </summary>
    Public Function TriShell(ByVal U() As MyFS) As Integer()
        Dim s() As Integer
        Dim T(UBound(U)) As Integer
        Dim i, j, e, k As Integer
        Dim h As Integer
        'initialisation de T
        For i = 0 To UBound(U)
            T(i) = i
        Next i

        'on calcule les écarts
        s = GetSequence(U.Length)

        'on boucle sur les écarts
        For k = s.Length - 1 To 0 Step -1
            'nous venons de cosidérer l'intervalle e (au début k=n)
            e = s(k)
            'on boucle sur les valeurs
            For i = e To U.Length - 1
                ' Walks back along i, i - e, i - 2e and stops at the first pair already in order.
                For j = i To e Step -e
                    If Not U(T(j)).InferieurStrict(U(T(j - e))) Then Exit For
                    h = T(j - e)
                    T(j - e) = T(j)
                    T(j) = h
                Next
            Next
            'maintenat le tableau est k-ordonne
        Next
        Return T

    End Function
    ''' <summary>
    ''' Returns indexes into U in ascending order by InferieurStrict, and U itself is not reordered.
    ''' An empty U gives an empty result.
    ''' </summary>
    Public Function TriRapide(ByVal U() As MyFS) As Integer()
        Dim T(UBound(U)) As Integer
        Dim i As Integer
        'initialisation de T
        For i = 0 To UBound(U)
            T(i) = i
        Next i

        'end initialize
        HybridSort(U, T, 0, U.Length - 1)
        Return T
    End Function
    Private Sub HybridSort(ByVal U() As MyFS, ByRef T() As Integer, ByVal l As Integer, ByVal r As Integer)
        ' QSort only brings T close to order. ISort then runs over the whole array, so the final
        ' order comes from that pass whatever QSort leaves.
        QSort(U, T, l, r)
        ISort(U, T)
    End Sub
    ''' <summary>
    ''' This is a full insertion sort over all of T, not a sub-range. It costs little when T is
    ''' nearly ordered, and equal items are never swapped, since only a strictly smaller item moves
    ''' back.
    ''' </summary>
    Private Sub ISort(ByVal U() As MyFS, ByRef T() As Integer)
        Dim i, j As Integer

        For i = 1 To UBound(U)
            'tant que le nouvel élément est plus petit que son prédécesseur
            'on l'échange
            j = i
            Do While U(T(j)).InferieurStrict(U(T(j - 1)))
                Dim t2 As Integer
                t2 = T(j - 1)
                T(j - 1) = T(j)
                T(j) = t2
                j = j - 1
                If j = 0 Then
                    Exit Do
                End If
            Loop
            'le nouvel élément est plus grand que son prédécesseur
            'on ne fait rien
        Next i


    End Sub
    Private Sub QSort(ByVal U() As MyFS, ByRef T() As Integer, ByVal L As Integer, ByVal r As Integer)
        Dim i As Integer

        If (r - L) <= M Then
            Exit Sub
        End If

        'mise en place de la sentinelle
        Echange(T, Int((L + r) / 2), r - 1)

        ' With the middle entry now at r - 1, these two swaps put at L an entry no greater than
        ' those at r - 1 and r, which stops the right-to-left scan in QSortPartition.
        If U(T(r - 1)).InferieurStrict(U(T(L))) Then
            Echange(T, L, r - 1)
        End If

        If U(T(r)).InferieurStrict(U(T(L))) Then
            Echange(T, L, r)
        End If

        'partitionnement
        i = QSortPartition(U, T, L + 1, r - 1)

        'partionnenemnt de la partie gauche
        QSort(U, T, L, i - 1)

        'partionnenemnt de la partie droite
        QSort(U, T, i + 1, r)



    End Sub
    Private Function QSortPartition(ByVal U() As MyFS, ByRef T() As Integer, ByVal l As Integer, ByVal r As Integer) As Integer
        Dim i, j, v As Integer

        i = l - 1
        v = r
        j = T(r)
        ' The pivot is T(r). The left scan stops at r at the latest, since the pivot is not
        ' strictly less than itself. The right scan stops at l - 1, which QSort filled with an
        ' entry no greater than the pivot.
        Do While True

            'partie gauche du tableau
            Do While U(T(i + 1)).InferieurStrict(U(j))
                i = i + 1
            Loop
            i = i + 1

            'partie droite du tableau
            Do While U(j).InferieurStrict(U(T(v - 1)))
                v = v - 1
                If v = 1 Then
                    Exit Do
                End If
            Loop
            v = v - 1

            If i >= v Then
                Exit Do
            End If
            Echange(T, i, v)

            'fin boucle infinie
        Loop
        Echange(T, i, v)
        Return i
    End Function
    Public Sub Echange(ByRef T() As Integer, ByVal i As Integer, ByVal j As Integer)
        Dim t2 As Integer
        t2 = T(i)
        T(i) = T(j)
        T(j) = t2
    End Sub
    ''' <summary>
    ''' The gaps are 1, 8, 23, 77, 281 and so on, from 4^(i+1) + 3*2^i + 1, keeping only those below
    ''' n. For n = 30 the loop builds 1, 8, 23, 77 and the last is dropped.
    ''' </summary>
    Public Function GetSequence(ByVal n As Integer) As Integer()
        Dim Ecarts(0) As Integer
        Dim i As Integer
        Ecarts(0) = 1
        i = 0
        Do While Ecarts(i) < n
            'Di = 2^(2i+2) + 3*2^i + 1
            ReDim Preserve Ecarts(i + 1)
            Ecarts(i + 1) = 4 ^ (i + 1) + (3 * 2 ^ i) + 1
            i = i + 1
        Loop
        ' This drops the first gap not below n. For n = 1 or less it leaves an empty array, and
        ' TriShell then returns T unchanged.
        ReDim Preserve Ecarts(UBound(Ecarts) - 1)
        Return Ecarts
    End Function

    ''' <summary>
    ''' U itself is sorted and T is kept in step, so afterwards T(k) is the original position of the
    ''' k-th string. String order follows the Option Compare setting in force.
    ''' </summary>
    Public Sub TriString(ByRef U() As String, ByRef T() As Integer)
        Dim q As Integer
        Dim e As Integer
        Dim p As Integer
        Dim f As String
        ReDim T(UBound(U))
        For q = 0 To UBound(U)
            T(q) = q
        Next q

        For q = 1 To UBound(U)
            'tant que le nouvel élément est plus petit que son prédécesseur
            'on l'échange
            p = q
            Do While U(p) < U(p - 1)
                f = U(p - 1)
                e = T(p - 1)

                U(p - 1) = U(p)
                T(p - 1) = T(p)

                U(p) = f
                T(p) = e

                If p = 1 Then
                    Exit Do
                End If
                p = p - 1
            Loop

            'le nouvel élément est plus grand que son prédécesseur
            'on le permute avec son prédécesseur
            If U(1) < U(0) Then
                f = U(0)
                e = T(0)

                U(0) = U(1)
                T(0) = T(1)

                U(1) = f
                T(1) = e

                p = p - 1
            End If
        Next q

    End Sub
    ''' <summary>
    ''' U is passed ByVal, but only the array reference is copied, so the caller's array is still
    ''' reordered exactly as in TriString.
    ''' </summary>
    Public Sub TriString2(ByVal U() As String, ByRef T() As Integer)
        Dim q As Integer
        Dim e As Integer
        Dim p As Integer
        Dim f As String
        ReDim T(UBound(U))
        For q = 0 To UBound(U)
            T(q) = q
        Next q

        For q = 1 To UBound(U)
            'tant que le nouvel élément est plus petit que son prédécesseur
            'on l'échange
            p = q
            Do While U(p) < U(p - 1)
                f = U(p - 1)
                e = T(p - 1)

                U(p - 1) = U(p)
                T(p - 1) = T(p)

                U(p) = f
                T(p) = e

                If p = 1 Then
                    Exit Do
                End If
                p = p - 1
            Loop

            'le nouvel élément est plus grand que son prédécesseur
            'on le permute avec son prédécesseur
            If U(1) < U(0) Then
                f = U(0)
                e = T(0)

                U(0) = U(1)
                T(0) = T(1)

                U(1) = f
                T(1) = e

                p = p - 1
            End If
        Next q

    End Sub

    ''' <summary>
    ''' The text of each builder is compared by calling ToString on both sides at every step. The
    ''' builder references are moved, not copied.
    ''' </summary>
    Public Sub TriStringBuilder(ByRef U() As Text.StringBuilder, ByRef T() As Integer)
        Dim q As Integer
        Dim e As Integer
        Dim p As Integer
        Dim f As Text.StringBuilder
        ReDim T(UBound(U))
        For q = 0 To UBound(U)
            T(q) = q
        Next q

        For q = 1 To UBound(U)
            'tant que le nouvel élément est plus petit que son prédécesseur
            'on l'échange
            p = q
            Do While U(p).ToString < U(p - 1).ToString
                f = U(p - 1)
                e = T(p - 1)

                U(p - 1) = U(p)
                T(p - 1) = T(p)

                U(p) = f
                T(p) = e

                If p = 1 Then
                    Exit Do
                End If
                p = p - 1
            Loop

            'le nouvel élément est plus grand que son prédécesseur
            'on le permute avec son prédécesseur
            If U(1).ToString < U(0).ToString Then
                f = U(0)
                e = T(0)

                U(0) = U(1)
                T(0) = T(1)

                U(1) = f
                T(1) = e

                p = p - 1
            End If
        Next q

    End Sub
#End Region

    ''' <summary>
    ''' The largest (Max) or smallest (Min) of the values given, compared late-bound on their
    ''' runtime types.
    ''' </summary>
    Public Function Max(ByVal ParamArray Ta() As Object) As Object
        Dim i As Integer
        Dim y As Object
        y = Ta(0)
        i = 1
        ' If a comparison throws, for instance between mismatched types, the largest value found
        ' so far is returned.
        Try
            For i = 1 To UBound(Ta)
                If Ta(i) > y Then y = Ta(i)
            Next
        Catch ex As Exception

        End Try
        Return y
    End Function
    Public Function Min(ByVal ParamArray Ta() As Object) As Object
        Dim i As Integer
        Dim y As Object
        y = Ta(0)
        i = 1
        ' If a comparison throws, the smallest value found so far is returned.
        Try
            For i = 1 To UBound(Ta)
                If Ta(i) < y Then y = Ta(i)
            Next
        Catch ex As Exception

        End Try
        Return y
    End Function


End Module
