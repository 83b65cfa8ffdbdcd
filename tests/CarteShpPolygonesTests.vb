Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Langage
Imports Xunit

''' <summary>
''' The lengths PROC MSHTOSHP writes in a polygon shapefile, as the script language runs it on the zones
''' of tests/data made .msh by PROC MIFTOMSH, in a new data folder that is a library, in the fr-FR culture (the fixture
''' of CarteShpLignesTests). Any modal window is answered OK and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteShpPolygonesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem22-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Messages As New List(Of String)
    Private ReadOnly Gardien As New System.Windows.Forms.Timer With {.Interval = 100}

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Directory.CreateDirectory(Path.Combine(Dossier, "Temp")).FullName)
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", Dossier)
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"), "zones.*")
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
        m_FonctionsDivers.TextPRG = New ClasseLangage
        AddHandler Gardien.Tick, AddressOf Repondre
        Gardien.Start()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Gardien.Stop()
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Repondre(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray
            If Not F.Modal Then Continue For
            Messages.Add(F.GetType.Name & ": " & F.Text)
            F.DialogResult = DialogResult.OK
        Next
    End Sub

    ''' <summary>The big-endian integer at byte Pos.</summary>
    Private Shared Function Grand(ByVal B() As Byte, ByVal Pos As Integer) As Integer
        Return BitConverter.ToInt32(B.Skip(Pos).Take(4).Reverse.ToArray, 0)
    End Function

    ''' <summary>
    ''' PROC MSHTOSHP of the 9 squares (one part of 5 points, 128 bytes of content behind each 8-byte record header): the
    ''' header of each file gives its own length in 16-bit words, each .shx entry the offset and the content length (64)
    ''' in words, as each .shp record header does (the .shx gave the record's whole size in bytes, 136, and the .shp's
    ''' length as its own).
    ''' </summary>
    <Fact>
    Public Sub MshToShpDePolygonesLongueursEnMots()
        TextPRG.Compile("Proc MifToMsh ; FichierMif ESSAI.zones.mif ; FichierMsh ESSAI.zones.msh ; FinProc ;" &
                        "Proc MshToShp ; FichierMsh ESSAI.zones.msh ; FichierShp ESSAI.zones2.shp ; FinProc ;")
        Dim Shp() As Byte = File.ReadAllBytes(Path.Combine(Dossier, "zones2.shp"))
        Dim Shx() As Byte = File.ReadAllBytes(Path.Combine(Dossier, "zones2.shx"))

        Assert.Empty(Messages)
        Assert.Equal({662, 86}, {Grand(Shp, 24), Grand(Shx, 24)})
        Assert.Equal({1324, 172}, {Shp.Length, Shx.Length})
        Assert.Equal(Enumerable.Range(0, 9).Select(Function(k) (50 + 68 * k) & " 64"),
                     Enumerable.Range(0, 9).Select(Function(k) Grand(Shx, 100 + 8 * k) & " " & Grand(Shx, 104 + 8 * k)))
        Assert.Equal(Enumerable.Range(1, 9).Select(Function(k) k & " 64"),
                     Enumerable.Range(0, 9).Select(Function(k) Grand(Shp, 100 + 136 * k) & " " & Grand(Shp, 104 + 136 * k)))
    End Sub

End Class
