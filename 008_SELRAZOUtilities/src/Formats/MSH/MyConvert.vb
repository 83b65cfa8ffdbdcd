' Converts between numbers and arrays of bits stored one per Byte as 0 or 1, and between a byte
' and eight Booleans. GetBool and GetBin go through a BitArray, which numbers bits from the lowest
' bit of the first byte upward. Most GetBin overloads therefore read it backwards to produce
' most-significant-first output, while the byte-array overloads keep BitArray order. Overloads
' taking Index and Length return a slice of that same sequence. BinToByte, BinToInteger and
' BinToLong read a most-significant-first array back into a number.
Namespace Formats.MSH
    Public Module MyConvert
        ''' <summary>
        ''' Bits per byte; GetBool and GetBin(Byte) return this many entries.
        ''' </summary>
        Public Const BinByteMaxLength As Integer = 8
        ''' <summary>
        ''' Returns the low eight bits of Value, lowest first. On a little-endian machine
        ''' BitConverter puts Value in the first of its two bytes, so 5 gives True, False, True,
        ''' then five False.
        ''' </summary>
        Public Function GetBool(ByVal Value As Byte) As Boolean()
            Dim B(BinByteMaxLength - 1) As Boolean
            Dim BA As New BitArray(BitConverter.GetBytes(CShort(Value)))
            For i As Int16 = 0 To 7
                B(i) = BA.Get(i)
            Next
            Return B
        End Function
        ''' <summary>
        ''' Produces most-significant-first output, since B(i) takes BitArray bit 7 - i; 5 gives
        ''' 0,0,0,0,0,1,0,1. BinToByte reverses this.
        ''' </summary>
        Public Function GetBin(ByVal Value As Byte) As Byte()
            Dim B(BinByteMaxLength - 1) As Byte
            Dim BA As New BitArray(BitConverter.GetBytes(CShort(Value)))
            Dim i As Integer
            For i = 0 To 7
                B(i) = Convert.ToByte(BA.Get(BinByteMaxLength - i - 1))

            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            Return r
        End Function
        ''' <summary>
        ''' Takes a slice of the eight-bit form above: Index 5 and Length 3 on the value 5 give
        ''' 1,0,1. If Index + Length goes past 8, BitArray is asked for a negative position and
        ''' throws ArgumentOutOfRangeException.
        ''' </summary>
        Public Function GetBin(ByVal Value As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim B(Length - 1) As Byte
            Dim BA As New BitArray(BitConverter.GetBytes(CShort(Value)))
            Dim i As Integer
            Dim j As Integer
            For i = Index To (Index + Length - 1)
                B(j) = Convert.ToByte(BA.Get(BinByteMaxLength - i - 1))
                j += 1
            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            j = Nothing
            Return r
        End Function

        ''' <summary>
        ''' Keeps BitArray order, so bits are least-significant-first within each byte and the bytes
        ''' stay in array order. {5} gives 1,0,1,0,0,0,0,0, and the length is eight per input byte.
        ''' </summary>
        Public Function GetBin(ByVal Value() As Byte) As Byte()
            Dim BA As New BitArray(Value)
            Dim B(BA.Length - 1) As Byte
            Dim i As Integer
            For i = 0 To BA.Length - 1
                B(i) = Convert.ToByte(BA.Get(i))
            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            Return r
        End Function
        ''' <summary>
        ''' Returns Length entries starting at bit Index of that same lowest-first sequence.
        ''' </summary>
        Public Function GetBin(ByVal Value() As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim BA As New BitArray(Value)
            Dim B(Length - 1) As Byte
            Dim i As Integer
            Dim j As Integer
            For i = Index To (Index + Length - 1)
                B(j) = Convert.ToByte(BA.Get(i))
                j += 1
            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            j = Nothing
            Return r
        End Function

        ''' <summary>
        ''' Byte_2 is placed first so it fills BitArray bits 0–7 and Byte_1 fills bits 8–15. Reading
        ''' from bit 15 down then yields Byte_1 and then Byte_2, each most-significant-first: the
        ''' 16-bit number Byte_1 × 256 + Byte_2. For Byte_1 = 1 and Byte_2 = 2 this gives
        ''' 0000000100000010.
        ''' </summary>
        Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte) As Byte()
            Dim V() As Byte = {Byte_2, Byte_1}
            Dim BA As New BitArray(V)
            Dim B(15) As Byte
            Dim i As Integer
            For i = 0 To BA.Length - 1
                B(i) = Convert.ToByte(BA.Get(16 - i - 1))
            Next
            Dim r() As Byte = B
            V = Nothing
            B = Nothing
            BA = Nothing
            i = Nothing
            Return r
        End Function
        ''' <summary>
        ''' Takes a slice of the 16-bit form, with Index counted from its most significant bit.
        ''' </summary>
        Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim V() As Byte = {Byte_2, Byte_1}
            Dim BA As New BitArray(V)
            Dim B(Length - 1) As Byte
            Dim i As Integer
            Dim j As Integer
            For i = Index To (Index + Length - 1)
                B(j) = Convert.ToByte(BA.Get(16 - i - 1))
                j += 1
            Next
            Dim r() As Byte = B
            V = Nothing
            B = Nothing
            BA = Nothing
            i = Nothing
            j = Nothing
            Return r
        End Function

        ''' <summary>
        ''' Uses the same ordering over three bytes: Byte_1 is most significant and the result has
        ''' 24 entries.
        ''' </summary>
        Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte) As Byte()
            Dim V() As Byte = {Byte_3, Byte_2, Byte_1}
            Dim BA As New BitArray(V)
            Dim B(23) As Byte
            Dim i As Integer
            For i = 0 To BA.Length - 1
                B(i) = Convert.ToByte(BA.Get(24 - i - 1))
            Next
            Dim r() As Byte = B
            V = Nothing
            B = Nothing
            BA = Nothing
            i = Nothing
            Return r
        End Function
        ''' <summary>
        ''' Takes a slice of the 24-bit form, with Index counted from its most significant bit.
        ''' </summary>
        Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim V() As Byte = {Byte_3, Byte_2, Byte_1}
            Dim BA As New BitArray(V)
            Dim B(Length - 1) As Byte
            Dim i As Integer
            Dim j As Integer
            For i = Index To (Index + Length - 1)
                B(j) = Convert.ToByte(BA.Get(24 - i - 1))
                j += 1
            Next
            Dim r() As Byte = B
            V = Nothing
            B = Nothing
            BA = Nothing
            i = Nothing
            j = Nothing
            Return r
        End Function


        ''' <summary>
        ''' Four-byte form: Byte_1 is most significant, and the 32 entries run from bit 31 down to
        ''' bit 0.
        ''' </summary>
        Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte, ByVal Byte_4 As Byte) As Byte()
            Dim V() As Byte = {Byte_4, Byte_3, Byte_2, Byte_1}
            Dim BA As New BitArray(V)
            Dim B(31) As Byte
            Dim i As Integer
            For i = 0 To BA.Length - 1
                B(i) = Convert.ToByte(BA.Get(32 - i - 1))
            Next
            Dim r() As Byte = B
            V = Nothing
            B = Nothing
            BA = Nothing
            i = Nothing
            Return r
        End Function
        ''' <summary>
        ''' Takes a slice of the 32-bit form, with Index counted from its most significant bit.
        ''' </summary>
        Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte, ByVal Byte_4 As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim V() As Byte = {Byte_4, Byte_3, Byte_2, Byte_1}
            Dim BA As New BitArray(V)
            Dim B(Length - 1) As Byte
            Dim i As Integer
            Dim j As Integer
            For i = Index To (Index + Length - 1)
                B(j) = Convert.ToByte(BA.Get(32 - i - 1))
                j += 1
            Next
            Dim r() As Byte = B
            V = Nothing
            B = Nothing
            BA = Nothing
            i = Nothing
            j = Nothing
            Return r
        End Function
        ''' <summary>
        ''' The Integer forms cover bits 30 down to 0, so the sign bit is never included.
        ''' </summary>
        Public Const BinIntegerMaxLength As Integer = 31

        ''' <summary>
        ''' Entry i holds bit 30 - i, and the Select only skips entries known to be zero. For a
        ''' value below 256, just the last eight entries are filled from bits 7–0; for 300, entries
        ''' 15–30 come from bits 15–0. Negative values fall in the first case too, so only their low
        ''' eight bits appear: -1 gives 23 zeros, then eight ones.
        ''' </summary>
        Public Function GetBin(ByVal Value As Integer) As Byte()
            Dim B(BinIntegerMaxLength - 1) As Byte
            Dim BA As New BitArray(BitConverter.GetBytes(Value))
            Dim i As Integer
            Dim k As Integer
            Select Case Value
                Case Is < 256
                    k = 23
                Case 256 To 65535
                    k = 15
                Case 65536 To 16777215
                    k = 7
                Case Else
                    k = 0
            End Select
            For i = k To 30
                B(i) = Convert.ToByte(BA.Get(BinIntegerMaxLength - i - 1))
            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            k = Nothing
            Return r
        End Function

        ''' <summary>
        ''' Takes a slice of the 31-entry form starting at entry Index. When the zero region ending
        ''' at k lies past Index, j starts at k - Index, so the leading slice entries stay 0 and
        ''' filling starts at entry k. For 5 with Index 20 and Length 11, k = 23 gives j = 3 and the
        ''' slice 00000000101.
        ''' </summary>
        Public Function GetBin(ByVal Value As Integer, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim B(Length - 1) As Byte
            Dim BA As New BitArray(BitConverter.GetBytes(Value))
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Select Case Value
                Case Is < 256
                    k = 23
                Case 256 To 65535
                    k = 15
                Case 65536 To 16777215
                    k = 7
                Case Else
                    k = 0
            End Select
            If k > Index Then
                j = k - Index
            Else
                k = Index
            End If
            For i = k To (Index + Length - 1)
                B(j) = Convert.ToByte(BA.Get(BinIntegerMaxLength - i - 1))
                j += 1
            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            j = Nothing
            k = Nothing
            Return r
        End Function
        ''' <summary>
        ''' The Long forms cover bits 62 down to 0 and leave out the sign bit.
        ''' </summary>
        Public Const BinLongMaxLength As Integer = 63

        ''' <summary>
        ''' Follows the same scheme as the Integer form over 63 entries, with k moving by eight per
        ''' byte-size range. A value below 256, negatives included, fills only the last eight
        ''' entries, with bits 7–0.
        ''' </summary>
        Public Function GetBin(ByVal Value As Long) As Byte()
            Dim B(BinLongMaxLength - 1) As Byte
            Dim BA As New BitArray(BitConverter.GetBytes(Value))
            Dim i As Integer
            Dim k As Integer
            Select Case Value
                Case Is < 256
                    k = 55
                Case 256 To 65535
                    k = 47
                Case 65536 To 16777215
                    k = 39
                Case 16777216 To 4294967295
                    k = 31
                Case 4294967296 To 1099511627775
                    k = 23
                Case 1099511627776 To 281474976710655
                    k = 15
                Case 281474976710656 To 72057594037927935
                    k = 7
                Case Else
                    k = 0
            End Select
            For i = k To 62
                B(i) = Convert.ToByte(BA.Get(BinLongMaxLength - i - 1))
            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            k = Nothing
            Return r
        End Function


        ''' <summary>
        ''' Takes a slice of the 63-entry form, with the same k and j handling as the Integer slice.
        ''' </summary>
        Public Function GetBin(ByVal Value As Long, ByVal Index As Integer, ByVal Length As Integer) As Byte()
            Dim B(Length - 1) As Byte
            Dim BA As New BitArray(BitConverter.GetBytes(Value))
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Select Case Value
                Case Is < 256
                    k = 55
                Case 256 To 65535
                    k = 47
                Case 65536 To 16777215
                    k = 39
                Case 16777216 To 4294967295
                    k = 31
                Case 4294967296 To 1099511627775
                    k = 23
                Case 1099511627776 To 281474976710655
                    k = 15
                Case 281474976710656 To 72057594037927935
                    k = 7
                Case Else
                    k = 0
            End Select
            If k > Index Then
                j = k - Index
            Else
                k = Index
            End If
            For i = k To (Index + Length - 1)
                B(j) = Convert.ToByte(BA.Get(BinLongMaxLength - i - 1))
                j += 1
            Next
            Dim r() As Byte = B
            B = Nothing
            BA = Nothing
            i = Nothing
            j = Nothing
            k = Nothing
            Return r
        End Function

        ''' <summary>
        ''' Inverse of GetBool: a True at index i adds 2^i, so True, False, True gives 5. Nothing
        ''' gives 0, and a True at index 8 or higher overflows the Byte and throws
        ''' OverflowException.
        ''' </summary>
        Public Function BoolToByte(ByVal Value() As Boolean) As Byte
            If Value Is Nothing Then Return Nothing
            Dim r As Byte

            For i As Integer = 0 To Value.Length - 1
                If Value(i) Then r += CByte(2 ^ i)
            Next
            Return r
        End Function

        ''' <summary>
        ''' Reads a most-significant-first array: the last entry weighs 1, the one before it 2, and
        ''' so on, so 0,0,0,0,0,1,0,1 gives 5. Only entries equal to 1 count, and any other value is
        ''' skipped. Nothing gives 0, and a 1 nine or more places from the end overflows.
        ''' </summary>
        Public Function BinToByte(ByVal Value() As Byte) As Byte
            If Value Is Nothing Then Return Nothing
            Dim r As Byte
            Dim i As Integer

            For i = 0 To Value.Length - 1
                If Value(Value.Length - i - 1) = 1 Then r += Value(Value.Length - i - 1) * CByte(2 ^ i)
            Next
            Dim V As Byte = r : r = Nothing : i = Nothing
            Return V
        End Function

        ''' <summary>
        ''' Reads like BinToByte but with Integer weights, so the 31-entry output of GetBin(Integer)
        ''' converts back for non-negative values. A 1 at the 32nd place from the end overflows.
        ''' </summary>
        Public Function BinToInteger(ByVal Value() As Byte) As Integer
            If Value Is Nothing Then Return Nothing
            Dim r As Integer
            Dim i As Integer

            For i = 0 To Value.Length - 1
                If Value(Value.Length - i - 1) = 1 Then r += Value(Value.Length - i - 1) * CInt(2 ^ i)
            Next
            Dim V As Integer = r : r = Nothing : i = Nothing
            Return V
        End Function

        ''' <summary>
        ''' Long version of the same reading: with weights up to 2^62, the 63-entry output of
        ''' GetBin(Long) converts back for non-negative values.
        ''' </summary>
        Public Function BinToLong(ByVal Value() As Byte) As Long
            If Value Is Nothing Then Return Nothing
            Dim r As Long
            Dim i As Integer

            For i = 0 To Value.Length - 1
                If Value(Value.Length - i - 1) = 1 Then r += Value(Value.Length - i - 1) * CLng(2 ^ i)
            Next
            Dim V As Long = r : r = Nothing : i = Nothing
            Return V
        End Function

        ''' <summary>
        ''' Appends each entry's decimal text in order using the invariant culture, so
        ''' 0,0,0,0,0,1,0,1 gives "00000101"; Nothing gives Nothing.
        ''' </summary>
        Public Function BinToString(ByVal Value() As Byte) As String

            If Value Is Nothing Then Return Nothing
            Dim r As New Text.StringBuilder

            Dim ci As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            Dim i As Integer
            For i = 0 To Value.Length - 1
                r.Insert(r.Length, Value(i).ToString(ci), 1)
            Next
            Dim V As String = r.ToString : r = Nothing : ci = Nothing : i = Nothing
            Return V

        End Function
    End Module
End Namespace
