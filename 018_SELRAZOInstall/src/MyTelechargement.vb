' Network and per-user registry helpers. HitUrl sends one GET request after checking that a
' network is available. GetVersion and GetMajorVersion read this assembly's version, and
' GetCheminCleLicence turns its major.minor part into the current-user key path shared by
' GetLicenceUser, SetDataPath, GetCurrentPathData and GetCurrentPGMPath. CheckWritePermission
' probes a folder by creating a temporary file, and Associer writes file associations under
' HKEY_CLASSES_ROOT.
Imports System.Net
Imports Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.IO
Imports System
Imports System.Security
Imports System.Security.Permissions

Public Class MyTelechargement

    Public Shared Event ProgressionDownload(ByVal Value As Integer)

    <System.Runtime.InteropServices.DllImport("wininet.dll")> _
    Public Shared Function InternetGetConnectedState(ByRef Description As Integer, ByVal ReservedValue As Integer) As Integer
    End Function

    ''' <summary>
    ''' GetIsNetworkAvailable only says that some network interface is up, not that the internet can
    ''' be reached.
    ''' </summary>
    Public Shared Function IsConnected() As Boolean
        ' renvoie True si une connexion est disponible, sinon false.
        Return NetworkInformation.NetworkInterface.GetIsNetworkAvailable()
    End Function
    ''' <summary>
    ''' Throws only when no network is available; any failure of the request itself is swallowed,
    ''' and the response is closed without being read.
    ''' </summary>
    Public Shared Sub HitUrl(ByVal url As String)
        If Not IsConnected() Then
            Throw New WebException("Vous n'êtes pas connecté à Internet")
            ' cette Exception est évidemment à décortiquer pour avoir un message clair.
        End If
        Try
            Dim httpReq As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            Dim httpResp As HttpWebResponse = CType(httpReq.GetResponse(), HttpWebResponse)
            httpResp.Close()

        Catch ex As Exception

        End Try
    End Sub

    Public Shared Function GetCheminCleLicence() As String
        Dim Chemin As String = "Software\Cynorel\" & GetMajorVersion() & "\Licence"
        Return Chemin
    End Function
    Public Shared Function GetVersion() As String
        Dim Ver As String = ""
        Ver = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString

        Return Ver
    End Function

    Public Shared Function GetMajorVersion() As String
        Dim Ver As String = GetVersion()
        Dim sVers() = Ver.Split(".")
        Return sVers(0) & "." & sVers(1)
    End Function
    Public Shared Function GetLicenceUser() As String
        Dim Machine As Microsoft.Win32.RegistryKey = Nothing
        Dim Utilisateur As String

        Try
            ' Opened read-only; a missing key or a failed open makes the method return an empty
            ' user.
            Machine = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence(), False)
        Catch ex As Exception

        End Try

        If Machine Is Nothing Then
            Return ""
        End If


        ' Falls back to an empty string when the value is absent.
        Utilisateur = Machine.GetValue("Utilisateur", "")
        Machine.Close()
        Return Utilisateur

    End Function

    ''' <summary>
    ''' Stores both folders without one trailing separator, so C:\Data\ from LanceInstall is stored
    ''' as C:\Data. Every error, including a key that cannot be opened, is swallowed, so the caller
    ''' learns nothing of a failure.
    ''' </summary>
    Public Shared Sub SetDataPath(ByVal DataPath As String, ByVal PGMPath As String)

        Try
            Dim Machine As Microsoft.Win32.RegistryKey
            Try
                ' CreateSubKey opens the key writable if it exists or creates it; OpenSubKey is
                ' tried only if that throws.
                Machine = Registry.CurrentUser.CreateSubKey(GetCheminCleLicence)
            Catch ex As Exception
                Machine = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
            End Try

            If DataPath.EndsWith(IO.Path.DirectorySeparatorChar) = True Then
                DataPath = DataPath.Remove(DataPath.Length - 1, 1)
            End If
            If PGMPath.EndsWith(IO.Path.DirectorySeparatorChar) = True Then
                PGMPath = PGMPath.Remove(PGMPath.Length - 1, 1)
            End If

            Machine.SetValue("DataPath", DataPath)
            Machine.SetValue("PGMPath", PGMPath)

            Machine.Close()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Returns the stored data folder only while that folder still exists; a missing key, a missing
    ''' value or a deleted folder all give an empty string.
    ''' </summary>
    Public Shared Function GetCurrentPathData()

        Dim Machine As Microsoft.Win32.RegistryKey
        Machine = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)

        If Machine IsNot Nothing Then

            Try
                Dim DataPath As String = Machine.GetValue("DataPath", "")
                If Directory.Exists(DataPath) = True Then
                    Return DataPath
                End If
            Catch ex As Exception

            Finally
                Machine.Close()
            End Try

        End If
        Return ("")


    End Function
    Public Shared Function CheckWritePermission(ByVal Path As String) As Boolean
        ' The folder, or the nearest one above it that exists, must take a file: the account's
        ' rights show only when it writes.
        Dim Dossier As String = System.IO.Path.GetFullPath(Path)
        ' For example, for C:\P\New\Sub with only C:\P present, the loop stops at C:\P. At a drive
        ' root GetDirectoryName returns Nothing, which also ends the loop.
        Do Until Directory.Exists(Dossier) Or System.IO.Path.GetDirectoryName(Dossier) Is Nothing
            Dossier = System.IO.Path.GetDirectoryName(Dossier)
        Loop
        Try
            ' A random name avoids clashing with existing files, and DeleteOnClose removes the
            ' probe as soon as it is closed.
            File.Create(System.IO.Path.Combine(Dossier, System.IO.Path.GetRandomFileName()), 1, FileOptions.DeleteOnClose).Close()
        Catch exErreur As Exception
            MsgBox("Vous n'êtes pas admistrateur de votre poste." & vbCrLf & "Vous devez exécuter ce programme d'installation en tant qu'administrateur." & vbCrLf & vbCrLf & exErreur.Message, MsgBoxStyle.Exclamation, "Installation de Cynorel")
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Same rules as GetCurrentPathData, applied to the stored program folder.
    ''' </summary>
    Public Shared Function GetCurrentPGMPath()
        Dim Machine As Microsoft.Win32.RegistryKey
        Machine = Registry.CurrentUser.OpenSubKey(GetCheminCleLicence, True)
        If Machine IsNot Nothing Then

            Try
                Dim PGMPath As String = Machine.GetValue("PGMPath", "")
                If Directory.Exists(PGMPath) = True Then
                    Return PGMPath
                End If
            Catch ex As Exception

            Finally
                Machine.Close()
            End Try

        End If
        Return ""

    End Function

    ''' <summary>
    ''' Registers "Cynorel.&lt;EXT&gt;" with its description, icon and open command, then points
    ''' ".&lt;EXT&gt;" at it last. For example, "SELRAZO" writes HKCR\Cynorel.SELRAZO and HKCR\.SELRAZO.
    ''' Registry errors are not caught here.
    ''' </summary>
    Public Shared Sub Associer(ByVal Extension As String, ByVal Description As String, ByVal FicIco As String, ByVal FicExe As String)

        ' Each key is closed right after its value is set, before the next one is created.
        Dim Machine As Microsoft.Win32.RegistryKey
        ' Cynorel.Selrazo  ( nom du soft)

        Machine = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension)
        Machine.SetValue("", Description) ' Nom de la nouvelle extension de fichier
        Machine.Close()

        Machine = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\DefaultIcon")
        Machine.SetValue("", FicIco) ' Icone par défaut de la nouvelle extension
        Machine.Close()

        Machine = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\Shell")
        ' Makes "open" the default verb, matching the Shell\Open\Command key written next.
        Machine.SetValue("", "open")
        Machine.Close()

        Machine = Registry.ClassesRoot.CreateSubKey("Cynorel." & Extension & "\Shell\Open\Command")
        ' The executable path and %1 are each quoted so that paths with spaces reach the program
        ' as single arguments; for example, C:\P\App.exe gives "C:\P\App.exe" "%1".
        Machine.SetValue("", """" & FicExe & """ ""%1""")  ' Chemin de l’application par défaut acceptant la nouvelle extension 
        Machine.Close()

        Machine = Registry.ClassesRoot.CreateSubKey("." & Extension)
        Machine.SetValue("", "Cynorel." & Extension) ' Lien entre l'extension et le nom du soft
        Machine.Close()

    End Sub

End Class
