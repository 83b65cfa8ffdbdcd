''' <summary>
''' The encoding of values in the old text data format (Crypt_old / DeCrypt_old), and the sort of
''' names by decreasing length that the parsers use to match the longest variable name first.
''' </summary>
Public Module Cryptage
    Public Function Crypt_old(ByVal St As String) As String
        Dim i As Int16, Its As Int16
        Dim fin As Boolean
        'Declaration des variables

        Dim Lettre_En_Cours As String
        'Variable contenant la lettre de *st(i:1) pour le traitement de *st
        Dim L_En_Cours As Int16
        'Variable contenant le code ascii de Lettre_En_Cours
        Dim buffer As New Text.StringBuilder
        St = St.Trim()

        ' Each branch below reads the character at i and moves i past everything it has consumed,
        ' so the loop ends once the whole trimmed string is encoded.
        i = 0
        Do Until i >= St.Length
            Lettre_En_Cours = St.Substring(i, 1)
            L_En_Cours = Asc(Lettre_En_Cours)
            '1er cas
            If Lettre_En_Cours = " " And i < St.Length - 1 Then
                'chaine incompres

                Its = 1
                'Compteur pour comparer avec les caractres suivants
                Do Until St.Substring(i + Its + 1, 1) <> Lettre_En_Cours

                    Its = Its + 1

                Loop

                ' A run of spaces becomes "@" followed by its length in decimal; for example "a
                ' b" (three spaces) gives i=1, Its=2, appends "@3" and moves i to 4.
                buffer.Append("@")
                buffer.Append(Its + 1)

                i = i + Its + 1


                '2eme cas
            ElseIf Lettre_En_Cours = " " Then ' on a encore un espace entre pipes

                buffer.Append("@1")
                '3eme cas

            ElseIf Lettre_En_Cours = "'" Then 'chaine de caractre

                ' A quoted string is copied unchanged between Chr(254) and Chr(255), and its
                ' quotes are dropped; DeCrypt_old puts them back.
                buffer.Append(Chr(254))

                Its = 1
                fin = True

                'Cherche la fin de chaine
                Do While fin = True
                    If St.Substring(i + Its, 1) = "'" Then
                        fin = False
                    Else
                        Its = Its + 1
                    End If
                Loop

                buffer.Append(St.Substring(i + 1, (Its - 1)))

                buffer.Append(Chr(255))

                i = i + Its + 1

                '4me cas
            ElseIf L_En_Cours = 46 Or (L_En_Cours >= 48 And L_En_Cours <= 57) Then ' a un point ou un chiffre
                ' The point (46) and the digits (48 to 57) move down by 32, to 14 and 16 to 25;
                ' "7" (55) becomes Chr(23).
                buffer.Append(Chr(L_En_Cours - 32))

                i = i + 1

                'cinquieme cas

            ElseIf Lettre_En_Cours = "§" Then 'on a une virgule 

                buffer.Append(Chr(253))

                i = i + 1

            Else
                ' Every other character becomes 255 minus its code, which is its own inverse.
                ' Since "@" (64) becomes Chr(191), an "@" in encoded text can only come from a run
                ' of spaces.
                buffer.Append(Chr(255 - L_En_Cours))

                i = i + 1
            End If
        Loop
        Crypt_old = buffer.ToString()
    End Function


    Public Function DeCrypt_old(ByVal St As String) As String
        Dim i As Int16, Its As Int16


        Dim buffer As New Text.StringBuilder

        Dim Lettre_En_Cours As String
        Dim L_En_Cours As Int16
        Dim IL As Integer

        i = 0
        ' Any exception ends decoding and returns what has been decoded so far.
        Try
            Do While i < St.Length
                Lettre_En_Cours = St.Substring(i, 1)
                L_En_Cours = Asc(Lettre_En_Cours)

                'cas 1
                If L_En_Cours = 14 Or (L_En_Cours >= 16 And L_En_Cours <= 25) Then
                    buffer.Append(Chr(L_En_Cours + 32))


                    Its = 1
                    If i + Its < St.Length Then

                        Lettre_En_Cours = St.Substring(i + Its, 1)

                        If Lettre_En_Cours <> "" Then
                            L_En_Cours = Asc(Lettre_En_Cours)
                            ' A run of encoded points and digits is decoded in one pass, adding 32
                            ' back to each character.
                            Do While L_En_Cours = 14 Or (L_En_Cours >= 16 And L_En_Cours <= 25)


                                buffer.Append(Chr(L_En_Cours + 32))

                                Its = Its + 1

                                If i + Its >= St.Length Then
                                    Exit Do
                                End If
                                Lettre_En_Cours = St.Substring(i + Its, 1)
                                If Lettre_En_Cours = "" Then
                                    L_En_Cours = 0
                                Else
                                    L_En_Cours = Asc(Lettre_En_Cours)
                                End If
                            Loop
                        End If
                    End If
                    i = i + Its ' OK


                    'cas 2
                ElseIf L_En_Cours = 254 Then

                    buffer.Append("'")

                    i = i + 1
                    ' The characters up to the closing Chr(255) are copied as they are, then the
                    ' quotes are restored around them.
                    Do While Asc(St.Substring(i, 1)) <> 255
                        buffer.Append(St.Substring(i, 1))
                        i = i + 1
                    Loop

                    buffer.Append("'")

                    i = i + 1

                    'cas 3
                ElseIf Lettre_En_Cours = "@" Then 'chaine compresse
                    Its = 1

                    IL = 0
                    L_En_Cours = Asc(St.Substring(i + Its, 1))
                    ' Only real digits (48 to 57) form the count, because digits that follow in
                    ' the text were encoded to 16 to 25 and cannot be read as part of it. For
                    ' "@12", IL goes 1 then 12, giving 12 spaces.
                    Do While (L_En_Cours >= 48 And L_En_Cours <= 57) ' un chiffre
                        IL = L_En_Cours - 48 + IL * 10
                        Its = Its + 1
                        If i + Its <= Len(St) Then
                            L_En_Cours = Asc(St.Substring(i + Its, 1))
                        Else
                            L_En_Cours = 0
                        End If
                    Loop
                    buffer.Append(Space(IL))
                    i = i + Its

                ElseIf L_En_Cours = 253 Then 'on a une virgule

                    buffer.Append("§")

                    i = i + 1
                Else
                    'sixieme cas
                    buffer.Append(Chr(255 - L_En_Cours))

                    i = i + 1
                End If
            Loop
        Catch ex As Exception


        End Try
        DeCrypt_old = buffer.ToString

    End Function

    ''' <summary>
    ''' U is sorted in place by decreasing length, and T receives, for each new position, the index
    ''' the name had before the sort.
    ''' </summary>
    Public Sub TriLongueurDecroissante(ByRef U() As String, ByRef T() As Integer)
        ' T starts as the identity permutation, and each swap of U below swaps T alongside, so
        ' T(k) always names the original slot of U(k).
        ReDim T(UBound(U))
        For I As Integer = 0 To UBound(U)
            T(I) = I
        Next
        Dim J As Integer
        ' The loop is an insertion sort. The strict ">" keeps names of equal length in their first
        ' order. For {"a","abc","ab"}, the result is U = {"abc","ab","a"} and T = {1,2,0}. A
        ' one-element array skips this loop.
        For I As Integer = 1 To UBound(U)
            J = I
            Do While U(J).Length > U(J - 1).Length
                Dim S As String = U(J - 1)
                Dim K As Integer = T(J - 1)
                U(J - 1) = U(J)
                T(J - 1) = T(J)
                U(J) = S
                T(J) = K
                If J = 1 Then Exit Do
                J -= 1
            Loop

            If U(1).Length > U(0).Length Then
                Dim S As String = U(0)
                Dim K As Integer = T(0)
                U(0) = U(1)
                T(0) = T(1)
                U(1) = S
                T(1) = K
                J -= 1
            End If
        Next I
    End Sub
End Module
