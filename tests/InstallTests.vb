' Tests two installers and their check of a target folder, each against a fresh set of Installeur,
' Programme and Donnees folders under a new root. The constructor makes those folders and Dispose
' removes them, after disposing the ServeurLocal and CleCynorel instances it owns. The two install
' tests copy or unpack a payload, call LanceInstall and then check the copied files, the removed
' temporary folders, the paths written to the registry and the request the local server received.
' The installers' settings are shared fields of their Main modules, so each test sets them before
' calling LanceInstall.
Imports System.IO
Imports Microsoft.Win32
Imports Xunit

''' <summary>
''' Classes in the same xUnit collection never run in parallel, which keeps the shared Main fields
''' and the registry key from being changed by two tests at once.
''' </summary>
<Collection("Cynorel")>
Public Class InstallTests
    Implements IDisposable

    Private ReadOnly Serveur As New ServeurLocal
    Private ReadOnly Cle As New CleCynorel
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own root; the "N" format
    ''' leaves the GUID as hex digits without dashes.
    ''' </summary>
    Private ReadOnly Racine As String = Path.Combine(Path.GetTempPath(), "install-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Installeur As String = Path.Combine(Racine, "Installeur")
    Private ReadOnly Programme As String = Path.Combine(Racine, "Programme")
    Private ReadOnly Donnees As String = Path.Combine(Racine, "Donnees")

    Public Sub New()
        Directory.CreateDirectory(Installeur)
        Directory.CreateDirectory(Programme)
        Directory.CreateDirectory(Donnees)
    End Sub

    ''' <summary>
    ''' The root is deleted recursively, so anything the installers wrote under it goes too.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Cle.Dispose()
        Serveur.Dispose()
        Directory.Delete(Racine, True)
    End Sub

    ''' <summary>
    ''' Joining both registry values with "|" lets a single Assert.Equal check the program and data
    ''' paths together; if the key is missing, OpenSubKey returns Nothing and the test fails with an
    ''' exception.
    ''' </summary>
    Private Shared Function CheminsEnregistres() As String
        Using Licence As RegistryKey = Registry.CurrentUser.OpenSubKey(SELRAZO.Install.MyTelechargement.GetCheminCleLicence())
            Return CStr(Licence.GetValue("PGMPath")) & "|" & CStr(Licence.GetValue("DataPath"))
        End Using
    End Function

    <Fact>
    Public Sub InstallPutsThePayloadBesideTheInstallerIntoTheChosenFolders()
        ' The payload the build makes from 016's output, as it lies beside the installer.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Cynorel.zip"), Path.Combine(Installeur, "Cynorel.zip"))
        SELRAZO.Install.Main.InstallPath = Installeur & Path.DirectorySeparatorChar
        SELRAZO.Install.Main.ExtractPath = Path.Combine(Installeur, "Extract") & Path.DirectorySeparatorChar
        SELRAZO.Install.Main.IsOK = True

        Assert.True(SELRAZO.Install.Main.LanceInstall(New SELRAZO.Install.Chemins, Programme, Donnees))

        Assert.True(File.Exists(Path.Combine(Programme, "Cynorel.exe")))
        Assert.True(File.Exists(Path.Combine(Programme, "SELRAZOConfig.dll")))
        Assert.True(File.Exists(Path.Combine(Programme, "selrazo.ico")))
        Assert.False(Directory.Exists(Path.Combine(Programme, "Donnees")))
        Assert.False(Directory.Exists(Path.Combine(Installeur, "Extract")))
        Assert.Equal(Programme & "|" & Donnees, CheminsEnregistres())
        Assert.True(File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Desktop), "Cynorel", "Cynorel.lnk")))
        Assert.Contains("/php/stats.php?var=Installation&Utilisateur=", Serveur.Requetes())
    End Sub

    <Fact>
    Public Sub Install2UnpacksItsOwnPayloadAndWritesTheConfiguration()
        SELRAZO.Install2.Main.InstallPath = Installeur
        SELRAZO.Install2.Main.Culture = "en-US"
        SELRAZO.Install2.Main.IsOK = True

        Assert.True(SELRAZO.Install2.Main.LanceInstall(New SELRAZO.Install2.Chemins, Programme, Donnees))

        Assert.True(File.Exists(Path.Combine(Programme, "Cynorel.exe")))
        Assert.True(File.Exists(Path.Combine(Programme, "msh.ico")))
        Assert.False(Directory.Exists(Path.Combine(Programme, "Donnees")))
        Assert.False(File.Exists(Path.Combine(Installeur, "Cynorel.zip")))
        Dim Config As String = File.ReadAllText(Path.Combine(Donnees, "Cynorel.Config.xml"))
        Assert.Contains("<Librairie Nom=""CARTES"">" & Path.Combine(Donnees, "Cartes") & "</Librairie>", Config)
        Assert.Contains("<Culture>en-US</Culture>", Config)
        Assert.True(File.Exists(Path.Combine(Donnees, "Config", "Printers.xml")))
        Assert.Equal(Programme & "|" & Donnees, CheminsEnregistres())
        Assert.Contains("/php/stats.php?var=Installation&Utilisateur=", Serveur.Requetes())
    End Sub

    <Fact>
    Public Sub InstallFoldersAreCheckedByWritingInThem()
        ' A folder still to be made is written in the nearest one above it; the test file is not kept.
        Assert.True(SELRAZO.Install.MyTelechargement.CheckWritePermission(Path.Combine(Programme, "Cynorel", "Program")))
        Assert.Empty(Directory.GetFileSystemEntries(Programme))
        ' /sys takes no file, whatever the account: the installer warns, and the folder is not taken.
        Dim Avertissement As String = ""
        ' A Windows Forms timer ticks on the test thread while the modal dialog's message loop
        ' runs. Each tick records a modal form's title and sets its DialogResult, which closes it,
        ' so CheckWritePermission returns instead of waiting for a click.
        Using Gardien As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = True}
            AddHandler Gardien.Tick, Sub()
                                         For Each F As Form In Application.OpenForms.Cast(Of Form).Where(Function(B) B.Modal).ToArray
                                             Avertissement = F.Text
                                             F.DialogResult = DialogResult.OK
                                         Next
                                     End Sub
            Assert.False(SELRAZO.Install.MyTelechargement.CheckWritePermission("/sys/Cynorel"))
        End Using
        ' Avertissement stays empty if no modal form opened, so this also proves that the warning
        ' was shown.
        Assert.Equal("Installation de Cynorel", Avertissement)
    End Sub

    <Fact>
    Public Sub NarrowInstallWindowPaintsItsTitleBarAgain()
        ' At 600 pixels or less the title bar draws the loaded logo itself; the second paint needs it still whole.
        Using F As New SELRAZO.Install.Chemins
            ' A width of 500 is below the 600-pixel threshold, so the narrow title-bar path is the
            ' one painted.
            F.Width = 500
            Dim Barre As Control = F.Controls.Find("BarreTitre", True)(0)
            For Fois As Integer = 1 To 2
                ' Each painted result is disposed at once; the test passes as long as neither
                ' paint throws.
                CarteExplorateurTests.Peint(Barre).Dispose()
            Next
        End Using
    End Sub

End Class
