' Converts symbol drawings between a flat binary file layout and a MySymbole made of shape items.
' Reading goes Lance, then GetFileInfo for a path, then Ouvre, then TraiteBytes. TraiteBytes loads
' the whole file into the shared buffer B and walks it record by record, dispatching on a 4-byte
' shape tag to one Get* method per shape. Each Get* method adds the item it built to Symbol and
' returns the offset just past its record, also kept in the shared Index field. Writing goes
' through SaveSymbol, which emits an 8-byte header record and then one record per item through the
' Set* methods, at the byte offsets the Get* readers expect. Most shape records open with a
' 100-byte block of tag, rotation, tension, background and border settings; text records use a
' 200-byte block.
Option Explicit On 
Option Strict On
Imports System.Drawing
Imports System.Math
Imports System.BitConverter
Imports System.Drawing.Drawing2D

Imports Selrazo.Config.Symboles

Namespace Formats.MIS

    Partial Public Class MyMIS
        Implements IDisposable

        
        ''' <summary>
        ''' Values are the 4-byte tags that open each record in the file; TraiteBytes dispatches on
        ''' them and the writers emit them from TypeItem. Point has no case in TraiteBytes and
        ''' MultiPoint an empty one, so their tags are just stepped over 4 bytes at a time.
        ''' </summary>
        Public Enum ShapesEnum
            Point = 1
            Rectangle = 2
            PolyLine = 3
            Ellipse = 4
            Polygon = 5
            Arc = 6
            Flux = 7
            MultiPoint = 8
            Texte = 9
            Header = 10
            Image = 11
            MasqueRectangle = 12
            MasqueEllipse = 13
            MasquePolygon = 14
        End Enum

        Public Shape As ShapesEnum = ShapesEnum.Polygon
        Public mName As String
        Public mRep As String
        ''' <summary>
        ''' Set by GetFileInfo when a .misx file with the same base name sits beside the .mis; its
        ''' bytes then go into TabByteIndex.
        ''' </summary>
        Public IsMISX As Boolean = False
        Public TabByteIndex() As Byte
        Public TabIndex() As Integer
        ''' <summary>
        ''' Whole contents of the file being parsed; every Get* method reads from it by absolute
        ''' offset.
        ''' </summary>
        Public B() As Byte
        ''' <summary>
        ''' Cursor shared by the Get* methods: each one sets it before reading and leaves it just
        ''' past the record it parsed, so the starting value is never used while parsing.
        ''' </summary>
        Public Index As Integer = 100
        Public Symbol As MySymbole
        ''' <summary>
        ''' Open only during SaveSymbol, which creates and closes both; the Set* writers write
        ''' through FWMIS.
        ''' </summary>
        Public FSMIS As IO.FileStream
        Public FWMIS As IO.BinaryWriter
        Public mPathMIS As String

        ''' <summary>
        ''' Loads a symbol from a file path; if the file doesn't exist nothing happens and Symbol
        ''' keeps its previous value. The bytes come from mRep &amp; mName &amp; ".mis", so a path
        ''' with another extension still loads the .mis of the same base name.
        ''' </summary>
        Public Sub Lance(ByVal Path As String)

            If IO.File.Exists(Path) Then
                GetFileInfo(Path)
                Ouvre()
                If Not Symbol Is Nothing Then
                    ' Bounds are computed only after every item has been added by TraiteBytes.
                    Symbol.GetBounds()
                End If
            End If
        End Sub
        ''' <summary>
        ''' Stream variant: GetFileInfo isn't called, so mName, mRep and IsMISX keep whatever they
        ''' held, and the stream is closed by GetByteArray once read.
        ''' </summary>
        Public Sub Lance(ByVal Str As IO.Stream)
            Ouvre(Str)
            If Not Symbol Is Nothing Then
                Symbol.GetBounds()
            End If
        End Sub
        ''' <summary>
        ''' Returns False implicitly, the Boolean default, when the .misx file is absent; on success
        ''' TabByteIndex holds its full contents.
        ''' </summary>
        Private Function GetMISX() As Boolean
            If IO.File.Exists(mRep & mName & ".misx") Then
                TabByteIndex = GetByteArray(mRep & mName & ".misx")
                Return True
            End If
        End Function

        ''' <summary>
        ''' Reads a whole file into memory. The length goes through CInt, so files of 2 GB or more
        ''' throw OverflowException.
        ''' </summary>
        Friend Function GetByteArray(ByVal Path As String) As Byte()
            Dim FS As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
            FS.Seek(0, IO.SeekOrigin.Begin)
            Dim W As New IO.BinaryReader(FS)
            W.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            ' This Length+1 array is discarded: the next line replaces it with the exact-length
            ' array ReadBytes returns, e.g. 5 bytes for a 5-byte file.
            Dim B(CInt(W.BaseStream.Length)) As Byte

            B = W.ReadBytes(CInt(W.BaseStream.Length))
            W.Close()
            FS.Close()
            Return B
        End Function
        ''' <summary>
        ''' Same as the path variant but for a caller's stream, which must be seekable because it is
        ''' rewound to 0; it is closed afterwards and can't be read again by the caller.
        ''' </summary>
        Friend Function GetByteArray(ByVal Str As IO.Stream) As Byte()
            Str.Seek(0, IO.SeekOrigin.Begin)
            Dim W As New IO.BinaryReader(Str)
            W.BaseStream.Seek(0, IO.SeekOrigin.Begin)
            Dim B(CInt(W.BaseStream.Length)) As Byte

            B = W.ReadBytes(CInt(W.BaseStream.Length))
            W.Close()
            Str.Close()
            Return B
        End Function
        Friend Sub GetFileInfo(ByVal Path As String)
            Dim FI As New IO.FileInfo(Path)
            ' Splits the path into base name and folder: for folder\arrow.mis, mName becomes arrow
            ' and mRep the folder plus a trailing backslash. The file name must contain a dot,
            ' otherwise LastIndexOf gives -1 and Substring throws.
            Me.mName = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
            Me.mRep = FI.DirectoryName & "\"
            If IO.File.Exists(mRep & mName & ".misx") Then
                If GetMISX() Then
                    Me.IsMISX = True
                End If
            End If
        End Sub


        ''' <summary>
        ''' Builds the path from mRep and mName, so GetFileInfo must have run first.
        ''' </summary>
        Public Sub Ouvre()

            B = GetByteArray(mRep & mName & ".mis")
            TraiteBytes()

        End Sub
        Public Sub Ouvre(ByVal Str As IO.Stream)
            B = GetByteArray(Str)
            TraiteBytes()
        End Sub
        ''' <summary>
        ''' Replaces Symbol with a fresh MySymbole, then scans B for shape tags in 4-byte steps and
        ''' lets each handler consume its record.
        ''' </summary>
        Public Sub TraiteBytes()

            'Analyse d'entête
            Symbol = New MySymbole

            ' The upper bound is evaluated once. Each handler returns the offset of the next
            ' record, and subtracting 4 cancels the loop's Step 4 so the next tag is read exactly
            ' there. Example: a header at 0 returns 8, i becomes 4, and Step 4 brings it to 8.
            ' Unrecognised tags just advance 4 bytes.
            For i As Integer = 0 To B.Length - 8 Step 4

                Select Case CType(ToInt32(B, i), ShapesEnum)
                    ' MultiPoint is recognised but not parsed, so scanning moves on 4 bytes.
                    Case ShapesEnum.MultiPoint  'MultiPoint
                    Case ShapesEnum.Polygon     'Polygon
                        i = GetPolygone(i) - 4

                    Case ShapesEnum.PolyLine    'PolyLine
                        i = GetPolyLine(i) - 4

                    Case ShapesEnum.Flux        'Flux
                        i = GetPolyLineFlu(i) - 4

                    Case ShapesEnum.Arc         'Arc
                        i = GetArc(i) - 4

                    Case ShapesEnum.Ellipse     'Ellipse
                        i = GetEllipse(i) - 4

                    Case ShapesEnum.Rectangle   'Rectangle
                        i = GetRectangle(i) - 4

                    Case ShapesEnum.Texte       'Texte
                        i = GetTexte(i) - 4

                    Case ShapesEnum.Header       'HEADER
                        i = GetHeader(i) - 4

                    Case ShapesEnum.Image       'Image
                        i = GetImage(i) - 4

                    Case ShapesEnum.MasqueRectangle     'MasqueRectangle
                        i = GetMasqueRectangle(i) - 4

                    Case ShapesEnum.MasqueEllipse   'MasqueEllipse
                        i = GetMasqueEllipse(i) - 4

                    Case ShapesEnum.MasquePolygon       'MasquePolygon
                        i = GetMasquePolygone(i) - 4

                End Select

            Next

        End Sub

        ''' <summary>
        ''' Reads the image trailer at Index: original width at +0, height at +4, opacity at +8,
        ''' transparent colour RGB at +12..+14, flag byte at +15, byte count at +16 and the image
        ''' bytes from +20. Returns the offset just after the image bytes, e.g. Index 500 with 1000
        ''' bytes gives 1520.
        ''' </summary>
        Private Function GetImageHeader(ByVal Index As Integer, ByVal Im As MySymboleItemImage) As Integer

            Im.OriWidth = ToInt32(B, Index)
            Im.OriHeight = ToInt32(B, Index + 4)
            Im.Opacite = ToInt32(B, Index + 8)
            ' Only RGB is stored, so the rebuilt colour is fully opaque.
            Im.ColorTransparent = Color.FromArgb(CInt(B(Index + 12)), CInt(B(Index + 13)), CInt(B(Index + 14)))

            ' Bits 0 to 2 match the flags SetHEADERSItemImage packs with BoolToByte: Visible,
            ' ConserveProportion, IsTransparent.
            Dim TypeR() As Boolean = MSH.MyConvert.GetBool(B(Index + 15))
            Im.Visible = TypeR(0)
            Im.ConserveProportion = TypeR(1)
            Im.IsTransparent = TypeR(2)

            Dim NbByte As Integer = ToInt32(B, Index + 16)
            Dim BImage(NbByte - 1) As Byte
            Dim i As Integer = 0
            ' The image is carried by mBytes rather than by a path, so FullPath is cleared.
            Im.FullPath = ""

            For i = 0 To NbByte - 1
                BImage(i) = B(Index + 20 + i)
            Next
            Im.mBytes = BImage
            Return Index + 20 + NbByte

        End Function

        ''' <summary>
        ''' Reads the font stored in a 200-byte text header at Index: style byte at +102, size byte
        ''' at +103, name byte count at +104 and the UTF-16 name from +105, two bytes per character.
        ''' </summary>
        Private Function GetFont(ByVal Index As Integer) As Font
            Dim Style As FontStyle = CType(B(Index + 102), FontStyle)
            Dim Taille As Byte = B(Index + 103)
            Dim Lg As Byte = B(Index + 104)

            Dim i As Integer = 0
            Dim Nom As String = ""
            ' Lg counts bytes, so a 10-byte name gives 5 characters.
            Do While i < Lg

                Dim C As Char = ToChar(B, Index + 105 + i)

                Nom += CType(C, String)
                i += 2
            Loop

            ' The size is a whole number of points from 0 to 255 because it was stored as one
            ' byte.
            Return New Font(Nom, CType(Taille, Single), Style)
        End Function
        ''' <summary>
        ''' Rebuilds the border from a 100-byte record header at Index. Bit 0 of the flag byte at
        ''' +30 marks that a border block was written; when it is clear, the default MyBordReseau is
        ''' returned untouched.
        ''' </summary>
        Private Function GetBord(ByVal Index As Integer) As MyBordReseau
            Dim mBord As New MyBordReseau
            Dim TypeR() As Boolean = MSH.MyConvert.GetBool(B(Index + 30))

            If TypeR(0) Then
                mBord.IsBord = TypeR(1)
                mBord.Color1 = Color.FromArgb(CInt(B(Index + 80)), CInt(B(Index + 81)), CInt(B(Index + 82)))
                mBord.Color2 = Color.FromArgb(CInt(B(Index + 83)), CInt(B(Index + 84)), CInt(B(Index + 85)))

                ' Widths, spacings and dot settings are read as Int16 from +86 to +97, the slots
                ' SetBordHeader fills.
                mBord.DWidth1 = ToInt16(B, Index + 86)
                mBord.DWidth2 = ToInt16(B, Index + 88)
                mBord.Espace1 = ToInt16(B, Index + 90)
                mBord.Espace2 = ToInt16(B, Index + 92)
                mBord.EspaceDot = ToInt16(B, Index + 94)
                mBord.LongueurDot = ToInt16(B, Index + 96)
                mBord.Pointille = CType(B(Index + 98), Drawing2D.DashCap)
                mBord.mType = CType(B(Index + 99), MyBordReseau.TypeBordure)
            End If

            Return mBord
        End Function
        ''' <summary>
        ''' Rotation and tension sit as Int32 at +4 and +8 of every 100-byte record header, as
        ''' SetHEADERSItem writes them.
        ''' </summary>
        Private Function GetRotation(ByVal Index As Integer) As Integer
            Dim Rot As Integer = ToInt32(B, Index + 4)
            Return Rot
        End Function
        Private Function GetTension(ByVal Index As Integer) As Integer
            Dim Ten As Integer = ToInt32(B, Index + 8)
            Return Ten
        End Function
        ''' <summary>
        ''' Number of points in one partition, where DebPart holds each partition's starting point
        ''' index. With DebPart {0,3,7} and 10 points, partition 0 gives 3-0=3, partition 1 gives
        ''' 7-3=4, and the last gives 10-(3+4)=3. A single partition gets every point, and a
        ''' Partition past the end falls through and yields 0, the Function default.
        ''' </summary>
        Private Function NbPts(ByVal Partition As Integer, ByVal DebPart() As Integer, ByVal NbPoints As Integer) As Integer
            If DebPart.Length = 1 Then
                Return NbPoints
            ElseIf Partition < DebPart.Length - 1 Then
                Return DebPart(Partition + 1) - DebPart(Partition)
            ElseIf Partition = DebPart.Length - 1 Then
                Dim Total As Integer = NbPoints
                For i As Integer = 0 To Partition - 1
                    Total -= DebPart(i + 1) - DebPart(i)
                Next
                Return Total
            End If
        End Function
        ''' <summary>
        ''' Reads the 8-byte header record: tag, smoothing mode at +4, then three spare bytes. The
        ''' smoothing mode applies to the whole symbol.
        ''' </summary>
        Public Function GetHeader(ByVal Pos As Integer) As Integer
            Symbol.Smooth = CType(B(Pos + 4), Drawing2D.SmoothingMode)
            Index = Pos + 8
            Return Index
        End Function
        ''' <summary>
        ''' Parses a polygon record starting at its tag. After the 100-byte settings block come the
        ''' tag again at +100, one exclusion byte per partition from +104, the partition count at
        ''' +136, the total point count at +140, the Int32 partition starts from +144, and then X,Y
        ''' doubles at 16 bytes per point.
        ''' </summary>
        Public Function GetPolygone(ByVal Pos As Integer) As Integer
            Dim PolG As New MySymboleItemPolygone

            ' GetBack and GetBord take the record start, so they must run before Pos is moved past
            ' the header.
            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)
            PolG.Tension = GetTension(Pos)

            ' From here Pos points 100 bytes into the record, so Pos+36 is record offset 136.
            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36) 'Nbr de Partitions
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40) 'NbT Points
            ' Counts out of range, or data running past B, make the record unreadable: nothing is
            ' added and scanning resumes at Pos+4, 104 bytes into the record, which keeps the
            ' 4-byte stride from the tag.
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            ' Example: 1 partition and 4 points need 44+4+64 = 112 bytes after Pos, so B must hold
            ' at least Pos+112 bytes.
            If (Pos + 44 + NbPart * 4 + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            ' With NbPart 0 this creates an empty array, so no partition change is ever detected
            ' and every point goes into the MyPoint created below.
            Dim TabIndex(NbPart - 1) As Integer

            'Début des partitions
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            'index du point à prendre dans le tableau
            Index = Pos + 44 + (NbPart * 4)

            'Points
            Dim cpt As Integer = 0
            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                ' When point i reaches the next partition start, a new MyTriPointArray is
                ' installed and that partition's exclusion byte is read from Pos+4+partition,
                ' where 1 means excluded.
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                ' Point i sits at Index+16*i, X double first, then Y double.
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            ' Leaves Index on the first byte after the last point, which TraiteBytes uses as the
            ' next record offset.
            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function

        'PolyLine

        Public Function GetPolyLine(ByVal Pos As Integer) As Integer

            ' Polyline records use exactly the polygon layout and checks, tension included; only
            ' the item type differs.
            Dim PolG As New MySymboleItemReseau

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)
            PolG.Tension = GetTension(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function

        'Rectangle

        Public Function GetRectangle(ByVal Pos As Integer) As Integer

            ' Same layout as a polygon record, but tension isn't read, so the rectangle keeps its
            ' default Tension even though the writer stores one at +8.
            Dim PolG As New MySymboleItemRectangle

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function
        Public Function GetMasqueRectangle(ByVal Pos As Integer) As Integer

            ' Masked rectangle: same layout as the rectangle reader, with tension likewise not
            ' read; it adds a MySymboleItemMasqueRectangle.
            Dim PolG As New MySymboleItemMasqueRectangle

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function
        Public Function GetMasqueEllipse(ByVal Pos As Integer) As Integer

            ' Masked ellipse: same layout, tension not read.
            Dim PolG As New MySymboleItemMasqueEllipse

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function
        Public Function GetMasquePolygone(ByVal Pos As Integer) As Integer

            ' Masked polygon: identical to GetPolygone apart from the item type, tension included.
            Dim PolG As New MySymboleItemMasquePolygone

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)
            PolG.Tension = GetTension(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function

        'Ellipse

        Public Function GetEllipse(ByVal Pos As Integer) As Integer

            ' Ellipse: same record layout as a polygon without tension; its points come from the
            ' same X,Y list.
            Dim PolG As New MySymboleItemEllipse

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function

        'Arc

        Public Function GetArc(ByVal Pos As Integer) As Integer

            ' Arc: same layout as the ellipse reader, tension not read.
            Dim PolG As New MySymboleItemArc

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function

        'Polyline de flux 

        Public Function GetPolyLineFlu(ByVal Pos As Integer) As Integer

            ' Flux polyline: identical to GetPolyLine, tension included, but builds a
            ' MySymboleItemFlu.
            Dim PolG As New MySymboleItemFlu

            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)
            PolG.Tension = GetTension(Pos)

            Pos += 100

            Dim NbPart As Integer = ToInt32(B, Pos + 36)
            Dim NbTotPoint As Integer = ToInt32(B, Pos + 40)
            If NbPart > 1000 Or NbPart < 0 Then Return Pos + 4
            If NbTotPoint > 100000 Or NbTotPoint < 0 Then Return Pos + 4
            If (Pos + 44 + (NbPart * 4) + (NbTotPoint * 16)) > B.Length Then Return Pos + 4

            Dim TabIndex(NbPart - 1) As Integer
            For i As Integer = 0 To NbPart - 1
                TabIndex(i) = ToInt32(B, Pos + 44 + (4 * i))
            Next

            Dim nPart As Integer = 0
            Dim NbPoints As Integer = 0
            Index = Pos + 44 + (NbPart * 4)

            Dim cpt As Integer = 0

            PolG.Points = New MyPoint
            For i As Integer = 0 To NbTotPoint - 1
                If nPart < TabIndex.Length Then
                    If i >= TabIndex(nPart) Then
                        nPart += 1
                        Dim NbPartPts As Integer = NbPts(nPart - 1, TabIndex, NbTotPoint)
                        PolG.Points.mOp = New MyTriPointArray
                        PolG.Points.IsExclude = False
                        If B(Pos + 4 + (nPart - 1)) = 1 Then
                            PolG.Points.IsExclude = True
                        End If
                        cpt = 0
                    End If
                End If
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
                cpt += 1
            Next

            Index += NbTotPoint * 16
            Symbol.Add(PolG)
            Return Index
        End Function

        'Text

        Public Function GetTexte(ByVal Pos As Integer) As Integer
            ' Text records use a 200-byte header; GetTextHeader is handed the record start to read
            ' the text settings.
            Dim PolG As New MySymboleItemTexte
            PolG.Texte = GetTextHeader(Pos)

            ' The anchor point is stored as two Int16 values at +12 and +14, so text positions are
            ' whole numbers between -32768 and 32767.
            Dim X As Short = ToInt16(B, Pos + 12)
            Dim Y As Short = ToInt16(B, Pos + 14)

            PolG.Points = New MyPoint
            PolG.Points.AddPoint(New MyTriPoint(X, Y), True)

            ' NbC is the text length in bytes at +100, two bytes per character; the characters
            ' themselves start at +200.
            Dim NbC As Short = ToInt16(B, Pos + 100)
            Dim i As Integer = 0
            PolG.Texte.MacroTexte = ""

            Do While i < NbC
                Dim C As Char = ToChar(B, Pos + 200 + i)

                PolG.Texte.MacroTexte += C
                i += 2
            Loop

            PolG.Texte.Texte = PolG.Texte.MacroTexte
            ' The next record starts right after the text, e.g. 6 bytes of text in a record at 400
            ' gives 606.
            Index = Pos + 200 + NbC
            Symbol.Add(PolG)

            Return Index
        End Function

        ''' <summary>
        ''' Image record: 100-byte settings block, then two X,Y double points (32 bytes), then the
        ''' trailer GetImageHeader reads.
        ''' </summary>
        Public Function GetImage(ByVal Pos As Integer) As Integer

            Dim PolG As New MySymboleItemImage
            PolG.Back.Back = GetBack(Pos)
            PolG.Back.Bord = GetBord(Pos)
            PolG.Rotation = GetRotation(Pos)
            Pos += 100

            Index = Pos
            ' Exactly two points are read; they are the pair SetHEADERSItemImage writes from
            ' mOp(0) and mOp(1).
            For i As Integer = 0 To 2 - 1
                Dim x As Double = ToDouble(B, Index + (i * 16))
                Dim y As Double = ToDouble(B, Index + 8 + (i * 16))

                PolG.Points.AddPoint(x, y, False)
            Next
            Index += 32
            ' The image byte count sits 16 bytes into the trailer. If it is negative or longer
            ' than what remains after the 20-byte trailer prefix, the item is dropped and scanning
            ' resumes at the trailer start.
            Dim NbImage As Integer = ToInt32(B, Index + 16)
            If NbImage < 0 OrElse NbImage > B.Length - (Index + 20) Then Return Index
            Index = GetImageHeader(Index, PolG)

            Symbol.Add(PolG)
            Return Index
        End Function
        ''' <summary>
        ''' Encodes a bitmap as BMP bytes. The bitmap passed in is disposed here, so the caller must
        ''' not use it afterwards.
        ''' </summary>
        Private Function GetBytesFromBitmap(ByVal bmp As Bitmap) As Byte()
            Dim BytesBmp As Byte()
            Dim msBmp As New IO.MemoryStream
            bmp.Save(msBmp, System.Drawing.Imaging.ImageFormat.Bmp)
            BytesBmp = CType(msBmp.ToArray, Byte())
            bmp.Dispose()
            msBmp.Close()
            Return BytesBmp
        End Function
        ''' <summary>
        ''' The memory stream is left open because GDI+ needs the source stream for the lifetime of
        ''' a Bitmap created from it.
        ''' </summary>
        Private Function GetImageFromBytes(ByVal bmpBytes As Byte()) As Bitmap
            Dim Bmp As Bitmap
            Dim msBmp As New System.IO.MemoryStream(bmpBytes)
            Bmp = CType(Bitmap.FromStream(msBmp), Bitmap)
            Return Bmp
        End Function
        ''' <summary>
        ''' Writes symbol S to Fichier, replacing any existing file, with items in position order.
        ''' Texts with no Texte object are left out, and so are images with neither an existing
        ''' FullPath nor mBytes. The file and writer are closed even when a write throws, which can
        ''' leave a partly written file.
        ''' </summary>
        Sub SaveSymbol(ByVal Fichier As String, ByVal S As MySymbole)
            FSMIS = New IO.FileStream(Fichier, IO.FileMode.Create, IO.FileAccess.Write)
            FWMIS = New IO.BinaryWriter(FSMIS)
            Try
                SetHEADERMIS(S)

                For i As Integer = 0 To S.Count - 1
                    Dim Sy As ISymboleItem = S.ItemByPosition(i)
                    If Sy.TypeItem = MyMIS.ShapesEnum.Texte Then
                        If CType(Sy, MySymboleItemTexte).Texte IsNot Nothing Then
                            SetHEADERSItemTexte(CType(Sy, MySymboleItemTexte))
                        End If
                    ElseIf Sy.TypeItem = MyMIS.ShapesEnum.Image Then
                        If IO.File.Exists(CType(Sy, MySymboleItemImage).FullPath) OrElse CType(Sy, MySymboleItemImage).mBytes IsNot Nothing Then
                            SetHEADERSItemImage(CType(Sy, MySymboleItemImage))
                        End If
                    Else
                        SetHEADERSItem(Sy)
                    End If
                Next
            Finally
                FSMIS.Close()
                FWMIS.Close()
            End Try
        End Sub
        ''' <summary>
        ''' Header record: Int32 tag 10 (Header), the smoothing mode byte at +4 and three zero
        ''' bytes, matching what GetHeader reads.
        ''' </summary>
        Private Sub SetHEADERMIS(ByVal S As MySymbole)
            Dim X(7) As Byte
            Dim B() As Byte = BitConverter.GetBytes(CInt(10))

            For i As Integer = 0 To B.Length - 1
                X(0 + i) = B(i)
            Next

            X(4) = CType(S.Smooth, Byte)

            FWMIS.Write(X)
        End Sub
        ''' <summary>
        ''' Writes a record the polygon-style readers accept: the 100-byte block, the tag again at
        ''' +100, and a 32-byte block whose first byte is the exclusion flag. Then come partition
        ''' count 1, the point count, partition start 0, and each point as two doubles.
        ''' </summary>
        Private Sub SetHEADERSItem(ByVal S As ISymboleItem)

            Dim X(99) As Byte
            Dim B() As Byte = BitConverter.GetBytes(CType(S.TypeItem, Integer))

            For i As Integer = 0 To B.Length - 1
                X(0 + i) = B(i)
            Next

            B = BitConverter.GetBytes(S.Rotation)

            For i As Integer = 0 To B.Length - 1
                X(4 + i) = B(i)
            Next

            B = BitConverter.GetBytes(CType(S.Tension, Integer))
            For i As Integer = 0 To B.Length - 1
                X(8 + i) = B(i)
            Next

            SetBackHeader(X, S.Back.Back)
            SetBordHeader(X, S.Back.Bord)

            FWMIS.Write(X)

            FWMIS.Write(BitConverter.GetBytes(CType(S.TypeItem, Integer)))

            ' Room for 32 exclusion bytes; only the first is used because a single partition is
            ' written.
            X = New Byte(31) {}
            If S.Points.IsExclude Then
                X(0) = 1
            Else
                X(0) = 0
            End If
            FWMIS.Write(X)
            ' Always one partition starting at point 0, so the readers place every point in it.
            FWMIS.Write(BitConverter.GetBytes(1))

            Dim N As Integer = S.Points.mOp.Length
            FWMIS.Write(BitConverter.GetBytes(N))
            N = 0
            FWMIS.Write(BitConverter.GetBytes(N))

            For i As Integer = 0 To S.Points.mOp.Length - 1
                FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).X)))
                FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).Y)))
            Next


        End Sub
        ''' <summary>
        ''' Image record layout: 100-byte block, two points as doubles, then OriWidth, OriHeight and
        ''' opacity, the transparent colour RGB, a flag byte, the image byte count and the image
        ''' bytes. This is the order in which GetImage and GetImageHeader read them.
        ''' </summary>
        Private Sub SetHEADERSItemImage(ByVal S As MySymboleItemImage)

            Dim X(99) As Byte
            Dim B() As Byte = BitConverter.GetBytes(CType(S.TypeItem, Integer))

            For i As Integer = 0 To B.Length - 1
                X(0 + i) = B(i)
            Next

            B = BitConverter.GetBytes(S.Rotation)

            For i As Integer = 0 To B.Length - 1
                X(4 + i) = B(i)
            Next

            B = BitConverter.GetBytes(CType(S.Tension, Integer))
            For i As Integer = 0 To B.Length - 1
                X(8 + i) = B(i)
            Next

            SetBackHeader(X, S.Back.Back)
            SetBordHeader(X, S.Back.Bord)

            FWMIS.Write(X)

            For i As Integer = 0 To 2 - 1
                FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).X)))
                FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).Y)))
            Next

            FWMIS.Write(BitConverter.GetBytes(S.OriWidth))
            FWMIS.Write(BitConverter.GetBytes(S.OriHeight))
            FWMIS.Write(BitConverter.GetBytes(CInt(S.Opacite)))

            ' Alpha isn't stored; GetImageHeader rebuilds the colour as opaque.
            FWMIS.Write(S.ColorTransparent.R)
            FWMIS.Write(S.ColorTransparent.G)
            FWMIS.Write(S.ColorTransparent.B)

            Dim B1(7) As Boolean
            B1(0) = S.Visible
            B1(1) = S.ConserveProportion
            B1(2) = S.IsTransparent

            ' Packs the three flags into one byte; GetImageHeader unpacks the same bit positions.
            FWMIS.Write(MSH.MyConvert.BoolToByte(B1))
            FWMIS.Write(BitConverter.GetBytes(S.mBytes.Length))
            FWMIS.Write(S.mBytes)

        End Sub

        ''' <summary>
        ''' Builds the 200-byte text header. It holds tag, rotation and tension at +0/+4/+8, the
        ''' anchor X,Y Int16 at +12/+14, alignment +16, automatic flag +17, 3D colour +18..20 and
        ''' fore colour +21..23. Then come the 3D thickness Int16 at +24, flags +26, arc sign +27,
        ''' background and border slots, the text byte count at +100, and the font from +102. The
        ''' text itself follows the header as UTF-16 characters.
        ''' </summary>
        Private Sub SetHEADERSItemTexte(ByVal S As MySymboleItemTexte)

            Dim X(199) As Byte
            Dim B() As Byte = BitConverter.GetBytes(CType(S.TypeItem, Integer))

            For i As Integer = 0 To B.Length - 1
                X(0 + i) = B(i)
            Next

            B = BitConverter.GetBytes(S.Rotation)

            For i As Integer = 0 To B.Length - 1
                X(4 + i) = B(i)
            Next

            ' When an arc is present, its tension replaces the item's own.
            If S.Texte.Arc Is Nothing Then
                B = BitConverter.GetBytes(CType(S.Tension, Integer))
                For i As Integer = 0 To B.Length - 1
                    X(8 + i) = B(i)
                Next
            Else
                B = BitConverter.GetBytes(CInt(S.Texte.Arc.Tension))
                For i As Integer = 0 To B.Length - 1
                    X(8 + i) = B(i)
                Next
            End If

            ' BL ends up as the text size in bytes: each Char gives 2 bytes, so a 5-character text
            ' stores 10, which GetTexte uses to find the end of the record.
            Dim BL As Int16 = 0

            For i As Integer = 0 To S.Texte.MacroTexte.Length - 1
                B = BitConverter.GetBytes(CChar(S.Texte.MacroTexte.Substring(i, 1)))
                For j As Integer = 0 To B.Length - 1
                    BL += CType(1, Int16)
                Next
            Next
            B = BitConverter.GetBytes(BL)
            For i As Integer = 0 To B.Length - 1
                X(100 + i) = B(i)
            Next
            SetBackHeaderNormal(X, S.Texte.Back.Back)
            SetBordHeaderNormal(X, S.Texte.Back.Bord, S.Texte.Back.IsAfficheBord)
            If S.Points.mOp.Count > 0 Then
                ' Anchor coordinates are narrowed to Int16, so positions are stored as whole
                ' numbers.
                B = BitConverter.GetBytes(CType(S.Points.mOp(0).X, Int16))
                For i As Integer = 0 To B.Length - 1
                    X(12 + i) = B(i)
                Next
                B = BitConverter.GetBytes(CType(S.Points.mOp(0).Y, Int16))
                For i As Integer = 0 To B.Length - 1
                    X(14 + i) = B(i)
                Next
            End If
            X(16) = CType(S.Texte.Align, Byte)
            X(17) = CType(S.Texte.Automatique, Byte)
            X(18) = S.Texte.Color3D.R
            X(19) = S.Texte.Color3D.G
            X(20) = S.Texte.Color3D.B
            X(21) = S.Texte.ForeColor.R
            X(22) = S.Texte.ForeColor.G
            X(23) = S.Texte.ForeColor.B

            B = BitConverter.GetBytes(CType(S.Texte.Epaisseur3D, Int16))
            For i As Integer = 0 To B.Length - 1
                X(24 + i) = B(i)
            Next

            ' Bit 0 is Is3D and bit 1 IsArc in the packed flag byte at +26.
            Dim B1(7) As Boolean

            B1(0) = S.Texte.Is3D
            B1(1) = S.Texte.IsArc
            X(26) = MSH.MyConvert.BoolToByte(B1)

            If S.Texte.Is3D AndAlso S.Texte.Arc IsNot Nothing Then
                B = BitConverter.GetBytes(CType(S.Texte.Arc.Signe, Int16))
                For i As Integer = 0 To B.Length - 1
                    X(27 + i) = B(i)
                Next
            End If

            ' Style and size take one byte each, so only sizes up to 255 fit; GetFont reads them
            ' back from the same slots.
            X(102) = CType(S.Texte.F.Style, Byte)
            X(103) = CType(S.Texte.F.Size, Byte)

            BL = 0

            ' The UTF-16 font name is copied from +105 while BL counts its bytes. It has to end
            ' before +200, which means at most 47 characters, to stay inside the header.
            For i As Integer = 0 To S.Texte.F.Name.Length - 1
                B = BitConverter.GetBytes(CChar(S.Texte.F.Name.Substring(i, 1)))
                For j As Integer = 0 To B.Length - 1
                    X(105 + BL) = B(j)
                    BL += CType(1, Int16)
                Next
            Next

            ' The name length is in bytes, e.g. 10 for a 5-character name, which GetFont walks two
            ' bytes at a time.
            X(104) = CType(BL, Byte)

            FWMIS.Write(X)

            ' Text characters follow the header at two bytes each, matching the byte count stored
            ' at +100.
            For i As Integer = 0 To S.Texte.MacroTexte.Length - 1

                B = BitConverter.GetBytes(CChar(S.Texte.MacroTexte.Substring(i, 1)))

                FWMIS.Write(B)

            Next

        End Sub
        ''' <summary>
        ''' Background writer for text headers. Bit 0 of byte 29 marks that a background block
        ''' follows and bit 1 is the fill. Bits 2 and 3 say whether each colour is
        ''' Color.Transparent, bit 4 (hatching) is always off, and bit 5 is set when a gradient is
        ''' chosen. A Nothing background writes only a zero flag byte.
        ''' </summary>
        Sub SetBackHeaderNormal(ByRef B() As Byte, ByVal Back As MyRectangleBackground.MyBackInterieur)
            If Back IsNot Nothing Then
                Dim TypeR(7) As Boolean
                TypeR(0) = True

                TypeR(1) = Back.IsBack ' Fond
                ' Color.Equals also compares whether a colour is a named one, so only the named
                ' Transparent value sets these bits, not an ARGB value with zero alpha.
                TypeR(2) = Color.Transparent.Equals(Back.Col1)
                TypeR(3) = Color.Transparent.Equals(Back.Col2)

                TypeR(4) = False

                If Back.BackDegrade = MyBackground.MyInterieur.TypeDegrade.Aucun Then
                    TypeR(5) = False
                Else
                    TypeR(5) = True
                End If

                B(29) = MSH.MyConvert.BoolToByte(TypeR)
                B(69) = Back.Col1.R
                B(70) = Back.Col1.G
                B(71) = Back.Col1.B

                B(72) = Back.Col2.R
                B(73) = Back.Col2.G
                B(74) = Back.Col2.B

                B(75) = CType(Back.BackDegrade, Byte)
                B(76) = CByte(0)
                B(77) = CType(Back.Opacite, Byte)

            Else
                B(29) = CByte(0)
            End If
        End Sub
        ''' <summary>
        ''' Border writer for text headers. It stores the single colour and width of MyBordSymbole
        ''' and zeroes the second colour, spacing, dot and cap slots that GetBord would read. IsBord
        ''' comes from the caller rather than from the border object.
        ''' </summary>
        Sub SetBordHeaderNormal(ByRef B() As Byte, ByVal Bord As MyBordSymbole, ByVal IsBord As Boolean)


            If Bord IsNot Nothing Then
                Dim TypeR(7) As Boolean
                TypeR(0) = True
                TypeR(1) = IsBord
                B(30) = MSH.MyConvert.BoolToByte(TypeR)
                B(80) = Bord.ColBord.R
                B(81) = Bord.ColBord.G
                B(82) = Bord.ColBord.B
                B(83) = CByte(0)
                B(84) = CByte(0)
                B(85) = CByte(0)
                SetByte(B, 86, BitConverter.GetBytes(Bord.DWidth))
                SetByte(B, 88, BitConverter.GetBytes(CShort(0)))
                SetByte(B, 90, BitConverter.GetBytes(CShort(0)))
                SetByte(B, 92, BitConverter.GetBytes(CShort(0)))
                SetByte(B, 94, BitConverter.GetBytes(CShort(0)))
                SetByte(B, 96, BitConverter.GetBytes(CShort(0)))
                B(98) = CByte(0)
                B(99) = CType(Bord.mType, Byte)
            Else
                B(30) = CByte(0)
            End If

        End Sub


        ''' <summary>
        ''' Background writer for shape headers. It uses the same flag bits as the text variant but
        ''' with real hatching and gradient flags, the gradient centre in bytes 67 and 68, and the
        ''' hatch type at 76.
        ''' </summary>
        Sub SetBackHeader(ByRef B() As Byte, ByVal Back As MyBackground.MyInterieur)
            If Back IsNot Nothing Then
                Dim TypeR(7) As Boolean

                TypeR(0) = True
                TypeR(1) = Back.IsBack ' Fond
                TypeR(2) = Color.Transparent.Equals(Back.Col1)
                TypeR(3) = Color.Transparent.Equals(Back.Col2)

                TypeR(4) = Back.IsHachure
                TypeR(5) = Back.IsDegrade
                B(29) = MSH.MyConvert.BoolToByte(TypeR)

                ' Each centre coordinate is stored in one byte, so only values from 0 to 255
                ' round-trip.
                B(67) = CType(Back.Centre.X, Byte)
                B(68) = CType(Back.Centre.Y, Byte)

                B(69) = Back.Col1.R
                B(70) = Back.Col1.G
                B(71) = Back.Col1.B

                B(72) = Back.Col2.R
                B(73) = Back.Col2.G
                B(74) = Back.Col2.B

                B(75) = CType(Back.BackDegrade, Byte)
                B(76) = CType(Back.TypeHachure, Byte)
                B(77) = CType(Back.Opacite, Byte)

            Else
                B(29) = CByte(0)
            End If
        End Sub

        ''' <summary>
        ''' Border writer whose offsets mirror GetBord: flags at 30, two RGB colours at 80..85,
        ''' widths and spacings in the slots from 86 that GetBord reads as Int16, the dash cap at 98
        ''' and the border type at 99.
        ''' </summary>
        Sub SetBordHeader(ByRef B() As Byte, ByVal Bord As MyBordReseau)
            If Bord IsNot Nothing Then
                Dim TypeR(7) As Boolean

                TypeR(0) = True
                TypeR(1) = Bord.IsBord

                B(30) = MSH.MyConvert.BoolToByte(TypeR)

                B(80) = Bord.Color1.R
                B(81) = Bord.Color1.G
                B(82) = Bord.Color1.B

                B(83) = Bord.Color2.R
                B(84) = Bord.Color2.G
                B(85) = Bord.Color2.B

                'Largeur de Bord
                SetByte(B, 86, BitConverter.GetBytes(Bord.DWidth1))
                SetByte(B, 88, BitConverter.GetBytes(Bord.DWidth2))

                'Espacement du bord
                SetByte(B, 90, BitConverter.GetBytes(Bord.Espace1))

                'Espacement du bord
                SetByte(B, 92, BitConverter.GetBytes(Bord.Espace2))

                'Espacement des pointillés
                SetByte(B, 94, BitConverter.GetBytes(Bord.EspaceDot))
                'Longueur des pointillés
                SetByte(B, 96, BitConverter.GetBytes(Bord.LongueurDot))
                'Type des pointillés

                B(98) = CType(Bord.Pointille, Byte)
                B(99) = CType(Bord.mType, Byte)

            Else
                B(30) = CByte(0)
            End If
        End Sub
        ''' <summary>
        ''' Copies T into B starting at Index; B must have room for all of T, or an
        ''' IndexOutOfRangeException is thrown.
        ''' </summary>
        Private Sub SetByte(ByRef B() As Byte, ByVal Index As Integer, ByVal T() As Byte)
            For i As Integer = Index To Index + T.Length - 1

                B(i) = T(i - Index)

            Next
        End Sub
        ''' <summary>
        ''' Drops the references to the loaded byte buffers by swapping in one-byte arrays; the save
        ''' streams are closed by SaveSymbol, not here.
        ''' </summary>
        Public Sub Dispose() Implements System.IDisposable.Dispose
            If Not IsNothing(B) Then
                B = New Byte(0) {}
            End If
            If Not IsNothing(Me.TabByteIndex) Then
                Me.TabByteIndex = New Byte(0) {}
            End If
        End Sub

    End Class
End Namespace
