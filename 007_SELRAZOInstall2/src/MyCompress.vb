Public Class MyCompress
    Public Shared Sub UnZip(ByVal zipFilename As String, ByVal extractDir As String)
        Dim ShellInterface = Activator.CreateInstance(GetType(Global.Shell.Application))
        ' Shell.NameSpace needs an existing folder, so the target is created before it is opened.
        System.IO.Directory.CreateDirectory(extractDir)
        Dim extractedFileLocation = ShellInterface.NameSpace(extractDir)
        Dim zippedDirectoryLocation = ShellInterface.NameSpace(zipFilename)

        '" Start the copy, but don't display any dialogue box (4) "
        extractedFileLocation.CopyHere(zippedDirectoryLocation.Items(), 4)
    End Sub
End Class
