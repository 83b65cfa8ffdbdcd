' Stand-in for the Windows Shell COM object "Shell.Application", which is not there under Mono: the members
' that the updater and the installer call to unzip a package, NameSpace(folder or zip file), Folder.Items and
' Folder.CopyHere(items, options), which extracts the zip's entries into the folder (existing files overwritten).
Imports System.IO
Imports System.IO.Compression

Public Class Application

    Public Function [NameSpace](ByVal vDir As Object) As Folder
        Return New Folder(CStr(vDir))
    End Function

End Class

Public Class Folder

    Public ReadOnly Chemin As String

    Public Sub New(ByVal Chemin As String)
        Me.Chemin = Chemin
    End Sub

    Public Function Items() As Folder
        Return Me
    End Function

    Public Sub CopyHere(ByVal vItem As Object, Optional ByVal vOptions As Object = Nothing)
        Using Zip As ZipArchive = ZipFile.OpenRead(CType(vItem, Folder).Chemin)
            For Each Entree As ZipArchiveEntry In Zip.Entries
                Dim Cible As String = Path.Combine(Chemin, Entree.FullName.Replace("\", "/"))
                Directory.CreateDirectory(Path.GetDirectoryName(Cible))
                If Entree.Name <> "" Then Entree.ExtractToFile(Cible, True)
            Next
        End Using
    End Sub

End Class
