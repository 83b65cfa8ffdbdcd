' Holds state shared across the program (the database set, a MySQL configuration instance and
' separator characters), a time-span formatter, and the list of supported data providers.
Imports Selrazo.Parseur

Public Module Declarations
    Public DataBases As Database.MyDatabases
    Public Const SepVar = "§"
    Public Const SepAttr = "!"
    Public MySQL As New ConfigMySQL
#Region "constante"
    Public SepLigne As String = Chr(252)
#End Region

    Public Function FormatIntervalTemps(ByVal TSpan As TimeSpan) As String

        'retourne une chaine au format HH:mm:ss,mmm

        Dim H, On_, Mi, Ms As Int16
        Dim SH, SmI, SS, Sms As String

        ' Each unit is the floored total minus the larger units already taken, so hours do not
        ' wrap at 24; for 1h 2m 3.045s this gives 1, 2, 3 and 45, formatted "01:02:03,045".
        H = Math.Floor(TSpan.TotalHours)
        On_ = Math.Floor(TSpan.TotalMinutes) - (H * 60)
        Mi = Math.Floor(TSpan.TotalSeconds) - (H * 3600) - (On_ * 60)
        Ms = Math.Floor(TSpan.TotalMilliseconds) - (H * 3600L * 1000) - (On_ * 60 * 1000) - (Mi * 1000)
        SH = H.ToString
        SmI = On_.ToString
        SS = Mi.ToString
        Sms = Ms.ToString

        If SH.Length = 1 Then SH = "0" & SH
        If SmI.Length = 1 Then SmI = "0" & SmI
        If SS.Length = 1 Then SS = "0" & SS

        ' Milliseconds are padded to three digits, so 45 becomes "045".
        If Sms.Length = 1 Then Sms = "00" & Sms
        If Sms.Length = 2 Then Sms = "0" & Sms

        Return SH & ":" & SmI & ":" & SS & "," & Sms

    End Function

#Region "enumeration"
    Public Enum ProviderEnum

        ORACLE
        ACCESS
        EXCEL
        SQLSERVER
        SAS
        MYSQL
        SELRAZO
        TEXT
        DBASES

    End Enum

#End Region
End Module
