' Creates Internet Shortcut (.url) files by writing a URL key into an INI-style file in a Windows
' special folder. AddUrlShortcut compares the destination against paths from Target to choose the
' final folder. It then builds an instance for that file path, and WriteString stores the key and
' flushes through the Win32 private-profile API. Instances are only made inside AddUrlShortcut.
Imports System.Runtime.InteropServices

Namespace Link

Public Class InternetShortcut
    Private Const CSIDL_DESKTOP As Integer = &H0
    Private Const CSIDL_STARTMENU As Integer = &HB
    Private Const CSIDL_STARTUP As Integer = &H7
    Private Const CSIDL_SENDTO As Integer = &H9
    Private Const CSIDL_APPDATA As Integer = &H1A
    ''' <summary>
    ''' Full path of the .url file; set once by the constructor and used by every profile write.
    ''' </summary>
    Private strFilename As String

    Private Declare Function GetPath Lib "shell32.dll" Alias "SHGetFolderPathA" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpszPath As String) As Integer
    Private Declare Unicode Function WritePrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpString As String, ByVal lpFileName As String) As Integer
    Private Declare Unicode Function FlushPrivateProfileString Lib "kernel32.dll" Alias "WritePrivateProfileStringW" (ByVal lpApplicationName As Integer, ByVal lpKeyName As Integer, ByVal lpString As Integer, ByVal lpFileName As String) As Integer

    Private Sub New(ByVal Filename As String)
        MyBase.New()
        strFilename = Filename
    End Sub

    Public ReadOnly Property FileName() As String
        Get
            Return strFilename
        End Get
    End Property

    ''' <summary>
    ''' The special cases only apply when DestinationShortcut exactly equals a Target result.
    ''' Otherwise it is used as given, with the subfolder. The function always returns an empty
    ''' string.
    ''' </summary>
    Public Shared Function AddUrlShortcut(ByVal ShortcutName As String, ByVal Url As String, ByVal DestinationShortcut As String, ByVal StartMenuSubFolder As String) As String

        ' Only the Start Menu keeps StartMenuSubFolder, so only there is the subfolder created
        ' before the file is written.
        If DestinationShortcut = InternetShortcut.Target(InternetShortcut.PathTo.Start_Menu) Then
            My.Computer.FileSystem.CreateDirectory(InternetShortcut.Target(InternetShortcut.PathTo.Start_Menu) & "\" & StartMenuSubFolder)
        End If
        If DestinationShortcut = InternetShortcut.Target(InternetShortcut.PathTo.Desktop) Then
            StartMenuSubFolder = ""
        ElseIf DestinationShortcut = InternetShortcut.Target(InternetShortcut.PathTo.Quick_Launch) Then
            StartMenuSubFolder = ""
        ElseIf DestinationShortcut = InternetShortcut.Target(InternetShortcut.PathTo.SendTo) Then
            StartMenuSubFolder = ""
        ElseIf DestinationShortcut = InternetShortcut.Target(InternetShortcut.PathTo.Startup) Then
            StartMenuSubFolder = ""
        End If


        ' Quick_Launch resolves to the application-data folder, so the Quick Launch path under it
        ' is appended here.
        If DestinationShortcut = InternetShortcut.Target(InternetShortcut.PathTo.Quick_Launch) Then
            With New InternetShortcut(DestinationShortcut & "\Microsoft\Internet Explorer\Quick Launch\" & StartMenuSubFolder.ToString & "\" & ShortcutName.ToString & ".url")
                .WriteString("InternetShortcut", "URL", Url)
            End With
        Else
            With New InternetShortcut(DestinationShortcut & "\" & StartMenuSubFolder.ToString & "\" & ShortcutName.ToString & ".url")
                .WriteString("InternetShortcut", "URL", Url)
            End With
        End If
        Return ""

    End Function

    ''' <summary>
    ''' Maps a PathTo value to a folder path and keeps only the text before the first null
    ''' character, if any.
    ''' </summary>
    Public Shared Function Target(ByVal SpecialPath As PathTo) As String
        Dim ret As Integer
        Dim Path As String

        ' The CSIDL values of PathTo are those of Environment.SpecialFolder.
        Path = Environment.GetFolderPath(CType(SpecialPath, Environment.SpecialFolder))

        ' InStr is 1-based, so a null found at position 5 gives Left$ with 4 characters.
        ret = InStr(Path, Chr(0), CompareMethod.Binary)

        If ret > 0 Then
            Return Left$(Path, ret - 1)
        Else
            Return Path
        End If

    End Function

    Private Sub WriteString(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        ' The section and key produce the "[InternetShortcut]" header and "URL=" line that .url
        ' files use.
        WritePrivateProfileString(Section, Key, Value, strFilename)
        Flush()
    End Sub

    Private Sub Flush()
        ' Passing null pointers for section, key and value makes WritePrivateProfileString flush
        ' its cached writes for this file to disk.
        FlushPrivateProfileString(0, 0, 0, strFilename)
    End Sub

    ''' <summary>
    ''' These values are shell CSIDL numbers, and Target casts them directly to
    ''' Environment.SpecialFolder.
    ''' </summary>
    Enum PathTo As Integer
        Desktop = &H0
        Start_Menu = &HB
        Startup = &H7
        SendTo = &H9
        Quick_Launch = &H1A
    End Enum

End Class

End Namespace
