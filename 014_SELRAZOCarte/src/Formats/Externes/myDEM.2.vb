Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Couches.Polygones
Imports SELRAZO.Carte.Couches.Polylignes
Imports SELRAZO.Carte.Couches.Points
Imports SELRAZO.Carte.Formats.MSH
Imports SELRAZO.Parseur.GeoProjections
Imports SELRAZO.Geocodage
Imports SELRAZO.Data
Imports SELRAZO.Parseur
Imports SELRAZO.Utilities
Imports System.IO

Namespace Formats.Externes
''' <summary>
''' Reads altitudes from the .dem grid that sits beside the file. The defaults describe 4800 columns
''' by 6000 rows of 2-byte cells, 0.00833 degrees each, so one row is 9600 bytes.
''' </summary>
Public Class MyDEM
    Inherits System.Object
    Public mName As String          'Nom du fichier sans son extension
    Public mRep As String           'Répertoire du fichier
    Public IsHDR As Boolean
    Public TabByteIndex() As Byte
    Public Index As Integer = 1
    Public NCols As Integer = 4800
    Public NRows As Integer = 6000
    Public TOTALROWBYTES As Integer = 9600
    Public NODATA As Integer = -9999

    Public ULXMAP As Double = -19.99583333333333 ' coordonnee x du milieu (centre) de la 
    'ligne superieure du pixel situe a l'angle superieur gauche de la grille

    Public ULYMAP As Double = 89.99583333333334 'coordonnee y du milieu (centre) de la 
    'ligne superieure du pixel situe a l'angle superieur gauche de la grille

    Public XDIM As Double = 0.00833333333333 'dimension du pixel dans la direction x 
    Public YDIM As Double = 0.00833333333333 'dimension du pixel dans la direction y


    Sub New(ByVal Path As String)

        If File.Exists(Path) Then
            GetFileInfo(Path)
        End If
    End Sub

    Private Sub GetFileInfo(ByVal Path As String)
        Dim inFI As New System.IO.FileInfo(Path)
        mName = inFI.Name.Substring(0, inFI.Name.LastIndexOf("."))
        mRep = inFI.DirectoryName & "\"

        If File.Exists(mRep & mName & ".hdr") Then
            GetHDR()
        End If
    End Sub

    Private Function GetHDR() As MyTable
        Dim inFI As New System.IO.FileInfo(mRep & mName & ".hdr")
    End Function
    Public Function GetAltitude(ByVal Location As MyTriPoint) As Int16
        Dim Index As Integer = GetIndexLocation(Location)
        Dim MyInt16 As Int16 = 0

        ' Opens the file on each call. A negative index, a failed read or NODATA (-9999) all
        ' return 0, so 0 also means "no value".
        If Index > -1 Then
            Dim FS As New System.IO.FileStream(mRep & mName & ".dem", IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read)
            FS.Seek(0, IO.SeekOrigin.Begin)
            Dim myBinary As New BinaryReader(FS)

            Try
                myBinary.BaseStream.Seek(Index, IO.SeekOrigin.Begin)
                Dim myRead(2) As Byte
                myRead = myBinary.ReadBytes(2)
                ' The file is big-endian, so the bytes are reversed on little-endian machines.
                If BitConverter.IsLittleEndian Then Array.Reverse(myRead)
                MyInt16 = System.BitConverter.ToInt16(myRead, 0)
            Catch ex As Exception

            End Try

            myBinary.Close()
            FS.Close()

            If MyInt16 <> NODATA Then
                Return MyInt16
            End If
        End If
        Return 0
    End Function
    Public Function GetIndexLocation(ByVal Location As MyTriPoint) As Integer
        Dim Index As Integer = 1

        ' Integer conversion in VB rounds to the nearest value instead of truncating. Because
        ' ULXMAP and ULYMAP are pixel centres, this picks the nearest cell.
        Dim Ligne As Integer = (ULYMAP - Location.Y) / YDIM
        Dim Colonne As Integer = (Location.X - ULXMAP) / XDIM
        If Colonne >= NCols Then
            Return -1
        End If

        ' For example, X = -19.9125 and Y = 89.9125 give row 10 and column 10, so Index = 2 * (10
        ' * 4800 + 10) = 96020.
        Index = 2 * (Ligne * NCols + Colonne)
        Return Index
    End Function
End Class
End Namespace
