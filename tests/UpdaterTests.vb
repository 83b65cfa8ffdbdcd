Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports Xunit

' SolbeZo ends with Application.Exit and starts Cynorel.exe: its tests run alone.
<CollectionDefinition("Updater", DisableParallelization:=True)>
Public Class UpdaterCollection
End Class

<Collection("Updater")>
Public Class UpdaterTests
    Implements IDisposable

    Private ReadOnly Site As String = Path.Combine(Path.GetTempPath(), "site-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Programme As String = Path.Combine(Path.GetTempPath(), "cynorel-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly ProxyAvant As IWebProxy = WebRequest.DefaultWebProxy
    Private ReadOnly Serveur As UpdateServer.UpdateServer

    Public Sub New()
        Directory.CreateDirectory(Site)
        Directory.CreateDirectory(Programme)
        ' The installed Cynorel.exe: any exe of this build carries version 10.0.9; the stand-in server's exits at once.
        File.Copy(GetType(UpdateServer.UpdateServer).Assembly.Location, Path.Combine(Programme, "Cynorel.exe"))
        Dim Libre As New Sockets.TcpListener(IPAddress.Loopback, 0)
        Libre.Start()
        Dim Port As Integer = CType(Libre.LocalEndpoint, IPEndPoint).Port
        Libre.Stop()
        Serveur = New UpdateServer.UpdateServer(Site, Port)
        Serveur.Start()
        ' The update host names reach the stand-in through a proxy setting that points at this machine.
        WebRequest.DefaultWebProxy = New WebProxy("localhost", Port)
        SolbeZo.MyMain.IsOK = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WebRequest.DefaultWebProxy = ProxyAvant
        Serveur.Stop()
        Directory.Delete(Site, True)
        Directory.Delete(Programme, True)
    End Sub

    <Fact>
    Public Sub NewerVersionIsDownloadedUnzippedAndCopiedOverTheProgram()
        File.WriteAllText(Path.Combine(Site, "version.txt"), "10.0.10" & vbCrLf)
        Using Zip As ZipArchive = ZipFile.Open(Path.Combine(Site, "Majx86.zip"), ZipArchiveMode.Create)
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
        Assert.Contains("/php/Update.php?var=MiseAJour&Utilisateur=&Version=10.0.9&architecture=x86", File.ReadAllText(Path.Combine(Site, "hits.log")))
    End Sub

    <Fact>
    Public Sub SameVersionOffersNoUpdate()
        File.WriteAllText(Path.Combine(Site, "version.txt"), "10.0.9" & vbCrLf)
        Assert.False(SolbeZo.MyTelechargement.CheckVersion("http://www.updates.example/fichiers/install/", Programme, Programme))
        Assert.Equal("10.0.9", File.ReadAllLines(Path.Combine(Programme, "version_new.txt"))(0))
    End Sub

End Class
