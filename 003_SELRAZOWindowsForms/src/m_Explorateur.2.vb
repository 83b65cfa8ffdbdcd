''' <summary>
''' Declares shell32 and ole32 entry points and the SHFILEINFO structure for shell queries.
''' SHGetSpecialFolderLocation fills pidl, SHGetPathFromIDList writes the path into a string buffer
''' the caller preallocates to MAX_PATH, and CoTaskMemFree then releases pidl. SHGetFileInfo with
''' SHGFI_ICON, optionally combined with SHGFI_SMALLICON, returns a file's icon handle in hIcon.
''' </summary>
Module m_Explorateur

    Public Declare Function SHGetPathFromIDList Lib "shell32" Alias "SHGetPathFromIDListA" (ByVal pidl As Int32, ByVal pszPath As String) As Int32
    Public Declare Function SHGetSpecialFolderLocation Lib "shell32" (ByVal hwndOwner As Int32, ByVal nFolder As Int32, ByRef pidl As Int32) As Int32
    Public Declare Sub CoTaskMemFree Lib "ole32" (ByVal pv As Int32)
    Public Declare Function SHGetFileInfo Lib "shell32.dll" Alias "SHGetFileInfoA" (ByVal pszPath As String, ByVal dwFileAttributes As Int32, ByRef psfi As SHFILEINFO, ByVal cbSizeFileInfo As Int32, ByVal uFlags As Int32) As IntPtr

    Public Structure SHFILEINFO
        Public hIcon As IntPtr
        Public iIcon As Int32
        Public dwAttributes As Int32
        Public szDisplayName As String
        Public szTypeName As String
    End Structure
    Public Const MAX_PATH As Int16 = 260
    Public Const SHGFI_ICON As Int32 = &H100    ' get icon 
    Public Const SHGFI_SMALLICON As Int32 = &H1

End Module
