Imports System.Drawing.Imaging
Imports System.Globalization
Imports System.IO
Imports System.Threading
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Data
Imports Selrazo.Graph
Imports Selrazo.Parseur
Imports Xunit

''' <summary>
''' Charts: PROC GRAPH through ClasseGPLOT, .mmg files, image export and undo. The graphs keep
''' their libraries and styles in the shared module Déclarations, hence the Config collection.
''' </summary>
<Collection("Config")>
Public Class GraphTests

    ''' <summary>
    ''' Points the WORK, TEMP and COULEURS libraries at a new empty folder, in the culture the
    ''' program runs in.
    ''' </summary>
    Private Shared Function Bibliotheque() As String
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoGraph_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        For Each L As String In New String() {"WORK", "TEMP", "COULEURS"}
            Déclarations.CONFIG.GENERAL.mLibs.Remove(L)
            Déclarations.CONFIG.GENERAL.mLibs.Add(L, D)
        Next
        Return D
    End Function

    ''' <summary>
    ''' WORK.ventes: a year X and two sales columns A and B.
    ''' </summary>
    Private Shared Sub TableVentes(ByVal D As String)
        Dim Vars As New MyVariables
        Vars.Add("X", MyVariable.TypeDeVariable.[Double], "0", "")
        Vars.Add("A", MyVariable.TypeDeVariable.[Double], "0", "")
        Vars.Add("B", MyVariable.TypeDeVariable.[Double], "0", "")
        Dim T As New MyTable
        T.NouveauFichier = Path.Combine(D, "ventes.selrazo")
        For Each Ligne As String() In New String()() {New String() {"2001", "10", "4"}, New String() {"2002", "12", "7"}, New String() {"2003", "9", "11"}}
            Vars.SetValues(Ligne)
            T.RempliTab(Vars, False)
        Next
        T.RempliFin()
        T.CloseTable()
    End Sub

    ''' <summary>
    ''' The lines of a PROC GRAPH block, run as ClasseLangage.ProcGRAPH runs them.
    ''' </summary>
    Private Shared Sub ProcGraph(ByVal GR As GraphControl, ByVal ParamArray Lignes As String())
        MyCONFIG.LoadProcedures()
        Dim Options As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("GRAPH").Clone(), MyProc)
        Options.AddLignes(Lignes)
        Dim Proc As New ClasseGPLOT(GR)
        Proc.SetProcOptions(Options)
    End Sub

    <Fact>
    Public Sub ProcGraphConstruitEtEnregistreLeGraphique()
        Dim D As String = Bibliotheque()
        TableVentes(D)
        Dim GR As New GraphControl
        GR.NouveauGraph()
        ProcGraph(GR, "Series Type=Barre Table=WORK.ventes Vars=A,B VarX=X",
                      "Barres Width=0.4 IsValueLabel",
                      "Titre Texte='Ventes' X=200 Y=20",
                      "SaveAs Fichier=WORK.ventes PNG MMG Width=400 Height=300")
        Dim Barres As MyBarre = CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Barre, 0), MyBarre)
        Assert.Equal(2, Barres.mSeries.mSeries.Count)
        Assert.Equal(0.4, Barres.mWidth, 3)
        Assert.True(Barres.IsValuesLabel)
        Assert.Equal("Ventes", CType(GR.Graph.mItems.GetGraphItem(IGraphItem.TypeItem.Titre, 0), MyLabelTitre).Texte.MacroTexte)
        Using Image As New Bitmap(Path.Combine(D, "ventes.png"))
            Assert.Equal(New Size(400, 300), Image.Size)
        End Using
        Assert.True(File.Exists(Path.Combine(D, "ventes.mmg")))
    End Sub

End Class
