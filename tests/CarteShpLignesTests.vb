Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Langage
Imports Xunit

''' <summary>
''' PROC MSHTOSHP as the script language runs it (TextPRG.Compile, as `Cynorel.exe file.mat 1` does), on
''' the MIF of tests/data made .msh by PROC MIFTOMSH, in a new data folder that is a library, in the fr-FR culture. Any
''' modal window is answered OK and its text kept in Messages.
''' </summary>
<Collection("Config")>
Public Class CarteShpLignesTests
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "cartem21-" & Guid.NewGuid.ToString("N"))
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
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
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

    ''' <summary>The records of a .shp, each as its shape type and its points' X Y (a Point record holds X Y only).</summary>
    Private Function Enregistrements(ByVal Nom As String) As String()
        Dim B() As Byte = File.ReadAllBytes(Path.Combine(Dossier, Nom))
        Dim R As New List(Of String)
        Dim Pos As Integer = 100
        While Pos + 8 <= B.Length
            Dim Type As Integer = BitConverter.ToInt32(B, Pos + 8)
            Dim NbParts As Integer = If(Type = 1, 0, BitConverter.ToInt32(B, Pos + 44))
            Dim Debut As Integer = If(Type = 1, Pos + 12, Pos + 52 + 4 * NbParts)
            Dim Nb As Integer = If(Type = 1, 2, 2 * BitConverter.ToInt32(B, Pos + 48))
            R.Add(Type & ": " & String.Join(" ", Enumerable.Range(0, Nb).Select(Function(k) BitConverter.ToDouble(B, Debut + 8 * k).ToString(CultureInfo.InvariantCulture))))
            Pos += 8 + 2 * BitConverter.ToInt32(B.Skip(Pos + 4).Take(4).Reverse.ToArray, 0)
        End While
        Return R.ToArray
    End Function

    ''' <summary>
    ''' PROC MSHTOSHP of the network of tests/data (7 lines), then of its towns (5 points): no question is asked, and
    ''' each .shp holds the frame of the file's box, then the file's shapes in its order (the frame's map had no bounds,
    ''' so the file went into a map of its own after a question, and the frame alone was written).
    ''' </summary>
    <Fact>
    Public Sub MshToShpDeLignesEtDePoints()
        TextPRG.Compile("Proc MifToMsh ; FichierMif ESSAI.reseau.mif ; FichierMsh ESSAI.reseau.msh ; FinProc ;" &
                        "Proc MshToShp ; FichierMsh ESSAI.reseau.msh ; FichierShp ESSAI.reseau2.shp ; FinProc ;" &
                        "Proc MifToMsh ; FichierMif ESSAI.villes.mif ; FichierMsh ESSAI.villes.msh ; FinProc ;" &
                        "Proc MshToShp ; FichierMsh ESSAI.villes.msh ; FichierShp ESSAI.villes2.shp ; FinProc ;")
        Assert.Empty(Messages)
        Assert.Equal({"3: 2.5 45.5 4.5 45.5 4.5 47.5 2.5 47.5 2.5 45.5", "3: 2.5 47.5 3.5 46.5", "3: 3.5 46.5 4.5 45.5",
                      "3: 2.5 47.5 4.5 47.5", "3: 4.5 47.5 4.5 45.5", "3: 2.5 47.5 2.5 45.5", "3: 2.5 45.5 4.5 45.5",
                      "3: 3.5 46.5 4.5 47.5"}, Enregistrements("reseau2.shp"))
        Assert.Equal({"1: 2.5 45.5", "1: 2.5 47.5", "1: 3.5 46.5", "1: 4.5 45.5", "1: 4.5 47.5", "1: 2.5 45.5"},
                     Enregistrements("villes2.shp"))
    End Sub

End Class
