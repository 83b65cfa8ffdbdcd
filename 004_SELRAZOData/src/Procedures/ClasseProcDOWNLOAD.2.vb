' Runs the DOWNLOAD proc. With both URL and FICOUT given, it fetches the URL into FICOUT, resolved
' through RenvoiFichier, and logs the start, the result and the elapsed time through the InfoLog
' event. A PROXY option first writes its ADRESSE, USER, PASSWORD and PORT into the shared
' CONFIG.GENERAL.mInternet settings, each falling back to the current value. That change stays in
' place for later downloads in the same run.
Imports SELRAZO.Data.Declarations
Imports SELRAZO.Config
Imports SELRAZO.Parseur
Imports System.IO

Namespace Procedures
    Public Class ClasseProcDOWNLOAD
        ''' <summary>
        ''' Same message formats as in ClasseProcAttributs2: the MyOption form prefixes both lines
        ''' with ERREUR and a tab.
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
                MyBase.New("ERREUR:" & vbTab & "Option " & Op.Nom & ". Le traitement va être interrompu." & vbCrLf &
                           "ERREUR:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        Private Class MyAttentionException
            Inherits Exception
            Public Sub New()
                MyBase.New()
            End Sub

            Public Sub New(ByVal message As String)
                MyBase.New(message)
            End Sub

            Public Sub New(ByVal message As String, ByVal Op As MyOption)
                MyBase.New("ATTENTION:" & vbTab & "Option " & Op.Nom & ". Le traitement continue." & vbCrLf &
                           "ATTENTION:" & vbTab & message)
            End Sub

            Public Sub New(ByVal message As String, ByVal inner As Exception)
                MyBase.New(message, inner)
            End Sub
        End Class

        Public Event InfoLog(ByVal Info As String)

        ''' <summary>
        ''' A missing URL or FICOUT is only logged, and the proc still ends normally with its timing
        ''' line.
        ''' </summary>
        Public Sub SetProcOptions(ByVal P As MyProc)
            Dim TempsDeb As Date = Now
            onInfoLog("")
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Début de la Proc DOWNLOAD, " & TempsDeb.ToLongDateString & " " & TempsDeb.ToLongTimeString)
            onInfoLog("")

            If P.Item("URL").IsInit And P.Item("FICOUT").IsInit Then
                Dim url As String = P.Item("URL").GetString("")
                Dim out As String = Fonctions.RenvoiFichier(P.Item("FICOUT").GetString(""))
                If P.Item("PROXY").IsInit Then
                    CONFIG.GENERAL.mInternet.ProxyAddress = P.Item("PROXY").Args("ADRESSE").GetString(CONFIG.GENERAL.mInternet.ProxyAddress)
                    CONFIG.GENERAL.mInternet.User = P.Item("PROXY").Args("USER").GetString(CONFIG.GENERAL.mInternet.User)
                    CONFIG.GENERAL.mInternet.PassWord = P.Item("PROXY").Args("PASSWORD").GetString(CONFIG.GENERAL.mInternet.PassWord)
                    Dim Port As Integer
                    ' The current port, as text, serves as the default, and a value that does not
                    ' parse as an integer leaves the port unchanged.
                    If Integer.TryParse(P.Item("PROXY").Args("PORT").GetString(CStr(CONFIG.GENERAL.mInternet.Port)), Port) Then
                        CONFIG.GENERAL.mInternet.Port = Port
                    End If
                End If
                MyTelechargement.DownloadFileSansMessage(url, out)
                ' The note depends only on the output path existing after the call; nothing is
                ' logged when it does not.
                If File.Exists(out) Then
                    onInfoLog("NOTE:" & vbTab & "Le fichier " & P.Item("FICOUT").GetString("") & " a été téléchargé.")
                End If
            Else
                onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc DOWNLOAD")
            End If


            Dim Ts As TimeSpan = Date.Now.Subtract(TempsDeb)
            onInfoLog("")
            onInfoLog("NOTE:" & vbTab & "Fin de la Proc DOWNLOAD, le traitement a pris : " & FormatIntervalTemps(Ts))
            onInfoLog("")
        End Sub

        ''' <summary>
        ''' Every log line, blank spacers included, is sent through the InfoLog event.
        ''' </summary>
        Protected Sub onInfoLog(ByVal Info As String)
            RaiseEvent InfoLog(Info)
        End Sub

    End Class
End Namespace
