' Opens a TIFF file, checks its header, and reads the entries of the first image file directory to
' decide whether the file carries the GeoTIFF pixel scale and tie point tags. Positionne reads the
' file in chunks into B1, and SetProperty decodes each 12-byte entry into PropertyBag as a
' MyProperty, while entries of double type are also read from the file into Props. When both tags
' 33550 and 33922 are present, IsRaster is set and ResX, ResY, BoundsX and BoundsY come from
' GetValue. The stream is closed before the constructor returns normally, whatever the outcome.
Imports System.IO
Namespace Couches.Rasters
    Public Class MyGEOTIFF
        ''' <summary>
        ''' True only when both the scale and the tie point tags were found.
        ''' </summary>
        Friend IsRaster As Boolean = False
        ''' <summary>
        ''' Entry count read from the directory; set to -1 when the count does not lie in the loaded
        ''' chunk, which skips the entry loop.
        ''' </summary>
        Private NbProp As Int16 'Nombre de propriétés du FICHIER
        Private offset As Integer
        ''' <summary>
        ''' Maps the tag number as text to the raw bytes of double-typed entries, which GetValue
        ''' reads.
        ''' </summary>
        Private Props As New Hashtable
        ''' <summary>
        ''' Maps the tag number as text to a MyProperty for every entry decoded.
        ''' </summary>
        Public PropertyBag As New Hashtable
        ''' <summary>
        ''' ResX and ResY are the first two pixel scale doubles; BoundsX and BoundsY are the fourth
        ''' and fifth tie point doubles, which in GeoTIFF are the model X and Y of the tie point.
        ''' Each is 0 when its value is missing.
        ''' </summary>
        Friend ResX, ResY As Double, BoundsX, BoundsY As Double
        ''' <summary>
        ''' B1 holds the last chunk read, Buffer - 1 bytes long. A file offset X is found at index X
        ''' - ChunkStart, where ChunkStart is the file position of the chunk's first byte. In the
        ''' first chunk offset 8 sits at index 8.
        ''' </summary>
        Private Buffer As Integer = 32000
        Private Str As System.IO.Stream
        ''' <summary>
        ''' File position of B1(0), maintained by Positionne.
        ''' </summary>
        Private ChunkStart As Long = 0
        Private B1() As Byte = New Byte((Buffer - 1)) {}
        Public Sub New(ByVal Fichier As String)
            Str = New FileStream(Fichier, FileMode.Open, FileAccess.Read)
            ' The first chunk starts at position 0, so ChunkStart stays 0 and file offsets equal
            ' indexes into B1 until Positionne reads further.
            Str.Read(B1, 0, Buffer - 1)
            If B1.Length > 8 Then
                '4949 2a00 I I * .
                '4d4d 002a M M . *
                'Le fichier doit commencer par 0x4949 2a00 ou 0x4d4d 002a
                If (B1(0) = &H49 And B1(1) = &H49) Or (B1(0) = &H4D And B1(1) = &H4D) Then
                    If B1(2) = &H2A And B1(3) = &H0 Then
                        'Si ok, alors on continue, sinon fichier invalide
                        'On lit le pointeur vers la 1ere IFD
                        offset = BitConverter.ToInt32(B1, 4)
                        ' Loads the chunk holding the directory start before the index is taken
                        ' from ChunkStart; with offset 40000, the first chunk ends at 31999, one
                        ' more chunk is read from 31999, and the count sits at index 8001.
                        Positionne(offset)
                        Dim IndexIFD As Long = CLng(offset) - ChunkStart
                        If offset >= 0 AndAlso IndexIFD >= 0 AndAlso IndexIFD + 2 <= B1.Length Then
                            NbProp = BitConverter.ToInt16(B1, CInt(IndexIFD))
                        Else
                            NbProp = -1
                        End If
                        Props.Clear()
                        Dim i As Integer
                        For i = 0 To NbProp - 1

                            ' Each entry starts 2 bytes past the count and takes 12 bytes, so
                            ' entry i = 3 of a directory at 8 starts at 8 + 2 + 36 = 46. The loop
                            ' stops at the first entry that does not lie wholly in B1.
                            Positionne(offset + 2 + i * 12)
                            Dim IndexProp As Long = CLng(offset) + 2 + CLng(i) * 12 - ChunkStart
                            If IndexProp < 0 OrElse IndexProp + 12 > B1.Length Then Exit For
                            SetProperty(B1, CInt(IndexProp))
                        Next
                        If Props.Contains("33550") And Props.Contains("33922") Then 'modelpixelscale modeltiepoints
                            IsRaster = True

                            'TOUT EST OK !
                            ResX = GetValue(33550, 1)
                            ResY = GetValue(33550, 2)
                            BoundsX = GetValue(33922, 4)
                            BoundsY = GetValue(33922, 5)

                            ' Closing here leaves the constructor early, so the IsRaster = False
                            ' below is skipped.
                            Str.Close()
                            Exit Sub
                        End If
                    End If
                End If
            End If


            Str.Close()
            IsRaster = False
        End Sub
        ''' <summary>
        ''' Reads successive chunks forward until the stream has passed Pos, noting where the last
        ''' chunk began. It never moves back, so a Pos inside or before the current chunk reads
        ''' nothing, and at end of file it stops with B1 and ChunkStart on the last chunk read.
        ''' </summary>
        Private Sub Positionne(ByVal Pos As Integer)
            While (Str.Position < Pos)
                ' Debut is taken before Read moves the position, so ChunkStart becomes the file
                ' offset of B1(0).
                Dim Debut As Long = Str.Position
                If Str.Read(B1, 0, Buffer - 1) <= 0 Then Exit While
                ChunkStart = Debut
            End While
        End Sub
        'Affiche le contenu de PropertyBag (ne pas utiliser)
        Friend Sub AfficheProprietes()
            Dim T As String = ""
            Dim E As DictionaryEntry
            Dim P As MyProperty
            For Each E In PropertyBag
                P = E.Value
                T = CStr(E.Key) & vbNewLine
                T &= P.toString() & vbNewLine & vbNewLine
                MsgBox(T)
            Next

        End Sub
        ''' <summary>
        ''' Decodes one 12-byte IFD entry at Index: code (2 bytes), type (2), count (4), value or
        ''' offset (4), in the machine's byte order. The value or offset is used directly as an
        ''' index into B, except for doubles, which are read from the file at that offset.
        ''' </summary>
        Public Sub SetProperty(ByVal B() As Byte, ByVal Index As Integer)
            'Code,Type,Nb,ValueOrOffset
            Dim Prop As String
            Dim code As UInt16
            Dim type As Int16
            Dim Nb, ValueOroffset As Int32
            ' An entry that would run past the end of B is ignored.
            If Index < 0 OrElse CLng(Index) + 12 > B.Length Then Exit Sub
            code = BitConverter.ToUInt16(B, Index)
            Prop = code.ToString()
            type = BitConverter.ToInt16(B, Index + 2)
            Nb = BitConverter.ToInt32(B, Index + 4)
            ValueOroffset = BitConverter.ToInt32(B, Index + 8)
            Try
                ' Hashtable.Add throws on a repeated tag and the exception is swallowed, so the
                ' first entry with a given tag is the one kept.
                PropertyBag.Add(Prop, New MyProperty(type, Nb, B, ValueOroffset))
            Catch ex As Exception
            End Try

            ' A double never fits in the 4-byte field, so its values are read from the file at
            ' ValueOroffset, and only when all Nb * 8 bytes lie within the file; e.g. three
            ' doubles at 1000 need bytes 1000 to 1023.
            If type = 12 AndAlso Nb >= 0 AndAlso ValueOroffset >= 0 AndAlso CLng(ValueOroffset) + CLng(Nb) * 8 <= Str.Length Then '0xc Double
                Dim t As Byte() = LitOctets(ValueOroffset, Nb * 8)
                Props.Add(Prop, t)
            End If
        End Sub
        ''' <summary>
        ''' Reads up to Nb bytes at Pos and puts the stream back where it was, so the chunk
        ''' positions Positionne relies on stay valid. A short read stops at end of file and leaves
        ''' the remaining bytes zero.
        ''' </summary>
        Private Function LitOctets(ByVal Pos As Long, ByVal Nb As Integer) As Byte()
            Dim T As Byte() = New Byte(Nb - 1) {}
            Dim Courant As Long = Str.Position
            Str.Position = Pos
            Dim Lus As Integer = 0
            While Lus < Nb
                Dim n As Integer = Str.Read(T, Lus, Nb - Lus)
                If n <= 0 Then Exit While
                Lus += n
            End While
            Str.Position = Courant
            Return T
        End Function
        ''' <summary>
        ''' Returns the Nb-th double of a tag, e.g. Nb = 2 reads bytes 8 to 15; returns 0 when the
        ''' tag or that many bytes are missing.
        ''' </summary>
        Friend Function [GetValue](ByVal PropID As Integer, ByVal Nb As Integer) As Double
            Dim P As Byte()
            'Nb commence à 1
            If Props.Contains(CStr(PropID)) Then
                P = CType(Props(CStr(PropID)), Byte())
                If P.Length >= Nb * 8 Then
                    Dim D As Double = BitConverter.ToDouble(P, (Nb - 1) * 8)
                    Return D
                End If
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Values of one directory entry, copied out of B and turned into strings according to the
        ''' type code.
        ''' </summary>
        Public Class MyProperty
            Private B() As Byte
            Private B2() As Byte
            Public T As Int16
            Public Nb As Int32
            Private Offset As Int32
            Private IsDefined As Boolean = False
            Private Valeurs() As Object
            Public Sub New(ByVal T As Int16, ByVal Nb As Int32, ByVal B() As Byte, ByVal offset As Integer)
                ' The raw bytes are copied first, so SplitValues can tell from IsDefined whether
                ' the copy succeeded.
                Me.B = B : Me.T = T : Me.Nb = Nb : Me.Offset = offset
                SetVecteurBytes()
                SplitValues()
            End Sub
            ''' <summary>
            ''' Bytes per value for TIFF type codes 1 to 12; type 7 and any unknown code give 0,
            ''' which skips the byte copy.
            ''' </summary>
            Private Function GetNbBytesType() As Int16
                Select Case T
                    Case 1
                        Return 1
                    Case 2
                        Return 1
                    Case 3
                        Return 2
                    Case 4
                        Return 4
                    Case 5
                        Return 8
                    Case 6
                        Return 1
                    Case 7
                        Return 0
                    Case 8
                        Return 2
                    Case 9
                        Return 4
                    Case 10
                        Return 8
                    Case 11
                        Return 4
                    Case 12
                        Return 8
                End Select
            End Function
            Private Sub SetVecteurBytes()
                Dim NbB As Int16 = GetNbBytesType()
                ' The copy happens only when Nb values of this size from Offset lie inside B; e.g.
                ' type 3 with Nb = 4 at offset 100 needs B indexes 100 to 107.
                If NbB > 0 AndAlso Nb >= 0 AndAlso Offset >= 0 AndAlso CLng(Offset) + CLng(Nb) * NbB <= B.Length Then
                    B2 = New Byte(Nb * NbB - 1) {}
                    Dim i As Integer
                    For i = 0 To Nb * NbB - 1
                        B2(i) = B(Offset + i)
                    Next
                    IsDefined = True
                End If
            End Sub
            Private Sub SplitValues()
                Dim NbB As Int16 = GetNbBytesType()
                ' Gives no values when Nb is out of range or a sized type could not be copied;
                ' types of size 0 fall through with Nb empty slots.
                If Nb < 0 OrElse Nb > B.Length OrElse (NbB > 0 AndAlso Not IsDefined) Then
                    Valeurs = New Object() {}
                    Exit Sub
                End If
                ReDim Valeurs(Nb - 1)
                Select Case T
                    Case 1 'BYTE
                        Dim i As Integer
                        For i = 1 To Nb
                            Valeurs(i - 1) = B2(i - 1).ToString
                        Next
                    Case 2 'SHORT8
                        ' Type 2 keeps a single entry: the Nb bytes as hyphen-separated hex pairs
                        ' such as "0A-FF".
                        ReDim Valeurs(0)
                        Dim ss As String = System.BitConverter.ToString(B2, 0, Nb)
                        Valeurs(0) = ss
                    Case 3 'SHORT16
                        Dim i As Integer
                        Dim s As String
                        For i = 1 To Nb
                            s = System.BitConverter.ToUInt16(B2, (i - 1) * NbB).ToString()
                            Valeurs(i - 1) = s
                        Next
                    Case 4 'SHORT32
                        Dim i As Integer
                        Dim l As String
                        For i = 1 To Nb
                            l = System.BitConverter.ToInt32(B2, (i - 1) * NbB).ToString()
                            Valeurs(i - 1) = l
                        Next
                    Case 5 'SHORT64
                        Dim i As Integer
                        Dim numerateur As String, denominateur As String
                        For i = 1 To Nb
                            ' Only the first 32-bit half of each 8-byte pair is stored as the
                            ' value.
                            numerateur = System.BitConverter.ToInt32(B2, (i - 1) * NbB).ToString()
                            denominateur = System.BitConverter.ToInt32(B2, (i - 1) * NbB + 4).ToString()
                            Valeurs(i - 1) = numerateur
                        Next
                    Case 6 'LONGS8
                        Dim i As Integer
                        Dim o As Byte
                        For i = 1 To Nb
                            o = B2(i - 1)
                            Valeurs(i - 1) = o.ToString()
                        Next
                    ' The slots for this type stay Nothing.
                    Case 7 'UNDEFINED
                        'cannot be interpreted, depends on the field (DATATYPE)
                    Case 8 'LONGS16
                        Dim i As Integer
                        Dim j As String
                        For i = 1 To Nb
                            j = System.BitConverter.ToInt16(B2, (i - 1) * NbB).ToString()
                            Valeurs(i - 1) = j
                        Next
                    Case 9 'LONGS32
                        Dim i As Integer
                        Dim j As String
                        For i = 1 To Nb
                            j = System.BitConverter.ToInt32(B2, (i - 1) * NbB).ToString()
                            Valeurs(i - 1) = j
                        Next
                    Case 10 'LONGS64
                        Dim i As Integer
                        Dim j As String, k As String
                        For i = 1 To Nb
                            ' As with type 5, only the first 32-bit half of each 8-byte pair is
                            ' stored.
                            k = System.BitConverter.ToInt32(B2, (i - 1) * NbB).ToString()

                            j = System.BitConverter.ToInt32(B2, (i - 1) * NbB + 4).ToString()

                            Valeurs((i - 1)) = k
                        Next
                    Case 11 'FLOAT
                        Dim i As Integer
                        Dim j As String
                        For i = 1 To Nb
                            j = System.BitConverter.ToSingle(B2, (i - 1) * NbB).ToString()
                            Valeurs(i - 1) = j
                        Next
                    Case 12 'DOUBLE
                        Dim i As Integer
                        Dim j As String
                        For i = 1 To Nb
                            j = System.BitConverter.ToDouble(B2, (i - 1) * NbB).ToString()
                            Valeurs(i - 1) = j
                        Next
                End Select
            End Sub
            ''' <summary>
            ''' Zero-based; an index at or past the end returns 0 instead of failing.
            ''' </summary>
            Public Function GetValue(ByVal N As Int16) As Object
                If N < Valeurs.Length Then
                    Return Valeurs(N)
                End If
                Return 0
            End Function
            ''' <summary>
            ''' One line per value, numbered from 1, e.g. "1 : 300"; a value that fails to convert
            ''' leaves its line out.
            ''' </summary>
            Public Function toString() As String
                Dim T As String = ""
                Dim i As Integer
                For i = 1 To Nb
                    Try
                        T &= i.ToString & " : " & CType(GetValue(i - 1), String) & vbNewLine

                    Catch ex As Exception

                    End Try
                Next
                Return T
            End Function
        End Class
    End Class
End Namespace
