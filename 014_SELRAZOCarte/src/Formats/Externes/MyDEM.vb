Imports System.IO
Imports Selrazo.Utilities
Imports Selrazo.Data
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections

Namespace Formats.Externes
Public Class MyDEM
    Public mName As String
    Public mRep As String
    Public IsHDR As Boolean
    Public TabByteIndex() As Byte
    Public Index As Integer = 1
    Public NCols As Integer = 4800
    Public NRows As Integer = 6000
    ''' <summary>
    ''' Equal to 2 × NCols, since each cell is stored as 2 bytes.
    ''' </summary>
    Public TOTALROWBYTES As Integer = 9600
    Public NODATA As Integer = -9999
    Public ULXMAP As Double = -19.99583333333333
    Public ULYMAP As Double = 89.99583333333334
    Public XDIM As Double = 0.00833333333333
    Public YDIM As Double = 0.00833333333333

    Public Sub New(ByVal Path As String)
        If Not System.IO.File.Exists(Path) Then Exit Sub
        GetFileInfo(Path)
    End Sub
    Private Sub GetFileInfo(ByVal Path As String)
        Dim FI As New FileInfo(Path)
        ' The file name must contain a '.'; Substring throws otherwise.
        mName = FI.Name.Substring(0, FI.Name.LastIndexOf("."))
        mRep = FI.DirectoryName & IO.Path.DirectorySeparatorChar
        If System.IO.File.Exists(mRep & mName & ".hdr") Then
            Dim TH As MyTable = GetHDR()
        End If

    End Sub
    Private Function GetHDR() As MyTable
        Dim FH As New FileInfo(mRep & mName & ".hdr")

    End Function

    Public Function GetAltitude(ByVal Location As MyTriPoint) As Short
        Dim Index As Integer = GetIndexLocation(Location)
        ' A negative index returns 0 without opening the file.
        If Not Index > -1 Then Exit Function
        Dim FS As New FileStream(mRep & mName & ".dem", FileMode.Open, FileAccess.Read, FileShare.Read)

        FS.Seek(0, SeekOrigin.Begin)
        Dim R As BinaryReader = New BinaryReader(FS)
        Dim bytes(2) As Byte
        Try
            R.BaseStream.Seek(Index, SeekOrigin.Begin)
            bytes = R.ReadBytes(2)
            ' The file is big-endian, so the bytes are reversed on little-endian machines. If fewer
            ' than 2 bytes are read past the end, the exception is swallowed and the result stays 0.
            If BitConverter.IsLittleEndian Then Array.Reverse(bytes)
            Dim I As Short = BitConverter.ToInt16(bytes, 0)
            GetAltitude = I
        Catch ex As Exception
        End Try
        R.Close()
        FS.Close()
        ' A cell holding NODATA (-9999) is reported as 0.
        If GetAltitude <> NODATA Then Exit Function
        Return 0
    End Function
    Public Function GetIndexLocation(ByVal Location As MyTriPoint) As Integer
        Dim XmapOffsetByGrid As Integer = 1
        Dim IndexLocation As Integer
        Dim Xindex As Integer
        Dim Yindex As Integer
        ' CInt rounds to the nearest integer, so each location snaps to the nearest grid index.
        ' Locations outside the grid are not clamped; a column past the east edge gives -1.
        Dim ygrid As Integer = CInt((ULYMAP - Location.Y) / YDIM)
        Xindex = CInt((Location.X - ULXMAP) / XDIM)
        If Xindex >= NCols Then Return -1
        ' Gives the byte offset, 2 bytes per cell. For example, row 2 and column 3 give 2
        ' × (2 × 4800 + 3) = 19206.
        IndexLocation = (2 * ((ygrid * NCols) + Xindex))
        Return IndexLocation

    End Function

End Class
End Namespace
