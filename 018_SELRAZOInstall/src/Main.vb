' Runs the installer. Main only shows the Chemins dialog. LanceInstall takes that dialog plus the
' chosen program and data folders and works in a fixed order: it stops running copies of the
' program, sends one statistics request, and unzips the archive beside the executable into
' Extract. It then copies the Donnees subfolder to the data folder and the rest to the program
' folder, creates shortcuts, icon files and file associations, and stores both folders in the
' registry. The shared IsOK flag gates the first three steps. TotalSize and CurrentSize carry the
' byte counts that CopieFichiers feeds to ProgressionDownload to drive the dialog's progress bar.
Imports Microsoft.Win32
Imports System.Windows.Forms
Imports System.IO
Imports System.Reflection

Public Class Main
    ''' <summary>
    ''' Shared, and only ever set to False in this file, so after one failure the guarded steps of
    ''' LanceInstall stay skipped for the rest of the process.
    ''' </summary>
    Public Shared IsOK As Boolean = True
    ''' <summary>
    ''' Total bytes extracted, set once by CountFiles before copying; CurrentSize grows by each
    ''' file's length in ProgressionDownload, and the two give the progress ratio.
    ''' </summary>
    Public Shared TotalSize As Long = 0
    Public Shared CurrentSize As Long = 0
    Public Shared DataPath As String = ""
    Public Shared MajPath As String = ""
    ''' <summary>
    ''' Both keep a trailing backslash. LanceInstall unzips to InstallPath &amp; "Extract", which is
    ''' the same folder as ExtractPath, so CountFiles reads exactly what was extracted.
    ''' </summary>
    Public Shared ExtractPath As String = Application.StartupPath & "\Extract\"
    Public Shared InstallPath As String = Application.StartupPath & "\"

    ''' <summary>
    ''' Start of the installer.
    ''' </summary>
    Public Shared Sub Main()
        Install()
    End Sub

    Public Shared Sub Install()
        Dim ChoixChemins As New Chemins
        ' ShowDialog blocks until the dialog closes, so Main, and with it the installer, ends when
        ' the dialog does.
        ChoixChemins.ShowDialog()

    End Sub
    ''' <summary>
    ''' Returns IsOK, which is False when the archive is missing or fails to unzip. Steps 4 and 5
    ''' run whatever IsOK is. A WebException thrown by HitUrl when no network is available is not
    ''' caught here and ends the call before extraction.
    ''' </summary>
    Public Shared Function LanceInstall(ByVal FInstall As Chemins, ByVal PathPGM As String, ByVal PathData As String) As Boolean
        ' The archive is read from the installer's own folder.
        Dim CheminArchive As String = InstallPath & "Cynorel.zip"

        ' Later paths are built by plain concatenation, such as PathPGM & "Cynorel.exe", so both
        ' folders need the trailing separator.
        If PathPGM.EndsWith(Path.DirectorySeparatorChar) = False Then
            PathPGM = PathPGM & Path.DirectorySeparatorChar
        End If
        If PathData.EndsWith(Path.DirectorySeparatorChar) = False Then
            PathData = PathData & Path.DirectorySeparatorChar
        End If


        ' 1. Arrete le PGM si déjà en services
        If IsOK = True Then
            ' Running copies are killed before files are copied over them; the names matched are
            ' two executable names, either exactly or followed by a dot.
            Dim Procs() As Process = Process.GetProcesses
            For i As Integer = 0 To Procs.Count - 1
                ' si la version de cynorel déjà installée solution propre mais ...
                Try
                If Procs(i).ProcessName.StartsWith("Cynorel.") = True Or Procs(i).ProcessName = "Cynorel" Or Procs(i).ProcessName.StartsWith("Cynorel10.") = True Or Procs(i).ProcessName = "Cynorel10" Then
                    Procs(i).Kill()
                End If
                Catch ex As InvalidOperationException
                    ' Under Mono the name is read from the process itself, which may have ended since the list was taken.
                End Try
            Next

        End If

        ' 2. Envoie d'info vers serveur 
        If IsOK = True Then

            Dim Url As String = "http://www.stats-carto.example/php/stats.php?var=Installation"
            ' The licence user comes from the registry and the version from this assembly; a
            ' missing licence key sends an empty user.
            Url = Url & "&Utilisateur=" & MyTelechargement.GetLicenceUser
            Url = Url & "&Version=" & MyTelechargement.GetVersion
            MyTelechargement.HitUrl(Url)

            If System.IO.File.Exists(CheminArchive) Then
                Try
                    FInstall.Chem.Text = "Décompression en cours, patientez ..."
                    ' DoEvents lets the dialog repaint the new status text before the blocking
                    ' unzip starts.
                    Application.DoEvents()
                    ' Any exception, including an archive entry that would land outside Extract,
                    ' sets IsOK to False and skips the copy step.
                    MyCompress.DeCompress(CheminArchive, InstallPath & "Extract")

                Catch ex As Exception
                    IsOK = False
                End Try

            Else
                IsOK = False
            End If

        End If

        ' 3. DésArchivage 
        If IsOK = True Then

            ' Counted before Donnees is copied and deleted, so the total covers both copies. For
            ' example, 30 MB under Donnees and 70 MB elsewhere give 100 MB, and the bar reaches
            ' its end only after the second copy.
            TotalSize = CountFiles()


            Dim di As New DirectoryInfo(InstallPath & "Extract\Donnees")
            CopieFichiers(FInstall, di, PathData)
            ' Donnees must be gone before the second copy, which copies all of Extract into the
            ' program folder and would otherwise put the data files there too.
            System.IO.Directory.Delete(InstallPath & "Extract\Donnees", True)


            ' Copie des programmes 
            di = New DirectoryInfo(InstallPath & "Extract")
            CopieFichiers(FInstall, di, PathPGM)
            ' Removes the extracted tree once everything is in place; the zip archive itself
            ' stays.
            System.IO.Directory.Delete(InstallPath & "Extract", True)


        End If


        ' 4. lance l'association

        Try
            ' CreerRaccourcis already catches its own errors and shows them in a message box, so
            ' this Try only covers what escapes that.
            CreerRaccourcis(PathPGM)
        Catch ex As Exception

        End Try
        Try
            ' Both path arguments are PathPGM, so the icons are written to and referenced from the
            ' program folder. A missing icon resource ends LanceAssociation here, skipping the
            ' remaining extensions and the shell refresh.
            LanceAssociation(PathPGM, PathPGM, PathData, "Cynorel10")
        Catch ex As Exception

        End Try

        ' 5. Creer les deux valeurs dans la base de registre 
        MyTelechargement.SetDataPath(PathData, PathPGM)
        Return IsOK



    End Function

    ''' <summary>
    ''' Returns True only when it created the folder; False means it already existed or creation
    ''' failed. CopieFichiers ignores the result, so a failed creation shows up at the next
    ''' File.Copy into that folder.
    ''' </summary>
    Public Shared Function MakeLibrary(ByVal Path As String) As Boolean

        Try
            If Directory.Exists(Path) = False Then
                Directory.CreateDirectory(Path)
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            Return False
        End Try

    End Function
    
    ''' <summary>
    ''' Called just before each file is copied, so the bar counts a file as done while it is still
    ''' being copied. For example, TotalSize 2,000,000 and files of 500,000 and 300,000 bytes bring
    ''' CurrentSize to 800,000, pct to 0.4 and the label to "40 %".
    ''' </summary>
    Public Shared Sub ProgressionDownload(ByVal FInstall As Chemins, ByVal Value As Long, ByVal Fichier As String)
        ' - Ajoute la copie en cours aux octets déjà copiés et met à jour les tailles
        CurrentSize += Value

        ' - mise à jour des barre de progression et textes statistiques
        FInstall.Chem.Text = "Copie des fichier ..."
        FInstall.Ecoule.Text = Fichier
        ' The "%" in the format string multiplies the ratio by 100 for display.
        Dim pct As Single = CurrentSize / TotalSize
        ' The bar works in bytes, so Maximum is reset from TotalSize on each call.
        FInstall.PBar.Maximum = CInt(TotalSize)
        FInstall.PBar.Value = CInt(CurrentSize)
        FInstall.Pct.Text = Format$(pct, "0 %")

        Dim szTotal$ = ""
        If TotalSize < 1048576 Then
            szTotal$ = Format$(TotalSize / 1024, "# ### ##0") & " Ko"
        Else
            szTotal$ = Format$(TotalSize / (1024 * 1024), "# ##0.0") & " Mo"
        End If
        Dim szDL$ = ""
        If CurrentSize < 1048576 Then
            szDL$ = Format$(CurrentSize / 1024, "# ### ##0") & " Ko"
        Else
            szDL$ = Format$(CurrentSize / (1024 * 1024), "# ##0.0") & " Mo"

        End If

        ' avoid annoyance of repaint problems
        Application.DoEvents()


    End Sub
    ''' <summary>
    ''' Below 60, only seconds are shown. For example, 125 gives iMin 2 and iSecs 5, so the result
    ''' is "2 minutes 5 secs".
    ''' </summary>
    Public Shared Function GetTimeString(ByVal s As Integer) As String
        Dim sReturn As String = ""

        If s < 60 Then
            sReturn = s.ToString & " secs"
        Else
            Dim iMin As Integer = Math.Floor(s / 60)
            Dim iSecs As Integer = s - (iMin * 60)
            sReturn = iMin.ToString & " minutes " & iSecs.ToString & " secs"
        End If

        Return sReturn
    End Function

    Private Shared Sub CopieFichiers(ByVal FInstall As Chemins)

        ' Copie les fichiers  répertoire retour et répertoire du programme

        Dim RepertoireRetour As String = Application.StartupPath & "\"
        Dim di As New DirectoryInfo(ExtractPath)
        For Each fi As FileInfo In di.GetFiles

            File.Copy(fi.FullName, RepertoireRetour & fi.Name, True)

        Next fi

        For Each tdi As DirectoryInfo In di.GetDirectories

            CopieFichiers(FInstall, tdi, RepertoireRetour & tdi.Name & "\")
        Next

        Try
            Directory.Delete(ExtractPath, True)
        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Copies the files of di into DestPath, which must end with a separator, overwriting existing
    ''' files. It then recurses into each subfolder under a matching destination subfolder, so the
    ''' whole tree is mirrored.
    ''' </summary>
    Private Shared Sub CopieFichiers(ByVal FInstall As Chemins, ByVal di As DirectoryInfo, ByVal DestPath As String)
        MakeLibrary(DestPath)

        For Each fi As FileInfo In di.GetFiles
            ProgressionDownload(FInstall, fi.Length, DestPath & fi.Name)
            File.Copy(fi.FullName, DestPath & fi.Name, True)
        Next

        For Each tdi As DirectoryInfo In di.GetDirectories

            ' The separator is appended so the recursive call keeps the trailing-separator rule
            ' that DestPath & fi.Name relies on.
            CopieFichiers(FInstall, tdi, Path.Combine(DestPath, tdi.Name) & Path.DirectorySeparatorChar)
        Next

    End Sub

    ''' <summary>
    ''' Sums file lengths under ExtractPath, recursing through subfolders via the overload below;
    ''' the result is a byte count, not a number of files.
    ''' </summary>
    Private Shared Function CountFiles() As Long
        Dim di As New DirectoryInfo(ExtractPath)
        CountFiles = 0

        For Each fi As FileInfo In di.GetFiles

            CountFiles += fi.Length
        Next

        For Each tdi As DirectoryInfo In di.GetDirectories

            CountFiles += CountFiles(tdi)

        Next
        Return CountFiles
    End Function

    Private Shared Function CountFiles(ByVal di As DirectoryInfo) As Long
        CountFiles = 0

        For Each fi As FileInfo In di.GetFiles

            CountFiles += fi.Length

        Next

        For Each tdi As DirectoryInfo In di.GetDirectories

            CountFiles += CountFiles(tdi)

        Next
        Return CountFiles
    End Function

    ''' <summary>
    ''' Builds the same shortcut twice, first in the folder returned for the desktop and then in the
    ''' one for the start menu, with the same group name. Any failure shows a message box with the
    ''' paths and skips the shortcut not yet made.
    ''' </summary>
    Public Shared Sub CreerRaccourcis(ByVal PGMPath As String)
        Dim NomExe As String = "Cynorel"
        Dim ExePath As String = PGMPath & "Cynorel.exe"
        Dim ExdDir As String = PGMPath
        Dim NomProg As String = ""
        Dim Commentaires As String = "Cynorel, logiciel de cartographie statistique"
        Dim Icone As String = PGMPath & "Cynorel.exe"
        Dim Display As Integer = 0
        Dim WinStyle As System.Diagnostics.ProcessWindowStyle = ProcessWindowStyle.Normal
        Dim DesktopPath As String
        Dim GroupeName As String

        Try
            ' Creation du raccourci sur le bureau pour acces administrateur
            DesktopPath = Link.InternetShortcut.Target(Link.InternetShortcut.PathTo.Desktop)
            GroupeName = "Cynorel"
            Link.AppShortcut.AddLnkShortcut(NomExe, ExePath, ExdDir, NomProg, Commentaires, Icone, Display, WinStyle, DesktopPath, GroupeName)

            ' Creation du raccourci vers Menu Demarrer;Programme; Cynorel Office
            DesktopPath = Link.InternetShortcut.Target(Link.InternetShortcut.PathTo.Start_Menu)
            Link.AppShortcut.AddLnkShortcut(NomExe, ExePath, ExdDir, NomProg, Commentaires, Icone, Display, WinStyle, DesktopPath, GroupeName)
        Catch ex As Exception
            MsgBox("Erreur 3 : " & vbCrLf & PGMPath & vbCrLf & ex.Message & vbCrLf & PGMPath & "Cynorel.exe" & vbCrLf & PGMPath & "CYNOREL.ico")
        End Try
    End Sub

   
    Public Shared Sub CopyStream(ByVal input As Stream, ByRef output As Stream)
        ' Copies in 8 KB chunks until Read returns 0, which marks the end of the input; neither
        ' stream is closed here.
        Dim buffer(8191) As Byte
        Dim len As Integer = _
           input.Read(buffer, 0, buffer.Length)
        Do While len > 0
            output.Write(buffer, 0, len)
            len = input.Read(buffer, _
               0, buffer.Length)
        Loop
    End Sub
    ''' <summary>
    ''' The resource name carries a "2" that the output file does not. For example, "selrazo" reads
    ''' SELRAZO.Install.selrazo2.ico and writes selrazo.ico. If the resource is absent, CopyStream throws, and
    ''' the caller's Try skips the remaining extensions.
    ''' </summary>
    Public Shared Function CopyIconeToPGM(ByVal Ico As String, ByVal PGMPath As String) As Boolean
        ' Copie les icones ico
        Dim FichierIcone As String

        ' GetManifestResourceStream returns Nothing for an unknown name. In that case the output
        ' file has already been created empty by the time CopyStream fails.
        Dim holdme As System.IO.Stream = Assembly.GetExecutingAssembly.GetManifestResourceStream("SELRAZO.Install." & Ico & "2.ico")
        FichierIcone = System.IO.Path.Combine(PGMPath, Ico & ".ico")


        Dim fs As Stream = Nothing
        Try
            fs = File.Create(FichierIcone)
            CopyStream(holdme, fs)
        Finally
            If fs IsNot Nothing Then fs.Close()
            If holdme IsNot Nothing Then holdme.Close()
        End Try

        ' Any earlier failure has already thrown, so this check sees the file that File.Create
        ' made.
        If File.Exists(FichierIcone) = True Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For each of six extensions, copies its icon into PGMPath and, when that returns True,
    ''' registers the extension to open with PGMPath &amp; exe &amp; ".exe". For example, exe "App"
    ''' and PGMPath "C:\P\" give "C:\P\App.exe". IconePath must name the folder the icons were
    ''' copied to.
    ''' </summary>
    Public Shared Sub LanceAssociation(ByVal IconePath As String, ByVal PGMPath As String, ByVal DataPath As String, ByVal exe As String)

        If CopyIconeToPGM("selrazo", PGMPath) = True Then

            MyTelechargement.Associer("SELRAZO", "Table Cynorel (version 10)", IconePath & "selrazo.ico", PGMPath & exe & ".exe")
        End If
        If CopyIconeToPGM("msh", PGMPath) = True Then
            MyTelechargement.Associer("MSH", "Formes Cynorel (polygônes, réseaux, points)", IconePath & "msh.ico", PGMPath & exe & ".exe")
        End If
        If CopyIconeToPGM("mic", PGMPath) = True Then

            MyTelechargement.Associer("MIC", "Carte Cynorel", IconePath & "mic.ico", PGMPath & exe & ".exe")
        End If
        If CopyIconeToPGM("mat", PGMPath) = True Then
            MyTelechargement.Associer("MAT", "Programme Cynorel", IconePath & "mat.ico", PGMPath & exe & ".exe")
        End If

        If CopyIconeToPGM("mmg", PGMPath) = True Then
            MyTelechargement.Associer("MMG", "Graphique Cynorel", IconePath & "mmg.ico", PGMPath & exe & ".exe")
        End If

        If CopyIconeToPGM("msx", PGMPath) = True Then
            MyTelechargement.Associer("MSX", "Index formes Cynorel", IconePath & "msx.ico", PGMPath & exe & ".exe")
        End If


        Try
            ' SHCNE_ASSOCCHANGED tells the shell that associations changed so it refreshes icons
            ' and handlers; this event uses no item pointers, so both are passed as zero.
            SHChangeNotify(SHCNE_ASSOCCHANGED, SHCNF_IDLIST, Nothing, Nothing)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Windows shell notification values: the association-changed event and the ID-list flag.
    ''' </summary>
    Private Const SHCNE_ASSOCCHANGED As Int32 = &H8000000
    Private Const SHCNF_IDLIST As Int32 = &H0
    Private Declare Sub SHChangeNotify Lib "shell32.dll" ( _
        ByVal wEventId As Integer, _
        ByVal uFlags As Integer, _
        ByVal dwItem1 As IntPtr, _
        ByVal dwItem2 As IntPtr _
    )


End Class
