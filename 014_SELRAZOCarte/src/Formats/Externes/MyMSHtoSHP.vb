' Converts a .msh file into an ESRI shapefile pair (.shp geometry and .shx index) named after the
' output path's base name. When a matching .selrazo file is present, it also writes a .dbf
' attribute table. The constructor strips the extensions, then GetFileInfo sets the folder and
' name that Ouvre uses to load the whole .msh into B. TraiteBytes drives the rest: it takes the
' bounds and shape type from the .msh header, builds the map collection Cs, writes both headers,
' then each record. Record sizes come from GetLengthCarte, which must match the bytes WriteCarte
' emits, since the header length, the .shx offsets and each record length all derive from it.
Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Carte.Base
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data
Imports Selrazo.Data.Access
Imports Selrazo.Data.Declarations
Imports Selrazo.Parseur.GeoProjections

Namespace Formats.Externes
Partial Public Class MyMSHtoSHP
    ''' <summary>
    ''' Values are shapefile shape-type codes; TraiteBytes reads one from the .msh header and it is
    ''' copied into the shared header and into every record written.
    ''' </summary>
    Public Enum ShapesEnum
        Point = &H1
        PolyLine = &H3
        Polygon = &H5
        MultiPoint = &H8
    End Enum

    Public Event InfoLog(ByVal Info As String)

    ''' <summary>
    ''' TraiteBytes replaces this default with the type read from the .msh; only Polygon takes the
    ''' OuvreMSH path, and every other value goes through the frame-and-layer path.
    ''' </summary>
    Public Shape As ShapesEnum = ShapesEnum.Polygon
    Public mName As String
    Public mRep As String
    Public TabByteIndex() As Byte
    Public TabIndex() As Integer
    Public TabShapeType() As Integer
    Public B() As Byte
    ''' <summary>
    ''' Extent from the .msh header: Left and Top hold the minimum X and Y, Right and Bottom the
    ''' maximum.
    ''' </summary>
    Public Bounds As MyRectangleF
    Public CBounds As MyRectangleF
    Public IsNewCarte As Boolean = False
    ''' <summary>
    ''' Maps to export, one shapefile record each, in collection order; if it stays Nothing, no
    ''' output file is created.
    ''' </summary>
    Public Cs As MyCartes

    Public RacineSHP As String
    Public RacineMSH As String
    Public FSSHP As FileStream
    Public FWSHP As BinaryWriter
    Public FSSHX As FileStream
    Public FWSHX As BinaryWriter

    Public Sub New(ByVal PathSHP As String, ByVal PathMSH As String)
        ' Each path loses everything from its last dot; a path with no dot makes Substring throw
        ' before any file is touched.
        RacineMSH = PathMSH.Substring(0, PathMSH.LastIndexOf("."))
        RacineSHP = PathSHP.Substring(0, PathSHP.LastIndexOf("."))

        If File.Exists(PathMSH) Then
            Me.GetFileInfo(PathMSH)
            ' Ouvre must follow GetFileInfo, since it builds the .msh path from the mRep and mName
            ' set there.
            Me.Ouvre()
        Else
            Throw New Exception("ERREUR:" & vbTab & "Le fichier " & PathMSH & " n'existe pas.")
        End If
    End Sub
    ''' <summary>
    ''' The attribute table is written only when the .selrazo file has no attribute other than
    ''' Normal. It is built in the temp folder and then copied over any existing .dbf.
    ''' </summary>
    Private Function SetDBF() As Boolean
        Dim FI As New FileInfo(String.Concat(RacineMSH, ".selrazo"))

        If FI.Attributes = FileAttributes.Normal Then
            Dim D As MyDataAccessDBase = MyDataAccessFactory.GetIDataAccess(ProviderEnum.DBASES)
            Dim Tbl As New MyTable()

            Tbl.Fichier = String.Concat(RacineMSH, ".selrazo")

            Dim tempdbf As String = IO.Path.Combine(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("TEMP"), "tempdbf.dbf")

            'MODIF 2008 06 06
            D.CreateDBF(tempdbf, Tbl)

            'copy and erase

            If IO.File.Exists(tempdbf) Then
                'MODIF 2013 01 07
                IO.File.Copy(tempdbf, String.Concat(RacineSHP, ".dbf"), True)
                IO.File.Delete(tempdbf)

            End If

        End If
    End Function

    Private Function GetByteArray(ByVal Path As String) As Byte()
        Dim FS As New FileStream(Path, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)

        FS.Seek(0, SeekOrigin.Begin)

        Dim BR As New BinaryReader(FS)
        Dim B(CInt(BR.BaseStream.Length)) As Byte

        BR.BaseStream.Seek(0, SeekOrigin.Begin)
        B = BR.ReadBytes(CInt(BR.BaseStream.Length))
        BR.Close()
        FS.Close()

        Return B
    End Function

    Private Sub GetFileInfo(ByVal Path As String)
        Dim FI As New FileInfo(Path)

        If FI.Attributes <> FileAttributes.ReadOnly Then 'Permet de ne pas faire de traitement sur un objet SVN
            ' The test is exact equality, so only a file whose attributes are ReadOnly alone is
            ' skipped; ReadOnly combined with any other flag still goes through.
            Me.mName = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
            Me.mRep = FI.DirectoryName & IO.Path.DirectorySeparatorChar

            If File.Exists(Me.mRep & Me.mName & ".selrazo") = True Then
                SetDBF()
            End If
        End If
    End Sub

    Public Sub Ouvre()

        Me.B = GetByteArray(Me.mRep & Me.mName & ".msh")
        Me.TraiteBytes()

    End Sub

    Public Sub TraiteBytes()
        ' Bounds must be read first, because the frame below and SetHEADERS both use them.
        Me.GetBounds()

        Me.Shape = System.BitConverter.ToInt32(B, 32)

        If Shape <> ShapesEnum.Polygon Then
            ' For non-polygon input, the first record is a closed rectangle around the header
            ' bounds, named Cadre, and the file's items follow it.
            Cs = New MyCartes
            Dim Cframe As New MyCarte
            Cframe.Identifiant = "Cadre"
            Cframe.mPts("0").AddPoint(Bounds.Left, Bounds.Top, False)
            Cframe.mPts("0").AddPoint(Bounds.Right, Bounds.Top, False)
            Cframe.mPts("0").AddPoint(Bounds.Right, Bounds.Bottom, False)
            Cframe.mPts("0").AddPoint(Bounds.Left, Bounds.Bottom, False)
            Cframe.mPts("0").AddPoint(Bounds.Left, Bounds.Top, True)
            Cframe.SetReelBounds()
            Cs.Add(Cframe, False)
            Cs.SetOrigineBounds()

            Me.AjouteMSH(RacineMSH & ".msh", "")
            ' The file's lines or points, read as a layer of the frame's map, follow the frame as its items.
            Dim Couche As Couches.MyCoucheFactory = Cs.mListeCouches.FirstOrNothing
            Couche.OpenPTS()
            For Each Item As Couches.MyCoucheItemFactory In Couche
                Item.OpenPTS()
                Dim C As New MyCarte
                ' A town becomes a one-point map at its position; any other item is cast to
                ' MyReseau and its parts become the map's parts, so another item type makes the
                ' cast throw.
                If TypeOf Item Is Couches.MyVille Then
                    C.mPts("0").AddPoint(Item.GetPosition, True)
                Else
                    C.mPts = CType(Item, Couches.MyReseau).mPts
                End If
                C.SetReelBounds()
                Cs.Add(C, False)
            Next
        Else
            ' For polygon input, MyMSH builds the whole collection, which replaces Cs.
            Me.OuvreMSH(RacineMSH & ".msh", "")
            If Cs IsNot Nothing Then
                Cs.SetOrigineBounds()
            End If
        End If

        If Cs IsNot Nothing Then
            SetHEADERS()
            ' Offsets in the .shx are in 16-bit words, and the first record starts after the
            ' 100-byte header, at word 50. Example: a 136-byte record moves the next offset to 50
            ' + 68 = 118. Its content length, as in the .shp record header, is in words too and
            ' leaves out the 8-byte record header: (136 - 8) / 2 = 64.
            Dim FirstByte As Integer = 50
            Dim i As Integer

            For i = 0 To Cs.Count - 1
                Dim TabByte1 As Byte() = BitConverter.GetBytes(FirstByte)
                Array.Reverse(TabByte1)
                FWSHX.Write(TabByte1)

                Dim LenCarte As Integer = GetLengthCarte(Cs.Item(i))

                ' VB's / gives a Double that is converted back to Integer; GetLengthCarte always
                ' returns an even count, so the halving is exact.
                FirstByte += (LenCarte / 2)

                Dim TabByte2 As Byte() = BitConverter.GetBytes(CInt((LenCarte - 8) / 2))
                Array.Reverse(TabByte2)
                FWSHX.Write(TabByte2)

                WriteCarte(Cs, i)
            Next i

            FWSHP.Close()
            FSSHP.Close()

            FWSHX.Close()
            FSSHX.Close()
        End If
    End Sub

    ''' <summary>
    ''' Total .shp size in bytes is the 100-byte header plus every record. Example: records of 136
    ''' and 172 bytes give 408, written in the header as 204 words.
    ''' </summary>
    Private Function GetLengthFile() As Integer
        Dim i As Integer
        Dim Length As Integer = 100

        For i = 0 To Cs.Count - 1
            Length += GetLengthCarte(Cs(i))
        Next i

        Return Length
    End Function

    ''' <summary>
    ''' Counts the bytes one record takes in the .shp, record header included: 52 fixed bytes (8
    ''' record header, 4 type, 32 box, 4 part count, 4 point count), plus 4 per part start index and
    ''' 16 per X,Y point. Example: parts of 4 and 3 points give 52 + 8 + 112 = 172.
    ''' </summary>
    Private Function GetLengthCarte(ByVal C As MyCarte) As Integer
        'POINTS
        Dim Length As Integer = 52 + (4 * C.mPts.Count)
        Dim NbrPoint As Integer = 0
        Dim i As Integer

        For i = 0 To C.mPts.Count - 1
            NbrPoint += C.mPts(i).mOp.Length
        Next i

        Length += (NbrPoint * 16)

        Return Length
    End Function

    ''' <summary>
    ''' Both files get the same 100-byte header but for the file length, and are created or
    ''' truncated here. Bytes 4-23 and 68-99 stay zero.
    ''' </summary>
    Private Sub SetHEADERS()
        FSSHP = New FileStream(RacineSHP & ".shp", FileMode.Create, FileAccess.Write)
        FWSHP = New BinaryWriter(FSSHP)
        FSSHX = New FileStream(RacineSHP & ".shx", FileMode.Create, FileAccess.Write)
        FWSHX = New BinaryWriter(FSSHX)

        Dim TabHDRSHP(99) As Byte

        'FileCode
        Dim FirstInt As Integer
        Dim i As Integer
        ' File code and file length are stored big-endian, so their bytes are copied in reverse;
        ' version, shape type and bounds keep BitConverter's order.
        Dim TabByte As Byte() = BitConverter.GetBytes(9994)

        For i = 0 To TabByte.Length - 1
            TabHDRSHP(0 + i) = TabByte(TabByte.Length - 1 - i)
        Next i

        'File Length
        FirstInt = CInt(GetLengthFile() / 2)
        TabByte = BitConverter.GetBytes(FirstInt)
        For i = 0 To TabByte.Length - 1
            TabHDRSHP(24 + i) = TabByte(TabByte.Length - 1 - i)
        Next i

        'Version
        TabByte = BitConverter.GetBytes(1000)
        For i = 0 To TabByte.Length - 1
            TabHDRSHP(28 + i) = TabByte(i)
        Next i

        'Shape type
        TabByte = BitConverter.GetBytes(Shape)
        For i = 0 To TabByte.Length - 1
            TabHDRSHP(32 + i) = TabByte(i)
        Next i

        'Xmin
        TabByte = BitConverter.GetBytes(Bounds.Left)
        For i = 0 To TabByte.Length - 1
            TabHDRSHP(36 + i) = TabByte(i)
        Next i

        'Ymin
        TabByte = BitConverter.GetBytes(Bounds.Top)
        For i = 0 To TabByte.Length - 1
            TabHDRSHP(44 + i) = TabByte(i)
        Next i

        'Xmax
        TabByte = BitConverter.GetBytes(Bounds.Right)
        For i = 0 To TabByte.Length - 1
            TabHDRSHP(52 + i) = TabByte(i)
        Next i

        'Ymax
        TabByte = BitConverter.GetBytes(Bounds.Bottom)
        For i = 0 To TabByte.Length - 1
            TabHDRSHP(60 + i) = TabByte(i)
        Next i

        ' The same buffer is reused for the .shx, with only the length at byte 24 overwritten.
        FWSHP.Write(TabHDRSHP)
        ' The .shx gives its own length in words: the header, then 8 bytes an entry.
        TabByte = BitConverter.GetBytes(50 + 4 * Cs.Count)
        ' Example: 3 records give 50 + 12 = 62 words, that is 124 bytes.
        Array.Reverse(TabByte)
        Array.Copy(TabByte, 0, TabHDRSHP, 24, 4)
        FWSHX.Write(TabHDRSHP)
    End Sub

    Private Sub GetBounds()
        ' Bytes 36 to 67 of the .msh header hold Xmin, Ymin, Xmax and Ymax as doubles, the same
        ' layout SetHEADERS writes back.
        Dim sX As Double = BitConverter.ToDouble(B, 36)
        Dim sY As Double = BitConverter.ToDouble(B, 44)
        Dim right As Double = BitConverter.ToDouble(B, 52)
        Dim bottom As Double = BitConverter.ToDouble(B, 60)

        Bounds = New MyRectangleF(sX, sY, right - sX, bottom - sY)
    End Sub

    Public Sub OuvreMSH(ByVal Path As String, ByVal NomCouche As String)
        Dim MSH As New MyMSH

        Try
            ' A failure is shown as a warning and swallowed; Cs then keeps its previous value,
            ' which TraiteBytes tests for Nothing.
            MSH.Lance(Path, NomCouche, False)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)

            Exit Sub
        End Try

        Cs = MSH.Cs
    End Sub

    Public Sub AjouteMSH(ByVal Path As String, ByVal NomCouche As String)
        Dim MSH As New MyMSH

        Try
            ' Loads the file as a layer into the current Cs, which TraiteBytes has already created
            ' around the frame; a failure is only shown as a warning.
            MSH.Lance(Cs, Path, NomCouche)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)

            Exit Sub
        End Try
    End Sub

    Protected Sub onInfolog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

    Public Sub WriteCarte(ByVal Cs As MyCartes, ByVal index As Integer)
        Dim Carte As MyCarte = Cs.Item(index)
        Dim i As Integer
        Dim Tab1 As Byte()

        'NumRecord
        Tab1 = BitConverter.GetBytes(index + 1)
        Array.Reverse(Tab1)
        FWSHP.Write(Tab1)

        'Record Content Length
        Dim Length As Integer = CInt((GetLengthCarte(Carte) - 8) / 2)

        Tab1 = BitConverter.GetBytes(Length)
        Array.Reverse(Tab1)
        FWSHP.Write(Tab1)

        'Type de forme
        FWSHP.Write(BitConverter.GetBytes(Me.Shape))

        'Boite englobante
        Dim bound As MyRectangleF = Carte.Bounds

        FWSHP.Write(BitConverter.GetBytes(bound.X))
        FWSHP.Write(BitConverter.GetBytes(bound.Y))
        FWSHP.Write(BitConverter.GetBytes(bound.Right))
        FWSHP.Write(BitConverter.GetBytes(bound.Bottom))

        FWSHP.Write(BitConverter.GetBytes(Carte.mPts.Count))

        Dim j As Integer
        Dim NbrPoint As Integer = 0

        For j = 0 To Carte.mPts.Count - 1
            NbrPoint += Carte.mPts.Item(j).mOp.Length
        Next j

        FWSHP.Write(BitConverter.GetBytes(NbrPoint))

        NbrPoint = 0

        ' Each part's start index is the running point total before it: parts of 4 and 3 points
        ' give 0 and 4.
        For j = 0 To Carte.mPts.Count - 1
            FWSHP.Write(BitConverter.GetBytes(NbrPoint))
            NbrPoint += Carte.mPts.Item(j).mOp.Length
        Next j

        'Boucle sur les points
        Dim k As Integer
        Dim l As Integer
        Dim X As Double
        Dim Y As Double
        Dim Z As Double

        For k = 0 To Carte.mPts.Count - 1
            For l = 0 To Carte.mPts(k).mOp.Length - 1
                X = Carte.mPts(k).mOp(l).X
                Y = Carte.mPts(k).mOp(l).Y
                Z = Double.MinValue

                ' Each point writes 16 bytes, X then Y, matching the 16 per point counted by
                ' GetLengthCarte.
                FWSHP.Write(BitConverter.GetBytes(X))
                FWSHP.Write(BitConverter.GetBytes(Y))
            Next l
        Next k
    End Sub

End Class
End Namespace
