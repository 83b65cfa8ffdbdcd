Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Win32
Imports Xunit

' The updater and the installers stop Cynorel processes, write the licence key of the user and end with
' Application.Exit: their tests run one at a time.
<CollectionDefinition("Cynorel", DisableParallelization:=True)>
Public Class CynorelCollection
End Class

''' <summary>
''' The stand-in update and statistics server on free ports of this machine, serving a folder of its own;
''' the programs' host names reach it through a proxy setting. The proxy hands plain HTTP on to the server and opens
''' a tunnel (CONNECT) to its HTTPS port, whose self-signed certificate for the update host names (certificat.sh)
''' this process trusts while the server runs: that certificate alone, and only for its untrusted root.
''' </summary>
Public Class ServeurLocal
    Implements IDisposable

    Public ReadOnly Site As String = Path.Combine(Path.GetTempPath(), "site-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly ProxyAvant As IWebProxy = WebRequest.DefaultWebProxy
    Private ReadOnly ValidationAvant As Security.RemoteCertificateValidationCallback = ServicePointManager.ServerCertificateValidationCallback
    Private ReadOnly Serveur As UpdateServer.UpdateServer
    Private ReadOnly Proxy As New Sockets.TcpListener(IPAddress.Loopback, 0)
    Private ReadOnly Port As Integer = PortLibre()
    Private ReadOnly PortHttps As Integer = PortLibre()
    Private ReadOnly Certificat As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "httplistener", PortHttps & ".cer")

    Public Sub New()
        Directory.CreateDirectory(Site)
        Directory.CreateDirectory(Path.GetDirectoryName(Certificat))
        Dim Script As String = """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "certificat.sh") & """ """ & Path.GetDirectoryName(Certificat) & """ " & PortHttps
        Using P As Process = Process.Start(New ProcessStartInfo("bash", Script) With {.UseShellExecute = False})
            P.WaitForExit()
        End Using
        Dim Empreinte As String = New X509Certificate(Certificat).GetCertHashString()
        ServicePointManager.ServerCertificateValidationCallback = Function(Emetteur, C, Chaine, Erreurs) Erreurs = Security.SslPolicyErrors.None OrElse
            (Erreurs = Security.SslPolicyErrors.RemoteCertificateChainErrors AndAlso C.GetCertHashString() = Empreinte)
        Serveur = New UpdateServer.UpdateServer(Site, Port, PortHttps)
        Serveur.Start()
        Proxy.Start()
        Dim T As New Threading.Thread(AddressOf Accepte) With {.IsBackground = True}
        T.Start()
        WebRequest.DefaultWebProxy = New WebProxy("localhost", CType(Proxy.LocalEndpoint, IPEndPoint).Port)
    End Sub

    Private Shared Function PortLibre() As Integer
        Dim Libre As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Libre.Start()
        PortLibre = CType(Libre.LocalEndpoint, IPEndPoint).Port
        Libre.Stop()
    End Function

    Private Sub Accepte()
        Try
            Do
                Dim Client As Sockets.TcpClient = Proxy.AcceptTcpClient()
                Dim T As New Threading.Thread(Sub() Relaie(Client)) With {.IsBackground = True}
                T.Start()
            Loop
        Catch ex As Exception
            ' the proxy is stopped
        End Try
    End Sub

    ''' <summary>
    ''' One connection to the proxy: a CONNECT request opens a tunnel to the HTTPS port, any other request goes on to the
    ''' HTTP port; then the bytes pass both ways until a side closes.
    ''' </summary>
    Private Sub Relaie(ByVal Client As Sockets.TcpClient)
        Try
            Dim Flux As Stream = Client.GetStream()
            Dim Entete As String = ""
            While Not Entete.EndsWith(vbCrLf & vbCrLf)
                Dim Octet As Integer = Flux.ReadByte()
                If Octet < 0 Then Exit Try
                Entete &= ChrW(Octet)
            End While
            Dim Tunnel As Boolean = Entete.StartsWith("CONNECT ")
            Using Serveur As New Sockets.TcpClient("127.0.0.1", If(Tunnel, PortHttps, Port))
                Dim Vers As Stream = Serveur.GetStream()
                Dim Octets() As Byte = Text.Encoding.GetEncoding(28591).GetBytes(If(Tunnel, "HTTP/1.1 200 OK" & vbCrLf & vbCrLf, Entete))
                If Tunnel Then Flux.Write(Octets, 0, Octets.Length) Else Vers.Write(Octets, 0, Octets.Length)
                Dim Retour As New Threading.Thread(Sub()
                                                       Try
                                                           Vers.CopyTo(Flux)
                                                       Catch ex As Exception
                                                       End Try
                                                       Client.Close()
                                                   End Sub) With {.IsBackground = True}
                Retour.Start()
                Flux.CopyTo(Vers)
            End Using
        Catch ex As Exception
            ' a side closed its connection
        End Try
        Client.Close()
    End Sub

    Public Function Requetes() As String
        Return File.ReadAllText(Path.Combine(Site, "hits.log"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = ProxyAvant
        ServicePointManager.ServerCertificateValidationCallback = ValidationAvant
        Proxy.Stop()
        Serveur.Stop()
        File.Delete(Certificat)
        File.Delete(Path.ChangeExtension(Certificat, ".pvk"))
        Directory.Delete(Site, True)
    End Sub
End Class

''' <summary>
''' The window messages of a start of the program in this process, handled for a while. Under Mono an X event owed to
''' a window of an earlier start of this process, already disposed, can still come and ask that window's control for its
''' handle: it is dropped, as a new process never sees it.
''' </summary>
Public Module FenetresDuProgramme
    Public Sub Attendre(ByVal Millisecondes As Integer)
        Dim Fin As Date = Now.AddMilliseconds(Millisecondes)
        While Now < Fin
            Try
                System.Windows.Forms.Application.DoEvents()
            Catch ex As ObjectDisposedException
            End Try
            Threading.Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>
    ''' As in a new process, Mono's menu tracker holds no drop-down: one left in it by an earlier start (hidden without
    ''' being closed, its item since taken off the menu strip) threw at the next click of a window.
    ''' </summary>
    Public Sub OublieLesMenus()
        For Each Nom As String In {"AppClicked", "AppFocusChange"}
            GetType(System.Windows.Forms.ToolStripManager).GetField(Nom, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)?.SetValue(Nothing, Nothing)
        Next
    End Sub
End Module

''' <summary>
''' Puts HKCU\Software\Cynorel (licence, install paths) back as it was before the test.
''' </summary>
Public Class CleCynorel
    Implements IDisposable

    Private ReadOnly Valeurs As New List(Of Tuple(Of String, String, Object))

    Public Sub New()
        Lire("Software\Cynorel")
    End Sub

    Private Sub Lire(ByVal Chemin As String)
        Using Cle As RegistryKey = Registry.CurrentUser.OpenSubKey(Chemin)
            If Cle Is Nothing Then Return
            For Each Nom As String In Cle.GetValueNames()
                Valeurs.Add(Tuple.Create(Chemin, Nom, Cle.GetValue(Nom)))
            Next
            For Each SousCle As String In Cle.GetSubKeyNames()
                Lire(Chemin & "\" & SousCle)
            Next
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree("Software\Cynorel", False)
        For Each Valeur In Valeurs
            Using Cle As RegistryKey = Registry.CurrentUser.CreateSubKey(Valeur.Item1)
                Cle.SetValue(Valeur.Item2, Valeur.Item3)
            End Using
        Next
    End Sub
End Class

<Collection("Cynorel")>
Public Class UpdaterTests
    Implements IDisposable

    Private ReadOnly Serveur As New ServeurLocal
    Private ReadOnly Programme As String = Path.Combine(Path.GetTempPath(), "cynorel-" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(Programme)
        ' The installed Cynorel.exe: any exe of this build carries version 10.0.9; the stand-in server's exits at once.
        File.Copy(GetType(UpdateServer.UpdateServer).Assembly.Location, Path.Combine(Programme, "Cynorel.exe"))
        SolbeZo.MyMain.IsOK = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Serveur.Dispose()
        Directory.Delete(Programme, True)
    End Sub

    <Fact>
    Public Sub NewerVersionIsDownloadedUnzippedAndCopiedOverTheProgram()
        File.WriteAllText(Path.Combine(Serveur.Site, "version.txt"), "10.0.10" & vbCrLf)
        Using Zip As ZipArchive = ZipFile.Open(Path.Combine(Serveur.Site, "Majx86.zip"), ZipArchiveMode.Create)
            Using W As New StreamWriter(Zip.CreateEntry("LisezMoi.txt").Open())
                W.Write("10.0.10")
            End Using
            Using W As New StreamWriter(Zip.CreateEntry("Aide/Aide.txt").Open())
                W.Write("aide")
            End Using
        End Using
        File.WriteAllText(Path.Combine(Programme, "LisezMoi.txt"), "10.0.9")

        SolbeZo.MyMain.Start(SolbeZo.MyMain.Fenetre())
        SolbeZo.MyMain.DataPath = Programme & Path.DirectorySeparatorChar
        SolbeZo.MyMain.MajPath = Path.Combine(Programme, "Maj")
        SolbeZo.MyMain.ExtractPath = Path.Combine(SolbeZo.MyMain.MajPath, "Extract")
        SolbeZo.MyMain.Main()

        Assert.Equal("10.0.10", File.ReadAllText(Path.Combine(Programme, "LisezMoi.txt")))
        Assert.Equal("aide", File.ReadAllText(Path.Combine(Programme, "Aide", "Aide.txt")))
        Assert.False(File.Exists(Path.Combine(SolbeZo.MyMain.MajPath, "Maj.zip")))
        Assert.Contains("/php/Update.php?var=MiseAJour&Utilisateur=", Serveur.Requetes())
        Assert.Contains("&Version=10.0.9&architecture=x86", Serveur.Requetes())
        Assert.Contains("GET https://www.updates.example/fichiers/install/Majx86.zip", Serveur.Requetes())
    End Sub

    <Fact>
    Public Sub SameVersionOffersNoUpdate()
        File.WriteAllText(Path.Combine(Serveur.Site, "version.txt"), "10.0.9" & vbCrLf)
        Assert.False(SolbeZo.MyTelechargement.CheckVersion("https://www.updates.example/fichiers/install/", Programme, Programme))
        Assert.Equal("10.0.9", File.ReadAllLines(Path.Combine(Programme, "version_new.txt"))(0))
    End Sub

    ''' <summary>
    ''' A version file the server does not give is a connection problem for the updater, not an up-to-date version.
    ''' </summary>
    <Fact>
    Public Sub UnreadVersionIsNoUpToDateAnswer()
        Assert.Throws(Of WebException)(Function() SolbeZo.MyTelechargement.CheckVersion("https://www.updates.example/fichiers/absent/", Programme, Programme))
    End Sub

End Class
