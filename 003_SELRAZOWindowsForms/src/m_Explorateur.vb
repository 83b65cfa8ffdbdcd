' Declares shell32 and ole32 entry points and the SHFILEINFO layout, for resolving special-folder
' paths and getting file icons through the Windows shell.
Imports System.Runtime.InteropServices

Public Module m_Explorateur

    Public Const MAX_PATH As Short = 260
    Public Const SHGFI_SMALLICON As Integer = &H1
    Public Const SHGFI_ICON As Integer = &H100

    ''' <summary>
    ''' Field order and the fixed ByValTStr sizes (260 and 80 characters) must match the native
    ''' structure for marshalling to fill it correctly.
    ''' </summary>
    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Integer
        Public dwAttributes As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=MAX_PATH)> Public szDisplayName As String
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=80)> Public szTypeName As String
    End Structure

    ''' <summary>
    ''' ANSI variant; pszPath must be a buffer of at least MAX_PATH characters.
    ''' </summary>
    Public Declare Function SHGetPathFromIDList Lib "shell32" Alias _
    "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath _
    As String) As Integer
    ''' <summary>
    ''' The item list returned in pidl is freed with CoTaskMemFree once used.
    ''' </summary>
    Public Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner _
    As Integer, ByVal nFolder As Integer, ByRef pidl As Integer) As Integer
    Public Declare Sub CoTaskMemFree Lib "ole32" (ByVal pv As Integer)
    ''' <summary>
    ''' With SHGFI_ICON the caller receives an icon handle in hIcon and must destroy it; adding
    ''' SHGFI_SMALLICON asks for the small size.
    ''' </summary>
    Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Integer, ByRef psfi As SHFILEINFO, ByVal cbSizeFileInfo As Integer, ByVal uFlags As Integer) As IntPtr
End Module
