Imports System.IO

Namespace Link

''' <summary>
''' Application shortcuts: a Shell Link (.lnk) file named after the shortcut, written into the sub folder
''' of a base folder (desktop, start menu). It carries the description, the target, its working folder,
''' its arguments, the icon and the window style.
''' </summary>
Public Class AppShortcut

    Public Shared Sub AddLnkShortcut(ByVal ShortcutName As String, ByVal Target As String, ByVal WorkingDir As String, ByVal Arguments As String, ByVal Description As String, ByVal IconPath As String, ByVal IconIndex As Integer, ByVal WindowStyle As ProcessWindowStyle, ByVal BaseFolder As String, ByVal SubFolder As String)
        ' A folder the system does not have (no start menu under Mono) gets no shortcut.
        If BaseFolder = "" Then Exit Sub
        Dim Dossier As String = Path.Combine(BaseFolder, SubFolder)
        Directory.CreateDirectory(Dossier)

        Dim Affichage As Integer = 1
        If WindowStyle = ProcessWindowStyle.Maximized Then Affichage = 3
        If WindowStyle = ProcessWindowStyle.Minimized Then Affichage = 7

        Using Lien As New BinaryWriter(File.Create(Path.Combine(Dossier, ShortcutName & ".lnk")))
            ' En-tête : taille, CLSID du lien, drapeaux HasName, HasRelativePath, HasWorkingDir,
            ' HasArguments, HasIconLocation et IsUnicode.
            Lien.Write(&H4C)
            Lien.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray())
            Lien.Write(&HFC)
            Lien.Write(New Byte(31) {})
            Lien.Write(IconIndex)
            Lien.Write(Affichage)
            Lien.Write(New Byte(11) {})
            For Each Texte As String In {Description, Target, WorkingDir, Arguments, IconPath}
                Lien.Write(CUShort(Texte.Length))
                Lien.Write(Text.Encoding.Unicode.GetBytes(Texte))
            Next
            Lien.Write(0)
        End Using
    End Sub

End Class

End Namespace
