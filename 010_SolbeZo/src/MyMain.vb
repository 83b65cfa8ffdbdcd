' Runs a self-update for the application installed in the parent of the updater's own folder.
' Fenetre wires the window's three events, so that Demarrage sets the folder paths and Lancement
' runs Main: download the package, report to the server, unzip, stop the running application, copy
' the files over it, then relaunch. The shared IsOK flag gates each step: any failure, or the
' Interruption event, sets it False and the later steps are skipped. Whatever the outcome, Main
' ends by calling Close, which relaunches the main executable and exits.
Imports System.IO
Imports System.Net.Sockets
Imports System.IO.Compression

Public Class MyMain
    Public Shared DialogMAJ As MiseAJour
    ''' <summary>
    ''' Starts True and is only ever set False, by a failed step or by Interruption.
    ''' </summary>
    Public Shared IsOK As Boolean = True
    ''' <summary>
    ''' Total bytes expected for the download; it is added to, not assigned, and is the divisor for
    ''' the progress ratio.
    ''' </summary>
    Public Shared TotalSize As Integer = 0
    Public Shared CurrentSize As Integer = 0
    ''' <summary>
    ''' Value of Environment.TickCount in milliseconds when the download starts, used to compute
    ''' elapsed time.
    ''' </summary>
    Public Shared Timestart As Integer = 0

    Public Shared DataPath As String = ""
    Public Shared MajPath As String = ""
    Public Shared ExtractPath As String = ""

    ''' <summary>
    ''' The update window (from SELRAZO.Config) raises its steps; the updater runs them.
    ''' </summary>
    Public Shared Function Fenetre() As MiseAJour
        Dim F As New MiseAJour
        AddHandler F.Demarrage, AddressOf Demarrage
        AddHandler F.Lancement, AddressOf Main
        AddHandler F.Interruption, AddressOf Interruption
        Return F
    End Function

    Private Shared Sub Demarrage(ByVal F As MiseAJour)
        Start(F)
        ' Start cannot fail by itself, so this closes at once only if Interruption was raised
        ' before this point.
        If Not IsOK Then
            Close()
        End If
    End Sub

    Private Shared Sub Interruption()
        IsOK = False
    End Sub

    Public Shared Sub Start(ByVal F As MiseAJour)

        DialogMAJ = F

        ' ------- ' 
        Dim di As New System.IO.DirectoryInfo(Application.StartupPath)
        ' Goes up one level from the updater's folder, with a trailing separator, so the
        ' application is updated in place beside that folder.
        DataPath = di.Parent.FullName & Path.DirectorySeparatorChar

        MajPath = Path.Combine(DataPath, "Maj")
        ExtractPath = Path.Combine(MajPath, "Extract")

    End Sub

    Public Shared Sub Close()

        DialogMAJ.Close()

        If File.Exists(Path.Combine(DataPath, "Cynorel.exe")) Then
            Process.Start(Path.Combine(DataPath, "Cynorel.exe"))
        End If

        ' ------- ' 
        Application.Exit()

    End Sub


    Public Shared Sub Main()

        ' ------- ' 
        DownLoadDLLFromNet()

        ' ------- ' 
        If IsOK = True Then

            ' ------- ' 
            Dim URL As String = "http://www.updates.example/php/Update.php?var=MiseAJour"

            ' Appends the licence user and version read from the installation folder as query
            ' parameters.
            URL &= "&Utilisateur=" & MyTelechargement.GetLicenceUser(DataPath)
            URL &= "&Version=" & MyTelechargement.GetVersion(DataPath)
            URL &= "&architecture=x86"

            ' ------- ' 
            MyTelechargement.HitUrl(URL)

            ' ------- ' 
            If File.Exists(Path.Combine(MajPath, "Maj.zip")) Then

                ' Décompression du ZIP
                Try

                    DialogMAJ.Chem.Text = "Décompression du package, patientez ... "
                    MyCompress.UnZip(Path.Combine(MajPath, "Maj.zip"), Path.Combine(MajPath, "Extract"))

                Catch ex As Exception

                    ' ------- ' 
                    IsOK = False

                End Try
            End If
        Else

            ' ------- ' 
            If File.Exists(Path.Combine(MajPath, "Maj.zip")) Then
                ' After a failed or declined download, any partial or old package is removed so it
                ' is not unzipped on a later run.
                File.Delete(Path.Combine(MajPath, "Maj.zip"))
            End If

        End If

        If IsOK = True Then
            Dim prcs() As Process = Process.GetProcesses
            For i As Integer = 0 To prcs.Count - 1
                Try
                ' Process names exclude the extension; each test covers the plain name and names
                ' continuing after a dot, for both executable names, so their files can be
                ' overwritten.
                If prcs(i).ProcessName.StartsWith("Cynorel.") = True Or prcs(i).ProcessName = "Cynorel" = True Or prcs(i).ProcessName.StartsWith("Cynorel10.") = True Or prcs(i).ProcessName = "Cynorel10" = True Then
                    prcs(i).Kill()
                End If
                Catch ex As InvalidOperationException
                    ' Under Mono the name is read from the process itself, which may have ended since the list was taken.
                End Try
            Next
        End If

        ' ------- ' 
        If IsOK = True Then
            DialogMAJ.Chem.Text = "Copie des fichiers, patientez ... "
            CopieFichiers()
        End If

        ' ------- ' 
        Close()


    End Sub

    ' ----------- ' 
    Public Shared Sub DownLoadDLLFromNet()

        ' ------- ' 
        If MyTelechargement.IsConnected() Then

            ' ------- ' 
            Dim URLInstall As String = "https://www.updates.example/fichiers/install/"

            ' Ajout des dossiers ... ' 
            If Directory.Exists(Path.Combine(DataPath, "Maj")) = False Then
                ' Created before CheckVersion and the download, which write into these folders.
                MakeLibrary(Path.Combine(DataPath, "Maj"))
            End If

            If Directory.Exists(Path.Combine(DataPath, "Update")) = False Then
                MakeLibrary(Path.Combine(DataPath, "Update"))
            End If

            ' Contrôle de la version
            Try

                ' A False result means no newer version exists; the message is shown and the
                ' update stops without downloading.
                If MyTelechargement.CheckVersion(URLInstall, DataPath, Path.Combine(DataPath, "Update")) = False Then
                    MsgBox("Votre version est à jour !")
                    IsOK = False
                    Exit Sub
                End If

            Catch ex As Exception

                MsgBox("Un problème de connexion est survenu, vérifiez vos paramètres internet.", MsgBoxStyle.Information, "Mises à jour")
                IsOK = False
                Exit Sub

            End Try

            ' ------- ' 
            Dim DllFileName As String = ""

            ' Whatever the server's file name, the package is saved locally as Maj.zip, the name
            ' Main and CopieFichiers look for.
            DllFileName = "Majx86.zip"

            ' Téléchargement du fichier MAJ x86
            Try

                ' ------- ' 
                TotalSize += MyTelechargement.GetSizeFileNew(URLInstall & DllFileName)

                ' ------- ' 
                AddHandler MyTelechargement.ProgressionDownload, AddressOf ProgressionDownload

                ' ------- ' 
                Timestart = Environment.TickCount

                ' ------- ' 
                If IsOK = True Then
                    ' Progress events raised during this call reach ProgressionDownload; the
                    ' handler is removed afterwards on both paths, so a later download does not
                    ' report twice.
                    MyTelechargement.DownloadFileNew(URLInstall & DllFileName, Path.Combine(MajPath, "Maj.zip"))
                End If

                ' ------- ' 
                RemoveHandler MyTelechargement.ProgressionDownload, AddressOf ProgressionDownload

            Catch ex As Exception

                ' ------- ' 
                MsgBox("Un problème de connexion est survenu, le téléchargement a été interrompu. Recommencez ultérieurement.", MsgBoxStyle.Information, "Mises à jour")

                ' ------- ' 
                RemoveHandler MyTelechargement.ProgressionDownload, AddressOf ProgressionDownload

                ' ------- ' 
                IsOK = False

            End Try

        Else

            ' ------- ' 
            MsgBox("Un problème de connexion est survenu, vérifiez votre connexion Internet.", MsgBoxStyle.Information, "Mises à jour")
            IsOK = False

        End If

    End Sub

    ''' <summary>
    ''' Returns True only when it created the directory; an existing directory or a failure to
    ''' create it both give False.
    ''' </summary>
    Public Shared Function MakeLibrary(ByVal Path As String) As Boolean
        Try
            If Not System.IO.Directory.Exists(Path) Then
                System.IO.Directory.CreateDirectory(Path)
                Return True
            End If
            Return False
        Catch e As Exception
            Return False
        End Try
    End Function

    ' -------- '
    Public Shared Sub ProgressionDownload(ByVal Value As Integer)

        ' ------- ' 
        CurrentSize += Value

        ' ------- ' 
        Dim Text1, Text2 As String
        Dim percent_dl As Single

        ' ------- ' 
        DialogMAJ.Chem.Text = "Téléchargement de la mise à jour, patientez ... "

        Dim t_ecoule, t_restant As Integer
        t_ecoule = CInt((Environment.TickCount - Timestart) / 1000)
        percent_dl = CSng(CurrentSize / TotalSize)
        ' Remaining time is extrapolated from the rate so far: 10 s elapsed at 25 % gives 10 /
        ' 0.25 − 10 = 30 s.
        t_restant = CInt((t_ecoule / percent_dl) - t_ecoule)
        Text1 = "Temps écoulé" & vbTab & ": " & GetTimeString(t_ecoule)
        Text2 = "Temps restant" & vbTab & ": " & GetTimeString(t_restant)
        DialogMAJ.Ecoule.Text = Text1
        DialogMAJ.Restant.Text = Text2

        ' ------- ' 
        DialogMAJ.PBar.Maximum = TotalSize
        DialogMAJ.PBar.Value = CurrentSize

        ' ------- ' 
        DialogMAJ.Pct.Text = Format(percent_dl, "0 %")

        Dim SizeValueTotal As String = ""
        ' Below 1 MiB the size is shown in units of 1024 bytes, otherwise in units of 1048576 with
        ' one decimal; 524288 gives 512 Ko and 3145728 gives 3.0 Mo, the separators following the
        ' current culture.
        If TotalSize < 1048576 Then
            SizeValueTotal = Format(TotalSize / 1024, "# ### ##0") & " Ko"
        Else
            SizeValueTotal = Format(TotalSize / 1048576, "# ##0.0") & " Mo"
        End If

        Dim SizeValue As String = ""
        If CurrentSize < 1048576 Then
            SizeValue = Format(CurrentSize / 1024, "# ### ##0") & " Ko"
        Else
            SizeValue = Format(CurrentSize / 1048576, "# ##0.0") & " Mo"
        End If
        DialogMAJ.Poids.Text = SizeValue & " / " & SizeValueTotal

        ' ------- ' 
        Application.DoEvents()

    End Sub

    ' -------- '
    Public Shared Function GetTimeString(ByVal s As Integer) As String

        ' -------
        Dim TStr As String = ""

        ' -------
        If s < 60 Then
            TStr = s.ToString & " secs"
        Else
            ' Whole minutes with the remainder in seconds: 125 gives 2 and 5, so "2 minutes 5
            ' secs".
            Dim mins As Integer = Math.Floor(s / 60)
            Dim secs As Integer = (s - (mins * 60))
            TStr = mins.ToString & " minutes " & secs.ToString & " secs"
        End If

        ' -------
        Return TStr

    End Function

    ''' <summary>
    ''' Mirrors the extracted tree onto DataPath, overwriting existing files and keeping any files
    ''' the package does not contain. Only the clean-up of the extract folder and the zip has its
    ''' errors swallowed; copy errors propagate to the caller.
    ''' </summary>
    Private Shared Sub CopieFichiers()

        ' ------- '
        Dim ExtractInfo As New IO.DirectoryInfo(ExtractPath)

        ' -------
        For Each fi As FileInfo In ExtractInfo.GetFiles

            ' ------- ' Si le fichier existe, on le copi.
            IO.File.Copy(fi.FullName, Path.Combine(DataPath, fi.Name), True)
        Next

        ' -------
        For Each di As DirectoryInfo In ExtractInfo.GetDirectories

            ' ------- ' Si le fichier existe, on le copi.
            CopieFichiers(di, Path.Combine(DataPath, di.Name))
        Next

        ' Suppression du dossier 
        Try

            ' Suppression du dossier 
            Directory.Delete(ExtractPath, True)

            ' Suppression du ZIP
            File.Delete(Path.Combine(MajPath, "Maj.zip"))

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Creates the destination folder if needed, copies this folder's files with overwrite, then
    ''' recurses into each subfolder, so nested paths keep their relative layout under DataPath.
    ''' </summary>
    Private Shared Sub CopieFichiers(ByVal di As DirectoryInfo, ByVal DestPath As String)

        MakeLibrary(DestPath)

        For Each fi As FileInfo In di.GetFiles

            IO.File.Copy(fi.FullName, Path.Combine(DestPath, fi.Name), True)
        Next

        ' -------
        For Each di2 As DirectoryInfo In di.GetDirectories

            ' ------- ' Si le répertoire existe, on le copi.
            CopieFichiers(di2, Path.Combine(DestPath, di2.Name))
        Next


    End Sub

End Class
