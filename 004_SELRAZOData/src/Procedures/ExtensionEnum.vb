Namespace Procedures
    ''' <summary>
    ''' File kinds a procedure can read or write.
    ''' </summary>
    Public Enum ExtensionEnum
        XLS
        TXT
        CSV
        DAT
        DBF
    End Enum
End Namespace
