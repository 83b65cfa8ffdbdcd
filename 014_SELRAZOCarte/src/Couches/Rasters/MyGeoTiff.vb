' Reads the header and first directory of a TIFF file to learn whether it carries the two geo
' tags, and if so fills ResX, ResY, BoundsX and BoundsY. The constructor does all the work and
' closes the file before returning. It checks the byte-order mark and the value 42, jumps to the
' first directory and feeds each 12-byte entry to SetProperty. SetProperty decodes each entry into
' a MyProperty in PropertyBag and, for DOUBLE entries, copies the raw bytes into Props. GetValue
' later reads doubles from Props alone.
Namespace Couches.Rasters
Public Class MyGEOTIFF

    ''' <summary>
    ''' True only when tags 33550 and 33922 were both stored as DOUBLE arrays in Props.
    ''' </summary>
    Friend IsRaster As Boolean = False
    Private NbProp As Int16
    Private offset As Integer
    ''' <summary>
    ''' Raw bytes of each DOUBLE entry, keyed by tag number as text.
    ''' </summary>
    Private Props As New Hashtable
    ''' <summary>
    ''' Every decoded entry as a MyProperty, keyed by tag number as text.
    ''' </summary>
    Public PropertyBag As New Hashtable

    Friend ResX As Double
    Friend ResY As Double
    Friend BoundsX As Double
    Friend BoundsY As Double

    Private Buffer As Integer = 32000
    Private Str As IO.Stream
    Private B1 As Byte() = New Byte(31999) {}
    ''' <summary>
    ''' File position of B1's first byte: an absolute offset o is found in the buffer at o -
    ''' BufStart.
    ''' </summary>
    Private BufStart As Long = 0


    ''' <summary>
    ''' One directory entry decoded: type T and count Nb, with the values copied from B starting at
    ''' Offset and then turned into strings in Valeurs.
    ''' </summary>
    Public Class MyProperty

        Private B As Byte()
        Private B2 As Byte()
        Public T As Int16
        Public Nb As Integer
        Private Offset As Integer
        Private IsDefined As Boolean = False
        Private Valeurs As Object()

        Public Sub New(ByVal T As Int16, ByVal Nb As Integer, ByVal B As Byte(), ByVal offset As Integer)
            Me.B = B
            Me.T = T
            Me.Nb = Nb
            Me.Offset = offset
            SetVecteurBytes()
            SplitValues()
        End Sub

        ''' <summary>
        ''' Bytes per value for the TIFF field type. UNDEFINED and any unlisted type give 0, which
        ''' leaves the entry without copied bytes or parsed values.
        ''' </summary>
        Private Function GetNbBytesType() As Int16
            Select Case T
                Case 1 : Return 1           'BYTE
                Case 2 : Return 1           'TEXTE
                Case 3 : Return 2           'SHORT 2
                Case 4 : Return 4           'LONG 4
                Case 5 : Return 8           'RATIONAL 8
                Case 6 : Return 1           'SBYTE
                Case 7 : Return 0           'UNDEFINED
                Case 8 : Return 2           'SSHORT 2
                Case 9 : Return 4           'SLONG 4
                Case 10 : Return 8          'SRATIONAL 8
                Case 11 : Return 4          'FLOAT 4
                Case 12 : Return 8          'DOUBLE 8
            End Select
        End Function


        Private Sub SetVecteurBytes()
            Dim NB2 As Int16 = GetNbBytesType()
            If Nb < 0 Then Throw New ArgumentOutOfRangeException("Nb")
            If NB2 > 0 Then
                ' Rejects a value block that runs past B; CLng keeps the bound from overflowing
                ' Integer. Three SHORTs at offset 10 need bytes 10 to 15, so B must hold at least
                ' 16.
                If Offset < 0 OrElse CLng(Offset) + CLng(Nb) * NB2 > B.Length Then
                    Throw New ArgumentOutOfRangeException("Offset")
                End If
                ReDim B2(0 To Nb * NB2 - 1)
                For i = 0 To Nb * NB2 - 1
                    B2(i) = B(Offset + i)
                Next
                IsDefined = True
            End If
        End Sub

        Private Sub SplitValues()

            Dim NB2 As Int16 = GetNbBytesType()

            ' One slot per value. TEXT replaces this with a single string, and types with no byte
            ' size leave the slots as Nothing.
            ReDim Valeurs(0 To Nb - 1)

            Select Case T
                Case 1 : For i = 1 To Nb : Valeurs(i - 1) = B2(i - 1).ToString : Next
                Case 2 : ReDim Valeurs(0)
                    ' Text is read as ASCII with trailing NUL terminators removed.
                    Dim N As String = System.Text.Encoding.ASCII.GetString(B2, 0, Nb).TrimEnd(ChrW(0))
                    Valeurs(0) = N
                Case 3
                    For i As Integer = 1 To Nb
                        Dim V As String = BitConverter.ToUInt16(B2, (i - 1) * NB2).ToString
                        Valeurs(i - 1) = V
                    Next
                Case 4
                    For i As Integer = 1 To Nb
                        Dim V As String = BitConverter.ToInt32(B2, (i - 1) * NB2).ToString
                        Valeurs(i - 1) = V
                    Next
                Case 5
                    Dim V As String
                    For i As Integer = 1 To Nb
                        ' A RATIONAL is two 4-byte integers, numerator then denominator: 72 and 1
                        ' give '72', and 1 and 3 give about 0.333.
                        Dim O1 As String = BitConverter.ToInt32(B2, (i - 1) * NB2).ToString
                        Dim O2 As String = BitConverter.ToInt32(B2, (i - 1) * NB2 + 4).ToString
                        V = (CDbl(O1) / CDbl(O2)).ToString
                        Valeurs(i - 1) = V
                    Next
                Case 6
                    For i As Integer = 1 To Nb
                        Dim V As Byte = B2(i - 1)
                        Valeurs(i - 1) = V.ToString
                    Next
                Case 7
                Case 8
                    For i As Integer = 1 To Nb
                        Dim V As String = BitConverter.ToInt16(B2, (i - 1) * NB2).ToString
                        Valeurs(i - 1) = V
                    Next
                Case 9
                    For i As Integer = 1 To Nb
                        Dim V As String = BitConverter.ToInt32(B2, (i - 1) * NB2).ToString
                        Valeurs(i - 1) = V
                    Next
                Case 10
                    Dim V As String
                    For i As Integer = 1 To Nb
                        Dim O1 As String = BitConverter.ToInt32(B2, (i - 1) * NB2).ToString
                        Dim O2 As String = BitConverter.ToInt32(B2, (i - 1) * NB2 + 4).ToString
                        V = (CDbl(O1) / CDbl(O2)).ToString
                        Valeurs(i - 1) = V
                    Next
                Case 11
                    For i As Integer = 1 To Nb
                        Dim V As String = BitConverter.ToSingle(B2, (i - 1) * NB2).ToString
                        Valeurs(i - 1) = V
                    Next
                Case 12
                    For i As Integer = 1 To Nb
                        Dim V As String = BitConverter.ToDouble(B2, (i - 1) * NB2).ToString
                        Valeurs(i - 1) = V
                    Next

            End Select

        End Sub

        Public Function GetValue(ByVal N As Short) As Object
            ' An index past the parsed values returns 0 instead of raising.
            If N < Valeurs.Length Then
                Return Valeurs(N)
            End If
            Return 0
        End Function

        Public Function toString() As String
            Dim CH As String = ""
            For i As Integer = 1 To Nb
                Try
                    ' Lines are numbered from 1, as '1 : value'.
                    CH &= i.ToString & " : " & CStr(GetValue(i - 1)) & vbCrLf
                Catch ex As Exception
                End Try
            Next
            Return CH
        End Function

    End Class


    Public Sub New(ByVal Fichier As String)
        ' The file is opened read-only and closed in Finally, so everything needed later must be
        ' copied out during construction.
        Str = New IO.FileStream(Fichier, IO.FileMode.Open, IO.FileAccess.Read)
        Try
        ' The first load covers bytes 0 to 31998, with BufStart still 0.
        Str.Read(B1, 0, 31999)
        If B1.Length > 8 Then
            ' A TIFF starts with 'II' or 'MM' followed by the value 42; anything else is treated
            ' as not a raster.
            If ((B1(0) = Asc("I") And B1(1) = Asc("I")) Or (B1(0) = Asc("M") And B1(1) = Asc("M"))) AndAlso (B1(2) = 42 And B1(3) = 0) Then
                ' Bytes 4 to 7 give the file position of the first directory.
                offset = BitConverter.ToInt32(B1, 4)
                Positionne(offset)
                ' The directory begins with a 2-byte entry count followed by 12-byte entries: with
                ' the directory at 8, entry 2 starts at 8 + 2 + 24 = 34.
                Me.NbProp = BitConverter.ToInt16(B1, CInt(offset - BufStart))
                Props.Clear()
                For i = 0 To NbProp - 1
                    Positionne(offset + 2 + (i * 12))
                    SetProperty(B1, CInt(offset + 2 + (i * 12) - BufStart))
                Next
                ' ResX and ResY come from the first two doubles of one tag, and BoundsX and
                ' BoundsY from the fourth and fifth of the other.
                If Props.Contains("33550") And Props.Contains("33922") Then
                    Me.IsRaster = True
                    Me.ResX = GetValue(33550, 1)
                    Me.ResY = GetValue(33550, 2)
                    Me.BoundsX = GetValue(33922, 4)
                    Me.BoundsY = GetValue(33922, 5)
                Else
                    Me.IsRaster = False
                End If
            Else
                Me.IsRaster = False
            End If
        Else
            Me.IsRaster = False
        End If

        Finally
            Str.Close()
        End Try

    End Sub

    Private Sub Positionne(ByVal Pos As Integer)
        ' Only moves forward: it loads successive 31999-byte chunks until the stream passes Pos or
        ' the file ends, recording where the last chunk started. For Pos 40000 the stream is at
        ' 31999 after the first read, so one more read sets BufStart to 31999 and the target sits
        ' at buffer index 8001.
        Do While (Str.Position < Pos)
            Dim Debut As Long = Str.Position
            If Str.Read(B1, 0, 31999) <= 0 Then Exit Do
            BufStart = Debut
        Loop
    End Sub


    'Debug affiche toutes les proprietes
    Friend Sub AfficheProprietes()
        Dim CH As String = ""
        Dim kvp As DictionaryEntry
        ' Shows one message box per entry; CH is reset on each pass.
        For Each kvp In Me.PropertyBag
            Dim P As MyProperty = kvp.Value
            CH = CStr(kvp.Key) & vbCrLf
            CH &= P.toString & vbCrLf & vbCrLf
            MsgBox(CH)
        Next
    End Sub


    Public Sub SetProperty(ByVal B() As Byte, ByVal Index As Integer)

        ' Entry layout: tag number, field type, value count, and a 4-byte field holding either the
        ' values themselves or their offset.
        Dim iD As UInt16 = BitConverter.ToUInt16(B, Index)
        Dim T As Int16 = BitConverter.ToInt16(B, Index + 2)         '2 Bytes
        Dim Nb As Integer = BitConverter.ToInt32(B, Index + 4)      '4 Bytes
        Dim Offset As Integer = BitConverter.ToInt32(B, Index + 8)  '4 Bytes

        Dim ValOffset As Integer = Offset
        ' Values that fit in 4 bytes sit in the entry itself, so their start moves to Index + 8
        ' within B: up to four one-byte values, two shorts, or one long or float. DOUBLE and
        ' RATIONAL always use the offset.
        Select Case T
            Case 1, 2, 6, 7 : If Nb <= 4 Then ValOffset = Index + 8
            Case 3, 8 : If Nb <= 2 Then ValOffset = Index + 8
            Case 4, 9, 11 : If Nb <= 1 Then ValOffset = Index + 8
        End Select

        ' An entry whose MyProperty fails to build, such as one whose values lie beyond B, or one
        ' with a repeated tag number, is skipped silently.
        Try
            PropertyBag.Add(iD.ToString, New MyProperty(T, Nb, B, ValOffset))
        Catch ex As Exception
        End Try

        ' DOUBLE values are read straight from the file at their absolute offset, and the stream
        ' position is restored afterwards so buffered reading can resume.
        If T = 12 Then
            If Nb < 0 OrElse Offset < 0 OrElse CLng(Offset) + CLng(Nb) * 8 > Str.Length Then
                Throw New ArgumentOutOfRangeException("Offset")
            End If
            Dim B2(0 To Nb * 8 - 1) As Byte
            Dim Courant As Long = Str.Position
            Str.Position = Offset
            Str.Read(B2, 0, Nb * 8)
            Str.Position = Courant
            Props.Add(iD.ToString, B2)
        End If


    End Sub

    ''' <summary>
    ''' Nb is 1-based: Nb 4 needs at least 32 bytes and reads the double at bytes 24 to 31. A
    ''' missing tag or a short array returns 0.
    ''' </summary>
    Friend Function GetValue(ByVal PropID As Integer, ByVal Nb As Integer) As Double
        If Props.Contains(CStr(PropID)) Then
            Dim B As Byte() = Props.Item(CStr(PropID))
            If B.Length >= (Nb * 8) Then
                Dim V As Double = BitConverter.ToDouble(B, (Nb - 1) * 8)
                Return V
            End If
        End If
        Return 0
    End Function

End Class
End Namespace
