Imports System.IO
Imports Selrazo.Config
Imports Selrazo.Config.Configuration
Imports Selrazo.Config.Symboles
Imports Xunit

''' <summary>
''' Config keeps its state in the shared module Déclarations: these tests run one after another.
''' </summary>
<Collection("Config")>
Public Class ConfigOptionsEtFormesTests

    Private Shared Function DossierVide() As String
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoConfig_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.AppRacine = D
        Déclarations.CONFIG.GENERAL.mAppRacine = D
        Return D
    End Function

    ''' <summary>
    ''' A bold italic font and bold italic colours of the editor, named or not, come back as saved.
    ''' </summary>
    <Fact>
    Public Sub PoliceEtCouleursGrasItaliqueDeLEditeurRelues()
        DossierVide()
        Dim C As MyCONFIG = Déclarations.CONFIG
        MyCONFIG.Load()
        Dim GI As FontStyle = FontStyle.Bold Or FontStyle.Italic
        Dim Police As New Font("Arial", 9.5F, GI)
        C.EDITEUR.mFont = Police
        C.EDITEUR.mColCode = New FontCONFIG(Color.Brown, GI)
        C.EDITEUR.mColMacro = New FontCONFIG(Color.FromArgb(255, 10, 20, 30), GI)
        MyCONFIG.Save()
        C.EDITEUR.mFont = New Font("Courier New", 9)
        C.EDITEUR.mColCode = New FontCONFIG(Color.Black, FontStyle.Regular)
        C.EDITEUR.mColMacro = New FontCONFIG(Color.Black, FontStyle.Regular)
        MyCONFIG.Load()
        Assert.Equal(Police.Name, C.EDITEUR.mFont.Name)
        Assert.Equal(9.5F, C.EDITEUR.mFont.Size)
        Assert.Equal(GI, C.EDITEUR.mFont.Style)
        Assert.Equal(Color.Brown.ToArgb, C.EDITEUR.mColCode.mColor.ToArgb)
        Assert.Equal(GI, C.EDITEUR.mColCode.mStyle)
        Assert.Equal(Color.FromArgb(255, 10, 20, 30).ToArgb, C.EDITEUR.mColMacro.mColor.ToArgb)
        Assert.Equal(GI, C.EDITEUR.mColMacro.mStyle)
    End Sub

    ''' <summary>
    ''' A misspelt colour of a script option keeps the default colour and says so.
    ''' </summary>
    <Fact>
    Public Sub CouleurInconnueDUneOptionGardeLaCouleurParDefaut()
        DossierVide()
        MyCONFIG.LoadProcedures()
        Dim P As MyProc = CType(Déclarations.CONFIG.GENERAL.mProcs("OURSINS").Clone(), MyProc)
        P.AddLignes(New String() {"PARAMETRES COLOR=Rouje"})
        Dim A As MyArg = P("PARAMETRES").Args("COLOR")
        Assert.Equal(Color.Red.ToArgb, A.GetColor(Color.Red).ToArgb)
        Assert.True(A.IsMessage)
    End Sub

    ''' <summary>
    ''' Clauses of a query are cut at their own key words: not at a longer word ending like one,
    ''' nor at one inside brackets or quotes; text without brackets has no bracketed part.
    ''' </summary>
    <Fact>
    Public Sub RequeteDecoupeeAuxMotsClesDeSonNiveau()
        Assert.Equal("t", MyCodeFonctions.GetStringBetweenWords("SELECT DATEFROM FROM t WHERE x", "FROM", "WHERE"))
        Dim Fin As New ArrayList From {"FEUILLE"}
        Assert.Equal("f(a FEUILLE b)", MyCodeFonctions.GetStringAfterWordBeforeWords("CREATE TABLE t FROM f(a FEUILLE b) FEUILLE S1", "FROM", Fin, True))
        Assert.Equal("t", MyCodeFonctions.GetStringAfterWordBeforeWords("SELECT 'a FROM b' FROM t FEUILLE S1", "FROM", Fin, True))
        Assert.Equal("", MyCodeFonctions.GetStringDansParentheses("x IN 5", 0))
    End Sub

    ''' <summary>
    ''' A symbol item moved by half a unit lands there, and a copied horizontal line or clockwise
    ''' shape keeps its bounds and its direction.
    ''' </summary>
    <Fact>
    Public Sub FormeDeplaceeOuCopieeGardeSaPlace()
        Dim R As New MySymboleItemRectangle
        R.Points = New MyPoint
        R.Points.AddPoint(0, 0, False)
        R.Points.AddPoint(10, 10, False)
        R.Position = New MyTriPoint(5.5, 7.5)
        Assert.Equal(5.5, R.Position.X)
        Assert.Equal(7.5, R.Position.Y)

        Dim Ligne As New MyTriPointArray
        Ligne.Add(New MyTriPoint(0, 0))
        Ligne.Add(New MyTriPoint(10, 0))
        Dim Copie As MyTriPointArray = Ligne.Clone()
        Copie.Add(New MyTriPoint(5, 4))
        Assert.Equal(0.0, Copie.Bounds.X)
        Assert.Equal(10.0, Copie.Bounds.Width)
        Assert.Equal(4.0, Copie.Bounds.Height)

        Dim Forme As New MyTriPointArray
        For Each Pt As MyTriPoint In {New MyTriPoint(0, 0), New MyTriPoint(10, 0), New MyTriPoint(10, 10), New MyTriPoint(0, 0)}
            Forme.Add(Pt)
        Next
        Assert.True(Forme.IsOrientedClockwise())
        Assert.True(Forme.Clone().IsOrientedClockwise())
    End Sub

    ''' <summary>
    ''' With a proxy that refuses the connection, the update check reads as not connected.
    ''' </summary>
    <Fact>
    Public Sub ProxyInjoignableDonneNonConnecte()
        Dim Proxy As String = Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress
        Try
            Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = "http://127.0.0.1:9"
            Assert.False(MyTelechargement.IsConnected())
        Finally
            Déclarations.CONFIG.GENERAL.mInternet.ProxyAddress = Proxy
        End Try
    End Sub
End Class
