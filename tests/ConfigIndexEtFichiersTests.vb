Imports System.Drawing.Imaging
Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Config.Formats.MIS
Imports Selrazo.Config.Index
Imports Selrazo.Config.Symboles
Imports Xunit

''' <summary>
''' Config keeps its state in the shared module Déclarations: these tests run one after another.
''' </summary>
<Collection("Config")>
Public Class ConfigIndexEtFichiersTests

    Private Shared Function DossierVide() As String
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoConfig_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Return D
    End Function

    <Fact>
    Public Sub SchemaDeBorduresEnregistrePuisRelu()
        DossierVide()
        Dim C As MyCONFIG = Déclarations.CONFIG
        C.GENERAL.mLibs.Clear()
        MyCONFIG.Load()
        C.CARTE.SchemaBordureDefaut = "Bordures fines"
        MyCONFIG.Save()
        C.CARTE.SchemaBordureDefaut = "autre"
        MyCONFIG.Load()
        Assert.Equal("Bordures fines", C.CARTE.SchemaBordureDefaut)
    End Sub

    ''' <summary>
    ''' A unique index of 600 identifiers built as MyCartes.ConstruitIDIndex builds it: large
    ''' enough for pages under its root.
    ''' </summary>
    Private Shared Function Index600() As MyIndex
        Dim IX As New MyIndex(New MyIndexValueComparerFactory(), New MyStringIndexValue, True)
        For i As Integer = 0 To 599
            Dim V As New MyStringIndexValue("K" & i.ToString("000"))
            V.Row = i
            IX.Add(V, False)
        Next
        IX.ConstruitIndex(False)
        Return IX
    End Function

    ''' <summary>
    ''' Every bound, a separator of the root included, finds all the rows on its side.
    ''' </summary>
    <Fact>
    Public Sub IndexBorneSurUnSeparateur()
        Dim IX As MyIndex = Index600()
        For i As Integer = 0 To 599
            Dim V As New MyStringIndexValue("K" & i.ToString("000"))
            Assert.Equal(i + 1, IX.SearchInferieurOuEgal(V).Count)
            Assert.Equal(i, IX.SearchInferieurStrict(V).Count)
            Assert.Equal(599 - i, IX.SearchSuperieurStrict(V).Count)
            Assert.Equal(i + 1, IX.SearchBetween(New MyStringIndexValue("K000"), V).Count)
        Next
    End Sub

    ''' <summary>
    ''' Deleting half the rows merges pages under the root: the rows left are all still found.
    ''' </summary>
    <Fact>
    Public Sub IndexGardeSesLignesApresDesSuppressions()
        Dim IX As MyIndex = Index600()
        For i As Integer = 0 To 299
            Dim V As New MyStringIndexValue("K" & i.ToString("000"))
            V.Row = i
            IX.Delete(V, False)
        Next
        For i As Integer = 300 To 599
            Assert.Equal(1, IX.SearchEgal(New MyStringIndexValue("K" & i.ToString("000"))).Count)
        Next
    End Sub

    ''' <summary>
    ''' A symbol read back holds its image as bytes only, with no file behind them.
    ''' </summary>
    <Fact>
    Public Sub SymboleAvecImageRelueEtReenregistreeGardeSonImage()
        Dim D As String = DossierVide()
        Dim Png As String = Path.Combine(D, "image.png")
        Using B As New Bitmap(8, 4)
            B.Save(Png, ImageFormat.Png)
        End Using
        Dim I As New MySymboleItemImage
        I.OpenImage(Png, True)
        Dim S As New MySymbole
        S.Add(I)
        S.Save(Path.Combine(D, "un.mis"))
        Dim R As New MyMIS
        R.Lance(Path.Combine(D, "un.mis"))
        R.Symbol.Save(Path.Combine(D, "deux.mis"))
        Dim R2 As New MyMIS
        R2.Lance(Path.Combine(D, "deux.mis"))
        Assert.Equal(1, R2.Symbol.Count)
        Assert.Equal(File.ReadAllBytes(Png), DirectCast(R2.Symbol(0), MySymboleItemImage).mBytes)
    End Sub

    ''' <summary>
    ''' A dot in the name of a folder that is no library stays part of the path.
    ''' </summary>
    <Fact>
    Public Sub CheminCompletDontUnDossierPorteUnPoint()
        Dim F As String = Path.Combine(Path.GetTempPath(), "mes.cartes", "France.msh")
        Assert.Equal(F, Fonctions.RenvoiFichier(F, ".msh", False))
    End Sub

    ''' <summary>
    ''' Inverting a selection within a range leaves out the selected rows outside it.
    ''' </summary>
    <Fact>
    Public Sub ComplementaireResteDansSesBornes()
        Dim R As New MyRowIDArray
        R.Add(1)
        R.Add(6)
        Assert.Equal(New Integer() {2, 3, 4}, MyRowIDArray.Complementaire(R, 2, 4).ToList.ToArray)
    End Sub
End Class
