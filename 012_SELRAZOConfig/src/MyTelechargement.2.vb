' Shared helpers that check Internet access, download files through an optional proxy and compare
' a downloaded version file with the running version. Every network path reads the proxy address
' and credentials from CONFIG.GENERAL.mInternet. IsConnected first replaces a Nothing address with
' "", and each download method calls it before reading ProxyAddress.Length, so that call has to
' come first. With no proxy, WinINet alone decides connectivity; with one, a real test request
' through the proxy does. DownloadFileNew streams in chunks and reports through
' ProgressionDownload, and CheckVersion and CheckVersionNewer use it to fetch version.txt.
Imports System.Net
Imports System.IO

Public Class MyTelechargement
    ''' <summary>
    ''' WinINet call that returns nonzero when a connection exists; the flags written to Description
    ''' are not used here.
    ''' </summary>
    Public Declare Function InternetGetConnectedState Lib "wininet.dll" (ByRef Description As Integer, ByVal ReservedValue As Integer) As Integer
    ''' <summary>
    ''' Shared event, so every subscriber hears every download; Value and Max are in kilobytes,
    ''' while Ecoule and Restant are ready-made elapsed and remaining lines.
    ''' </summary>
    Public Shared Event ProgressionDownload(ByVal Text As String, ByVal Value As Integer, ByVal Max As Integer, ByVal Ecoule As String, ByVal Restant As String)

    Public Shared Function IsConnected() As Boolean
        ' In VB a string compared "= Nothing" also matches "", so both become "", and the Length
        ' checks below cannot hit a null.
        If CONFIG.GENERAL.mInternet.ProxyAddress = Nothing Then CONFIG.GENERAL.mInternet.ProxyAddress = ""
        Dim z As Integer
        If CONFIG.GENERAL.mInternet.ProxyAddress.Length = 0 Then
            ' The Integer result is converted to Boolean, so any nonzero value means connected.
            Return InternetGetConnectedState(z, 0)
        Else
            Return TestConnexionInternet(False)
        End If
    End Function

    Public Shared Function TestConnexionInternet(ByVal msg As Boolean) As Boolean
        Dim sUrl As String
        Dim chemin As String = Application.StartupPath & "\"

        sUrl = "http://www.updates-service.example/php/Service.php?var=TryToConnect"
        ' The query string carries the licence user from MyLicenceProvider.
        sUrl = sUrl & "&Utilisateur=" & MyLicenceProvider.MyLicence.GetLicenceUser

        Dim req As HttpWebRequest = CType(HttpWebRequest.Create(sUrl), HttpWebRequest)
        Dim myProxy As WebProxy

        Dim proxy1 As IWebProxy = req.Proxy
        myProxy = New WebProxy
        'Initialisation du proxy
        If CONFIG.GENERAL.mInternet.ProxyAddress.Length = 0 Then
            ' A WebProxy with no Address replaces the default system proxy, so the test request
            ' goes out directly.
            req.Proxy = myProxy
        Else
            Try
                ' An address that is not a valid absolute URI makes the test return False, after
                ' an optional message, instead of throwing.
                Dim NerwUri As New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                myProxy.Address = NerwUri
            Catch ex As Exception
                If msg Then
                    MsgBox("L'adresse : " & CONFIG.GENERAL.mInternet.ProxyAddress & " n'est pas valide !")
                End If
                Return False
            End Try
            myProxy.Credentials = New NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            req.Proxy = myProxy
        End If

        Try
            ' An HTTP error status makes GetResponse raise a WebException, so only a successful
            ' response reaches the True path.
            Dim resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
            Dim stream1 As Stream = resp.GetResponseStream
            Dim reader As New StreamReader(stream1)
            ' The body is copied to a temporary file from GetFreeFile and then deleted; its
            ' content is never checked, only that it could be read in full.
            Dim str As String = GetFreeFile("TEMP", "test", ".txt")
            Dim writer As New StreamWriter(str)
            writer.Write(reader.ReadToEnd)
            stream1.Close()
            reader.Close()
            writer.Close()
            resp.Close()
            If File.Exists(str) Then File.Delete(str)
            If msg Then MsgBox("La connexion est réussie", MsgBoxStyle.Information, "Connexion internet")
            Return True
        Catch ex As WebException
            If msg Then
                MsgBox("La connexion a échoué", MsgBoxStyle.Information, "Connexion internet")
            End If
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same proxy setup and error mapping as DownloadFile, but with no progress window.
    ''' </summary>
    Public Shared Sub DownloadFileSansMessage(ByVal url As String, ByVal chemin As String)
        Dim Downloader As New WebClient
        Dim tStart As Long
        tStart = Environment.TickCount

        ' Besides checking the link, this call normalizes ProxyAddress before its Length is read.
        If Not IsConnected() Then Throw New WebException("Vous n'êtes pas connecté à Internet")
        If CONFIG.GENERAL.mInternet.ProxyAddress.Length > 0 Then
            Dim myProxy As New WebProxy
            Downloader.Proxy = myProxy
            Try
                Dim NewUri As New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                myProxy.Address = NewUri
            Catch ex As Exception
                Throw New WebException("L'adresse du proxy n'est pas valide." & vbCrLf & ex.Message)
            End Try
            myProxy.Credentials = New NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            Downloader.Proxy = myProxy
        End If
        Try
            ' WebClient.DownloadFile blocks until the whole file is written to chemin and replaces
            ' any existing file.
            Downloader.DownloadFile(url, chemin)
            Downloader.Dispose()
        Catch ex As WebException
            Downloader.Dispose()
            ' Each branch throws a new WebException with only a French message, so callers get the
            ' text but not the original Status or inner exception.
            If ex.Status = WebExceptionStatus.ConnectFailure Then
                Throw New WebException("Etes-vous derrière un FireWall, dans ce cas, utilisez les paramètres du Proxy" & vbCrLf & ex.ToString)
            ElseIf ex.Status = WebExceptionStatus.ProtocolError Then
                Throw New WebException("Problème de proxy." & vbCrLf & ex.ToString)
            ElseIf ex.Status = WebExceptionStatus.ProxyNameResolutionFailure Then
                Throw New WebException("Problème de proxy." & vbCrLf & ex.ToString)
            Else
                Throw New WebException(ex.Message)
            End If
        End Try
    End Sub

    Public Shared Sub DownloadFile(ByVal url As String, ByVal chemin As String)
        Dim Downloader As New WebClient
        Dim Waiting As MiseAJour
        Dim tStart As Long
        tStart = Environment.TickCount

        If Not IsConnected() Then Throw New WebException("Vous n'êtes pas connecté à Internet")

        If CONFIG.GENERAL.mInternet.ProxyAddress.Length > 0 Then
            Dim myProxy As New WebProxy
            Downloader.Proxy = myProxy
            Try
                Dim NewUri As New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                myProxy.Address = NewUri
            Catch ex As Exception
                Throw New WebException("L'adresse du proxy n'est pas valide." & vbCrLf & ex.Message)
            End Try
            myProxy.Credentials = New NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            Downloader.Proxy = myProxy
        End If


        ' MiseAJour is shown without being modal, and the download runs synchronously on the
        ' calling thread.
        Waiting = New MiseAJour
        Try
            Waiting.Show()
            ' Only the part after the last backslash is shown; with no backslash, LastIndexOf
            ' gives -1 and the whole path is used.
            Waiting.Chem.Text = "Début du téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1)
            ' DoEvents lets the window paint before the blocking DownloadFile call holds up the
            ' message loop.
            Application.DoEvents()

            Downloader.DownloadFile(url, chemin)
            Downloader.Dispose()

            ' Elapsed milliseconds divided by 1000; for example 2500 ms shows as "2.5", with the
            ' current culture's decimal separator.
            Waiting.Chem.Text = "téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1) & " effectué en " & CStr((Environment.TickCount - tStart) / 1000) & " secondes"
            Application.DoEvents()
            Waiting.Close()
        Catch ex As WebException
            Downloader.Dispose()
            Waiting.Close()
            If ex.Status = WebExceptionStatus.ConnectFailure Then
                Throw New WebException("Etes-vous derrière un FireWall, dans ce cas, utilisez les paramètres du Proxy" & vbCrLf & ex.ToString)
            ElseIf ex.Status = WebExceptionStatus.ProtocolError Then
                Throw New WebException("Problème de proxy." & vbCrLf & ex.ToString)
            ElseIf ex.Status = WebExceptionStatus.ProxyNameResolutionFailure Then
                Throw New WebException("Problème de proxy." & vbCrLf & ex.ToString)
            Else
                Throw New WebException(ex.Message)
            End If
        End Try
    End Sub

    Public Shared Sub DownloadFileNew(ByVal url As String, ByVal chemin As String)


        If Not IsConnected() Then Throw New WebException("Vous n'êtes pas connecté à Internet")

        Dim request As HttpWebRequest = CType(HttpWebRequest.Create(url), HttpWebRequest)
        ' One-second limit on getting the response; reading the body is governed by
        ' ReadWriteTimeout, not by this value.
        request.Timeout = 1000
        If CONFIG.GENERAL.mInternet.ProxyAddress.Length > 0 Then

            Dim myProxy As New WebProxy
            request.Proxy = myProxy
            Try
                Dim NewUri As New Uri(CONFIG.GENERAL.mInternet.ProxyAddress)
                myProxy.Address = NewUri
            Catch ex As Exception
                Throw New WebException("L'adresse du proxy n'est pas valide." & vbCrLf & ex.Message)
            End Try
            myProxy.Credentials = New NetworkCredential(CONFIG.GENERAL.mInternet.User, CONFIG.GENERAL.mInternet.PassWord)
            request.Proxy = myProxy

        End If


        ' This call sits outside the Try, so a failure to connect goes straight to the caller with
        ' nothing to close.
        Dim response As HttpWebResponse = CType(request.GetResponse, HttpWebResponse)
        Try
        ' VB array bounds are inclusive, so this holds 8093 bytes, and each Read asks for 8092.
        Dim bytesRead(8092) As Byte

        Dim remoteStream As Stream = response.GetResponseStream()
        Dim c As Integer
        ' ContentLength is -1 when the server sends no length; the percentages and kilobyte totals
        ' below are then meaningless.
        Dim bytesfich As Integer = CInt(response.ContentLength)

        Dim TotalByteLues As Integer = 0
        Dim tStart As Integer = Environment.TickCount

        RaiseEvent ProgressionDownload("Téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1) & " en cours ... 0%", 0, CInt(bytesfich / 1024), "", "")

        ' The existing file is deleted first because every chunk below is appended.
        If File.Exists(chemin) Then File.Delete(chemin)
        ' Any positive value lets the loop run; Read returning 0 ends it after one last pass that
        ' writes zero bytes and raises a final event.
        c = 2
        Dim pos1 As String
        Dim writer As FileStream
        Dim el As Integer
        Dim ProLect As Single
        Dim totsec As Integer
        Dim poscool As String
        Dim pos2 As String
        Dim pos3 As String
        Do While c > 0
            c = remoteStream.Read(bytesRead, 0, 8092)
            TotalByteLues += c
            ' The file is reopened in Append mode and closed for every chunk, so no handle stays
            ' open between reads.
            writer = New FileStream(chemin, FileMode.Append, FileAccess.Write)
            writer.Write(bytesRead, 0, c)
            writer.Close()

            el = CInt((Environment.TickCount - tStart) / 1000)
            ProLect = CSng(TotalByteLues / bytesfich)
            ' totsec is the elapsed time divided by the fraction read, a projected total; 4 s at
            ' 0.25 gives 16.
            totsec = CInt(el / ProLect)
            ' The "%" format multiplies by 100, so 0.25 shows as "25 %".
            poscool = Format(ProLect, "0 %")

            pos1 = "Téléchargement de " & chemin.Substring(chemin.LastIndexOf("\") + 1) & " en cours ... " & poscool
            pos2 = "Temps écoulé" & vbTab & ": " & el.ToString & " secondes"
            pos3 = "Temps restant" & vbTab & ": " & totsec.ToString & " secondes"
            ' Kilobyte values are rounded by CInt with banker's rounding, so 1536 bytes gives 2
            ' and 2560 bytes also gives 2.
            RaiseEvent ProgressionDownload(pos1, CInt(TotalByteLues / 1024), CInt(bytesfich / 1024), pos2, pos3)
        Loop
        remoteStream.Close()
        Finally
            ' The response is closed even if a read or file write throws, while remoteStream is
            ' closed only when the loop finishes.
            response.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Adresse and Fic are joined directly to the file names, so each needs its own trailing
    ''' separator; the downloaded version_new.txt stays on disk afterwards.
    ''' </summary>
    Public Shared Function CheckVersion(ByVal Adresse As String, ByVal Fic As String, ByVal CurrentVersion As String) As Boolean
        Try
            DownloadFileNew(Adresse & "version.txt", Fic & "version_new.txt")
            If File.Exists(Fic & "version_new.txt") Then
                Dim A As New IO.StreamReader(Fic & "version_new.txt")
                Dim NewVers As String
                NewVers = A.ReadLine
                A.Close()
                Dim CurrVers As String = CurrentVersion
                Dim SPLITS As String() = NewVers.Split("."c)
                Dim SplitC As String() = CurrVers.Split("."c)
                ' Major and minor are compared as text, so "2.03" and "2.3" count as different; a
                ' release that changes either is never offered here.
                If SPLITS(0) = SplitC(0) And SPLITS(1) = SplitC(1) Then
                    If New Version(NewVers) > New Version(CurrVers) Then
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
        ' Any failure, whether download, file read, too few components or an unparseable Version,
        ' ends here as False.
        Return False
    End Function
    ''' <summary>
    ''' Unlike CheckVersion, this reports only a higher major, or the same major with a higher
    ''' minor; build and revision are ignored.
    ''' </summary>
    Public Shared Function CheckVersionNewer(ByVal Adresse As String, ByVal Fic As String, ByVal CurrentVersion As String) As Boolean
        Try
            DownloadFileNew(Adresse & "version.txt", Fic & "version_new.txt")
            If File.Exists(Fic & "version_new.txt") Then
                Dim A As New IO.StreamReader(Fic & "version_new.txt")
                Dim NewVers As String
                NewVers = A.ReadLine
                A.Close()
                Dim CurrVers As String = CurrentVersion
                Dim SPLITS As String() = NewVers.Split("."c)
                Dim SplitC As String() = CurrVers.Split("."c)
                ' "3.0" against "2.9.9" gives True, and "2.3.9" against "2.3.1" gives False; a
                ' non-numeric part throws and is turned into False.
                If (CInt(SPLITS(0)) > CInt(SplitC(0))) Or (CInt(SPLITS(0)) = CInt(SplitC(0)) And CInt(SPLITS(1)) > CInt(SplitC(1))) Then
                    Return True
                End If
                Return False
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

End Class
