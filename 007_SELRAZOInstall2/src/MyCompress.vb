Public Class MyCompress
    Public Shared Sub UnZip(ByVal zipFilename As String, ByVal extractDir As String)
        Dim ShellInterface = Activator.CreateInstance(GetType(Global.Shell.Application))
        ' Shell.NameSpace needs an existing folder, so the target is created before it is opened.
        System.IO.Directory.CreateDirectory(extractDir)
        Dim extractedFileLocation = ShellInterface.NameSpace(extractDir)
        Dim zippedDirectoryLocation = ShellInterface.NameSpace(zipFilename)

        '" Start the copy, but don't display any dialogue box (4) "
        extractedFileLocation.CopyHere(zippedDirectoryLocation.Items(), 4)
        ' CopyHere returns before the shell has written the files, so each file of the archive is
        ' waited for until it stands at its full size.
        Using Zip As System.IO.Compression.ZipArchive = System.IO.Compression.ZipFile.OpenRead(zipFilename)
            For Each Entree As System.IO.Compression.ZipArchiveEntry In Zip.Entries
                Dim Cible As String = System.IO.Path.Combine(extractDir, Entree.FullName.Replace("\", "/"))
                Do Until Entree.Name = "" OrElse (System.IO.File.Exists(Cible) AndAlso New System.IO.FileInfo(Cible).Length = Entree.Length)
                    System.Threading.Thread.Sleep(100)
                Loop
            Next
        End Using
    End Sub
End Class
