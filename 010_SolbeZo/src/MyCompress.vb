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
    End Sub

End Class
