' Runs the DOWNLOAD procedure: when both URL and FICOUT are given, it optionally updates the
' global proxy settings from the PROXY option, downloads the URL to the resolved output file and
' logs whether that file now exists. All messages go out through the InfoLog event, and the start
' and end timing lines are written whichever branch is taken.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations

Namespace Procedures
Public Class ClasseProcDOWNLOAD

    Public Event InfoLog(ByVal Info As String)
    ''' <summary>
    ''' Exception whose option overload prefixes an ERREUR tag and the option name, announcing that
    ''' processing stops; the other overloads pass straight to Exception.
    ''' </summary>
    Private Class MyErreurException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbNewLine & "ERREUR:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    ''' <summary>
    ''' Same shape as MyErreurException but tagged ATTENTION, announcing that processing continues.
    ''' </summary>
    Private Class MyAttentionException
        Inherits Exception
        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)

        End Sub

        Public Sub New(ByVal message As String, ByVal Op As MyOption)
            MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbNewLine & "ATTENTION:" & vbTab & message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

    ''' <summary>
    ''' Procédure DOWNLOAD
    ''' </summary>
    ''' <param name="P"></param>
    ''' <remarks></remarks>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim t1 As Date = Now()

        onInfoLog("")

        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc DOWNLOAD, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
        onInfoLog("")

        If P.Item("URL").IsInit And P.Item("FICOUT").IsInit Then
            Dim url As String = P.Item("URL").GetString("")
            ' The output path goes through the same resolver used for tables, with ".selrazo" as the
            ' extension argument.
            Dim OutputFile As String = Config.Fonctions.RenvoiFichier( _
                            P.Item("FICOUT").GetString(""), _
                           ".selrazo", False)

            ' The proxy values are written into the shared configuration, so they stay in effect
            ' after this procedure. Each argument falls back to the current setting, so any
            ' argument left out keeps its previous value.
            If P.Item("PROXY").IsInit Then
                'Configuration du proxy
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = P.Item("PROXY").Args.Item("ADRESSE").GetString(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress)
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.User = P.Item("PROXY").Args.Item("USER").GetString(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.User)
                Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord = P.Item("PROXY").Args.Item("PASSWORD").GetString(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.PassWord)
                Dim PortProxy As String = P.Item("PROXY").Args.Item("PORT").GetString(CStr(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.Port))
                ' The port changes only for numeric text: "8080" sets 8080, while "abc" leaves the
                ' old port.
                If IsNumeric(PortProxy) Then Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mInternet.Port = CInt(PortProxy)
            End If

            'Lancement du téléchargement
            MyTelechargement.DownloadFileSansMessage(url, OutputFile)
            'Vérfication du Téléchargement
            If System.IO.File.Exists(OutputFile) Then
                ' The note is written only when the output file exists after the download;
                ' otherwise nothing is logged here.
                onInfoLog("NOTE:" & vbTab & "Le fichier " & P.Item("FICOUT").GetString("") & " a été téléchargé.")
            End If

        Else
            ' A missing URL or FICOUT only logs an error; no exception is thrown.
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc DOWNLOAD")

        End If

        Dim Interval As TimeSpan = Date.Now.Subtract(t1)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc DOWNLOAD, le traitement a pris : " & FormatIntervalTemps(Interval))
        onInfoLog("")
    End Sub

    ''' <summary>
    ''' Informations Log
    ''' </summary>
    ''' <param name="Info"></param>
    ''' <remarks></remarks>
    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

End Class
End Namespace
