''' <summary>
''' Checks internet access and downloads files over HTTP, applying the proxy address and credentials
''' stored in CONFIG.GENERAL.mInternet to each request. IsConnected uses the system's network status
''' when no proxy is set, and otherwise sends a real request through TestConnexionInternet. Each
''' download method calls IsConnected first and throws WebException when it returns False.
''' DownloadFile shows a MiseAJour window, while DownloadFileNew reads in chunks and reports through
''' the shared ProgressionDownload event. The two version checks fetch version.txt with
''' DownloadFileNew and compare it with the running version.
''' </summary>
Public Class MyTelechargement

    ''' <summary>
    ''' Shared, so every subscriber receives the progress of every DownloadFileNew call; Value and
    ''' Max are in kilobytes, and Ecoule and Restant are ready-made text lines, empty in the first
    ''' event.
    ''' </summary>
    Public Shared Event ProgressionDownload(ByVal Text As String, ByVal Value As Integer, ByVal Max As Integer, ByVal Ecoule As String, ByVal Restant As String)

    Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Integer

    Public Shared Function IsConnected() As Boolean
        ' Turns a missing proxy address into an empty string so the Length checks here and in the
        ' download methods can run.
        If CONFIG.GENERAL.mInternet.ProxyAddress = Nothing Then
            CONFIG.GENERAL.mInternet.ProxyAddress = ""
        End If
        If CONFIG.GENERAL.mInternet.ProxyAddress.Length = 0 Then
            ' Without a proxy, this only checks whether any network interface is up; no request is
            ' sent.
            Return System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
        End If
        Return TestConnexionInternet(False)
    End Function
    ''' <summary>
    ''' Chemin du fichier présent sur une page web qui ne renvoie ni Login ni Password
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function TestConnexionInternet(ByVal msg As Boolean) As Boolean

        Dim Chem As String = Application.StartupPath & "\"
        Dim ChemWeb As String = "http://www.update-server.example/php/Check.php?var=TryToConnect"
        ' Appends the licensed user name to the query string.
        ChemWeb = ChemWeb & "&Utilisateur=" & MyLicenceProvider.MyLicence.GetLicenceUser
        Dim myHTTPRequest As System.Net.HttpWebRequest
        myHTTPRequest = System.Net.WebRequest.Create(ChemWeb)


        Dim _proxy As System.Net.IWebProxy = myHTTPRequest.Proxy

        Dim _NewProxy As New Net.WebProxy

        If CONFIG.GENERAL.mInternet.ProxyAddress.Length = 0 Then
            ' With no proxy configured, the request still gets a new WebProxy with no address in
            ' place of its default proxy.
            myHTTPRequest.Proxy = _NewProxy
        Else
            Dim _uri As Uri
            Try
                _uri = New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                _NewProxy.Address = _uri
            Catch ex As Exception
                If msg Then
                    LANGMESSAGES.GetAvertissement("Config.14", "PROXY", CONFIG.GENERAL.mInternet.ProxyAddress)
                End If
                ' An unparseable proxy address ends the test with False before any request is
                ' sent; msg only decides whether a warning is shown.
                Return False
            End Try

            _NewProxy.Credentials = New Net.NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            myHTTPRequest.Proxy = _NewProxy
        End If

        Dim myHTTPResponse As System.Net.HttpWebResponse = Nothing
        Dim myHTTPStreamReader As System.IO.StreamReader = Nothing
        Dim myBinaryWriter As System.IO.StreamWriter = Nothing
        Try
            ' GetResponse throws WebException both for network failures and for HTTP error
            ' statuses, which leads to the False branch below.
            myHTTPResponse = myHTTPRequest.GetResponse()
            Dim myHTTPStream As System.IO.Stream = myHTTPResponse.GetResponseStream()
            myHTTPStreamReader = New System.IO.StreamReader(myHTTPStream)
            ' Read the contents.
            Dim TempFileName As String = Fonctions.GetFreeFile("TEMP", "test", ".txt")
            myBinaryWriter = New System.IO.StreamWriter(TempFileName)
            myBinaryWriter.Write(myHTTPStreamReader.ReadToEnd())
            myHTTPStream.Close()
            myHTTPStreamReader.Close()
            myBinaryWriter.Close()
            myHTTPResponse.Close()
            If IO.File.Exists(TempFileName) Then
                IO.File.Delete(TempFileName)
            End If
            If msg Then
                LANGMESSAGES.GetAvertissement("Config.15")
            End If
            Return True
        Catch ex As UriFormatException
            If msg Then
                LANGMESSAGES.GetAvertissement("Config.16")
            End If
            Return False
        Catch ex As System.Net.WebException
            If msg Then
                LANGMESSAGES.GetAvertissement("Config.16")
            End If
            Return False
        Finally
            If myBinaryWriter IsNot Nothing Then myBinaryWriter.Close()
            If myHTTPStreamReader IsNot Nothing Then myHTTPStreamReader.Close()
            If myHTTPResponse IsNot Nothing Then myHTTPResponse.Close()
        End Try
    End Function

    ''' <summary>
    ''' Uses the same proxy handling and error mapping as DownloadFile but shows no window; the
    ''' not-connected error text comes from LANGMESSAGES.
    ''' </summary>
    Public Shared Sub DownloadFileSansMessage(ByVal url As String, ByVal chemin As String)
        Dim _webclient As New System.Net.WebClient

        Dim t As Long = Environment.TickCount()
        If IsConnected() = False Then
            Throw New System.Net.WebException(LANGMESSAGES.GetStringByNumber("Config.16"))
        End If

        If CONFIG.GENERAL.mInternet.ProxyAddress.Length > 0 Then
            Dim _NewProxy As New Net.WebProxy
            _webclient.Proxy = _NewProxy

            Dim _uri As Uri
            Try
                _uri = New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                _NewProxy.Address = _uri
            Catch ex As Exception
                ' A malformed proxy address becomes a WebException carrying the localized message
                ' and the parser's own message.
                Throw New System.Net.WebException(LANGMESSAGES.GetStringByNumber("Config.14", "PROXY", CONFIG.GENERAL.mInternet.ProxyAddress) & ControlChars.CrLf & ex.Message)
            End Try

            _NewProxy.Credentials = New Net.NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            _webclient.Proxy = _NewProxy
        End If

        Try
            _webclient.DownloadFile(url, chemin)
            _webclient.Dispose()
        Catch ex As System.Net.WebException
            _webclient.Dispose()
            ' Connection, protocol and proxy-name statuses become firewall or proxy hints that
            ' keep the full original exception text; any other status is rethrown as a new
            ' WebException with just the message.
            If ex.Status = System.Net.WebExceptionStatus.ConnectFailure Then
                Throw New System.Net.WebException("Etes-vous derrière un FireWall, dans ce cas, utilisez les paramètres du Proxy" & ControlChars.CrLf & ex.ToString)
            End If
            If ex.Status = System.Net.WebExceptionStatus.ProtocolError Then
                Throw New System.Net.WebException("Problème de proxy." & ControlChars.CrLf & ex.ToString)
            End If
            If ex.Status = System.Net.WebExceptionStatus.ProxyNameResolutionFailure Then
                Throw New System.Net.WebException("Problème de proxy." & ControlChars.CrLf & ex.ToString)
            End If
            Throw New System.Net.WebException(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Downloads url to the file chemin while a MiseAJour window shows the file name and, on
    ''' success, the elapsed time.
    ''' </summary>
    Public Shared Sub DownloadFile(ByVal url As String, ByVal chemin As String)

        Dim _webclient As New System.Net.WebClient

        Dim t As Long = Environment.TickCount()
        If IsConnected() = False Then
            Throw New System.Net.WebException("Vous n'êtes pas connecté à Internet")
        End If

        If CONFIG.GENERAL.mInternet.ProxyAddress.Length > 0 Then
            Dim _NewProxy As New Net.WebProxy
            _webclient.Proxy = _NewProxy

            Dim _uri As Uri
            Try
                _uri = New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                _NewProxy.Address = _uri
            Catch ex As Exception
                Throw New System.Net.WebException("L'adresse du proxy n'est pas valide." & ControlChars.CrLf & ex.Message)
            End Try

            _NewProxy.Credentials = New Net.NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            _webclient.Proxy = _NewProxy
        End If
        Dim F As New MiseAJour
        Try
            F.Show()
            F.Chem.Text = "Début du téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1)
            ' DoEvents lets the window repaint before the blocking DownloadFile call ties up the
            ' UI thread.
            Application.DoEvents()
            _webclient.DownloadFile(url, chemin)
            _webclient.Dispose()
            ' Elapsed time is the tick difference in milliseconds divided by 1000, e.g. 2500 ms
            ' shows as 2.5 seconds.
            F.Chem.Text = "téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1) & " effectué en " & ((Environment.TickCount - t) / 1000) & " secondes"
            Application.DoEvents()

            F.Close()

        Catch ex As System.Net.WebException
            _webclient.Dispose()
            F.Close()
            If ex.Status = System.Net.WebExceptionStatus.ConnectFailure Then
                Throw New System.Net.WebException("Etes-vous derrière un FireWall, dans ce cas, utilisez les paramètres du Proxy" & ControlChars.CrLf & ex.ToString)
            End If
            If ex.Status = System.Net.WebExceptionStatus.ProtocolError Then
                Throw New System.Net.WebException("Problème de proxy." & ControlChars.CrLf & ex.ToString)
            End If
            If ex.Status = System.Net.WebExceptionStatus.ProxyNameResolutionFailure Then
                Throw New System.Net.WebException("Problème de proxy." & ControlChars.CrLf & ex.ToString)
            End If
            Throw New System.Net.WebException(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Downloads url to chemin in chunks and raises ProgressionDownload after each one; the caller
    ''' gets no window, only events.
    ''' </summary>
    Public Shared Sub DownloadFileNew(ByVal url As String, ByVal chemin As String)

        If IsConnected() = False Then
            Throw New System.Net.WebException("Vous n'êtes pas connecté à Internet")
        End If

        Dim _webrequest As System.Net.HttpWebRequest
        Dim _webresponse As System.Net.HttpWebResponse = Nothing
        Dim _buff() As Byte
        Dim _ContentLength As Integer
        _webrequest = Net.WebRequest.Create(url)
        ' Timeout is in milliseconds, so GetResponse must answer within one second or it throws a
        ' WebException.
        _webrequest.Timeout = 1000
        If CONFIG.GENERAL.mInternet.ProxyAddress.Length > 0 Then
            Dim _NewProxy As New Net.WebProxy
            _webrequest.Proxy = _NewProxy

            Dim _uri As Uri
            Try
                _uri = New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                _NewProxy.Address = _uri
            Catch ex As Exception
                Throw New System.Net.WebException("L'adresse du proxy n'est pas valide." & ControlChars.CrLf & ex.Message)
            End Try

            _NewProxy.Credentials = New Net.NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            _webrequest.Proxy = _NewProxy
        End If
        Dim _recup As System.IO.Stream = Nothing
        Try
        _webresponse = _webrequest.GetResponse()
        ' ReDim with upper bound 8092 gives 8093 bytes; each Read asks for at most 8092 of them.
        ReDim _buff(8092)
        _recup = _webresponse.GetResponseStream()
        _ContentLength = CType(_webresponse.ContentLength, Integer)
        Dim _CurrentCount As Integer = 0
        Dim t As Integer = Environment.TickCount
        Dim _Nbr As Integer
        ' The first event reports 0 with Max in rounded kilobytes, e.g. 1536 bytes gives 2, since
        ' 1.5 rounds to the even 2.
        RaiseEvent ProgressionDownload("Téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1) & " en cours ... 0%", 0, CType(_ContentLength / 1024, Integer), "", "")

        If IO.File.Exists(chemin) Then
            ' Chunks are appended to the file, so an existing file must be deleted first or its
            ' old bytes would come before the new ones.
            IO.File.Delete(chemin)
        End If

        ' Any positive value makes the loop run at least once; the real count comes from the first
        ' Read.
        _Nbr = 2

        Do While (_Nbr > 0)
            ' Read returns 0 at the end of the stream; that pass appends nothing, still raises a
            ' final event, and then ends the loop.
            _Nbr = _recup.Read(_buff, 0, 8092)
            _CurrentCount += _Nbr
            ' The file is reopened in Append mode and closed for each chunk, so nothing stays
            ' locked between reads.
            Dim fs As New System.IO.FileStream(chemin, IO.FileMode.Append, IO.FileAccess.Write)
            fs.Write(_buff, 0, _Nbr)
            fs.Close()

            ' Elapsed milliseconds over 1000, rounded to whole seconds, e.g. 2600 ms gives 3.
            Dim TempsEcoule As Integer = (Environment.TickCount - t) / 1000

            Dim _Pourcentage As Single = _CurrentCount / _ContentLength
            ' Elapsed seconds divided by the fraction done, e.g. 10 s at 0.25 gives 40.
            Dim TempsRestant As Integer = TempsEcoule / _Pourcentage

            ' The "0 %" format multiplies by 100, so 0.25 shows as 25 %.
            Dim PourcentageText As String = "Téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1) & " en cours ... " & Format(_Pourcentage, "0 %")
            Dim TempsEcouleText As String = "Temps écoulé" & ControlChars.Tab & ": " & TempsEcoule.ToString & " secondes"
            Dim TempsRestantText As String = "Temps restant" & ControlChars.Tab & ": " & TempsRestant.ToString & " secondes"

            RaiseEvent ProgressionDownload(PourcentageText, CType(_CurrentCount / 1024, Integer), CType(_ContentLength / 1024, Integer), TempsEcouleText, TempsRestantText)
        Loop

        _recup.Close()
        Finally
            ' Closes the stream and the response even when GetResponse, Read or a file write
            ' throws; the exception itself still propagates.
            If _recup IsNot Nothing Then _recup.Close()
            If _webresponse IsNot Nothing Then _webresponse.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when version.txt has the same first two parts as CurrentVersion, compared
    ''' as text, and a larger third number; e.g. 2.3.10 against 2.3.9 gives True, but 2.4.0 against
    ''' 2.3.9 gives False.
    ''' </summary>
    Public Shared Function CheckVersion(ByVal Adresse As String, ByVal Fic As String, ByVal CurrentVersion As String) As Boolean
        Try
            ' Fic is joined to the file name as it is, so a folder passed here must end with a
            ' separator.
            DownloadFileNew(Adresse & "version.txt", Fic & "version_new.txt")
            Dim V As System.IO.StreamReader
            Dim VersionLis As String
            Dim VersionCurrent As String
            Dim VNLis() As String
            Dim VNCurrent() As String
            If IO.File.Exists(Fic & "version_new.txt") Then
                V = New System.IO.StreamReader(Fic & "version_new.txt")
                VersionLis = V.ReadLine
                V.Close()
                VersionCurrent = CurrentVersion
                VNLis = VersionLis.Split(".")
                VNCurrent = VersionCurrent.Split(".")
                ' The first two parts are compared as strings, so "02" and "2" count as different.
                If VNLis(0) = VNCurrent(0) And VNLis(1) = VNCurrent(1) Then
                    If CInt(VNLis(2)) > CInt(VNCurrent(2)) Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            End If
        Catch ex As Exception

        End Try
        ' A missing file and any swallowed exception, such as a failed download or short or
        ' non-numeric version text, end here as False.
        Return False
    End Function

    ''' <summary>
    ''' Returns True when the major number is larger, or equal with a larger minor number; the third
    ''' part is ignored, e.g. 3.0.0 against 2.9.9 gives True and 2.3.10 against 2.3.9 gives False.
    ''' </summary>
    Public Shared Function CheckVersionNewer(ByVal Adresse As String, ByVal Fic As String, ByVal CurrentVersion As String) As Boolean
        Try
            DownloadFileNew(Adresse & "version.txt", Fic & "version_new.txt")
            Dim V As System.IO.StreamReader
            Dim VersionLis As String
            Dim VersionCurrent As String
            Dim VNLis() As String
            Dim VNCurrent() As String
            If IO.File.Exists(Fic & "version_new.txt") Then
                V = New System.IO.StreamReader(Fic & "version_new.txt")
                VersionLis = V.ReadLine
                V.Close()
                VersionCurrent = CurrentVersion
                VNLis = VersionLis.Split(".")
                VNCurrent = VersionCurrent.Split(".")
                ' Every part here goes through CInt, so "02" equals "2", unlike in CheckVersion.
                If CInt(VNLis(0)) > CInt(VNCurrent(0)) Or (CInt(VNLis(0)) = CInt(VNCurrent(0)) And CInt(VNLis(1)) > CInt(VNCurrent(1))) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function
End Class
