' Archive helpers. DeCompress(String, String) is what the installer uses: it unzips a zip file
' with SharpZipLib into a folder, checking each entry's path through CheminCible. Compress builds
' a zip from a folder and its first level of subfolders. The FileInfo overloads of Compress and
' DeCompress deflate a single file into a ".cmp" copy and back, and CompressLZW round-trips files
' through clsLZW between fixed folders.
Imports System.IO
Imports System.IO.Compression
Imports Microsoft.VisualBasic
Imports ICSharpCode.SharpZipLib.Zip


Public Class MyCompress

    Public Shared Sub Test()

        Dim ddd As String = "E:\Cynorel\Cynorel9_2010\CynorelInstall\Installation\SolbeZo\bin\Debug\Maj"
        Dim di As New DirectoryInfo(ddd)

    End Sub

    ''' <summary>
    ''' Extracts entries in archive order and creates any parent folders the archive does not list.
    ''' One FileStream variable is reused for each file, and Finally closes the last one if an entry
    ''' fails mid-write. A failure leaves the files already written in place.
    ''' </summary>
    Public Shared Sub DeCompress(ByVal zipFilename As String, ByVal extractDir As String)

        Dim s As ZipInputStream = Nothing
        Dim fs As FileStream = Nothing
        Try
            s = New ZipInputStream(New FileStream(zipFilename, FileMode.Open, FileAccess.Read))

            System.IO.Directory.CreateDirectory(extractDir)
            Dim theEntry As ZipEntry = s.GetNextEntry()
            Do While Not theEntry Is Nothing
                If theEntry.IsDirectory Then
                    Directory.CreateDirectory(CheminCible(extractDir, theEntry.Name))
                Else
                    Dim Cible As String = CheminCible(extractDir, theEntry.Name)
                    Dim DirName As String = Path.GetDirectoryName(Cible)
                    If Not Directory.Exists(DirName) Then
                        Directory.CreateDirectory(DirName)
                    End If

                    fs = New FileStream(Cible, FileMode.Create, FileAccess.Write)
                    Dim data(4095) As Byte
                    Dim size As Integer

                    ' Reads until the ZipInputStream returns 0 at the end of the current entry,
                    ' then GetNextEntry moves on to the next one.
                    Do
                        size = s.Read(data, 0, data.Length)
                        fs.Write(data, 0, size)
                    Loop While size <> 0

                    fs.Close()
                End If
                theEntry = s.GetNextEntry
            Loop
        Finally
            If Not s Is Nothing Then
                s.Close()
            End If
            If Not fs Is Nothing Then
                fs.Close()
            End If
        End Try


    End Sub

    ''' <summary>
    ''' Resolves the entry against the extraction folder and rejects any result outside it. For
    ''' example, extractDir C:\App\Extract with entry "..\x.dll" resolves to C:\App\x.dll, which
    ''' does not start with C:\App\Extract\, so IOException is thrown. "Donnees/a.txt" gives
    ''' C:\App\Extract\Donnees\a.txt and passes.
    ''' </summary>
    Private Shared Function CheminCible(ByVal extractDir As String, ByVal entryName As String) As String
        Dim baseDir As String = Path.GetFullPath(extractDir)
        ' The trailing separator keeps a sibling such as C:\App\Extract2 from passing the prefix
        ' test.
        If Not baseDir.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            baseDir = baseDir & Path.DirectorySeparatorChar
        End If
        Dim target As String = Path.GetFullPath(Path.Combine(extractDir, entryName))
        If Not target.StartsWith(baseDir, System.StringComparison.OrdinalIgnoreCase) _
            AndAlso Not String.Equals(target & Path.DirectorySeparatorChar, baseDir, System.StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Entrée d'archive hors du dossier d'extraction : " & entryName)
        End If
        Return target
    End Function
    ''' <summary>
    ''' Stores the files directly in di at the archive root and the files directly in each immediate
    ''' subfolder under "name\". The four-argument overload does not recurse, so deeper folders are
    ''' left out. Level 5 sits midway on SharpZipLib's 0 to 9 scale.
    ''' </summary>
    Public Shared Sub Compress(ByVal ZipFile As String, ByVal di As DirectoryInfo)

        Dim MyZipOutputStream As New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(System.IO.File.Create(ZipFile))
        Try
            MyZipOutputStream.SetLevel(5)
            Compress(ZipFile, di, MyZipOutputStream, "")
            For Each tdi As DirectoryInfo In di.GetDirectories
                Compress(ZipFile, tdi, MyZipOutputStream, tdi.Name & "\")
            Next
        Finally
            MyZipOutputStream.Close()
        End Try


    End Sub
    Public Shared Sub Compress(ByVal ZipFile As String, ByVal di As DirectoryInfo, ByVal MyZipOutputStream As ICSharpCode.SharpZipLib.Zip.ZipOutputStream, ByVal RefDir As String)

        Dim fs As System.IO.FileStream = Nothing
        Dim buffer(4096) As Byte

        For Each fi As System.IO.FileInfo In di.GetFiles

            ' Skips the zip being written when it lies inside di, comparing case-insensitively by
            ' upper-casing both paths.
            If ZipFile.ToUpper <> fi.FullName.ToUpper Then
                fs = System.IO.File.OpenRead(fi.FullName)
                Try
                    Dim ZipEntry As New ZipEntry(RefDir & Path.GetFileName(fi.FullName))
                    MyZipOutputStream.PutNextEntry(ZipEntry)
                    Dim size As Integer = fs.Read(buffer, 0, 4096)
                    Do While size > 0
                        MyZipOutputStream.Write(buffer, 0, size)
                        size = fs.Read(buffer, 0, 4096)
                    Loop
                Finally
                    fs.Close()
                End Try

            End If

        Next

    End Sub


    ''' <summary>
    ''' For each file in di, compresses it into a ".lzw14" file in one fixed folder and then expands
    ''' that file into another fixed folder, so the result can be compared with the source; both
    ''' folders must already exist.
    ''' </summary>
    Public Shared Sub CompressLZW(ByVal di As DirectoryInfo)
        For Each fr In di.GetFiles()

            Dim cmp As New clsLZW
            cmp.brInput = New BinaryReader(File.Open(fr.FullName, FileMode.Open))
            cmp.bwOutput = New BinaryWriter(File.Open("c:\testdir\lzw\" & fr.Name & ".lzw14", FileMode.Create, FileAccess.Write))
            cmp.compress()

            'Close Streams
            cmp.brInput.Close()
            cmp.bwOutput.Close()


            Dim Decmp As New clsLZW


            Decmp.brInput = New BinaryReader(File.Open("c:\testdir\lzw\" & fr.Name & ".lzw14", FileMode.Open))
            Decmp.bwOutput = New BinaryWriter(File.Open("c:\testdir\postlzw\" & fr.Name, FileMode.Create, FileAccess.Write))
            Decmp.expand()

            'Close Streams
            Decmp.brInput.Close()
            Decmp.bwOutput.Close()

        Next
    End Sub

    ''' <summary>
    ''' Writes name + ".cmp" next to the source; hidden files and files whose extension is already
    ''' .cmp are left alone.
    ''' </summary>
    Public Shared Sub Compress(ByVal fi As FileInfo)

        ' Get the stream of the source file. 
        Using inFile = fi.OpenRead()
            ' Prevent compressing hidden and already compressed files. 
            If (File.GetAttributes(fi.FullName) And FileAttributes.Hidden) <> FileAttributes.Hidden _
            And fi.Extension <> ".cmp" Then
                ' Create the compressed file. 
                Using outFile = File.Create(fi.FullName + ".cmp")
                    ' leaveOpen True keeps outFile open after the deflate stream is disposed and
                    ' flushed, so outFile.Length below reports the full compressed size.
                    Using Compress = New DeflateStream(outFile, CompressionMode.Compress, True)
                        ' Copy the source file into the compression stream. 
                        inFile.CopyTo(Compress)
                    End Using
                    Console.WriteLine("Compressed {0} from {1} to {2} bytes.", _
                    fi.Name, fi.Length.ToString(), _
                    outFile.Length.ToString())
                End Using
            End If
        End Using
    End Sub

    Public Shared Sub DeCompress(ByVal fi As FileInfo)

        ' Get the stream of the source file. 

        Using inFile = fi.OpenRead()
            ' Get original file extension, for example 
            ' "doc" from report.doc.cmp. 
            Dim curFile As String = fi.FullName
            ' Only the last extension is removed, so the output lands beside the .cmp file under
            ' the name it had before compression.
            Dim origName As String = curFile.Remove(curFile.Length - fi.Extension.Length)

            Using outFile = File.Create(origName)
                Using DecompressStream = New DeflateStream(inFile, CompressionMode.Decompress)
                    ' Copy the decompression stream into the output file. 
                    DecompressStream.CopyTo(outFile)
                    Console.WriteLine("Decompressed: {0}", fi.Name)
                End Using
            End Using

        End Using
    End Sub


End Class
