' Converts between integers and arrays of bit entries, where each Byte entry holds 0 or 1. Each
' GetBin overload loads the value's bytes into a BitArray, whose index 0 is the low bit of the
' first byte. The fixed-width overloads read that array from the top index down, so the most
' significant bit comes first, and the Index/Length overloads return a slice of the same sequence.
' BinToByte, BinToInteger and BinToLong weigh an array from its last entry, so they undo the
' MSB-first overloads, while BoolToByte undoes GetBool.
Imports System
Imports System.Text
Imports System.Collections
Imports Microsoft.VisualBasic
Imports System.Globalization

Namespace Formats.MSH
''' <summary>
''' Définit des outils de convertion de variables.
''' </summary>
Public Module MyConvert

  ''' <summary>
  ''' Définit le nombre de bit d'un system binaire
  ''' </summary>
  Public Const BinByteMaxLength As Integer = 8
  ''' <summary>
  ''' Bit counts for GetBin(Integer) and GetBin(Long): 31 and 63 entries cover bits 30 to 0 and 62
  ''' to 0, leaving out the top (sign) bit.
  ''' </summary>
  Public Const BinIntegerMaxLength As Integer = 31
  Public Const BinLongMaxLength As Integer = 63

  ''' <summary>
  ''' Returns the eight bits least significant first, so 5 gives True, False, True and then five
  ''' False. Widening to Short hands BitArray two bytes, and only the first eight bits are read.
  ''' </summary>
  Public Function GetBool(ByVal Value As Byte) As Boolean()
    Dim b(7) As Boolean
    Dim c As New BitArray(BitConverter.GetBytes(CShort(Value)))
    Dim l As Int16
    For l = 0 To 7
      b(l) = c.[Get](l)
    Next l
    Return b
  End Function

  ''' <summary>
  ''' Slot i holds BitArray bit 7 - i, so the bits come most significant first: 5 gives
  ''' 0,0,0,0,0,1,0,1, which BinToByte turns back into 5.
  ''' </summary>
  Public Function GetBin(ByVal Value As Byte) As Byte()
    Dim b(7) As Byte
    Dim c As New BitArray(BitConverter.GetBytes(CShort(Value)))
    Dim i As Integer
    For i = 0 To 7
      b(i) = Convert.ToByte(c.[Get](8 - i - 1))
    Next i
    GetBin = b
    b = Nothing : c = Nothing : i = 0

  End Function

  ''' <summary>
  ''' Takes Length entries from position Index of that MSB-first layout, so Value 5, Index 5, Length
  ''' 3 gives 1,0,1. Index + Length must stay within 8, because a negative BitArray index throws.
  ''' </summary>
  Public Function GetBin(ByVal Value As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
    Dim b(Length - 1) As Byte
    Dim c As New BitArray(BitConverter.GetBytes(CShort(Value)))
    Dim i As Integer, k As Integer
    For i = Index To Index + Length - 1
      b(k) = Convert.ToByte(c.[Get](8 - i - 1))
      k += 1
    Next i
    GetBin = b
    b = Nothing : c = Nothing : i = 0 : k = 0
  End Function

  ''' <summary>
  ''' Keeps BitArray order: byte by byte, low bit first. So {1, 128} gives 1, then fourteen 0, then
  ''' 1, with 8 entries per input byte.
  ''' </summary>
  Public Function GetBin(ByVal Value() As Byte) As Byte()
    Dim b As New BitArray(Value)
    Dim c(b.Length - 1) As Byte
    Dim i As Integer
    For i = 0 To b.Length - 1
      c(i) = Convert.ToByte(b.[Get](i))
    Next i
    GetBin = c
    b = Nothing : c = Nothing : i = 0
  End Function

  ''' <summary>
  ''' Index counts from bit 0 of Value(0) in that low-bit-first stream, and Index + Length must not
  ''' exceed 8 times the array length.
  ''' </summary>
  Public Function GetBin(ByVal Value() As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
    Dim b As New BitArray(Value)
    Dim c(Length - 1) As Byte
    Dim i As Integer, k As Integer
    For i = Index To Index + Length - 1
      c(k) = Convert.ToByte(b.[Get](i))
      k += 1
    Next i
    GetBin = c
    b = Nothing : c = Nothing : i = 0 : k = 0
  End Function

  ''' <summary>
  ''' Byte_1 is the high byte: it is stored second, so BitArray index 15 is its top bit, and reading
  ''' from 15 down turns Byte_1 = 1, Byte_2 = 2 into 0000000100000010.
  ''' </summary>
  Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte) As Byte()
    Dim c(1) As Byte
    c(0) = Byte_2 : c(1) = Byte_1
    Dim t() As Byte = c
    Dim b As New BitArray(t)
    Dim l(15) As Byte
    Dim i As Integer
    For i = 0 To b.Length - 1
      l(i) = Convert.ToByte(b.[Get](16 - i - 1))
    Next i
    GetBin = l
    c = Nothing : l = Nothing : b = Nothing : i = 0
  End Function

  ''' <summary>
  ''' Slice of the 16-bit MSB-first layout, where Index + Length must not exceed 16.
  ''' </summary>
  Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
    Dim c(1) As Byte
    c(0) = Byte_2 : c(1) = Byte_1
    Dim t() As Byte = c
    Dim b As New BitArray(t)
    Dim l(Length - 1) As Byte
    Dim i As Integer, k As Integer
    For i = Index To Index + Length - 1
      l(k) = Convert.ToByte(b.[Get](16 - i - 1))
      k += 1
    Next i
    GetBin = l
    c = Nothing : l = Nothing : b = Nothing : i = 0 : k = 0
  End Function


  ''' <summary>
  ''' 24-bit form with Byte_1 highest and Byte_3 lowest.
  ''' </summary>
  Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte) As Byte()
    Dim c(2) As Byte
    c(0) = Byte_3 : c(1) = Byte_2 : c(2) = Byte_1
    Dim t() As Byte = c
    Dim b As New BitArray(t)
    Dim l(23) As Byte
    Dim i As Integer
    For i = 0 To b.Length - 1
      l(i) = Convert.ToByte(b.[Get](24 - i - 1))
    Next i
    GetBin = l
    c = Nothing : l = Nothing : b = Nothing : i = 0
  End Function

  ''' <summary>
  ''' Index + Length must not exceed 24.
  ''' </summary>
  Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
    Dim c(2) As Byte
    c(0) = Byte_3 : c(1) = Byte_2 : c(2) = Byte_1
    Dim t() As Byte = c
    Dim b As New BitArray(t)
    Dim l(Length - 1) As Byte
    Dim i As Integer, k As Integer
    For i = Index To Index + Length - 1
      l(k) = Convert.ToByte(b.[Get](24 - i - 1))
      k += 1
    Next i
    GetBin = l
    c = Nothing : l = Nothing : b = Nothing : i = 0 : k = 0
  End Function

  ''' <summary>
  ''' 32-bit form with Byte_1 highest; unlike GetBin(Integer), it keeps all 32 bits.
  ''' </summary>
  Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte, ByVal Byte_4 As Byte) As Byte()
    Dim c(3) As Byte
    c(0) = Byte_4 : c(1) = Byte_3 : c(2) = Byte_2 : c(3) = Byte_1
    Dim t() As Byte = c
    Dim b As New BitArray(t)
    Dim l(31) As Byte
    Dim i As Integer
    For i = 0 To b.Length - 1
      l(i) = Convert.ToByte(b.[Get](32 - i - 1))
    Next i
    GetBin = l
    c = Nothing : l = Nothing : b = Nothing : i = 0
  End Function

  ''' <summary>
  ''' Index + Length must not exceed 32.
  ''' </summary>
  Public Function GetBin(ByVal Byte_1 As Byte, ByVal Byte_2 As Byte, ByVal Byte_3 As Byte, ByVal Byte_4 As Byte, ByVal Index As Integer, ByVal Length As Integer) As Byte()
    Dim c(3) As Byte
    c(0) = Byte_4 : c(1) = Byte_3 : c(2) = Byte_2 : c(3) = Byte_1
    Dim t() As Byte = c
    Dim b As New BitArray(t)
    Dim l(Length - 1) As Byte
    Dim i As Integer, k As Integer
    For i = Index To Index + Length - 1
      l(k) = Convert.ToByte(b.[Get](32 - i - 1))
      k += 1
    Next i
    GetBin = l
    c = Nothing : l = Nothing : b = Nothing : i = 0 : k = 0
  End Function

  ''' <summary>
  ''' Slot l holds bit 30 - l, giving 31 entries without the sign bit.
  ''' </summary>
  Public Function GetBin(ByVal Value As Integer) As Byte()
    Dim b(BinIntegerMaxLength - 1) As Byte
    Dim c As New BitArray(BitConverter.GetBytes(Value))
    Dim l As Integer
    Dim _Min As Integer
    ' New arrays start as zeros, so only the low slots are filled. A value below 256 fills slots
    ' 23 to 30, and 5 sets slots 28 and 30. Negative values also match this first case, so only
    ' their low 8 bits are written.
    Select Case Value
      Case Is < 256
        _Min = BinIntegerMaxLength - 8
      Case Is < 65536
        _Min = BinIntegerMaxLength - 2 * 8
      Case Is < 16777216
        _Min = BinIntegerMaxLength - 3 * 8
      Case Else
        _Min = 0
    End Select
    For l = _Min To BinIntegerMaxLength - 1
      b(l) = Convert.ToByte(c.[Get](BinIntegerMaxLength - l - 1))
    Next l
    GetBin = b
    b = Nothing : c = Nothing : l = 0 : _Min = 0
  End Function

  ''' <summary>
  ''' Slice of the 31-entry Integer layout, where Index + Length must not exceed 31.
  ''' </summary>
  Public Function GetBin(ByVal Value As Integer, ByVal Index As Integer, ByVal Length As Integer) As Byte()
    Dim b(Length - 1) As Byte
    Dim c As New BitArray(BitConverter.GetBytes(Value))
    Dim l As Integer, k As Integer
    Dim _Min As Integer
    Select Case Value
      Case Is < 256
        _Min = BinIntegerMaxLength - 8
      Case Is < 65536
        _Min = BinIntegerMaxLength - 2 * 8
      Case Is < 16777216
        _Min = BinIntegerMaxLength - 3 * 8
      Case Else
        _Min = 0
    End Select
    ' When the known-zero prefix ends after Index, writing starts that far into the output and
    ' earlier slots stay 0. For example, Value 5, Index 20, Length 11 gives k = 3, and bits 2 and
    ' 0 land in slots 8 and 10.
    If _Min > Index Then
      k = _Min - Index
    Else
      _Min = Index
    End If
    For l = _Min To Index + Length - 1
      b(k) = Convert.ToByte(c.[Get](BinIntegerMaxLength - l - 1))
      k += 1
    Next l
    GetBin = b
    b = Nothing : c = Nothing : l = 0 : k = 0 : _Min = 0
  End Function

  ''' <summary>
  ''' Slot l holds bit 62 - l, giving 63 entries for a Long.
  ''' </summary>
  Public Function GetBin(ByVal Value As Long) As Byte()
    Dim b(BinLongMaxLength - 1) As Byte
    Dim c As New BitArray(BitConverter.GetBytes(Value))
    Dim l As Integer
    Dim _Min As Integer
    ' Uses one threshold per byte: values from 2^56 up fill every slot, and negative values match
    ' the first case.
    Select Case Value
      Case Is < 256
        _Min = BinLongMaxLength - 8
      Case Is < 65536
        _Min = BinLongMaxLength - 2 * 8
      Case Is < 16777216
        _Min = BinLongMaxLength - 3 * 8
      Case Is < 4294967296L
        _Min = BinLongMaxLength - 4 * 8
      Case Is < 1099511627776L
        _Min = BinLongMaxLength - 5 * 8
      Case Is < 281474976710656L
        _Min = BinLongMaxLength - 6 * 8
      Case Is < 72057594037927936L
        _Min = BinLongMaxLength - 7 * 8
      Case Else
        _Min = 0
    End Select
    For l = _Min To BinLongMaxLength - 1
      b(l) = Convert.ToByte(c.[Get](BinLongMaxLength - l - 1))
    Next l
    GetBin = b
    b = Nothing : c = Nothing : l = 0 : _Min = 0
  End Function

  ''' <summary>
  ''' Index + Length must not exceed 63.
  ''' </summary>
  Public Function GetBin(ByVal Value As Long, ByVal Index As Integer, ByVal Length As Integer) As Byte()
    Dim b(Length - 1) As Byte
    Dim c As New BitArray(BitConverter.GetBytes(Value))
    Dim l As Integer, k As Integer
    Dim _Min As Integer
    Select Case Value
      Case Is < 256
        _Min = BinLongMaxLength - 8
      Case Is < 65536
        _Min = BinLongMaxLength - 2 * 8
      Case Is < 16777216
        _Min = BinLongMaxLength - 3 * 8
      Case Is < 4294967296L
        _Min = BinLongMaxLength - 4 * 8
      Case Is < 1099511627776L
        _Min = BinLongMaxLength - 5 * 8
      Case Is < 281474976710656L
        _Min = BinLongMaxLength - 6 * 8
      Case Is < 72057594037927936L
        _Min = BinLongMaxLength - 7 * 8
      Case Else
        _Min = 0
    End Select
    If _Min > Index Then
      k = _Min - Index
    Else
      _Min = Index
    End If
    For l = _Min To Index + Length - 1
      b(k) = Convert.ToByte(c.[Get](BinLongMaxLength - l - 1))
      k += 1
    Next l
    GetBin = b
    b = Nothing : c = Nothing : l = 0 : k = 0 : _Min = 0
  End Function


  ''' <summary>
  ''' Entry i adds 2^i, so True, False, True gives 5. The sum must stay within 0 to 255 or the Byte
  ''' addition overflows, and Nothing yields 0, the Byte default.
  ''' </summary>
  Public Function BoolToByte(ByVal Value() As Boolean) As Byte
    Dim i As Integer
    If Value IsNot Nothing Then
      For i = 0 To Value.Length - 1
        If Value(i) Then BoolToByte += CByte(2 ^ i)
      Next
      Return BoolToByte
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' The last entry weighs 1 and each step toward the front doubles the weight, so {1, 0, 1} gives
  ''' 5. Only entries equal to 1 count.
  ''' </summary>
  Public Function BinToByte(ByVal Value() As Byte) As Byte
    If Value IsNot Nothing Then
      Dim i As Integer
      Dim s As Byte
      For i = 0 To Value.Length - 1
        If Value(Value.Length - i - 1) = 1 Then s += Value(Value.Length - i - 1) * CByte(2 ^ i)
      Next
      BinToByte = s
      s = Nothing : i = 0
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' The 31-entry arrays from GetBin(Integer) come back as their value, while a 32nd entry would
  ''' need 2^31, which CInt cannot hold.
  ''' </summary>
  Public Function BinToInteger(ByVal Value() As Byte) As Integer
    If Value IsNot Nothing Then
      Dim i As Integer, s As Integer
      For i = 0 To Value.Length - 1
        If Value(Value.Length - i - 1) = 1 Then s += Value(Value.Length - i - 1) * CInt(2 ^ i)
      Next
      BinToInteger = s
      s = Nothing : i = 0
    Else
      Return Nothing
    End If
  End Function

  Public Function BinToLong(ByVal Value() As Byte) As Long
    If Value IsNot Nothing Then
      Dim i As Integer, s As Long
      For i = 0 To Value.Length - 1
        ' 2^i is a Double, which is exact for every power up to the 63 entries of GetBin(Long).
        If Value(Value.Length - i - 1) = 1 Then s += CLng(CULng(Value(Value.Length - i - 1))) * CLng(2 ^ i)
      Next
      BinToLong = s
      s = Nothing : i = 0
    Else
      Return Nothing
    End If
  End Function

  ''' <summary>
  ''' Appends each entry's invariant-culture digits in order, so {0, 1, 1} gives "011"; Nothing
  ''' returns Nothing.
  ''' </summary>
  Public Function BinToString(ByVal Value() As Byte) As String
    If Value IsNot Nothing Then
      Dim s As New StringBuilder
      Dim i As Integer
      Dim Culture As CultureInfo = CultureInfo.InvariantCulture
      For i = 0 To Value.Length - 1
        s.Insert(s.Length, Value(i).ToString(Culture), 1)
      Next i
      BinToString = s.ToString
      s = Nothing : Culture = Nothing : i = 0
    Else
      Return Nothing
    End If
  End Function


End Module
End Namespace
