Imports System.IO
Imports Microsoft.Win32
Imports Selrazo.Config
Imports Xunit

''' <summary>
''' The program's start as Champs.Main runs it (MyStart.Start, then Suite), on a data folder recorded in
''' the registry as the installers record it.
''' </summary>
<Collection("Cynorel")>
Public Class CynorelTests

    <Fact>
    Public Sub StartCreatesTheMainWindowItsCollectionsAndTheConfigurationAndASecondStartExits()
        Using New CleCynorel
            Dim Donnees As String = Path.Combine(Path.GetTempPath(), "cynorel-donnees-" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(Donnees)
            Using Cle As RegistryKey = Registry.CurrentUser.CreateSubKey(MyLicenceProvider.MyLicence.GetCheminCleLicence())
                Cle.SetValue("DataPath", Donnees)
            End Using
            ' A new process starts from an empty configuration (earlier tests of this process filled its libraries).
            Déclarations.CONFIG = New Configuration.MyCONFIG()
            Selrazo.Langage.m_FonctionsDivers.TextPRG = New Selrazo.Langage.ClasseLangage
            Dim Demarrage As New Cynorel.ONE_INSTANCE_APP.MyStart
            Assert.True(Demarrage.Start())
            Demarrage.Suite()
            ' The databases end their loading on another thread, into this main window.
            Dim Fin As Date = Now.AddSeconds(20)
            While Selrazo.Data.Declarations.DataBases.IsLoad And Now < Fin
                Threading.Thread.Sleep(50)
            End While

            Assert.NotNull(Cynorel.Champs.Maman)
            Assert.Equal(0, Cynorel.Champs.CC.Count + Cynorel.Champs.GPSC.Count + Cynorel.Champs.BDD.Count + Cynorel.Champs.BDDData.Count + Cynorel.Champs.DonC.Count + Cynorel.Champs.ProjetC.Count + Cynorel.Champs.PGM.Count)
            Assert.True(File.Exists(Path.Combine(Donnees, "Cynorel.Config.xml")))
            Assert.True(Directory.Exists(Path.Combine(Donnees, "DonneesSources")))
            ' A new install runs in its evaluation state.
            Assert.Equal(Déclarations.TypeAcces.Evaluation, Déclarations.AccesCynorel)

            ' A second start finds this one and exits at once.
            Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Cynorel.exe") & """") With {.UseShellExecute = False, .RedirectStandardError = True}
            Using Second As Process = Process.Start(Info)
                Try
                    Assert.True(Second.WaitForExit(60000))
                    Assert.True(Second.ExitCode = 0, Second.StandardError.ReadToEnd())
                Finally
                    If Not Second.HasExited Then Second.Kill()
                End Try
            End Using
            ' As in a new process: the next start's main window is its own.
            Cynorel.Champs.Maman.Close()
            Cynorel.Champs.Maman = Nothing
        End Using
    End Sub

End Class
