' Stand-in for the update and statistics web server that the programs call (www.updates.example,
' updates.example, www.stats.example, www.stats-carto.example): a local HTTP and HTTPS server that answers
' GET /fichiers/install/<file> with the file of that name from the folder it is given (version.txt,
' Majx86.zip, with Content-Length) and GET /php/<page>.php (Update.php, stats.php) with 200 "OK".
' HTTPS takes the certificate and key that Mono's HttpListener reads for its port from
' ~/.config/.mono/httplistener/<port>.cer and <port>.pvk (certificat.sh makes them).
' The web services of the geocoding part and the map tiles are answered by ServicesWeb.vb.
' Every request is written to the console and to hits.log in that folder.
' Usage: mono UpdateServer.exe <folder> [port, 80 by default] [HTTPS port, 443 by default]
Imports System.IO
Imports System.Net
Imports System.Threading

Public Class UpdateServer

    Private ReadOnly Listener As New HttpListener
    Private ReadOnly Folder As String

    Public Sub New(ByVal Folder As String, ByVal Port As Integer, ByVal PortHttps As Integer)
        Me.Folder = Folder
        Listener.Prefixes.Add("http://*:" & Port & "/")
        Listener.Prefixes.Add("https://*:" & PortHttps & "/")
    End Sub

    Public Sub Start()
        Listener.Start()
        Dim T As New Thread(AddressOf Ecoute)
        T.IsBackground = True
        T.Start()
    End Sub

    Public Sub [Stop]()
        Listener.Close()
    End Sub

    Private Sub Ecoute()
        While Listener.IsListening
            Dim Context As HttpListenerContext
            Try
                Context = Listener.GetContext()
            Catch ex As Exception
                Exit While
            End Try
            Try
                Repond(Context)
            Catch ex As Exception
                Console.WriteLine(ex.Message)
            End Try
        End While
    End Sub

    Private Sub Repond(ByVal Context As HttpListenerContext)
        Dim Requete As HttpListenerRequest = Context.Request
        Dim Reponse As HttpListenerResponse = Context.Response
        Dim Ligne As String = Now.ToString("s") & " " & Requete.HttpMethod & " " & Requete.Url.Scheme & "://" & Requete.Url.Host & Requete.RawUrl
        Console.WriteLine(Ligne)
        SyncLock Listener
            File.AppendAllText(Path.Combine(Folder, "hits.log"), Ligne & vbLf)
        End SyncLock

        Dim Nom As String = Path.GetFileName(Requete.Url.AbsolutePath)
        Dim Fichier As String = Path.Combine(Folder, Nom)
        If Nom.EndsWith(".php", StringComparison.OrdinalIgnoreCase) Then
            Dim Texte() As Byte = Text.Encoding.UTF8.GetBytes("OK")
            Reponse.ContentLength64 = Texte.Length
            Reponse.OutputStream.Write(Texte, 0, Texte.Length)
        ElseIf ServicesWeb.Repond(Requete, Reponse) Then
            ' a geocoding, routing, distance, isoline or elevation service (ServicesWeb.vb)
        ElseIf Nom <> "" AndAlso File.Exists(Fichier) Then
            Using Flux As FileStream = File.OpenRead(Fichier)
                Reponse.ContentLength64 = Flux.Length
                Flux.CopyTo(Reponse.OutputStream)
            End Using
        Else
            Reponse.StatusCode = 404
        End If
        Reponse.Close()
    End Sub

    Public Shared Sub Main(ByVal Args() As String)
        If Args.Length = 0 Then
            Console.WriteLine("Usage: UpdateServer.exe <folder> [port] [HTTPS port]")
            Return
        End If
        Dim Port As Integer = If(Args.Length > 1, CInt(Args(1)), 80)
        Dim PortHttps As Integer = If(Args.Length > 2, CInt(Args(2)), 443)
        Dim Serveur As New UpdateServer(Path.GetFullPath(Args(0)), Port, PortHttps)
        Serveur.Start()
        Console.WriteLine("Listening on ports " & Port & " and " & PortHttps & " (HTTPS), serving " & Args(0))
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Class
