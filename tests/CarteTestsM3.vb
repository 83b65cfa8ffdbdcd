Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Selrazo.Carte
Imports Selrazo.Carte.Formats.MSH
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Xunit

''' <summary>
''' The format conversions (J14): each PROC runs the way the script language runs PROC name ... FINPROC (the
''' option template cloned from the catalogue, the block's lines added, SetProcOptions), on tests/data copied into
''' a new data folder, and the result is read back with the program's own MSH reader as CartesControl.OuvreMSH
''' reads it. The culture is fr-FR.
''' </summary>
<Collection("Config")>
Public Class CarteTestsM3
    Implements IDisposable

    Private ReadOnly Dossier As String = Path.Combine(Path.GetTempPath(), "carte-m3-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Culture As CultureInfo = Thread.CurrentThread.CurrentCulture
    Private ReadOnly Journal As New List(Of String)

    Public Sub New()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Directory.CreateDirectory(Dossier)
        Déclarations.AppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mAppRacine = Dossier
        Déclarations.CONFIG.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        MyCONFIG.LoadProcedures()
        Déclarations.CONFIG.GENERAL.mLibs.Add("TEMP", Path.Combine(Dossier, "Temp"))
        For Each F As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data"))
            File.Copy(F, Path.Combine(Dossier, Path.GetFileName(F)))
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Thread.CurrentThread.CurrentCulture = Culture
        Try
            Directory.Delete(Dossier, True)
        Catch ex As IOException
        End Try
    End Sub

    Private Function Fichier(ByVal Nom As String) As String
        Return Path.Combine(Dossier, Nom)
    End Function

    ''' <summary>Runs PROC Nom with the given lines, its journal kept in Journal.</summary>
    Private Sub Proc(ByVal Nom As String, ByVal ParamArray Lignes() As String)
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs(Nom).Clone(), MyProc)
        P.AddLignes(Lignes)
        Select Case Nom
            Case "MIFTOMSH"
                Dim C As New Procedures.ClasseProcMIFTOMSH
                AddHandler C.Infolog, AddressOf Journal.Add
                C.SetProcOptions(P)
        End Select
    End Sub

    ''' <summary>
    ''' An MSH file read as CartesControl.OuvreMSH reads it: a zones file is the map itself, another shape is a
    ''' layer of a new map whose bounds come from the file's header.
    ''' </summary>
    Private Shared Function Lit(ByVal Msh As String) As Base.MyCartes
        Dim Info As New MyMSHInfo
        Info.Lance(Msh)
        Dim Lecteur As New MyMSH
        If Info.Shape = MyMSHInfo.ShapesEnum.Polygon Then
            Lecteur.Lance(Msh, "", False)
            Return Lecteur.Cs
        End If
        Dim Cs As New Base.MyCartes
        Cs.OrigineBounds = Info.Bounds
        Cs.Bounds = Info.Bounds
        Lecteur.Lance(Cs, Msh, "")
        Return Cs
    End Function

    <Fact>
    Public Sub MifEnMsh()
        Proc("MIFTOMSH", "FICHIERMIF " & Fichier("zones.mif"), "FICHIERMSH " & Fichier("zones.msh"))
        Dim Cs As Base.MyCartes = Lit(Fichier("zones.msh"))
        Assert.Equal(9, Cs.Count)
        Assert.Equal(9, Cs.TableSELRAZO.N)
        Assert.Equal({"Z5", "Centre"}, Cs.TableSELRAZO.RecupLigneTexte(5).Take(2))

        ' A MIF of lines gives a network layer, one arc per line with its row.
        Proc("MIFTOMSH", "FICHIERMIF " & Fichier("reseau.mif"), "FICHIERMSH " & Fichier("reseau.msh"))
        Dim Rs As Couches.MyCoucheFactory = Lit(Fichier("reseau.msh")).mListeCouches("reseau")
        Assert.Equal(Selrazo.Carte.Fonctions.TypeDeParent.Reseau, Rs.TypeParent)
        Assert.Equal(7, Rs.Count)
        Assert.Equal(7, Rs.TableSELRAZO.N)
    End Sub

    <Fact>
    Public Sub MifAbsentDansLeJournal()
        Proc("MIFTOMSH", "FICHIERMIF " & Fichier("absent.mif"), "FICHIERMSH " & Fichier("absent.msh"))
        Assert.Contains(Journal, Function(L) L.StartsWith("ERREUR:") AndAlso L.Contains("absent.mif"))
        Assert.False(File.Exists(Fichier("absent.msh")))
    End Sub

End Class
