' Reads and writes a binary symbol format made of an 8-byte file header followed by typed items.
' Loading takes bytes from a file, a stream or an array into B. TraiteBytes then scans B in 4-byte
' steps for item type tags and hands each tag to a Get* reader. Each reader decodes a 100-byte
' header (fill, border, rotation, tension) and the item body, adds an item to Symbol, and returns
' the offset just past that item. B and the cursor Index are shared by all readers, so the readers
' only make sense inside one TraiteBytes pass. SaveSymbol writes the same layout back through the
' shared FSMIS/FWMIS pair, so each reader's offsets must stay in step with the matching Set*
' writer.
Imports System.Drawing
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Config.Formats.MSH
Imports Selrazo.Config
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities.Formats.MIS

Namespace Formats.MIS
Partial Public Class MyMIS
    Implements IDisposable
    Public Shape As ShapesEnum = ShapesEnum.Polygon
    ''' <summary>
    ''' Set by GetFileInfo to the file name without its last extension; mRep gets the folder with a
    ''' trailing backslash. Ouvre() and GetMISX build their paths from both fields.
    ''' </summary>
    Public mName As String
    Public mRep As String
    ''' <summary>
    ''' Only GetFileInfo sets this, and only to True, after GetMISX has loaded a .misx file found
    ''' beside the opened file; nothing here sets it back to False.
    ''' </summary>
    Public IsMISX As Boolean = False
    ''' <summary>
    ''' Whole content of the .misx file, filled by GetMISX.
    ''' </summary>
    Public TabByteIndex() As Byte
    Public TabIndex() As Integer
    ''' <summary>
    ''' Buffer that every Get* reader decodes; it is replaced by each Lance or Ouvre call and by
    ''' Dispose.
    ''' </summary>
    Public B() As Byte
    ''' <summary>
    ''' Shared cursor: each Get* reader leaves it just past the item it decoded and also returns
    ''' that same value.
    ''' </summary>
    Public Index As Integer = 100
    ''' <summary>
    ''' Each value is the Int32 tag that starts an item, and Header is the tag that starts the file.
    ''' TraiteBytes has readers for all tags except Point and MultiPoint; those two words are
    ''' stepped over like unknown data.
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
    ''' <summary>
    ''' Result of the last TraiteBytes call; every pass builds a new instance, so items from an
    ''' earlier load are dropped.
    ''' </summary>
    Public Symbol As MySymbole
    ''' <summary>
    ''' Stream and writer used by every Set* method. They are opened and closed by SaveSymbol, so
    ''' the Set* methods only work while SaveSymbol runs.
    ''' </summary>
    Public FSMIS As IO.FileStream
    Public FWMIS As IO.BinaryWriter
    Public mPathMIS As String
    ''' <summary>
    ''' The existence check is on Path itself, but Ouvre then reads mRep &amp; mName &amp; ".mis",
    ''' so any extension on Path is replaced by .mis. When Path is missing, nothing is loaded and
    ''' Symbol and B keep their earlier values.
    ''' </summary>
    Public Sub Lance(ByVal Path As String)
        If IO.File.Exists(Path) Then
            GetFileInfo(Path)
            Ouvre()
            If Symbol IsNot Nothing Then Symbol.GetBounds()
        End If
    End Sub
    ''' <summary>
    ''' GetByteArray seeks the stream to its start and closes it, so the stream must support Seek
    ''' and Length and must not be used by the caller afterwards.
    ''' </summary>
    Public Sub Lance(ByVal Str As System.IO.Stream)
        Ouvre(Str)
        If Symbol IsNot Nothing Then Symbol.GetBounds()
    End Sub
    ''' <summary>
    ''' The caller's array is stored by reference and parsed in place. Dispose later replaces the
    ''' field, not the caller's array.
    ''' </summary>
    Public Sub Lance(ByVal B() As Byte)
        Me.B = B
        TraiteBytes()
        If Symbol IsNot Nothing Then Symbol.GetBounds()
    End Sub
    ''' <summary>
    ''' Loads the .misx file that sits beside the opened file, using the same mRep and mName, and
    ''' reports whether it was there.
    ''' </summary>
    Private Function GetMISX() As Boolean
        If IO.File.Exists(mRep & mName & ".misx") Then
            TabByteIndex = GetByteArray(mRep & mName & ".misx")
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Reads the whole file with one ReadBytes call and closes the reader and the stream before
    ''' returning, so no handle stays open on the file.
    ''' </summary>
    Public Function GetByteArray(ByVal Path As String) As Byte()
        Dim Str As New IO.FileStream(Path, IO.FileMode.Open, IO.FileAccess.Read)
        Str.Seek(0, System.IO.SeekOrigin.Begin)
        Dim BR As New IO.BinaryReader(Str)
        BR.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
        Dim b() As Byte = New Byte(BR.BaseStream.Length) {}
        b = BR.ReadBytes(BR.BaseStream.Length)
        BR.Close()
        Str.Close()
        Return b
    End Function
    ''' <summary>
    ''' Closing the BinaryReader also closes the stream passed in, so this call takes ownership of
    ''' the caller's stream.
    ''' </summary>
    Friend Function GetByteArray(ByVal Str As System.IO.Stream) As Byte()
        Str.Seek(0, System.IO.SeekOrigin.Begin)
        Dim BR As New IO.BinaryReader(Str)
        BR.BaseStream.Seek(0, System.IO.SeekOrigin.Begin)
        Dim b() As Byte = New Byte(BR.BaseStream.Length) {}
        b = BR.ReadBytes(BR.BaseStream.Length)
        BR.Close()
        Str.Close()
        Return b
    End Function
    ''' <summary>
    ''' Path needs a "." in its file name, since LastIndexOf returning -1 makes Substring throw; for
    ''' "C:\a\b.mis" the result is mName "b" and mRep "C:\a\".
    ''' </summary>
    Friend Sub GetFileInfo(ByVal Path As String)
        Dim Fi As New IO.FileInfo(Path)
        mName = Fi.Name.Substring(0, Fi.Name.LastIndexOf("."))
        mRep = Fi.DirectoryName & "\"
        If IO.File.Exists(mRep & mName & ".misx") Then
            If GetMISX() Then IsMISX = True
        End If
    End Sub
    ''' <summary>
    ''' GetFileInfo must have run first, because the path is rebuilt from mRep and mName.
    ''' </summary>
    Public Sub Ouvre()
        B = GetByteArray(mRep & mName & ".mis")
        TraiteBytes()
    End Sub
    Public Sub Ouvre(ByVal Str As System.IO.Stream)
        B = GetByteArray(Str)
        TraiteBytes()
    End Sub
    ''' <summary>
    ''' Every tag the loop recognises hands off to a reader that returns the offset after its item.
    ''' Subtracting 4 cancels the loop's Step, so the next word read is exactly that offset. Any
    ''' other word, including 0, moves the scan on by 4 bytes.
    ''' </summary>
    Public Sub TraiteBytes()
        Symbol = New MySymbole
        Dim i As Integer
        ' Stops 8 bytes short of the end so that ToInt32 at i always has 4 bytes to read; a buffer
        ' under 8 bytes gives an empty symbol. Example: an 8-byte header then one 5-point polygon.
        ' At i = 0 GetHeader returns 8, so i becomes 4 and then 8. GetPolygone(8) returns 236, so
        ' i becomes 232 and then 236.
        For i = 0 To B.Length - 8 Step 4
            Select Case BitConverter.ToInt32(B, i)
                ' An empty case: the MultiPoint tag is matched but only stepped over by 4 bytes.
                Case ShapesEnum.MultiPoint
                Case ShapesEnum.Polygon
                    i = GetPolygone(i) - 4
                Case ShapesEnum.PolyLine
                    i = GetPolyLine(i) - 4
                Case ShapesEnum.Flux
                    i = GetPolyLineFlu(i) - 4
                Case ShapesEnum.Arc
                    i = GetArc(i) - 4
                Case ShapesEnum.Ellipse
                    i = GetEllipse(i) - 4
                Case ShapesEnum.Rectangle
                    i = GetRectangle(i) - 4
                Case ShapesEnum.Texte
                    i = GetTexte(i) - 4
                Case ShapesEnum.Header
                    i = GetHeader(i) - 4
                Case ShapesEnum.Image
                    i = GetImage(i) - 4
                Case ShapesEnum.MasqueRectangle
                    i = GetMasqueRectangle(i) - 4
                Case ShapesEnum.MasqueEllipse
                    i = GetMasqueEllipse(i) - 4
                Case ShapesEnum.MasquePolygon
                    i = GetMasquePolygone(i) - 4
            End Select
        Next
    End Sub
#Region "Header"
    ''' <summary>
    ''' The flag byte at +29 is expanded by GetBool. Only when its first flag is set are the colours
    ''' (+69 to +74), gradient (+75), hatch (+76) and opacity (+77) read; otherwise a default
    ''' MyInterieur is returned.
    ''' </summary>
    Private Function GetBack(ByVal Index As Integer) As MyInterieur
        Dim Fond As New MyInterieur
        Dim tb() As Boolean = GetBool(B(Index + 29))
        If tb(0) Then
            Fond.IsBack = tb(1)
            Fond.Col1 = Color.FromArgb(B(Index + 69), B(Index + 70), B(Index + 71))
            Fond.Col2 = Color.FromArgb(B(Index + 72), B(Index + 73), B(Index + 74))
            ' Flags 2 and 3 override the colour just read with Color.Transparent, so the stored
            ' RGB bytes are ignored for that colour.
            If tb(2) Then Fond.Col1 = Color.Transparent
            If tb(3) Then Fond.Col2 = Color.Transparent
            Fond.IsHachure = tb(4)
            Fond.IsDegrade = tb(5)
            Fond.BackDegrade = B(Index + 75)
            Fond.TypeHachure = B(Index + 76)
            ' The centre bytes at +67 and +68 are read only when BackDegrade is 6; for any other
            ' value Centre keeps its default.
            If Fond.BackDegrade = 6 Then
                Fond.Centre = New Point(B(Index + 67), B(Index + 68))
            End If
            Fond.Opacite = B(Index + 77)
        End If
        Return Fond
    End Function
    ''' <summary>
    ''' Index points just after the item's two corner points. The layout from there is OriWidth,
    ''' OriHeight and opacity as Int32 at +0, +4 and +8, RGB at +12 to +14, flags at +15, the data
    ''' length at +16 and the data from +20. The return value is the offset after the data.
    ''' </summary>
    Private Function GetImageHeader(ByVal Index As Integer, ByVal Im As MySymboleItemImage) As Integer
        Im.OriWidth = BitConverter.ToInt32(B, Index)
        Im.OriHeight = BitConverter.ToInt32(B, Index + 4)
        Im.Opacite = BitConverter.ToInt32(B, Index + 8)
        Im.ColorTransparent = Color.FromArgb(B(Index + 12), B(Index + 13), B(Index + 14))
        Dim tB() As Boolean = GetBool(B(Index + 15))
        Im.Visible = tB(0)
        Im.ConserveProportion = tB(1)
        Im.IsTransparent = tB(2)
        Dim podb As Integer = BitConverter.ToInt32(B, Index + 16)
        ' A negative length, or one running past the end of B, is treated as 0. That gives an
        ' empty array through tBytes(-1) and a return value of Index + 20 instead of a read out of
        ' range.
        If podb < 0 OrElse podb > B.Length - Index - 20 Then podb = 0
        Dim tBytes(podb - 1) As Byte
        Dim i As Integer = 0
        ' FullPath is cleared, so a loaded image is described by mBytes alone.
        Im.FullPath = ""
        For i = 0 To podb - 1
            tBytes(i) = B(Index + 20 + i)
        Next
        Im.mBytes = tBytes
        Return Index + 20 + podb
    End Function
    ''' <summary>
    ''' The style is at +102, the size at +103 as a whole byte (0 to 255), the name length in bytes
    ''' at +104, and the name as UTF-16 characters from +105, 2 bytes each. A length of 8 gives a
    ''' 4-character name. The Font constructor throws on a size of 0.
    ''' </summary>
    Private Function GetFont(ByVal Index As Integer) As Font
        Dim fs As FontStyle = B(Index + 102)
        Dim Size As Byte = B(Index + 103)
        Dim PODB As Byte = B(Index + 104)
        Dim i As Integer = 0
        Dim name As String = ""
        For i = 0 To PODB - 1 Step 2
            Dim v As Char = BitConverter.ToChar(B, Index + 105 + i)
            name += v
        Next
        Dim f As New Font(name, Size, fs)
        Return f
    End Function
    ''' <summary>
    ''' The flag byte at +30 gates the rest, as in GetBack. The colours are at +80 to +85, six Int16
    ''' widths and spacings at +86 to +97, and single bytes at +98 and +99, all inside the 100-byte
    ''' item header.
    ''' </summary>
    Private Function GetBord(ByVal Index As Integer) As MyBord
        Dim B1 As New MyBord
        Dim tb() As Boolean = GetBool(B(Index + 30))
        If tb(0) Then
            B1.IsBord = tb(1)
            B1.Color1 = Color.FromArgb(B(Index + 80), B(Index + 81), B(Index + 82))
            B1.Color2 = Color.FromArgb(B(Index + 83), B(Index + 84), B(Index + 85))
            B1.DWidth1 = BitConverter.ToInt16(B, Index + 86)
            B1.DWidth2 = BitConverter.ToInt16(B, Index + 88)
            B1.Espace1 = BitConverter.ToInt16(B, Index + 90)
            B1.Espace2 = BitConverter.ToInt16(B, Index + 92)
            B1.EspaceDot = BitConverter.ToInt16(B, Index + 94)
            B1.LongueurDot = BitConverter.ToInt16(B, Index + 96)
            B1.Pointille = B(Index + 98)
            B1.mType = B(Index + 99)
        End If
        Return B1
    End Function
    ''' <summary>
    ''' The text item header written by SetHEADERSItemTexte, read back into a title: arc tension at
    ''' +8, fill and border, alignment and position at +16 and +17, 3D and text colours, 3D width,
    ''' flags at +26, arc sign, then the font. The text itself follows and is read by GetTexte.
    ''' </summary>
    Private Function GetTextHeader(ByVal Index As Integer) As Titres.MyTitre
        Dim T As New Titres.MyTitre
        ' The word at +8 goes to Arc.Tension. SetHEADERSItemTexte writes there the arc tension
        ' when an arc exists and the item Tension otherwise.
        T.Arc.Tension = BitConverter.ToInt32(B, Index + 8)
        T.Back.Interieur = GetBack(Index)
        T.Back.Bord = GetBord(Index)
        T.Align = CType(B(Index + 16), StringAlignment)
        T.Automatique = CType(B(Index + 17), Titres.MyTitre.TextePosition)
        T.Color3D = Color.FromArgb(B(Index + 18), B(Index + 19), B(Index + 20))
        T.ForeColor = Color.FromArgb(B(Index + 21), B(Index + 22), B(Index + 23))
        T.Epaisseur3D = BitConverter.ToInt16(B, Index + 24)
        Dim tb() As Boolean = GetBool(B(Index + 26))
        T.Is3D = tb(0)
        T.IsArc = tb(1)
        ' The arc sign is read only for 3D text; otherwise Arc.Signe keeps its default value.
        If T.Is3D Then T.Arc.Signe = BitConverter.ToInt16(B, Index + 27)
        T.F = GetFont(Index)
        Return T
    End Function
    ''' <summary>
    ''' Writes the fill into the item header t, at the offsets GetBack reads.
    ''' </summary>
    Private Sub SetBackHeader(ByRef t() As Byte, ByVal Back As MyInterieur)
        Back.SetBytes(t)
    End Sub
    ''' <summary>
    ''' Writes the border into the item header t, at the offsets GetBord reads.
    ''' </summary>
    Private Sub SetBordHeader(ByRef t() As Byte, ByVal Bord As MyBord)
        Bord.SetBytes(t)
    End Sub
    ''' <summary>
    ''' GetRotation and GetTension read the Int32 words at +4 and +8 of the item header, where
    ''' SetHEADERSItem writes Rotation and Tension.
    ''' </summary>
    Private Function GetRotation(ByVal Index As Integer) As Integer
        Dim Rot As Integer = BitConverter.ToInt32(B, Index + 4)
        Return Rot
    End Function
    Private Function GetTension(ByVal Index As Integer) As Integer
        Dim Tension As Integer = BitConverter.ToInt32(B, Index + 8)
        Return Tension
    End Function
#End Region
#Region "Get Item"
    ''' <summary>
    ''' Returns the number of points in one partition from the table of start indices. Example:
    ''' DebPart {0, 3, 7} with 10 points gives 3 for partition 0 and 4 for partition 1. Partition 2
    ''' gives 10 - 3 - 4 = 3. With a single partition, every point belongs to it.
    ''' </summary>
    Private Function NbPts(ByVal Partition As Integer, ByVal DebPart() As Integer, ByVal NbPoints As Integer) As Integer
        If DebPart.Length = 1 Then Return NbPoints
        If Partition < DebPart.Length - 1 Then Return DebPart(Partition + 1) - DebPart(Partition)
        ' A Partition beyond the table matches no branch, and the function then returns Integer's
        ' default value, 0.
        If Partition = DebPart.Length - 1 Then
            Dim cmp As Integer = NbPoints
            Dim i As Integer
            For i = 0 To Partition - 1
                cmp -= (DebPart(i + 1) - DebPart(i))
            Next
            Return cmp
        End If
    End Function
    ''' <summary>
    ''' Matches the 8-byte block SetHEADERMIS writes: the tag, the Smooth byte at +4 and three
    ''' unused bytes, so the next item starts at Pos + 8.
    ''' </summary>
    Public Function GetHeader(ByVal Pos As Integer) As Integer
        Symbol.Smooth = B(Pos + 4)
        Index = Pos + 8
        Return Index
    End Function
    ''' <summary>
    ''' Item layout, counted from the item start: a 100-byte header, then a repeated tag at +100,
    ''' exclusion bytes from +104, the partition count at +136, the point count at +140, the
    ''' partition start indices from +144, and then X,Y pairs of Double. Every shape reader below
    ''' shares this layout and differs only in the item class and in whether Tension is taken from
    ''' the header.
    ''' </summary>
    Public Function GetPolygone(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemPolygone
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
            .Tension = GetTension(Pos)
        End With
        ' From here on, Pos points past the header, so Pos + 36 is item start + 136.
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        ' Each guard returns Pos + 4 (item start + 104) without adding an item, and TraiteBytes
        ' resumes scanning there. The third guard keeps every read below inside B. Example: 2
        ' partitions and 10 points need Pos + 44 + 8 + 160 bytes.
        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ' With 0 partitions, ReDim gives an empty TabP. No partition start is ever met, and all
        ' points go straight into the MyPoint created below.
        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            ' When point i reaches the next start index in TabP, the point list gets a fresh
            ' MyTriPointArray and the exclusion flag comes from byte Pos + 4 + k for partition k.
            ' Files from SaveSymbol hold one partition starting at 0, so this runs once, at i = 0.
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            ' Points are X,Y Double pairs, 16 bytes each, counted from the end of the partition
            ' table.
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        ' For one partition and 5 points, the cursor ends at item start + 100 + 44 + 4 + 80, which
        ' is item start + 228.
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout, guards and partition handling as GetPolygone. It builds a MySymboleItemReseau
    ''' and takes both Rotation and Tension from the header.
    ''' </summary>
    Public Function GetPolyLine(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemReseau
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
            .Tension = GetTension(Pos)
        End With
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout as GetPolygone, but only Rotation is taken, so the Tension word that
    ''' SetHEADERSItem writes at +8 is ignored.
    ''' </summary>
    Public Function GetRectangle(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemRectangle
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
        End With
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout as GetPolygone; it builds a MySymboleItemMasqueRectangle and, as with
    ''' GetRectangle, takes Rotation but not Tension.
    ''' </summary>
    Public Function GetMasqueRectangle(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemMasqueRectangle
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
        End With
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout as GetPolygone; it builds a MySymboleItemMasqueEllipse and takes Rotation but
    ''' not Tension.
    ''' </summary>
    Public Function GetMasqueEllipse(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemMasqueEllipse
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
        End With
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout as GetPolygone; it builds a MySymboleItemMasquePolygone and takes both Rotation
    ''' and Tension.
    ''' </summary>
    Public Function GetMasquePolygone(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemMasquePolygone
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
            .Tension = GetTension(Pos)
        End With
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout as GetPolygone; it builds a MySymboleItemEllipse and takes Rotation but not
    ''' Tension.
    ''' </summary>
    Public Function GetEllipse(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemEllipse
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
        End With
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout as GetPolygone; it builds a MySymboleItemArc and takes Rotation but not Tension.
    ''' </summary>
    Public Function GetArc(ByVal Pos As Integer) As Integer
        Dim i, CptPartition As Integer
        Dim TabP() As Integer
        Dim NbPtsTotal, NbPartitionTotal As Integer
        Dim c As New MySymboleItemArc
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
        End With
        Pos += 100
        NbPartitionTotal = BitConverter.ToInt32(B, Pos + 36)
        NbPtsTotal = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        c.Points = New MyPoint

        Dim cpt As Integer = 0
        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Same layout as GetPolygone; it builds a MySymboleItemFlu and takes Rotation and Tension. Its
    ''' counters are reset explicitly before the point loop.
    ''' </summary>
    Public Function GetPolyLineFlu(ByVal Pos As Integer) As Integer

        Dim i, CptPartition, cpt As Integer
        Dim TabP() As Integer
        Dim c As New MySymboleItemFlu
        With c
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
            .Tension = GetTension(Pos)
        End With
        Pos += 100
        Dim NbPartitionTotal As Integer = BitConverter.ToInt32(B, Pos + 36)
        Dim NbPtsTotal As Integer = BitConverter.ToInt32(B, Pos + 40)

        If NbPartitionTotal > 1000 Or NbPartitionTotal < 0 Then Return Pos + 4
        If NbPtsTotal > 10 ^ 5 Or NbPtsTotal < 0 Then Return Pos + 4
        If Pos + 44 + NbPartitionTotal * 4 + NbPtsTotal * 16 > B.Length Then Return Pos + 4

        ReDim TabP(NbPartitionTotal - 1)
        For i = 0 To NbPartitionTotal - 1
            TabP(i) = BitConverter.ToInt32(B, Pos + 44 + (4 * i))
        Next
        Index = Pos + 44 + NbPartitionTotal * 4
        cpt = 0
        CptPartition = 0
        c.Points = New MyPoint

        For i = 0 To NbPtsTotal - 1
            If CptPartition < TabP.Length Then
                If i >= TabP(CptPartition) Then
                    CptPartition += 1
                    Dim tNbPts As Integer = NbPts(CptPartition - 1, TabP, NbPtsTotal)
                    c.Points.mOp = New Parseur.GeoProjections.MyTriPointArray()
                    c.Points.IsExclude = False
                    If B(Pos + 4 + CptPartition - 1) = 1 Then c.Points.IsExclude = True
                    cpt = 0
                End If
            End If
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            c.Points.AddPoint(v1, v2, False)
            cpt += 1
        Next
        Index = Index + NbPtsTotal * 16

        Symbol.Add(c)
        Return Index

    End Function
    ''' <summary>
    ''' Text items have a 200-byte header instead of 100, with the text's byte count at +100. The
    ''' characters follow from +200 as UTF-16, 2 bytes each.
    ''' </summary>
    Public Function GetTexte(ByVal Pos As Integer) As Integer
        Dim i As Integer
        Dim c As New MySymboleItemTexte
        c.Texte = GetTextHeader(Pos)
        ' The position is stored as two Int16 values at +12 and +14, so it round-trips only as
        ' whole numbers within the Int16 range.
        Dim v1 As Int16 = BitConverter.ToInt16(B, Pos + 12)
        Dim v2 As Int16 = BitConverter.ToInt16(B, Pos + 14)
        c.Points = New MyPoint
        c.Points.AddPoint(New Parseur.GeoProjections.MyTriPoint(v1, v2), True)
        ' Podb is a byte count at 2 bytes per character. For "Abc", Podb is 6, three characters
        ' are read, and the next item starts at Pos + 206.
        Dim Podb As Int16 = BitConverter.ToInt16(B, Pos + 100)
        c.Texte.MacroTexte = ""
        For i = 0 To Podb - 1 Step 2
            Dim v As Char = BitConverter.ToChar(B, Pos + 200 + i)
            c.Texte.MacroTexte += v
        Next
        ' Texte and MacroTexte start out holding the same string.
        c.Texte.Texte = c.Texte.MacroTexte
        Index = Pos + 200 + Podb
        Symbol.Add(c)
        Return Index
    End Function
    ''' <summary>
    ''' Reads the 100-byte header, then two corner points (32 bytes) at item start + 100.
    ''' GetImageHeader then reads the image block from item start + 132 and returns the offset after
    ''' the image bytes.
    ''' </summary>
    Public Function GetImage(ByVal Pos As Integer) As Integer
        Dim im As New MySymboleItemImage
        With im
            .Back.Interieur = GetBack(Pos)
            .Back.Bord = GetBord(Pos)
            .Rotation = GetRotation(Pos)
        End With
        Pos += 100
        Index = Pos
        ' Exactly two points are read, matching the two written by SetHEADERSItemImage.
        For i As Integer = 0 To 1
            Dim v1 As Double = BitConverter.ToDouble(B, Index + (i * 16))
            Dim v2 As Double = BitConverter.ToDouble(B, Index + 8 + (i * 16))
            im.Points.AddPoint(v1, v2, False)
        Next
        Index = Index + 32
        Index = GetImageHeader(Index, im)
        Symbol.Add(im)
        Return Index
    End Function
    ''' <summary>
    ''' The bitmap is saved in BMP format and then disposed, so the caller must not use bmp after
    ''' this call.
    ''' </summary>
    Private Function GetBytesFromBitmap(ByVal bmp As System.Drawing.Bitmap) As Byte()
        Dim Str As New System.IO.MemoryStream
        bmp.Save(Str, Imaging.ImageFormat.Bmp)
        Dim BF() As Byte = Str.ToArray
        bmp.Dispose()
        Str.Close()
        Return BF
    End Function
    ''' <summary>
    ''' The MemoryStream is left open, since a Bitmap loaded from a stream keeps reading from it
    ''' while the bitmap is in use.
    ''' </summary>
    Private Function GetImageFromBytes(ByVal bmpBytes As Byte()) As System.Drawing.Bitmap
        Dim Str As New System.IO.MemoryStream(bmpBytes)
        Dim bmImage As System.Drawing.Bitmap = _
         System.Drawing.Bitmap.FromStream(Str)
        Return bmImage
    End Function
#End Region

    ''' <summary>
    ''' Creates or truncates Fichier and writes the file header, then each item in position order
    ''' through the shared FWMIS. The Finally block closes the stream and writer even when a Set*
    ''' method throws.
    ''' </summary>
    Public Sub SaveSymbol(ByVal Fichier As String, ByVal S As MySymbole)
        FSMIS = New System.IO.FileStream(Fichier, IO.FileMode.Create, IO.FileAccess.Write)
        FWMIS = New IO.BinaryWriter(FSMIS)
        Try
            SetHEADERMIS(S)
            Dim i As Integer
            For i = 0 To S.Count - 1
                Dim It As ISymboleItem = S.ItemByPosition(i)
                ' A text item without a Texte title is skipped. An image item is written only when
                ' its FullPath file exists or it holds mBytes. Every other item goes through the
                ' generic point writer.
                If It.TypeItem = ShapesEnum.Texte Then
                    If CType(It, MySymboleItemTexte).Texte IsNot Nothing Then SetHEADERSItemTexte(CType(It, MySymboleItemTexte))
                ElseIf It.TypeItem = ShapesEnum.Image Then
                    If IO.File.Exists(CType(It, MySymboleItemImage).FullPath) OrElse CType(It, MySymboleItemImage).mBytes IsNot Nothing Then SetHEADERSItemImage(CType(It, MySymboleItemImage))
                Else
                    SetHEADERSItem(It)
                End If
            Next
        Finally
            FSMIS.Close()
            FWMIS.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the 8-byte block that GetHeader reads: the Header tag 10 as an Int32, the Smooth byte
    ''' at +4, and zeros at +5 to +7.
    ''' </summary>
    Private Sub SetHEADERMIS(ByVal S As MySymbole)
        Dim t(7) As Byte
        Dim tB() As Byte = BitConverter.GetBytes(10)
        Dim i As Integer
        For i = 0 To tB.Length - 1
            t(0 + i) = tB(i)
        Next
        t(4) = S.Smooth
        FWMIS.Write(t)
    End Sub
#Region "Set Items"
    ''' <summary>
    ''' Writes the 100-byte header (tag, rotation at +4, tension at +8, fill and border) followed by
    ''' the point body in the layout GetPolygone reads.
    ''' </summary>
    Private Sub SetHEADERSItem(ByVal S As ISymboleItem)
        Dim t(99) As Byte
        Dim i As Integer
        Dim tB() As Byte = BitConverter.GetBytes(CInt(S.TypeItem))
        For i = 0 To tB.Length - 1
            t(0 + i) = tB(i)
        Next
        tB = BitConverter.GetBytes(S.Rotation)
        For i = 0 To tB.Length - 1
            t(4 + i) = tB(i)
        Next
        tB = BitConverter.GetBytes(S.Tension)
        For i = 0 To tB.Length - 1
            t(8 + i) = tB(i)
        Next
        SetBackHeader(t, S.Back.Interieur)
        SetBordHeader(t, S.Back.Bord)
        FWMIS.Write(t)
        '------------------------------header generique-----------
        FWMIS.Write(BitConverter.GetBytes(CInt(S.TypeItem)))
        ' These 32 bytes fill item start + 104 to + 135. Only the first byte is set, as the
        ' exclusion flag of the single partition that the readers take from Pos + 4.
        t = New Byte(31) {}
        If S.Points.IsExclude Then t(0) = 1 Else t(0) = 0
        FWMIS.Write(t)
        ' The partition count is always 1, followed by the point count and the start index 0 of
        ' that one partition. All points in mOp are therefore written as a single part.
        FWMIS.Write(BitConverter.GetBytes(1))
        Dim NbPtsTotal As Integer = S.Points.mOp.Length
        FWMIS.Write(BitConverter.GetBytes(NbPtsTotal))
        Dim cpt As Integer = 0
        FWMIS.Write(BitConverter.GetBytes(cpt))
        '------------------------------points----------------------
        For i = 0 To S.Points.mOp.Length - 1
            ' CDbl widens each coordinate to the 8-byte Double the readers expect.
            FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).X)))
            FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).Y)))
        Next
    End Sub
    ''' <summary>
    ''' Writes the same 100-byte header as SetHEADERSItem, then two corner points, then the image
    ''' block that GetImageHeader reads back.
    ''' </summary>
    Private Sub SetHEADERSItemImage(ByVal S As MySymboleItemImage)
        Dim t(99) As Byte
        Dim tbl() As Boolean
        Dim i As Integer
        Dim tB() As Byte = BitConverter.GetBytes(CInt(S.TypeItem))
        For i = 0 To tB.Length - 1
            t(0 + i) = tB(i)
        Next
        tB = BitConverter.GetBytes(S.Rotation)
        For i = 0 To tB.Length - 1
            t(4 + i) = tB(i)
        Next
        tB = BitConverter.GetBytes(S.Tension)
        For i = 0 To tB.Length - 1
            t(8 + i) = tB(i)
        Next
        SetBackHeader(t, S.Back.Interieur)
        SetBordHeader(t, S.Back.Bord)
        FWMIS.Write(t)
        '------------------------------points----------------------
        For i = 0 To 1
            FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).X)))
            FWMIS.Write(BitConverter.GetBytes(CDbl(S.Points.mOp(i).Y)))
        Next

        ' After the points come the three Int32 words, three colour bytes, the flag byte, the
        ' length of mBytes and mBytes itself. This is the order GetImageHeader reads from Index +
        ' 0 to Index + 20 and beyond.
        FWMIS.Write(BitConverter.GetBytes(S.OriWidth))
        FWMIS.Write(BitConverter.GetBytes(S.OriHeight))
        FWMIS.Write(BitConverter.GetBytes(CInt(S.Opacite)))
        FWMIS.Write(S.ColorTransparent.R)
        FWMIS.Write(S.ColorTransparent.G)
        FWMIS.Write(S.ColorTransparent.B)

        tbl = New Boolean(7) {}
        tbl(0) = S.Visible
        tbl(1) = S.ConserveProportion
        tbl(2) = S.IsTransparent
        FWMIS.Write(MyConvert.BoolToByte(tbl))
        '{	header	}
        FWMIS.Write(BitConverter.GetBytes(S.mBytes.Length))
        FWMIS.Write(S.mBytes)
    End Sub
    ''' <summary>
    ''' Builds the 200-byte text header that GetTextHeader, GetFont and GetTexte read, then appends
    ''' the text as UTF-16 characters.
    ''' </summary>
    Private Sub SetHEADERSItemTexte(ByVal S As MySymboleItemTexte)
        Dim t(199) As Byte
        Dim tbl() As Boolean
        Dim i As Integer
        Dim tB() As Byte = BitConverter.GetBytes(CInt(S.TypeItem))
        For i = 0 To tB.Length - 1
            t(0 + i) = tB(i)
        Next
        tB = BitConverter.GetBytes(S.Rotation)
        For i = 0 To tB.Length - 1
            t(4 + i) = tB(i)
        Next
        ' Offset +8 takes the arc tension when an Arc exists and the item Tension otherwise, so
        ' the reader's Arc.Tension receives one of the two.
        If S.Texte.Arc Is Nothing Then
            tB = BitConverter.GetBytes(S.Tension)
            For i = 0 To tB.Length - 1
                t(8 + i) = tB(i)
            Next
        Else
            tB = BitConverter.GetBytes(CInt(S.Texte.Arc.Tension))
            For i = 0 To tB.Length - 1
                t(8 + i) = tB(i)
            Next
        End If
        ' BitConverter.GetBytes(Char) gives 2 bytes, so i2 ends at twice the text length, which is
        ' the byte count GetTexte uses to find the next item.
        Dim i2 As Int16 = 0
        For i = 0 To S.Texte.MacroTexte.Length - 1
            tB = BitConverter.GetBytes(CChar(S.Texte.MacroTexte.Substring(i, 1)))
            For i1 As Integer = 0 To tB.Length - 1
                i2 += 1
            Next
        Next
        tB = BitConverter.GetBytes(i2)
        For i = 0 To tB.Length - 1
            t(100 + i) = tB(i)
        Next
        SetBackHeader(t, S.Texte.Back.Interieur)
        SetBordHeader(t, S.Texte.Back.Bord)
        ' The position is written only when there is a first point; otherwise bytes +12 to +15
        ' stay zero. CShort throws for coordinates outside the Int16 range.
        If S.Points.mOp IsNot Nothing Then
            If S.Points.mOp.Count > 0 Then
                tB = BitConverter.GetBytes(CShort(S.Points.mOp(0).X))
                For i = 0 To tB.Length - 1
                    t(12 + i) = tB(i)
                Next
                tB = BitConverter.GetBytes(CShort(S.Points.mOp(0).Y))
                For i = 0 To tB.Length - 1
                    t(14 + i) = tB(i)
                Next
            End If
        End If
        t(16) = S.Texte.Align
        t(17) = S.Texte.Automatique
        t(18) = S.Texte.Color3D.R
        t(19) = S.Texte.Color3D.G
        t(20) = S.Texte.Color3D.B
        t(21) = S.Texte.ForeColor.R
        t(22) = S.Texte.ForeColor.G
        t(23) = S.Texte.ForeColor.B
        tB = BitConverter.GetBytes(CShort(S.Texte.Epaisseur3D))
        For i = 0 To tB.Length - 1
            t(24 + i) = tB(i)
        Next
        tbl = New Boolean(7) {}
        tbl(0) = S.Texte.Is3D
        tbl(1) = S.Texte.IsArc
        t(26) = MyConvert.BoolToByte(tbl)
        ' The sign is written only for 3D text that has an Arc, which mirrors the Is3D condition
        ' on the reading side.
        If S.Texte.Is3D AndAlso S.Texte.Arc IsNot Nothing Then
            tB = BitConverter.GetBytes(S.Texte.Arc.Signe)
            For i = 0 To tB.Length - 1
                t(27 + i) = tB(i)
            Next
        End If

        ' The style and size each take one byte, so a size above 255 cannot be stored at +103.
        t(102) = S.Texte.F.Style
        t(103) = S.Texte.F.Size
        i2 = 0
        ' The name bytes start at +105 in a 200-byte array, so they fit only up to byte 199, which
        ' is at most 47 characters. The byte count goes to +104 once the loop ends.
        For i = 0 To S.Texte.F.Name.Length - 1
            tB = BitConverter.GetBytes(CChar(S.Texte.F.Name.Substring(i, 1)))
            For i1 As Integer = 0 To tB.Length - 1
                t(105 + i2) = tB(i1)
                i2 += 1
            Next i1
        Next i
        t(104) = i2

        ' The header goes first, and then the text bytes whose count was stored at +100.
        FWMIS.Write(t)
        For i = 0 To S.Texte.MacroTexte.Length - 1
            tB = BitConverter.GetBytes(CChar(S.Texte.MacroTexte.Substring(i, 1)))
            FWMIS.Write(tB)
        Next
    End Sub
#End Region
#Region "Outils"
    ''' <summary>
    ''' Copies T into B from Index onward. B must already hold Index + T.Length bytes, because the
    ''' array is never resized here.
    ''' </summary>
    Private Sub SetByte(ByRef B() As Byte, ByVal Index As Integer, ByVal T() As Byte)
        Dim tIndex As Integer = Index
        Dim i As Integer
        For i = tIndex To Index + T.Length - 1
            B(i) = T(i - Index)
        Next
    End Sub
#End Region
#Region "IDisposable Support"

    ' Cette procédure est ajoutée par Visual Basic pour permettre une implémentation correcte du modèle élimination.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Replaces the loaded buffers with one-element arrays so the large byte arrays can be
        ' released; Symbol and the save stream fields are left as they are.
        If IsNothing(B) = False Then B = New Byte(0) {}
        If IsNothing(TabByteIndex) = False Then TabByteIndex = New Byte(0) {}
    End Sub

#End Region
End Class
End Namespace
