' Wraps HTTP access and local version lookup for an updater. Each network method first calls
' IsConnected and throws a WebException when no interface is up, then sends a GET with
' HttpWebRequest. DownloadFileNew streams a response body to disk in chunks and raises
' ProgressionDownload once per chunk. CheckVersion uses it to fetch a remote version.txt, then
' compares that text with the ProductVersion that GetVersion reads. GetMajorVersion feeds
' GetCheminCleLicence, which GetLicenceUser uses to read a user name stored under
' HKEY_CURRENT_USER.
Imports System.Net
Imports System
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Win32
Public Class MyTelechargement

    <DllImport("wininet.dll")> _
    Public Shared Function InternetGetConnectedState(ByRef Description As Integer, ByVal ReservedValue As Integer) As Integer
    End Function

    Public Shared Function IsConnected() As Boolean
        ' GetIsNetworkAvailable is True when any network interface is up, so it does not prove a
        ' remote server is reachable; the request itself can still fail.
        Return NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
    End Function

    Public Shared Sub HitUrl(ByVal url As String)
        If Not IsConnected() Then
            Throw New WebException("Vous n'êtes pas connecté à Internet")
        End If

        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        ' GetResponse throws a WebException for error statuses; the body is never read, and
        ' closing the response releases the connection.
        Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
        response.Close()
    End Sub

    ''' <summary>
    ''' Value is the byte count of the latest chunk, not a running total, so handlers must sum it
    ''' themselves.
    ''' </summary>
    Public Shared Event ProgressionDownload(ByVal Value As Integer)

    Public Shared Sub DownloadFileNew(ByVal url As String, ByVal chemin As String)
        If Not IsConnected() Then
            Throw New WebException("Vous n'êtes pas connecté à Internet")
        End If

        'Passe le fichier de la source dans le fichier de la destination

        'on indique la source
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
        Dim myBuffer(8092) As [Byte]
        Dim strResponse As Stream = response.GetResponseStream()
        Try
        Dim taille_fichier As Integer = CType(response.ContentLength, Integer)

        Dim nbr_var As Integer = 0
        Dim poids_total As Integer = 0


        Dim tic As Integer = Environment.TickCount

        'on supprime si il existe déjà dans la destination
        If File.Exists(chemin) = True Then
            ' Each chunk is appended by reopening the file, so an earlier file at this path must
            ' go or the new bytes would land after its old content.
            File.Delete(chemin)
        End If

        'on boucle jusqu'à ce que l'on est fini !
        nbr_var = 2
        ' nbr_var is seeded nonzero so the loop runs at least once; it ends when Read returns 0 at
        ' end of stream or when MyMain.IsOK stops being True, and the latter leaves a partial
        ' file.
        Do While nbr_var > 0 And MyMain.IsOK = True

            'on remplie la taille du paquet envoyé et on ajoute le poids total pour la temp mis pour tout envoyer
            nbr_var = strResponse.Read(myBuffer, 0, 8092)
            poids_total += nbr_var

            'on envoie les données dans le fichier
            Dim fichStream As FileStream
            ' Opening in Append mode and closing after each chunk keeps everything written so far
            ' on disk even if a later Read throws.
            fichStream = New FileStream(chemin, FileMode.Append, FileAccess.Write)
            fichStream.Write(myBuffer, 0, nbr_var)
            fichStream.Close()

            Dim poids_secondes As Single
            'calcul
            Dim actTimer As Integer
            actTimer = CInt((Environment.TickCount - tic) / 1000)
            ' This is the fraction of the reported length received so far; when ContentLength is
            ' -1 it goes negative and the next test skips the division. With 10 s elapsed at 0.5,
            ' restantTimer becomes 20.
            poids_secondes = CSng(poids_total / taille_fichier)
            Dim restantTimer As Integer
            If poids_secondes > 0 Then restantTimer = CInt(actTimer / poids_secondes)

            ' When the stream ends, the final pass writes nothing and raises the event with 0.
            RaiseEvent ProgressionDownload(nbr_var)
        Loop
        Finally
            ' Closing in Finally frees the connection even when a file write throws.
            strResponse.Close()
            response.Close()
        End Try

    End Sub

    Public Shared Function GetSizeFileNew(ByVal url As String) As Integer
        If Not IsConnected() Then
            Throw New WebException("Vous n'êtes pas connecté à Internet")
        End If

        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(url), HttpWebRequest)
        Dim response As HttpWebResponse = DirectCast(request.GetResponse(), HttpWebResponse)
        Dim strResponse As Stream = response.GetResponseStream()
        ' ContentLength is -1 when the server sends no length header; the body stream is closed
        ' unread after a full GET.
        Dim taille_fichier As Integer = CType(response.ContentLength, Integer)
        strResponse.Close()
        Return taille_fichier
    End Function

    Public Shared Function CheckVersion(ByVal Adresse As String, ByVal Path As String, ByVal PathUpdate As String) As Boolean
        Try
            ' A WebException from here, including the not-connected one, is rethrown by the
            ' handler below; any other failure makes the function return False.
            DownloadFileNew(Adresse & "version.txt", System.IO.Path.Combine(PathUpdate, "version_new.txt"))
            If File.Exists(System.IO.Path.Combine(PathUpdate, "version_new.txt")) Then
                Dim sr As StreamReader
                sr = New StreamReader(System.IO.Path.Combine(PathUpdate, "version_new.txt"))
                Dim VersionNewString As String
                VersionNewString = sr.ReadLine
                sr.Close()
                Dim VersionActString As String
                VersionActString = GetVersion(Path)
                Dim VersionNew As String()
                VersionNew = VersionNewString.Split(".")
                Dim VersionAct As String()
                VersionAct = VersionActString.Split(".")
                ' A version counts as newer only when its first two components match and its third
                ' is higher: remote 2.1.5 against installed 2.1.3 gives True, while 2.2.0 against
                ' 2.1.3 gives False.
                If VersionNew(0) = VersionAct(0) And VersionNew(1) = VersionAct(1) Then
                    If CInt(VersionNew(2)) > CInt(VersionAct(2)) Then Return True Else Return False
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' Other exceptions are swallowed. For example, an installed version of Inconnue splits
            ' into one element, index 1 is out of range, and the function returns False.
            If TypeOf ex Is WebException Then Throw
        End Try
        Return False
    End Function

    Public Shared Function GetCheminCleLicence(ByVal Path As String) As String
        Return "Software\Cynorel\" & GetMajorVersion(Path) & "\Licence"
    End Function

    Public Shared Function GetVersion(ByVal Path As String) As String
        If File.Exists(System.IO.Path.Combine(Path, "Cynorel.exe")) Then
            Dim Version As FileVersionInfo
            Version = FileVersionInfo.GetVersionInfo(System.IO.Path.Combine(Path, "Cynorel.exe"))
            Return Version.ProductVersion
        Else
            ' This is a non-numeric placeholder; callers that split it on dots get a single
            ' element.
            Return "Inconnue"
        End If
    End Function

    Public Shared Function GetMajorVersion(ByVal Path As String) As String
        Dim str As String = GetVersion(Path)
        Dim split() As String = str.Split(".")
        Return split(0) & "." & split(1)
    End Function

    Public Shared Function GetLicenceUser(ByVal Path As String) As String
        Dim Reg As Microsoft.Win32.RegistryKey = Nothing
        Try
            ' The Try also covers building the key path, so a missing version or an access error
            ' both end with Reg as Nothing and an empty result.
            Reg = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(Path), False)
        Catch ex As Exception

        End Try
        ' OpenSubKey returns Nothing when the key does not exist.
        If Reg Is Nothing Then Return ""
        ' Returns the Utilisateur value, or an empty string when that value is absent.
        Dim Retour As String = CStr(Reg.GetValue("Utilisateur", ""))
        Reg.Close()
        Return Retour
    End Function

End Class
