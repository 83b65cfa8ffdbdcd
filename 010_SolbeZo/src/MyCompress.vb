Imports System.IO

Public Class MyCompress

    '===============================================
    ' Unzips files through the Windows Shell
    ' (late-bound "Shell.Application" object)
    '===============================================

    Public Shared Sub UnZip(ByVal zipFilename As String, ByVal extractDir As String)
        ' Uses Windows Shell to UnZip a file
        Dim sc As Object = New Global.Shell.Application
        ' Create extraction directory
        Directory.CreateDirectory(extractDir)
        Dim msExtractTo As Object = sc.NameSpace(extractDir)
        Dim msCab As Object = sc.NameSpace(zipFilename)
        ' Do the actual UnZipping
        Call msExtractTo.CopyHere(msCab.Items, 4)
        ' CopyHere returns before the shell has written the files, so each file of the archive is
        ' waited for until it stands at its full size.
        Using Zip As Compression.ZipArchive = Compression.ZipFile.OpenRead(zipFilename)
            For Each Entree As Compression.ZipArchiveEntry In Zip.Entries
                Dim Cible As String = Path.Combine(extractDir, Entree.FullName.Replace("\", "/"))
                Do Until Entree.Name = "" OrElse (File.Exists(Cible) AndAlso New FileInfo(Cible).Length = Entree.Length)
                    Threading.Thread.Sleep(100)
                Loop
            Next
        End Using
    End Sub

End Class
