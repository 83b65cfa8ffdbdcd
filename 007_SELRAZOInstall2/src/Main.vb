''' <summary>
''' Installs the application from a zip archive embedded in the executable and then sets it up on
''' the machine. LanceInstall drives the whole sequence: it writes the archive next to the
''' installer, stops running instances, unzips into the Extract folder, copies the Donnees subtree
''' to the data folder and the rest to the program folder, and then adds shortcuts, file
''' associations and configuration. Shared fields carry state between these steps. IsOK records a
''' failure and gates every later block, and TotalSize and CurrentSize feed the progress controls on
''' the Chemins dialog while CopieFichiers walks the extracted tree.
''' </summary>
Public Class Main

    ''' <summary>
    ''' Loaded when the class is first used, from the Message section of the embedded language XML;
    ''' every status text below comes from it by id.
    ''' </summary>
    Public Shared LANGMESSAGES As New MyLangueManager(MyLangueManager.TypeLang.Message)
    ''' <summary>
    ''' The archive is unpacked into this subfolder of InstallPath, and the folder is deleted once
    ''' its content has been copied out.
    ''' </summary>
    Public Const ExtractRep As String = "Extract"
    ''' <summary>
    ''' This subfolder of the extracted tree goes to the data path; everything else goes to the
    ''' program path.
    ''' </summary>
    Public Const DonneesRep As String = "Donnees"
    Public Shared Culture As String = True

    Public Shared IsOK As Boolean = True
    ''' <summary>
    ''' Byte counts used for progress. TotalSize must be set by CountFiles before copying starts,
    ''' and CurrentSize only grows, so it is never reset between copies.
    ''' </summary>
    Public Shared TotalSize, CurrentSize As Long

    Public Shared InstallPath As String = Application.StartupPath
    Public Shared DataPath As String = ""
    Public Shared MajPath As String = ""

    Private Const SHCNE_ASSOCCHANGED = &H8000000
    Private Const SHCNF_IDLIST = &H0
    ''' <summary>
    ''' Win32 shell notification, called with the association-changed event so Explorer refreshes
    ''' file icons and associations.
    ''' </summary>
    Private Declare Sub SHChangeNotify Lib "shell32.dll" ( _
                        ByVal wEventId As Integer, _
                        ByVal uFlags As Integer, _
                        ByVal dwItem1 As IntPtr, _
                        ByVal dwItem2 As IntPtr)

    ''' <summary>
    ''' Opens the path dialog without changing the UI culture.
    ''' </summary>
    Public Shared Sub ac()
        Dim fc As New Chemins()
        fc.ShowDialog()
    End Sub


    ''' <summary>
    ''' Only the two listed display names change Culture; any other value keeps the current one. The
    ''' UI culture must be set before Chemins is created so that the form loads in that language.
    ''' </summary>
    Public Shared Sub FromLangue(ByVal selLangue As String)
        If selLangue = "Français" Then
            Culture = "fr-FR"
        ElseIf selLangue = "Anglais" Then
            Culture = "en-US"
        End If
        Threading.Thread.CurrentThread.CurrentUICulture = New System.Globalization.CultureInfo(Culture)
        Dim fc As New Chemins()
        If fc.ShowDialog() = DialogResult.OK Then
            Application.Exit()
        End If
    End Sub

    ''' <summary>
    ''' Returns IsOK, which this method only ever sets to False. A failed embed, a missing archive
    ''' or a failed unzip each skip every later block, while failures in shortcuts, associations or
    ''' configuration are swallowed and do not change the result.
    ''' </summary>
    Public Shared Function LanceInstall(ByVal FInstall As Chemins, ByVal PathPGM As String, ByVal PathData As String) As Boolean

        FInstall.Chem.Text = LANGMESSAGES.GetStringByNumber("Install.4")
        Application.DoEvents()
        If ExtractEmbededFile("Cynorel.zip", InstallPath) = False Then
            IsOK = False
        End If

        Dim zipExe As String = System.IO.Path.Combine(InstallPath, "Cynorel.zip")

        If System.IO.File.Exists(zipExe) = False Then
            IsOK = False
        End If

        ' Stops any running process whose name matches these four patterns before files in the
        ' program folder are overwritten.
        If IsOK Then
            Dim lProcesses() As Process
            lProcesses = Process.GetProcesses
            For i As Integer = 0 To lProcesses.Count - 1
                Try
                If lProcesses(i).ProcessName.StartsWith("Cynorel.") Or lProcesses(i).ProcessName = "Cynorel" Or lProcesses(i).ProcessName.StartsWith("Cynorel10.") Or lProcesses(i).ProcessName = "Cynorel10" Then
                    lProcesses(i).Kill()
                End If
                Catch ex As InvalidOperationException
                    ' Under Mono the name is read from the process itself, which may have ended since the list was taken.
                End Try
            Next
        End If

        If IsOK Then
            ' Builds an installation statistics query string from the licence user and version and
            ' passes it to HitUrl before unzipping.
            Dim hitString As String = "http://www.stats.example/php/stats.php?var=Installation"
            hitString &= "&Utilisateur=" & MyTelechargement.GetLicenceUser()
            hitString &= "&Version=" & MyTelechargement.GetVersion()
            hitString &= "&architecture=x86"
            MyTelechargement.HitUrl(hitString)
            If System.IO.File.Exists(zipExe) = True Then
                Try
                    FInstall.Chem.Text = LANGMESSAGES.GetStringByNumber("Install.4")
                    Application.DoEvents()
                    MyCompress.UnZip(zipExe, System.IO.Path.Combine(InstallPath, ExtractRep))
                Catch ex As Exception
                    IsOK = False
                End Try
            Else
                IsOK = False
            End If
        End If

        If IsOK Then
            System.IO.File.Delete(zipExe)
            ' Measured after the zip is deleted and before any copy, so the progress bar's maximum
            ' counts only extracted bytes.
            TotalSize = CountFiles()

            Dim p1 As String = System.IO.Path.Combine(InstallPath, ExtractRep)
            p1 = System.IO.Path.Combine(p1, DonneesRep)
            Dim di As New System.IO.DirectoryInfo(p1)
            CopieFichiers(FInstall, di, PathData)
            ' The data subtree must be deleted before the second copy, because that copy mirrors
            ' the whole Extract folder into the program path and would otherwise bring Donnees
            ' along with it.
            System.IO.Directory.Delete(p1, True)

            di = New System.IO.DirectoryInfo(System.IO.Path.Combine(InstallPath, ExtractRep))
            CopieFichiers(FInstall, di, PathPGM)
            System.IO.Directory.Delete(System.IO.Path.Combine(InstallPath, ExtractRep), True)
        End If

        If IsOK Then

            Try
                CreerRaccourcis(PathPGM)
            Catch ex As Exception
            End Try

            Try
                LanceAssociation(PathPGM, PathPGM, PathData, "Cynorel10")
            Catch ex As Exception
            End Try
            Try
                FInstall.Chem.Text = LANGMESSAGES.GetStringByNumber("Install.12")
                Configuration.MyCONFIG.Load(PathData, Culture)
                Configuration.MyCONFIG.LoadPrinters(PathData)
            Catch ex As Exception
            End Try

            MyTelechargement.SetDataPath(PathData, PathPGM)

        End If

        LanceInstall = IsOK
    End Function


    ''' <summary>
    ''' Returns True only when this call created the folder. It returns False when the folder
    ''' already exists or creation throws, and CopieFichiers ignores the result either way.
    ''' </summary>
    Public Shared Function MakeLibrary(ByVal Path As String) As Boolean
        Try
            If IO.Directory.Exists(Path) = False Then
                IO.Directory.CreateDirectory(Path)
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds the file's byte length to CurrentSize before the file is copied, then refreshes the
    ''' dialog. With TotalSize 4 000 and CurrentSize 1 000, Pct is 0.25, which the "0 %" format
    ''' shows as "25 %".
    ''' </summary>
    Public Shared Sub ProgressionDownload(ByVal FInstall As Chemins, ByVal Value As Long, ByVal Fichier As String)
        CurrentSize += Value
        Dim Pct As Single

        FInstall.Chem.Text = LANGMESSAGES.GetStringByNumber("Install.5")
        FInstall.Ecoule.Text = Fichier
        Pct = CurrentSize / TotalSize
        FInstall.PBar.Maximum = TotalSize
        FInstall.PBar.Value = CurrentSize
        FInstall.Pct.Text = Format(Pct, "0 %")
        Dim TotS As String = ""
        Dim TS As String = ""
        ' Below 1 048 576 bytes the size is shown in Ko, otherwise in Mo with one decimal. For
        ' example, 524 288 bytes gives "512 Ko" and 3 145 728 bytes gives "3,0 Mo" under a French
        ' culture.
        If TotalSize < (1024 * 1024) Then
            TotS = Format((TotalSize / 1024), "# ### ##0") & " Ko"
        Else
            TotS = Format((TotalSize / (1024 * 1024)), "# ##0.0") & " Mo"
        End If

        TS = ""
        If CurrentSize < (1024 * 1024) Then
            TS = Format((CurrentSize / 1024), "# ### ##0") & " Ko"
        Else
            TS = Format((CurrentSize / (1024 * 1024)), "# ##0.0") & " Mo"
        End If

        ' Lets the form repaint between copies, since the copy loop runs on the UI thread.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Splits seconds into whole minutes and a remainder. For 125, min = Floor(2.083) = 2 and sec =
    ''' 125 − 120 = 5, giving "2 minutes 5 secs".
    ''' </summary>
    Public Shared Function GetTimeString(ByVal s As Integer) As String
        Dim ret As String = ""
        If s < 60 Then
            ret = s.ToString() & " secs"
        Else
            Dim min As Integer = Math.Floor(s / 60.0)
            Dim sec As Integer = s - (min * 60)
            ret = min.ToString & " minutes " & sec.ToString & " secs"
        End If
        Return ret
    End Function

    Private Shared Sub CopieFichiers(ByVal FInstall As Chemins)
        Dim di As System.IO.DirectoryInfo
        Dim dif As System.IO.DirectoryInfo
        Dim fi As System.IO.FileInfo
        di = New System.IO.DirectoryInfo(System.IO.Path.Combine(InstallPath, ExtractRep))
        For Each fi In di.GetFiles
            System.IO.File.Copy(fi.FullName, System.IO.Path.Combine(InstallPath, fi.Name), True)
        Next
        For Each dif In di.GetDirectories
            CopieFichiers(FInstall, dif, System.IO.Path.Combine(InstallPath, dif.Name))
        Next
        Try
            System.IO.Directory.Delete(System.IO.Path.Combine(InstallPath, ExtractRep), True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Recursively mirrors di into DestPath, overwriting files that already exist. Progress is
    ''' reported just before each copy, so the file shown in Ecoule is the one being written.
    ''' </summary>
    Private Shared Sub CopieFichiers(ByVal FInstall As Chemins, ByVal di As System.IO.DirectoryInfo, ByVal DestPath As String)
        Dim fi As System.IO.FileInfo
        Dim dif As System.IO.DirectoryInfo
        MakeLibrary(DestPath)
        For Each fi In di.GetFiles
            'On copie un fichier
            ProgressionDownload(FInstall, fi.Length, System.IO.Path.Combine(DestPath, fi.Name))
            System.IO.File.Copy(fi.FullName, System.IO.Path.Combine(DestPath, fi.Name), True)
        Next
        For Each dif In di.GetDirectories
            'Si c'est un dossier on rappelle récursivement.
            CopieFichiers(FInstall, dif, System.IO.Path.Combine(DestPath, dif.Name))
        Next
    End Sub


    ''' <summary>
    ''' Returns the total byte length of every file under the Extract folder, counted recursively.
    ''' It is not a file count.
    ''' </summary>
    Private Shared Function CountFiles() As Long
        Dim di As System.IO.DirectoryInfo
        Dim fi As System.IO.FileInfo
        Dim dif As System.IO.DirectoryInfo
        Dim Tot As Long = 0
        di = New System.IO.DirectoryInfo(System.IO.Path.Combine(InstallPath, ExtractRep))
        For Each fi In di.GetFiles
            Tot += fi.Length
        Next
        For Each dif In di.GetDirectories
            Tot += CountFiles(dif)
        Next
        CountFiles = Tot
    End Function

    Private Shared Function CountFiles(ByVal di As System.IO.DirectoryInfo) As Long
        Dim fi As System.IO.FileInfo
        Dim dif As System.IO.DirectoryInfo
        Dim Tot As Long = 0
        For Each fi In di.GetFiles
            Tot += fi.Length
        Next
        For Each dif In di.GetDirectories
            Tot += CountFiles(dif)
        Next
        CountFiles = Tot
    End Function

    Public Shared Sub CreerRaccourcis(ByVal PGMPath As String)
        Try
            Dim ShortcutName As String = "Cynorel"
            Dim Command As String = System.IO.Path.Combine(PGMPath, "Cynorel.exe")
            Dim Dir, Arguments, Description, PathIcon As String
            Dim IconIndex As Integer
            Dim winStyle As ProcessWindowStyle

            ' Combining with an empty part leaves PGMPath unchanged, so the working folder is
            ' PGMPath plus one separator. For example, C:\Cynorel becomes C:\Cynorel\.
            Dir = System.IO.Path.Combine(PGMPath, "") & System.IO.Path.DirectorySeparatorChar
            Arguments = ""
            Description = "Cynorel, logiciel de cartographie statistique"
            PathIcon = System.IO.Path.Combine(PGMPath, "Cynorel.exe")
            IconIndex = 0
            winStyle = ProcessWindowStyle.Normal

            'On supprime et on créer le raccouri sur le bureau
            Dim bureauPath As String = Link.InternetShortcut.Target(Link.InternetShortcut.PathTo.Desktop)
            Dim FolderName As String = "Cynorel"
            ' The same shortcut settings are reused for the Start menu below; only the target
            ' folder differs.
            Link.AppShortcut.AddLnkShortcut(ShortcutName, Command, Dir, Arguments, Description, PathIcon, IconIndex, winStyle, bureauPath, FolderName)

            'On supprime et on créer le raccouri dans le menu démarrer
            Dim menuPath As String = Link.InternetShortcut.Target(Link.InternetShortcut.PathTo.Start_Menu)
            Link.AppShortcut.AddLnkShortcut(ShortcutName, Command, Dir, Arguments, Description, PathIcon, IconIndex, winStyle, menuPath, FolderName)

        Catch ex As Exception
            MsgBox("Erreur 3 : " & vbCrLf & PGMPath & vbCrLf & ex.Message & vbCrLf & System.IO.Path.Combine(PGMPath, "Cynorel.exe") & vbCrLf & PGMPath & "CYNOREL.ico")
        End Try
    End Sub

    ''' <summary>
    ''' Copies in 8 KB chunks until Read returns 0. Neither stream is closed here; the caller owns
    ''' both.
    ''' </summary>
    Public Shared Sub CopyStream(ByVal input As System.IO.Stream, ByRef output As System.IO.Stream)
        Dim buffer As Byte() = New Byte(8191) {}
        Dim bytesRead As Integer

        bytesRead = input.Read(buffer, 0, buffer.Length)

        While bytesRead > 0
            output.Write(buffer, 0, bytesRead)
            bytesRead = input.Read(buffer, 0, buffer.Length)
        End While
    End Sub

    Public Shared Function CopyIconeToPGM(ByVal Ico As String, ByVal PGMPath As String) As Boolean
        ' Resource "<Ico>2.ico" is saved as "<Ico>.ico". For example, "selrazo" reads
        ' SELRAZO.Install2.selrazo2.ico and writes selrazo.ico into PGMPath.
        Dim fileStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("SELRAZO.Install2." & Ico & "2.ico")
        Dim fileOutput As System.IO.Stream
        Dim pathToExtract As String
        pathToExtract = System.IO.Path.Combine(PGMPath, Ico & ".ico")
        fileOutput = System.IO.File.Create(pathToExtract)
        ' Finally closes the output even if the copy throws, so the icon file is not left open.
        Try
            CopyStream(fileStream, fileOutput)
        Finally
            fileOutput.Close()
            If fileStream IsNot Nothing Then fileStream.Close()
        End Try

        ' File.Create has already made the file by this point, so the result is True whenever no
        ' exception was thrown.
        If System.IO.File.Exists(pathToExtract) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Writes the manifest resource "SELRAZO.Install2.&lt;Name&gt;" to ExtractPath\Name and
    ''' replaces any file already there. The output is closed before the existence check.
    ''' </summary>
    Public Shared Function ExtractEmbededFile(ByVal Name As String, ByVal ExtractPath As String) As Boolean
        Dim fileStream As System.IO.Stream = System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream("SELRAZO.Install2." & Name)
        Dim fileOutput As System.IO.Stream
        Dim pathToExtract As String
        pathToExtract = System.IO.Path.Combine(ExtractPath, Name)
        fileOutput = System.IO.File.Create(pathToExtract)
        CopyStream(fileStream, fileOutput)
        fileOutput.Close()

        If System.IO.File.Exists(pathToExtract) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Each of the six extensions is registered only if its icon was written to PGMPath. The
    ''' registered icon path is built from IconePath, so that path must be the folder the icons were
    ''' copied to; LanceInstall passes the same value for both.
    ''' </summary>
    Public Shared Sub LanceAssociation(ByVal IconePath As String, ByVal PGMPath As String, ByVal DataPath As String, ByVal exe As String)

        If CopyIconeToPGM("selrazo", PGMPath) Then
            Call MyTelechargement.Associer("SELRAZO", "Table Cynorel (version 10)", System.IO.Path.Combine(IconePath, "selrazo.ico"), System.IO.Path.Combine(PGMPath, exe & ".exe"))
        End If
        If CopyIconeToPGM("msh", PGMPath) Then
            Call MyTelechargement.Associer("MSH", "Formes Cynorel (polygônes, réseaux, points)", System.IO.Path.Combine(IconePath, "msh.ico"), System.IO.Path.Combine(PGMPath, exe & ".exe"))
        End If
        If CopyIconeToPGM("mic", PGMPath) Then
            Call MyTelechargement.Associer("MIC", "Carte Cynorel", System.IO.Path.Combine(IconePath, "mic.ico"), System.IO.Path.Combine(PGMPath, exe & ".exe"))
        End If
        If CopyIconeToPGM("mat", PGMPath) Then
            Call MyTelechargement.Associer("MAT", "Programme Cynorel", System.IO.Path.Combine(IconePath, "mat.ico"), System.IO.Path.Combine(PGMPath, exe & ".exe"))
        End If
        If CopyIconeToPGM("mmg", PGMPath) Then
            Call MyTelechargement.Associer("MMG", "Graphique Cynorel", System.IO.Path.Combine(IconePath, "mmg.ico"), System.IO.Path.Combine(PGMPath, exe & ".exe"))
        End If
        If CopyIconeToPGM("msx", PGMPath) Then
            Call MyTelechargement.Associer("MSX", "Index formes Cynorel", System.IO.Path.Combine(IconePath, "msx.ico"), System.IO.Path.Combine(PGMPath, exe & ".exe"))
        End If
        Try
            SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub

End Class
